using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    /// <summary>
    /// A venue category; in the category tree it holds its sub-categories, in a venue primary
    /// marks the venue's main one.
    /// </summary>
    public class Category
    {
        public string id { get; set; }
        public string name { get; set; }
        public string pluralName { get; set; }
        public string shortName { get; set; }
        public Icon icon { get; set; }
        public bool primary { get; set; }
        public List<Category> categories { get; set; }
    }

    public class ResponseVenuesCategories
    {
        public List<Category> categories { get; set; }
    }

    /// <summary>
    /// Top-level shape of the venues/categories reply, which also carries notifications.
    /// </summary>
    public class RootObjectVenuesCategories
    {
        public Meta meta { get; set; }
        public List<Notification> notifications { get; set; }
        public ResponseVenuesCategories response { get; set; }
    }
}
