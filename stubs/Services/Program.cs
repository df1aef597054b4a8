// Stand-in for every outside server the program and the library talk to (the Foursquare v2 API,
// the map tile, geocoding and routing servers, the vendor's plain-HTTP pages). It listens on the
// address given by UMD_SERVICES_URL (default http://127.0.0.1:8787/) and answers from data/.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;

namespace Services
{
    public static class Program
    {
        // libgdiplus draws text unsafely from several threads at once: one drawing at a time.
        public static readonly object Drawing = new object();
        public static string DataFolder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data");

        public static void Main(string[] args)
        {
            string url = Environment.GetEnvironmentVariable("UMD_SERVICES_URL");
            if (string.IsNullOrEmpty(url)) url = "http://127.0.0.1:8787/";
            var listener = new HttpListener();
            // Mono's HttpListener refuses ("Invalid host") a request for a host no prefix names, and
            // requests that came through http_proxy name other hosts: so any host on this port is
            // taken, and only this machine's own clients are served (see Handle).
            var uri = new Uri(url);
            listener.Prefixes.Add(uri.Scheme + "://*:" + uri.Port + uri.AbsolutePath);
            listener.Start();
            Console.WriteLine("stubs/Services listening on " + url);
            while (true)
            {
                HttpListenerContext ctx = listener.GetContext();
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        static void Handle(HttpListenerContext ctx)
        {
            if (!IPAddress.IsLoopback(ctx.Request.RemoteEndPoint.Address)) { ctx.Response.Abort(); return; }
            try
            {
                // A request that came through http_proxy names a host other than this one.
                string path = ctx.Request.Url.AbsolutePath;
                if (!IsOwnHost(ctx.Request)) Vendor.Handle(ctx);
                else if (path.StartsWith("/v2/")) Foursquare.Handle(ctx, path.Substring(4));
                else if (path.StartsWith("/maps/")) Maps.Handle(ctx, path.Substring(6));
                else Send(ctx, 404, "text/plain", Encoding.UTF8.GetBytes("not found"));
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine(ex);
                try { Send(ctx, 500, "text/plain", Encoding.UTF8.GetBytes(ex.Message)); } catch { }
            }
        }

        static bool IsOwnHost(HttpListenerRequest request)
        {
            string host = request.Url.Host;
            return host == "127.0.0.1" || host == "localhost" || host == "::1" || host == "[::1]";
        }

        public static void Send(HttpListenerContext ctx, int status, string contentType, byte[] body)
        {
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = contentType;
            ctx.Response.ContentLength64 = body.Length;
            ctx.Response.OutputStream.Write(body, 0, body.Length);
            ctx.Response.OutputStream.Close();
        }
    }
}
