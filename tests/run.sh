#!/usr/bin/env bash
# Builds every part and runs all test projects under Mono (Xvfb for the forms).
# Prints "N passed, N failed" at the end and exits non-zero when any test fails.
set -u
cd "$(dirname "$0")/.."
dotnet build Garmeria.sln -v q -nologo || exit 1
packages=${NUGET_PACKAGES:-$HOME/.nuget/packages}
runner="$packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe"
# The program keeps its settings and files under the user's folders: give the tests fresh ones.
export HOME=$(mktemp -d) XDG_CONFIG_HOME= MONO_IOMAP=all
# The stand-ins for host programs (Explorer) are found on the PATH.
export PATH="$PWD/stubs:$PATH"
rc=0; passed=0; failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  out=$(xvfb-run -a mono "$runner" "$dll" -noshadow -parallel none 2>&1); code=$?
  echo "$out"
  [ $code -eq 0 ] || rc=1
  line=$(echo "$out" | grep -E 'Total: [0-9]+' | tail -1)
  t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
  e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/'); k=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  [ -n "$line" ] || { t=0; f=1; e=0; k=0; }
  passed=$((passed + t - f - k)); failed=$((failed + f + e))
done
echo "$passed passed, $failed failed"
exit $rc
