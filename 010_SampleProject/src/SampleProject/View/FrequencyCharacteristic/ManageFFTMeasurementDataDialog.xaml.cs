/*
 * Code-behind for a page hosted in a DialogWindow. When it loads, it finds the host window, turns
 * off automatic sizing and sets a minimum size of 600×480. Each checkbox click asks the
 * ManageFFTMeasurementDataDialogVm in DataContext to work out again whether deletion is allowed.
 */
using SolveRex.Utilities.Helpers;
using SampleProject.ViewModel.FrequencyCharacteristic;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// ManageFFTMeasurementDataDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class ManageFFTMeasurementDataDialog : Page
    {
        /// <summary>初期化処理</summary>
        public ManageFFTMeasurementDataDialog()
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
            // With Manual sizing, the window keeps its size when the page content changes, and the
            // user can resize it.
            dialog.SizeToContent = SizeToContent.Manual;
            // The window cannot be made smaller than 600 wide by 480 high.
            dialog.MinHeight = 480;
            dialog.MinWidth = 600;
        }

        /// <summary>
        /// チェックボックスクリック時
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納するRoutedEventArgsオブジェクト</param>
        private void CheckBox_Click(object sender, RoutedEventArgs e)
        {
            // インスタンス取得
            (this.DataContext as ManageFFTMeasurementDataDialogVm)?.UpdateEnableDelete();
        }
    }
}
