#!/bin/bash
# Stand-in for the user's smart card: a software RSA key and certificate whose subject holds
# the card holder's ID number, installed WITH its private key in Mono's CurrentUser\My store
# (where CertificateHelper.SelectCertificateFromStore, WSObj.GetCert and GetCertificate.btnTest
# look for the card), plus a password-less PFX copy for the CertificateFileName setting
# (CertificateHelper.LoadCertificateFile). Installs for the user who runs it.
# Usage: make-card.sh ID_NUMBER [OUTPUT_FOLDER]   (default folder /tmp/callera-card)
# Running it again for the same ID and folder reuses the card already made there.
set -euo pipefail
ID="${1:?usage: make-card.sh ID_NUMBER [OUTPUT_FOLDER]}"
[[ "$ID" =~ ^[0-9]+$ ]] || { echo "ID_NUMBER must be digits" >&2; exit 2; }
OUT="${2:-/tmp/callera-card}"
mkdir -p "$OUT"
OUT="$(cd "$OUT" && pwd)"
BASE="$OUT/card-$ID"

if [ ! -f "$BASE.pfx" ]; then
    WORK="$(mktemp -d)"
    trap 'rm -rf "$WORK"' EXIT
    # 12 hex digits (the settings field holds 12), first digit 1-7 so no sign byte is added.
    SERIAL="$(printf '%X' $((RANDOM % 7 + 1)))$(openssl rand -hex 6 | cut -c1-11 | tr a-f A-F)"
    echo "$SERIAL" > "$WORK/serial"
    : > "$WORK/index.txt"
    cat > "$WORK/ca.cnf" <<CNF
[ca]
default_ca = card
[card]
database = $WORK/index.txt
new_certs_dir = $WORK
serial = $WORK/serial
default_md = sha256
policy = anything
unique_subject = no
[anything]
commonName = supplied
[card_ext]
basicConstraints = CA:FALSE
keyUsage = critical,digitalSignature,nonRepudiation,keyEncipherment
extendedKeyUsage = clientAuth,emailProtection
subjectKeyIdentifier = hash
CNF
    openssl req -new -newkey rsa:2048 -nodes -subj "/CN=Test Holder ID_$ID" \
        -keyout "$BASE.key" -out "$WORK/card.csr" 2>/dev/null
    # The program checks NotBefore against midnight today, so the card starts two days back.
    openssl ca -batch -notext -selfsign -config "$WORK/ca.cnf" -extensions card_ext \
        -keyfile "$BASE.key" -in "$WORK/card.csr" -out "$BASE.crt" \
        -startdate "$(date -u -d '2 days ago' +%y%m%d000000Z)" \
        -enddate "$(date -u -d '+2 years' +%y%m%d000000Z)" 2>/dev/null
    # Password-less PFX with the algorithms Mono's PKCS#12 reader knows.
    openssl pkcs12 -export -legacy -passout pass: -inkey "$BASE.key" -in "$BASE.crt" \
        -name "Test Holder ID_$ID" -out "$BASE.pfx"
    chmod 600 "$BASE.key" "$BASE.pfx"
fi

# Into Mono's CurrentUser\My store: first out with any earlier test card of this holder, then
# the certificate, then its key (Mono keeps it in the key container named after the
# certificate's hash, which certmgr -importKey takes from the PFX).
for old in $(certmgr -list -c My 2>/dev/null | awk -v s="CN=Test Holder ID_$ID" '
        /Subject Name:/ { subj = $0; sub(/^[^:]*: */, "", subj) }
        /Unique Hash:/ { if (subj == s) print $3 }'); do
    certmgr -del -c My "$old" >/dev/null
done
certmgr -add -c My "$BASE.crt" >/dev/null
certmgr -importKey -c My "$BASE.pfx" >/dev/null
LISTED="$(certmgr -list -c -v My 2>/dev/null | awk -v s="CN=Test Holder ID_$ID" '
        /Subject Name:/ { subj = $0; sub(/^[^:]*: */, "", subj) }
        /KeyPair Key:/ { if (subj == s) print $3 }')"
[ "$LISTED" = "True" ] || { echo "the store does not hold the card with its key" >&2; exit 1; }
echo "Subject:    $(openssl x509 -in "$BASE.crt" -noout -subject -nameopt RFC2253 | sed 's/^subject=//')"
echo "Serial:     $(openssl x509 -in "$BASE.crt" -noout -serial | sed 's/^serial=//')"
echo "Thumbprint: $(openssl x509 -in "$BASE.crt" -noout -fingerprint -sha1 | sed 's/^.*=//; s/://g')"
echo "PFX file:   $BASE.pfx"
