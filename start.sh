#!/usr/bin/env bash
# Startet den Velvevik-Tutor unter Mono, mit dem Server-Stand-in (stubs/webserver.py) als
# http_proxy; die Stand-ins für winmm und kernel32 liegen neben LanreRix.exe (siehe README).
set -e
cd "$(dirname "$0")"
dotnet build src/LanreRix.vbproj -nologo -v q
# Zertifikat des Server-Stand-ins für https://download.notenschule.example (einmal erzeugt); Mono vertraut ihm
ZERT=src/bin/Debug/net48/Server-Stand-in
[ -f "$ZERT.pem" ] || openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=download.notenschule.example" \
    -addext "subjectAltName=DNS:download.notenschule.example" -keyout "$ZERT.key" -out "$ZERT.pem" 2>/dev/null
cert-sync --quiet --user "$ZERT.pem"
python3 stubs/webserver.py --port "${VELVEVIK_PORT:-8765}" --zertifikat "$ZERT" &
SERVER=$!
trap 'kill $SERVER' EXIT
cd src/bin/Debug/net48
MONO_IOMAP=all http_proxy="http://127.0.0.1:${VELVEVIK_PORT:-8765}" mono LanreRix.exe "$@"
