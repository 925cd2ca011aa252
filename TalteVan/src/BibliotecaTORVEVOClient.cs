/*
 * Talks to one book-library endpoint where the q parameter picks the action. Search, genres and
 * download each first fetch the server time in a separate request, turn it into a token and send
 * that token with the action. Transport failures and non-OK statuses become plain exceptions, and
 * a search answered 404 gets its own message. Results come back as Book records, as id and name_it
 * pairs, or as raw bytes, and two helpers turn a Book list into UTF-8 JSON bytes and back.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Security.Cryptography;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;
using RestSharp;
using System.Runtime.Versioning;
using System.IO;
using System.Net;


namespace TalteVan
{
    [Serializable]
    public class Book 
    
    {
        public string id;
        public string title;
        public string author;
        public string format;
        public string genre;
        public int position;

        /// <summary>
        /// Compares id, title, author, format and genre with ordinal string equality and leaves
        /// position out, so one entry found at two places in a result list compares equal; a null
        /// or non-Book argument is unequal.
        /// </summary>
        public override bool Equals(object obj)
        {
            Book bk = obj as Book;
            if (bk == null) return false;
            return (this.id == bk.id && this.title == bk.title && this.author == bk.author && this.format == bk.format && this.genre == bk.genre);
        }

    }
    public static class BibliotecaTORVEVOClient
    {
        static string ENDPOINT_URL = "http://addon-server.example/biblioteca/action.php";
        /// <summary>
        /// Secret prefixed to the server time before hashing; only the hash, not the secret, goes
        /// into the token.
        /// </summary>
        static string SYM_SECRET = "SYM_SECRET_PLACEHOLDER";


        /// <summary>
        /// Returns the raw response text; only a transport failure throws here, so a body is
        /// returned whatever its status.
        /// </summary>
        private static String getTime()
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

        /// <summary>
        /// The token is Base64 of ASCII "hash|#|time", where hash is the lowercase hex SHA-1 of
        /// secret plus time. For a 10-character time that is 40 + 3 + 10 = 53 characters, encoded
        /// to 72, and every call costs one extra request for a fresh time.
        /// </summary>
        private static String buildAuthorizationToken()
        {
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

        /// <summary>
        /// A null filter is left out of the query, while an empty string is still sent.
        /// </summary>
        public static List<Book> bookSearch(string title =null, string author = null, string genre = null)
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "search");
            request.AddParameter("token", buildAuthorizationToken());

            
            if (title != null)
            {
                request.AddParameter("title", title);
            }
            if (author != null)
            {
                request.AddParameter("author", author);
            }
            if (genre != null)
            {
                request.AddParameter("genre", genre);
            }
            var response = client.Execute(request);

            if (response.ErrorException != null)
            {
                throw new Exception("Errore nel collegamento al server. " + response.ErrorException);
            }

            // 404 is checked before the general status test, so a search with no hits throws its
            // own message instead of returning an empty list.
            if (response.StatusCode.Equals(HttpStatusCode.NotFound))
            {
                throw new Exception("Nessun titolo trovato. ");
            }

            if (!response.StatusCode.Equals(HttpStatusCode.OK))
            {
                throw new Exception("Errore nel collegamento al server. " );
            }

           
            // The body must be a JSON array of objects whose keys match Book's field names.
            return JArray.Parse(response.Content).ToObject<List<Book>>();
        }

        public static List<KeyValuePair<string, string>> getGenres()
        {
            var client = new RestClient(ENDPOINT_URL);
            var request = new RestRequest();
            request.AddParameter("q", "genres");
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

            var json = JArray.Parse(response.Content);

            var retval = new List<KeyValuePair<string, string>>() ;

            // Pairs keep the array order; an element lacking id or name_it throws, because its
            // missing token is null.
            json.ToList().ForEach(t => retval.Add(new KeyValuePair<string, string>(t["id"].ToString(), t["name_it"].ToString()))) ;

            return retval;

        }

        public static byte[] downloadBook(string id)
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
            // The bytes come from a second request, sent with the same parameters and token once
            // the first has returned OK.
            return client.DownloadData(request);
        }

        /// <summary>
        /// Inverse of ConvertByteArrayToObject, so a round trip keeps every field, position
        /// included.
        /// </summary>
        public static byte[] ConvertObjectToByteArray(List<Book> ob)
        {
            return Encoding.UTF8.GetBytes(JsonConvert.SerializeObject(ob));
        }
        public static List<Book> ConvertByteArrayToObject(byte[] ba)
        {
            return JsonConvert.DeserializeObject<List<Book>>(Encoding.UTF8.GetString(ba));
        }
    }
}
