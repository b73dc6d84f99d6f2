/*
 * Code-behind for the drive recorder page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.DriveRecorder
{
    public partial class DriveRecorderPage : Page
    {
        public DriveRecorderPage()
        {
            InitializeComponent();
        }
    }
}
