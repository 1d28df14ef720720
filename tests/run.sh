#!/usr/bin/env bash
# Builds the solution and runs every test assembly under Mono (call it inside Xvfb: see README.md).
# The program's tests (Miralix.Tests) run one test per process, each with a HOME of its own, since the
# program keeps its registry, books and database under HOME and its state in shared modules. They run without an
# AppDomain of their own: unloading one under Mono aborts its timer thread, and the runner's exit then hangs.
set -eu
cd "$(dirname "$0")/.."
dotnet build Miralix.sln -nologo -v q -clp:ErrorsOnly
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
set +e
: > /tmp/xunit.out
rc=0
libs=$(ls tests/*/bin/Debug/*.Tests.dll | grep -v Miralix.Tests)
HOME=$(mktemp -d) MONO_IOMAP=all mono --debug "$runner" $libs -noshadow -parallel none | tee -a /tmp/xunit.out
[ "${PIPESTATUS[0]}" = 0 ] || rc=1
for method in $(awk '/^Public Class [A-Za-z]*Tests/ {c=$3} /<Fact>/ {f=1; next} f && /Public Sub/ {sub(/\(.*/, "", $3); print c "." $3; f=0}' tests/Miralix.Tests/*.vb); do
  HOME=$(mktemp -d) MONO_IOMAP=all timeout 600 mono --debug "$runner" tests/Miralix.Tests/bin/Debug/Miralix.Tests.dll \
    -noshadow -noappdomain -parallel none -method "Miralix.Tests.$method" | tee -a /tmp/xunit.out
  [ "${PIPESTATUS[0]}" = 0 ] || rc=1
done
awk '/Total: +[0-9]+, Errors: +[0-9]+, Failed: +[0-9]+/ {
  for (i = 1; i <= NF; i++) { v = $(i+1); gsub(",", "", v); if ($i == "Total:") t += v; if ($i == "Errors:") e += v; if ($i == "Failed:") f += v; if ($i == "Skipped:") s += v }
} END { printf "%d passed, %d failed, %d skipped\n", t - f - e - s, f + e, s }' /tmp/xunit.out
exit $rc
