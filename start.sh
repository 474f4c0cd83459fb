#!/usr/bin/env bash
# Builds and starts the ArcMap stand-in with the files given as the map's layers.
set -euo pipefail
dir="$(cd "$(dirname "$0")" && pwd)"
dotnet build "$dir/stubs/ArcMap/ArcMap.vbproj" -v q -nologo >&2
MONO_IOMAP=all exec mono "$dir/stubs/ArcMap/bin/Debug/ArcMap.exe" "$@"
