#!/usr/bin/python3
# Stand-ins for the servers the converter reaches (host names pointed at 127.0.0.1 by /etc/hosts):
# - FTP, port 21 (pyftpdlib): the update server ftp.updates.example (user FTP_USER, folder
#   ShutterEncoder/ listing the installer of the version UPDATE_VERSION, default 9.2: no update),
#   the downloads server downloads.example (user FTP_USERNAME, updates/: the same files), both
#   FTP_PASSWORD; and a user's upload server: user "user", password "password", writable home.
# - SMTP, port 587 (aiosmtpd): smtp.gmail.com, STARTTLS with a certificate from ca.sh, AUTH after
#   it; every message received is kept in the maildir DIR/mail (new/).
# - HTTP, port 80: a web video site, DIR/web: a page with a clip (index.html, clip.mp4).
# Usage: servers.py DIR INSTALLER  (INSTALLER: the file served as the new version's installer)
# Writes DIR/ready once all listen; stops by itself when its parent (the run script) ends.
import functools, os, shutil, subprocess, sys, threading, time
from http.server import SimpleHTTPRequestHandler, ThreadingHTTPServer
from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer
import ssl
from aiosmtpd.controller import Controller
from aiosmtpd.handlers import Mailbox
from aiosmtpd.smtp import AuthResult

top, installer = sys.argv[1], sys.argv[2]
site, upload, web = (os.path.join(top, d) for d in ('site', 'upload', 'web'))
for d in (os.path.join(site, 'ShutterEncoder'), upload, web):
    os.makedirs(d, exist_ok=True)
if not os.path.lexists(os.path.join(site, 'updates')):
    os.symlink('ShutterEncoder', os.path.join(site, 'updates'))
name = 'Shutter Encoder (Version %s).exe' % os.environ.get('UPDATE_VERSION', '9.2')
for old in os.listdir(os.path.join(site, 'ShutterEncoder')):
    os.remove(os.path.join(site, 'ShutterEncoder', old))
shutil.copy(installer, os.path.join(site, 'ShutterEncoder', name))

auth = DummyAuthorizer()
auth.add_user('FTP_USER', 'FTP_PASSWORD', site)
auth.add_user('FTP_USERNAME', 'FTP_PASSWORD', site)
auth.add_user('user', 'password', upload, perm='elradfmwMT')
class Ftp(FTPHandler):
    authorizer = auth
    def ftp_SIZE(self, path):  # answered in ASCII mode too (Mono sends no TYPE I before SIZE)
        mode, self._current_type = self._current_type, 'i'
        try:
            return super().ftp_SIZE(path)
        finally:
            self._current_type = mode
ftp = FTPServer(('127.0.0.1', 21), Ftp)
threading.Thread(target=ftp.serve_forever, daemon=True).start()

tls = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
tls.set_ciphers('DEFAULT:@SECLEVEL=0')  # Mono's SmtpClient asks for TLS 1.0 (SHA-1 signatures)
tls.load_cert_chain(os.path.join(top, 'smtp.crt'), os.path.join(top, 'smtp.key'))
smtp = Controller(Mailbox(os.path.join(top, 'mail')), hostname='127.0.0.1', port=587,
                  server_hostname='smtp.gmail.com', tls_context=tls, require_starttls=True,
                  authenticator=lambda *a: AuthResult(success=True))
smtp.start()

if not os.path.exists(os.path.join(web, 'clip.mp4')):
    subprocess.run(['ffmpeg', '-v', 'error', '-y', '-f', 'lavfi', '-i', 'testsrc=duration=3:size=320x240:rate=25',
                    '-f', 'lavfi', '-i', 'sine=duration=3', '-shortest', '-pix_fmt', 'yuv420p',
                    os.path.join(web, 'clip.mp4')], check=True)
with open(os.path.join(web, 'index.html'), 'w') as f:
    f.write('<html><head><title>Clip</title></head><body><video src="clip.mp4"></video></body></html>\n')
class Site(SimpleHTTPRequestHandler):
    def send_error(self, code, message=None, explain=None):  # "404 Not Found", as web servers say
        super().send_error(code, None, explain)
http = ThreadingHTTPServer(('127.0.0.1', 80), functools.partial(Site, directory=web))
threading.Thread(target=http.serve_forever, daemon=True).start()

open(os.path.join(top, 'ready'), 'w').close()
parent = os.getppid()
while os.getppid() == parent:
    time.sleep(0.5)
smtp.stop()
