#!/bin/sh
# The test command: builds zenbeRex and its tests, readies the stand-ins beside the tests and runs
# them under Xvfb, their web requests going through the channel's stand-in server.
set -e
top=$(cd "$(dirname "$0")" && pwd)
dotnet build "$top/tests" -v q --nologo
"$top/stubs/setup" "$top/tests/bin/Debug/net48"
cd "$top/tests/bin/Debug/net48"
http_proxy=http://127.0.0.1:8094 xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" zenbeRex.Tests.dll -noshadow
