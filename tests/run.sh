#!/usr/bin/env bash
# Starts the core-banking stand-in, builds the program and its tests, and runs the tests under
# Mono and Xvfb. The runner's exe sits in tests/bin/run, so the program's data folder is tests/bin.
set -e
cd "$(dirname "$0")/.."
bash stubs/corebanking.sh
dotnet build tests/eFASSInterface.Tests.vbproj -nologo -v q -clp:ErrorsOnly
cd tests/bin/run
status=0
MONO_IOMAP=all ODBCINI=$PWD/../../../stubs/odbc.ini xvfb-run -a mono xunit.console.exe eFASSInterface.Tests.dll \
  -parallel none -xml results.xml "$@" || status=$?
sed -n 's/.*<assembly [^>]*passed="\([0-9]*\)" failed="\([0-9]*\)".*/\1 passed, \2 failed/p' results.xml
exit $status
