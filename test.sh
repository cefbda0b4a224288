#!/usr/bin/env bash
# Builds LorleDex with its stand-ins, tests and example, then runs the example and the tests
# under Mono on a virtual display.
set -eo pipefail
cd "$(dirname "$0")"
dotnet build LorleDex.slnx -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
# The start: the example opens the page on the sample's detail frame and refreshes the layout.
timeout 120 xvfb-run -a mono example/bin/Debug/net48/Example.exe example/sample.txt "Refresh Layout" Cancel \
    | tee /dev/stderr | grep -q '"Green"'
out=$(mktemp)
status=0
timeout 1200 xvfb-run -a mono "$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/bin/Debug/net48/LorleDex.Tests.dll -noshadow 2>&1 | tee "$out" || status=$?
summary=$(grep -oE 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$out" | tail -1)
if [ -n "$summary" ]; then
    read -r total errors failed skipped <<<"$(echo "$summary" | grep -oE '[0-9]+' | tr '\n' ' ')"
    echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed, $skipped skipped"
fi
rm -f "$out"
exit $status
