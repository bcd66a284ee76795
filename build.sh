#!/bin/sh
# Builds the shell stand-in, then the tests, which build both programs and the regedit stand-in.
set -e
here=$(cd "$(dirname "$0")" && pwd)
cc -shared -fPIC -O2 -o "$here/stubs/win32/libshell32.so" "$here/stubs/win32/win32.c" -lgdiplus
for name in libuser32.so libUser32.so libkernel32.so; do
    ln -sf libshell32.so "$here/stubs/win32/$name"
done
dotnet build "$here/tests/AutoplayRepair.Tests.vbproj"
# Shell finds a program on PATH only when it may be executed.
chmod +x "$here/stubs/Windows/regedit.exe"
