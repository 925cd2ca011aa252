# Stand-ins for the book services of WinLucy's "Cultura" menu (exec'd by webserver.py, which
# gives route, text, Response and DATA_DIR). Each answer is computed from data/<host>/ and the
# request:
#   addon-server.example/biblioteca/action.php   Biblioteca Don Soltenix (004's
#       BibliotecaTORVEVOClient): q=time, and with a valid token q=genres, q=search, q=download;
#   www.libroparlato.org, libroparlato.org        Libro Parlato Feltre (CILP) web service
#       /wp-json/cilp/webservice: function=login, search, register; audiobook zips /audiolibri/;
#   lnx.libroparlato.eu                           the free audiobooks list (static
#       /riepilogo/winlucy.txt) and their zips /gratuiti/;
#   www.libroparlato-uici.example/webservice.php  Libro Parlato UICI: q=login, search, download
#       (DAISY books as zips);
#   www.cavazza.it/telebook/libriw/               Telebook books, .bz2 of their RTF, behind
#       HTTP Basic authentication;
#   www.download-server.example/ObveZa/           Obveza's files, each <name>.gz a gzip of
#       data's <name> (a folder becomes a tar of its articles, in code page 850 as the
#       Obveza archives are).
# An archive asked as <name>.zip is built from the data folder <name>.zip/.

import base64
import bz2
import gzip
import io
import json
import os
import secrets
import tarfile
import time


def _json(value, status=200):
    return Response(json.dumps(value, ensure_ascii=False), status, "application/json; charset=utf-8")


def _load_json(host, *parts):
    with open(os.path.join(DATA_DIR, host, *parts), encoding="utf-8") as f:
        return json.load(f)


def _tar_of_folder(folder):
    """A classic tar of the folder's text files, their text turned to code page 850."""
    buffer = io.BytesIO()
    with tarfile.open(fileobj=buffer, mode="w", format=tarfile.USTAR_FORMAT) as tar:
        for name in sorted(os.listdir(folder)):
            with open(os.path.join(folder, name), encoding="utf-8") as f:
                body = f.read().encode("cp850")
            info = tarfile.TarInfo(name)
            info.size = len(body)
            info.mtime = int(os.path.getmtime(os.path.join(folder, name)))
            tar.addfile(info, io.BytesIO(body))
    return buffer.getvalue()


def _zip_response(req):
    """<name>.zip built from the data folder <name>.zip/, else None (then the files answer)."""
    folder = req.data_path(*[p for p in req.path.split("/") if p not in ("", ".", "..")])
    if req.path.lower().endswith(".zip") and os.path.isdir(folder):
        return Response(zip_of_folder(folder), 200, "application/zip")
    return None


# ----------------------------------------------------------------- Biblioteca Don Soltenix

BIBLIOTECA = "addon-server.example"
BIBLIOTECA_VALIDITA_TOKEN = 300  # seconds a token's time may be away from now


def _biblioteca_token_valido(token):
    """token = Base64(sha1hex(secret + time) + "|#|" + time), time from q=time, still recent."""
    with open(os.path.join(DATA_DIR, BIBLIOTECA, "biblioteca", "segreto.txt"), encoding="utf-8") as f:
        segreto = f.read().strip()
    return token_ok(token, segreto, BIBLIOTECA_VALIDITA_TOKEN)


@route(BIBLIOTECA, "^/biblioteca/")
def biblioteca(req):
    if req.path != "/biblioteca/action.php":
        return text("Not Found", 404)
    q = req.arg("q")
    if q == "time":
        return text(str(int(time.time())))
    if not _biblioteca_token_valido(req.arg("token")):
        return text("Token non valido", 403)
    if q == "genres":
        return _json(_load_json(BIBLIOTECA, "biblioteca", "generi.json"))
    libri = _load_json(BIBLIOTECA, "biblioteca", "libri.json")
    if q == "search":
        titolo, autore, genere = req.arg("title").lower(), req.arg("author").lower(), req.arg("genre")
        trovati = [{"id": b["id"], "title": b["title"], "author": b["author"], "format": b["format"],
                    "genre": b["genre"], "position": 0}
                   for b in libri
                   if titolo in b["title"].lower() and autore in b["author"].lower() and genere in ("", b["genre"])]
        return _json(trovati, 200 if trovati else 404)
    if q == "download":
        for b in libri:
            if b["id"] == req.arg("id"):
                with open(req.data_path("biblioteca", "libri", b["file"]), "rb") as f:
                    return Response(f.read(), 200, "application/octet-stream")
        return text("Libro non trovato", 404)
    return text("Richiesta non valida", 400)


# ----------------------------------------------------------------- Libro Parlato Feltre (CILP)

CILP = "libroparlato.org"  # data folder of both hosts
CILP_TOKEN = {}            # token -> email, given by login
CILP_REGISTRATI = []       # accounts registered while the server runs


def _cilp_account(email, password):
    utenti = _load_json(CILP, "utenti.json") + CILP_REGISTRATI
    return any(u["email"].lower() == email.lower() and u["password"] == password for u in utenti)


@route("www.libroparlato.org", "^/wp-json/cilp/webservice/?$", methods=("GET", "POST"))
@route("libroparlato.org", "^/wp-json/cilp/webservice/?$", methods=("GET", "POST"))
def cilp_webservice(req):
    funzione = req.arg("function")
    email, password = req.arg("data[credenziali][email]"), req.arg("data[credenziali][password]")
    risposta = {"status": "error", "function": funzione, "data": None, "error": ""}
    if funzione == "login":
        if _cilp_account(email, password):
            token = secrets.token_hex(16)
            CILP_TOKEN[token] = email.lower()
            risposta.update(status="ok", data={"token": token})
        else:
            risposta["error"] = "Email o password non validi"
    elif funzione == "search":
        if not _cilp_account(email, password) or CILP_TOKEN.get(req.arg("data[credenziali][token]")) != email.lower():
            risposta.update(data=[], error="Accesso non valido")
            return _json(risposta)
        materie = _load_json(CILP, "materie.json")
        lingue = _load_json(CILP, "lingue.json")
        criteri = {"titolo": req.arg("data[titolo]").lower(), "autore": req.arg("data[autore]").lower(),
                   "donatore": req.arg("data[donatore]").lower()}
        materia = materie.get(req.arg("data[materia]"), "?") if req.arg("data[materia]") else ""
        lingua = lingue.get(req.arg("data[lingua]"), "?") if req.arg("data[lingua]") else ""
        trovati = [{k: b[k] for k in ("titolo", "sottotitolo", "autore", "materia", "lingua", "link", "descrizione", "dimensione")}
                   for b in _load_json(CILP, "catalogo.json")
                   if all(v in b[k].lower() for k, v in criteri.items())
                   and materia in ("", b["materia"]) and lingua in ("", b["lingua"])]
        risposta.update(status="ok", data=trovati)
    elif funzione == "register":
        dati = {k[len("data[0]["):-1]: v[0] for k, v in req.query.items() if k.startswith("data[0][")}
        mancanti = [c for c in ("tipologia", "nome", "cognome", "email", "password") if not dati.get(c, "").strip()]
        utenti = _load_json(CILP, "utenti.json") + CILP_REGISTRATI
        if mancanti:
            risposta["error"] = "Campi obbligatori mancanti: " + ", ".join(mancanti)
        elif dati["email"] != dati.get("conferma_email") or dati["password"] != dati.get("conferma_password"):
            risposta["error"] = "Email o password di conferma diverse"
        elif any(u["email"].lower() == dati["email"].lower() for u in utenti):
            risposta["error"] = "Email gia' registrata"
        else:
            CILP_REGISTRATI.append({"email": dati["email"], "password": dati["password"]})
            req.record("registrazioni.jsonl", {k: v for k, v in dati.items() if "password" not in k})
            risposta["status"] = "ok"
    else:
        risposta["error"] = "Funzione sconosciuta"
    return _json(risposta)


@route("libroparlato.org", "^/audiolibri/")
@route("lnx.libroparlato.eu", "^/gratuiti/")
def cilp_audiolibro(req):
    return _zip_response(req)


@route("libroparlato.org", "^/")
@route("www.libroparlato.org", "^/")
def cilp_altro(req):
    """The account and catalogue files of the data folder are not pages of the site."""
    return text("Not Found", 404)


# ----------------------------------------------------------------- Libro Parlato UICI

UICI = "www.libroparlato-uici.example"
UICI_TOKEN = {}  # token -> username


@route(UICI, "^/")
def uici(req):
    if req.path != "/webservice.php":
        return text("Not Found", 404)
    q = req.arg("q")
    if q == "login":
        for u in _load_json(UICI, "utenti.json"):
            if u["username"] == req.arg("username") and u["password"] == req.arg("password"):
                token = secrets.token_hex(16)
                UICI_TOKEN[token] = u["username"]
                return _json({"token": token})
        return _json({"error": "Nome utente o password errati"}, 401)
    if req.arg("token") not in UICI_TOKEN:
        return _json({"error": "Accesso non valido"}, 401)
    catalogo = _load_json(UICI, "catalogo.json")
    if q == "search":
        titolo, autore = req.arg("titolo").lower(), req.arg("autore").lower()
        return _json({"values": [b for b in catalogo if titolo in b["titolo"].lower() and autore in b["autore"].lower()]})
    if q == "download":
        if any(b["id"] == req.arg("id") for b in catalogo):
            return Response(zip_of_folder(req.data_path("libri", req.arg("id") + ".zip")), 200, "application/zip")
        return _json({"error": "Libro non trovato"}, 404)
    return _json({"error": "Richiesta non valida"}, 400)


# ----------------------------------------------------------------- Telebook (Cavazza)

TELEBOOK = "www.cavazza.it"


@route(TELEBOOK, "^/")
def telebook(req):
    utenti = {}
    with open(req.data_path("utenti.txt"), encoding="utf-8") as f:
        for riga in f:
            if riga.strip() and not riga.startswith("#"):
                utente, password = riga.rstrip("\n").split("\t")
                utenti[utente] = password
    try:
        schema, _, credenziali = (req.headers.get("Authorization") or "").partition(" ")
        utente, _, password = base64.b64decode(credenziali).decode("utf-8").partition(":")
        autorizzato = schema.lower() == "basic" and utente in utenti and utenti[utente] == password
    except (ValueError, UnicodeError):
        autorizzato = False
    if not autorizzato:
        r = text("Autenticazione richiesta", 401)
        r.headers["WWW-Authenticate"] = 'Basic realm="Telebook"'
        return r
    nome = req.path.rpartition("/")[2].lower()
    libro = req.data_path("telebook", "libriw", nome[:-len(".bz2")] + ".rtf")
    if not req.path.startswith("/telebook/libriw/") or not nome.endswith(".bz2") or not os.path.isfile(libro):
        return text("Not Found", 404)
    with open(libro, "rb") as f:
        return Response(bz2.compress(f.read()), 200, "application/x-bzip2")


# ----------------------------------------------------------------- Obveza

@route("www.download-server.example", "^/ObveZa/.+\\.gz$")
def obveza(req):
    origine = req.data_path("ObveZa", req.path.rpartition("/")[2][:-len(".gz")])
    if os.path.isdir(origine):
        contenuto = _tar_of_folder(origine)
    elif os.path.isfile(origine):
        with open(origine, "rb") as f:
            contenuto = f.read()
    else:
        return text("Not Found", 404)
    return Response(gzip.compress(contenuto), 200, "application/gzip")
