#!/usr/bin/env python3
"""Stand-in web server for the sites WinLucy talks to (they can't be had here).

It is the HTTP proxy Mono's web clients use (http_proxy=http://127.0.0.1:8899):
  * `GET http://host/path` (absolute URL) is served for `host`;
  * `CONNECT host:443` is answered with TLS under a certificate for `host` signed by a
    test CA, and the requests inside are served for `host` the same way;
  * a plain `GET /path` with a Host header is served for that host too.
Answers come from a handler of this program for (host, path) when there is one (dynamic
answers, computed from the data and the request), else from the file
`data/<host>/<path>` (a folder gives its index.html), else 404.

The test CA and the per-host certificates are made with the `openssl` command into the
state folder (--state, default $WINLUCY_WEBSERVER_STATE or ${TMPDIR:-/tmp}/winlucy-webserver),
once; later starts reuse them. Add the CA to Mono's trust before a try:
    python3 stubs/webserver/webserver.py --init          # prints the CA file
    cert-sync --user <state>/ca.pem                       # (as root, without --user: machine store)
Start:
    python3 stubs/webserver/webserver.py [--port 8899] [--bind 127.0.0.1]
Requests are logged to stderr. Python 3 standard library only.

Adding a host: put its files under data/<host>/, and where an answer must be computed,
add a handler below with @route(host, path[, methods]) (path "^..." is a regular
expression). A handler gets a Request and returns a Response, or None to fall back to
the files.
"""

import argparse
import base64
import datetime
import hashlib
import io
import json
import mimetypes
import os
import re
import secrets
import socket
import ssl
import subprocess
import sys
import tempfile
import threading
import time
import urllib.parse
import zipfile
from http.server import BaseHTTPRequestHandler, ThreadingHTTPServer

HERE = os.path.dirname(os.path.abspath(__file__))
DATA_DIR = os.path.join(HERE, "data")
STATE_DIR = None  # set in main()


# --------------------------------------------------------------------------- requests

class Request:
    def __init__(self, method, scheme, host, path, query, headers, body):
        self.method = method          # "GET", "POST", ...
        self.scheme = scheme          # "http" or "https"
        self.host = host              # lower case, no port
        self.path = path              # decoded, starts with "/"
        self.query = query            # dict: name -> list of values
        self.headers = headers        # email.message.Message (case-insensitive get)
        self.body = body              # bytes

    def arg(self, name, default=""):
        """First value of a query or form field."""
        for source in (self.form(), self.query):
            if name in source and source[name]:
                return source[name][0]
        return default

    def form(self):
        ctype = (self.headers.get("Content-Type") or "").split(";")[0].strip().lower()
        if ctype == "application/x-www-form-urlencoded" and self.body:
            charset = "utf-8"
            m = re.search(r"charset=([\w-]+)", self.headers.get("Content-Type") or "", re.I)
            if m:
                charset = m.group(1)
            return urllib.parse.parse_qs(self.body.decode(charset, "replace"), keep_blank_values=True)
        return {}

    def data_path(self, *parts):
        """A file in this host's data folder."""
        return os.path.join(DATA_DIR, self.host, *parts)

    def record(self, name, entry):
        """Appends a JSON line to <state>/records/<host>/<name> (what the site received)."""
        folder = os.path.join(STATE_DIR, "records", self.host)
        os.makedirs(folder, exist_ok=True)
        entry = dict(entry, time=datetime.datetime.now().isoformat(timespec="seconds"))
        with open(os.path.join(folder, name), "a", encoding="utf-8") as f:
            f.write(json.dumps(entry, ensure_ascii=False) + "\n")


class Response:
    def __init__(self, body=b"", status=200, content_type="text/plain; charset=utf-8", headers=None):
        self.body = body.encode("utf-8") if isinstance(body, str) else body
        self.status = status
        self.content_type = content_type
        self.headers = headers or {}


def text(body, status=200, content_type="text/plain; charset=utf-8"):
    return Response(body, status, content_type)


def zip_of_folder(folder):
    """The folder's files as a zip, their names relative to the folder."""
    buffer = io.BytesIO()
    with zipfile.ZipFile(buffer, "w", zipfile.ZIP_DEFLATED) as z:
        for parent, dirs, files in os.walk(folder):
            dirs.sort()
            for name in sorted(files):
                full = os.path.join(parent, name)
                z.write(full, os.path.relpath(full, folder).replace(os.sep, "/"))
    return buffer.getvalue()


def token_ok(token, secret, max_age=300):
    """The clients' token, Base64("<sha1 hex of secret+time>|#|<time>"): made with secret, and its
    time at most max_age seconds away from now."""
    try:
        digest, _, stamp = base64.b64decode(token).decode("ascii").partition("|#|")
        fresh = abs(time.time() - int(stamp)) <= max_age
    except (ValueError, UnicodeError):
        return False
    return fresh and secrets.compare_digest(digest, hashlib.sha1((secret + stamp).encode("ascii")).hexdigest())


ROUTES = []  # (host, path or compiled regex, methods, function)


def route(host, path, methods=("GET", "HEAD")):
    def register(function):
        pattern = re.compile(path) if path.startswith("^") else path
        ROUTES.append((host.lower(), pattern, tuple(m.upper() for m in methods), function))
        return function
    return register


# --------------------------------------------------------------------------- handlers

# www.program-site.example: the program's own site (registration, updates).

REGISTRATION_FIELDS = ("nome", "cognome", "indirizzo", "cap", "comune", "provincia",
                       "codicefiscale", "telefono", "email", "disabilita")


@route("www.program-site.example", "/api/mail.aspx", methods=("GET", "POST"))
def program_site_registration(req):
    """WinlucyRegistrazione.SendRequest posts the ten fields; "0" means received."""
    if req.method != "POST":
        return text("Errore: richiesta non valida", 405)
    form = req.form()
    missing = [f for f in REGISTRATION_FIELDS if not "".join(form.get(f, [])).strip()]
    if missing:
        return text("Errore: campi mancanti: " + ", ".join(missing))
    req.record("registrazioni.jsonl", {f: form[f][0] for f in REGISTRATION_FIELDS})
    return text("0")


@route("www.product-site.example", "/download/speedtest.txt")
@route("www.program-site.example", "/download/speedtest.txt")
def speedtest(req):
    """The speed test downloads this and takes it to be 1 MB."""
    line = b"WinLucy speed test 0123456789 abcdefghijklmnopqrstuvwxyz\n"
    size = 1024 * 1024
    return Response((line * (size // len(line) + 1))[:size])


# --------------------------------------------------------------------------- certificates

_cert_lock = threading.Lock()
_contexts = {}


def _openssl(*args):
    subprocess.run(("openssl",) + args, check=True, stdout=subprocess.DEVNULL, stderr=subprocess.PIPE)


def ensure_ca():
    ca_key = os.path.join(STATE_DIR, "ca.key")
    ca_pem = os.path.join(STATE_DIR, "ca.pem")
    with _cert_lock:
        if not (os.path.exists(ca_key) and os.path.exists(ca_pem)):
            os.makedirs(STATE_DIR, exist_ok=True)
            _openssl("req", "-x509", "-newkey", "rsa:2048", "-nodes", "-sha256",
                     "-keyout", ca_key, "-out", ca_pem, "-days", "3650",
                     "-subj", "/O=WinLucy stand-ins/CN=WinLucy Test CA",
                     "-addext", "basicConstraints=critical,CA:TRUE",
                     "-addext", "keyUsage=critical,keyCertSign,cRLSign")
        host_key = os.path.join(STATE_DIR, "host.key")
        if not os.path.exists(host_key):
            _openssl("genpkey", "-algorithm", "RSA", "-pkeyopt", "rsa_keygen_bits:2048", "-out", host_key)
    return ca_pem


def host_context(host):
    """TLS server context with a certificate for host, signed by the test CA."""
    with _cert_lock:
        if host in _contexts:
            return _contexts[host]
        folder = os.path.join(STATE_DIR, "hosts")
        os.makedirs(folder, exist_ok=True)
        safe = re.sub(r"[^A-Za-z0-9.-]", "_", host)
        cert = os.path.join(folder, safe + ".pem")
        key = os.path.join(STATE_DIR, "host.key")
        if not os.path.exists(cert):
            try:
                socket.inet_pton(socket.AF_INET6 if ":" in host else socket.AF_INET, host)
                san = "IP:" + host
            except OSError:
                san = "DNS:" + host
            with tempfile.TemporaryDirectory() as tmp:
                csr = os.path.join(tmp, "host.csr")
                ext = os.path.join(tmp, "ext.cnf")
                with open(ext, "w") as f:
                    f.write("basicConstraints=CA:FALSE\nkeyUsage=critical,digitalSignature,keyEncipherment\n"
                            "extendedKeyUsage=serverAuth\nsubjectAltName=%s\n" % san)
                _openssl("req", "-new", "-key", key, "-out", csr, "-subj", "/CN=" + host[:64])
                _openssl("x509", "-req", "-in", csr, "-CA", os.path.join(STATE_DIR, "ca.pem"),
                         "-CAkey", os.path.join(STATE_DIR, "ca.key"), "-sha256", "-days", "825",
                         "-set_serial", "0x" + secrets.token_hex(8), "-extfile", ext, "-out", cert + ".tmp")
                os.replace(cert + ".tmp", cert)
        ctx = ssl.SSLContext(ssl.PROTOCOL_TLS_SERVER)
        ctx.load_cert_chain(cert, key)
        _contexts[host] = ctx
        return ctx


# --------------------------------------------------------------------------- serving

class Handler(BaseHTTPRequestHandler):
    protocol_version = "HTTP/1.1"
    server_version = "WinLucyStandIn/1.0"
    tls_host = None  # set on the handler that serves the inside of a CONNECT

    def do_CONNECT(self):
        host, _, port = self.path.rpartition(":")
        host = (host or self.path).strip("[]").lower()
        try:
            ctx = host_context(host)
        except Exception as e:  # openssl failed
            self.log_message("certificate for %s failed: %s", host, e)
            self.send_error(502)
            return
        self.send_response_only(200, "Connection Established")
        self.end_headers()
        self.wfile.flush()
        self.log_request(200)
        try:
            tls = ctx.wrap_socket(self.connection, server_side=True)
        except (ssl.SSLError, OSError) as e:
            self.log_message("TLS with the client for %s failed: %s", host, e)
            self.close_connection = True
            return
        inner = type("TlsHandler", (Handler,), {"tls_host": host})
        try:
            inner(tls, self.client_address, self.server)
        finally:
            try:
                tls.close()
            except OSError:
                pass
        self.close_connection = True

    def do_GET(self):
        self.dispatch()

    do_HEAD = do_POST = do_PUT = do_DELETE = do_PATCH = do_OPTIONS = do_GET

    def read_body(self):
        if "chunked" in (self.headers.get("Transfer-Encoding") or "").lower():
            body = b""
            while True:
                size = int(self.rfile.readline().split(b";")[0].strip() or b"0", 16)
                if size == 0:
                    while self.rfile.readline() not in (b"\r\n", b"\n", b""):
                        pass
                    return body
                body += self.rfile.read(size)
                self.rfile.readline()
        length = int(self.headers.get("Content-Length") or 0)
        return self.rfile.read(length) if length > 0 else b""

    def dispatch(self):
        if self.path.lower().startswith(("http://", "https://")):
            url = urllib.parse.urlsplit(self.path)
            scheme, host, rest = url.scheme.lower(), (url.hostname or ""), url.path or "/"
            query = url.query
        else:
            scheme = "https" if self.tls_host else "http"
            host = self.tls_host or (self.headers.get("Host") or "").rsplit(":", 1)[0].strip("[]")
            rest, _, query = self.path.partition("?")
        host = host.lower()
        req = Request(self.command, scheme, host, urllib.parse.unquote(rest or "/"),
                      urllib.parse.parse_qs(query, keep_blank_values=True), self.headers, self.read_body())
        try:
            resp = self.answer(req)
        except Exception as e:
            self.log_message("handler error for %s%s: %r", host, req.path, e)
            resp = text("Internal Server Error", 500)
        self.send_response(resp.status)
        self.send_header("Content-Type", resp.content_type)
        self.send_header("Content-Length", str(len(resp.body)))
        for name, value in resp.headers.items():
            self.send_header(name, value)
        self.end_headers()
        if self.command != "HEAD":
            self.wfile.write(resp.body)

    def answer(self, req):
        for host, pattern, methods, function in ROUTES:
            if host != req.host:
                continue
            if (pattern.match(req.path) if hasattr(pattern, "match") else pattern == req.path):
                if req.method in methods:
                    resp = function(req)
                    if resp is not None:
                        return resp
        if req.method not in ("GET", "HEAD"):
            return text("Not Found", 404)
        return static_file(req)

    def log_request(self, code="-", size="-"):
        target = self.path
        if self.tls_host and not target.lower().startswith("http"):
            target = "https://%s%s" % (self.tls_host, target)
        self.log_message('"%s %s" %s', self.command, target, code)

    def log_message(self, fmt, *args):
        sys.stderr.write("[webserver] %s %s\n" % (self.client_address[0], fmt % args))


def static_file(req):
    root = os.path.realpath(os.path.join(DATA_DIR, req.host))
    if not req.host or not os.path.isdir(root):
        return text("Not Found", 404)
    parts = [p for p in req.path.split("/") if p not in ("", ".")]
    if ".." in parts:
        return text("Not Found", 404)
    target = os.path.join(root, *parts)
    if os.path.isdir(target):
        target = os.path.join(target, "index.html")
    if not os.path.isfile(target) or not os.path.realpath(target).startswith(root + os.sep):
        return text("Not Found", 404)
    ctype = mimetypes.guess_type(target)[0] or "application/octet-stream"
    if ctype.startswith("text/") or ctype in ("application/json", "application/xml", "application/javascript"):
        ctype += "; charset=utf-8"
    with open(target, "rb") as f:
        return Response(f.read(), 200, ctype)


# Handlers of further hosts live in sites/<name>.py, one file a site or area; they use route,
# text, Response and the helpers above.
SITES_DIR = os.path.join(HERE, "sites")
for _name in sorted(os.listdir(SITES_DIR)) if os.path.isdir(SITES_DIR) else []:
    if _name.endswith(".py"):
        with open(os.path.join(SITES_DIR, _name), encoding="utf-8") as _f:
            exec(compile(_f.read(), os.path.join(SITES_DIR, _name), "exec"), globals())


def main():
    global STATE_DIR, DATA_DIR
    default_state = os.environ.get("WINLUCY_WEBSERVER_STATE") or os.path.join(
        os.environ.get("TMPDIR") or tempfile.gettempdir(), "winlucy-webserver")
    ap = argparse.ArgumentParser(description="WinLucy stand-in web server and HTTP proxy")
    ap.add_argument("--port", type=int, default=int(os.environ.get("WINLUCY_WEBSERVER_PORT") or 8899))
    ap.add_argument("--bind", default="127.0.0.1")
    ap.add_argument("--data", default=DATA_DIR, help="folder of data/<host>/ (default: beside this program)")
    ap.add_argument("--state", default=default_state, help="folder for the test CA, certificates and records")
    ap.add_argument("--init", action="store_true", help="only make the test CA, print its file and exit")
    args = ap.parse_args()
    STATE_DIR = os.path.abspath(args.state)
    DATA_DIR = os.path.abspath(args.data)
    ca = ensure_ca()
    if args.init:
        print(ca)
        return
    server = ThreadingHTTPServer((args.bind, args.port), Handler)
    server.daemon_threads = True
    sys.stderr.write("[webserver] listening on http://%s:%d/ (data %s, CA %s)\n"
                     % (args.bind, server.server_address[1], DATA_DIR, ca))
    sys.stderr.flush()
    try:
        server.serve_forever()
    except KeyboardInterrupt:
        pass


if __name__ == "__main__":
    main()
