namespace FacebookInfoBot.GUI.Data
{
    /// <summary>
    /// Class to maintain Case data entered from user.
    /// </summary>
    public class CaseData
    {
        /// <summary>
        /// Gets or sets the case number.
        /// </summary>
        /// <value>The case number.</value>
        public string CaseNumber { get; set; }

        /// <summary>
        /// Gets or sets the evidence number.
        /// </summary>
        /// <value>The evidence number.</value>
        public string EvidenceNumber { get; set; }

        /// <summary>
        /// Gets or sets the unique description.
        /// </summary>
        /// <value>The unique description.</value>
        public string UniqueDescription{ get; set; }

        /// <summary>
        /// Gets or sets the examiner.
        /// </summary>
        /// <value>The examiner.</value>
        public string Examiner { get; set; }

        /// <summary>
        /// Gets or sets the notes.
        /// </summary>
        /// <value>The notes.</value>
        public string Notes { get; set; }

        /// <summary>
        /// Gets or sets the results location.
        /// </summary>
        /// <value>The results location.</value>
        public string ResultsLocation { get; set; }

        /// <summary>
        /// Gets or sets the searchURL.
        /// </summary>
        /// <value>The search URL.</value>
        public string SearchURL { get; set; }

        #region "Personal information configuration"

        /// <summary>
        /// Gets or sets a value indicating whether this instance is to include 
        /// profile basic info in report including List of messages, groups, likes and 
        /// photo albums
        /// </summary>
        /// <value><c>true</c> if this instance profile basic info; otherwise, <c>false</c>.</value>
        public bool Profile_BasicInfo { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is 
        /// to include profile photos/ cover Images in report.
        /// </summary>
        /// <value><c>true</c> if this instance profile cover images; otherwise, <c>false</c>.</value>
        public bool Profile_CoverImages { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is 
        /// to include Messages (incoming and outgoing) in the report.
        /// </summary>
        /// <value><c>true</c> if this instance messages; otherwise, <c>false</c>.</value>
        public bool Messages { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="FacebookInfoBot.GUI.Data.CaseData"/> includes photo albums.
        /// </summary>
        /// <value><c>true</c> if include photo albums; otherwise, <c>false</c>.</value>
        public bool PhotoAlbums { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="FacebookInfoBot.GUI.Data.CaseData"/> includes groups.
        /// </summary>
        /// <value><c>true</c> if include groups; otherwise, <c>false</c>.</value>
        public bool Groups { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="FacebookInfoBot.GUI.Data.CaseData"/> includes likes.
        /// </summary>
        /// <value><c>true</c> if include likes; otherwise, <c>false</c>.</value>
        public bool Likes { get; set; }
        #endregion

        /// <summary>
        /// This is a string, not a System.DateTime, so any format parsing falls to whoever reads
        /// it.
        /// </summary>
        public string DateTime { get; set; }

        #region Friends

        /// <summary>
        /// Gets or sets a value indicating 
        /// whether this instance should include friend names in the report.
        /// </summary>
        /// <value><c>true</c> if this instance friend name; otherwise, <c>false</c>.</value>
        public bool Friend_Name { get; set; }

        /// <summary>
        /// Gets or sets a value indicating
        /// whether this instance should include friends
        /// network diagram in the report.
        /// </summary>
        /// <value><c>true</c> if this instance friend diagram; otherwise, <c>false</c>.</value>
        public bool Friend_Diagram { get; set; }

        /// <summary>
        /// Gets or sets a value indicating
        /// whether this instance should include friends 
        /// profile pictures in the report.
        /// </summary>
        /// <value><c>true</c> if this instance friend photos; otherwise, <c>false</c>.</value>
        public bool Friend_Photos { get; set; }

        #endregion

        /// <summary>
        /// Gets or sets a value indicating
        /// whether this instance should include 
        /// timeline in the report.
        /// </summary>
        /// <value><c>true</c> if this instance timeline; otherwise, <c>false</c>.</value>
        public bool Timeline { get; set; }

        /// <summary>
        /// Gets or sets a value indicating
        /// whether this instance should include 
        /// public screenshots in the report.
        /// </summary>
        /// <value><c>true</c> if this instance download public screenshot; otherwise, <c>false</c>.</value>
        public bool DownloadPublicScreenshot { get; set; }

        /// <summary>
        /// Gets or sets a value indicating 
        /// whether this instance should include
        /// private screenshots in the report.
        /// </summary>
        /// <value><c>true</c> if this instance download private screenshot; otherwise, <c>false</c>.</value>
        public bool DownloadPrivateScreenshot { get; set; }

        /// <summary>
        /// Gets or sets the time line XML path.
        /// </summary>
        /// <value>The time line XML path.</value>
        public string TimelineXMLPath { get; set; }

        /// <summary>
        /// Gets or sets the search private capture path.
        /// </summary>
        /// <value>The search private capture path.</value>
        public string Search_privateCapturePath { get; set; }

        /// <summary>
        /// Gets or sets the search public cpture path.
        /// </summary>
        /// <value>The search public cpture path.</value>
        public string Search_publicCpturePath { get; set; }

        /// <summary>
        /// Gets or sets the search profile cpture path.
        /// </summary>
        /// <value>The search profile cpture path.</value>
        public string Search_profileCpturePath { get; set; }
    }
}
