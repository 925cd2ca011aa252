# Stand-in for the Italian Wikipedia (it.wikipedia.org; exec'd by webserver.py, which gives
# route, text, Response and DATA_DIR), as the Wikipedia screen (WebWikipedia.vb) reads it. The
# articles are the HTML bodies data/it.wikipedia.org/voci/<Title>.html; the server puts each in
# the page around it (title, "Da Wikipedia, l'enciclopedia libera.", the table of contents
# id="toc" made from its h2 headings, each heading's [modifica] link, the closing
# 'Estratto da "http://it.wikipedia.org/w/index.php?title=..."').
#   /wiki/<Title>                                   the article;
#   /w/index.php?title=Speciale:Ricerca&search=<s>  an article whose title is s (any case) is
#       redirected to; else the articles whose title or text hold every word of s, as
#       "Risultati 1 - n di n" with a link and the first sentence of each; none, or an empty
#       search, gives "La ricerca non ha prodotto risultati."

import html as _wiki_html
import os
import re
import urllib.parse


def _wiki_voci():
    folder = os.path.join(DATA_DIR, "it.wikipedia.org", "voci")
    return {f[:-5]: os.path.join(folder, f) for f in os.listdir(folder) if f.endswith(".html")}


def _wiki_url(title):
    return "/wiki/" + urllib.parse.quote(title.replace(" ", "_"), safe="")


def _wiki_plain(body):
    return re.sub(r"\s+", " ", _wiki_html.unescape(re.sub(r"<[^>]*>", "", body))).strip()


def _wiki_page(title, content, edit_title=None):
    return text("<!DOCTYPE html>\n<html lang=\"it\">\n<head>\n<meta charset=\"UTF-8\">\n<title>%s - Wikipedia</title>\n</head>\n<body>\n"
                "<div id=\"content\">\n<h1 id=\"firstHeading\">%s</h1>\n<div id=\"bodyContent\">\n"
                "<div id=\"siteSub\">Da Wikipedia, l'enciclopedia libera.</div>\n%s\n</div>\n</div>\n"
                "<div class=\"printfooter\">Estratto da \"http://it.wikipedia.org/w/index.php?title=%s\"</div>\n"
                "<div id=\"footer\"><a href=\"/wiki/Wikipedia:Informazioni\">Informazioni su Wikipedia</a></div>\n</body>\n</html>\n"
                % (_wiki_html.escape(title), _wiki_html.escape(title), content,
                   urllib.parse.quote((edit_title or title).replace(" ", "_"), safe=":")), 200, "text/html; charset=UTF-8")


@route("it.wikipedia.org", "^/wiki/.+")
def wikipedia_voce(req):
    title = req.path[len("/wiki/"):].replace("_", " ")
    path = _wiki_voci().get(title)
    if path is None:
        return None
    with open(path, encoding="utf-8") as f:
        body = f.read()
    headings = re.findall(r"<h2>(.*?)</h2>", body)
    anchor = lambda h: urllib.parse.quote(_wiki_plain(h).replace(" ", "_"))
    toc = ""
    if headings:
        toc = ("<table id=\"toc\" class=\"toc\"><tr><td><div id=\"toctitle\"><h2>Indice</h2></div>\n<ul>\n%s</ul>\n</td></tr></table>\n"
               % "".join("<li><a href=\"#%s\">%d %s</a></li>\n" % (anchor(h), i + 1, h) for i, h in enumerate(headings)))
    edit = lambda m: ("<h2><span class=\"editsection\">[<a href=\"/w/index.php?title=%s&amp;action=edit\">modifica</a>]</span> "
                      "<span class=\"mw-headline\" id=\"%s\">%s</span></h2>" % (urllib.parse.quote(title.replace(" ", "_")), anchor(m.group(1)), m.group(1)))
    first = body.find("<h2>")
    content = body if first < 0 else body[:first] + toc + re.sub(r"<h2>(.*?)</h2>", edit, body[first:])
    return _wiki_page(title, content)


@route("it.wikipedia.org", "/w/index.php")
def wikipedia_ricerca(req):
    if req.arg("title").replace("%3A", ":") != "Speciale:Ricerca":
        return None
    wanted = req.arg("search").strip()
    voci = _wiki_voci()
    for title in voci:
        if wanted and title.lower() == wanted.lower():
            return Response(b"", 302, "text/html; charset=UTF-8", {"Location": "http://it.wikipedia.org" + _wiki_url(title)})
    words = wanted.lower().split()
    found = []
    for title in sorted(voci):
        with open(voci[title], encoding="utf-8") as f:
            plain = _wiki_plain(f.read())
        if words and all(w in (title + " " + plain).lower() for w in words):
            found.append((title, plain.split(". ")[0].rstrip(".") + "."))
    if not found:
        content = "<p class=\"mw-search-nonefound\">La ricerca non ha prodotto risultati.</p>"
    else:
        content = ("<div class=\"results-info\">Risultati 1 - %d di %d</div>\n<ul class=\"mw-search-results\">\n%s</ul>"
                   % (len(found), len(found), "".join("<li><a href=\"%s\">%s</a>\n<div class=\"searchresult\">%s</div></li>\n"
                                                      % (_wiki_url(t), _wiki_html.escape(t), _wiki_html.escape(s, False)) for t, s in found)))
    return _wiki_page("Risultati della ricerca", content, "Speciale:Ricerca")
