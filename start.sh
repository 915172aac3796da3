#!/usr/bin/env bash
# Builds WirelessTime and starts it under Mono, with the phone's registry stand-in from stubs/.
# On $DISPLAY if set, else on a 240x320 Xvfb screen with matchbox-window-manager, as on the phone.
set -e
cd "$(dirname "$0")"
dotnet build src/WirelessTime.vbproj -nologo -v q
export MONO_IOMAP=all MONO_REGISTRY_PATH="$PWD/stubs/registry"
exe="$PWD/src/bin/Debug/net48/WirelessTime.exe"
if [ -n "${DISPLAY:-}" ]; then exec mono "$exe"; fi
exec xvfb-run -a -s "-screen 0 240x320x24" sh -c 'matchbox-window-manager & exec mono "$0"' "$exe"
