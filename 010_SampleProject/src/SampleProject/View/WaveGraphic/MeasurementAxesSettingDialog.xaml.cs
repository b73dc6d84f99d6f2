/*
 * Sizes the hosting DialogWindow when the measurement axes page loads. The window keeps sizing its
 * width to its content, its height is left under manual control, and both dimensions have a floor
 * of 600.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 測定軸設定
    /// </summary>
    public partial class MeasurementAxesSettingDialog : Page
    {
        public MeasurementAxesSettingDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // ダイアログとして必要なサイズをセットする
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            window.SizeToContent = System.Windows.SizeToContent.Width;
            window.MinWidth = 600;
            window.MinHeight = 600;
        }
    }
}
