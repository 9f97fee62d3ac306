#!/bin/sh
# Builds NMR Mosaic and runs its tests under Mono, on a virtual screen when no display is set.
# The tests set the installation's registry key as each needs it; the key as it was before is
# put back afterwards.
cd "$(dirname "$0")"
key=/etc/mono/registry/LocalMachine/software/onsnptbjd
saved=$(mktemp -d)
[ -d "$key" ] && cp -a "$key" "$saved/"
export MONO_IOMAP=all
if [ -z "$DISPLAY" ]; then
    xvfb-run -a -s "-screen 0 1280x1024x24" dotnet test tests/NMRMosaic.Tests
else
    dotnet test tests/NMRMosaic.Tests
fi
status=$?
rm -rf "$key"
[ -d "$saved/onsnptbjd" ] && cp -a "$saved/onsnptbjd" "$key"
rm -rf "$saved"
exit $status
