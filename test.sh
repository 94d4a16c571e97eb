#!/usr/bin/env bash
# Builds everything and runs the tests under Mono. Windows need a display (Xvfb or a desktop).
set -eo pipefail
cd "$(dirname "$0")"
dotnet build AlviLor.slnx -c Release -nologo -v q
mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Release/net48/Tests.dll -noshadow | tee /tmp/alvilor-tests.log
awk '/Total:/ { gsub(",", ""); t = $3; e = $5; f = $7; s = $9 }
     END { printf "%d passed, %d failed, %d skipped\n", t - e - f - s, e + f, s; exit (e + f > 0 || t == 0) }' /tmp/alvilor-tests.log
