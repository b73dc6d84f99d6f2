/*
 * Sets the resize behaviour of the DialogWindow hosting the stabilization time page when the page
 * loads.
 */
using SolveRex.CustomControls;
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 整定時間
    /// </summary>
    public partial class SettingStabilizationTimeDialog : Page
    {
        public SettingStabilizationTimeDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // 社内審査指摘事項対応(89)
            // ダイアログとして必要なサイズをセットする
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // Resizing is disabled, and the minimums of 500 by 370 keep the window from opening
            // smaller. No width or height is set, so the window keeps its own size above those
            // floors.
            window.ResizeMode = System.Windows.ResizeMode.NoResize;
            window.MinWidth = 500;
            window.MinHeight = 370;
        }
    }
}
