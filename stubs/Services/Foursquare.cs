// Stand-in for the Foursquare v2 API (part of stubs/Services): venues, categories, tips and the
// token owner's data come from data/foursquare.json; tips added through tips/add and to-dos marked through
// tips/ID/marktodo are kept in memory. Replies have the v2 shape {meta, response}; category icons are drawn here.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Web.Script.Serialization;

namespace Services
{
    /// <summary>
    /// Serves the v2 endpoints FourSquareApi uses from a lock-guarded, once-loaded data set. Handle
    /// routes by path, and Dispatch builds a plain object graph that Reply wraps in {meta,
    /// response}. Any ParamError becomes the error meta with an empty response.
    /// </summary>
    public static class Foursquare
    {
        public class CategoryData { public string id, name, pluralName, shortName, icon; public List<CategoryData> categories = new List<CategoryData>(); }
        public class VenueData { public string id, name, categoryId, address, postalCode, city, country, phone, url; public double lat, lng; }
        public class UserData { public string id, firstName, lastName, gender, homeCity; }
        public class TipData { public string id, venueId, userId, text, url; public int createdAt, todo, done; }
        public class TodoData { public string tipId; public int createdAt; }
        public class CheckinData { public string id, venueId, shout; public int createdAt; }
        public class Data
        {
            public List<CategoryData> categories; public List<VenueData> venues; public List<UserData> users;
            public List<TipData> tips; public List<TodoData> todos; public List<CheckinData> checkins;
        }

        /// <summary>Service radius (meters) when a search gives none, and the largest one allowed.</summary>
        const int DefaultRadius = 5000, MaxRadius = 100000;
        static readonly int[] IconSizes = { 32, 44, 64, 88, 256 };
        static Data data;
        static Dictionary<string, CategoryData> categoryById;

        class ParamError : Exception
        {
            public int Code; public string Type;
            public ParamError(int code, string type, string detail) : base(detail) { Code = code; Type = type; }
        }

        public static void Handle(HttpListenerContext ctx, string path)
        {
            if (path.StartsWith("icons/")) { Icon(ctx, path.Substring(6)); return; }
            NameValueCollection q = ctx.Request.QueryString;
            string prefix = ctx.Request.Url.GetLeftPart(UriPartial.Authority) + "/v2/icons/";
            object response;
            lock (typeof(Foursquare))
            {
                Load();
                try { response = Dispatch(ctx, path, q, prefix); }
                catch (ParamError e) { Reply(ctx, e.Code, e.Type, e.Message, new Dictionary<string, object>()); return; }
            }
            if (response == null) Reply(ctx, 404, "endpoint_error", "Endpoint not found: " + path, new Dictionary<string, object>());
            else Reply(ctx, 200, null, null, response);
        }

        static object Dispatch(HttpListenerContext ctx, string path, NameValueCollection q, string prefix)
        {
            switch (path)
            {
                case "venues/search": return VenuesSearch(q, prefix);
                case "venues/categories": return Obj("categories", data.categories.Select(c => CategoryTree(c, prefix)).ToList());
                case "tips/search": return TipsSearch(q, prefix);
            }
            if (path.StartsWith("users/"))
            {
                if (string.IsNullOrEmpty(q["oauth_token"])) throw new ParamError(401, "invalid_auth", "OAuth token invalid or revoked.");
                // Every non-empty token is treated as the first user in the data. The token's
                // value is never looked up, whereas the real API answers for the owner of the
                // given token.
                UserData self = data.users[0];
                switch (path)
                {
                    case "users/self":
                        var user = UserObj(self);
                        user["relationship"] = "self";
                        user["tips"] = Obj("count", data.tips.Count(t => t.userId == self.id));
                        user["todos"] = Obj("count", data.todos.Count);
                        user["checkins"] = Obj("count", data.checkins.Count);
                        return Obj("user", user);
                    case "users/self/tips":
                        return Obj("tips", Items(data.tips.Where(t => t.userId == self.id).OrderByDescending(t => t.createdAt).Select(t => TipObj(t, prefix, false))));
                    case "users/self/todos":
                        return Obj("todos", Items(Todos(q["sort"]).Select(d => TodoObj(d, prefix))));
                    case "users/self/checkins":
                        return Obj("checkins", Items(data.checkins.OrderByDescending(c => c.createdAt).Select(c =>
                            Obj("id", c.id, "createdAt", c.createdAt, "type", "checkin", "shout", c.shout, "venue", VenueObj(FindVenue(c.venueId), prefix, null)))));
                }
                return null;
            }
            // Only the token's presence is checked here. An unknown token is never rejected with
            // 401 the way the real API does.
            if (path == "tips/add" || (path.StartsWith("tips/") && path.EndsWith("/marktodo")))
            {
                if (string.IsNullOrEmpty(q["oauth_token"])) throw new ParamError(401, "invalid_auth", "OAuth token invalid or revoked.");
                if (ctx.Request.HttpMethod != "POST") throw new ParamError(405, "other", "This endpoint requires POST");
                if (path == "tips/add") return Obj("tip", TipObj(AddTip(ctx, data.users[0]), prefix, true));
                return Obj("todo", TodoObj(MarkToDo(path.Substring(5, path.Length - 14)), prefix));
            }
            if (path.StartsWith("tips/") && path.IndexOf('/', 5) < 0)
            {
                if (string.IsNullOrEmpty(q["oauth_token"]) && string.IsNullOrEmpty(q["client_id"]))
                    throw new ParamError(401, "invalid_auth", "Missing access credentials.");
                TipData tip = FindTip(path.Substring(5));
                if (tip == null) throw new ParamError(400, "param_error", "Value " + path.Substring(5) + " is invalid for tip id");
                return Obj("tip", TipObj(tip, prefix, true));
            }
            return null;
        }

        static object VenuesSearch(NameValueCollection q, string prefix)
        {
            string intent = q["intent"] ?? "checkin";
            if (!new[] { "checkin", "browse", "global", "match" }.Contains(intent))
                throw new ParamError(400, "param_error", "Value " + intent + " is invalid for intent");
            bool global = intent == "global";
            string query = q["query"] ?? "";
            if (global && query == "") throw new ParamError(400, "param_error", "Must provide parameter query with intent=global");
            double[] ll = LatLng(q["ll"], !global);
            int radius = Math.Min(Int(q, "radius", DefaultRadius), MaxRadius);
            int limit = Math.Min(Int(q, "limit", 30), 50);
            HashSet<string> cats = null;
            if (!string.IsNullOrEmpty(q["categoryId"]))
            {
                cats = new HashSet<string>();
                foreach (string id in q["categoryId"].Split(','))
                {
                    if (!categoryById.ContainsKey(id)) throw new ParamError(400, "param_error", "Value " + id + " is invalid for category id");
                    AddWithSubs(categoryById[id], cats);
                }
            }
            var venues = data.venues
                .Where(v => cats == null || cats.Contains(v.categoryId))
                .Where(v => v.name.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0)
                .Where(v => ll == null || global || Distance(ll, v.lat, v.lng) <= radius)
                .OrderBy(v => ll == null ? 0 : Distance(ll, v.lat, v.lng))
                .Take(limit)
                .Select(v => VenueObj(v, prefix, ll)).ToList();
            return Obj("venues", venues);
        }

        static object TipsSearch(NameValueCollection q, string prefix)
        {
            double[] ll = LatLng(q["ll"], true);
            int limit = Math.Min(Int(q, "limit", 100), 500);
            string query = q["query"] ?? "";
            var tips = data.tips
                .Select(t => new { t, v = FindVenue(t.venueId) })
                .Where(x => x.t.text.IndexOf(query, StringComparison.OrdinalIgnoreCase) >= 0)
                .Where(x => Distance(ll, x.v.lat, x.v.lng) <= DefaultRadius)
                .OrderBy(x => Distance(ll, x.v.lat, x.v.lng))
                .Take(limit)
                .Select(x => TipObj(x.t, prefix, true)).ToList();
            return Obj("tips", tips);
        }

        static IEnumerable<TodoData> Todos(string sort)
        {
            switch (sort ?? "recent")
            {
                case "recent": return data.todos.OrderByDescending(d => d.createdAt);
                case "popular": return data.todos.OrderByDescending(d => FindTip(d.tipId).todo);
            }
            throw new ParamError(400, "param_error", "Value " + sort + " is invalid for sort");
        }

        static TipData AddTip(HttpListenerContext ctx, UserData self)
        {
            NameValueCollection form = Form(ctx.Request);
            string venueId = form["venueId"], text = form["text"], url = form["url"];
            if (string.IsNullOrEmpty(venueId)) throw new ParamError(400, "param_error", "Must provide parameter venueId");
            if (FindVenue(venueId) == null) throw new ParamError(400, "param_error", "Value " + venueId + " is invalid for venue id");
            if (string.IsNullOrEmpty(text)) throw new ParamError(400, "param_error", "Must provide parameter text");
            if (text.Length > 200) throw new ParamError(400, "param_error", "text must be 200 characters or less");
            Uri u;
            if (!string.IsNullOrEmpty(url) && !(Uri.TryCreate(url, UriKind.Absolute, out u) && (u.Scheme == "http" || u.Scheme == "https")))
                throw new ParamError(400, "param_error", "Value " + url + " is invalid for url");
            var tip = new TipData
            {
                id = Guid.NewGuid().ToString("N").Substring(0, 24), venueId = venueId, userId = self.id, text = text,
                url = string.IsNullOrEmpty(url) ? null : url, createdAt = (int)DateTimeOffset.UtcNow.ToUnixTimeSeconds()
            };
            data.tips.Add(tip);
            return tip;
        }

        static TodoData MarkToDo(string tipId)
        {
            TipData tip = FindTip(tipId);
            if (tip == null) throw new ParamError(400, "param_error", "Value " + tipId + " is invalid for tip id");
            TodoData todo = data.todos.FirstOrDefault(d => d.tipId == tipId);
            if (todo != null) return todo;
            todo = new TodoData { tipId = tipId, createdAt = (int)DateTimeOffset.UtcNow.ToUnixTimeSeconds() };
            data.todos.Add(todo);
            tip.todo++;
            return todo;
        }

        // ---- reply objects in the v2 shape ----

        static Dictionary<string, object> TodoObj(TodoData d, string prefix)
        {
            return Obj("id", "todo" + d.tipId, "createdAt", d.createdAt, "tip", TipObj(FindTip(d.tipId), prefix, true));
        }

        static Dictionary<string, object> VenueObj(VenueData v, string prefix, double[] ll)
        {
            var location = Obj("address", v.address, "lat", v.lat, "lng", v.lng, "postalCode", v.postalCode, "city", v.city, "country", v.country);
            if (ll != null) location["distance"] = (int)Math.Round(Distance(ll, v.lat, v.lng));
            var category = CategoryObj(categoryById[v.categoryId], prefix);
            category["primary"] = true;
            var contact = v.phone == null ? Obj() : Obj("phone", new string(v.phone.Where(char.IsDigit).ToArray()), "formattedPhone", v.phone);
            var venue = Obj("id", v.id, "name", v.name, "contact", contact, "location", location, "categories", new[] { category },
                "verified", false, "canonicalUrl", "https://foursquare.com/v/" + v.id,
                "specials", Obj("count", 0, "items", new object[0]), "hereNow", Obj("count", 0));
            if (v.url != null) venue["url"] = v.url;
            return venue;
        }

        static Dictionary<string, object> TipObj(TipData t, string prefix, bool withUser)
        {
            var tip = Obj("id", t.id, "createdAt", t.createdAt, "text", t.text, "todo", Obj("count", t.todo), "done", Obj("count", t.done),
                "venue", VenueObj(FindVenue(t.venueId), prefix, null));
            if (t.url != null) tip["url"] = t.url;
            if (withUser) tip["user"] = UserObj(data.users.First(u => u.id == t.userId));
            return tip;
        }

        static Dictionary<string, object> UserObj(UserData u)
        {
            return Obj("id", u.id, "firstName", u.firstName, "lastName", u.lastName, "gender", u.gender, "homeCity", u.homeCity);
        }

        static Dictionary<string, object> CategoryObj(CategoryData c, string prefix)
        {
            return Obj("id", c.id, "name", c.name, "pluralName", c.pluralName, "shortName", c.shortName,
                "icon", Obj("prefix", prefix + c.icon + "_", "suffix", ".png", "name", ".png", "sizes", IconSizes));
        }

        static Dictionary<string, object> CategoryTree(CategoryData c, string prefix)
        {
            var o = CategoryObj(c, prefix);
            o["categories"] = c.categories.Select(s => CategoryTree(s, prefix)).ToList();
            return o;
        }

        static Dictionary<string, object> Items(IEnumerable<object> items)
        {
            var list = items.ToList();
            return Obj("count", list.Count, "items", list);
        }

        static Dictionary<string, object> Obj(params object[] pairs)
        {
            var d = new Dictionary<string, object>();
            for (int i = 0; i < pairs.Length; i += 2) d[(string)pairs[i]] = pairs[i + 1];
            return d;
        }

        static void Reply(HttpListenerContext ctx, int code, string errorType, string errorDetail, object response)
        {
            // requestId is a fresh random 24-character value for each reply.
            var meta = Obj("code", code, "requestId", Guid.NewGuid().ToString("N").Substring(0, 24));
            if (errorType != null) { meta["errorType"] = errorType; meta["errorDetail"] = errorDetail; }
            string json = new JavaScriptSerializer().Serialize(Obj("meta", meta, "response", response));
            Program.Send(ctx, code, "application/json; charset=utf-8", Encoding.UTF8.GetBytes(json));
        }

        // ---- parameters and data ----

        static double[] LatLng(string ll, bool required)
        {
            if (string.IsNullOrEmpty(ll))
            {
                if (required) throw new ParamError(400, "param_error", "Must provide parameter ll");
                return null;
            }
            string[] parts = ll.Split(',');
            double lat, lng;
            if (parts.Length != 2
                || !double.TryParse(parts[0], NumberStyles.Float, CultureInfo.InvariantCulture, out lat)
                || !double.TryParse(parts[1], NumberStyles.Float, CultureInfo.InvariantCulture, out lng)
                || Math.Abs(lat) > 90 || Math.Abs(lng) > 180)
                throw new ParamError(400, "param_error", "Invalid geo coordinates (" + ll + ")");
            return new[] { lat, lng };
        }

        static int Int(NameValueCollection q, string name, int missing)
        {
            string s = q[name];
            if (string.IsNullOrEmpty(s)) return missing;
            int n;
            if (!int.TryParse(s, NumberStyles.None, CultureInfo.InvariantCulture, out n) || n <= 0)
                throw new ParamError(400, "param_error", "Value " + s + " is invalid for " + name);
            return n;
        }

        static NameValueCollection Form(HttpListenerRequest request)
        {
            var form = new NameValueCollection();
            string body;
            using (var reader = new StreamReader(request.InputStream, Encoding.UTF8)) body = reader.ReadToEnd();
            foreach (string pair in body.Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int eq = pair.IndexOf('=');
                string key = eq < 0 ? pair : pair.Substring(0, eq), value = eq < 0 ? "" : pair.Substring(eq + 1);
                form[Uri.UnescapeDataString(key.Replace('+', ' '))] = Uri.UnescapeDataString(value.Replace('+', ' '));
            }
            return form;
        }

        /// <summary>Great-circle (haversine) distance in meters.</summary>
        static double Distance(double[] ll, double lat, double lng)
        {
            double r = Math.PI / 180, dLat = (lat - ll[0]) * r, dLng = (lng - ll[1]) * r;
            double a = Math.Pow(Math.Sin(dLat / 2), 2) + Math.Cos(ll[0] * r) * Math.Cos(lat * r) * Math.Pow(Math.Sin(dLng / 2), 2);
            return 6371000 * 2 * Math.Asin(Math.Sqrt(a));
        }

        static void AddWithSubs(CategoryData c, HashSet<string> ids)
        {
            ids.Add(c.id);
            foreach (var s in c.categories) AddWithSubs(s, ids);
        }

        static VenueData FindVenue(string id) { return data.venues.FirstOrDefault(v => v.id == id); }
        static TipData FindTip(string id) { return data.tips.FirstOrDefault(t => t.id == id); }

        static void Load()
        {
            if (data != null) return;
            data = new JavaScriptSerializer().Deserialize<Data>(File.ReadAllText(Path.Combine(Program.DataFolder, "foursquare.json")));
            categoryById = new Dictionary<string, CategoryData>();
            var stack = new Stack<CategoryData>(data.categories);
            while (stack.Count > 0)
            {
                var c = stack.Pop();
                categoryById[c.id] = c;
                foreach (var s in c.categories) stack.Push(s);
            }
        }

        // ---- category icons: <name>_<size>.png or <name>_bg_<size>.png ----

        static void Icon(HttpListenerContext ctx, string file)
        {
            lock (typeof(Foursquare)) Load();
            int cut = file.LastIndexOf('_'), size;
            string name = cut < 0 ? "" : file.Substring(0, cut);
            bool bg = name.EndsWith("_bg");
            if (bg) name = name.Substring(0, name.Length - 3);
            if (cut < 0 || !file.EndsWith(".png") || !int.TryParse(file.Substring(cut + 1, file.Length - cut - 5), out size)
                || !IconSizes.Contains(size) || !categoryById.Values.Any(c => c.icon == name))
            {
                Program.Send(ctx, 404, "text/plain", Encoding.UTF8.GetBytes("no such icon"));
                return;
            }
            string top = name.Split('_')[0], last = name.Substring(name.LastIndexOf('_') + 1);
            Color color = top == "food" ? Color.DarkOrange : top == "arts" ? Color.MediumPurple : top == "outdoors" ? Color.SeaGreen : Color.SteelBlue;
            lock (Program.Drawing)
            using (var bmp = new Bitmap(size, size))
            using (var g = Graphics.FromImage(bmp))
            using (var brush = new SolidBrush(color))
            using (var font = new Font(FontFamily.GenericSansSerif, size * 0.45f, FontStyle.Bold, GraphicsUnit.Pixel))
            using (var ms = new MemoryStream())
            {
                g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
                if (bg) g.Clear(Color.LightGray);
                g.FillEllipse(brush, 1, 1, size - 3, size - 3);
                var center = new StringFormat { Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center };
                g.DrawString(last.Substring(0, 1).ToUpperInvariant(), font, Brushes.White, new RectangleF(0, 0, size, size), center);
                bmp.Save(ms, ImageFormat.Png);
                Program.Send(ctx, 200, "image/png", ms.ToArray());
            }
        }
    }
}
