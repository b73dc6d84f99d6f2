/*
 * Code-behind for a page inside a DialogWindow. When it loads, it switches the dialog to manual
 * sizing and uses the same 900×600 as both the starting size and the minimum size.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.FrequencyCharacteristic
{
    /// <summary>
    /// SaveFFTFileDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SaveFFTFileDialog : Page
    {
        /// <summary>初期化処理</summary>
        public SaveFFTFileDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Loadedイベント
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する RoutedEventArgs オブジェクト</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var dialog = TreeHelper.FindVisualParent<DialogWindow>(this);
            dialog.SizeToContent = SizeToContent.Manual;
            // The same constants set both the size and the minimum, so the window opens at 900×600
            // and can grow but never shrink below that.
            const int width = 900;
            const int height = 600;
            dialog.Width = width;
            dialog.Height = height;
            dialog.MinWidth = width;
            dialog.MinHeight = height;
        }
    }
}
