/*
 * A three-tab wizard that collects a new case and hands the filled CaseData to the host callback.
 * Forward on tab 0 runs Validate over the case fields and result folder, on tab 1 it needs a
 * search URL and a user name, and on tab 2 it invokes the callback. Back moves one tab down, or on
 * tab 0 invokes the callback with null. The group toggles copy their state onto their member
 * switches.
 */
using FacebookInfoBot.GUI.Data;
using System;
using System.IO;
using System.Windows;
using System.Windows.Controls;

namespace FacebookInfoBot.GUI
{
    /// <summary>
    /// Interaction logic for NewCase.xaml
    /// </summary>
    public partial class NewCase : Page
    {
        private int typeSelection;
        private readonly Action<CaseData> _Callback;

        public CaseData caseData { get; set; }
        /// <summary>
        /// One dialog instance is reused, so SelectedPath carries over from one browse to the next.
        /// </summary>
        System.Windows.Forms.FolderBrowserDialog fbd = new System.Windows.Forms.FolderBrowserDialog();
        public NewCase(Action<CaseData> callback)
        {
            InitializeComponent();
            _Callback = callback;
            // Created here, so caseData is never null when GoForward reads SearchURL or passes it
            // on.
            caseData = new CaseData();
            txtError.Visibility = Visibility.Hidden;
            tabControlMain.DataContext = tabCaseEvidence.DataContext = txtCase.DataContext = txtDescription.DataContext = txtEvidence.DataContext = txtExaminer.DataContext = txtNotes.DataContext = this;
        }
        void GoBack(object sender, RoutedEventArgs e)
        {
            // On later tabs Back moves one tab down. Leaving tab 2 also hides the tab-1 error line
            // that GoForward may have shown.
            switch (tabControlMain.SelectedIndex)
            {
                case 0:
                    _Callback.Invoke(null);
                    break;
                case 1:
                    tabControlMain.SelectedIndex = 0;
                    break;
                case 2:
                    txtError1.Visibility = Visibility.Hidden;
                    tabControlMain.SelectedIndex = 1;
                    break;
            }

        }
        private bool Validate()
        {
            // All six boxes must hold non-whitespace text. This includes the path box, which is
            // then tested as a directory.
            var result = !string.IsNullOrWhiteSpace(txtCase.Text) &&
                !string.IsNullOrWhiteSpace(txtDescription.Text) &&
                !string.IsNullOrWhiteSpace(txtEvidence.Text) &&
                !string.IsNullOrWhiteSpace(txtExaminer.Text) &&
                !string.IsNullOrWhiteSpace(txtPath.Text) &&
                !string.IsNullOrWhiteSpace(txtNotes.Text);
            txtError.Visibility = result ? Visibility.Hidden : Visibility.Visible;
            // The path message appears only when every field is filled. An incomplete form shows
            // "enter all values" instead, even if the path is also bad.
            if (!Directory.Exists(txtPath.Text))
            {
                if (result)
                {
                    txtError.Text = "Please select a valid path(Make sure the directory exist).";
                    txtError.Visibility = Visibility.Visible;
                    return false;
                }
               
            }
            if (!result)
            {
                txtError.Text = "Please enter all values.";
                txtError.Visibility = Visibility.Visible;
                return false;
            }
            return result;
        }

        void GoForward(object sender, RoutedEventArgs e)
        {
            switch (tabControlMain.SelectedIndex)
            {
                case 0:
                    if (!Validate())
                    {
                        return;
                    }
                    tabControlMain.SelectedIndex = 1;
                    break;
                case 1:
                    // Without both a search URL in caseData and text in txtUser, the tab-1 error
                    // line is shown and the tab stays put.
                    if (string.IsNullOrEmpty(caseData.SearchURL) || string.IsNullOrEmpty(txtUser.Text))
                    {
                        txtError1.Visibility = Visibility.Visible;
                        return;
                    }
                    tabControlMain.SelectedIndex = 2;
                    break;
                case 2:
                    // The host receives the page's own caseData object, not a copy.
                    _Callback.Invoke(caseData);
                    break;
            }
        }

        void BrowsePath(object sender, RoutedEventArgs e)
        {
            // Cancelling leaves the text box and ResultsLocation unchanged.
            if (fbd.ShowDialog() != System.Windows.Forms.DialogResult.OK)
            {
                return;
            }
            // The chosen folder goes to both the text box that Validate checks and
            // caseData.ResultsLocation.
            txtPath.Text = caseData.ResultsLocation = fbd.SelectedPath;
        }

        void CheckAll(object sender, RoutedEventArgs e)
        {
            // Only ToggleSwitch children of spConfig follow the master switch. A null IsChecked is
            // copied as it is.
            foreach (var item in spConfig.Children)
            {
                if (item is MahApps.Metro.Controls.ToggleSwitch)
                {
                    (item as MahApps.Metro.Controls.ToggleSwitch).IsChecked = chkAll.IsChecked;
                }
            }
        }

        void CheckProfiles(object sender, RoutedEventArgs e)
        {
            chkProfileImages.IsChecked = chkProfileBasicInfo.IsChecked = chkProfile.IsChecked;
        }
        void CheckScreens(object sender, RoutedEventArgs e)
        {
            chkPublic.IsChecked = chkPrivate.IsChecked = chkScreens.IsChecked;
        }

        void CheckFriends(object sender, RoutedEventArgs e)
        {
            chkFriendName.IsChecked = chkFriendPhotos.IsChecked = chkFriendSpiderDiagram.IsChecked = chkFriends.IsChecked;
        }
    }
}
