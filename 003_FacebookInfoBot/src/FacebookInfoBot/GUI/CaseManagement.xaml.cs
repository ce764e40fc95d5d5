/*
 * A navigation page that reports to its host through one callback. Going back sends -1, and going
 * forward sends the integer tag of the last radio button chosen. The static case properties have
 * private setters and are not assigned in this class.
 */
using System;
using System.Security.AccessControl;
using System.Windows;
using System.Windows.Controls;

namespace FacebookInfoBot.GUI
{
    /// <summary>
    /// Interaction logic for CaseManagement.xaml
    /// </summary>
    public partial class CaseManagement : Page
    {
        /// <summary>
        /// Stays 0 until SetType runs, so going forward with no choice made passes 0.
        /// </summary>
        private int typeSelection;
        private readonly Action<int> _Callback;
        public static string CaseNumber { get; private set; }
        public static bool LoadPersonalData { get; private set; }
        public static string EvidenceNumber { get; private set; }
        public static string UniqueDescription { get; private set; }
        public static string Examiner { get; private set; }
        public static string Notes { get; private set; }
        public static string ResultsLocation { get; private set; }
        public CaseManagement(Action<int> callback)
        {
            InitializeComponent();
            _Callback = callback;
        }
        void GoBack(object sender, RoutedEventArgs e)
        {
            _Callback.Invoke(-1);
        }
        void GoForward(object sender, RoutedEventArgs e)
        {
            _Callback.Invoke(typeSelection);
        }

        void SetType(object sender, RoutedEventArgs e)
        {
            var checkBox = sender as RadioButton;
            // A Tag of "2" gives 2. A Tag that is not numeric makes Convert.ToInt32 throw.
            typeSelection = Convert.ToInt32(checkBox.Tag);
        }
    }
}
