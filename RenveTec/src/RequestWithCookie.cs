using System;
using System.Net;

namespace RenveTec
{
    /// <summary>
    /// Makes the web requests to one quote service, all of them sharing one cookie container,
    /// so the cookies the service sets are sent back with the next requests
    /// </summary>
    public class RequestWithCookie
    {
        private Uri _baseUri;
        private CookieContainer _cookies = new CookieContainer();

        public RequestWithCookie(string strBaseAddress)
        {
            _baseUri = new Uri(strBaseAddress);
        }

        public HttpWebRequest CreateRequest(string strURL)
        {
            HttpWebRequest req = (HttpWebRequest)WebRequest.Create(new Uri(_baseUri, strURL));
            req.CookieContainer = _cookies;
            return req;
        }
    }
}
