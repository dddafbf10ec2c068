#!/bin/bash
# Stand-in for the SMTP servers smtp.gmail.com and smtp.office365.com (port 587, STARTTLS)
# that the program sends mail through. Run as root; safe to run again.
#   start-mail.sh        make a self-signed certificate for both names (once), have Mono and
#                        the system trust it, point both names at 127.0.0.1 in /etc/hosts,
#                        and start mailserver.py (python3-aiosmtpd) on 127.0.0.1:587 in the
#                        background. Each message received is kept as a .eml file in
#                        $CALLERA_MAIL_DIR (default /tmp/callera-mail).
#   start-mail.sh stop   stop the server.
set -euo pipefail
HERE="$(cd "$(dirname "${BASH_SOURCE[0]}")" && pwd)"
STATE=/var/lib/callera-mail
PIDFILE="$STATE/mailserver.pid"
MAILDIR="${CALLERA_MAIL_DIR:-/tmp/callera-mail}"
NAMES="smtp.gmail.com smtp.office365.com"
TRUSTED=/usr/local/share/ca-certificates/callera-smtp.crt

running() { [ -f "$PIDFILE" ] && kill -0 "$(cat "$PIDFILE")" 2>/dev/null; }

if [ "${1:-}" = "stop" ]; then
    if running; then kill "$(cat "$PIDFILE")"; echo "mail server stopped"; fi
    rm -f "$PIDFILE"
    exit 0
fi

mkdir -p "$STATE" "$MAILDIR"

# 1. Self-signed certificate for both host names.
if [ ! -f "$STATE/smtp.crt" ] || [ ! -f "$STATE/smtp.key" ]; then
    openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=smtp.gmail.com" \
        -addext "subjectAltName=DNS:smtp.gmail.com,DNS:smtp.office365.com" \
        -addext "basicConstraints=critical,CA:TRUE" \
        -addext "keyUsage=critical,digitalSignature,keyEncipherment,keyCertSign" \
        -addext "extendedKeyUsage=serverAuth" \
        -keyout "$STATE/smtp.key" -out "$STATE/smtp.crt" 2>/dev/null
    chmod 600 "$STATE/smtp.key"
fi

# 2. Trust it: update-ca-certificates runs Debian's Mono hook (cert-sync), which copies the
#    system bundle into Mono's machine store, so SmtpClient with EnableSsl accepts it.
if ! cmp -s "$STATE/smtp.crt" "$TRUSTED"; then
    cp "$STATE/smtp.crt" "$TRUSTED"
    update-ca-certificates >/dev/null 2>&1
    [ -x /etc/ca-certificates/update.d/mono-keystore ] || cert-sync --quiet /etc/ssl/certs/ca-certificates.crt
fi

# 3. Both host names go to this machine.
for n in $NAMES; do
    grep -qE "^127\.0\.0\.1[[:space:]].*\b${n//./\\.}\b" /etc/hosts || echo "127.0.0.1 $n" >> /etc/hosts
done

# 4. The server, in the background.
if running; then
    echo "mail server already running (pid $(cat "$PIDFILE")), mail in $MAILDIR"
    exit 0
fi
nohup /usr/bin/python3 "$HERE/mailserver.py" --cert "$STATE/smtp.crt" --key "$STATE/smtp.key" \
    --host 127.0.0.1 --port 587 --dir "$MAILDIR" >"$STATE/mailserver.log" 2>&1 &
echo $! > "$PIDFILE"
for _ in $(seq 50); do
    if (exec 3<>/dev/tcp/127.0.0.1/587) 2>/dev/null; then
        echo "mail server running (pid $(cat "$PIDFILE")), mail in $MAILDIR"
        exit 0
    fi
    running || break
    sleep 0.2
done
echo "mail server did not start; see $STATE/mailserver.log" >&2
cat "$STATE/mailserver.log" >&2
exit 1
