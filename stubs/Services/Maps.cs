// Stand-in for the map servers behind GMap.NET: map tiles, geocoding, reverse geocoding and
// routes, under /maps/. Tiles are drawn from provider/z/x/y; places come from data/places.txt.
// Answers other than tiles are plain text, one record a line, fields separated by tabs:
//   tile/{provider}/{z}/{x}/{y}.png          PNG of the tile (404 outside the zoom's tile range)
//   geocode?q=words                           lat, lng, address, name of the best place (404: none)
//   reverse?lat=..&lng=..                     the same for the nearest place
//   route?from=lat,lng&to=lat,lng&avoidHighways=&walking=&zoom=
//                                             first line: name, length in km; then lat, lng a line
// Every request may carry hl= (the map language); it is accepted and not used.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Text.RegularExpressions;

namespace Services
{
    public static class Maps
    {
        const double EarthRadiusKm = 6371.0;
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        static readonly Regex TilePath = new Regex(@"^tile/([^/]+)/(\d+)/(\d+)/(\d+)\.png$");

        class Place { public string Name, Address; public double Lat, Lng; }

        static readonly Lazy<List<Place>> Places = new Lazy<List<Place>>(() =>
            File.ReadAllLines(Path.Combine(Program.DataFolder, "places.txt"), Encoding.UTF8)
                .Where(l => l.Trim().Length > 0 && !l.StartsWith("#"))
                .Select(l => l.Split('\t'))
                .Select(f => new Place { Name = f[0], Lat = double.Parse(f[1], Inv), Lng = double.Parse(f[2], Inv), Address = f[3] })
                .ToList());

        public static void Handle(HttpListenerContext ctx, string path)
        {
            var q = ctx.Request.QueryString;
            Match m = TilePath.Match(path);
            if (m.Success) Tile(ctx, Uri.UnescapeDataString(m.Groups[1].Value), m.Groups[2].Value, m.Groups[3].Value, m.Groups[4].Value);
            else if (path == "geocode") Geocode(ctx, q["q"]);
            else if (path == "reverse") Reverse(ctx, q["lat"], q["lng"]);
            else if (path == "route") Route(ctx, q["from"], q["to"], q["avoidHighways"] == "true", q["walking"] == "true");
            else Text(ctx, 404, "unknown maps request");
        }

        static void Text(HttpListenerContext ctx, int status, string text)
        {
            Program.Send(ctx, status, "text/plain; charset=utf-8", Encoding.UTF8.GetBytes(text));
        }

        // ---- tiles

        static void Tile(HttpListenerContext ctx, string provider, string zs, string xs, string ys)
        {
            int z; long x, y;
            if (!int.TryParse(zs, out z) || !long.TryParse(xs, out x) || !long.TryParse(ys, out y) || z > 30 || x >= (1L << z) || y >= (1L << z))
            {
                Text(ctx, 404, "no such tile");
                return;
            }
            Color back = ProviderColor(provider);
            Color ink = Color.FromArgb(back.R / 3, back.G / 3, back.B / 3);
            lock (Program.Drawing)
            using (var bmp = new Bitmap(256, 256))
            using (var g = Graphics.FromImage(bmp))
            using (var pen = new Pen(ink))
            using (var brush = new SolidBrush(ink))
            using (var small = new Font(FontFamily.GenericSansSerif, 9))
            using (var big = new Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold))
            using (var ms = new MemoryStream())
            {
                // Each tile is a flat square in a colour taken from the provider name, labelled
                // with the provider, z/x/y and the latitude, longitude of its top-left corner,
                // where a real tile server returns map imagery.
                g.Clear(back);
                g.DrawRectangle(pen, 0, 0, 255, 255);
                var center = new StringFormat { Alignment = StringAlignment.Center };
                double n = Math.PI - 2 * Math.PI * y / (1L << z);
                double lat = 180 / Math.PI * Math.Atan(Math.Sinh(n)), lng = x * 360.0 / (1L << z) - 180;
                g.DrawString(provider, small, brush, new RectangleF(4, 70, 248, 40), center);
                g.DrawString(string.Format(Inv, "{0}/{1}/{2}", z, x, y), big, brush, new RectangleF(4, 110, 248, 30), center);
                g.DrawString(string.Format(Inv, "{0:0.####}, {1:0.####}", lat, lng), small, brush, new RectangleF(4, 150, 248, 20), center);
                bmp.Save(ms, ImageFormat.Png);
                Program.Send(ctx, 200, "image/png", ms.ToArray());
            }
        }

        // A light colour of a hue taken from the provider's name (FNV-1a hash).
        static Color ProviderColor(string provider)
        {
            uint h = 2166136261;
            foreach (char c in provider) h = (h ^ c) * 16777619;
            double hue = h % 360 / 60.0, s = 0.45, l = 0.8;
            double chroma = (1 - Math.Abs(2 * l - 1)) * s, x = chroma * (1 - Math.Abs(hue % 2 - 1)), m = l - chroma / 2;
            double[] rgb = hue < 1 ? new[] { chroma, x, 0 } : hue < 2 ? new[] { x, chroma, 0 } : hue < 3 ? new[] { 0, chroma, x }
                : hue < 4 ? new[] { 0, x, chroma } : hue < 5 ? new[] { x, 0, chroma } : new[] { chroma, 0, x };
            return Color.FromArgb((int)((rgb[0] + m) * 255), (int)((rgb[1] + m) * 255), (int)((rgb[2] + m) * 255));
        }

        // ---- geocoding

        // The place holding every word of the query in its name or address; an exact name counts
        // most, then a name holding the whole query.
        static void Geocode(HttpListenerContext ctx, string query)
        {
            if (string.IsNullOrWhiteSpace(query)) { Text(ctx, 400, "q is required"); return; }
            string qs = query.Trim().ToLowerInvariant();
            string[] words = qs.Split(new[] { ' ', ',', ';' }, StringSplitOptions.RemoveEmptyEntries);
            Place best = null;
            int bestScore = 0;
            foreach (Place p in Places.Value)
            {
                string name = p.Name.ToLowerInvariant(), all = name + " " + p.Address.ToLowerInvariant();
                if (!words.All(w => all.Contains(w))) continue;
                int score = 1 + (name.Contains(qs) ? 2 : 0) + (name == qs ? 4 : 0);
                if (score > bestScore) { best = p; bestScore = score; }
            }
            if (best == null) Text(ctx, 404, "no place found");
            else Text(ctx, 200, PlaceLine(best));
        }

        static void Reverse(HttpListenerContext ctx, string lat, string lng)
        {
            double[] p = ParsePoint(lat + "," + lng);
            if (p == null) { Text(ctx, 400, "lat and lng are required"); return; }
            Text(ctx, 200, PlaceLine(Nearest(p[0], p[1])));
        }

        static Place Nearest(double lat, double lng)
        {
            return Places.Value.OrderBy(p => Distance(lat, lng, p.Lat, p.Lng)).First();
        }

        static string PlaceLine(Place p)
        {
            return string.Format(Inv, "{0}\t{1}\t{2}\t{3}", p.Lat, p.Lng, p.Address, p.Name);
        }

        // ---- routes

        // Points evenly spaced along the straight line (about one each 2 km, 10 to 200 pieces).
        static void Route(HttpListenerContext ctx, string from, string to, bool avoidHighways, bool walking)
        {
            double[] a = ParsePoint(from), b = ParsePoint(to);
            if (a == null || b == null) { Text(ctx, 400, "from and to are required as lat,lng"); return; }
            int pieces = Math.Max(10, Math.Min(200, (int)Math.Ceiling(Distance(a[0], a[1], b[0], b[1]) / 2)));
            var points = new List<double[]>();
            for (int i = 0; i <= pieces; i++)
                points.Add(new[] { a[0] + (b[0] - a[0]) * i / pieces, a[1] + (b[1] - a[1]) * i / pieces });
            double km = 0;
            for (int i = 1; i < points.Count; i++) km += Distance(points[i - 1][0], points[i - 1][1], points[i][0], points[i][1]);
            // The avoidHighways and walking flags change only the name on the first line; the
            // points and the length stay those of the straight line, whereas a real routing
            // service returns a different path along roads or footways for them.
            string kind = walking ? "Walking route" : avoidHighways ? "Driving route avoiding highways" : "Driving route";
            var sb = new StringBuilder();
            // The start and end names are the places in places.txt nearest to each endpoint,
            // however far away those places are.
            sb.AppendFormat(Inv, "{0} from {1} to {2}\t{3:0.###}\n", kind, Nearest(a[0], a[1]).Name, Nearest(b[0], b[1]).Name, km);
            foreach (double[] p in points) sb.AppendFormat(Inv, "{0}\t{1}\n", p[0], p[1]);
            Text(ctx, 200, sb.ToString());
        }

        static double[] ParsePoint(string s)
        {
            string[] f = (s ?? "").Split(',');
            double lat, lng;
            if (f.Length != 2 || !double.TryParse(f[0], NumberStyles.Float, Inv, out lat) || !double.TryParse(f[1], NumberStyles.Float, Inv, out lng)
                || Math.Abs(lat) > 90 || Math.Abs(lng) > 180) return null;
            return new[] { lat, lng };
        }

        // Great-circle distance in km (haversine).
        static double Distance(double lat1, double lng1, double lat2, double lng2)
        {
            double r = Math.PI / 180, dLat = (lat2 - lat1) * r, dLng = (lng2 - lng1) * r;
            double h = Math.Pow(Math.Sin(dLat / 2), 2) + Math.Cos(lat1 * r) * Math.Cos(lat2 * r) * Math.Pow(Math.Sin(dLng / 2), 2);
            return 2 * EarthRadiusKm * Math.Asin(Math.Min(1, Math.Sqrt(h)));
        }
    }
}
