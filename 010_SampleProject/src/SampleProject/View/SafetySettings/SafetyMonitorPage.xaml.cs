/*
 * Code-behind for the safety monitor page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.SafetySettings
{
    public partial class SafetyMonitorPage : Page
    {
        public SafetyMonitorPage()
        {
            InitializeComponent();
        }
    }
}
