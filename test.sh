#!/usr/bin/env bash
# Builds src/, stubs/ and tests/, then runs the tests under Mono on a 240x320 Xvfb screen, with a
# scratch copy of the phone's registry stand-in (the tests change it).
set -e
cd "$(dirname "$0")"
dotnet build tests/WirelessTime.Tests.vbproj -nologo -v q
reg=$(mktemp -d)
cp -r stubs/registry/. "$reg"
export MONO_IOMAP=all MONO_REGISTRY_PATH="$reg"
runner="${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe"
timeout 900 xvfb-run -a -s "-screen 0 240x320x24" mono "$runner" tests/bin/Debug/net48/WirelessTime.Tests.dll -noshadow -parallel none "$@"
