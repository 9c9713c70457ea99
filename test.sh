#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
# Windows Forms under Mono is not safe across threads, so the test collections run one at a time.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
# Saved options go to a folder of the run's own, so that options a user saved don't change what the tests see.
export XDG_CONFIG_HOME=$(mktemp -d)
dotnet build tests/ZallaLorMathResourceStudio6.Tests -nologo -v q
out=$(mktemp)
rc=0
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
  tests/ZallaLorMathResourceStudio6.Tests/bin/Debug/net48/ZallaLorMathResourceStudio6.Tests.dll -parallel none | tee "$out" || rc=$?
# The closing line in the plain form: "N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$out" |
  awk '{ print "tests: " ($1 - $2 - $3 - $4) " passed, " ($2 + $3) " failed, " $4 " skipped" }'
rm -f "$out"
exit $rc
