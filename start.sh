#!/usr/bin/env bash
# Starts the program under Mono with the stand-ins of stubs/ (see README.md). It runs in the folder
# run/, which holds the plug-in folder "C:\ProgramData\Autodesk\ApplicationPlugins".
# "./start.sh test" runs the tests with the same stand-ins instead.
set -e
root=$(cd "$(dirname "$0")" && pwd)
[ "$root/stubs/libflexrtc.so" -nt "$root/stubs/flexrtc.c" ] ||
    gcc -shared -fPIC -o "$root/stubs/libflexrtc.so" "$root/stubs/flexrtc.c"
export PATH="$root/stubs:$PATH" LD_LIBRARY_PATH="$root/stubs${LD_LIBRARY_PATH:+:$LD_LIBRARY_PATH}"
export FLEXRTC_License_File="${FLEXRTC_License_File-27000@localhost}"
if [ "$1" = test ]; then exec xvfb-run -a dotnet test -nodeReuse:false "$root/tests"; fi
dotnet build -nologo -v q "$root/src"
mkdir -p "$root/run/C:\ProgramData\Autodesk\ApplicationPlugins"
cd "$root/run"
exec mono "$root/src/bin/Debug/net48/FlexBorrowOrReturnLicense.exe"
