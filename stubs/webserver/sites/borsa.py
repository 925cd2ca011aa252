# Stand-in for La Stampa's finance pages (finanza.lastampa.it; exec'd by webserver.py, which
# gives route, text, Response and DATA_DIR), as the Borsa e Finanza screen (BorsaFinanza.vb)
# reads them: /Ricerca/ricercaTitoli.aspx?s=<text>&sty=<kind> lists, one table row each, the
# shares of that kind whose name or code holds the text, each a link to its quote page
# /Azioni/scheda.aspx?titolo=<code>, which gives the values under the element ids the screen
# reads (ctl00_ContentWideLeft_...). Shares are data/finanza.lastampa.it/titoli.txt; the
# change is computed from the price and the previous price, the update time is today's.

import datetime
import html
import os


def _borsa_titoli():
    with open(os.path.join(DATA_DIR, "finanza.lastampa.it", "titoli.txt"), encoding="utf-8") as f:
        return [line.rstrip("\r\n").split("\t") for line in f if line.strip() and not line.startswith("#")]


def _borsa_page(title, body):
    return text("<html><head><meta charset=\"utf-8\"><title>%s - Finanza La Stampa</title></head><body>\n"
                "<form id=\"aspnetForm\" method=\"post\" action=\"\">\n%s\n</form></body></html>\n" % (html.escape(title), body),
                200, "text/html; charset=utf-8")


@route("finanza.lastampa.it", "/Ricerca/ricercaTitoli.aspx")
def borsa_ricerca(req):
    wanted, kind = req.arg("s").strip().lower(), req.arg("sty").strip().upper()
    found = [t for t in _borsa_titoli() if wanted and (wanted in t[1].lower() or wanted in t[0].lower())
             and (not kind or t[2] == kind)]
    rows = "\n".join("<tr><td><a href=\"/Azioni/scheda.aspx?titolo=%s\">%s</a></td><td>%s</td></tr>"
                     % (html.escape(t[0]), html.escape(t[1]), t[7]) for t in found)
    if not rows:
        return _borsa_page("Ricerca titoli", "<p>Nessun titolo trovato per %s</p>" % html.escape(req.arg("s")))
    return _borsa_page("Ricerca titoli", "<h1>Risultati della ricerca</h1>\n<table>\n<thead><tr><th>Titolo</th><th>Prezzo</th></tr></thead>\n"
                       "<tbody>\n%s\n</tbody>\n</table>" % rows)


@route("finanza.lastampa.it", "/Azioni/scheda.aspx")
def borsa_scheda(req):
    found = [t for t in _borsa_titoli() if t[0] == req.arg("titolo").strip().upper()]
    if not found:
        return None
    code, name, _, apertura, minimo, massimo, precedente, prezzo, ora = found[0]
    number = lambda s: float(s.replace(",", "."))
    change = (number(prezzo) - number(precedente)) / number(precedente) * 100
    ids = (("HeaderTitle_lblPrice", prezzo), ("HeaderTitle_lblPercentChange", ("%+.2f%%" % change).replace(".", ",")),
           ("HeaderTitle_lblLastUpdate", "%s %s" % (datetime.date.today().strftime("%d/%m/%Y"), ora)),
           ("MTAdata_label1", code), ("MTAdata_label2", apertura), ("MTAdata_label3", minimo),
           ("MTAdata_label4", massimo), ("MTAdata_label5", precedente))
    return _borsa_page(name, "<h1>%s</h1>\n%s" % (html.escape(name), "\n".join(
        "<p><span id=\"ctl00_ContentWideLeft_%s\">%s</span></p>" % (i, html.escape(v)) for i, v in ids)))
