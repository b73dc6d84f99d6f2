/*
 * Code-behind for a WPF page hosted in a dialog window. When the page loads, it sizes the
 * enclosing window and centers it on screen. Each time the frame navigates, it drops the journal
 * entry for the page just left. When Escape is pressed while the view model's current page is the
 * pattern setting page, it sets that page's servo flag to false.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Navigation;
using SampleProject.ViewModel.AITuning;
using SampleProject.Utility;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.AITuning
{
    /// <summary>
    /// TrialRunPatternDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class TrialRunPatternDialog : Page
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public TrialRunPatternDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ローダー
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            Window parentWindow = TreeHelper.FindVisualParent<Window>(this);
            // The enclosing DialogWindow's MaxHeight picks one of two height presets: for example,
            // a MaxHeight of 900 gives 780, and 1000 gives 940.
            double maxH = TreeHelper.FindVisualParent<DialogWindow>(this).MaxHeight;
            parentWindow.MinWidth = 1240;
            parentWindow.MinHeight = maxH < 940 ? 780 : 940;
            // Sizing is set to manual so that the window keeps the fixed width and height given
            // below rather than fitting its content.
            parentWindow.SizeToContent = System.Windows.SizeToContent.Manual;
            parentWindow.Width = 1310;
            parentWindow.Height = maxH < 940 ? 780 : 940;
            // Centering runs after the final size is set, so the position is computed from the new
            // dimensions.
            WindowHelper.SetWindowPositionScreenCenter(parentWindow);
        }

        /// <summary>
        /// 画面遷移イベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void PatternFrame_Navigated(object sender, NavigationEventArgs e)
        {
            Frame targetFrame = sender as Frame;
            if (targetFrame != null)
            {
                // Removing the previous entry keeps the back history empty, so the frame cannot
                // navigate back to an earlier page.
                targetFrame.NavigationService.RemoveBackEntry();
            }
        }

        /// <summary>
        /// ページキーダウンイベント
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void Page_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key == Key.Escape)
            {
                var vm = this.DataContext as TrialRunPatternDialogVm;

                if (vm != null)
                {
                    var currentPage = vm.CurrentPageVm as TrialRunPatternSettingPageVm;
                    if (currentPage != null)
                    {
                        // Escape is consumed only while the setting page is active; on other pages
                        // it passes through unchanged.
                        e.Handled = true;
                        currentPage.IsServoOn = false; //サーボOFF
                    }
                }
            }
        }
    }
}
