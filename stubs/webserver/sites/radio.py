# Stand-in for SHOUTcast's directory (api.shoutcast.com, yp.shoutcast.com) and the stations'
# stream servers, which the web radio (WebRadio.vb) asks through the proxy. The stations are
# data/api.shoutcast.com/stations.json; every answer is computed from them and the request:
#   /legacy/genrelist                 the genres of the stations   <genrelist><genre name=…/>
#   /legacy/genresearch?genre=        stations of that genre       <stationlist><tunein/><station …/>
#   /legacy/stationsearch?search=     stations whose name, genre or song hold every word
#   /legacy/Top500                    stations by listeners, most first
#   /station/nowplaying?ct=           stations whose song holds every word   <response>…<data><stationlist>
#   /station/randomstations           a random choice of stations
# Every query needs a developer key (k=) and takes limit=N or limit=offset,N.
# yp.shoutcast.com/sbin/tunein-station.pls?id= gives the station's playlist (.pls); a stream
# server answers /listen.pls with its stations' playlist and each stream path with sound (the
# station's name and song spoken, then music: a tone), as audio/mpeg; a station whose data says
# "online": false is off the air (503), and one that says "tunein": false has left the directory
# since it was listed: its tune-in answers 404.

import random
from xml.sax.saxutils import quoteattr

SHOUTCAST = "api.shoutcast.com"
TUNEIN = '<tunein base="/sbin/tunein-station.pls" base-m3u="/sbin/tunein-station.m3u" base-xspf="/sbin/tunein-station.xspf"/>'


def radio_stations(data_dir=None):
    with open(os.path.join(data_dir or DATA_DIR, SHOUTCAST, "stations.json"), encoding="utf-8") as f:
        return json.load(f)


def _radio_xml(body):
    return text('<?xml version="1.0" encoding="UTF-8" standalone="yes"?>\n' + body, 200, "text/xml; charset=utf-8")


def _radio_limit(req, stations, default):
    parts = [p for p in req.arg("limit").split(",") if p.strip().isdigit()]
    offset, count = (int(parts[0]), int(parts[1])) if len(parts) == 2 else (0, int(parts[0]) if parts else default)
    return stations[offset:offset + count]


def _radio_stationlist(stations):
    rows = "".join("<station name=%s mt=%s id=\"%d\" br=\"%d\" genre=%s ct=%s lc=\"%d\"/>" % (
        quoteattr(s["name"]), quoteattr(s["mt"]), s["id"], s["br"], quoteattr(s["genre"]), quoteattr(s["ct"]), s["lc"])
        for s in stations)
    return "<stationlist>" + TUNEIN + rows + "</stationlist>"


def _radio_words(query, *fields):
    words = query.lower().split()
    haystack = " ".join(fields).lower()
    return bool(words) and all(w in haystack for w in words)


def _radio_key(req):
    if not req.arg("k").strip():
        return text("<response><statusCode>401</statusCode><statusText>Developer ID is missing</statusText></response>",
                    401, "text/xml; charset=utf-8")
    return None


@route(SHOUTCAST, "/legacy/genrelist")
def shoutcast_genrelist(req):
    genres = sorted({s["genre"] for s in radio_stations()}, key=str.lower)
    return _radio_key(req) or _radio_xml(
        "<genrelist>" + "".join("<genre name=%s></genre>" % quoteattr(g) for g in genres) + "</genrelist>")


@route(SHOUTCAST, "/legacy/genresearch")
def shoutcast_genresearch(req):
    genre = req.arg("genre").strip().lower()
    found = [s for s in radio_stations() if genre and s["genre"].lower() == genre]
    return _radio_key(req) or _radio_xml(_radio_stationlist(_radio_limit(req, found, 500)))


@route(SHOUTCAST, "/legacy/stationsearch")
def shoutcast_stationsearch(req):
    found = [s for s in radio_stations() if _radio_words(req.arg("search"), s["name"], s["genre"], s["ct"])]
    return _radio_key(req) or _radio_xml(_radio_stationlist(_radio_limit(req, found, 500)))


@route(SHOUTCAST, "/legacy/Top500")
def shoutcast_top500(req):
    found = sorted(radio_stations(), key=lambda s: -s["lc"])
    return _radio_key(req) or _radio_xml(_radio_stationlist(_radio_limit(req, found, 500)))


def _radio_response(stations):
    return _radio_xml("<response><statusCode>200</statusCode><statusText>Ok</statusText><data>"
                      + _radio_stationlist(stations) + "</data></response>")


@route(SHOUTCAST, "/station/nowplaying")
def shoutcast_nowplaying(req):
    found = [s for s in radio_stations() if _radio_words(req.arg("ct"), s["ct"])]
    return _radio_key(req) or _radio_response(_radio_limit(req, found, 500))


@route(SHOUTCAST, "/station/randomstations")
def shoutcast_randomstations(req):
    stations = radio_stations()
    return _radio_key(req) or _radio_response(_radio_limit(req, random.sample(stations, len(stations)), 10))


def _radio_pls(stations):
    lines = ["[playlist]", "numberofentries=%d" % len(stations)]
    for i, s in enumerate(stations, 1):
        lines += ["File%d=%s" % (i, s["stream"]), "Title%d=(#%d - %d/500) %s" % (i, i, s["lc"], s["name"]), "Length%d=-1" % i]
    return text("\r\n".join(lines + ["Version=2", ""]), 200, "audio/x-scpls")


@route("yp.shoutcast.com", "/sbin/tunein-station.pls")
def shoutcast_tunein(req):
    found = [s for s in radio_stations() if str(s["id"]) == req.arg("id").strip() and s.get("tunein", True)]
    return _radio_pls(found) if found else text("Station not found", 404)


def radio_stream(req):
    """A stream server: /listen.pls lists its stations, a stream path plays."""
    mine = [s for s in radio_stations() if urllib.parse.urlsplit(s["stream"]).hostname == req.host]
    if req.path == "/listen.pls":
        return _radio_pls(mine) if mine else None
    for s in mine:
        if urllib.parse.urlsplit(s["stream"]).path == req.path:
            if not s.get("online", True):
                return text("Service Unavailable", 503)
            sound = spoken_mp3("%s. In onda: %s." % (s["name"], s["ct"]), 60, 220 + s["id"] % 10 * 40)
            return media_response(req, sound, "audio/mpeg")
    return None


# Each stream server named in the data answers through radio_stream.
for _host in sorted({urllib.parse.urlsplit(s["stream"]).hostname for s in radio_stations(os.path.join(HERE, "data"))}):
    route(_host, "^/")(radio_stream)
