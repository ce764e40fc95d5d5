namespace FacebookInfoBot.GUI
{
    using System;
    using System.Diagnostics;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Navigation;

    /// <summary>
    /// User control for main menu
    /// </summary>
    public partial class FBInfoPage : Page, IDisposable
    {
        /// <summary>
        /// Not read or written anywhere in this class.
        /// </summary>
        private int next;

        private readonly Action _Callback;

        /// <summary>
        /// Gets a value indicating whether this 
        /// <see cref="FacebookInfoBot.GUI.FBInfoPage"/> is success.
        /// </summary>
        /// <value><c>true</c> if success; otherwise, <c>false</c>.</value>
        public bool Success { get; private set; }

        /// <summary>
        /// Initializes a new instance of the
        /// <see cref="FacebookInfoBot.GUI.FBInfoPage"/> class.
        /// </summary>
        /// <param name="callback">Callback.</param>
        public FBInfoPage(Action callback)
        {
            InitializeComponent();
            _Callback = callback;
        }

        public void Dispose()
        {
            Dispose(true);
            // The finalizer has nothing left to do after an explicit Dispose, so it is suppressed.
            GC.SuppressFinalize(this);
        }

        // Dispose(bool disposing) executes in two distinct scenarios.
        // If disposing equals true, the method has been called directly
        // or indirectly by a user's code. Managed and unmanaged resources
        // can be disposed.
        // If disposing equals false, the method has been called by the
        // runtime from inside the finalizer and you should not reference
        // other objects. Only unmanaged resources can be disposed.
        protected virtual void Dispose(bool disposing)
        {
        }

        /// <summary>
        /// Runs only if Dispose was never called; it passes false so only unmanaged state would be
        /// touched.
        /// </summary>
        ~FBInfoPage()
        {
            Dispose(false);
        }

        void SetNext(object sender, RoutedEventArgs e)
        {
            _Callback.Invoke();
        }

        private void StartURL(object sender, RequestNavigateEventArgs e)
        {
            try
            {
                // Hands the link to the shell, which opens it in the default browser. Marking it
                // handled keeps the Page from navigating to the URL itself.
                Process.Start(new ProcessStartInfo(e.Uri.OriginalString));
                e.Handled = true;
            }
            catch (Exception)
            {

            }
        }
    }
}
