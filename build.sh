#!/bin/sh
# Builds the three programs, the test library and the coredll stand-in into bin/, then runs every test.
set -e
cd "$(dirname "$0")"
dotnet build Wis2All.slnx
gcc -shared -fPIC -o bin/coredll.dll stubs/coredll.c
cp stubs/disconnect.exe bin/
MONO_IOMAP=all xvfb-run -a mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" bin/Tests.dll -noshadow -appdomains denied -parallel none "$@"
