# Stand-in setup, sourced by start.sh and test.sh with $here set to the project folder: points the
# programs at this host's stand-ins for Windows (see README.md) and gives a new registry store the
# keys every Windows installation has, from stubs/Windows/registry.reg.
export MONO_IOMAP=all
export FONTCONFIG_FILE="$here/stubs/fonts.conf"
export SystemRoot="$here/stubs/Windows"
export PATH="$SystemRoot:$PATH"
export LD_LIBRARY_PATH="$here/stubs/win32${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
# The update server stand-in listens here (see README.md); the programs reach it as their proxy.
export http_proxy="http://127.0.0.1:${APR_UPDATE_PORT:-8411}"

probe=$(mktemp -d)
if ! mono "$SystemRoot/regedit.exe" /e "$probe/probe.reg" "HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\AutoplayHandlers" 2>/dev/null; then
    mono "$SystemRoot/regedit.exe" /s "$SystemRoot/registry.reg"
fi
rm -rf "$probe"
