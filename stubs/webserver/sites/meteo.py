# Stand-in for the weather service of 004's TalteVan.MeteoWeb.IlMeteoService
# (addon-server.example/meteo/ilmeteo.php; exec'd by webserver.py, which gives route, text,
# Response and DATA_DIR), used by the Meteo screen: q=previsioni&id=<town id of the program's
# Comuni_IlMeteo list>&giorni=<3|6> answers the JSON the service reads, the first `giorni` days
# of data/addon-server.example/meteo/<id>.json dated from today ("data": yyyy-MM-dd). A town
# with no forecast file is 404, a request with no valid id or number of days 400.

import datetime
import json
import os


@route("addon-server.example", "/meteo/ilmeteo.php")
def meteo_previsioni(req):
    town, days = req.arg("id").strip(), req.arg("giorni").strip()
    if req.arg("q") != "previsioni" or not town.isdigit() or not days.isdigit() or int(days) < 1:
        return text("richiesta non valida", 400)
    path = os.path.join(DATA_DIR, "addon-server.example", "meteo", town + ".json")
    if not os.path.isfile(path):
        return text("localita' sconosciuta", 404)
    with open(path, encoding="utf-8") as f:
        forecast = json.load(f)
    today = datetime.date.today()
    forecast["giorni"] = [dict(day, data=(today + datetime.timedelta(days=i)).isoformat())
                          for i, day in enumerate(forecast.get("giorni", [])[:int(days)])]
    return Response(json.dumps(forecast, ensure_ascii=False), 200, "application/json; charset=utf-8")
