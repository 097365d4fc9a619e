#!/bin/bash
# Builds and starts the program under Xvfb, with PostgreSQL and the central server replacement.
set -e
cd "$(dirname "$0")/.."
source scripts/services.sh
# A window manager gives dialogs a frame, a close box and the focus back; openbox ends by itself if the display has one.
openbox >/dev/null 2>&1 &
dotnet build CentralMatriculas.sln -v q -nologo
services_load
mono src/bin/Debug/net48/CentralMatriculas.exe
