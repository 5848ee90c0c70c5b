#!/bin/bash
# Builds the add-in and its tests and runs every test under Mono in a virtual X display.
cd "$(dirname "$0")"
if [ -e stubs/erp/start ]; then bash stubs/erp/start || exit 1; fi
dotnet build tests -nologo -v q || exit 1

packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
runner=$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
# Mono now and then hangs on exit after the runner has printed its summary (the tests' forms
# thread still waits for window events): the run is bounded, and one that was stopped after its
# summary is judged by that summary.
timeout -k 10 300 xvfb-run -a mono "$runner" tests/bin/Debug/net48/DALVEVIO.Tests.dll -noshadow -appdomains denied | tee tests/bin/run.log
status=${PIPESTATUS[0]}
if [ "$status" = 124 ] && grep -q "Total: [0-9]*, Errors: 0, Failed: 0," tests/bin/run.log; then status=0; fi

# The runner's summary as one plain line: "tests: N passed, N failed".
sed -n 's/.*Total: \([0-9]*\), Errors: \([0-9]*\), Failed: \([0-9]*\), Skipped: \([0-9]*\).*/\1 \2 \3 \4/p' tests/bin/run.log |
  awk '{ t += $1; e += $2; f += $3; s += $4 } END { if (NR) printf "tests: %d passed, %d failed, %d skipped\n", t - f - s, f + e, s }'
exit $status
