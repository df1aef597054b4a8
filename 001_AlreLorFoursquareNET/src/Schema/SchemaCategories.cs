using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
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
