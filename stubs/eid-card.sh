#!/usr/bin/env bash
# Stand-in for the eID card in its reader: its middleware puts the holder's "Name (Signature)"
# certificate, with its key, in the user's store. This makes such a certificate and RSA key for
# a name and a serial number and puts both in the current user's Mono store "MY" that the form reads.
# Usage: bash stubs/eid-card.sh "Name" SERIAL
set -euo pipefail
name=$1 serial=$2
work=$(mktemp -d)
trap 'rm -rf "$work"' EXIT
openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -keyout "$work/key.pem" -out "$work/cert.pem" \
  -subj "/CN=$name (Signature)/serialNumber=$serial/C=BE" 2>/dev/null
openssl pkcs12 -export -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1 \
  -inkey "$work/key.pem" -in "$work/cert.pem" -out "$work/card.p12" -passout pass:card
# The key goes to Mono's key pair store; the certificate into the "MY" folder, which certmgr does not name.
certmgr -importKey -c -p card My "$work/card.p12" >/dev/null
store="${XDG_CONFIG_HOME:-$HOME/.config}/.mono/certs/MY"
mkdir -p "$store"
openssl x509 -in "$work/cert.pem" -outform DER -out "$store/$(openssl x509 -in "$work/cert.pem" -noout -fingerprint -sha1 | tr -d ':' | cut -d= -f2).cer"
