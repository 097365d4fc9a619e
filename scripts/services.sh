# Sourced by test.sh and start.sh: installs what a clean Debian machine lacks, starts PostgreSQL and Xvfb,
# loads db/ and starts the central server replacement (stubs/CentralServer) on a free local port.
export MONO_IOMAP=all
need=""
for p in mono-complete xvfb openbox libgdiplus postgresql postgresql-contrib; do dpkg -s $p >/dev/null 2>&1 || need="$need $p"; done
if [ -n "$need" ]; then apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $need >/dev/null; fi
command -v dotnet >/dev/null || { echo "the dotnet SDK is needed"; exit 1; }

# Xvfb
export DISPLAY=${DISPLAY:-:99}
pgrep -x Xvfb >/dev/null || { Xvfb $DISPLAY -screen 0 1366x768x24 >/dev/null 2>&1 & sleep 1; }

# PostgreSQL
pgver=$(ls /usr/lib/postgresql | sort -n | tail -1)
pg_lsclusters -h | grep -q online || pg_ctlcluster $pgver main start
su postgres -c "psql -q -c \"ALTER USER postgres PASSWORD 'postgres'\"" >/dev/null
su postgres -c "psql -lqt" | cut -d'|' -f1 | grep -qw centralmatriculas || su postgres -c "createdb centralmatriculas"
export PGHOST=127.0.0.1 PGUSER=postgres PGPASSWORD=postgres PGDATABASE=centralmatriculas

# The central server replacement, on a free port; the school record points at it (db/ reads central_url).
export CENTRAL_PORT=${CENTRAL_PORT:-$(python3 -c 'import socket;s=socket.socket();s.bind(("127.0.0.1",0));print(s.getsockname()[1])')}
export CENTRAL_URL="http://127.0.0.1:$CENTRAL_PORT/"
# The key the school record sends to the central (apikey header); the central server is given the same.
export CENTRAL_KEY=${CENTRAL_KEY:-$(python3 -c 'import secrets;print(secrets.token_hex(16))')}
export CENTRAL_DATA=${CENTRAL_DATA:-$PWD/.central-data}

services_load() {
  for f in db/*.sql; do [ -e "$f" ] && psql -q -v ON_ERROR_STOP=1 -v central_url="$CENTRAL_URL" -v central_key="$CENTRAL_KEY" -f "$f" >/dev/null; done
  server=stubs/CentralServer/bin/Debug/net48/CentralServer.exe
  if [ -e "$server" ]; then
    mkdir -p "$CENTRAL_DATA"
    mono "$server" "$CENTRAL_PORT" "$CENTRAL_DATA" "$CENTRAL_KEY" > /tmp/centralserver.log 2>&1 &
    export CENTRAL_PID=$!
    sleep 1
  fi
}
