#!/usr/bin/env bash
# Builds CalvaTo, its stand-ins and its tests, and runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q
cd tests/bin/Debug/net48
xvfb-run -a -s "-screen 0 1280x1024x24" \
    mono ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe Tests.dll -parallel none
