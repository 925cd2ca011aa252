/*
 * WebClient whose every request times out after one minute rather than the WebRequest default of
 * 100 seconds.
 */
using System;
using System.Net;

namespace TalteVan
{
        class ShortClient:WebClient
        {
            protected override WebRequest GetWebRequest(Uri uri)
            {
                WebRequest w = base.GetWebRequest(uri);
                w.Timeout = 60 * 1000; // 1 minutes
                return w;
            }
        }
    
}
