#!/bin/bash
# Builds the program, the library and their tests, sets up the stand-ins the tests use, runs both
# test suites under Mono (the program's under Xvfb) and prints "N passed, N failed".
set -u
cd "$(dirname "$0")"
root=$(pwd)
export MONO_IOMAP=all

dotnet build -nologo -v q 001_SOXBackup/SOXBackup.Tests/SOXBackup.Tests.vbproj || exit 1
dotnet build -nologo -v q 002_LansaTraDBTestLib/LansaTraDBTestLib.Tests/LansaTraDBTestLib.Tests.csproj || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)

# Sage 300 stand-in: a sample site for the tests.
rm -rf "$root/.tools/site"
stubs/Sage300/setup-site.sh "$root/.tools/site" >/dev/null || exit 1

passed=0; failed=0
run() {
  out=$("$@" -noshadow -parallel none 2>&1)
  echo "$out"
  line=$(echo "$out" | grep -E "Total: [0-9]+" | tail -1)
  if [ -z "$line" ]; then failed=$((failed + 1)); return; fi
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/')
  bad=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+), Failed: ([0-9]+), Skipped: ([0-9]+).*/\1 + \2 + \3/')
  bad=$((bad))
  passed=$((passed + total - bad)); failed=$((failed + bad))
}
run mono "$runner" 002_LansaTraDBTestLib/LansaTraDBTestLib.Tests/bin/Debug/net48/LansaTraDBTestLib.Tests.dll
run xvfb-run -a mono "$runner" 001_SOXBackup/SOXBackup.Tests/bin/Debug/net48/SOXBackup.Tests.dll
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
