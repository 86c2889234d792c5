#!/usr/bin/env bash
# Builds every project of Solution.sln and runs every test assembly under Xvfb and Mono.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Solution.sln
export MONO_IOMAP=all
# The tests' own settings file and log, not the user's.
export XDG_CONFIG_HOME="$(mktemp -d)"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
status=0
# One process for each test assembly: Mono's Windows Forms does not take several in one process well.
for tests in */tests/bin/Debug/net48/*.Tests.dll; do
    xvfb-run -a mono "$runner" "$tests" | tee -a "$XDG_CONFIG_HOME/out.txt" || status=$?
done
awk '/Total: /{gsub(",","");for(i=1;i<=NF;i++){if($i=="Total:")t+=$(i+1);if($i=="Errors:"||$i=="Failed:")f+=$(i+1)}} END{print t-f " passed, " f+0 " failed"}' "$XDG_CONFIG_HOME/out.txt"
exit $status
