// Stand-in for the vendor's plain-HTTP pages (part of stubs/Services), reached through http_proxy:
// the update file is served from data/pad_ultimate_maps_downloader.xml (or the file named by
// UMD_UPDATE_FILE), read on every request; any other page is a 200 with an empty body.
using System;
using System.IO;
using System.Net;

namespace Services
{
    public static class Vendor
    {
        public static void Handle(HttpListenerContext ctx)
        {
            if (ctx.Request.Url.AbsolutePath.EndsWith("/pad_ultimate_maps_downloader.xml"))
            {
                string file = Environment.GetEnvironmentVariable("UMD_UPDATE_FILE");
                if (string.IsNullOrEmpty(file)) file = Path.Combine(Program.DataFolder, "pad_ultimate_maps_downloader.xml");
                if (File.Exists(file))
                {
                    Program.Send(ctx, 200, "text/xml", File.ReadAllBytes(file));
                    return;
                }
                Program.Send(ctx, 404, "text/plain", new byte[0]);
                return;
            }
            Program.Send(ctx, 200, "text/html", new byte[0]);
        }
    }
}
