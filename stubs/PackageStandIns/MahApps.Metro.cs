// Stand-in for MahApps.Metro, which the package registry does not serve: only the two controls
// that the pages use, as plain WPF controls under the XAML namespace that they declare.
using System.Windows.Controls;
using System.Windows.Markup;

[assembly: XmlnsDefinition("http://metro.mahapps.com/winfx/xaml/controls", "MahApps.Metro.Controls")]

namespace MahApps.Metro.Controls
{
    /// <summary>An on/off switch: a check box whose Header is its caption.</summary>
    public class ToggleSwitch : CheckBox
    {
        public object Header
        {
            get { return Content; }
            set { Content = value; }
        }
    }

    /// <summary>A busy indicator; the stand-in shows nothing.</summary>
    public class ProgressRing : Control
    {
    }
}
