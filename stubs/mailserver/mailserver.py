#!/usr/bin/env python3
"""Stand-in mail server (SMTP and POP3) for WinLucy's mail: the providers' servers, the WinLucy
mail service and the fixed senders of the program (account requests, support, orders) can't be
had here.

    python3 stubs/mailserver/mailserver.py --dir FOLDER [--smtp 2525] [--pop3 2110]
        [--pop3s PORT] [--account address:password ...] [--state STATE] [--bind 127.0.0.1]

FOLDER keeps everything, so a test or try reads what the server received:
  * FOLDER/accounts.txt: one account a line, "address password" (read at every login;
    --account adds or replaces a line at start);
  * FOLDER/<recipient address>/<time>-<n>.eml: every message received by SMTP, once for each
    recipient of the envelope (To, Cc and Bcc alike), as the client sent it, after a
    "Return-Path" and a "Delivered-To" line;
  * these same mailbox folders are what POP3 serves to the account of that address.

SMTP (RFC 5321, 4954, 3207): EHLO/HELO, STARTTLS, AUTH PLAIN and LOGIN, MAIL, RCPT, DATA,
RSET, NOOP, VRFY, QUIT. A client must log in with an account of accounts.txt before MAIL
(530 otherwise; 535 for a wrong address or password); a recipient that is no address is
refused (501).
POP3 (RFC 1939, 2449): CAPA, USER/PASS checked against accounts.txt, STAT, LIST, UIDL, RETR,
TOP, DELE, RSET, NOOP, QUIT (the messages marked with DELE are removed at QUIT). With --pop3s
the same service is also offered over TLS from the first byte.

TLS (STARTTLS and POP3S; TLS 1.0 and up, as Mono's SmtpClient asks for 1.0) uses a certificate
for 127.0.0.1 (as an IP address and as a name, which is how Mono checks it) and localhost, signed
by the test CA of the stand-in web server (made with its --init in the same --state folder,
default $WINLUCY_WEBSERVER_STATE or ${TMPDIR:-/tmp}/winlucy-webserver), which the start command
adds to Mono's trust with cert-sync. Python 3 standard library and the `openssl` command only.
Sessions are logged to stderr.
"""

import argparse
import base64
import datetime
import itertools
import os
import re
import socketserver
import ssl
import subprocess
import sys
import tempfile
import threading

HERE = os.path.dirname(os.path.abspath(__file__))
FOLDER = None          # set in main()
TLS = None             # ssl.SSLContext, or None when no certificate could be made
_counter = itertools.count(1)
_lock = threading.Lock()
ADDRESS = re.compile(r"^[^@\s<>]+@[^@\s<>]+\.[^@\s<>.]+$")


def log(*parts):
    sys.stderr.write("[mailserver] " + " ".join(str(p) for p in parts) + "\n")
    sys.stderr.flush()


# --------------------------------------------------------------------------- accounts and mailboxes

def accounts_file():
    return os.path.join(FOLDER, "accounts.txt")


def read_accounts():
    """address (lower case) -> password, from accounts.txt."""
    accounts = {}
    if os.path.exists(accounts_file()):
        with open(accounts_file(), encoding="utf-8") as f:
            for line in f:
                line = line.rstrip("\r\n")
                if line.strip() and not line.startswith("#"):
                    address, _, password = line.partition(" ")
                    accounts[address.strip().lower()] = password
    return accounts


def add_account(address, password):
    with _lock:
        accounts = read_accounts()
        accounts[address.lower()] = password
        with open(accounts_file(), "w", encoding="utf-8") as f:
            for a, p in accounts.items():
                f.write("%s %s\n" % (a, p))


def login_ok(address, password):
    accounts = read_accounts()
    return address.lower() in accounts and accounts[address.lower()] == password


def mailbox(address):
    return os.path.join(FOLDER, re.sub(r"[^a-z0-9@._+-]", "_", address.lower()))


def deliver(sender, recipient, data):
    folder = mailbox(recipient)
    os.makedirs(folder, exist_ok=True)
    name = "%s-%04d.eml" % (datetime.datetime.now().strftime("%Y%m%d%H%M%S%f"), next(_counter))
    head = "Return-Path: <%s>\r\nDelivered-To: %s\r\n" % (sender, recipient)
    with open(os.path.join(folder, name + ".tmp"), "wb") as f:
        f.write(head.encode("ascii", "replace") + data)
    os.replace(os.path.join(folder, name + ".tmp"), os.path.join(folder, name))
    return name


# --------------------------------------------------------------------------- TLS

def make_tls(state):
    """A server context with a certificate for 127.0.0.1 and localhost, signed by the test CA."""
    try:
        subprocess.run([sys.executable, os.path.join(HERE, "..", "webserver", "webserver.py"),
                        "--init", "--state", state], check=True, stdout=subprocess.DEVNULL)
        cert = os.path.join(state, "mailserver.pem")
        key = os.path.join(state, "host.key")
        if not os.path.exists(cert):
            with tempfile.TemporaryDirectory() as tmp:
                ext = os.path.join(tmp, "ext.cnf")
                with open(ext, "w") as f:
                    f.write("basicConstraints=CA:FALSE\nkeyUsage=critical,digitalSignature,keyEncipherment\n"
                            "extendedKeyUsage=serverAuth\nsubjectAltName=IP:127.0.0.1,DNS:127.0.0.1,DNS:localhost\n")
                csr = os.path.join(tmp, "mail.csr")
                for args in (("req", "-new", "-key", key, "-out", csr, "-subj", "/CN=127.0.0.1"),
                             ("x509", "-req", "-in", csr, "-CA", os.path.join(state, "ca.pem"),
                              "-CAkey", os.path.join(state, "ca.key"), "-sha256", "-days", "825",
                              "-set_serial", "0x" + os.urandom(8).hex(), "-extfile", ext, "-out", cert + ".tmp")):
                    subprocess.run(("openssl",) + args, check=True, stdout=subprocess.DEVNULL, stderr=subprocess.PIPE)
                os.replace(cert + ".tmp", cert)
        ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        # Mono's SmtpClient asks for TLS 1.0 (ServicePointManager's default), as old servers took
        ctx.minimum_version = ssl.TLSVersion.TLSv1
        ctx.set_ciphers("DEFAULT:@SECLEVEL=0")
        ctx.load_cert_chain(cert, key)
        return ctx
    except Exception as e:
        log("no TLS:", e)
        return None


# --------------------------------------------------------------------------- sessions

class Session(socketserver.StreamRequestHandler):
    """Line-based session; start_tls() turns the connection into TLS."""

    def send(self, line):
        self.wfile.write((line + "\r\n").encode("utf-8"))
        self.wfile.flush()

    def readline(self):
        line = self.rfile.readline(65536)
        if not line:
            raise EOFError
        return line.decode("utf-8", "replace").rstrip("\r\n")

    def start_tls(self):
        self.connection = TLS.wrap_socket(self.connection, server_side=True)
        self.rfile = self.connection.makefile("rb")
        self.wfile = self.connection.makefile("wb")

    def handle(self):
        try:
            self.converse()
        except EOFError:
            pass  # the client closed the connection
        except (ConnectionError, ssl.SSLError) as e:
            log(self.__class__.__name__, "session ended:", type(e).__name__, e)


class Smtp(Session):

    def converse(self):
        self.user = None
        self.reset()
        self.send("220 127.0.0.1 ESMTP WinLucy stand-in")
        while True:
            line = self.readline()
            verb, _, arg = line.partition(" ")
            verb = verb.upper()
            log("SMTP <", "AUTH ..." if verb == "AUTH" else line)
            if verb in ("EHLO", "HELO"):
                self.reset()
                if verb == "HELO":
                    self.send("250 127.0.0.1")
                else:
                    lines = ["127.0.0.1", "8BITMIME", "SIZE 52428800", "AUTH PLAIN LOGIN"]
                    if TLS is not None and not self.tls():
                        lines.append("STARTTLS")
                    for i, text in enumerate(lines):
                        self.send(("250 " if i == len(lines) - 1 else "250-") + text)
            elif verb == "STARTTLS":
                if TLS is None or self.tls():
                    self.send("454 4.7.0 TLS not available")
                else:
                    self.send("220 2.0.0 Ready to start TLS")
                    self.start_tls()
                    self.user = None
                    self.reset()
            elif verb == "AUTH":
                self.auth(arg)
            elif verb == "MAIL":
                m = re.match(r"(?i)FROM:\s*<([^>]*)>", arg)
                if self.user is None:
                    self.send("530 5.7.0 Authentication required")
                elif not m:
                    self.send("501 5.5.4 Syntax: MAIL FROM:<address>")
                else:
                    self.sender = m.group(1)
                    self.send("250 2.1.0 OK")
            elif verb == "RCPT":
                m = re.match(r"(?i)TO:\s*<([^>]*)>", arg)
                if self.sender is None:
                    self.send("503 5.5.1 MAIL first")
                elif not m or not ADDRESS.match(m.group(1)):
                    self.send("501 5.1.3 Bad recipient address syntax")
                else:
                    self.recipients.append(m.group(1))
                    self.send("250 2.1.5 OK")
            elif verb == "DATA":
                if not self.recipients:
                    self.send("503 5.5.1 RCPT first")
                    continue
                self.send("354 End data with <CR><LF>.<CR><LF>")
                data = self.read_data()
                names = [deliver(self.sender, r, data) for r in self.recipients]
                log("SMTP delivered from", self.sender, "to", ", ".join(self.recipients), names)
                self.send("250 2.0.0 OK queued as " + names[0])
                self.reset()
            elif verb == "RSET":
                self.reset()
                self.send("250 2.0.0 OK")
            elif verb in ("NOOP", "VRFY"):
                self.send("250 2.0.0 OK" if verb == "NOOP" else "252 2.5.2 Cannot VRFY user")
            elif verb == "QUIT":
                self.send("221 2.0.0 Bye")
                return
            else:
                self.send("502 5.5.2 Command not recognized")

    def tls(self):
        return isinstance(self.connection, ssl.SSLSocket)

    def reset(self):
        self.sender = None
        self.recipients = []

    def auth(self, arg):
        parts = arg.split()
        mechanism = parts[0].upper() if parts else ""
        try:
            if mechanism == "PLAIN":
                answer = parts[1] if len(parts) > 1 else self.challenge("")
                _, user, password = base64.b64decode(answer).decode("utf-8").split("\0")
            elif mechanism == "LOGIN":
                user = base64.b64decode(parts[1] if len(parts) > 1 else self.challenge("Username:")).decode("utf-8")
                password = base64.b64decode(self.challenge("Password:")).decode("utf-8")
            else:
                self.send("504 5.5.4 Unrecognized authentication type")
                return
        except (ValueError, UnicodeDecodeError):
            self.send("501 5.5.2 Cannot decode response")
            return
        if login_ok(user, password):
            self.user = user
            log("SMTP login", user)
            self.send("235 2.7.0 Authentication successful")
        else:
            log("SMTP login refused", user)
            self.send("535 5.7.8 Authentication credentials invalid")

    def challenge(self, text):
        self.send("334 " + base64.b64encode(text.encode()).decode())
        answer = self.readline()
        if answer == "*":
            raise ValueError("cancelled")
        return answer

    def read_data(self):
        out = bytearray()
        while True:
            line = self.rfile.readline(1 << 20)
            if not line:
                raise EOFError
            if line in (b".\r\n", b".\n"):
                return bytes(out)
            if line.startswith(b"."):
                line = line[1:]
            out += line


class Pop3(Session):

    def converse(self):
        user = None
        box = None
        self.send("+OK WinLucy stand-in POP3 ready")
        while True:
            line = self.readline()
            verb, _, arg = line.partition(" ")
            verb = verb.upper()
            log("POP3 <", "PASS ..." if verb == "PASS" else line)
            if verb == "CAPA":
                self.multi("+OK Capability list follows", ["USER", "UIDL", "TOP"])
            elif verb == "QUIT":
                if box is not None:
                    for name in box.deleted:
                        try:
                            os.remove(os.path.join(box.folder, name))
                        except FileNotFoundError:
                            pass
                    log("POP3", user, "removed", len(box.deleted))
                self.send("+OK Bye")
                return
            elif box is None:
                if verb == "USER" and arg:
                    user = arg.strip()
                    self.send("+OK")
                elif verb == "PASS" and user is not None:
                    if login_ok(user, arg):
                        box = Mailbox(mailbox(user))
                        log("POP3 login", user, len(box.names), "messages")
                        self.send("+OK Logged in")
                    else:
                        log("POP3 login refused", user)
                        user = None
                        self.send("-ERR [AUTH] Invalid login")
                else:
                    self.send("-ERR Log in first")
            elif verb == "STAT":
                live = box.live()
                self.send("+OK %d %d" % (len(live), sum(box.size(n) for n in live)))
            elif verb in ("LIST", "UIDL"):
                show = (lambda n: box.size(n)) if verb == "LIST" else (lambda n: box.names[n - 1])
                if arg:
                    n = box.number(arg)
                    self.send("+OK %d %s" % (n, show(n)) if n else "-ERR No such message")
                else:
                    self.multi("+OK", ["%d %s" % (n, show(n)) for n in box.live()])
            elif verb in ("RETR", "TOP"):
                args = arg.split()
                n = box.number(args[0] if args else "")
                if not n:
                    self.send("-ERR No such message")
                    continue
                data = box.read(n)
                if verb == "TOP":
                    head, sep, body = data.partition(b"\r\n\r\n")
                    lines = body.split(b"\r\n")[:int(args[1]) if len(args) > 1 else 0]
                    data = head + sep + b"\r\n".join(lines)
                self.send("+OK %d octets" % len(data))
                for raw in data.split(b"\r\n") if data else []:
                    self.wfile.write((b"." + raw if raw.startswith(b".") else raw) + b"\r\n")
                self.send(".")
            elif verb == "DELE":
                n = box.number(arg)
                if n:
                    box.deleted.add(box.names[n - 1])
                    self.send("+OK Marked to be deleted")
                else:
                    self.send("-ERR No such message")
            elif verb == "RSET":
                box.deleted.clear()
                self.send("+OK")
            elif verb == "NOOP":
                self.send("+OK")
            else:
                self.send("-ERR Unknown command")

    def multi(self, first, lines):
        self.send(first)
        for line in lines:
            self.send(line)
        self.send(".")


class Mailbox:
    """The messages of one mailbox as they were at login, numbered from 1 in name order."""

    def __init__(self, folder):
        self.folder = folder
        self.names = sorted(n for n in os.listdir(folder) if n.endswith(".eml")) if os.path.isdir(folder) else []
        self.deleted = set()

    def live(self):
        return [i + 1 for i, n in enumerate(self.names) if n not in self.deleted]

    def number(self, text):
        """The message number in text when it names a message not marked deleted, else 0."""
        return int(text) if text.strip().isdigit() and int(text) in self.live() else 0

    def read(self, n):
        with open(os.path.join(self.folder, self.names[n - 1]), "rb") as f:
            data = f.read()
        # POP3 carries lines ending in CRLF
        return re.sub(rb"\r?\n", b"\r\n", data).rstrip(b"\r\n")

    def size(self, n):
        return len(self.read(n)) + 2


class Pop3s(Pop3):

    def setup(self):
        super().setup()
        self.start_tls()


class Server(socketserver.ThreadingTCPServer):
    allow_reuse_address = True
    daemon_threads = True


def main():
    global FOLDER, TLS
    default_state = os.environ.get("WINLUCY_WEBSERVER_STATE") or os.path.join(
        os.environ.get("TMPDIR") or tempfile.gettempdir(), "winlucy-webserver")
    ap = argparse.ArgumentParser(description="WinLucy stand-in SMTP and POP3 server")
    ap.add_argument("--dir", required=True, help="folder of the accounts and mailboxes")
    ap.add_argument("--smtp", type=int, default=2525, help="SMTP port (0: none)")
    ap.add_argument("--pop3", type=int, default=2110, help="POP3 port (0: none)")
    ap.add_argument("--pop3s", type=int, default=0, help="POP3 over TLS port (0: none)")
    ap.add_argument("--account", action="append", default=[], metavar="ADDRESS:PASSWORD")
    ap.add_argument("--bind", default="127.0.0.1")
    ap.add_argument("--state", default=default_state, help="folder of the web server's test CA")
    args = ap.parse_args()
    FOLDER = os.path.abspath(args.dir)
    os.makedirs(FOLDER, exist_ok=True)
    for account in args.account:
        address, _, password = account.partition(":")
        add_account(address, password)
    TLS = make_tls(os.path.abspath(args.state))
    servers = []
    for port, handler in ((args.smtp, Smtp), (args.pop3, Pop3), (args.pop3s, Pop3s)):
        if port and (handler is not Pop3s or TLS is not None):
            server = Server((args.bind, port), handler)
            threading.Thread(target=server.serve_forever, daemon=True).start()
            servers.append("%s %d" % (handler.__name__.upper(), port))
    log("listening on", args.bind, ", ".join(servers), "- folder", FOLDER, "- TLS", "yes" if TLS else "no")
    try:
        threading.Event().wait()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main()
