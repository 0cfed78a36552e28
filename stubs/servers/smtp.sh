#!/usr/bin/env bash
# Stand-in for the Office 365 mail server (smtp.office365.com:587, STARTTLS, login) the program
# sends through (Frm_ControlloScadenze.vb, and the Chilkat stand-in's MailMan.SendEmail): a local
# aiosmtpd server on 127.0.0.1:587 with a self-signed certificate for smtp.office365.com, made
# trusted system-wide (and in Mono's store through ca-certificates-mono). Any login is accepted.
# Nothing is delivered: each message is kept in $USGO_MAIL_DIR (default /var/tmp/usgo-mail) as
#   <n>.eml  the message as received, with X-Envelope-From / X-Envelope-To / X-Auth-User headers
#   <n>.txt  the same, readable: From:, To: (envelope), Subject:, Login:, a blank line, the text
# Needs hosts.sh run (the name must resolve to 127.0.0.1).
#   smtp.sh start | stop
set -e
state=/var/tmp/usgo-smtp; mail=${USGO_MAIL_DIR:-/var/tmp/usgo-mail}; port=587
host=smtp.office365.com; ca=/usr/local/share/ca-certificates/usgo-$host.crt
. "$(dirname "$0")/pyserver.sh"

PY=$(cat <<'PYEOF'
import asyncio, email, email.policy, os, ssl, sys, time
from aiosmtpd.controller import Controller
from aiosmtpd.smtp import AuthResult

maildir, cert, key, port = sys.argv[1], sys.argv[2], sys.argv[3], int(sys.argv[4])

def accept_any_login(server, session, envelope, mechanism, auth_data):
    login = getattr(auth_data, "login", b"") or b""
    return AuthResult(success=True, auth_data=login.decode("utf-8", "replace"))

def put(path, data):
    with open(path + ".tmp", "wb") as f:
        f.write(data)
    os.replace(path + ".tmp", path)

class Keep:
    async def handle_DATA(self, server, session, envelope):
        name = os.path.join(maildir, "%d" % time.time_ns())
        login = session.auth_data or ""
        head = "X-Envelope-From: %s\r\nX-Envelope-To: %s\r\nX-Auth-User: %s\r\n" % (
            envelope.mail_from, ", ".join(envelope.rcpt_tos), login)
        raw = envelope.original_content or envelope.content
        msg = email.message_from_bytes(raw, policy=email.policy.default)
        part = msg.get_body(preferencelist=("plain", "html"))
        text = part.get_content() if part is not None else ""
        put(name + ".eml", head.encode() + raw)
        put(name + ".txt", ("From: %s\nTo: %s\nSubject: %s\nLogin: %s\n\n%s" % (
            envelope.mail_from, ", ".join(envelope.rcpt_tos), msg.get("subject", ""), login, text)).encode("utf-8"))
        return "250 Message accepted for delivery"

ctx = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
ctx.load_cert_chain(cert, key)
ctx.set_ciphers("DEFAULT:@SECLEVEL=0")   # Mono's TLS fails the handshake otherwise
c = Controller(Keep(), hostname="127.0.0.1", port=port, server_hostname="smtp.office365.com",
               tls_context=ctx, require_starttls=True, authenticator=accept_any_login)
c.start()
try:
    asyncio.new_event_loop().run_forever()
finally:
    c.stop()
PYEOF
)

case "${1:-start}" in
  start)
    mkdir -p "$state" "$mail"
    if [ ! -f "$state/cert.pem" ]; then
      openssl req -x509 -newkey rsa:2048 -nodes -days 3650 -subj "/CN=$host" \
        -addext "subjectAltName=DNS:$host" -keyout "$state/key.pem" -out "$state/cert.pem" >/dev/null 2>&1
    fi
    if ! cmp -s "$state/cert.pem" "$ca"; then
      cp "$state/cert.pem" "$ca"
      update-ca-certificates >/dev/null 2>&1   # its mono-keystore hook syncs Mono's store
    fi
    if alive && up; then exit 0; fi
    launch "$mail" "$state/cert.pem" "$state/key.pem" $port
    ;;
  stop)
    halt
    ;;
  *) echo "usage: $0 start|stop" >&2; exit 2 ;;
esac
