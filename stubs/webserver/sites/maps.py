# Stand-in for the Google Directions web service (maps.googleapis.com/maps/api/directions/xml;
# exec'd by webserver.py, which gives route, text, Response and DATA_DIR), as Mappe stradali
# (GoogleMaps.vb) reads it: origin, destination, mode (driving by default), language and key
# (any key will do, none is REQUEST_DENIED). The route comes from
# data/maps.googleapis.com/percorsi.json: its steps, each distance and duration as numbers and
# Italian text, and the leg's total, in the DirectionsResponse XML layout. A place not in the
# data is NOT_FOUND, two known places with no route for the mode ZERO_RESULTS.

import json
import os
from xml.sax.saxutils import escape as _maps_escape


def _maps_km(metri):
    return "%d m" % metri if metri < 1000 else ("%.1f km" % (metri / 1000.0 + 1e-9)).replace(".", ",")


def _maps_min(secondi):
    minuti = max(1, round(secondi / 60.0))
    return "%d min" % minuti if minuti < 60 else "%d h %d min" % (minuti // 60, minuti % 60)


def _maps_answer(status, body=""):
    return text("<?xml version=\"1.0\" encoding=\"UTF-8\"?>\n<DirectionsResponse>\n <status>%s</status>\n%s</DirectionsResponse>\n"
                % (status, body), 200, "application/xml; charset=UTF-8")


@route("maps.googleapis.com", "/maps/api/directions/xml")
def maps_directions(req):
    if not req.arg("key").strip():
        return _maps_answer("REQUEST_DENIED")
    origin, destination = req.arg("origin").strip(), req.arg("destination").strip()
    if not origin or not destination:
        return _maps_answer("INVALID_REQUEST")
    mode = (req.arg("mode").strip() or "driving").lower()
    with open(os.path.join(DATA_DIR, "maps.googleapis.com", "percorsi.json"), encoding="utf-8") as f:
        data = json.load(f)
    places = {p.lower(): p for p in data["luoghi"]}
    if origin.lower() not in places or destination.lower() not in places:
        return _maps_answer("NOT_FOUND")
    for r in data["percorsi"]:
        if r["da"].lower() == origin.lower() and r["a"].lower() == destination.lower() and r["modo"] == mode:
            break
    else:
        return _maps_answer("ZERO_RESULTS")
    steps = "".join("   <step>\n    <travel_mode>%s</travel_mode>\n    <duration><value>%d</value><text>%s</text></duration>\n"
                    "    <html_instructions>%s</html_instructions>\n    <distance><value>%d</value><text>%s</text></distance>\n   </step>\n"
                    % (mode.upper(), s, _maps_min(s), _maps_escape(html_), m, _maps_km(m)) for html_, m, s in r["passi"])
    metri, secondi = sum(p[1] for p in r["passi"]), sum(p[2] for p in r["passi"])
    leg = ("  <leg>\n%s   <duration><value>%d</value><text>%s</text></duration>\n   <distance><value>%d</value><text>%s</text></distance>\n"
           "   <start_address>%s</start_address>\n   <end_address>%s</end_address>\n  </leg>\n"
           % (steps, secondi, _maps_min(secondi), metri, _maps_km(metri), _maps_escape(r["da"]), _maps_escape(r["a"])))
    return _maps_answer("OK", " <route>\n  <summary>%s</summary>\n%s </route>\n" % (_maps_escape(r["a"]), leg))
