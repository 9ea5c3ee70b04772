#!/usr/bin/env bash
# Builds the library, the stand-ins, the example and the tests, then runs the tests under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build example/Example.vbproj -nologo -v q -clp:ErrorsOnly
dotnet build tests/comsapbietwadprop3.Tests.vbproj -nologo -v q -clp:ErrorsOnly
RUNNER="$(dotnet nuget locals global-packages -l | sed 's/^[^:]*: *//')/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
# The tests run in the runner's own domain: Mono can hang unloading a test domain while it aborts the domain's
# timer thread, and the same abort at exit can turn the exit code to 1 after all passed, so the summary decides.
xvfb-run -a -s "-screen 0 1280x1024x24" mono "$RUNNER" tests/bin/Debug/net48/comsapbietwadprop3.Tests.dll -parallel none -noappdomain | tee tests/bin/run.log || true
grep -Eq "Total: [1-9][0-9]*, Errors: 0, Failed: 0," tests/bin/run.log
