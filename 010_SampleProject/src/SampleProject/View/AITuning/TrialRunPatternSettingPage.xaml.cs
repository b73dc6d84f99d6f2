/*
 * Code-behind for the pattern setting page. Whenever the stack panel's size changes, it recomputes
 * the shared left column width and pushes it to the page's view model.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.AITuning;

namespace SampleProject.View.AITuning
{
    /// <summary>
    /// TrialRunPatternSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class TrialRunPatternSettingPage : Page
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public TrialRunPatternSettingPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// グリッド列の幅を調整
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void StackPanel_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if(sender is StackPanel)
            {
                //縦スクロールバーの有無だけで幅が変わるのを防ぐ
                double width2 = (sender as StackPanel).ActualWidth - 2;
                ((TrialRunPatternSettingPageVm)DataContext).GridColWidthLeftCommon = new GridLength(width2 * 0.5, GridUnitType.Pixel);
            }
        }
    }
}
