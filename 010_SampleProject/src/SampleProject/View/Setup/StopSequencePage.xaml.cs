/*
 * Code-behind for the stop sequence page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.Setup
{
    public partial class StopSequencePage : Page
    {
        public StopSequencePage()
        {
            InitializeComponent();
        }
    }
}
