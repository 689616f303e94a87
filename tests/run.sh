#!/bin/bash
# Builds every part into app/ and runs each test assembly under Mono in its own runner process (Mono crashes when one
# runner switches between several test assemblies' AppDomains). Needs a display: run it under xvfb-run.
# Ends with the plain line "N passed, N failed" from the runners' totals.
cd "$(dirname "$0")/.."
dotnet build Ivy.slnx -m:1 -nologo -v:q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
export MONO_IOMAP=all
total=0; failed=0
cd app
for dll in *Tests.dll; do
    out=$(timeout 1200 mono "$runner" "$dll" -noshadow -parallel none 2>&1)
    echo "$out" | grep -v -E '^\s+at |^\s*$'
    line=$(echo "$out" | grep -E "^\s+${dll%.dll}\s+Total:" | tail -1)
    if [ -z "$line" ]; then echo "$dll: no totals (runner ended abnormally)"; failed=$((failed + 1)); continue; fi
    t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
    f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); s=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
    total=$((total + t - s)); failed=$((failed + f + e))
done
echo "$((total - failed < 0 ? 0 : total - failed)) passed, $failed failed"
[ "$failed" -eq 0 ]
