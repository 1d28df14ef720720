#!/usr/bin/env bash
# Builds the solution and runs every test assembly under Mono (call it inside Xvfb: see README.md).
set -eu
cd "$(dirname "$0")/.."
dotnet build Miralix.sln -nologo -v q -clp:ErrorsOnly
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
home=$(mktemp -d)   # the program writes its registry and books under HOME
HOME=$home MONO_IOMAP=all mono --debug "$runner" tests/*/bin/Debug/*.Tests.dll -noshadow -parallel none | tee /tmp/xunit.out
rc=${PIPESTATUS[0]}
awk '/Total: +[0-9]+, Errors: +[0-9]+, Failed: +[0-9]+/ {
  for (i = 1; i <= NF; i++) { v = $(i+1); gsub(",", "", v); if ($i == "Total:") t += v; if ($i == "Errors:") e += v; if ($i == "Failed:") f += v; if ($i == "Skipped:") s += v }
} END { printf "%d passed, %d failed, %d skipped\n", t - f - e - s, f + e, s }' /tmp/xunit.out
exit $rc
