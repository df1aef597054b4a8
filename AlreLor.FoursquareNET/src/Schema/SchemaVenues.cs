/*
 * Data classes that JavaScriptSerializer fills from a venues/search reply. RootObjectVenues wraps
 * meta and response.venues. Each Venue carries its contact, Location, Category list, special
 * offers and a hereNow counter. Venue is also reused inside Tip.
 */
using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    public class Contact
    {
        public string phone { get; set; }
        public string formattedPhone { get; set; }
    }

    public class Specials
    {
        public int count { get; set; }
        /// <summary>
        /// items is typed as object, so a special of any shape is accepted without a class. The
        /// serializer fills each entry with dictionaries or lists.
        /// </summary>
        public List<object> items { get; set; }
    }

    public class HereNow
    {
        public int count { get; set; }
    }

    /// <summary>
    /// Where a venue is; distance (meters) is from the searched point and set only by searches.
    /// </summary>
    public class Location
    {
        public string address { get; set; }
        public double lat { get; set; }
        public double lng { get; set; }
        public int distance { get; set; }
        public string postalCode { get; set; }
        public string city { get; set; }
        public string country { get; set; }
    }

    public class Venue
    {
        public string id { get; set; }
        public string name { get; set; }
        public Contact contact { get; set; }
        public Location location { get; set; }
        /// <summary>
        /// Each entry uses the shared Category class, whose primary flag picks the main one.
        /// </summary>
        public List<Category> categories { get; set; }
        public bool verified { get; set; }
        public string url { get; set; }
        public string canonicalUrl { get; set; }
        public Specials specials { get; set; }
        public HereNow hereNow { get; set; }
    }

    public class ResponseVenues
    {
        public List<Venue> venues { get; set; }
    }

    public class RootObjectVenues
    {
        public Meta meta { get; set; }
        public ResponseVenues response { get; set; }
    }
}
