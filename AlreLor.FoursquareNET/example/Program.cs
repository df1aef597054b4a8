// Calls each public call of FourSquareApi against stubs/Services (UMD_SERVICES_URL, default
// http://127.0.0.1:8787/) and prints what came back.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Web.Script.Serialization;
using AlreLor.FoursquareNET;
using AlreLor.FoursquareNET.Schema;

/// <summary>
/// Runs every public call of FourSquareApi once, in a fixed order, and prints a line per result.
/// Later steps use earlier results: the first venue found and the tip that AddTip creates. Setup is
/// done once in Main before the first call. The typed calls are read through the Schema classes.
/// The calls that return JSON text go through Response and PrintItems.
/// </summary>
static class Program
{
    static void Main()
    {
        // RestClient reads UMD_SERVICES_URL on every request, so it must be set before the first
        // call. A value that is already set and non-empty is kept.
        if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("UMD_SERVICES_URL")))
            Environment.SetEnvironmentVariable("UMD_SERVICES_URL", "http://127.0.0.1:8787/");
        // The local service does not check the token's value. The users and tips calls only need
        // it to be non-empty.
        var fs = new FourSquareApi { ClientId = "example-id", ClientSecret = "example-secret", OathToken = "example-token" };

        RootObjectVenues venues = fs.VenuesSearch(48.858, 2.294);
        Console.WriteLine("VenuesSearch near (48.858, 2.294), radius 800: meta " + venues.meta.code);
        // categories[0] is always present here because the service gives each venue a one-element
        // categories array.
        foreach (Venue v in venues.response.venues)
            Console.WriteLine("  {0,-24} {1,4} m  {2}", v.name, v.location.distance, v.categories[0].name);

        // With radius 0 the client leaves radius out of the request, so the service uses its own
        // wider default. The limit of 5 caps the list, and the category filter also matches the
        // category's sub-categories.
        RootObjectVenues museums = fs.VenuesSearch(48.858, 2.294, 0, 5, "fc0000000000000000000200", "musée");
        Console.WriteLine("VenuesSearch, no radius, Arts & Entertainment, query 'musée':");
        foreach (Venue v in museums.response.venues) Console.WriteLine("  {0} ({1} m)", v.name, v.location.distance);

        RootObjectVenuesCategories cats = fs.GetVenueCategories();
        Console.WriteLine("GetVenueCategories: meta " + cats.meta.code);
        foreach (Category c in cats.response.categories)
        {
            // The icon URL is prefix + size + name. A prefix ending in "<icon>_", size 32 and name
            // ".png" give ".../v2/icons/<icon>_32.png", which the service draws on request.
            Console.WriteLine("  {0} [{1}] icon {2}{3}{4}", c.name, c.id, c.icon.prefix, c.icon.sizes[0], c.icon.name);
            foreach (Category s in c.categories) Console.WriteLine("    " + s.name);
        }

        RootObjectTips tips = fs.TipsSearch(40.78, -73.965, 5);
        Console.WriteLine("TipsSearch near (40.78, -73.965): meta " + tips.meta.code);
        foreach (Tip t in tips.response.tips) Console.WriteLine("  {0}: \"{1}\" by {2}", t.venue.name, t.text, t.user.firstName);

        // UsersSelf and the later user and tip calls return raw JSON, so their replies are read as
        // dictionaries rather than schema objects.
        var user = Response(fs.UsersSelf())["user"];
        Console.WriteLine("UsersSelf: {0} {1} of {2}", user["firstName"], user["lastName"], user["homeCity"]);

        // This throws if the first search found no venues.
        string venueId = venues.response.venues[0].id;
        var added = Response(fs.AddTip(venueId, "Go early in the morning.", "http://www.example.com/morning"))["tip"];
        Console.WriteLine("AddTip at {0}: tip {1}", venueId, added["id"]);

        PrintItems("UsersTips", Response(fs.UsersTips())["tips"], "text");
        // A to-do item's "tip" has no "name", so PrintItems prints that tip's "text". A check-in's
        // "venue" has a name, and a tip's "text" is a plain string.
        PrintItems("UsersTodos", Response(fs.UsersTodos())["todos"], "tip");
        PrintItems("UsersCheckins", Response(fs.UsersCheckins())["checkins"], "venue");

        var tip = (Dictionary<string, object>)Response(fs.MarkToDo((string)added["id"]))["todo"]["tip"];
        Console.WriteLine("MarkToDo({0}): \"{1}\" url {2}", added["id"], tip["text"], tip["url"]);
    }

    /// <summary>The "response" part of a raw JSON reply; the meta code is printed when not 200.</summary>
    static Dictionary<string, Dictionary<string, object>> Response(string json)
    {
        // DeserializeObject gives nested Dictionary<string, object> values and boxes small whole
        // numbers as int, which the (int) cast below relies on.
        var reply = (Dictionary<string, object>)new JavaScriptSerializer().DeserializeObject(json);
        var meta = (Dictionary<string, object>)reply["meta"];
        if ((int)meta["code"] != 200) Console.WriteLine("  error {0} {1}: {2}", meta["code"], meta["errorType"], meta["errorDetail"]);
        var result = new Dictionary<string, Dictionary<string, object>>();
        // Each value under "response" must be an object, or the cast throws. An error reply has an
        // empty response, so indexing the result afterwards throws KeyNotFoundException.
        foreach (var pair in (Dictionary<string, object>)reply["response"]) result[pair.Key] = (Dictionary<string, object>)pair.Value;
        return result;
    }

    /// <summary>
    /// list is a {count, items} object. For each item, field selects a value, and a nested object
    /// is printed by its "name", or by its "text" when it has no name.
    /// </summary>
    static void PrintItems(string call, Dictionary<string, object> list, string field)
    {
        Console.WriteLine("{0}: {1} item(s)", call, list["count"]);
        foreach (Dictionary<string, object> item in (IEnumerable)list["items"])
        {
            object value = item[field];
            var named = value as Dictionary<string, object>;
            Console.WriteLine("  " + (named == null ? value : named.ContainsKey("name") ? named["name"] : named["text"]));
        }
    }
}
