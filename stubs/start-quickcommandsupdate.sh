#!/usr/bin/env bash
# Starts QuickCommandsUpdate on $DISPLAY in run/, a working folder that stands in for the
# Windows machine: the two Windows paths that frmEditor names are files of exactly that name
# there, the registry is a copy of stubs/registry, and kernel32 is stubs/kernel32.
# The folder is laid out once, so what OK writes is there at the next start.
set -e
root=$(cd "$(dirname "$0")/.." && pwd)
make -s -C "$root/stubs/kernel32"
dotnet build -v q -nologo "$root/stubs/viewpoint"
dotnet build -v q -nologo "$root/001_QuickCommandsUpdate/src"
mkdir -p "$root/run"
cd "$root/run"
[ -e 'c:\fp\machine\dat32com.ini' ] || cp "$root/stubs/dat32com.ini" 'c:\fp\machine\dat32com.ini'
[ -e registry ] || cp -r "$root/stubs/registry" registry
cp "$root/stubs/viewpoint/bin/Debug/net48/viewpoint.exe" 'c:\fp\swdir\viewpoint.exe'
MONO_REGISTRY_PATH="$PWD/registry" LD_LIBRARY_PATH="$root/stubs/kernel32" \
    exec mono "$root/001_QuickCommandsUpdate/src/bin/Debug/net48/QuickCommandsUpdate.exe"
