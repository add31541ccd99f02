#!/bin/bash
# Builds everything and runs the tests under Xvfb; the last line is "N passed, N failed".
source "$(dirname "${BASH_SOURCE[0]}")/../scripts/setup.sh"
dotnet build tests/BasicDemo.Tests.vbproj -c Release -nologo -v q
cd tests/bin/Release/net48
source ../../../../scripts/stage.sh --scale 40
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
set +e
in_stage_namespace xvfb-run -a -s "-screen 0 1280x800x24" env LD_PRELOAD="$PTY_SHIM" mono "$runner" BasicDemo.Tests.dll -noshadow -parallel none -verbose | tee /tmp/basicdemo-tests.log
status=${PIPESTATUS[0]}
summary=$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' /tmp/basicdemo-tests.log | tail -1)
read -r total errors failed skipped <<<"$(echo "$summary" | tr -dc '0-9 ' | tr -s ' ')"
echo "$((total - errors - failed - skipped)) passed, $((errors + failed)) failed"
[ -n "$summary" ] && exit $status || exit 1
