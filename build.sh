#!/usr/bin/env bash
# Builds Data Loader with its stand-ins and tests, then runs the tests. Needs a display (Xvfb).
set -euo pipefail
cd "$(dirname "$0")"
dotnet build tests/Tests.vbproj -nologo -v q
for out in src/bin/Debug/net48 tests/bin/Debug/net48; do
  gcc -shared -fPIC -Wall -o "$out/IUSB.dll" stubs/iusb.c
  gcc -shared -fPIC -Wall -o "$out/libkernel32.so" stubs/kernel32.c
  gcc -shared -fPIC -Wall -o "$out/GETNUM.DLL" stubs/getnum.c
done
# The runner goes beside the program, which takes the folder of the process's exe for its own.
packages=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
cp "$packages"/xunit.runner.console/2.9.3/tools/net48/* tests/bin/Debug/net48/
MONO_IOMAP=all mono tests/bin/Debug/net48/xunit.console.exe tests/bin/Debug/net48/Tests.dll -noappdomain -parallel none
