using System.Net;

namespace Services
{
    // Placeholder: filled in by its own issue.
    public static class Maps
    {
        public static void Handle(HttpListenerContext ctx, string path)
        {
            Program.Send(ctx, 404, "text/plain", new byte[0]);
        }
    }
}
