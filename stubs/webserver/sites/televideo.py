# Stand-in for the Televideo web pages (www.televideo.rai.it; exec'd by webserver.py, which
# gives route, text, Response and the request's data_path). WinLucy asks for every page as
# /televideo/pub/catturaSottopagine.jsp?pagina=N: the almanac at start (Almanacco.vb: pages 402,
# 403, 410, 412) and the Televideo screen (any page). Pages are the files
# data/www.televideo.rai.it/televideo/pub/pagine/N.html in the layout those screens parse
# ("pagina N/1", the SOLOTESTO comments, "Torna indietro"); their {{fields}} are filled in for
# today from the date and from pub/almanacco.txt and pub/sole.txt. A page made of subpages is
# the folder pagine/N/ holding one text file a subpage (1.txt, 2.txt, ... lines of text, links
# as <a href>): the server captures them all into one page, each headed "pagina N/k", as the
# Televideo screen reads it (its subpages one after the other).

import datetime
import os
import re

TELEVIDEO_GIORNI = ("lunedì", "martedì", "mercoledì", "giovedì", "venerdì", "sabato", "domenica")
TELEVIDEO_MESI = ("gennaio", "febbraio", "marzo", "aprile", "maggio", "giugno", "luglio", "agosto",
        "settembre", "ottobre", "novembre", "dicembre")


def _televideo_rows(path):
    """Rows of a TAB-separated data file, keyed by their first column (# lines are comments)."""
    rows = {}
    with open(path, encoding="utf-8") as f:
        for line in f:
            line = line.rstrip("\r\n")
            if line and not line.startswith("#"):
                cols = line.split("\t")
                rows[cols[0]] = cols[1:]
    return rows


def televideo_almanac_fields(req, day):
    """The {{fields}} of the almanac pages for day: the date, and from pub/almanacco.txt the
    row of day's month-day (MM-DD) whose empty columns come from the row of the day of the
    month (DD); the sun times from pub/sole.txt by month."""
    rows = _televideo_rows(req.data_path("televideo", "pub", "almanacco.txt"))
    general = rows.get("%02d" % day.day, [])
    special = rows.get(day.strftime("%m-%d"), [])
    columns = ("santo", "ricorda", "accadde", "citazione")
    fields = {}
    for i, name in enumerate(columns):
        own = special[i] if i < len(special) else ""
        fields[name] = own or (general[i] if i < len(general) else "")
    sun = _televideo_rows(req.data_path("televideo", "pub", "sole.txt")).get("%02d" % day.month) or ["", ""]
    alba, tramonto = sun[0], sun[1]
    yday = day.timetuple().tm_yday
    year_days = 366 if day.year % 4 == 0 and (day.year % 100 != 0 or day.year % 400 == 0) else 365
    fields.update(data="%s %d %s %d" % (TELEVIDEO_GIORNI[day.weekday()], day.day, TELEVIDEO_MESI[day.month - 1], day.year),
                  giorno=str(yday), restano=str(year_days - yday), settimana=str(day.isocalendar()[1]),
                  alba=alba, tramonto=tramonto)
    return fields


def televideo_subpages(folder, number):
    """Page number captured with all its subpages: the files k.txt of folder in the order of k."""
    numbers = sorted(int(f[:-4]) for f in os.listdir(folder) if f.endswith(".txt") and f[:-4].isdigit())
    parts = []
    for k in numbers:
        with open(os.path.join(folder, "%d.txt" % k), encoding="utf-8") as f:
            lines = [line.rstrip("\r\n") for line in f]
        parts.append("<pre>\n pagina %s/%d\n%s\n</pre>" % (number, k, "\n".join(" " + line for line in lines)))
    return ("<html>\n<head>\n<meta charset=\"utf-8\">\n<title>Televideo - Pagina %s</title>\n</head>\n<body>\n"
            "<div class=\"televideo\">\n<!-- SOLOTESTO PAGINA E SOTTOPAGINA -->\n%s\n"
            "<!-- /SOLOTESTO PAGINA E SOTTOPAGINA -->\n<p><a href=\"catturaSottopagine.jsp?pagina=100\">Torna indietro</a></p>\n"
            "</div>\n</body>\n</html>\n") % (number, "\n".join(parts))


@route("www.televideo.rai.it", "/televideo/pub/catturaSottopagine.jsp")
def televideo_page(req):
    """Page N from data/www.televideo.rai.it/televideo/pub/pagine/N.html, its {{fields}} filled
    in for today (the almanac pages 402, 403, 410, 412); a page with no file is 404."""
    number = req.arg("pagina").strip()
    path = req.data_path("televideo", "pub", "pagine", number + ".html") if number.isdigit() else ""
    if number.isdigit() and os.path.isdir(path[:-5]):
        return text(televideo_subpages(path[:-5], number), 200, "text/html; charset=utf-8")
    if not os.path.isfile(path):
        return text("<html><body><p>Pagina %s non disponibile</p></body></html>" % number[:8].replace("<", ""),
                    404, "text/html; charset=utf-8")
    with open(path, encoding="utf-8") as f:
        page = f.read()
    fields = televideo_almanac_fields(req, datetime.date.today())
    return text(re.sub(r"\{\{(\w+)\}\}", lambda m: fields.get(m.group(1), ""), page), 200, "text/html; charset=utf-8")
