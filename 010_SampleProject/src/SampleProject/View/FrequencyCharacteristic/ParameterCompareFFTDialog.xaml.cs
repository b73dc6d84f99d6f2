/*
 * Code-behind for a page inside a DialogWindow. When it loads, it makes the dialog non-resizable
 * and sets a minimum size of 800×450.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// ParameterCompareFFTDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ParameterCompareFFTDialog : Page
    {
        /// <summary>初期化処理</summary>
        public ParameterCompareFFTDialog()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Pageロード時
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納するRoutedEventArgsオブジェクト</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // 親のウィンドウを取得する
            var dialog = TreeHelper.FindVisualParent<DialogWindow>(this);
            // NoResize stops the user from dragging the window, but the minimums below still apply
            // when the window lays itself out.
            dialog.ResizeMode = ResizeMode.NoResize;
            dialog.MinWidth = 800;
            dialog.MinHeight = 450;
        }
    }
}
