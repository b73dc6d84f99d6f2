/*
 * Code-behind for a WPF page that, once loaded, sets the hosting Window's minimum size to 900×630.
 * When a StackPanel resizes, it writes half of that panel's width into the view model's
 * GridColWidthLeft, so DataContext must be a BlockPatternSettingDialogVm.
 */
using SolveRex.Utilities.Helpers;
using SampleProject.ViewModel.BlockPatternSetting;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.BlockPatternSetting
{
    /// <summary>
    /// Interaction logic for BlockPatternSettingDialog.xaml
    /// </summary>
    public partial class BlockPatternSettingDialog : Page
    {
        public BlockPatternSettingDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ウィンドウサイズの指定
        /// </summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var window = TreeHelper.FindVisualParent<Window>(this);
            // Without a Window ancestor there is nothing to size, so the handler stops.
            if (window == null) return;
            window.MinWidth = 900.0;
            window.MinHeight = 630.0;
        }

        /// <summary>
        /// 指令パルス方形波タブページ用
        /// </summary>
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is System.Windows.Controls.StackPanel)
            {
                // For ActualWidth 602 the width becomes 600, so the left column is set to 300
                // pixels.
                var width = (sender as System.Windows.Controls.StackPanel).ActualWidth - 2;
                ((BlockPatternSettingDialogVm)this.DataContext).GridColWidthLeft = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }
    }
}
