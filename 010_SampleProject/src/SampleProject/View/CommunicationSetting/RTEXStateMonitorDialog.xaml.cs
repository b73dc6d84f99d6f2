/*
 * Code-behind for a page shown inside a window. When the page loads, it finds the hosting Window
 * and gives it a fixed starting size, which is also the smallest size allowed.
 */
using System.Windows;
using System.Windows.Controls;

using SolveRex.Utilities.Helpers;

namespace SampleProject.View.CommunicationSetting
{
    /// <summary>
    /// RTEXStateMonitorDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class RTEXStateMonitorDialog : Page
    {
        /// <summary>Constructor</summary>
        public RTEXStateMonitorDialog()
        {
            InitializeComponent();
        }

        /// <summary>ロード時のサイズ変更操作</summary>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {    // ダイアログを取得
            // Content fitting is switched off so the window keeps the explicit width and height
            // set below.
            Window window = TreeHelper.FindVisualParent<Window>(this);

            // コンテンツサイズフィット
            window.SizeToContent = SizeToContent.Manual;

            // ダイアログの推奨サイズ
            int width = 600;
            int height = 520;

            // サイズ設定
            window.Width = width;
            window.Height = height;
            // The minimums equal the starting size, so the user can enlarge the dialog but never
            // shrink it below 600 by 520.
            window.MinWidth = width;
            window.MinHeight = height;
        }
    }
}
