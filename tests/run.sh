#!/bin/bash
# Builds every part into app/ and runs the tests in a copy of it, with the stand-ins in place (stubs/install.sh), each
# test assembly in its own runner process, started from the application folder as the program is (Mono crashes when
# one runner switches between several test assemblies). Needs a display: run it under xvfb-run.
# Ends with the plain line "N passed, N failed" from the runners' totals.
cd "$(dirname "$0")/.."
dotnet build Ivy.slnx -m:1 -nologo -v:q -clp:ErrorsOnly || { echo "0 passed, 1 failed"; exit 1; }
runner=$(dirname "$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)")
work=$(mktemp -d)
cp -r app "$work/app"
bash stubs/install.sh "$work/app"
cp "$runner"/xunit.console.exe "$runner"/xunit.console.exe.config "$runner"/xunit.runner.*.dll "$work/app/"
export MONO_IOMAP=all MONO_REGISTRY_PATH="$work/registry" PATH="$PWD/stubs/bin:$PATH" IVY_OPENED_LOG="$work/opened.txt"
total=0; failed=0
cd "$work/app"
for dll in *Tests.dll; do
    # into a file, not through $(...): a process that a runner ending abnormally leaves behind keeps a pipe open
    timeout -s QUIT -k 20 900 mono xunit.console.exe "$dll" -noshadow -noappdomain -parallel none >"$work/out.txt" 2>&1
    out=$(cat "$work/out.txt")
    echo "$out" | grep -v -E '^\s+at |^\s*$'
    line=$(echo "$out" | grep -E "^\s+${dll%.dll}\s+Total:" | tail -1)
    if [ -z "$line" ]; then echo "$dll: no totals (runner ended abnormally)"; failed=$((failed + 1)); continue; fi
    t=$(echo "$line" | sed -E 's/.*Total: ([0-9]+).*/\1/'); e=$(echo "$line" | sed -E 's/.*Errors: ([0-9]+).*/\1/')
    f=$(echo "$line" | sed -E 's/.*Failed: ([0-9]+).*/\1/'); s=$(echo "$line" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
    total=$((total + t - s)); failed=$((failed + f + e))
done
cd /; rm -rf "$work"
echo "$((total - failed < 0 ? 0 : total - failed)) passed, $failed failed"
[ "$failed" -eq 0 ]
