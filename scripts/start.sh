#!/bin/bash
# Builds and starts the program under Xvfb, with PostgreSQL and the central server replacement.
set -e
cd "$(dirname "$0")/.."
source scripts/services.sh
dotnet build CentralMatriculas.sln -v q -nologo
services_load
mono src/bin/Debug/net48/CentralMatriculas.exe
