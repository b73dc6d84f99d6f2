/*
 * Code-behind for the connection error page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.TroubleShooting
{
    public partial class ConnectionErrorPage : Page
    {
        public ConnectionErrorPage()
        {
            InitializeComponent();
        }
    }
}
