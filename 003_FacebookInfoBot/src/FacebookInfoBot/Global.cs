using System.Globalization;

namespace FacebookInfoBot
{
    /// <summary>
    /// Program-wide settings chosen on the Settings page.
    /// </summary>
    public static class Global
    {
        /// <summary>
        /// Minutes a page capture may take.
        /// </summary>
        public static int Timeout { get; set; }

        public static CultureInfo Culture { get; set; }
    }
}
