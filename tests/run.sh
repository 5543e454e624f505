#!/usr/bin/env bash
# The README's test command: installs, starts the stand-ins, builds, runs the xunit tests under Xvfb,
# and ends with "N passed, N failed".
set -uo pipefail
cd "$(dirname "$0")/.."
export DEBIAN_FRONTEND=noninteractive MONO_IOMAP=all TCAAT_LICENSING_URL=http://127.0.0.1:8766
# Tools > Import Log starts notepad.exe: the Notepad stand-in (stubs/Notepad) is found on the PATH.
export PATH="$(pwd)/stubs/Notepad:$PATH"
need=""
for p in mono-complete xvfb xauth x11-utils mariadb-server unixodbc odbc-mariadb; do
  dpkg -s "$p" >/dev/null 2>&1 || need="$need $p"
done
if [ -n "$need" ]; then apt-get update -qq && apt-get install -y -qq $need >/dev/null || exit 1; fi
[ -x stubs/Accounting/start.sh ] && { bash stubs/Accounting/start.sh || exit 1; }
dotnet build tests/TCAAT.Tests.vbproj -nologo -v q 2>&1 | grep -E "error|Build succeeded" | sort -u | tail -40
[ -f tests/bin/Debug/net48/TCAAT.Tests.dll ] || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls -d ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48 2>/dev/null)
repo=$(pwd)
# The code's C:\ProgramData\... literals are relative paths under Mono: run where C:/ProgramData is the
# machine-wide data folder (CommonApplicationData, /usr/share under Mono).
run=/var/tmp/tcaat-run; mkdir -p "$run/C:"; ln -sfn /usr/share "$run/C:/ProgramData"; cd "$run"
mkdir -p "$repo/tests/bin/Debug/net48/C:"; ln -sfn /usr/share "$repo/tests/bin/Debug/net48/C:/ProgramData"
out=$(mktemp)
# One run of the suite into $out. Mono can abort in libgdiplus (a font or region freed twice) and then hang in
# its crash reporter: the runner is stopped 30 s after its summary or Mono's crash report, or after 30 minutes.
# -noappdomain: unloading a test domain under Mono can deadlock when a timer thread is aborted mid-sort.
run_suite() {
  HOME=$(mktemp -d) LC_ALL=en_IN.UTF-8 xvfb-run -a -s "-screen 0 1280x800x24" mono "$runner/xunit.console.exe" "$repo/tests/bin/Debug/net48/TCAAT.Tests.dll" -parallel none -noshadow -noappdomain 2>&1 | tee "$out" &
  local start=$SECONDS
  while kill -0 $! 2>/dev/null && ! grep -qE "TCAAT.Tests  *Total: [0-9]|Native Crash Reporting" "$out" && [ $((SECONDS - start)) -lt 1800 ]; do sleep 5; done
  for _ in $(seq 1 30); do kill -0 $! 2>/dev/null || break; sleep 1; done
  # A child of the crashed runner can keep the pipe open: tee is stopped too.
  pkill -9 -f "xunit.console.exe $repo/tests" 2>/dev/null; sleep 2; kill -9 $! 2>/dev/null; wait $!
}
run_suite
# A run that ended without its summary and with no failed test is run once more, on the sample company reloaded;
# that second run is the one reported. A run that reported a failed test is never run again.
if ! grep -q "TCAAT.Tests  *Total: [0-9]" "$out" && ! grep -q "\[FAIL\]" "$out"; then
  echo "tests/run.sh: the test runner ended without its summary and with no failed test; the suite is run once more and that run is reported."
  (cd "$repo" && bash stubs/Accounting/start.sh reset) >/dev/null
  run_suite
fi
total=$(grep -oE "Total: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
failed=$(grep -oE "Failed: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
errors=$(grep -oE "Errors: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
skipped=$(grep -oE "Skipped: [0-9]+" "$out" | tail -1 | grep -oE "[0-9]+")
total=${total:-0}; failed=$(( ${failed:-1} + ${errors:-0} )); skipped=${skipped:-0}
passed=$(( total - failed - skipped ))
[ "$total" -gt 0 ] || failed=1
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
