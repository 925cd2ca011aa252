# Stand-in for the Pagine Bianche search (www.paginebianche.it; exec'd by webserver.py, which
# gives route, text, Response and DATA_DIR), as the Pagine Bianche screen (WebPagineBianche.vb)
# asks it: /ricerca?qs=<name or street>&dv=<town> and /ricerca-da-numero?qs=<number>. The
# subscribers are data/www.paginebianche.it/abbonati.txt; each match is an hCard (class "vcard"
# with "fn", "adr", "tel"); no match gives a page that says so, with no cards.

import html
import os


def _paginebianche_abbonati():
    with open(os.path.join(DATA_DIR, "www.paginebianche.it", "abbonati.txt"), encoding="utf-8") as f:
        return [line.rstrip("\r\n").split("\t") for line in f if line.strip() and not line.startswith("#")]


def _paginebianche_page(what, found):
    cards = []
    for nome, via, cap, comune, prov, telefoni in found:
        tels = "".join(" <span class=\"tel\">%s</span>" % html.escape(t.strip()) for t in telefoni.split(","))
        cards.append("<div class=\"vcard\"><h2 class=\"fn\">%s</h2>\n<div class=\"adr\"><span class=\"street-address\">%s</span>"
                     " <span class=\"postal-code\">%s</span> <span class=\"locality\">%s</span> (<span class=\"region\">%s</span>)</div>\n"
                     "<div>Telefono:%s</div></div>" % (tuple(map(html.escape, (nome, via, cap, comune, prov))) + (tels,)))
    body = "\n".join(cards) if cards else "<p>Nessun risultato per %s.</p>" % html.escape(what)
    return text("<html><head><meta charset=\"utf-8\"><title>PagineBianche</title></head><body>\n"
                "<h1>Risultati della ricerca</h1>\n%s\n</body></html>\n" % body, 200, "text/html; charset=utf-8")


@route("www.paginebianche.it", "/ricerca")
def paginebianche_ricerca(req):
    """Subscribers whose name or street holds qs (any case), in the town dv when given."""
    qs, dv = req.arg("qs").strip().lower(), req.arg("dv").strip().lower()
    found = [r for r in _paginebianche_abbonati() if qs and (qs in r[0].lower() or qs in r[1].lower())
             and (not dv or dv == r[3].lower() or dv == r[4].lower())]
    return _paginebianche_page(" ".join(x for x in (req.arg("qs").strip(), req.arg("dv").strip()) if x), found)


@route("www.paginebianche.it", "/ricerca-da-numero")
def paginebianche_numero(req):
    """The subscriber with the number qs (spaces and a +39 prefix ignored)."""
    def digits(s):
        s = "".join(c for c in s if c.isdigit())
        return s[2:] if s.startswith("39") and len(s) > 10 else s
    wanted = digits(req.arg("qs"))
    found = [r for r in _paginebianche_abbonati() if wanted and any(digits(t) == wanted for t in r[5].split(","))]
    return _paginebianche_page(req.arg("qs").strip(), found)
