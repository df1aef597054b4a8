// Tests of FourSquareApi through the Hammock stand-in against the running stubs/Services
// (UMD_SERVICES_URL, default http://127.0.0.1:8787/). What a call sends is observed with a small
// local listener that the test points UMD_SERVICES_URL at for the duration of one call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Web.Script.Serialization;
using AlreLor.FoursquareNET;
using AlreLor.FoursquareNET.Schema;
using Xunit;

// Some tests change UMD_SERVICES_URL and the culture for a moment, so tests run one at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

/// <summary>
/// The tests run against the local services with fixed data. Most assert on reply contents. The
/// Sent tests capture the raw request instead: they send it to a one-shot listener and compare the
/// method, URL and body. xUnit makes a new instance per test, so fs is fresh each time, but tips
/// and to-dos added on the service persist while it runs.
/// </summary>
public class FourSquareApiTests
{
    const double HomeLat = 48.858, HomeLng = 2.294;
    const string MuseumsCategory = "fc0000000000000000000200", EiffelTower = "5e1f00000000000000000001";
    readonly FourSquareApi fs = new FourSquareApi { ClientId = "test-id", ClientSecret = "test-secret", OathToken = "test-token" };

    /// <summary>
    /// This runs before any test touches fs and uses the same default address as the example
    /// program.
    /// </summary>
    static FourSquareApiTests()
    {
        if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("UMD_SERVICES_URL")))
            Environment.SetEnvironmentVariable("UMD_SERVICES_URL", "http://127.0.0.1:8787/");
    }

    static Dictionary<string, object> Json(string json)
    {
        return (Dictionary<string, object>)new JavaScriptSerializer().DeserializeObject(json);
    }

    /// <summary>
    /// At walks nested dictionaries key by key. A missing key throws KeyNotFoundException, and a
    /// non-object value before the last key throws InvalidCastException.
    /// </summary>
    static object At(Dictionary<string, object> o, params string[] path)
    {
        object value = o;
        foreach (string key in path) value = ((Dictionary<string, object>)value)[key];
        return value;
    }

    /// <summary>
    /// Items returns response.&lt;list&gt;.items, for example response.tips.items, with each item
    /// cast to a dictionary.
    /// </summary>
    static IEnumerable<Dictionary<string, object>> Items(string json, string list)
    {
        return ((IEnumerable)At(Json(json), "response", list, "items")).Cast<Dictionary<string, object>>();
    }

    /// <summary>Runs call against a local listener and returns the request it sent ("METHOD url|body").</summary>
    static string Sent(Action call)
    {
        var listener = new HttpListener();
        // The port is picked between 8790 and 8989, away from the services' 8787.
        int port = 8790 + new Random().Next(200);
        listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
        listener.Start();
        string saved = Environment.GetEnvironmentVariable("UMD_SERVICES_URL");
        try
        {
            // The listener task starts before the call, accepts exactly one request and answers
            // with a minimal {meta, response} reply so the call can finish normally.
            Task<string> seen = Task.Run(() =>
            {
                HttpListenerContext ctx = listener.GetContext();
                string body = new StreamReader(ctx.Request.InputStream).ReadToEnd();
                byte[] reply = Encoding.UTF8.GetBytes("{\"meta\":{\"code\":200},\"response\":{}}");
                ctx.Response.OutputStream.Write(reply, 0, reply.Length);
                ctx.Response.Close();
                // RawUrl holds the path and the query string, so the result looks like "GET
                // /v2/venues/search?ll=...|".
                return ctx.Request.HttpMethod + " " + ctx.Request.RawUrl + "|" + body;
            });
            // This is set only after the listener is running. The finally block puts the old value
            // back even when the call throws.
            Environment.SetEnvironmentVariable("UMD_SERVICES_URL", "http://127.0.0.1:" + port + "/");
            call();
            // Result blocks until one request has arrived. A call that sends nothing would block
            // here.
            return seen.Result;
        }
        finally
        {
            Environment.SetEnvironmentVariable("UMD_SERVICES_URL", saved);
            listener.Close();
        }
    }

    [Fact]
    public void VenuesSearch_FindsVenuesWithinRadiusNearestFirst()
    {
        RootObjectVenues r = fs.VenuesSearch(HomeLat, HomeLng);
        Assert.Equal(200, r.meta.code);
        List<int> distances = r.response.venues.Select(v => v.location.distance).ToList();
        Assert.NotEmpty(distances);
        Assert.All(distances, d => Assert.InRange(d, 0, 800));
        // The distances must already be in ascending order, meaning nearest first.
        Assert.Equal(distances.OrderBy(d => d), distances);
        Assert.Equal("Eiffel Tower", r.response.venues[0].name);
    }

    [Fact]
    public void VenuesSearch_FiltersByCategoryWithSubCategoriesQueryAndLimit()
    {
        // The upper-case query checks that name matching ignores case. The limit of 2 cuts off any
        // further museums.
        RootObjectVenues r = fs.VenuesSearch(HomeLat, HomeLng, 0, 2, MuseumsCategory, "MUSÉE");
        Assert.Equal(new[] { "Musée du quai Branly", "Musée de l'Armée" }, r.response.venues.Select(v => v.name));
        Assert.Equal("Museum", r.response.venues[0].categories[0].name);
    }

    [Fact]
    public void TipsSearch_FindsTipsNearThePointWithVenueAndUser()
    {
        RootObjectTips r = fs.TipsSearch(40.78, -73.965, 500, "bike");
        Tip tip = Assert.Single(r.response.tips);
        Assert.Equal("Central Park", tip.venue.name);
        Assert.Equal("Paul", tip.user.firstName);
        // Without the "bike" query, two tips are within the service's search radius of this point.
        Assert.Equal(2, fs.TipsSearch(40.78, -73.965).response.tips.Count);
    }

    [Fact]
    public void GetVenueCategories_GivesTheTreeWithIcons()
    {
        RootObjectVenuesCategories r = fs.GetVenueCategories();
        Assert.Equal(200, r.meta.code);
        Category arts = r.response.categories.Single(c => c.id == MuseumsCategory);
        Assert.Contains(arts.categories, c => c.name == "Museum");
        using (var web = new WebClient())
        {
            byte[] png = web.DownloadData(arts.icon.prefix + arts.icon.sizes[0] + arts.icon.name);
            // 0x89 is the first byte of the PNG file signature, so the bytes returned are a PNG
            // image.
            Assert.Equal(0x89, png[0]);
        }
    }

    [Fact]
    public void UsersSelf_GivesTheTokenOwner_AndNeedsAToken()
    {
        Assert.Equal("Jane", At(Json(fs.UsersSelf()), "response", "user", "firstName"));
        // A client with no token sends no oauth_token, and the users endpoints answer 401.
        var anonymous = new FourSquareApi();
        Assert.Equal(401, At(Json(anonymous.UsersSelf()), "meta", "code"));
        Assert.Equal("invalid_auth", At(Json(anonymous.UsersCheckins()), "meta", "errorType"));
    }

    [Fact]
    public void UsersTodos_AreNewestFirst()
    {
        // The createdAt values are Unix seconds and must be in descending order.
        var todos = Items(fs.UsersTodos(), "todos").Select(t => (int)t["createdAt"]).ToList();
        Assert.NotEmpty(todos);
        Assert.Equal(todos.OrderByDescending(t => t), todos);
    }

    [Fact]
    public void UsersCheckins_ListTheVenues()
    {
        Assert.Contains(Items(fs.UsersCheckins(), "checkins"), c => (string)At(c, "venue", "name") == "Café du Trocadéro");
    }

    [Fact]
    public void AddTip_IsKept_AndShownByUsersTipsAndMarkToDo()
    {
        // The Guid makes the text unique, because tips added by earlier tests or runs stay on the
        // service.
        string text = "Test tip " + Guid.NewGuid();
        var tip = (Dictionary<string, object>)At(Json(fs.AddTip(EiffelTower, text, "http://example.com/t")), "response", "tip");
        Assert.Contains(Items(fs.UsersTips(), "tips"), t => (string)t["text"] == text);
        var todo = Json(fs.MarkToDo((string)tip["id"]));
        Assert.Equal("http://example.com/t", At(todo, "response", "todo", "tip", "url"));
        Assert.Contains(Items(fs.UsersTodos(), "todos"), t => (string)At(t, "tip", "text") == text);
    }

    [Fact]
    public void VenuesSearch_RadiusZeroLeavesRadiusOut_AndEmptyFiltersAreNotSent()
    {
        string zero = Sent(() => fs.VenuesSearch(HomeLat, HomeLng, 0));
        Assert.StartsWith("GET /v2/venues/search?", zero);
        // The filters are checked alongside radius because VenuesSearch is called with no category
        // or query here.
        Assert.DoesNotContain("radius=", zero);
        Assert.DoesNotContain("categoryId=", zero);
        Assert.DoesNotContain("query=", zero);
        Assert.Contains("radius=800", Sent(() => fs.VenuesSearch(HomeLat, HomeLng)));
        // The service then uses its own, wider default radius.
        Assert.Contains(fs.VenuesSearch(HomeLat, HomeLng, 0).response.venues, v => v.location.distance > 800);
    }

    [Fact]
    public void VenuesSearch_SendsDotsUnderAGermanCulture()
    {
        CultureInfo saved = Thread.CurrentThread.CurrentCulture;
        Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
        try
        {
            // This first confirms that the culture really formats with a comma, so the next check
            // would catch a culture-dependent request. %2C is the encoded comma between latitude
            // and longitude.
            Assert.Equal("48,858", HomeLat.ToString());
            Assert.Contains("ll=48.858%2C2.294", Sent(() => fs.VenuesSearch(HomeLat, HomeLng)));
            Assert.Equal(200, fs.VenuesSearch(HomeLat, HomeLng).meta.code);
        }
        finally
        {
            Thread.CurrentThread.CurrentCulture = saved;
        }
    }

    [Fact]
    public void VenuesSearch_ErrorReplyStillDeserializesWithMeta()
    {
        // Latitude 95 is out of range, so the service answers 400. The typed result still carries
        // meta with the error fields.
        RootObjectVenues r = fs.VenuesSearch(95, HomeLng);
        Assert.Equal(400, r.meta.code);
        Assert.Equal("param_error", r.meta.errorType);
        Assert.Contains("geo coordinates (95,2.294)", r.meta.errorDetail);
    }

    [Fact]
    public void AddTip_PostsItsFields_WithUrlOnlyWhenGiven()
    {
        string with = Sent(() => fs.AddTip(EiffelTower, "Nice view", "http://example.com/v"));
        Assert.StartsWith("POST /v2/tips/add?oauth_token=test-token|", with);
        // The form body keeps the order venueId, text, url. Escaping gives %20 for a space and %3A
        // and %2F in the URL.
        Assert.EndsWith("|venueId=" + EiffelTower + "&text=Nice%20view&url=http%3A%2F%2Fexample.com%2Fv", with);
        Assert.DoesNotContain("url=", Sent(() => fs.AddTip(EiffelTower, "Nice view")));
        // Both an omitted URL and an empty one leave the url field out.
        Assert.DoesNotContain("url=", Sent(() => fs.AddTip(EiffelTower, "Nice view", "")));
    }
}
