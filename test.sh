#!/usr/bin/env bash
# Builds the whole suite and runs every test assembly with xunit's net48 console runner under
# mono. Needs a display (DISPLAY, e.g. Xvfb). Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
if ! dotnet build suite.sln -nologo -v q; then
    echo "0 passed, 1 failed"
    exit 1
fi
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
mono "$runner" */tests/bin/Debug/net48/*.Tests.dll -parallel none -noshadow | tee test.log
rc=${PIPESTATUS[0]}
awk '/Total: [0-9]+, Errors:/ { gsub(",", ""); t += $3; e += $5; f += $7; s += $9 }
     END { printf "%d passed, %d failed\n", t - e - f - s, f + e }' test.log
[ "$rc" -eq 0 ] && ! grep -q "Total: 0," test.log
