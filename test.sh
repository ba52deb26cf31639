#!/bin/bash
# Builds the socket component, the three programs and their tests, then runs every test under Mono.
set -e
cd "$(dirname "$0")"
for project in */tests/*.*proj; do
    dotnet build "$project" -nologo -v quiet
done
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
xvfb-run -a mono "$runner" */tests/bin/Debug/net48/*.Tests.dll -parallel none
