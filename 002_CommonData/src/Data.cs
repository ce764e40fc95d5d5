/*
 * Holds shared text values as public static members: label prefixes for mail message fields,
 * display names of several software products, and recipient mail addresses, readable without
 * creating an instance.
 */
using System;

namespace CommonData
{
    public class Data
    {
        /// <summary>
        /// Declared const, so its value is compiled into callers, unlike the string fields below,
        /// which can be reassigned at run time.
        /// </summary>
        public const char SPLIT_CHAR = ':';

        /// <summary>
        /// Each label ends with a colon and space, so a value appended directly follows it.
        /// </summary>
        public static string Mail_Company_Name = "Company Name: ";
        public static string Mail_Full_Name = "Full Name: ";
        public static string Mail_Address = "Address: ";
        public static string Mail_Fax = "Fax: ";
        public static string Mail_Machine_ID = "Machine ID: ";
        public static string Mail_Version = "Version: ";
        public static string Mail_Soft_Type = "Software Type: ";
        public static string Mail_Telephone = "Telephone: ";
        public static string Mail_Email_Address = "Email: ";
        /// <summary>
        /// Has no initializer, so it stays null until some code assigns it.
        /// </summary>
        public static string Mail_ActivationDateTime;
        public static string Soft_System_Info = "SysInfo Analyst";
        public static string Soft_Facebook = "Facebook Investigator";
        public static string Soft_Twitter = "Twitter Investigator";
        public static string Soft_UltimateLock = "Ultimate Lock";
        public static string Soft_NetCracker = "NetCracker";
        public static string Soft_UserAssist = "User Assist";
        public static string Soft_YouTube = "YouTube Investigator";
        public static string TO_MAIL_ADDRESS = "software@vendor.example";
        public static string CC_TWITTER_MAIL_ADDRESS = "info@contact.example";
    }
}
