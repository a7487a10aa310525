#!/usr/bin/env bash
# Builds the program, the stand-ins in stubs/ and the tests, then runs the tests under Mono on a
# virtual display, with the stand-in library that lets SerialPort open a pseudo-terminal.
set -eu
top=$(cd "$(dirname "$0")/.." && pwd)
cd "$top"
gcc -shared -fPIC -O2 -o stubs/ptyioctl.so stubs/ptyioctl.c -ldl
dotnet build stubs/Instrument/Instrument.vbproj -nologo -v q
dotnet build tests/CheckPoint4setup.Tests.vbproj -nologo -v q
runner=$(ls "${NUGET_PACKAGES:-$HOME/.nuget/packages}"/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe)
xvfb-run -a env LD_PRELOAD="$top/stubs/ptyioctl.so" mono "$runner" tests/bin/Debug/net48/CheckPoint4setup.Tests.dll "$@"
