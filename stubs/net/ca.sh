#!/bin/sh
# Stand-in for the public certificate authority that vouches for smtp.gmail.com: a CA made once on
# this machine and trusted by it (system store and Mono's, through cert-sync), which signs the
# certificate of the local mail server stand-in (servers.py).  Usage: ca.sh OUTDIR (run as root)
# Writes OUTDIR/smtp.crt and OUTDIR/smtp.key for the names smtp.gmail.com and localhost.
set -e
out=$1; ca=/usr/local/share/ca-certificates/converter-stand-in-ca.crt; key=/etc/ssl/private/converter-stand-in-ca.key
mkdir -p "$out"
if [ ! -f "$ca" ] || [ ! -f "$key" ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=Converter stand-in CA" -keyout "$key" -out "$ca" 2>/dev/null
    update-ca-certificates >/dev/null 2>&1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
[ -f "$out/smtp.crt" ] && openssl verify -CAfile "$ca" "$out/smtp.crt" >/dev/null 2>&1 && exit 0
openssl req -newkey rsa:2048 -nodes -subj "/CN=smtp.gmail.com" -keyout "$out/smtp.key" -out "$out/smtp.csr" 2>/dev/null
printf 'subjectAltName=DNS:smtp.gmail.com,DNS:localhost\n' > "$out/smtp.ext"
openssl x509 -req -in "$out/smtp.csr" -CA "$ca" -CAkey "$key" -CAcreateserial -CAserial "$out/ca.srl" -days 825 -extfile "$out/smtp.ext" -out "$out/smtp.crt" 2>/dev/null
