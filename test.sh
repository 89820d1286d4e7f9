#!/usr/bin/env bash
# Builds every part and runs all test projects under Xvfb. Closes with "N passed, N failed".
set -e
cd "$(dirname "$0")"
projects="stubs/acad/acad.csproj 003_FancyWinFormApp/src/ISScad_v25.csproj"
tests=$(ls */tests/*.Tests.*proj)
for p in $projects $tests; do
  [ -f "$p" ] && dotnet build "$p" -nologo -v q -clp:ErrorsOnly
done
# The launcher finds the stand-in host as it would find an installed AutoCAD.
mono stubs/acad/bin/Debug/net48/acad.exe /register
packages=$(dotnet nuget locals global-packages -l | sed -n "s/^global-packages: //p")
runner=$(ls "$packages"xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
passed=0; failed=0
for p in $tests; do
  name=$(basename "$p" .vbproj); name=${name%.csproj}
  out=$(xvfb-run -a mono "$runner" "$(dirname "$p")/bin/Debug/net48/$name.dll" -noshadow 2>&1) || true
  echo "$out"
  line=$(echo "$out" | grep -E "^ +$name +Total:" | tail -1)
  total=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); errs=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
  fail=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); skip=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
  if [ -z "$line" ]; then failed=$((failed+1)); continue; fi
  passed=$((passed+total-fail-skip)); failed=$((failed+fail+errs))
done
echo "$passed passed, $failed failed"
[ "$failed" = 0 ]
