# Stand-ins for the newspaper and periodical services of the Internet menu (exec'd by webserver.py,
# with route, text, Response and the request helpers in scope):
#   api.example/gedi/get.php                   GEDI's e-paper service (La Stampa, 004 GEDiClient);
#   www.addon-server.example/riviste/get.php   TORVEVO periodicals (Fondazione Lucia Zalbera: RTF);
#   www.addon-server.example/riviste/getRENRORO.php   RENRORO periodicals (Lega del Filo d'Oro: DOCX);
#   www.addon-server.example/marsilio/get.php  Marsilio Editori's books.
# GEDI and the periodicals check the client's token: Base64("<sha1 hex of secret+time>|#|<time>"),
# time being what q=time gave (within five minutes); the secrets are the clients' own.

import io as _np_io
import time as _np_time
import zipfile as _np_zipfile
from xml.sax.saxutils import escape as _np_xml_escape

NP_SECRETS = {"gedi": "YOUR_SHARED_SECRET", "get": "PAPERS_SECRET_PLACEHOLDER",
              "getRENRORO": "RENRORO_SECRET_PLACEHOLDER"}


def _np_json(value, status=200):
    return Response(json.dumps(value, ensure_ascii=False), status, "application/json; charset=utf-8")


# ---- GEDI (La Stampa). data/api.example/gedi/<e-paper>/<N>/<edition>/: the files of the edition
# zip (Atom feeds, EP_1*.xml first) of the day N days before today.

def _gedi_days(req, epaper):
    """{"yyyy-MM-dd": folder} of the e-paper's days, oldest first."""
    root = req.data_path("gedi", os.path.basename(epaper))
    days = {}
    if epaper and os.path.isdir(root):
        for n in sorted((d for d in os.listdir(root) if d.isdigit()), key=int, reverse=True):
            day = datetime.date.today() - datetime.timedelta(days=int(n))
            days[day.isoformat()] = os.path.join(root, n)
    return days


@route("api.example", "/gedi/get.php")
def gedi(req):
    q = req.arg("q")
    if q == "time":
        return text(str(int(_np_time.time())))
    if not token_ok(req.arg("token"), NP_SECRETS["gedi"]):
        return text("token non valido", 403)
    if q == "availableEPapers":
        root = req.data_path("gedi")
        return _np_json({"values": sorted(os.listdir(root)) if os.path.isdir(root) else []})
    days = _gedi_days(req, req.arg("ep"))
    if q == "availableDates":
        return _np_json({"values": list(days)})
    folder = days.get(req.arg("date"))
    if q == "availableEditions":
        return _np_json({"values": sorted(os.listdir(folder)) if folder else []})
    if q == "download":
        edition = os.path.join(folder, os.path.basename(req.arg("ed"))) if folder and req.arg("ed") else ""
        if not os.path.isdir(edition):
            return text("edizione non trovata", 404)
        return Response(zip_of_folder(edition), 200, "application/zip")
    return text("richiesta non valida", 400)


# ---- Periodicals. data/www.addon-server.example/riviste/<endpoint>.json:
#   {"titles": {id: title}, "books": {id: title}, "issues": {title id: [{"id", "no", "year", "file"}]}}
# and the issue files beside it in riviste/<endpoint>/: .rtf is sent as it is, .txt (one paragraph
# a line) as a Word document.

def _np_docx(paragraphs):
    """A minimal .docx holding the paragraphs."""
    body = "".join('<w:p><w:r><w:t xml:space="preserve">%s</w:t></w:r></w:p>' % _np_xml_escape(p) for p in paragraphs)
    parts = {
        "[Content_Types].xml": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
        '<Types xmlns="http://schemas.openxmlformats.org/package/2006/content-types">'
        '<Default Extension="rels" ContentType="application/vnd.openxmlformats-package.relationships+xml"/>'
        '<Default Extension="xml" ContentType="application/xml"/>'
        '<Override PartName="/word/document.xml" ContentType="application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml"/>'
        '</Types>',
        "_rels/.rels": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
        '<Relationships xmlns="http://schemas.openxmlformats.org/package/2006/relationships">'
        '<Relationship Id="rId1" Type="http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument" Target="word/document.xml"/>'
        '</Relationships>',
        "word/document.xml": '<?xml version="1.0" encoding="UTF-8" standalone="yes"?>'
        '<w:document xmlns:w="http://schemas.openxmlformats.org/wordprocessingml/2006/main"><w:body>%s</w:body></w:document>' % body,
    }
    buffer = _np_io.BytesIO()
    with _np_zipfile.ZipFile(buffer, "w", _np_zipfile.ZIP_DEFLATED) as z:
        for name, content in parts.items():
            z.writestr(name, content.encode("utf-8"))
    return buffer.getvalue()


@route("www.addon-server.example", "^/riviste/(get|getRENRORO)\\.php$")
def periodicals(req):
    endpoint = req.path.rsplit("/", 1)[1][:-len(".php")]
    q = req.arg("q")
    if q == "time":
        return text(str(int(_np_time.time())))
    if not token_ok(req.arg("token"), NP_SECRETS[endpoint]):
        return text("token non valido", 403)
    with open(req.data_path("riviste", endpoint + ".json"), encoding="utf-8") as f:
        catalogue = json.load(f)
    if q == "availableTitles":
        return _np_json({"values": catalogue.get("titles", {})})
    if q == "availableBooks":
        return _np_json({"values": catalogue.get("books", {})})
    if q == "availablePapers":
        issues = catalogue.get("issues", {}).get(req.arg("title"), [])
        return _np_json({"values": [{k: v for k, v in i.items() if k != "file"} for i in issues]})
    if q == "download":
        for issues in catalogue.get("issues", {}).values():
            for issue in issues:
                if issue["id"] == req.arg("id"):
                    path = req.data_path("riviste", endpoint, os.path.basename(issue["file"]))
                    if path.endswith(".txt"):
                        with open(path, encoding="utf-8") as f:
                            paragraphs = [line.rstrip("\n") for line in f if line.strip()]
                        return Response(_np_docx(paragraphs), 200,
                                        "application/vnd.openxmlformats-officedocument.wordprocessingml.document")
                    with open(path, "rb") as f:
                        return Response(f.read(), 200, "application/rtf")
        return text("numero non trovato", 404)
    return text("richiesta non valida", 400)


# ---- Marsilio Editori. data/www.addon-server.example/marsilio/catalogo.json: {id: {"title", "file"}};
# the books beside it in marsilio/ (RTF, or UTF-8 text).

@route("www.addon-server.example", "/marsilio/get.php")
def marsilio(req):
    with open(req.data_path("marsilio", "catalogo.json"), encoding="utf-8") as f:
        catalogue = json.load(f)
    q = req.arg("q")
    if q == "availableTitles":
        return _np_json({"values": {k: v["title"] for k, v in catalogue.items()}})
    if q == "download":
        book = catalogue.get(req.arg("id"))
        if not book:
            return text("libro non trovato", 404)
        with open(req.data_path("marsilio", os.path.basename(book["file"])), "rb") as f:
            return Response(f.read(), 200, "application/octet-stream")
    return text("richiesta non valida", 400)
