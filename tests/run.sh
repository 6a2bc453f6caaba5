#!/usr/bin/env bash
# Builds the program and the tests, starts the SQL Server stand-in on a fresh database folder (db-test),
# runs the tests under Xvfb, and stops the stand-in again.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/Tests.vbproj -v q -nologo
rm -rf db-test
trap 'stubs/standin.sh stop db-test' EXIT
stubs/standin.sh start db-test
LANG=tr_TR.UTF-8 xvfb-run -a mono tests/bin/Debug/net48/Tests.exe
