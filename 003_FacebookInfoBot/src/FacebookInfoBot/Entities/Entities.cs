using System;
using System.Collections.Generic;

namespace FacebookInfoBot.Entities
{
    /// <summary>
    /// Anything with an ID and a name.
    /// </summary>
    public class SimpleEntity
    {
        public string ID { get; set; }
        public string Name { get; set; }
    }

    public class Location
    {
        public string Name { get; set; }
        public string City { get; set; }
        public string Country { get; set; }
    }

    public class User : SimpleEntity
    {
        public string Username { get; set; }
        public string Link { get; set; }
        public string URL { get; set; }
        public string Email { get; set; }
        public string BirthdayString { get; set; }
        public string Gender { get; set; }
        public string RelationshipStatus { get; set; }
        public string InterestedInOneLine { get; set; }
        public Location Location { get; set; }

        /// <summary>
        /// Paths of the saved profile and cover pictures.
        /// </summary>
        public string Picture { get; set; }
        public string Cover { get; set; }

        public List<Like> Likes { get; set; }
        public List<CheckIn> CheckIns { get; set; }

        /// <summary>
        /// Paths of the page captures: signed out, signed in, and the account's own profile.
        /// </summary>
        public string PublicCpturePath { get; set; }
        public string PrivateCapturePath { get; set; }
        public string ProfileCpturePath { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }

    public class Like : SimpleEntity
    {
        public string Category { get; set; }
        public DateTime CreatedTime { get; set; }
    }

    public class CheckIn
    {
        public string PlaceName { get; set; }
        public string ApplicationName { get; set; }
        public DateTime CreatedTime { get; set; }
        public Location Location { get; set; }
        public string URLonMap { get; set; }
    }

    public class Message
    {
        /// <summary>
        /// "Send" when the account sent the message, otherwise "Receive".
        /// </summary>
        public string Type { get; set; }
        public string SenderID { get; set; }
        public string SenderName { get; set; }
        public string ReceiverID { get; set; }
        public string ReceiverName { get; set; }
        public DateTime CreateDate { get; set; }
        public string MessageData { get; set; }
    }

    public class Group : SimpleEntity
    {
        public string Description { get; set; }
        public string Creator { get; set; }
        public string CreatorName { get; set; }

        /// <summary>
        /// Addresses or paths of the group's cover and picture.
        /// </summary>
        public string CoverImageString { get; set; }
        public string PictureString { get; set; }
    }
}
