/*
 * On load, finds the enclosing DialogWindow, turns off content-based sizing and sets the height to
 * 600 with a 600 by 600 minimum; the width is not set here, so only MinWidth limits it.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.DriveRecorder
{
    /// <summary>
    /// DriveRecorderMeasurementConditionSettingDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class DriveRecorderMeasurementConditionSettingDialog
    {
        public DriveRecorderMeasurementConditionSettingDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var parent = TreeHelper.FindVisualParent<DialogWindow>(this);
            parent.SizeToContent = SizeToContent.Manual;
            parent.Height = 600;
            parent.MinWidth = 600;
            parent.MinHeight = 600;
        }
    }
}
