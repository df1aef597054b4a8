using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    public class NotificationItem
    {
        public int unreadCount { get; set; }
    }

    /// <summary>
    /// Notice attached to a reply; item holds an unread count.
    /// </summary>
    public class Notification
    {
        public string type { get; set; }
        public NotificationItem item { get; set; }
    }

    /// <summary>
    /// An icon is given as a prefix and a list of sizes, from which the image address is built.
    /// </summary>
    public class Icon
    {
        public string prefix { get; set; }
        public List<int> sizes { get; set; }
        public string name { get; set; }
    }
}
