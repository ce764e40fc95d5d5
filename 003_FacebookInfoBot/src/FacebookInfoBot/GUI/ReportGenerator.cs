/*
 * Builds one HTML report from a case record, a user and collections of messages, friends and
 * groups, writes it to a timestamped file in the case's results folder, and returns that file's
 * path. Callers set the static section flags, FileType, Version and, if wanted, Logger before
 * calling Start; every call reads these shared static fields. Start first copies a logo and a
 * placeholder image from the executable's folder into the results folder. It then fills HTML
 * templates held in application settings by replacing @-tokens with HTML-encoded values, appending
 * the sections in a fixed order. Any local image path that does not point to an existing file is
 * replaced by the placeholder copy.
 */
using System;
using System.Collections.ObjectModel;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using CommonData;
using FacebookInfoBot.Entities;
using FacebookInfoBot.GUI.Data;
using FacebookInfoBot.Management;
using FacebookInfoBot.GUI.Properties;

namespace FacebookInfoBot.GUI
{
    public static class ReportGenerator
    {
        /// <summary>
        /// Optional sink for progress and failure messages; while it is null, AddLog and AddDebug
        /// return without doing anything.
        /// </summary>
        public static ILogger Logger { get ; set; }

        /// <summary>
        /// These section switches are read by Start on each call; the header, the case details and
        /// the footer are written whatever they are set to.
        /// </summary>
        public static bool ShowProfile;

        public static bool ShowLikes;

        public static bool ShowFriends;

        public static bool ShowGroups;

        public static bool ShowMessages;

        public static bool ShowScreens;

        /// <summary>
        /// Only the enum member's name is used, as the file extension (for example
        /// "Report_&lt;stamp&gt;.HTML"); the content written is the same HTML markup for both
        /// values.
        /// </summary>
        public static OutputType FileType;

        public static string Version;

        public enum OutputType
        {
            HTML,
            DOC
        }

        /// <summary>
        /// Each log message is also sent to the debug output, so the debug stream holds everything
        /// the normal log holds.
        /// </summary>
        private static void AddLog(string message)
        {
            AddDebug(message);

            if (Logger == null) return;
            Logger.WriteLog(message);           
        }

        private static void AddDebug(string message)
        {
            if (Logger == null) return;
            Logger.WriteDebug(message);
        }

        /// <summary>
        /// File name of the placeholder image, looked up beside the executable and copied into each
        /// results folder.
        /// </summary>
        private static string NOT_AVAILABLE = "NotAvailable.jpg";
        /// <summary>
        /// Folder of the executing assembly, resolved once when the class is first used; CopyImage
        /// takes its source images from here.
        /// </summary>
        private static String currentDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

        /// <summary>
        /// Copies imageName from currentDir into destPath and returns the destination path. Any
        /// exception retries the step, up to three attempts in all. After three failures it returns
        /// an empty string, so the templates receive an empty image path instead of an exception.
        /// </summary>
        private static string CopyImage(String destPath,String imageName)
        {
            string destinationPath = Path.Combine(destPath, imageName);

            int tryCount;
            for (tryCount = 0; tryCount < 3; tryCount++)
            {
                try
                {
                    // A file that already exists at the destination is reused, not overwritten, so
                    // repeated reports into the same folder share one copy.
                    if (!File.Exists(destinationPath)) File.Copy(Path.Combine(currentDir, imageName), destinationPath);
                    return destinationPath;
                }
                catch (Exception EX)
                {
                    continue; // try again.
                }
            }
            return String.Empty;
        }

        /// <summary>
        /// Calls ToString and HTML-encodes the result, so characters such as &lt; and &amp; in user
        /// data show as text and do not become markup. A null value stays null, and the Replace
        /// calls then remove that token from the template.
        /// </summary>
        private static string Encode(object value)
        {
            return value == null ? null : WebUtility.HtmlEncode(value.ToString());
        }

        /// <summary>
        /// Returns sourceImage only if it names an existing file. Null, "" or a path whose file has
        /// since been removed all yield replaceImage.
        /// </summary>
        private static string GetImage(string sourceImage,string replaceImage)
        {
            if (string.IsNullOrEmpty(sourceImage) || !File.Exists(sourceImage))
                return replaceImage;

            return sourceImage;
        }

        public static String Start(CaseData caseData, ObservableCollection<Message> allMessages, User loggedInUser, ObservableCollection<ExtendedUser> allFriends, ObservableCollection<Group> allGroups)
        {
            // The yyyyMMddHHmmssfff stamp is 17 digits, down to milliseconds, so two reports in
            // one folder get distinct names unless they start within the same millisecond.
            String fileName = Path.Combine(caseData.ResultsLocation, "Report_" + DateTime.Now.ToString("yyyyMMddHHmmssfff") + "." + FileType);

            // Both copies run before the try block. CopyImage catches its own errors, so a missing
            // source image only leaves an empty path.
            var imagepath = CopyImage(caseData.ResultsLocation, "logo_FB.jpg");
            var _NotAvailable = CopyImage(caseData.ResultsLocation, NOT_AVAILABLE);
            AddLog("Report generation started.");

            try
            {
                StringBuilder sb = new StringBuilder();

                // header
                sb.AppendLine("<html>");
                // The search URL is joined to the user's name inside one encoded string, so both
                // appear where @ProfileName stands.
                sb.AppendLine(Properties.Settings.Default.Header.
                                    Replace("@logo", imagepath).
                                    Replace("@ProfileName", Encode(loggedInUser.Name + "( Search URL/ID : " + caseData.SearchURL + ")")).
                                    Replace("@Examiner", Encode(caseData.Examiner)).Replace("@Version", Version));

                // case details.
                AddLog("Report generation - Adding case details.");
                // Case details are always written, whichever section flags are set.
                sb.AppendLine(Properties.Settings.Default.CaseDetails.
                                    Replace("@CaseNumber", Encode(caseData.CaseNumber)).
                                    Replace("@EvidenceNumber", Encode(caseData.EvidenceNumber)).
                                    Replace("@UniqueDescription", Encode(caseData.UniqueDescription)).
                                    Replace("@Examiner", Encode(caseData.Examiner)).
                                    Replace("@Notes", Encode(caseData.Notes)).
                                    Replace("@SearchString", Encode(caseData.SearchURL)).
                                    Replace("@ResultLocation", Encode(caseData.ResultsLocation)).Replace("@DateTime", Encode(caseData.DateTime)));

                if (ShowProfile)
                {
                    // profile details.
                    AddLog("Report generation - Adding profile details.");
                    // Null is turned into empty here, and GetImage maps both null and empty to the
                    // placeholder path.
                    var coverImage = string.IsNullOrEmpty(loggedInUser.Cover) ? string.Empty : loggedInUser.Cover;
                    var profileImage = string.IsNullOrEmpty(loggedInUser.Picture) ? string.Empty : loggedInUser.Picture;
                    // Location may be null; its Name is read only when it is present.
                    var location = loggedInUser.Location == null ? string.Empty : loggedInUser.Location.Name;
                    sb.AppendLine(Properties.Settings.Default.ProfileDetails.
                                        Replace("@ProfileImage", Encode(GetImage(profileImage,_NotAvailable))).
                                        Replace("@Location", Encode(location)).
                                        Replace("@Email", Encode(loggedInUser.Email)).
                                        Replace("@Birthday", Encode(loggedInUser.BirthdayString)).
                                        Replace("@Relationship", Encode(loggedInUser.RelationshipStatus)).
                                        Replace("@InterestedIn", Encode(loggedInUser.InterestedInOneLine)).
                                        Replace("@CoverImage", Encode(GetImage(coverImage, _NotAvailable))).
                                        Replace("@Name",Encode(loggedInUser.Name)).
                                        Replace("@URL",Encode(loggedInUser.URL)));
                }

                if (ShowLikes)
                {
                    // with likes
                    AddLog("Report generation - Adding likes.");
                    sb.AppendLine("<h style=\"font-family:Verdana;font-size:11px;font-weight:bold\">Likes</h></br>");
                    sb.AppendLine("<table width='100%' border='1' cellpadding='1' cellspacing='1' style=\"font-family:Verdana;font-size:10;\">");
                    sb.AppendLine("<tr><th>Category</th><th>Name</th><th>Time/Date Added</th></tr>");

                    // When Likes is null, the table is still written, with only its header row.
                    if (loggedInUser.Likes != null)
                    {
                        foreach (Like like in loggedInUser.Likes)
                        {
                            // Append, unlike AppendLine, puts the rows one after another on a
                            // single line; the rendered HTML is the same either way.
                            sb.Append(string.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td></tr>", Encode(like.Category), Encode(like.Name), Encode(like.CreatedTime.ToString())));
                        }
                    }

                    sb.AppendLine("</table></br>");
                }

                if (ShowMessages)
                {
                    // all messages
                    AddLog("Report generation - Adding messages.");
                    sb.AppendLine(" <h style=\"font-family:Verdana;font-size:11px;font-weight:bold\">Messages</h></br>");
                    sb.AppendLine("<table width='100%' border='1' cellpadding='1' cellspacing='1' style=\"font-family:Verdana;font-size:10;\">");
                    sb.AppendLine("<tr><th>Message Type</th><th>From Name</th><th>To Name</th><th>Date</th><th>Message</th><th>From ID</th><th>To ID</th></tr>");

                    // allMessages is enumerated without a null check; a null collection throws
                    // here, and the outer catch logs the error and rethrows it.
                    foreach (Message msg in allMessages)
                    {
                        sb.AppendLine(string.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td><td>{5}</td><td>{6}</td></tr>", 
                                        Encode(msg.Type), Encode(msg.SenderName), Encode(msg.ReceiverName), Encode(msg.CreateDate), Encode(msg.MessageData), Encode(msg.SenderID), Encode(msg.ReceiverID)));
                    }
                    sb.Append("</table></br>");
                }

                if (ShowFriends)
                {
                    // all friends
                    AddLog("Report generation - Adding Friends.");
                    sb.AppendLine("<h style=\"font-family:Verdana;font-size:11px;font-weight:bold\">Friends</h></br> <table border='1'>");
                    foreach (ExtendedUser user in allFriends)
                    {
                        var location = user.User.Location == null ? string.Empty : user.User.Location.Name;
                        var checkins = string.Empty;
                        // The nested check-in table is built only when there is at least one
                        // check-in; otherwise @CheckIns is replaced with an empty string.
                        if (user.User.CheckIns != null && user.User.CheckIns.Count > 0)
                        {
                            StringBuilder cSb = new StringBuilder();
                            cSb.AppendLine("<table width='100%' border='1' cellpadding='1' cellspacing='1' style=\"font-family:Verdana;font-size:10;\">");
                            cSb.AppendLine("<tr><th>Place Name</th><th>Application</th><th>Time</th><th>CheckIn Country</th><th>CheckIn City</th><th>Map</th></tr>");
                           
                                foreach (CheckIn checkin in user.User.CheckIns)
                                {
                                    // A check-in that fails to format, for example because its
                                    // Location is null, is logged to debug and skipped, and the
                                    // remaining check-ins are still listed.
                                    try
                                    {
                                        // Placeholder {5} is used twice, so the map URL serves as
                                        // both the link target and the link text.
                                        cSb.AppendLine(string.Format("<tr><td>{0}</td><td>{1}</td><td>{2}</td><td>{3}</td><td>{4}</td><td><a href=\"{5}\" >{5}</a></td></tr>", 
                                            Encode(checkin.PlaceName), Encode(checkin.ApplicationName), Encode(checkin.CreatedTime), Encode(checkin.Location.Country), Encode(checkin.Location.City), Encode(checkin.URLonMap)));
                                    }
                                    catch (Exception ex)
                                    {
                                        AddDebug(ex.Message);
                                        AddDebug(ex.StackTrace);
                                    }
                                }

                            cSb.AppendLine("</table></br>");
                            checkins = cSb.ToString();
                        }
                        // checkins is inserted without encoding because it is already HTML, built
                        // from values that were encoded one by one above.
                        sb.AppendLine(Properties.Settings.Default.FriendDetails.
                                            Replace("@ProfileImage",Encode(GetImage(user.User.Picture,_NotAvailable))).
                                            Replace("@Name",Encode(user.User.Name)).Replace("@ID",Encode(user.User.ID)).Replace("@UserName",Encode(user.User.Username)).
                                            Replace("@ProfileURL",Encode(user.User.Link)).Replace("@Relationship",Encode(user.User.RelationshipStatus)).Replace("@Location",Encode(location)).
                                            Replace("@Gender",Encode(user.User.Gender)).Replace("@Birthday",Encode(user.User.BirthdayString)).
                                            Replace("@TaggedInPhotos",Encode(user.PhotosDirectory)).Replace("@CheckIns",checkins));
                    }
                    sb.Append("</table></br>");
                }

                if (ShowGroups)
                {
                    // all Groups
                    AddLog("Report generation - Adding Groups.");
                    sb.AppendLine(" <h style=\"font-family:Verdana;font-size:11px;font-weight:bold\">Groups</h></br> <table border='1'>");
                    foreach (Group g in allGroups)
                    {
                       // Group cover and picture paths that do not point to existing files are
                       // shown as the placeholder image.
                       sb.AppendLine(Properties.Settings.Default.GroupDetails.
                                            Replace("@CoverPicture",Encode(GetImage(g.CoverImageString,_NotAvailable))).
                                            Replace("@Picture", Encode(GetImage(g.PictureString, _NotAvailable))).
                                            Replace("@ID",Encode(g.ID)).
                                            Replace("@Name",Encode(g.Name)).
                                            Replace("@CreatorID",Encode(g.Creator)).
                                            Replace("@CreatorName",Encode(g.CreatorName)).
                                            Replace("@Description",Encode(g.Description)));
                    }
                    sb.AppendLine("</table></Line></br>");
                }

                if (ShowScreens)
                {
                    // Screen Images
                    AddLog("Report generation - Adding Screen Images.");
                    // The three captured screen image paths go into @Image1 to @Image3 in this
                    // order; any missing file becomes the placeholder.
                    sb.AppendLine(Properties.Settings.Default.ScreenDetails.
                                        Replace("@Image1", Encode(GetImage(loggedInUser.PublicCpturePath, _NotAvailable))).
                                        Replace("@Image2", Encode(GetImage(loggedInUser.PrivateCapturePath, _NotAvailable))).
                                        Replace("@Image3", Encode(GetImage(loggedInUser.ProfileCpturePath, _NotAvailable))));
                }

                // footer
                sb.AppendLine(Properties.Settings.Default.Footer.Replace("@Version", Version));
                // The whole document is built in memory and written to the file in a single call
                // below.
                sb.AppendLine("</html>");

                // write in file
                File.AppendAllText(fileName, sb.ToString());
                // Reached only after the write succeeds; GetFullPath logs the absolute location
                // even if ResultsLocation is relative.
                AddLog("Report generation completed, File : " + Path.GetFullPath(fileName));
            }
            catch (Exception ex)
            {
                // The failure is logged and passed on to the caller, since no report was written.
                AddLog("Report generation Failed, Exception : " + ex.Message);
                AddDebug("Report generation Failed, Exception : " + ex.StackTrace);
                throw;
            }

            // The returned path is formed from ResultsLocation as given, so it is relative
            // whenever that setting is relative.
            return fileName;
        }
    }
}
