#!/usr/bin/env bash
# Builds everything and runs the tests under Mono and Xvfb; ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")"
dotnet build HPP.sln -v q -nologo || exit 1
log=$(mktemp)
runner=$(ls "$(dotnet nuget locals global-packages --list | sed 's/^[^:]*: //')"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
for try in 1 2 3; do
  MONO_IOMAP=all xvfb-run -a mono "$runner" tests/HPP.Tests/bin/Debug/HPP.Tests.dll -noshadow -parallel none "$@" | tee "$log"
  status=${PIPESTATUS[0]}
  # Xvfb now and then fails to give a display; the run is then repeated.
  grep -q "Could not open display" "$log" || break
done
# Skipped tests count as neither passed nor failed.
awk -F'[:,] *' '/Total: [0-9]/{t+=$2; f+=$4+$6; s+=$8} END{printf "%d passed, %d failed\n", t-f-s, f}' "$log"
exit $status
