#!/bin/bash
# Starts Gistaller on a copy of the sample environment in stubs/ (a fresh one unless $SAMPLE exists),
# in a virtual X display.
# Arguments go to Gistaller (for example /STARTER:SETUP,P1,S1); it runs in the copy, left in $SAMPLE.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build Gistaller/src/Gistaller.vbproj
SAMPLE=${SAMPLE:-$(mktemp -d)/sample}
[ -e "$SAMPLE" ] || cp -r stubs "$SAMPLE"
echo "sample environment: $SAMPLE"
exe="$PWD/Gistaller/src/bin/Debug/net48/Gistaller.exe"
cd "$SAMPLE"
GISTALLERSYS="$SAMPLE/gistallersys.ini" xvfb-run -a env MONO_IOMAP=all mono "$exe" "$@"
