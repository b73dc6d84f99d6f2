/*
 * Code-behind for the safety drive recorder page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.SafetySettings
{
    public partial class SafetyDriveRecorderPage : Page
    {
        public SafetyDriveRecorderPage()
        {
            InitializeComponent();
        }
    }
}
