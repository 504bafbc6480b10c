#!/usr/bin/env bash
# Startet den Velvevik-Tutor unter Mono, mit dem Server-Stand-in (stubs/webserver.py) als
# http_proxy; die Stand-ins für winmm und kernel32 liegen neben LanreRix.exe (siehe README).
set -e
cd "$(dirname "$0")"
dotnet build src/LanreRix.vbproj -nologo -v q
python3 stubs/webserver.py --port "${VELVEVIK_PORT:-8765}" &
SERVER=$!
trap 'kill $SERVER' EXIT
cd src/bin/Debug/net48
MONO_IOMAP=all http_proxy="http://127.0.0.1:${VELVEVIK_PORT:-8765}" mono LanreRix.exe "$@"
