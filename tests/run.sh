#!/usr/bin/env bash
# Builds the program and its tests, then runs the tests under Mono on a virtual display, with a
# settings folder (HOME) of their own. Prints "N passed, N failed" and fails when a test fails.
set -euo pipefail
cd "$(dirname "$0")/.."
dotnet build tests/VMGtoEML.Tests.vbproj -nologo -v q
runner="$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
out=$(mktemp)
set +e
HOME=$(mktemp -d) TZ=Asia/Tokyo MONO_IOMAP=all xvfb-run -a mono "$runner" tests/bin/Debug/net48/VMGtoEML.Tests.dll -noappdomain 2>&1 | tee "$out"
status=${PIPESTATUS[0]}
set -e
summary=$(grep -E 'Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+' "$out" | tail -n 1)
total=$(sed -E 's/.*Total: ([0-9]+).*/\1/' <<<"$summary")
errors=$(sed -E 's/.*Errors: ([0-9]+).*/\1/' <<<"$summary")
failed=$(sed -E 's/.*Failed: ([0-9]+).*/\1/' <<<"$summary")
skipped=$(sed -E 's/.*Skipped: ([0-9]+).*/\1/' <<<"$summary")
echo "$((total - errors - failed - skipped)) passed, $((failed + errors)) failed"
[ -n "$summary" ] && [ "$status" = 0 ] && [ "$total" -gt 0 ]
