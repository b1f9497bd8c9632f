#!/usr/bin/env bash
# Builds the program and its tests, and runs the tests with the xunit console runner under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/NestSw.Tests/NestSw.Tests.vbproj -nologo -v q -clp:ErrorsOnly
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all LANG=de_DE.UTF-8
set +e
xvfb-run -a -s "-screen 0 1920x1080x24" mono "$runner" tests/NestSw.Tests/bin/Debug/net48/NestSw.Tests.dll -parallel none -noshadow 2>&1 | tee /tmp/nestsw-tests.log
rc=${PIPESTATUS[0]}
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' /tmp/nestsw-tests.log |
    awk '{print "tests: " $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped"}'
exit "$rc"
