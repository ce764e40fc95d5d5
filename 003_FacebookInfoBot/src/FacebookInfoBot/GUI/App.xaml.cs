using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;

namespace FacebookInfoBot.GUI
{
    public class App: Application
    {
        #region Methods

        [System.Diagnostics.DebuggerNonUserCode()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public void InitializeComponent()
        {
            #pragma warning disable 1591
            this.StartupUri = new System.Uri("MainWindow.xaml", System.UriKind.Relative);
            #pragma warning restore 1591
        }

        [System.STAThreadAttribute()]
        [System.Diagnostics.DebuggerNonUserCode()]
        [System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")]
        public static void Main()
        {
            var app = new App();
            app.InitializeComponent();
            app.Run();
        }
        #endregion
    }
}
