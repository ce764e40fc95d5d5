/*
 * Page whose only behaviour opens a clicked hyperlink's absolute address through the operating
 * system shell and marks the event handled, so the hosting frame does not navigate.
 */
using System.Diagnostics;
using System.Windows.Controls;
using System.Windows.Navigation;

namespace LinkedInProfileGrabber.GUI
{
    public partial class Unregistered : Page
    {
        #region Constructors

        public Unregistered()
        {
            InitializeComponent();
        }

        #endregion

        #region Events

        private void StartURL(object sender, RequestNavigateEventArgs e)
        {
            Process.Start(new ProcessStartInfo(e.Uri.AbsoluteUri));
            e.Handled = true;
        }

        #endregion
    }
}
