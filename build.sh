#!/usr/bin/env bash
# Installs what is missing (Mono, Xvfb), builds every project of BatchXpert.sln into bin/ and runs every test
# project under tests/ with xunit's console runner under Mono. Ends on the line "N passed, N failed".
set -u
cd "$(dirname "$0")"
if ! command -v mono >/dev/null || ! command -v xvfb-run >/dev/null; then
  apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq mono-complete xvfb >/dev/null || exit 1
fi
export MONO_IOMAP=all
dotnet build BatchXpert.sln -nologo -v q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe | tail -n 1)
passed=0; failed=0; status=0
for dll in tests/*/bin/*.Tests.dll; do
  [ -e "$dll" ] || continue
  out=$(timeout 1200 xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none 2>&1); rc=$?
  echo "$out" | grep -vE '^\s*$' | tail -n 40
  line=$(echo "$out" | grep -E 'Total: [0-9]+' | tail -n 1)
  if [ -z "$line" ]; then failed=$((failed + 1)); status=1; continue; fi
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  fail=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  err=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  skip=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  passed=$((passed + total - fail - skip)); failed=$((failed + fail + err))
  [ "$rc" -eq 0 ] || status=1
done
[ "$failed" -eq 0 ] || status=1
echo "$passed passed, $failed failed"
exit $status
