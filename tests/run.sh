#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono on a virtual display.
# Needs the dotnet SDK and Debian's mono-devel, xvfb, xdotool, gcc and chromium (the preview page is checked in it).
set -uo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/cyretiaUtils5.Tests.vbproj -c Release -nologo -v q && dotnet build examples/PluginExample/PluginExample.vbproj -c Release -nologo -v q || exit 1
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
# The registry stand-in keeps its keys under HOME: the tests get a fresh, empty one.
export HOME="$(mktemp -d)"
out="$(mktemp)"
timeout 1200 xvfb-run -a -s "-screen 0 1280x1024x24" mono "$runner" tests/bin/Release/net48/cyretiaUtils5.Tests.dll -noshadow 2>&1 | tee "$out"
summary="$(grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' "$out" | tail -1)"
read -r total errors failed skipped <<<"$(echo "$summary" | grep -o '[0-9]\+' | tr '\n' ' ')"
if [ -z "${total:-}" ]; then echo "0 passed, 1 failed"; exit 1; fi
echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed"
[ "$((failed + errors))" -eq 0 ] && [ "$total" -gt 0 ]
