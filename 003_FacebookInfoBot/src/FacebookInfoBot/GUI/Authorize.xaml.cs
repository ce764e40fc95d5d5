/*
 * Drives a two-step login page. The first tab offers a start action, which shows the progress
 * indicator, switches to the second tab and points the embedded browser at the login address from
 * FacebookCrawler. Every navigation the browser completes is passed to
 * FacebookCrawler.ProcessLogin. While that returns false, the page hides its progress and
 * notification and waits for the next navigation. Once it returns true, Success records the
 * registered flag and the stored callback receives true.
 */
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using FacebookInfoBot.Crawl;
using MahApps.Metro.Controls;

namespace FacebookInfoBot.GUI
{
    public partial class Authorize: Page, IDisposable
    {
        #region Properties

        /// <summary>
        /// Stays false until ProcessLogin succeeds, then takes its registered out value.
        /// </summary>
        public bool Success { get; private set; }

        private int next = 0;

        #endregion

        #region Constructors

        /// <param name="callback">(optional) the callback to invoke upon completion</param>
        public Authorize(Action<bool> callback)
        {
            InitializeComponent();

            _Callback = callback;
        }
        
        #endregion

        #region Events

        private readonly Action<bool> _Callback;

        private void StartURL(object sender, RequestNavigateEventArgs e)
        {
            // Opens the link through the operating system shell; marking the event handled stops
            // the page itself from navigating to it.
            Process.Start(new ProcessStartInfo(e.Uri.AbsoluteUri));
            e.Handled = true;
        }

        private void StartAuthorization(object sender, RoutedEventArgs e)
        {
            progress.Visibility = Visibility.Visible;
            // Index 1 is the tab holding the browser; SetNext and SetBack rely on this numbering.
            tabControlMain.SelectedIndex = 1;
            var uri = FacebookCrawler.GetLoginUrl();
            browser.Navigate(uri);
        }

        private void browser_Navigated_1(object sender, NavigationEventArgs e)
        {
            bool registered;
            var result = FacebookCrawler.ProcessLogin(e.Uri, out registered);
            // A false result means this navigation did not finish the login, so the page goes back
            // to waiting.
            if (!result)
            {
                progress.Visibility = notification.Visibility = Visibility.Collapsed;
                return;
            }

            Success = registered;
            _Callback(true);
        }

        #region IDisposable Implementation - http://stackoverflow.com/a/538238/196980

        public void Dispose()
        {
            // Dispose of unmanaged resources.
            Dispose(true);
            // Suppress finalization.
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {

        }

        ~Authorize()
        {
            // Finalizer calls Dispose(false)
            Dispose(false);
        }

        #endregion

        #endregion

        /// <summary>
        /// Acts only on the first tab, so pressing Next while the browser is showing does not
        /// restart the login.
        /// </summary>
        private void SetNext(object sender, RoutedEventArgs e)
        {
            if (tabControlMain.SelectedIndex == 0)
            {
                // StartAuthorization ignores its arguments, so nulls are enough here.
                StartAuthorization(null, null);
            }
        }

        private void SetBack(object sender, RoutedEventArgs e)
        {
            if (tabControlMain.SelectedIndex == 1)
            {
                tabControlMain.SelectedIndex = 0;
            }
        }
    }
}
