# Stand-in for Google's search page (www.google.it/search?q=; exec'd by webserver.py, which
# gives route, text, Response and DATA_DIR), as the free web browsing screen (WebBrowserFree.vb)
# reads it for an address starting "www.google": each result a link with an h3 title. The
# results are the pages of data/www.google.it/risultati.txt whose title or description holds
# every word of the query (any case); none gives a page that says so, with no h3.

import html as _google_html
import os


@route("www.google.it", "/search")
def google_search(req):
    query = req.arg("q").strip()
    words = query.lower().split()
    with open(os.path.join(DATA_DIR, "www.google.it", "risultati.txt"), encoding="utf-8") as f:
        pages = [line.rstrip("\r\n").split("\t") for line in f if line.strip() and not line.startswith("#")]
    found = [p for p in pages if words and all(w in (p[1] + " " + p[2]).lower() for w in words)]
    e = lambda s: _google_html.escape(s, False)
    results = "\n".join("<div class=\"g\"><a href=\"%s\"><h3>%s</h3></a><div>%s</div></div>" % (_google_html.escape(u), e(t), e(d))
                        for u, t, d in found) or "<p>La ricerca di %s non ha prodotto risultati in nessun documento.</p>" % e(query)
    return text("<!DOCTYPE html>\n<html lang=\"it\">\n<head>\n<meta charset=\"utf-8\">\n<title>%s - Cerca con Google</title>\n</head>\n"
                "<body>\n<div id=\"search\">\n%s\n</div>\n</body>\n</html>\n" % (e(query), results), 200, "text/html; charset=utf-8")
