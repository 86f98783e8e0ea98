#!/usr/bin/env bash
# Builds the whole suite and runs every test assembly with xunit's net48 console runner under
# mono. Needs a display (DISPLAY, e.g. Xvfb). Ends with the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all LANG=de_DE.UTF-8
if ! dotnet build suite.sln -nologo -v q; then
    echo "0 passed, 1 failed"
    exit 1
fi
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# libptyline.so gives the GPS stand-in's pseudo-terminal the modem lines SerialPort sets.
LD_PRELOAD=$PWD/002_GalsaTix/src/bin/Debug/net48/libptyline.so \
    mono "$runner" */tests/bin/Debug/net48/*.Tests.dll -parallel none -noshadow | tee test.log
rc=${PIPESTATUS[0]}
awk '/Total: *[0-9]+, Errors:/ { x = substr($0, index($0, "Total:")); gsub(/[^0-9.]+/, " ", x)
                                split(x, n, " "); t += n[1]; e += n[2]; f += n[3]; s += n[4] }
     END { printf "%d passed, %d failed\n", t - e - f - s, f + e }' test.log
[ "$rc" -eq 0 ] && ! grep -Eq "Total: +0," test.log
