#!/usr/bin/env bash
# Builds the program and its tests, and runs the tests with the xunit console runner under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/NestSw.Tests/NestSw.Tests.vbproj -nologo -v q -clp:ErrorsOnly
# The runner sits beside the tests, so the program's folder (Application.StartupPath) is theirs.
out=tests/NestSw.Tests/bin/Debug/net48
# The tests' settings are kept apart from the user's.
XDG_DATA_HOME=$(mktemp -d)
export XDG_DATA_HOME XDG_CONFIG_HOME="$XDG_DATA_HOME" MONO_IOMAP=all LANG=de_DE.UTF-8
# The fonts as the README's start command has them.
export FONTCONFIG_FILE="$PWD/src/fonts.conf"
set +e
xvfb-run -a -s "-screen 0 1920x1080x24" mono "$out/xunit.console.exe" "$out/NestSw.Tests.dll" -parallel none -noshadow 2>&1 | tee "$XDG_DATA_HOME/tests.log"
rc=${PIPESTATUS[0]}
set -e
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' "$XDG_DATA_HOME/tests.log" |
    awk '{print "tests: " $1 - $2 - $3 - $4 " passed, " $2 + $3 " failed, " $4 " skipped"}'
exit "$rc"
