/*
 * Code-behind for a page inside a window. When it loads, it opens that window at 760×700 and
 * allows the user to shrink it down to 400×500.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// MeasurementFFTGraphSelectDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class MeasurementFFTGraphSelectDialog : Page
    {
        /// <summary>初期化処理</summary>
        public MeasurementFFTGraphSelectDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Loadedイベント
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータ</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // 親のウィンドウを取得する
            var dialog = TreeHelper.FindVisualParent<Window>(this);  //親のウィンドウを検索する
            // Manual sizing is set first; otherwise SizeToContent would replace the Width and
            // Height that follow with the content's size.
            dialog.SizeToContent = SizeToContent.Manual;
            dialog.Width = 760;
            dialog.Height = 700;
            // The minimums are smaller than the starting size, so the user can shrink the window
            // from 760×700 down to 400×500.
            dialog.MinWidth = 400;
            dialog.MinHeight = 500;
        }
    }
}
