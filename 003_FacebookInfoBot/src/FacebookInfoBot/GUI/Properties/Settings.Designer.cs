namespace FacebookInfoBot.GUI.Properties {
    using System.Configuration;
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerato" +
        "r", "11.0.0.0")]
    internal sealed class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<h style=""font-family:Verdana;font-size:11px;font-weight:bold"">Case Details</h>
</line> 
<table width='100%' border='1' cellpadding='1' cellspacing='1' style=""font-family:Verdana;font-size:10;"">
            <tr>
				<td  width=""15%""> Case Number: </td>
				<td width=""85%""> @CaseNumber</td>
			</tr>
			<tr>
				<td width=""15%""> Evidence Number: </td>
				<td width=""85%""> @EvidenceNumber</td>
			</tr>
			<tr>
				<td width=""15%""> Unique Description: </td>
				<td width=""85%""> @UniqueDescription</td>
			</tr>
			<tr>
				<td width=""15%""> Examiner: </td>
				<td width=""85%""> @Examiner</td>
			</tr>
			<tr>
				<td width=""15%""> Notes: </td>
				<td width=""85%""> @Notes</td>
			</tr>
                                                 <tr>
				<td width=""15%""> User Profile ID or URL: </td>
				<td width=""85%""> @SearchString</td>
			</tr>
<tr>
				<td width=""15%""> Output Directory: </td>
				<td width=""85%""> @ResultLocation</td>
			</tr>
                                                 <tr>
				<td width=""15%""> Current Time/Date: </td>
				<td width=""85%""> @DateTime</td>
			</tr>


		
			
</table>
</br>")]
        public string CaseDetails {
            get {
                return ((string)(this["CaseDetails"]));
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<h style=""font-family:Verdana;font-size:11px;font-weight:bold"">Friend Details</h>
</line></br> 
<table width='100%' border='1' cellpadding='1' cellspacing='1' style=""background-color:@BackColor;font-family:Verdana;font-size:10;"">
        	<tr>
				<td width=""20%""> Name: </td>
				<td width=""80%"">@Name</td>
			</tr>
			 <tr>
				<td width=""20%""> Profile Image: </td>
				 <td width=""20%""> <img src=""@ProfileImage"" width=""130"" height=""130""/> </td>
			</tr>
			<tr>
				<td width=""20%""> ID: </td>
				<td width=""80%"">@ID</td>
			</tr>
			<tr>
				<td width=""20%""> Profile URL: </td>
				<td><a href=""@ProfileURL"" >@ProfileURL</a></td>
			</tr>
			<tr>
				<td width=""20%""> User Name: </td>
				<td width=""80%"">@UserName</td>
			</tr>
			<tr>
				<td width=""20%""> Location: </td>
				<td width=""80%"">@Location</td>
			</tr>
           
			<tr>
				<td width=""20%""> Gender: </td>
				<td width=""80%"">@Gender</td>
			</tr>
            <tr>
				<td width=""20%""> Relationship Status: </td>
				<td width=""80%"">@Relationship</td>
			</tr>
                                                 <tr>
				<td width=""20%""> Birthday: </td>
				<td width=""80%"">@Birthday</td>
			</tr>

                                                 <tr>
				<td width=""20%""> Check Ins: </td>
				<td width=""80%"">@CheckIns</td>
			</tr>
          <tr>
			<td width=""20%""> Tagged In Photos: </td>
			<td width=""80%""> <a href=""@TaggedInPhotos"" >@TaggedInPhotos</a></td>

		 </tr>
</table>
<br/>
</Line>")]
        public string FriendDetails {
            get {
                return ((string)(this["FriendDetails"]));
            }
            set {
                this["FriendDetails"] = value;
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("<h style=\"font-family:Verdana;font-size:11px;font-weight:bold\">Profile Details</h" +
            ">\r\n</line> \r\n<table width=\'100%\' border=\'1\' cellpadding=\'1\' cellspacing=\'1\' style=\"f" +
            "ont-family:Verdana;font-size:10;\">\r\n                                         " +
            "        <tr>\r\n                                                                 " +
            "<td width=\"15%\"> Profile Image: </td>\r\n\r\n\t\t\t\t  <td align=\"left\" colspan=\"2\">\r\n" +
            "\t\t\t\t     <img src=\"@ProfileImage\" width=\"150\" height=\"150\"/>\r\n\t\t\t\t  </td>\r\n" +
            "\r\n\t\t\t</tr>\r\n                                                   <tr>\r\n <td widt" +
            "h=\"15%\"> Cover Image: </td>\r\n\r\n\t\t\t\t  <td align=\"left\" colspan=\"2\">\r\n\t\t\t\t     " +
            "<img src=\"@CoverImage\" width=\"150\" height=\"150\"/>\r\n\t\t\t\t  </td>\r\n\r\n\t\t\t</tr>\r\n" +
            "                                                <tr>\r\n\t\t\t\t<td width=\"15%\"> Name" +
            ": </td>\r\n\t\t\t\t<td width=\"85%\"> @Name</td>\r\n\t\t\t</tr>\r\n                      " +
            "                           <tr>\r\n\t\t\t\t<td width=\"15%\"> Profile URL: </td>\r\n\t\t\t\t<td" +
            " width=\"85%\"> @URL</td>\r\n\t\t\t</tr>\r\n\r\n\r\n\t\t\t<tr>\r\n\t\t\t\t<td width=\"15%\"> Loca" +
            "tion: </td>\r\n\t\t\t\t<td width=\"85%\"> @Location</td>\r\n\t\t\t</tr>\r\n\t\t\t<tr>\r\n\t\t\t\t" +
            "<td width=\"15%\"> Email: </td>\r\n\t\t\t\t<td width=\"85%\"> @Email</td>\r\n\t\t\t</tr>\r\n\t\t" +
            "\t<tr>\r\n\t\t\t\t<td width=\"15%\"> Birth Day: </td>\r\n\t\t\t\t<td width=\"85%\"> @Birthday</" +
            "td>\r\n\t\t\t</tr>\r\n\t\t\t<tr>\r\n\t\t\t\t<td width=\"15%\"> Relationship Status: </td>\r\n\t\t\t" +
            "\t<td width=\"85%\"> @Relationship</td>\r\n\t\t\t</tr>\r\n\t\t\t<tr>\r\n\t\t\t\t<td width=\"15%\"> I" +
            "nterested In: </td>\r\n\t\t\t\t<td width=\"85%\"> @InterestedIn</td>\r\n\t\t\t</tr>\r\n\t\t\t\r\n<" +
            "/table>\r\n<br/>")]
        public string ProfileDetails {
            get {
                return ((string)(this["ProfileDetails"]));
            }
            set {
                this["ProfileDetails"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<body style=""border:1px solid gray"">
<table width='100%' border='0' cellpadding='0' cellspacing='0'>
    <tr>
      <td align=""center"">
      <img src=""logo_FB.jpg"" height=""200""/>
      </td>
</tr>

<tr> <td style=""font-family:Verdana;font-size:13px;font-weight:bold"">
INTRODUCTION <p>

     Social media is the collective of online communications channels dedicated to community-based input, interaction, content-sharing and collaboration.  Websites and applications dedicated to forums, microblogging, social networking, social bookmarking, social curation, and wikis are among the different types of social media.
<p>
     Faceboo is a social networking service launched in February 2004; owned and operated by Facebook, Inc.  As of January 2014, Faceboo has 1.3 billion active users - more than half of them using the service on a mobile telephone or tablet computer.
<p>
     Users must register before using the site, after which they may create a personal profile, connect with other users as friends, and upload text posts, images, video, quotes, or links to other websites.  Private messages can be sent to specific contacts.  Additionally, users may join common-interest user groups, such as fans of a popular band or to follow news about a celebrity.
<p>
     Facebook accounts may have privacy settings so that content can be viewed by any member of the public or only by specific/named individuals.
<p>
     This report has been prepared by @Examiner and produced using Version @Version of the Facebook Forensic Toolkit (www.profile-evidence.example); from Rennofen Forensics (www.rennofen.example).
<p>
     This report relates to the Facebook account: @ProfileName
 <p></td></tr>

</table>
</br>")]
        public string Header {
            get {
                return ((string)(this["Header"]));
            }
            set {
                this["Header"] = value;
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<br/>
<table width='100%' border='0' cellpadding='0' cellspacing='0'>
    <tr>
      <td style=""font-family:Verdana;font-size:12;"" align=""center"">
      Copyright 2014. Facebook Forensic Analyst. Version : @Version All Rights Reserved.
      </td>
</tr>
</table>
</body>")]
        public string Footer {
            get {
                return ((string)(this["Footer"]));
            }
            set {
                this["Footer"] = value;
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<h style=""font-family:Verdana;font-size:11px;font-weight:bold"">Group Details</h>
</line></br> 
<table width='100%' border='1' cellpadding='1' cellspacing='1' style=""background-color:@BackColor;font-family:Verdana;font-size:10;"">
            <tr>
				<td width=""20%""> Cover Picture: </td>
				 <td width=""20%""> <img src=""@CoverPicture"" width=""130"" height=""130""/> </td>
			</tr>
			<tr>
				<td width=""20%""> Picture: </td>
				 <td width=""20%""> <img src=""@Picture"" width=""130"" height=""130""/> </td>
			</tr>
			<tr>
				<td width=""20%"">Group ID: </td>
				<td width=""80%"">@ID</td>
			</tr>
        	<tr>
				<td width=""20%"">Group Name: </td>
				<td width=""80%"">@Name</td>
			</tr>
			<tr>
				<td width=""20%"">Group Creator ID: </td>
				<td width=""80%"">@CreatorID</td>
			</tr>
        	<tr>
				<td width=""20%"">Group Creator Name: </td>
				<td width=""80%"">@CreatorName</td>
			</tr>	
			
			<tr>
				<td width=""20%""> Group Description: </td>
				<td width=""80%"">@Description</td>
			</tr>			
</table>
</br>
</Line>")]
        public string GroupDetails {
            get {
                return ((string)(this["GroupDetails"]));
            }
            set {
                this["GroupDetails"] = value;
            }
        }
        
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute(@"<h style=""font-family:Verdana;font-size:11px;font-weight:bold"">Screens</h>
</line></br> 
 <table border='1'> 
    <tr>
      <td align=""center"">
      <img src=""@Image1"" /></br></Br>
      </td>
</tr>
    <tr>
      <td align=""center"">
      <img src=""@Image2"" /></br></Br>
      </td>
</tr>
    <tr>
      <td align=""center"">
      <img src=""@Image3"" /></Br>
      </td>
</tr>
</table>
</br>")]
        public string ScreenDetails {
            get {
                return ((string)(this["ScreenDetails"]));
            }
            set {
                this["ScreenDetails"] = value;
            }
        }

        /// <summary>
        /// Where the sign-in dialog is; point it at this machine to use the stand-in.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://www.facebook.com")]
        public string LoginHost {
            get {
                return ((string)(this["LoginHost"]));
            }
            set {
                this["LoginHost"] = value;
            }
        }
        
        /// <summary>
        /// Where the Graph API is; point it at this machine to use the stand-in.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("https://graph.facebook.com")]
        public string GraphHost {
            get {
                return ((string)(this["GraphHost"]));
            }
            set {
                this["GraphHost"] = value;
            }
        }
        
        /// <summary>
        /// The Facebook application ID the sign-in dialog is opened for.
        /// </summary>
        [global::System.Configuration.UserScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("")]
        public string AppId {
            get {
                return ((string)(this["AppId"]));
            }
            set {
                this["AppId"] = value;
            }
        }
    }
}
