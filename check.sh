#!/bin/bash
# Builds everything and runs every test under Xvfb (see README.md). The CRITERIA stand-in server
# must be running: stubs/criteria/setup.sh starts it.
set -uo pipefail
cd "$(dirname "$0")"
export LANG=it_IT.UTF-8 MONO_IOMAP=all ODBCSYSINI="$PWD/stubs/criteria" PGHOST=127.0.0.1
dotnet build Statistiche.slnx -nologo -v q || exit 1
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/nunit.consolerunner/3.16.3/tools/nunit3-console.exe"
result=tests/bin/TestResult.xml
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Debug/net48/Statistiche.Tests.dll --inprocess --result="$result" "$@"
rc=$?
passed=$(grep -o -m1 '<test-run [^>]*' "$result" | grep -o ' passed="[0-9]*"' | tr -dc 0-9)
failed=$(grep -o -m1 '<test-run [^>]*' "$result" | grep -o ' failed="[0-9]*"' | tr -dc 0-9)
echo "${passed:-0} passed, ${failed:-0} failed"
exit $rc
