#!/usr/bin/env bash
# Certificates of the SMTP stand-in (stubs/Correo). The program checks the server certificate
# strictly, so: a local CA, made once per machine in ~/.calvato-correo and trusted by the system
# and by Mono (update-ca-certificates, cert-sync), and a server certificate for localhost and
# 127.0.0.1 signed by it, written to the folder given (server.crt, server.key). Idempotent.
set -euo pipefail
dir=${1:?folder}
ca=${HOME:-/root}/.calvato-correo
mkdir -p "$ca" "$dir"
if [ ! -f "$ca/ca.crt" ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=CalvaTo correo CA" \
        -addext "basicConstraints=critical,CA:TRUE" -addext "keyUsage=critical,keyCertSign,cRLSign" \
        -keyout "$ca/ca.key" -out "$ca/ca.crt" 2>/dev/null
fi
if ! cmp -s "$ca/ca.crt" /usr/local/share/ca-certificates/calvato-correo.crt; then
    cp "$ca/ca.crt" /usr/local/share/ca-certificates/calvato-correo.crt
    update-ca-certificates >/dev/null 2>&1
    cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi
if [ ! -f "$dir/server.crt" ] || [ "$dir/server.crt" -ot "$ca/ca.crt" ]; then
    openssl req -newkey rsa:2048 -nodes -subj "/CN=localhost" -keyout "$dir/server.key" -out "$dir/server.csr" 2>/dev/null
    printf 'subjectAltName=DNS:localhost,IP:127.0.0.1\nextendedKeyUsage=serverAuth\n' > "$dir/server.ext"
    openssl x509 -req -in "$dir/server.csr" -CA "$ca/ca.crt" -CAkey "$ca/ca.key" -CAcreateserial \
        -days 825 -extfile "$dir/server.ext" -out "$dir/server.crt" 2>/dev/null
fi
