#!/bin/sh
# Builds every part, makes media/ with run.sh, then runs all tests under Xvfb.
set -e
cd "$(dirname "$0")"
dotnet build Syralia.slnx
./run.sh
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
MONO_CONFIG=$PWD/bin/mono.config xvfb-run -a mono "$runner" tests/*/bin/Debug/*.Tests.dll -parallel none -noshadow
