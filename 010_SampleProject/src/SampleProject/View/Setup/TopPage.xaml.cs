/*
 * Code-behind for the setup top page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.Setup
{
    public partial class TopPage : Page
    {
        public TopPage()
        {
            InitializeComponent();
        }
    }
}
