#!/usr/bin/python3
# Stand-in for the SMTP servers smtp.gmail.com:587 and smtp.office365.com:587 that the
# program sends its mail through (LoginForm register / forgot password, GetCertificate
# send error log). Built on Debian's python3-aiosmtpd: STARTTLS is offered and required,
# AUTH LOGIN/PLAIN accepts any user name and password (only after STARTTLS), and every
# message received is kept as a .eml file in the mail folder.
# Usage: mailserver.py --cert FILE --key FILE [--host 127.0.0.1] [--port 587] [--dir DIR]
import argparse
import asyncio
import logging
import os
import signal
import ssl
import time

from aiosmtpd.smtp import SMTP, AuthResult


class KeepMail:
    def __init__(self, folder):
        self.folder = folder
        self.count = 0

    async def handle_DATA(self, server, session, envelope):
        self.count += 1
        name = "%s-%d-%d.eml" % (time.strftime("%Y%m%d-%H%M%S"), os.getpid(), self.count)
        path = os.path.join(self.folder, name)
        with open(path + ".tmp", "wb") as f:
            f.write(envelope.original_content)
        os.replace(path + ".tmp", path)
        print("kept %s from %s to %s" % (name, envelope.mail_from, ",".join(envelope.rcpt_tos)), flush=True)
        return "250 OK"


def any_login(server, session, envelope, mechanism, auth_data):
    print("AUTH %s as %s" % (mechanism, auth_data.login.decode(errors="replace")), flush=True)
    return AuthResult(success=True)


async def main(args):
    os.makedirs(args.dir, exist_ok=True)
    logging.getLogger("mail.log").setLevel(logging.ERROR)  # aiosmtpd's own deprecation chatter
    context = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
    context.load_cert_chain(args.cert, args.key)
    # Mono's SmtpClient does STARTTLS with TLS 1.0 only (SslProtocols.Default), which
    # OpenSSL 3 allows only at security level 0.
    context.minimum_version = ssl.TLSVersion.MINIMUM_SUPPORTED
    context.set_ciphers("DEFAULT:@SECLEVEL=0")
    handler = KeepMail(args.dir)
    loop = asyncio.get_running_loop()
    server = await loop.create_server(
        lambda: SMTP(handler, hostname=args.name, tls_context=context, require_starttls=True,
                     auth_require_tls=True, authenticator=any_login),
        args.host, args.port)
    stop = asyncio.Event()
    for sig in (signal.SIGTERM, signal.SIGINT):
        loop.add_signal_handler(sig, stop.set)
    print("listening on %s:%d, mail kept in %s" % (args.host, args.port, args.dir), flush=True)
    await stop.wait()
    server.close()
    await server.wait_closed()


if __name__ == "__main__":
    p = argparse.ArgumentParser()
    p.add_argument("--cert", required=True)
    p.add_argument("--key", required=True)
    p.add_argument("--host", default="127.0.0.1")
    p.add_argument("--port", type=int, default=587)
    p.add_argument("--name", default="smtp.gmail.com")
    p.add_argument("--dir", default=os.environ.get("CALLERA_MAIL_DIR", "/tmp/callera-mail"))
    asyncio.run(main(p.parse_args()))
