#!/usr/bin/env bash
# Builds the library, the stand-ins, the example and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build tests/comsapbietwadprop3.Tests.vbproj -nologo -v q -clp:ErrorsOnly
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$RUNNER" tests/bin/Debug/net48/comsapbietwadprop3.Tests.dll -parallel none
