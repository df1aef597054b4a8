/*
 * Data classes that JavaScriptSerializer fills from a tips/search reply, with properties matched
 * to JSON keys by name. RootObjectTips wraps the meta status and response.tips. Each Tip nests the
 * Venue it is about, the User who wrote it, an optional Photo with its Sizes list, and to-do and
 * done counters.
 */
using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    public class Todo
    {
        public int count { get; set; }
    }

    public class Done
    {
        public int count { get; set; }
    }

    public class Item
    {
        public string url { get; set; }
        public int width { get; set; }
        public int height { get; set; }
    }

    /// <summary>
    /// count is read separately from the reply; it is not computed from items.
    /// </summary>
    public class Sizes
    {
        public int count { get; set; }
        public List<Item> items { get; set; }
    }

    public class Source
    {
        public string name { get; set; }
        public string url { get; set; }
    }

    public class Photo
    {
        public string id { get; set; }
        public int createdAt { get; set; }
        public string url { get; set; }
        public Sizes sizes { get; set; }
        public Source source { get; set; }
    }

    public class User
    {
        public string id { get; set; }
        public string firstName { get; set; }
        public string lastName { get; set; }
        public string gender { get; set; }
        public string homeCity { get; set; }
    }

    public class Tip
    {
        public string id { get; set; }
        public int createdAt { get; set; }
        public string text { get; set; }
        public Todo todo { get; set; }
        public Done done { get; set; }
        /// <summary>
        /// This is the same Venue class that venue searches fill, so a tip's venue has the same
        /// fields.
        /// </summary>
        public Venue venue { get; set; }
        public User user { get; set; }
        public Photo photo { get; set; }
        public string photourl { get; set; }
        public string url { get; set; }
    }

    public class ResponseTips
    {
        public List<Tip> tips { get; set; }
    }

    public class RootObjectTips
    {
        public Meta meta { get; set; }
        public ResponseTips response { get; set; }
    }

}
