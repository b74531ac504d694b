#!/bin/bash
# Builds GarraVia, the regedit stand-in and the tests, then runs the tests under Xvfb with the
# stand-ins of stubs/ on PATH.
set -e
cd "$(dirname "$0")"
dotnet build stubs/regedit/regedit.vbproj
dotnet build tests/GarraVia.Tests.vbproj
export PATH="$PWD/stubs:$PATH" MONO_IOMAP=all
xvfb-run -a -s "-screen 0 1280x800x24" mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/GarraVia.Tests.dll
