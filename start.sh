#!/bin/sh
# Starts NMR Mosaic: builds it, runs the stand-in installer (stubs/install.sh) when the registry
# key is missing, and runs the program under Mono from its output folder, which holds the data
# files it reads from the current folder. Progress is saved in the folder "c:" there.
set -e
cd "$(dirname "$0")"
dotnet build src/NMRMosaic.vbproj -nologo -v q
[ -f /etc/mono/registry/LocalMachine/software/onsnptbjd/values.xml ] || sh stubs/install.sh
cd src/bin/Debug/net48
mkdir -p c:
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    exec xvfb-run -a -s "-screen 0 1280x1024x24" mono NMRMosaic.exe
fi
exec mono NMRMosaic.exe
