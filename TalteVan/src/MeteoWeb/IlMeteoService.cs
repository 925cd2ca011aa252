/*
 * Fetches a town's forecast with one RestSharp GET and turns the JSON answer into Italian text.
 * The two public methods differ only in the day count and whether hourly lines are added, and both
 * go through getMeteo. getMeteo builds the query, turns transport and HTTP-status failures into
 * exceptions and catches every exception as a message string. formatMeteo then writes one line per
 * day, plus indented hour lines, using label and join to leave out missing fields.
 */
using System;
using System.Globalization;
using System.Net;
using System.Text;
using Newtonsoft.Json.Linq;
using RestSharp;

namespace TalteVan.MeteoWeb
{
    /// <summary>
    /// Forecasts of ilMeteo.it for a town id of the bundled list of towns, as text to read.
    /// GET ENDPOINT_URL?q=previsioni&amp;id=&lt;id&gt;&amp;giorni=&lt;3|6&gt; answers JSON:
    /// {"localita":"…","giorni":[{"data":"yyyy-MM-dd","tempo":"…","tmin":"…","tmax":"…",
    /// "ore":[{"ora":"HH:mm","tempo":"…","temperatura":"…","vento":"…","precipitazioni":"…"}]}]}.
    /// Every field but "data" may be missing; "ore" (the hourly detail) is read for the three-day
    /// forecast only. A failure gives a message instead of the forecast, because the screen shows
    /// whatever text it gets.
    /// </summary>
    public static class IlMeteoService
    {
        private static string ENDPOINT_URL = "http://addon-server.example/meteo/ilmeteo.php";

        /// <summary>
        /// Gives the Italian day and month names used when the date is formatted in formatMeteo.
        /// </summary>
        private static readonly CultureInfo ITALIANO = new CultureInfo("it-IT");

        /// <summary>
        /// Today and the next two days, each with its hourly detail.
        /// </summary>
        public static string GetMeteo3DayInfos(string idComune)
        {
            return getMeteo(idComune, 3, true);
        }

        /// <summary>
        /// Six days, one line each.
        /// </summary>
        public static string GetMeteo6DayInfos(string idComune)
        {
            return getMeteo(idComune, 6, false);
        }

        private static string getMeteo(string idComune, int giorni, bool dettaglioOre)
        {
            try
            {
                var client = new RestClient(ENDPOINT_URL);
                var request = new RestRequest();
                request.AddParameter("q", "previsioni");
                request.AddParameter("id", idComune);
                request.AddParameter("giorni", giorni);

                var response = client.Execute(request);
                // Both checks throw so that the catch below reports the failure in the text
                // returned, not to the caller.
                if (response.ErrorException != null)
                {
                    throw new Exception("Errore nel collegamento al server. " + response.ErrorException.Message);
                }
                if (!response.StatusCode.Equals(HttpStatusCode.OK))
                {
                    throw new Exception("Errore nel collegamento al server. ");
                }

                // A body that is not a JSON object makes Parse throw, which is also caught and
                // returned as a message.
                return formatMeteo(JObject.Parse(response.Content), giorni, dettaglioOre);
            }
            catch (Exception ex)
            {
                // Any exception ends up here, including ones from formatMeteo, so the caller
                // always gets a string and never an exception.
                return "Previsioni non disponibili. " + ex.Message;
            }
        }

        private static string formatMeteo(JObject json, int giorni, bool dettaglioOre)
        {
            StringBuilder testo = new StringBuilder();
            string localita = (string)json["localita"];
            if (!string.IsNullOrEmpty(localita))
            {
                testo.Append("Previsioni per ").Append(localita).Append("\r\n\r\n");
            }

            // The "as" cast gives null when "giorni" is missing or is not an array, and the text
            // then ends with the no-forecast sentence.
            JArray elencoGiorni = json["giorni"] as JArray;
            if (elencoGiorni == null || elencoGiorni.Count == 0)
            {
                return testo.Append("Nessuna previsione disponibile.").ToString();
            }

            int n = 0;
            foreach (JToken giorno in elencoGiorni)
            {
                // Caps the days at the number asked for even if the server sends more: with giorni
                // 3, the fourth entry sees n equal to 3 and stops the loop.
                if (n++ == giorni)
                {
                    break;
                }

                string data = (string)giorno["data"];
                DateTime d;
                // If the date is missing or malformed, the raw value is written unchanged (a null
                // appends nothing).
                if (DateTime.TryParseExact(data, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out d))
                {
                    data = d.ToString("dddd d MMMM yyyy", ITALIANO);
                    // The Italian day name comes lower-case, so "lunedì" becomes "Lunedì"; the
                    // formatted date is never empty, so data[0] exists.
                    data = char.ToUpper(data[0]) + data.Substring(1);
                }

                testo.Append(data).Append(": ");
                // Missing parts drop out with their labels: tempo "sereno", tmin "5" and no tmax
                // give "sereno, minima 5 gradi".
                testo.Append(join(
                    (string)giorno["tempo"],
                    label("minima ", (string)giorno["tmin"], " gradi"),
                    label("massima ", (string)giorno["tmax"], " gradi")));
                testo.Append(".\r\n");

                JArray ore = giorno["ore"] as JArray;
                // Hourly lines are written only for the three-day call, even if the server sends
                // "ore" for six days.
                if (dettaglioOre && ore != null)
                {
                    foreach (JToken ora in ore)
                    {
                        testo.Append("  ore ").Append((string)ora["ora"]).Append(": ");
                        testo.Append(join(
                            (string)ora["tempo"],
                            label("", (string)ora["temperatura"], " gradi"),
                            label("vento ", (string)ora["vento"], ""),
                            label("precipitazioni ", (string)ora["precipitazioni"], "")));
                        testo.Append(".\r\n");
                    }
                }
                // Each day ends with a blank line, and the TrimEnd below removes the one after the
                // last day.
                testo.Append("\r\n");
            }

            return testo.ToString().TrimEnd();
        }

        private static string label(string prima, string valore, string dopo)
        {
            // A null result tells join to skip this part, so no label is written without its
            // value.
            return string.IsNullOrEmpty(valore) ? null : prima + valore + dopo;
        }

        private static string join(params string[] parti)
        {
            // Null and empty parts are removed before joining, so no stray ", " separators appear.
            return string.Join(", ", Array.FindAll(parti, p => !string.IsNullOrEmpty(p)));
        }
    }
}
