#!/usr/bin/env bash
# Builds every project of the solution, then runs all test assemblies under Mono and Xvfb.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build GCA5.sln -c Release -nologo -v q
packages=$(dotnet nuget locals global-packages -l | sed 's/^global-packages: //')
runner="$packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
MONO_IOMAP=all xvfb-run -a mono "$runner" tests/*/bin/Release/net48/*.Tests.dll -parallel none
