#!/usr/bin/env bash
# Installs what is missing (Mono, Xvfb, gcc, CUPS with a PDF printer), builds every project of BatchXpert.sln into
# bin/ and runs every test project under tests/ with xunit's console runner under Mono. Ends on the line
# "N passed, N failed".
set -u
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null || ! command -v gcc >/dev/null || ! command -v cupsd >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb gcc cups printer-driver-cups-pdf >/dev/null || exit 1
fi
# the printer stand-in: CUPS with one PDF printer "PDF" as the default (its files land in ~/PDF)
if ! lpstat -p PDF >/dev/null 2>&1; then
  lpstat -r 2>/dev/null | grep -q 'is running' || cupsd
  for i in $(seq 40); do lpstat -r 2>/dev/null | grep -q 'is running' && break; sleep 0.5; done
  lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null && lpoptions -d PDF >/dev/null
fi
export MONO_IOMAP=all
dotnet build BatchXpert.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
passed=0; failed=0; status=0
# the tests start from an empty user data folder, as on a new machine
export XDG_DATA_HOME="$(mktemp -d)"
for dll in tests/*/bin/*.Tests.dll; do
  [ -e "$dll" ] || continue
  log=$(mktemp)
  # to a file, not a pipe: a server that a test leaves behind must not hold the run open
  for try in 1 2; do  # a second try only where the virtual display could not be opened
    timeout -k 10 600 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none >"$log" 2>&1 </dev/null; rc=$?
    grep -q "Could not open display" "$log" || break
  done
  grep -vE '^\s*$|^ALSA lib' "$log" | tail -n 40
  line=$(grep -E 'Total: [0-9]+' "$log" | tail -n 1); rm -f "$log"
  if [ -z "$line" ]; then failed=$((failed + 1)); status=1; continue; fi
  num() { echo "$line" | grep -oE "$1: [0-9]+" | grep -oE '[0-9]+' || echo 0; }
  total=$(num Total); fail=$(num Failed); err=$(num Errors); skip=$(num Skipped)
  passed=$((passed + total - fail - skip)); failed=$((failed + fail + err))
  [ "$rc" -eq 0 ] || status=1
done
[ "$failed" -eq 0 ] || status=1
echo "$passed passed, $failed failed"
exit $status
