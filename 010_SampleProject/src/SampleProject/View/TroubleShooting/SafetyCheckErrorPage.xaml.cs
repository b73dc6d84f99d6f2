/*
 * Code-behind for the safety check error page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.TroubleShooting
{
    public partial class SafetyCheckErrorPage : Page
    {
        public SafetyCheckErrorPage()
        {
            InitializeComponent();
        }
    }
}
