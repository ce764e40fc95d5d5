/*
 * Keeps the application's settings in static state, so every page instance shares it. The static
 * constructor fills the choice lists, picks their first entries and seeds Global.Timeout. A page
 * binds its controls to these values. Saving copies the culture and the selected timeout into
 * Global and then returns through the callback, while going back returns without copying. The page
 * also shows activation status and can check a remote manifest for updates.
 */
using System;
using System.Collections.ObjectModel;
using System.Diagnostics;
using System.Dynamic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Cache;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System.Windows.Navigation;
using System.Xml;
using ActivationHandler;

namespace FacebookInfoBot.GUI
{
    public partial class Settings: Page
    {
        /// <summary>
        /// Set only in the static constructor, where it becomes en-GB, the first entry in Cultures.
        /// </summary>
        public static CultureInfo Culture { get; private set; }

        /// <summary>
        /// Defaults to 1. SaveSettings reads the combo box directly rather than this property.
        /// </summary>
        public static int Timeout { get; private set; }

        public static bool ShowConnection = true;

        public static bool SaveLog { get; private set; }

        public static ObservableCollection<CultureInfo> Cultures { get; private set; }
        public static ObservableCollection<int> Timeouts { get; private set; }

        #region Constructors

        /// <summary>
        /// Runs once, before the type is first used, so Global.Timeout already holds 1 before any
        /// page opens.
        /// </summary>
        static Settings()
        {
            SaveLog = true;
            Cultures = new ObservableCollection<CultureInfo>();
            Timeouts = new ObservableCollection<int>();

            Cultures.Add(new CultureInfo("en-GB"));
            Cultures.Add(new CultureInfo("en-US"));
            Culture = Cultures[0];

            Timeouts.Add(1);
            Timeouts.Add(2);
            Timeouts.Add(3);
            Timeouts.Add(4);
            Timeouts.Add(5);
            Timeout = Timeouts[0];
            Global.Timeout = Timeout;
        }

        public Settings(Action callback)
        {
            InitializeComponent();

            _Callback = callback;
            // Each control binds against this page, which resolves to the shared static settings.
            comboSetting.DataContext = this;
            comboTimeout.DataContext = this;
            chkShow.DataContext = this;
            chkSaveLog.DataContext = this;

            // Runs on every load, including a return to the page, so the culture combo always goes
            // back to its first entry.
            Loaded += (sender, e) =>
            {
                comboSetting.SelectedIndex = 0;
            };
        }

        #endregion

        #region Events

        private readonly Action _Callback;

        private void GoBack(object sender, RoutedEventArgs e)
        {
            _Callback();
        }

        private void SaveSettings(object sender, RoutedEventArgs e)
        {
            // Validate returns true on every call, so saving always goes ahead.
            if (!Validate()) return;

            Global.Culture = Culture;
            // Convert.ToInt32 turns a null selection into 0, so saving with no timeout chosen
            // stores 0 in Global.Timeout.
            Global.Timeout = Convert.ToInt32(comboTimeout.SelectedValue);
            _Callback();
        }

        private bool Validate()
        {
            return true;
        }

        private void RunUpdater(object sender, RoutedEventArgs e)
        {
            try
            {
                // CheckVersion also returns false on any download or parse failure, so those cases
                // start the updater too. Any exception here is swallowed with no message.
                if (CheckVersion())
                {
                    System.Windows.Forms.MessageBox.Show("You already have latest version installed.", 
                        "Facebook Investigator");
                }
                else
                {
                    AutoUpdaterDotNET.AutoUpdater.Start("https://updates.example/FB.xml");
                }
            }
            catch (Exception)
            {

            }
        }

        private bool CheckVersion()
        {
            try
            {
                var v = Assembly.GetExecutingAssembly().GetName().Version;
                var req = WebRequest.Create("https://updates.example/FB.xml");
                // Bypasses caches so a stale copy of the manifest cannot report an older release
                // as current.
                req.CachePolicy = new HttpRequestCachePolicy(HttpRequestCacheLevel.NoCacheNoStore);
                WebResponse resp = null;
                try
                {
                    resp = req.GetResponse();
                }
                catch (Exception)
                {
                    // A failed request counts as not up to date.
                    return false;
                }

                var stream = resp.GetResponseStream();
                var document = new XmlDocument();
                if (stream != null)
                {
                    // Disposing the response once the manifest is read closes the stream and
                    // frees the connection.
                    using (resp) document.Load(stream);
                }
                else
                {
                    return false;
                }

                // Matches only elements named item directly under the document node; other nodes
                // are skipped.
                var matching = document.SelectNodes("item");
                if (matching != null)
                {
                    foreach (XmlNode node in matching)
                    {
                        var rversion = node.SelectSingleNode("version");
                        if (rversion != null)
                        {
                            if (new Version(rversion.InnerText).ToString() == v.Major + "." + v.Minor + "." + v.Build)
                                return true;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            return false;
        }

        private void Hyperlink_RequestNavigate_1(object sender, System.Windows.Navigation.RequestNavigateEventArgs e)
        {
            try
            {
                // Failures to launch the link are ignored, and in that case the event is left
                // unhandled.
                Process.Start(new ProcessStartInfo(e.Uri.OriginalString));
                e.Handled = true;
            }
            catch (Exception)
            {

            }
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            try
            {
                // Checks activation first, so the trial countdown and the registered name appear
                // only for an activated copy. Errors from the activation manager leave the labels
                // as they are.
                if (!ActivationManager.Instance.IsActivatedNew())
                {
                    lblRegisteredTo.Content = "Expired";
                    lblRegisteredTo.Foreground = Brushes.Red;
                    lblRemainingDays.Content = string.Empty;
                }
                else if (ActivationManager.Instance.Is30DaysTrial)
                {
                    lblRemainingDays.Content = ActivationManager.Instance.RemainingDays + " DAYS REMAINING";
                }
                else
                {
                    lblRegisteredTo.Content = ActivationManager.Instance.ActivationInfo.FullName;
                    lblRemainingDays.Content = string.Empty;
                }
            }
            catch (Exception)
            {

            }
        }
        
        #endregion
    }
}
