using System;
using System.IO;
using System.Net;
using FacebookInfoBot.Crawl;
using FacebookInfoBot.GUI;
using FacebookInfoBot.GUI.Data;
using Settings = FacebookInfoBot.GUI.Properties.Settings;
using Xunit;

public class CrawlerTests : IDisposable
{
    const string Host = "http://127.0.0.1:18642";
    /// <summary>
    /// The port must match Host; being static, the server is shared by all the tests.
    /// </summary>
    static readonly HttpListener server = FacebookServer.Start(18642, Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.json"));

    public CrawlerTests()
    {
        Settings.Default.LoginHost = Settings.Default.GraphHost = Host;
    }

    public void Dispose()
    {
        // Reload drops the changed hosts and restores the stored settings.
        Settings.Default.Reload();
    }

    static bool SignIn(out bool registered)
    {
        var request = (HttpWebRequest)WebRequest.Create(FacebookCrawler.GetLoginUrl());
        request.AllowAutoRedirect = false;
        using (var response = request.GetResponse())
            return FacebookCrawler.ProcessLogin(new Uri(response.Headers["Location"]), out registered);
    }

    [Fact]
    public void ProcessLogin_IsTrueOnlyOnTheRedirectAddress_AndRegisteredOnlyWithAToken()
    {
        bool registered;
        // A token fragment gives true and registered; an error fragment gives true without
        // registering; any other path gives false.
        Assert.True(FacebookCrawler.ProcessLogin(new Uri(Host + "/connect/login_success.html#access_token=abc&expires_in=60"), out registered));
        Assert.True(registered);
        Assert.True(FacebookCrawler.ProcessLogin(new Uri(Host + "/connect/login_success.html#error=access_denied"), out registered));
        Assert.False(registered);
        Assert.False(FacebookCrawler.ProcessLogin(new Uri(Host + "/dialog/oauth?client_id=1"), out registered));
        Assert.False(registered);
    }

    [Fact]
    public void SignIn_ThroughTheStandIn_GivesATokenThatTheGraphAccepts()
    {
        bool registered;
        Assert.True(SignIn(out registered));
        Assert.True(registered);
        Assert.Equal("Ann Example", FacebookCrawler.GetUser(new CaseData()).Name);
    }

    [Fact]
    public void Collect_ReturnsTheAccountsDataAndTheReportShowsItWithPictures()
    {
        bool registered;
        SignIn(out registered);
        var caseData = new CaseData
        {
            ResultsLocation = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "Crawl_" + Guid.NewGuid().ToString("N"))).FullName,
            Profile_CoverImages = true, Friend_Photos = true
        };

        var user = FacebookCrawler.GetUser(caseData);
        var friends = FacebookCrawler.GetFriends(caseData);
        var messages = FacebookCrawler.GetMessages(user);
        var groups = FacebookCrawler.GetGroups(caseData);

        Assert.Equal("Leeds, United Kingdom", user.Location.Name);
        Assert.Equal("Leeds Chess Club", Assert.Single(user.Likes).Name);
        var friend = Assert.Single(friends);
        Assert.Equal("Corner Cafe", Assert.Single(friend.User.CheckIns).PlaceName);
        // The file name is the photo's id from sample.json.
        Assert.True(File.Exists(Path.Combine(friend.PhotosDirectory, "400.jpg")));
        Assert.Equal(new[] { "Send", "Receive" }, new[] { messages[0].Type, messages[1].Type });
        Assert.Equal("York Walkers", Assert.Single(groups).Name);

        // The report options are static, so each is set here instead of relying on values left by
        // another test.
        ReportGenerator.Logger = null;
        ReportGenerator.FileType = ReportGenerator.OutputType.HTML;
        ReportGenerator.ShowProfile = ReportGenerator.ShowLikes = ReportGenerator.ShowMessages = ReportGenerator.ShowFriends = ReportGenerator.ShowGroups = true;
        ReportGenerator.ShowScreens = false;
        var html = File.ReadAllText(ReportGenerator.Start(caseData, messages, user, friends, groups));

        // The saved picture paths must appear in the report's HTML.
        foreach (var text in new[] { "Leeds Chess Club", "Ben Sample", "Corner Cafe", "See you at the cafe?", "York Walkers", user.Picture, user.Cover, friend.User.Picture })
            Assert.Contains(text, html);
        Assert.True(File.Exists(user.Picture));
    }

    [Fact]
    public void ARequestWithoutAValidToken_IsRefusedAndReportedAsAFailure()
    {
        bool registered;
        FacebookCrawler.ProcessLogin(new Uri(Host + "/connect/login_success.html#access_token=forged"), out registered);

        var failure = Assert.Throws<InvalidOperationException>(() => FacebookCrawler.GetUser(new CaseData()));
        Assert.Contains("Invalid OAuth access token.", failure.Message);
    }
}
