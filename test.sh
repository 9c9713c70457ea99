#!/bin/bash
# Builds the program and its tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
export MONO_IOMAP=all
dotnet build tests/ZallaLorMathResourceStudio6.Tests -nologo -v q
xvfb-run -a mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe \
  tests/ZallaLorMathResourceStudio6.Tests/bin/Debug/net48/ZallaLorMathResourceStudio6.Tests.dll
