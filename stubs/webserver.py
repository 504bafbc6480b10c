#!/usr/bin/env python3
"""Stand-in für die Server des Herstellers: www.lernseiten.example (Lernseiten und deren Zips
für "Offline-Seiten aktualisieren") und download.notenschule.example (Setup und Zip der
Anwendungen). Ein HTTP-Proxy auf 127.0.0.1, den der Velvevik-Tutor über die Umgebungsvariable
http_proxy erreicht (start.sh setzt sie).

- http://www.lernseiten.example/_loc/htmlzip/<Ordner>.zip: der Ordner <html>/<Ordner>, frisch gezippt
- http://www.lernseiten.example/<Pfad>: die Datei <html>/<Pfad>
- https://download.notenschule.example/<Datei>: laut <html>/_CBR/Software.txt das Setup
  (InstallPath) oder das Update-Zip (UpdatePath) einer Anwendung; beide enthalten die
  Stand-in-Anwendung (stubs/Anwendung), das Zip als <Name>.exe. Nur über https (CONNECT durch
  den Proxy, TLS mit dem Zertifikat aus --zertifikat <Name>.pem/.key, dem Mono vertrauen muss).
"""
import argparse
import io
import os
import socketserver
import ssl
import sys
import urllib.parse
import zipfile
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HIER = os.path.dirname(os.path.abspath(__file__))
WEB = "www.lernseiten.example"
DOWNLOAD = "download.notenschule.example"


def ordner_zip(ordner):
    puffer = io.BytesIO()
    with zipfile.ZipFile(puffer, "w", zipfile.ZIP_DEFLATED) as z:
        for wurzel, _, dateien in os.walk(ordner):
            for datei in dateien:
                pfad = os.path.join(wurzel, datei)
                z.write(pfad, os.path.relpath(pfad, ordner))
    return puffer.getvalue()


def innerhalb(wurzel, pfad):
    return os.path.realpath(pfad).startswith(os.path.realpath(wurzel) + os.sep)


class Server(BaseHTTPRequestHandler):
    def web(self, pfad):
        if pfad.startswith("/_loc/htmlzip/") and pfad.endswith(".zip"):
            ordner = os.path.join(self.server.html, pfad[len("/_loc/htmlzip/"):-4])
            if innerhalb(self.server.html, ordner) and os.path.isdir(ordner):
                return ordner_zip(ordner)
            return None
        datei = os.path.join(self.server.html, pfad.lstrip("/"))
        if innerhalb(self.server.html, datei) and os.path.isfile(datei):
            with open(datei, "rb") as f:
                return f.read()
        return None

    def download(self, name):
        with open(os.path.join(self.server.html, "_CBR", "Software.txt"), encoding="utf-8-sig") as f:
            zeilen = f.read().splitlines()[1:]
        with open(self.server.anwendung, "rb") as f:
            programm = f.read()
        for zeile in zeilen:
            felder = zeile.split(";")
            if len(felder) != 9:
                continue
            if name == felder[5]:
                return programm
            if name == felder[6]:
                puffer = io.BytesIO()
                with zipfile.ZipFile(puffer, "w", zipfile.ZIP_DEFLATED) as z:
                    z.writestr(felder[4] + ".exe", programm)
                return puffer.getvalue()
        return None

    def do_CONNECT(self):
        if self.path.split(":")[0] != DOWNLOAD:
            self.send_error(404)
            return
        self.send_response(200, "Connection established")
        self.end_headers()
        self.connection = self.server.tls.wrap_socket(self.connection, server_side=True)
        self.rfile = self.connection.makefile("rb", self.rbufsize)
        self.wfile = socketserver._SocketWriter(self.connection)
        self.close_connection = False

    def do_GET(self):
        url = urllib.parse.urlsplit(self.path)
        host = url.hostname or self.headers.get("Host", "").split(":")[0]
        pfad = urllib.parse.unquote(url.path, encoding="latin-1")
        daten = None
        if host == WEB:
            daten = self.web(pfad)
        elif host == DOWNLOAD and isinstance(self.connection, ssl.SSLSocket):
            daten = self.download(pfad.lstrip("/"))
        if daten is None:
            self.send_error(404)
            return
        self.send_response(200)
        self.send_header("Content-Length", str(len(daten)))
        self.end_headers()
        self.wfile.write(daten)


def main():
    args = argparse.ArgumentParser(description=__doc__.splitlines()[0])
    args.add_argument("--port", type=int, default=8765)
    args.add_argument("--html", default=os.path.join(HIER, "..", "src", "Reset", "html"))
    args.add_argument("--anwendung", default=os.path.join(HIER, "Anwendung", "bin", "Debug", "net48", "Anwendung.exe"))
    args.add_argument("--zertifikat", required=True)
    a = args.parse_args()
    server = ThreadingHTTPServer(("127.0.0.1", a.port), Server)
    server.tls = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
    server.tls.load_cert_chain(a.zertifikat + ".pem", a.zertifikat + ".key")
    server.html = os.path.realpath(a.html)
    server.anwendung = a.anwendung
    print("Server-Stand-in auf http://127.0.0.1:%d" % a.port, file=sys.stderr)
    server.serve_forever()


if __name__ == "__main__":
    main()
