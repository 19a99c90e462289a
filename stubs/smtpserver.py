# Stand-in for the mail server that the setting SMTPservernamn names: Debian's aiosmtpd on
# 127.0.0.1:25. It asks for STARTTLS before anything else, then takes only the given login, and
# stores each mail in the given Maildir. Arguments: certificate, key, Maildir, user, password.
import ssl
import sys
import threading
from aiosmtpd.controller import Controller
from aiosmtpd.handlers import Mailbox
from aiosmtpd.smtp import AuthResult

cert, key, maildir, user, password = sys.argv[1:]
context = ssl.create_default_context(ssl.Purpose.CLIENT_AUTH)
# Mono's SmtpClient offers TLS 1.0 only, with the signatures of that version.
context.minimum_version = ssl.TLSVersion.TLSv1
context.set_ciphers("DEFAULT@SECLEVEL=0")
context.load_cert_chain(cert, key)


def login(server, session, envelope, mechanism, auth_data):
    return AuthResult(success=(auth_data.login, auth_data.password) == (user.encode(), password.encode()))


Controller(Mailbox(maildir), hostname="127.0.0.1", port=25, tls_context=context, require_starttls=True,
           authenticator=login).start()
threading.Event().wait()
