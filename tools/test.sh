#!/bin/bash
# Builds every project of PelveNia.slnx, starts the local peers the tests need (tools/peers.sh),
# runs each tests/*/ assembly under Mono with xunit.runner.console and prints "N passed, N failed".
cd "$(dirname "$0")/.."
export MONO_IOMAP=all
dotnet build PelveNia.slnx -v:q -nologo || { echo "0 passed, 1 failed"; exit 1; }
bash tools/peers.sh start
runner=~/.nuget/packages/xunit.runner.console/2.9.3/tools/net472/xunit.console.exe
passed=0; failed=0
for dll in tests/*/bin/Debug/net48/*.Tests.dll; do
  out=$(mono "$runner" "$dll" -noshadow 2>&1); echo "$out"
  line=$(echo "$out" | grep -o 'Total: [0-9]*, Errors: [0-9]*, Failed: [0-9]*, Skipped: [0-9]*' | tail -1)
  if [ -z "$line" ]; then failed=$((failed+1)); continue; fi
  read total errors fails skipped <<<"$(echo "$line" | grep -o '[0-9]\+' | tr '\n' ' ')"
  passed=$((passed+total-fails-skipped)); failed=$((failed+fails+errors))
done
echo "$passed passed, $failed failed"
[ "$failed" -eq 0 ]
