#!/usr/bin/env bash
# Builds ssMulti, the stand-ins in stubs/ and the tests, and runs the tests under Mono on a
# virtual X display.
set -euo pipefail
cd "$(dirname "$0")/.."
make -C stubs/win32
dotnet build tests/ssMulti.Tests
export MONO_IOMAP=all LD_LIBRARY_PATH="$PWD/stubs/win32" PATH="$PWD/stubs/scr:$PATH"
timeout 900 xvfb-run -a -s "-screen 0 1280x800x24" \
    mono "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
    tests/ssMulti.Tests/bin/Debug/net48/ssMulti.Tests.dll
