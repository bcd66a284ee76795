#!/bin/sh
# Starts Autoplay Repair on the display in DISPLAY, with this host's stand-ins for Windows (see
# README.md). Build first with ./build.sh.
here=$(cd "$(dirname "$0")" && pwd)
export MONO_IOMAP=all
export SystemRoot="$here/stubs/Windows"
export PATH="$SystemRoot:$PATH"
export LD_LIBRARY_PATH="$here/stubs/win32${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"

# Windows always has the keys of registry.reg; a new registry store gets them from it.
probe=$(mktemp -d)
if ! mono "$SystemRoot/regedit.exe" /e "$probe/probe.reg" "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers" 2>/dev/null; then
    mono "$SystemRoot/regedit.exe" /s "$SystemRoot/registry.reg"
fi
rm -rf "$probe"

exec mono "$here/001_AutoplayRepair/src/bin/Debug/net48/AutoplayRepair.exe" "$@"
