# Stand-in for the site of the Unione Italiana dei Ciechi (www.uiciechi.it; exec'd by
# webserver.py, which gives route, text, Response and DATA_DIR), one of the sites the free web
# browsing screen (WebBrowserFree.vb) offers among its favourites. Its pages are the files of
# data/www.uiciechi.it/; the home page's newsletter form posts to /newsletter, answered here: a
# name, a valid e-mail address and a section of sezioni.txt subscribe (recorded in
# <state>/records/www.uiciechi.it/newsletter.jsonl), else the page says what is missing.

import html as _uici_html
import os
import re


def _uici_page(title, *paragraphs):
    return text("<!DOCTYPE html>\n<html lang=\"it\">\n<head>\n<meta charset=\"utf-8\">\n<title>%s - UICI</title>\n</head>\n<body>\n"
                "<h1>%s</h1>\n%s\n<p><a href=\"/\">Torna alla pagina principale</a></p>\n</body>\n</html>\n"
                % (title, title, "\n".join("<p>%s</p>" % p for p in paragraphs)), 200, "text/html; charset=utf-8")


@route("www.uiciechi.it", "/newsletter", methods=("POST",))
def uiciechi_newsletter(req):
    nome, email, sigla = req.arg("nome").strip(), req.arg("email").strip(), req.arg("sezione").strip()
    with open(os.path.join(DATA_DIR, "www.uiciechi.it", "sezioni.txt"), encoding="utf-8") as f:
        sezioni = dict(line.rstrip("\r\n").split("\t")[:2] for line in f if line.strip() and not line.startswith("#"))
    errors = []
    if not nome:
        errors.append("Manca il nome.")
    if not re.match(r"^[^@\s]+@[^@\s]+\.[A-Za-z]{2,}$", email):
        errors.append("L'indirizzo di posta elettronica non è valido.")
    if sigla not in sezioni:
        errors.append("Scegli una sezione.")
    if errors:
        return _uici_page("Iscrizione non riuscita", *errors)
    req.record("newsletter.jsonl", {"nome": nome, "email": email, "sezione": sigla})
    return _uici_page("Iscrizione confermata", "Grazie %s: la newsletter della sezione di %s arriverà a %s."
                      % (_uici_html.escape(nome), sezioni[sigla], _uici_html.escape(email)))
