namespace FacebookInfoBot.GUI
{
    /// <summary>
    /// Class to handle all system-wide application constants.
    /// </summary>
    public class Constants
    {
        /// <summary>
        /// The Application Name.
        /// </summary>
        public const string APPLICATION_NAME = "Facebook Investigator";

        /// <summary>
        /// The URL defined as update path
        /// </summary>
        public const string UPDATE_URL = "http://www.appsite.example/FB.xml";

        /// <summary>
        /// The URL for Feedback form path
        /// </summary>
        public const string FEEDBACK_URL = "www.appsite.example/feedback.php";
    }
}
