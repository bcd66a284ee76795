#!/bin/sh
# Starts Autoplay Repair on the display in DISPLAY, with this host's stand-ins for Windows (see
# README.md). Build first with ./build.sh.
here=$(cd "$(dirname "$0")" && pwd)
. "$here/stubs/env.sh"
exec mono "$here/001_AutoplayRepair/src/bin/Debug/AutoplayRepair.exe" "$@"
