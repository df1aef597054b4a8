using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    /// <summary>
    /// Contact details of a venue; formattedPhone is a display form of phone.
    /// </summary>
    public class Contact
    {
        public string phone { get; set; }
        public string formattedPhone { get; set; }
    }

    public class Specials
    {
        public int count { get; set; }
        public List<object> items { get; set; }
    }

    public class HereNow
    {
        public int count { get; set; }
    }

    public class ResponseVenues
    {
        public List<Venue> venues { get; set; }
    }

    /// <summary>
    /// Top-level shape of the venues/search reply.
    /// </summary>
    public class RootObjectVenues
    {
        public Meta meta { get; set; }
        public ResponseVenues response { get; set; }
    }
}
