#!/usr/bin/env bash
# Restores and builds every project, then runs both test assemblies under Mono (inside xvfb-run).
# Its last line is "N passed, N failed"; its exit code is the tests' result.
set -u
cd "$(dirname "$0")"
for project in 002_My/src/App.vbproj 001_Ellenor/tests 003_normeTix/tests; do
    dotnet build "$project" -nologo -clp:ErrorsOnly || exit 1
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
export MONO_IOMAP=all
out=$(mktemp)
# -noappdomain: Mono can deadlock unloading a test domain while a timer thread is still running.
xvfb-run -a mono "$runner" 001_Ellenor/tests/bin/Debug/net48/Ellenor.Tests.dll \
    003_normeTix/tests/bin/Debug/net48/normeTix.Tests.dll -noshadow -noappdomain > "$out" 2>&1
code=$?
cat "$out"
awk '/Total: *[0-9]+, Errors/ { gsub(/[^0-9 ]/, " "); split($0, n, " +"); i = (n[1] == "" ? 2 : 1)
         t += n[i]; e += n[i + 1]; f += n[i + 2]; s += n[i + 3] }
     END { printf "%d passed, %d failed\n", t - e - f - s, e + f }' "$out"
rm -f "$out"
exit "$code"
