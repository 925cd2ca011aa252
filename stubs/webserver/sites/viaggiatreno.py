# Stand-in for Viaggiatreno's mobile site (www.viaggiatreno.it/vt_pax_internet/mobile/stazione;
# exec'd by webserver.py, which gives route, text, Response and DATA_DIR), as the Orari treni
# screen (Winlucy/Dialogs/OrarioFerroviario.vb) uses it: the search form (field id "stazione",
# button id "submit"); posting a name lists the stations whose name holds it (a drop-down id
# "codiceStazione" and a button id "submit"), or goes straight to the departures when one
# station matches; posting a station code gives its departures after "Partenze:", each ending
# "» Vedi scheda", then "» Nuova ricerca". An unknown name answers "localita' non trovata", a
# station with no departures "Non e' stata trovata nessuna soluzione". Stations and departures
# come from data/www.viaggiatreno.it/stazioni.txt and partenze.txt. Lines end in CR LF.

import html
import os


def _viaggiatreno_rows(name):
    with open(os.path.join(DATA_DIR, "www.viaggiatreno.it", name), encoding="utf-8") as f:
        return [line.rstrip("\r\n").split("\t") for line in f if line.strip() and not line.startswith("#")]


def _viaggiatreno_page(*body):
    lines = ["<html>", "<head><meta charset=\"utf-8\"><title>Viaggiatreno</title></head>", "<body>",
             "<h1>Viaggiatreno</h1>"] + list(body) + ["</body>", "</html>", ""]
    return text("\r\n".join(lines), 200, "text/html; charset=utf-8")


_VIAGGIATRENO_FORM = ("<form action=\"stazione\" method=\"post\">",
                      "<label for=\"stazione\">Stazione</label>",
                      "<input type=\"text\" id=\"stazione\" name=\"stazione\" value=\"\">",
                      "<input type=\"submit\" id=\"submit\" name=\"submit\" value=\"Cerca\">",
                      "</form>")


def _viaggiatreno_partenze(code, name):
    trains = sorted((r for r in _viaggiatreno_rows("partenze.txt") if r[0] == code), key=lambda r: r[1])
    if not trains:
        return _viaggiatreno_page("<p>%s</p>" % html.escape(name), "<p>Non e' stata trovata nessuna soluzione</p>",
                                  "<p><a href=\"stazione?lang=IT\">» Nuova ricerca</a></p>")
    body = ["<p>%s</p>" % html.escape(name), "<h2>Partenze:</h2>", ""]
    for _, ora, treno, destinazione, binario in trains:
        body += ["<div>", "<strong>%s</strong>" % html.escape(treno), "per %s" % html.escape(destinazione),
                 "delle ore %s" % ora, "binario previsto %s" % binario,
                 "<a href=\"scheda?numeroTreno=%s\">» Vedi scheda</a>" % html.escape(treno.split()[-1]), "</div>"]
    body += ["<p><a href=\"stazione?lang=IT\">» Nuova ricerca</a></p>"]
    return _viaggiatreno_page(*body)


@route("www.viaggiatreno.it", "/vt_pax_internet/mobile/stazione", methods=("GET", "POST"))
def viaggiatreno_stazione(req):
    stations = _viaggiatreno_rows("stazioni.txt")
    code = req.arg("codiceStazione").strip()
    if code:
        names = [r[1] for r in stations if r[0] == code]
        if not names:
            return _viaggiatreno_page("<p>localita' non trovata</p>", *_VIAGGIATRENO_FORM)
        return _viaggiatreno_partenze(code, names[0])
    if req.method != "POST":
        return _viaggiatreno_page(*_VIAGGIATRENO_FORM)
    wanted = req.arg("stazione").strip().upper()
    found = [r for r in stations if wanted and wanted in r[1]]
    if not found:
        return _viaggiatreno_page("<p>localita' non trovata</p>", *_VIAGGIATRENO_FORM)
    if len(found) == 1:
        return _viaggiatreno_partenze(found[0][0], found[0][1])
    options = ["<option value=\"%s\">%s</option>" % (c, html.escape(n)) for c, n in found]
    return _viaggiatreno_page("<form action=\"stazione\" method=\"post\">",
                              "<select id=\"codiceStazione\" name=\"codiceStazione\">", *options,
                              "</select>", "<input type=\"submit\" id=\"submit\" name=\"submit\" value=\"Cerca\">", "</form>")
