#!/usr/bin/env bash
# Builds the program if needed and starts it on the user's display.
set -euo pipefail
cd "$(dirname "$0")"
dotnet build src/LanreNex.vbproj -v q -nologo
MONO_IOMAP=all exec mono src/bin/Debug/net48/LanreNex.exe
