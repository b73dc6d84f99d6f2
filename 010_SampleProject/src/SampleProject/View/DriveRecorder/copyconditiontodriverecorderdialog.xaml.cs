/*
 * On load, finds the enclosing DialogWindow, turns off content-based sizing and fixes it at 650 by
 * 384, with the same figures as its minimum so it cannot be shrunk below its opening size.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.DriveRecorder
{
    /// <summary>
    /// CopyConditionToDriveRecorderDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class CopyConditionToDriveRecorderDialog
    {
        public CopyConditionToDriveRecorderDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var parent = TreeHelper.FindVisualParent<DialogWindow>(this);
            parent.SizeToContent = SizeToContent.Manual;
            parent.Height = 384;
            parent.Width = 650;
            parent.MinHeight = 384;
            parent.MinWidth = 650;

        }
    }
}
