#!/usr/bin/env bash
# Builds the solution and runs every test assembly under tests/ with xunit.console under Mono.
# Prints one closing line "N passed, N failed"; exits non-zero when the build or a test fails.
set -u
cd "$(dirname "$0")"
export MONO_IOMAP=all
[ -f db/env.sh ] && . db/env.sh
[ -x db/start.sh ] && { db/start.sh reset || exit 1; }
dotnet build Suite.sln -nologo -v q -clp:ErrorsOnly || exit 1
runner=$(ls ~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe)
passed=0; failed=0; rc=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  xml=$(mktemp)
  # -verbose names each test as it starts, so a test that hangs past the time limit is named. A run that hangs
  # (seen now and then under Mono, not reproduced) is tried once more.
  for try in 1 2; do
    timeout 240 mono "$runner" "$dll" -noshadow -verbose -xml "$xml" > "$xml.log" 2>&1; r=$?
    [ $r = 124 ] || break
    echo "TIMEOUT in $dll at: $(grep '\[STARTING\]' "$xml.log" | tail -1)"
  done
  grep -vE "\[(STARTING|FINISHED)\]" "$xml.log"
  [ $r = 0 ] || rc=1
  rm -f "$xml.log"
  p=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' passed="[0-9]*"' | grep -o '[0-9]*')
  f=$(grep -o '<assembly [^>]*' "$xml" | grep -o ' failed="[0-9]*"' | grep -o '[0-9]*')
  passed=$((passed + ${p:-0})); failed=$((failed + ${f:-0})); rm -f "$xml"
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ] && exit $rc || exit 1
