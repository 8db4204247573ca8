#!/usr/bin/env bash
# Builds every project of OASIS.slnx, then runs the validation tests (without a display, so that
# a message box fails instead of waiting) and the printing tests (under Xvfb).
set -u
cd "$(dirname "$0")"
dotnet build OASIS.slnx -nologo -v q -clp:ErrorsOnly || exit 1
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net452/xunit.console.exe
export MONO_IOMAP=all
log=$(mktemp)
status=0
env -u DISPLAY timeout 900 mono "$runner" tests/ValidationTests/bin/Debug/net48/ValidationTests.dll 2>&1 | tee -a "$log"
[ "${PIPESTATUS[0]}" -eq 0 ] || status=1
timeout 1200 xvfb-run -a mono "$runner" tests/PrintingTests/bin/Debug/net48/PrintingTests.dll 2>&1 | tee -a "$log"
[ "${PIPESTATUS[0]}" -eq 0 ] || status=1
awk '/Total:/ { gsub(",", ""); t += $3; e += $5; f += $7; s += $9 }
     END { printf "%d passed, %d failed\n", t - e - f - s, e + f }' "$log"
exit $status
