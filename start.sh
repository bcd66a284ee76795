#!/bin/sh
# Starts Autoplay Repair on the display in DISPLAY, with this host's stand-ins for Windows and for
# the update server (see README.md). Build first with ./build.sh.
here=$(cd "$(dirname "$0")" && pwd)
. "$here/stubs/env.sh"
python3 "$here/stubs/update-server/server.py" "${APR_UPDATE_PORT:-8411}" "$here/stubs/update-server/updates" 2>/dev/null &
server=$!
mono "$here/AutoplayRepair/src/bin/Debug/AutoplayRepair.exe" "$@"
status=$?
kill $server
exit $status
