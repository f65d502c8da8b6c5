#!/bin/sh
# Builds every part, makes media/ with run.sh, then runs all tests under Xvfb.
# The tests run with HOME=bin/: Mono's file dialog remembers its last folder in ~/.mono, and
# starts from a folder an earlier run left (or a missing ~/Desktop) rather than the path typed.
set -e
cd "$(dirname "$0")"
dotnet build Syralia.slnx
./run.sh
runner=${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe
HOME=$PWD/bin MONO_CONFIG=$PWD/bin/mono.config xvfb-run -a mono "$runner" tests/*/bin/Debug/*.Tests.dll -parallel none -noshadow
