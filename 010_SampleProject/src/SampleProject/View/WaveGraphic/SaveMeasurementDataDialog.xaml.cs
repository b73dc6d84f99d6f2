/*
 * Gives the DialogWindow hosting the measurement data save page a fixed opening size once the page
 * loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 測定データ保存画面
    /// </summary>
    public partial class SaveMeasurementDataDialog : Page
    {
        /// <summary>
        /// constructor
        /// </summary>
        public SaveMeasurementDataDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // ダイアログとして必要なサイズをセットする
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // Manual sizing lets the explicit 900 by 600 take effect instead of a size taken from
            // the content.
            window.SizeToContent = System.Windows.SizeToContent.Manual;

            // ★ここのサイズは決定サイズをいれておいてよい
            var width = 900;
            var height = 600;
            window.Width = width;
            window.Height = height;
            // The same values are reused as minimums, so the user can enlarge the window but never
            // shrink it below its opening size.
            window.MinWidth = width;
            window.MinHeight = height;
        }
    }
}
