#!/bin/bash
# Builds the solution and runs the tests against PostgreSQL and the central server replacement.
set -e
cd "$(dirname "$0")/.."
source scripts/services.sh
dotnet build CentralMatriculas.sln -v q -nologo
services_load
rm -rf .testresults
set +e
dotnet test CentralMatriculas.sln --no-build --logger "trx;LogFileName=results.trx" --results-directory .testresults
rc=$?
[ -n "$CENTRAL_PID" ] && kill $CENTRAL_PID 2>/dev/null
python3 - <<'PY'
import glob, re
p = f = 0
for t in glob.glob('.testresults/*.trx'):
    s = open(t, encoding='utf-8-sig').read()
    m = re.search(r'<Counters [^>]*', s)
    if m:
        p += int(re.search(r'passed="(\d+)"', m.group(0)).group(1))
        f += int(re.search(r'failed="(\d+)"', m.group(0)).group(1))
print(f"{p} passed, {f} failed")
PY
exit $rc
