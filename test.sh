#!/usr/bin/env bash
# Builds the library, the DCIC32.DLL stand-in, the example and the tests, then runs the tests.
set -euo pipefail
cd "$(dirname "$0")"
gcc -shared -fPIC -o stubs/dcic32/DCIC32.DLL stubs/dcic32/dcic32.c
dotnet build example
dotnet build tests
LD_LIBRARY_PATH="$PWD/stubs/dcic32" xvfb-run -a mono \
  "${NUGET_PACKAGES:-$HOME/.nuget/packages}/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" \
  tests/bin/Debug/net48/VELTAVEX.Tests.dll -parallel none
