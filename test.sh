#!/usr/bin/env bash
# Builds every part and runs the test suite under Mono (inside a virtual display for the forms).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build TeamTexter.slnx -nologo -v:q
packages=$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')
# The runner is started from the tests' folder, so the program's "program folder" is that folder.
bin=tests/TeamTexter.Tests/bin/Debug/net48
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/* "$bin"/
export MONO_IOMAP=all
status=0
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$bin"/xunit.console.exe "$bin"/TeamTexter.Tests.dll -parallel none -noappdomain | tee test-output.txt || status=$?
# The plain closing line: passed and failed counts from the runner's summary.
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' test-output.txt |
    awk '{ print $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped" }'
rm -f test-output.txt
exit $status
