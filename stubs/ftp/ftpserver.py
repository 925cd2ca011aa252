#!/usr/bin/python3
"""Stand-in for the newspapers' FTP servers (Il Gazzettino, Il Messaggero, Il Mattino,
Il Corriere Adriatico on the server whose address is the setting ServerFtpGiornali, and
L'Adige's ftp.ladige.it, the setting ServerFtpLAdige), served by Debian's python3-pyftpdlib.

The data folder (default data/ beside this program) holds:
  users.txt            one account a line: user, password and home folder, tab-separated;
  <home>/<name>/       an edition, whose folder name is the archive's name with "@N" where
                       the date N days before today goes (yyyyMMdd):
                         GAZ@0.tar.gz/  -> GAZ<today>.tar.gz, a gzip'd tar whose entries are
                                           ./<date>/<the folder's files>, as the papers send them;
                         @1.zip/        -> <yesterday>.zip, a zip of the folder's files.
At start the archives are built for today's date into the served folder (--root, default a
new temporary folder), and each account sees its home there (read only: list, MDTM, RETR).

    /usr/bin/python3 stubs/ftp/ftpserver.py [--port 2121] [--bind 127.0.0.1] [--root DIR] [--log FILE]

Prints "ready <port>" on stdout once it listens. Python 3 standard library + pyftpdlib.
"""

import argparse
import datetime
import gzip
import io
import logging
import os
import re
import shutil
import sys
import tarfile
import tempfile
import zipfile

from pyftpdlib.authorizers import DummyAuthorizer
from pyftpdlib.handlers import FTPHandler
from pyftpdlib.servers import FTPServer

HERE = os.path.dirname(os.path.abspath(__file__))


def files_of(folder):
    """(relative path with "/", full path) of every file under folder, sorted."""
    result = []
    for parent, dirs, files in os.walk(folder):
        dirs.sort()
        for name in sorted(files):
            full = os.path.join(parent, name)
            result.append((os.path.relpath(full, folder).replace(os.sep, "/"), full))
    return result


def build_tar_gz(folder, date, target):
    """./<date>/... entries in the classic tar layout (names up to 100 bytes, UTF-8)."""
    buffer = io.BytesIO()
    with tarfile.open(fileobj=buffer, mode="w", format=tarfile.GNU_FORMAT, encoding="utf-8") as tar:
        for relative, full in files_of(folder):
            with open(full, "rb") as f:
                data = f.read()
            info = tarfile.TarInfo("./%s/%s" % (date, relative))
            info.size = len(data)
            info.mtime = int(os.path.getmtime(full))
            tar.addfile(info, io.BytesIO(data))
    with gzip.open(target, "wb") as f:
        f.write(buffer.getvalue())


def build_zip(folder, target):
    with zipfile.ZipFile(target, "w", zipfile.ZIP_DEFLATED) as z:
        for relative, full in files_of(folder):
            z.write(full, relative)


def build_archives(data, root, today):
    """Builds every home's archives into root/<home>; returns {home: path}."""
    homes = {}
    for entry in sorted(os.listdir(data)):
        source = os.path.join(data, entry)
        if not os.path.isdir(source):
            continue
        home = os.path.join(root, entry)
        os.makedirs(home, exist_ok=True)
        homes[entry] = home
        for name in sorted(os.listdir(source)):
            m = re.fullmatch(r"(.*)@(\d+)(\.tar\.gz|\.zip)", name)
            if not m or not os.path.isdir(os.path.join(source, name)):
                continue
            date = (today - datetime.timedelta(days=int(m.group(2)))).strftime("%Y%m%d")
            target = os.path.join(home, m.group(1) + date + m.group(3))
            if m.group(3) == ".zip":
                build_zip(os.path.join(source, name), target)
            else:
                build_tar_gz(os.path.join(source, name), date, target)
    return homes


def main():
    ap = argparse.ArgumentParser(description="WinLucy stand-in for the newspapers' FTP servers")
    ap.add_argument("--port", type=int, default=2121)
    ap.add_argument("--bind", default="127.0.0.1")
    ap.add_argument("--data", default=os.path.join(HERE, "data"))
    ap.add_argument("--root", default=None, help="folder to serve from (default: a new temporary folder)")
    ap.add_argument("--log", default=None, help="file for the log of the sessions (default: stderr)")
    args = ap.parse_args()

    root = args.root or tempfile.mkdtemp(prefix="winlucy-ftp-")
    if os.path.isdir(root):
        shutil.rmtree(root)
    os.makedirs(root)
    homes = build_archives(args.data, root, datetime.date.today())

    authorizer = DummyAuthorizer()
    with open(os.path.join(args.data, "users.txt"), encoding="utf-8") as f:
        for line in f:
            if line.strip() and not line.startswith("#"):
                user, password, home = line.rstrip("\n").split("\t")
                authorizer.add_user(user, password, homes[home], perm="elr")

    if args.log:
        logging.basicConfig(filename=args.log, level=logging.INFO, format="[%(asctime)s] %(message)s")
    handler = FTPHandler
    handler.authorizer = authorizer
    handler.passive_ports = None
    server = FTPServer((args.bind, args.port), handler)
    print("ready %d" % server.address[1], flush=True)
    server.serve_forever()


if __name__ == "__main__":
    sys.exit(main())
