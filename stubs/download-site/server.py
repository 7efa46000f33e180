#!/usr/bin/env python3
# Stand-in for the tools download site (the 7-Zip mirror, the unzip.exe host and the drivers host).
# Usage: server.py PORT [TOOLS_DIR]   (binds 127.0.0.1:PORT; TOOLS_DIR defaults to stubs/tools)
# The installer keeps its URLs: it is started with http_proxy=http://127.0.0.1:PORT, so its
# WebClient sends proxy-style requests (absolute URLs) here, answered by the file name in the path.
# Built at start: 7za920.zip (holds the tools' zip/7za.exe launcher), unzip.exe (launcher), and
# Drivers.7z / Drivers32.7z (the tools launchers tree; the ffmpeg.exe copy gets padding after its
# exec line to pass 10 MB, the size the installer asks of ffmpeg.exe).
import os, shutil, subprocess, sys, tempfile, zipfile
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer
from urllib.parse import urlsplit

here = os.path.dirname(os.path.abspath(__file__))
port = int(sys.argv[1])
tools = sys.argv[2] if len(sys.argv) > 2 else os.path.join(here, '..', 'tools')
files = {}

with tempfile.TemporaryDirectory() as tmp:
    z = os.path.join(tmp, '7za920.zip')
    with zipfile.ZipFile(z, 'w') as zf:
        zf.write(os.path.join(tools, 'zip', '7za.exe'), '7za.exe')
    tree = os.path.join(tmp, 'Drivers')
    shutil.copytree(tools, tree)
    for root, dirs, names in os.walk(tree):
        if 'ffmpeg.exe' in names:
            with open(os.path.join(root, 'ffmpeg.exe'), 'ab') as f:
                f.write(b'\n' * 10500000)
    subprocess.run(['7z', 'a', '-bd', '-y', os.path.join(tmp, 'Drivers.7z'), '.'], cwd=tree,
                   check=True, stdout=subprocess.DEVNULL)
    for name, path in (('7za920.zip', z), ('unzip.exe', os.path.join(here, 'unzip.exe')),
                       ('Drivers.7z', os.path.join(tmp, 'Drivers.7z')),
                       ('Drivers32.7z', os.path.join(tmp, 'Drivers.7z'))):
        with open(path, 'rb') as f:
            files[name] = f.read()


class Handler(BaseHTTPRequestHandler):
    def do_GET(self):
        data = files.get(os.path.basename(urlsplit(self.path).path))
        if data is None:
            self.send_error(404)
            return
        self.send_response(200)
        self.send_header('Content-Type', 'application/octet-stream')
        self.send_header('Content-Length', str(len(data)))
        self.end_headers()
        self.wfile.write(data)


server = ThreadingHTTPServer(('127.0.0.1', port), Handler)
server.daemon_threads = True
print('ready', flush=True)
server.serve_forever()
