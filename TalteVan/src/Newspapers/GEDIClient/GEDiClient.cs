/*
 * Wraps a REST endpoint that lists e-papers, their available dates and editions, and downloads an
 * edition to a file. Each authenticated call first fetches the server time with an unauthenticated
 * q=time request and turns it into a token in buildAuthorizationToken. It then sends a request
 * whose q parameter names the operation. Transport errors and non-200 statuses raise exceptions,
 * and list responses are parsed as JSON objects whose values array holds strings.
 */
using RestSharp;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Newtonsoft.Json.Linq;
using System.Security.Cryptography;
using System.Net;
using System.IO;

namespace TalteVan.Newspapers.GEDIClient
{
    public class GEDiClient
    {
        private static string ENDPOINT_URL = "http://api.example/gedi/get.php";
        /// <summary>
        /// Secret that is prefixed to the server time before hashing in every token.
        /// </summary>
        private static string SYM_SECRET = "YOUR_SHARED_SECRET";

        /// <summary>
        /// The raw response body is used as the time string; only transport errors are checked
        /// here, not the status code.
        /// </summary>
        private static string getTime()
        {
            RestSharp.RestClient client = new RestSharp.RestClient(ENDPOINT_URL);
            RestRequest request = new RestRequest();

            request.AddParameter("q", "time");

            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException?.ToString());
            }

            return response.Content;
        }
        /// <summary>
        /// The token is Base64 of the ASCII text "&lt;lowercase hex SHA-1 of
        /// secret+time&gt;|#|&lt;time&gt;": a 40-character digest, "|#|" and a 10-character time
        /// make 53 bytes, which encode to 72 characters.
        /// </summary>
        private static string buildAuthorizationToken()
        {
            string time = getTime();
            SHA1 sha = System.Security.Cryptography.SHA1.Create();
            byte[] hashBytes = sha.ComputeHash(System.Text.Encoding.ASCII.GetBytes(SYM_SECRET + time));

            var hash = new System.Text.StringBuilder();
            // Each of the 20 hash bytes becomes two lowercase hex digits.
            for (int i = 0; i < hashBytes.Length; i++)
            {
                hash.Append(hashBytes[i].ToString("X2").ToLower());
            }
            var hashString = hash.ToString() + "|#|" + time;
            return System.Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(hashString));
        }
        public static List<string> getAvailableDates(string epaper)
        {
            RestSharp.RestClient client = new RestSharp.RestClient(ENDPOINT_URL);
            RestRequest request = new RestRequest();

            request.AddParameter("q", "availableDates");
            request.AddParameter("ep", epaper);
            // Every call fetches a fresh time, so each query costs two round trips.
            request.AddParameter("token", buildAuthorizationToken());

            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException?.ToString());
            }

            // Any status other than 200 is an error, including other 2xx codes.
            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }

            // The body is read as a JSON object whose values array becomes the returned list of
            // strings.
            dynamic result = JObject.Parse(response.Content);


            return result.values.ToObject<List<string>>();
        }

        public static List<string> getAvailableEPapers()
        {
            RestSharp.RestClient client = new RestSharp.RestClient(ENDPOINT_URL);
            RestRequest request = new RestRequest();

            request.AddParameter("q", "availableEPapers");
            request.AddParameter("token", buildAuthorizationToken());

            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException?.ToString());
            }

            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }

            // The response has the same shape as in getAvailableDates.
            dynamic result = JObject.Parse(response.Content);


            return result.values.ToObject<List<string>>(); ;
        }
        public static List<string> getAvailableEditions(string date, string epaper)
        {
            RestSharp.RestClient client = new RestSharp.RestClient(ENDPOINT_URL);
            RestRequest request = new RestRequest();

            request.AddParameter("q", "availableEditions");
            request.AddParameter("date", date);
            request.AddParameter("ep", epaper);
            request.AddParameter("token", buildAuthorizationToken());

            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException?.ToString());
            }

            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }

            // The response has the same shape as in getAvailableDates.
            dynamic result = JObject.Parse(response.Content);


            return result.values.ToObject<List<string>>(); ;
        }
        /// <summary>
        /// Writes the edition's bytes to filename and replaces any file already there.
        /// </summary>
        public static void downloadPaper( string date, string epaper, string edition, string filename)
        {
            RestSharp.RestClient client = new RestSharp.RestClient(ENDPOINT_URL);
            RestRequest request = new RestRequest();

            request.AddParameter("q", "download");
            request.AddParameter("date", date);
            request.AddParameter("ep", epaper);
            request.AddParameter("ed", edition);
            request.AddParameter("token", buildAuthorizationToken());

            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException?.ToString());
            }

            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }

            // DownloadData sends the request a second time with the same token; the body from
            // Execute only feeds the error checks and is not written.
            System.IO.File.WriteAllBytes(filename, client.DownloadData(request));


        }

    }
}
