#!/bin/sh
# Builds everything, then runs all tests under Xvfb with the registry in temporary folders.
set -e
here=$(cd "$(dirname "$0")" && pwd)
"$here/build.sh"
store=$(mktemp -d)
trap 'rm -rf "$store"' EXIT
export HOME="$store/home" MONO_REGISTRY_PATH="$store/machine"
mkdir -p "$HOME" "$MONO_REGISTRY_PATH"
. "$here/stubs/env.sh"
xvfb-run -a mono "$here/tests/bin/Debug/AutoplayRepair.Tests.exe" -noColor
