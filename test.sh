#!/usr/bin/env bash
# Builds every program into build/ and the tests, then runs the tests under Xvfb.
# Extra arguments go to nunit3-console, e.g. ./test.sh --where "class == HelperTests".
set -eu
cd "$(dirname "$0")"
dotnet build tests/calvorio.Tests.vbproj -nologo -v quiet -clp:ErrorsOnly
export MONO_IOMAP=all
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
log=$(mktemp)
status=0
xvfb-run -a -s "-screen 0 1600x1000x24 -noreset" mono "$packages/nunit.consolerunner/3.22.0/tools/nunit3-console.exe" \
    tests/bin/Debug/net48/calvorio.Tests.dll --inprocess --noresult "$@" | tee "$log" || status=$?
# The closing line in the plain form: N passed, N failed
sed -n 's/^ *Test Count: [0-9]*, Passed: \([0-9]*\), Failed: \([0-9]*\).*/\1 passed, \2 failed/p' "$log" | tail -1
rm -f "$log"
exit $status
