#!/usr/bin/env bash
# Builds every project, starts the stand-ins and runs all test assemblies under Mono.
set -eu
cd "$(dirname "$0")/.."
dotnet build EDKB.slnx -v q -nologo
bash stubs/standins.sh start
trap 'bash stubs/standins.sh stop' EXIT
export MONO_IOMAP=all
pakete=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
log=$(mktemp)
set +e
mono "$pakete/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/*/bin/Debug/net48/*.Tests.dll -parallel none | tee "$log"
rc=${PIPESTATUS[0]}
set -e
# the plain closing line: passed and failed over all assemblies
awk '/Total: *[0-9]+, Errors/ && !/GRAND/ { for (i = 1; i < NF; i++) n[$i] += $(i+1) }
     END { printf "%d passed, %d failed, %d skipped\n", n["Total:"]-n["Errors:"]-n["Failed:"]-n["Skipped:"], n["Errors:"]+n["Failed:"], n["Skipped:"] }' "$log"
rm -f "$log"
exit $rc
