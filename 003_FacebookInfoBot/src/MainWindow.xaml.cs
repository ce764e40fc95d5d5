/*
 * A WPF window that moves between pages by handing each page a callback in its constructor, and
 * then runs an investigation for a case. Show records the current page so that the Settings and
 * Registration pages can return to it. Once sign-in succeeds, Investigate runs on a worker thread:
 * it calls FacebookCrawler, captures pages and writes the report through ReportGenerator, then
 * hands the collected data back to the UI thread for ShowResults. Log and progress events from the
 * shared logger reach the UI through the Dispatcher.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Controls;
using ActivationHandler;
using FacebookInfoBot.Crawl;
using FacebookInfoBot.Entities;
using FacebookInfoBot.GUI.Data;
using FacebookInfoBot.GUI.Presentation;
using FacebookInfoBot.Management;
using LinkedInProfileGrabber.GUI;
using LogHelper;

namespace FacebookInfoBot.GUI
{
    /// <summary>
    /// The program's window: it leads through the pages, then crawls, captures, reports and shows
    /// the results.
    /// </summary>
    public partial class MainWindow : Window
    {
        /// <summary>
        /// Directory of the executing assembly; the log files are written there.
        /// </summary>
        private static readonly string Folder = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
        private readonly string version = Assembly.GetExecutingAssembly().GetName().Version.ToString(3);
        /// <summary>
        /// Shared with ReportGenerator and MainViewModel; its events can fire on the worker thread
        /// that runs Investigate.
        /// </summary>
        private readonly EventBasedLogger logger = new EventBasedLogger();
        /// <summary>
        /// Only Show sets this; the Settings and Registration pages are navigated to directly, so
        /// it still holds the page to return to.
        /// </summary>
        private Page shown;

        public MainWindow()
        {
            InitializeComponent();
            ActivationManager.Instance.Soft_Type = CommonData.Data.Soft_Facebook;
            ActivationManager.Instance.Version_Number = version;
            // Logging starts only when SaveLog is set, and Window_Closed stops it under the same
            // check.
            if (Settings.SaveLog)
                LogHelper.Logger.Instance().Start(Folder, "FacebookInvestigator.log", "FacebookInvestigator_bak.log", LogLevel.Info, 5 * 1024 * 1024, 2000);

            // BeginInvoke queues the UI update on the dispatcher thread without making the worker
            // wait for it.
            logger.Log += message => Dispatcher.BeginInvoke(new Action(() => logLines.Items.Add(message)));
            logger.Progress += percent => Dispatcher.BeginInvoke(new Action(() => progressBar.Value = percent));
            ReportGenerator.Logger = MainViewModel.Logger = logger;

            // An activated copy opens on the home page; any other copy opens on the Unregistered
            // page.
            Show(ActivationManager.Instance.IsActivatedNew() ? (Page)Home() : new Unregistered());
        }

        private void Show(Page page)
        {
            shown = page;
            frame.Navigate(page);
        }

        private void ShowSettings(object sender, RoutedEventArgs e)
        {
            var back = shown;
            // The back callback goes through Show, so shown stays correct after returning.
            frame.Navigate(new Settings(() => Show(back)));
        }

        private void ShowRegistration(object sender, RoutedEventArgs e)
        {
            var back = shown;
            frame.Navigate(new Registration(() => Show(back)));
        }

        private FBInfoPage Home()
        {
            // The home page's callback opens the case list.
            return new FBInfoPage(() => Show(Cases()));
        }

        /// <summary>
        /// -1 goes back, 0 starts a new case; opening a case and case reports have no page.
        /// </summary>
        private CaseManagement Cases()
        {
            // Any value other than -1 and 0 does nothing here.
            return new CaseManagement(type =>
            {
                if (type == -1)
                    Show(Home());
                else if (type == 0)
                    Show(new NewCase(caseData => Show(caseData == null ? (Page)Cases() : SignIn(caseData))));
            });
        }

        private Authorize SignIn(CaseData caseData)
        {
            // Declared before it is assigned so the callback can read the page's own Success flag
            // and controls; the done argument is not used.
            Authorize authorize = null;
            authorize = new Authorize(done =>
            {
                if (authorize.Success)
                {
                    // Task.Run keeps the crawl off the UI thread, and return skips the error
                    // display below.
                    Task.Run(() => Investigate(caseData));
                    return;
                }
                // On failure the page stays shown with the error text and its first tab selected.
                authorize.txtError.Text = "Signing in to Facebook did not succeed.";
                authorize.tabControlMain.SelectedIndex = 0;
            });
            return authorize;
        }

        /// <summary>
        /// Runs on a worker thread: collects what the case asks for, captures the pages and writes
        /// the report.
        /// </summary>
        private void Investigate(CaseData caseData)
        {
            try
            {
                // Stored as a string in the current culture's format.
                caseData.DateTime = DateTime.Now.ToString();
                logger.WriteLog("Collecting the account's data.");
                var user = FacebookCrawler.GetUser(caseData);
                // Friends are fetched when any of the three friend options is set; the empty
                // collections keep every argument non-null for ReportGenerator and ShowResults.
                var friends = caseData.Friend_Name || caseData.Friend_Diagram || caseData.Friend_Photos
                    ? FacebookCrawler.GetFriends(caseData) : new ObservableCollection<ExtendedUser>();
                var messages = caseData.Profile_BasicInfo ? FacebookCrawler.GetMessages(user) : new ObservableCollection<Message>();
                var groups = caseData.Profile_BasicInfo ? FacebookCrawler.GetGroups(caseData) : new ObservableCollection<Group>();
                // Progress goes to 40 after the data, 80 after the captures and 100 after the
                // report.
                logger.ReportProgress(40);

                if (caseData.DownloadPrivateScreenshot)
                {
                    logger.WriteLog("Capturing the pages signed in.");
                    // The chained assignment puts each path on both the user and the case;
                    // ShowResults reads the case's copies.
                    user.PrivateCapturePath = caseData.Search_privateCapturePath = Capture(caseData.SearchURL, caseData, "PrivateCapture.jpg");
                    user.ProfileCpturePath = caseData.Search_profileCpturePath = Capture(user.Link, caseData, "ProfileCapture.jpg");
                }
                if (caseData.DownloadPublicScreenshot)
                {
                    logger.WriteLog("Capturing the page signed out.");
                    // This pass loads the page with ClearCookies set and keeps no image; only the
                    // capture after it is saved. The signed-in captures above must come before it.
                    using (var signOut = new WebsiteToImage(caseData.SearchURL) { ClearCookies = true })
                    {
                        signOut.Generate();
                        signOut.WaitTillComplete();
                    }
                    user.PublicCpturePath = caseData.Search_publicCpturePath = Capture(caseData.SearchURL, caseData, "PublicCapture.jpg");
                }
                logger.ReportProgress(80);

                // Profile, likes, messages and groups share the Profile_BasicInfo flag. Friends
                // appear only with Friend_Name, so a case with only Friend_Photos fetches friends
                // without listing them.
                ReportGenerator.ShowProfile = ReportGenerator.ShowLikes = ReportGenerator.ShowMessages = ReportGenerator.ShowGroups = caseData.Profile_BasicInfo;
                ReportGenerator.ShowFriends = caseData.Friend_Name;
                ReportGenerator.ShowScreens = caseData.DownloadPublicScreenshot || caseData.DownloadPrivateScreenshot;
                ReportGenerator.FileType = ReportGenerator.OutputType.HTML;
                ReportGenerator.Version = version;
                // ReportGenerator's options are static, so all of them are set just before Start.
                ReportGenerator.Start(caseData, messages, user, friends, groups);
                logger.ReportProgress(100);

                // Invoke makes the worker wait until the results are built on the UI thread.
                Dispatcher.Invoke(() => ShowResults(caseData, user, friends, messages));
            }
            catch (Exception ex)
            {
                // Any exception ends the run with this log line, and the progress bar stays where
                // it had reached.
                logger.WriteLog("Investigation failed: " + ex.Message);
            }
        }

        private static string Capture(string url, CaseData caseData, string fileName)
        {
            // The file name is fixed, so each capture of a case goes to the same place in its
            // results folder.
            var path = Path.Combine(caseData.ResultsLocation, fileName);
            using (var capture = new WebsiteToImage(url, path))
            {
                capture.Generate();
                capture.WaitTillComplete();
            }
            // The path is returned without checking that the file was written.
            return path;
        }

        private void ShowResults(CaseData caseData, User user, ObservableCollection<ExtendedUser> friends, ObservableCollection<Message> messages)
        {
            var model = new MainViewModel();
            model.InitRoot(user);
            // The account is the graph's root, and each friend is added to it.
            model.AddFriends(friends.Select(f => f.User).ToArray());
            var layout = new TwitterGraphLayout { Graph = model.Graph, LayoutAlgorithmType = model.LayoutAlgorithmType };
            diagramTab.Content = layout;
            results.Visibility = Visibility.Visible;

            // Entries stay null when their capture option was off.
            var images = new List<string> { caseData.Search_privateCapturePath, caseData.Search_profileCpturePath, caseData.Search_publicCpturePath };
            if (caseData.Friend_Diagram)
            {
                // Selecting the tab and forcing a layout pass before ToPng means the diagram is
                // measured and arranged when it is rendered.
                results.SelectedItem = diagramTab;
                results.UpdateLayout();
                var diagram = Path.Combine(caseData.ResultsLocation, "FriendsDiagram.png");
                layout.ToPng(diagram);
                images.Add(diagram);
            }
            imageViewer.SetImages(images);

            var table = new DataTable();
            // The column order matches the values added to each row below.
            foreach (var column in new[] { "Type", "SenderName", "ReceiverName", "CreateDate", "MessageData" })
                table.Columns.Add(column);
            foreach (var message in messages)
                table.Rows.Add(message.Type, message.SenderName, message.ReceiverName, message.CreateDate, message.MessageData);
            messageList.ItemsSource = table.DefaultView;
        }

        private void Window_Closed(object sender, EventArgs e)
        {
            if (Settings.SaveLog)
                LogHelper.Logger.Instance().Stop();
        }
    }
}
