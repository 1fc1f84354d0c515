#!/bin/bash
# Builds the site and its tests and runs every test; the site tests start the site with start.sh.
set -e
cd "$(dirname "$0")"
dotnet build tests -v q -nologo
mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests/bin/Tests.dll -noshadow
