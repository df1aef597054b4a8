// Stand-in for the Hammock REST client (not served by NuGet): only the members FourSquareApi.cs
// calls. It sends the request for real over HTTP; when UMD_SERVICES_URL is set, the request goes
// to that address instead of the authority's host, keeping the path.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;

namespace Hammock.Web
{
    public enum WebMethod { Get, Post }
}

namespace Hammock
{
    public class RestRequest
    {
        internal readonly List<KeyValuePair<string, string>> Parameters = new List<KeyValuePair<string, string>>();
        internal readonly List<KeyValuePair<string, string>> Fields = new List<KeyValuePair<string, string>>();

        public string Path { get; set; }

        /// <summary>Get unless set; a request with fields is sent as a POST anyway.</summary>
        public Hammock.Web.WebMethod Method { get; set; }

        /// <summary>Query-string parameter.</summary>
        public void AddParameter(string name, string value)
        {
            Parameters.Add(new KeyValuePair<string, string>(name, value));
        }

        /// <summary>Form field; a request with fields is sent as a POST.</summary>
        public void AddField(string name, string value)
        {
            Fields.Add(new KeyValuePair<string, string>(name, value));
        }
    }

    public class RestResponse
    {
        public string Content { get; set; }
    }

    public class RestClient
    {
        public string Authority { get; set; }

        public RestResponse Request(RestRequest request)
        {
            string url = Authority + request.Path;
            string services = Environment.GetEnvironmentVariable("UMD_SERVICES_URL");
            if (!string.IsNullOrEmpty(services))
            {
                url = services.TrimEnd('/') + "/" + new Uri(url).PathAndQuery.TrimStart('/');
            }
            if (request.Parameters.Count > 0) url += (url.Contains("?") ? "&" : "?") + Encode(request.Parameters);

            var web = (HttpWebRequest)WebRequest.Create(url);
            if (request.Fields.Count > 0 || request.Method == Hammock.Web.WebMethod.Post)
            {
                byte[] body = Encoding.UTF8.GetBytes(Encode(request.Fields));
                web.Method = "POST";
                web.ContentType = "application/x-www-form-urlencoded";
                web.ContentLength = body.Length;
                using (Stream s = web.GetRequestStream()) s.Write(body, 0, body.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)web.GetResponse();
            }
            catch (WebException ex) when (ex.Response != null)
            {
                // Error statuses (400, 401...) still carry the service's reply body.
                response = (HttpWebResponse)ex.Response;
            }
            using (response)
            using (var reader = new StreamReader(response.GetResponseStream(), Encoding.UTF8))
            {
                return new RestResponse { Content = reader.ReadToEnd() };
            }
        }

        private static string Encode(List<KeyValuePair<string, string>> pairs)
        {
            var sb = new StringBuilder();
            foreach (var p in pairs)
            {
                if (sb.Length > 0) sb.Append('&');
                sb.Append(Uri.EscapeDataString(p.Key)).Append('=').Append(Uri.EscapeDataString(p.Value ?? ""));
            }
            return sb.ToString();
        }
    }
}
