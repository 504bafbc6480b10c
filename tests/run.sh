#!/usr/bin/env bash
# Baut den Velvevik-Tutor mit den Tests und führt sie unter Mono aus: in einem leeren HOME, mit
# dem Server-Stand-in als http_proxy (https mit eigenem Zertifikat) und den winmm-Dateien des
# Stand-ins, Fenster unter xvfb-run.
set -e
cd "$(dirname "$0")/.."
dotnet build tests/LanreRix.Tests.vbproj -nologo -v q
ORDNER=$(mktemp -d)
# Zertifikat des Server-Stand-ins für https://download.notenschule.example, dem Mono (HOME=$ORDNER) vertraut
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=download.notenschule.example" \
    -addext "subjectAltName=DNS:download.notenschule.example" -keyout "$ORDNER/server.key" -out "$ORDNER/server.pem" 2>/dev/null
HOME=$ORDNER cert-sync --quiet --user "$ORDNER/server.pem"
python3 stubs/webserver.py --port 8766 --zertifikat "$ORDNER/server" &
SERVER=$!
trap 'kill $SERVER; rm -rf "$ORDNER"' EXIT
PAKETE=$(dotnet nuget locals global-packages --list | sed 's/^global-packages: //')
cd tests/bin/Debug/net48
# Application.StartupPath (dort sucht der Erststart Reset.zip) ist der Ordner des Test-Runners:
cp -n "$PAKETE/xunit.runner.console/2.9.3/tools/net48/"* .
# -noappdomain: unter Mono hängt der Runner sonst manchmal beim Entladen der AppDomain
HOME=$ORDNER MONO_IOMAP=all http_proxy=http://127.0.0.1:8766 WINMM_OUT_LOG=$ORDNER/midi_out.log WINMM_IN_FILE=$ORDNER/midi_in.txt \
    xvfb-run -a -s "-screen 0 1280x900x24" mono xunit.console.exe LanreRix.Tests.dll -parallel none -noshadow -noappdomain $XUNIT_ARGS | tee "$ORDNER/ausgabe.txt"
STATUS=${PIPESTATUS[0]}
awk '/Total:/ { gsub(",", ""); print $3 - $5 - $7 - $9 " passed, " $5 + $7 " failed, " $9 " skipped" }' "$ORDNER/ausgabe.txt"
exit "$STATUS"
