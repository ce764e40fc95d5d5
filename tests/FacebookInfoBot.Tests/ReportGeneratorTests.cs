/*
 * Drives the static ReportGenerator to an HTML report and captures its messages in a list.
 * ReportGenerator is set up through static members, so the constructor sets them again before each
 * test. The second test then changes ShowMessages on top of that setup. Case values holding <, >
 * and & check that the report encodes text as HTML.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using FacebookInfoBot.Entities;
using FacebookInfoBot.GUI;
using FacebookInfoBot.GUI.Data;
using FacebookInfoBot.Management;
using Xunit;

public class ReportGeneratorTests
{
    readonly List<string> lines = new List<string>();
    /// <summary>
    /// Each test instance gets its own new folder under the temp path, so the Report_* file check
    /// in one test never sees another test's report.
    /// </summary>
    readonly CaseData caseData = new CaseData
    {
        ResultsLocation = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "Report_" + Guid.NewGuid().ToString("N"))).FullName,
        CaseNumber = "C-17", Examiner = "Eve <Examiner>", Notes = "a & b", SearchURL = "https://www.facebook.com/ann"
    };

    public ReportGeneratorTests()
    {
        var logger = new EventBasedLogger();
        // Both events feed the same list, so the assertions hold whichever event the generator
        // raises.
        logger.Log += lines.Add;
        logger.Debug += lines.Add;
        ReportGenerator.Logger = logger;
        ReportGenerator.FileType = ReportGenerator.OutputType.HTML;
        ReportGenerator.Version = "1.0.0";
        ReportGenerator.ShowProfile = ReportGenerator.ShowLikes = true;
        // Only the Profile and Likes sections are asked for, which is why the null arguments to
        // Start can be left empty in the first test.
        ReportGenerator.ShowMessages = ReportGenerator.ShowFriends = ReportGenerator.ShowGroups = ReportGenerator.ShowScreens = false;
    }

    [Fact]
    public void Start_WritesTheAskedSectionsEncoded_WithNotAvailableForMissingPictures()
    {
        var user = new User { Name = "Ann <Example>", Picture = "/no/such/picture.jpg", Likes = new List<Like> { new Like { Name = "Chess & Go", Category = "Games" } } };

        var file = ReportGenerator.Start(caseData, null, user, null, null);

        // The report name is expected to be "Report_", then 17 digits, then an extension spelled
        // like the OutputType member, inside ResultsLocation.
        Assert.Matches(@"Report_\d{17}\.HTML$", file);
        Assert.Equal(caseData.ResultsLocation, Path.GetDirectoryName(file));
        var html = File.ReadAllText(file);
        Assert.Contains("This report relates to the Facebook account: Ann &lt;Example&gt;", html);
        Assert.Contains("C-17", html);
        Assert.Contains("Eve &lt;Examiner&gt;", html);
        Assert.Contains("a &amp; b", html);
        Assert.Contains("Profile Details", html);
        Assert.Contains("Chess &amp; Go", html);
        // The brackets make this match a heading's text between tags, not any text containing the
        // word.
        Assert.DoesNotContain(">Messages<", html);
        Assert.DoesNotContain("Group Details", html);
        // The picture path doesn't exist, so the report is expected to copy NotAvailable.jpg into
        // the results folder and point the img tag at its full path.
        var notAvailable = Path.Combine(caseData.ResultsLocation, "NotAvailable.jpg");
        Assert.True(File.Exists(notAvailable));
        Assert.Contains("<img src=\"" + notAvailable + "\"", html);
        Assert.Contains("Report generation completed, File : " + file, lines);
    }

    [Fact]
    public void Start_LogsAFailureInsideAndPassesItOn_WritingNoReport()
    {
        // Turning on messages with nothing to read them from is expected to make Start throw a
        // NullReferenceException.
        ReportGenerator.ShowMessages = true;

        Assert.Throws<NullReferenceException>(() => ReportGenerator.Start(caseData, null, new User { Name = "Ann" }, null, null));

        // A failed run must leave no partial report file behind, and it must log its failure
        // before passing the exception on.
        Assert.Empty(Directory.GetFiles(caseData.ResultsLocation, "Report_*"));
        Assert.Contains(lines, l => l.StartsWith("Report generation Failed, Exception : "));
    }
}
