using System.Collections.Generic;

namespace AlreLor.FoursquareNET.Schema
{
    /// <summary>
    /// Status part of every reply: code 200 on success, otherwise the error's type and detail.
    /// </summary>
    public class Meta
    {
        public int code { get; set; }
        public string errorType { get; set; }
        public string errorDetail { get; set; }
    }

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
