/*
 * Client for a papers endpoint whose address and secret are fixed per instance by the provider
 * passed to the constructor. Each public call first fetches the server time with its own request,
 * turns it into the same kind of token the book client builds, and then sends the action with that
 * token. Titles and books come back as string dictionaries and the issues of a title as a list of
 * string dictionaries, while downloadPaper writes an issue's bytes to a file. Transport failures
 * and non-OK statuses throw plain exceptions.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Security.Cryptography;
using Newtonsoft.Json.Linq;
using RestSharp;
using System.Runtime.Versioning;
using System.IO;
using System.Net;

namespace TalteVan
{
    public class TORVEVOPapersClient
    {
     
        /// <summary>
        /// Set once by the constructor and read by every request.
        /// </summary>
        private string ENDPOINT_URL;
        private string SYM_SECRET;
 
        /// <summary>
        /// The provider chooses the endpoint and secret below. ISSUU is the TORVEVO endpoint, whose
        /// titles are merged with its books and whose issues arrive as RTF; WEBSITE is the RENRORO
        /// endpoint, whose issues arrive as Word documents. The callers' names for the two
        /// publishers are the same values: FONDAZIONE_GUDERZO is ISSUU and LEGA_FILO is WEBSITE.
        /// </summary>
        public enum PAPER_PROVIDERS 
        {
            PROVIDER_TORVEVO,
            PROVIDER_RENRORO,
            ISSUU = PROVIDER_TORVEVO,
            WEBSITE = PROVIDER_RENRORO,
            FONDAZIONE_GUDERZO = ISSUU,
            LEGA_FILO = WEBSITE
        };

        public TORVEVOPapersClient( PAPER_PROVIDERS provider)
        { 
              // The alias names share the two underlying values, so these two cases cover all six
              // names; any other cast integer leaves both fields null.
              switch (provider)
            {
                case PAPER_PROVIDERS.PROVIDER_TORVEVO:
                    ENDPOINT_URL = "http://www.addon-server.example/riviste/get.php";
                    SYM_SECRET = "PAPERS_SECRET_PLACEHOLDER";
                    break;

                case PAPER_PROVIDERS.PROVIDER_RENRORO:
                    ENDPOINT_URL = "http://www.addon-server.example/riviste/getRENRORO.php";
                    SYM_SECRET = "RENRORO_SECRET_PLACEHOLDER";
                    break;

            }

        }

        

      /// <summary>
      /// Returns the raw time text; only a transport failure throws, so a body is returned whatever
      /// its status.
      /// </summary>
      private String getTime()
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "time");
            var response = client.Execute(request);
            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }
            return response.Content;
        }

        private String buildAuthorizationToken()
        {
            // Same scheme as the book client, Base64 of lowercase hex SHA-1 of secret plus time
            // joined to the time by "|#|", but with this instance's secret.
            var timeString = getTime();
            var sha = SHA1.Create();
            byte[] hashBytes = sha.ComputeHash(System.Text.Encoding.ASCII.GetBytes(SYM_SECRET + timeString));
            var hash = new StringBuilder();
            for (int i = 0; i < hashBytes.Length; i++)
            {
                hash.Append(hashBytes[i].ToString("X2").ToLower());
            }
            var tokenStr = hash.ToString() + "|#|" + timeString;
            return Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(tokenStr));
        }
        public Dictionary<string, string> getAvailableTitles()
        {
            // These console lines only trace the request's progress and do not affect the result.
            Console.WriteLine(" richiesta");
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "availableTitles");
            request.AddParameter("token", buildAuthorizationToken());
            Console.WriteLine("Post creazione richiesta");
            var response = client.Execute(request);
            Console.WriteLine("Post richiesta");
            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }
            
            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }
            // The body must be an object with a values member whose own members are strings, so
            // {"values":{"a":"b"}} gives one entry a → b; a missing values member makes the
            // dynamic call throw.
            dynamic json = JObject.Parse(response.Content);
            Dictionary<string, string> papers = json.values.ToObject<Dictionary<string, string>>();

            return papers;
        }

        public Dictionary<string, string> getAvailableBooks()
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "availableBooks");
            request.AddParameter("token", buildAuthorizationToken());
            var response = client.Execute(request);
            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }
            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }
            // Same shape as for titles: the values object becomes the dictionary.
            dynamic json = JObject.Parse(response.Content);
            Dictionary<string, string> books = json.values.ToObject<Dictionary<string, string>>();
           
            return books;
        }

        public List<Dictionary<string,string>> getAvailablePapers(string title)
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "availablePapers");
            request.AddParameter("title", title);
            request.AddParameter("token", buildAuthorizationToken());
            var response = client.Execute(request);
            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }
            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }
            dynamic json = JObject.Parse(response.Content);
            // Here values must be an array of flat objects, each becoming one dictionary in array
            // order.
            List<Dictionary<string, string>> papers = json.values.ToObject<List<Dictionary<string, string>>>();
            return papers;
        }
        /// <summary>
        /// Makes three requests in all: the time, the one checked for status, then the bytes again
        /// with the same token.
        /// </summary>
        public void downloadPaper(string id, string filename)
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "download");
            request.AddParameter("id", id);
            request.AddParameter("token", buildAuthorizationToken());
            var response = client.Execute(request);
            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }
            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. ");
            }
            // WriteAllBytes creates the file or overwrites an existing one; its folder must
            // already exist.
            File.WriteAllBytes(filename, client.DownloadData(request));
        }
    }
}
