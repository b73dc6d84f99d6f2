/*
 * Code-behind for a page inside a window. When it loads, it stops that window from shrinking below
 * 512×240.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.Help
{
    /// <summary>
    /// VersionInformationDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class VersionInformationDialog : Page
    {
        /// <summary>初期化処理</summary>
        public VersionInformationDialog()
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
            var dialog = TreeHelper.FindVisualParent<Window>(this);
            // Only minimums are set, so the window's own sizing settings still decide the starting
            // size.
            dialog.MinWidth = 512;
            dialog.MinHeight = 240;
        }
    }
}
