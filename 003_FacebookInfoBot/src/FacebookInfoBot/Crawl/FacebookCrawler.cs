using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using System.Net;
using FacebookInfoBot.Entities;
using FacebookInfoBot.GUI.Data;
using FacebookInfoBot.GUI.Properties;
using FacebookInfoBot.Management;
using Newtonsoft.Json.Linq;

namespace FacebookInfoBot.Crawl
{
    /// <summary>
    /// Signs in through Facebook's sign-in dialog and reads the signed-in account from the Graph
    /// API, on the hosts that the LoginHost and GraphHost settings name.
    /// </summary>
    public static class FacebookCrawler
    {
        private const string PROFILE_FIELDS = "id,name,username,link,email,birthday,gender,relationship_status,interested_in,location,picture,cover";
        private const string SCOPE = "email,user_birthday,user_location,user_likes,user_photos,user_checkins,user_groups,read_mailbox,friends_birthday,friends_location,friends_photos,friends_checkins";

        /// <summary>
        /// The token that the sign-in gave; every Graph request carries it.
        /// </summary>
        private static string accessToken;

        private static string RedirectUrl
        {
            get { return Settings.Default.LoginHost.TrimEnd('/') + "/connect/login_success.html"; }
        }

        public static Uri GetLoginUrl()
        {
            return new Uri(Settings.Default.LoginHost.TrimEnd('/') + "/dialog/oauth?client_id=" + Uri.EscapeDataString(Settings.Default.AppId) +
                "&response_type=token&scope=" + SCOPE + "&redirect_uri=" + Uri.EscapeDataString(RedirectUrl));
        }

        /// <summary>
        /// True once the browser reaches the redirect address; registered tells whether that
        /// address carries an access token, which is then kept for the Graph requests.
        /// </summary>
        public static bool ProcessLogin(Uri uri, out bool registered)
        {
            registered = false;
            if (uri == null || !uri.GetLeftPart(UriPartial.Path).Equals(RedirectUrl, StringComparison.OrdinalIgnoreCase))
                return false;

            var token = uri.Fragment.TrimStart('#').Split('&').Select(p => p.Split('='))
                .FirstOrDefault(p => p.Length == 2 && p[0] == "access_token" && p[1].Length > 0);
            registered = token != null;
            if (registered)
                accessToken = Uri.UnescapeDataString(token[1]);
            return true;
        }

        /// <summary>
        /// The account with its location and likes; its pictures are saved into the results
        /// folder when the case asks for profile and cover images.
        /// </summary>
        public static User GetUser(CaseData caseData)
        {
            var json = Get("me", PROFILE_FIELDS);
            var user = ToUser(json);
            user.Likes = Get("me/likes")["data"].Select(l => new Like
            {
                ID = (string)l["id"],
                Name = (string)l["name"],
                Category = (string)l["category"],
                CreatedTime = l.Value<DateTime>("created_time")
            }).ToList();

            if (caseData.Profile_CoverImages)
            {
                user.Picture = Save((string)json.SelectToken("picture.data.url"), caseData.ResultsLocation, user.ID + "_picture.jpg");
                user.Cover = Save((string)json.SelectToken("cover.source"), caseData.ResultsLocation, user.ID + "_cover.jpg");
            }
            return user;
        }

        /// <summary>
        /// Each friend's profile and check-ins; their pictures and photos go into a folder of their
        /// own in the results folder when the case asks for friend photos.
        /// </summary>
        public static ObservableCollection<ExtendedUser> GetFriends(CaseData caseData)
        {
            var friends = new ObservableCollection<ExtendedUser>();
            foreach (var item in Get("me/friends")["data"])
            {
                var id = (string)item["id"];
                var json = Get(id, PROFILE_FIELDS);
                var friend = new ExtendedUser { User = ToUser(json) };
                friend.User.CheckIns = Get(id + "/checkins")["data"].Select(c => new CheckIn
                {
                    PlaceName = (string)c.SelectToken("place.name"),
                    ApplicationName = (string)c.SelectToken("application.name"),
                    CreatedTime = c.Value<DateTime>("created_time"),
                    Location = new Location { City = (string)c.SelectToken("place.location.city"), Country = (string)c.SelectToken("place.location.country") },
                    URLonMap = string.Format("https://www.openstreetmap.org/?mlat={0}&mlon={1}", c.SelectToken("place.location.latitude"), c.SelectToken("place.location.longitude"))
                }).ToList();

                if (caseData.Friend_Photos)
                {
                    friend.PhotosDirectory = Directory.CreateDirectory(Path.Combine(caseData.ResultsLocation, id + "_photos")).FullName;
                    friend.User.Picture = Save((string)json.SelectToken("picture.data.url"), friend.PhotosDirectory, "picture.jpg");
                    foreach (var photo in Get(id + "/photos")["data"])
                        Save((string)photo["source"], friend.PhotosDirectory, photo["id"] + ".jpg");
                }
                friends.Add(friend);
            }
            return friends;
        }

        /// <summary>
        /// The account's messages: "Send" where the account sent one, else "Receive".
        /// </summary>
        public static ObservableCollection<Message> GetMessages(User account)
        {
            return new ObservableCollection<Message>(Get("me/inbox")["data"].Select(m => new Message
            {
                Type = (string)m.SelectToken("from.id") == account.ID ? "Send" : "Receive",
                SenderID = (string)m.SelectToken("from.id"),
                SenderName = (string)m.SelectToken("from.name"),
                ReceiverID = (string)m.SelectToken("to.data[0].id"),
                ReceiverName = (string)m.SelectToken("to.data[0].name"),
                CreateDate = m.Value<DateTime>("created_time"),
                MessageData = (string)m["message"]
            }));
        }

        /// <summary>
        /// The account's groups; their pictures are saved when the case asks for images.
        /// </summary>
        public static ObservableCollection<Group> GetGroups(CaseData caseData)
        {
            return new ObservableCollection<Group>(Get("me/groups")["data"].Select(g => new Group
            {
                ID = (string)g["id"],
                Name = (string)g["name"],
                Description = (string)g["description"],
                Creator = (string)g.SelectToken("owner.id"),
                CreatorName = (string)g.SelectToken("owner.name"),
                PictureString = caseData.Profile_CoverImages ? Save((string)g["icon"], caseData.ResultsLocation, g["id"] + "_picture.jpg") : (string)g["icon"],
                CoverImageString = caseData.Profile_CoverImages ? Save((string)g.SelectToken("cover.source"), caseData.ResultsLocation, g["id"] + "_cover.jpg") : (string)g.SelectToken("cover.source")
            }));
        }

        private static User ToUser(JToken json)
        {
            var interests = json["interested_in"];
            return new User
            {
                ID = (string)json["id"],
                Name = (string)json["name"],
                Username = (string)json["username"],
                Link = (string)json["link"],
                URL = (string)json["link"],
                Email = (string)json["email"],
                BirthdayString = (string)json["birthday"],
                Gender = (string)json["gender"],
                RelationshipStatus = (string)json["relationship_status"],
                InterestedInOneLine = interests == null ? null : string.Join(", ", interests.Values<string>()),
                Location = json["location"] == null ? null : new Location { Name = (string)json.SelectToken("location.name") }
            };
        }

        /// <summary>
        /// One Graph request; an error answer is thrown with Facebook's message.
        /// </summary>
        private static JToken Get(string path, string fields = null)
        {
            var url = Settings.Default.GraphHost.TrimEnd('/') + "/" + path + "?access_token=" + Uri.EscapeDataString(accessToken ?? string.Empty) +
                (fields == null ? string.Empty : "&fields=" + fields);
            try
            {
                using (var client = new WebClient())
                    return JToken.Parse(client.DownloadString(url));
            }
            catch (WebException ex)
            {
                string message = ex.Message;
                if (ex.Response != null)
                {
                    using (var reader = new StreamReader(ex.Response.GetResponseStream()))
                    {
                        try { message = (string)JToken.Parse(reader.ReadToEnd()).SelectToken("error.message") ?? message; }
                        catch (Exception) { }
                    }
                }
                throw new InvalidOperationException("Facebook request '" + path + "' failed: " + message, ex);
            }
        }

        /// <summary>
        /// Saves a picture into the folder and gives its path; an address relative to the Graph
        /// host is read from there.
        /// </summary>
        private static string Save(string address, string folder, string name)
        {
            if (string.IsNullOrEmpty(address))
                return null;
            var path = Path.Combine(folder, name);
            using (var client = new WebClient())
                client.DownloadFile(new Uri(new Uri(Settings.Default.GraphHost), address), path);
            return path;
        }
    }
}
