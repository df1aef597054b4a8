/*
 * Calls the Foursquare v2 REST API through Hammock and returns each reply. Every public method
 * builds its own RestClient at the v2 base address and a RestRequest for one endpoint path, adds
 * parameters, sends it and reads the response body. The search and category calls identify the app
 * with ClientId, ClientSecret and the version string, then map the JSON onto the Schema classes
 * with JavaScriptSerializer. The user and tip-writing calls send only OathToken and return the raw
 * JSON text. Set the credential properties before making calls, because apart from the version
 * string they are the only instance state.
 */
using Hammock;
using System.Web.Script.Serialization;
using System.IO;
using Hammock.Web;
using AlreLor.FoursquareNET.Schema;

namespace AlreLor.FoursquareNET
{
    public class FourSquareApi
    {
        /// <summary>
        /// Backing field for nfi. It is static, so one format object is shared by every
        /// FourSquareApi instance.
        /// </summary>
        private static System.Globalization.NumberFormatInfo m_nfi = null;

        public string ClientId { get; set; }
        public string ClientSecret { get; set; }
        public string OathToken { get; set; }
        private string m_VersionDate = "20140701";

        /// <summary>
        /// This number format is used for every number written into a query string. With "." as the
        /// decimal separator, lat 52.37 is sent as "52.37" even under a culture that would write
        /// "52,37", which would put a stray comma into the lat,lng pair.
        /// </summary>
        internal static System.Globalization.NumberFormatInfo nfi
        {
            get
            {
                // The format is created on first use and then reused.
                if (m_nfi == null)
                {
                    m_nfi = new System.Globalization.NumberFormatInfo();
                    m_nfi.NumberDecimalSeparator = ".";
                }
                return m_nfi;
            }
        }

        //Gets nearby venues 
        //radius:  (optional) 
        //          by default 800
        //          0 - not passed to api use 'browse' to ignore radius. This is useful if the 'soft' default is not suitable for a particular search.
        public RootObjectVenues VenuesSearch(double lat, double lng, int radius = 800, int limit = 50, string categoryId = "", string query = "", /*'browse' | 'checkin' | 'global' | 'match' | 'browse'*/string intent = "browse")
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            // A new client is built on every call; the methods differ only in path and parameters.
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "venues/search"
            };
            // ll is sent as "lat,lng". For lat 40.7 and lng -74.0 it becomes "40.7,-74", because
            // the default number format drops a zero fraction.
            lRequest.AddParameter("ll", lat.ToString(nfi) + "," + lng.ToString(nfi));
            lRequest.AddParameter("limit", limit.ToString(nfi));
            lRequest.AddParameter("intent", intent);
            // Only exactly 0 leaves radius out; any other value, including a negative one, is sent
            // as given.
            if (radius != 0)
            {
                lRequest.AddParameter("radius", radius.ToString(nfi));
            }

            // The optional filters are added only when they differ from their empty-string
            // defaults.
            if (categoryId != "")
            {
                lRequest.AddParameter("categoryId", categoryId);
            }

            if (query != "")
            {
                lRequest.AddParameter("query", query);
            }

            // Search and category calls identify the app with client id and secret rather than a
            // user token, so OathToken is not needed for them.
            lRequest.AddParameter("client_id", this.ClientId);
            lRequest.AddParameter("client_secret", this.ClientSecret);
            // v carries the fixed version string in m_VersionDate; each call that uses client
            // credentials sends it.
            lRequest.AddParameter("v", m_VersionDate);

            lResponse = lClient.Request(lRequest);

            // The body is mapped onto RootObjectVenues by matching JSON keys to property names.
            // Since meta carries the status, response is only meaningful when meta.code reports
            // success.
            return new JavaScriptSerializer().Deserialize<RootObjectVenues>(lResponse.Content);
        }

        //Gets tips near lat lng.
        //          limit   (optional, default 500) Limit for number of results; be mindful of client-side timeouts.
        public RootObjectTips TipsSearch(double lat, double lng, int limit = 500, string query = "")
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };
            lRequest = new RestRequest
            {
                Path = "tips/search"
            };

            // ll uses the same format as in VenuesSearch. limit is always sent, as 500 unless the
            // caller gives another value.
            lRequest.AddParameter("ll", lat.ToString(nfi) + "," + lng.ToString(nfi));
            lRequest.AddParameter("limit", limit.ToString(nfi));
            // Tip search has no radius, intent or category filter; only query is optional.
            if (query != "")
            {
                lRequest.AddParameter("query", query);
            }
            lRequest.AddParameter("client_id", this.ClientId);
            lRequest.AddParameter("client_secret", this.ClientSecret);
            lRequest.AddParameter("v", m_VersionDate);

            lResponse = lClient.Request(lRequest);

            // Same mapping as VenuesSearch, onto RootObjectTips, whose tips carry nested Venue and
            // User objects.
            return new JavaScriptSerializer().Deserialize<RootObjectTips>(lResponse.Content);
        }

        public RootObjectVenuesCategories GetVenueCategories()
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "venues/categories"
            };

            // Only the credentials and version are sent. The reply is the whole category tree,
            // with each Category holding its children in its categories list.
            lRequest.AddParameter("client_id", this.ClientId);
            lRequest.AddParameter("client_secret", this.ClientSecret);
            lRequest.AddParameter("v", m_VersionDate);

            lResponse = lClient.Request(lRequest);
            return new JavaScriptSerializer().Deserialize<RootObjectVenuesCategories>(lResponse.Content);
        }

        public string UsersSelf()
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };
            lRequest = new RestRequest
            {
                Path = "users/self"
            };

            // User endpoints authenticate with OathToken alone and send neither v nor the client
            // credentials. The body is returned as raw JSON text, not deserialized.
            lRequest.AddParameter("oauth_token", this.OathToken);

            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }

        public string UsersTips()
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "users/self/tips"
            };

            lRequest.AddParameter("oauth_token", this.OathToken);

            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }

        public string UsersTodos()
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "users/self/todos"
            };

            lRequest.AddParameter("oauth_token", this.OathToken);
            // Asks for the to-do list sorted as "recent"; as with the other user calls, the caller
            // gets the raw body.
            lRequest.AddParameter("sort", "recent");
            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }

        public string UsersCheckins()
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "users/self/checkins"
            };

            lRequest.AddParameter("oauth_token", this.OathToken);

            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }

        public string AddTip(string venueId, string text, string url = null)
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "tips/add"
            };

            lRequest.AddParameter("oauth_token", this.OathToken);
            // venueId and text are added with AddField, while the token stays a parameter as in
            // the other calls.
            lRequest.AddField("venueId", venueId);
            lRequest.AddField("text", text);
            // url is sent only when it is neither null nor empty.
            if (url != null && url != "")
            {
                lRequest.AddField("url", url);
            }

            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }

        /// <summary>
        /// Marks the tip with this id as a to-do of the token's user; tipId is joined to the path
        /// without escaping.
        /// </summary>
        public string MarkToDo(string tipId)
        {
            RestClient lClient = null;
            RestRequest lRequest = null;
            RestResponse lResponse = null;
            lClient = new RestClient
            {
                Authority = "https://api.foursquare.com/v2/"
            };

            lRequest = new RestRequest
            {
                Path = "tips/" + tipId + "/marktodo",
                Method = WebMethod.Post
            };

            // Only the user token is sent; the tip is named by the path alone.
            lRequest.AddParameter("oauth_token", this.OathToken);

            lResponse = lClient.Request(lRequest);
            return lResponse.Content;
        }
    }
}
