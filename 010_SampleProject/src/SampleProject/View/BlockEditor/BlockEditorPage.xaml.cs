/*
 * Code-behind for a page that resizes its left column with the page: when a StackPanel reports a
 * size change, the handler sets the view model's left column width to half that panel's width.
 */
using System.Windows;
using System.Windows.Controls;

using SampleProject.ViewModel.BlockEditor;

namespace SampleProject.View.BlockEditor
{
    /// <summary>
    /// BlockEditorPage.xaml の相互作用ロジック
    /// </summary>
    public partial class BlockEditorPage : Page
    {
        ///<summary>コンストラクタ</summary>
        public BlockEditorPage()
        {
            InitializeComponent();
        }

        /// <summary>ページサイズ変更</summary>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            // Only a StackPanel sender is handled, and any other sender changes nothing.
            // DataContext must be a BlockEditorPageVm or the cast throws. Example: ActualWidth 802
            // gives 800, so the left column is 400 pixels.
            if (sender is StackPanel)
            {
                // ページの幅取得
                double width = ((StackPanel)sender).ActualWidth - 2;

                // ViewModelのクラス型へキャスト
                BlockEditorPageVm vm = (BlockEditorPageVm)DataContext;
                // 左側のウィンドウ幅を変更
                vm.GridColWidthLeft = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }
    }
}
