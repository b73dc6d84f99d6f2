/*
 * Pins the DialogWindow hosting the preset setting page to exactly 698 by 580 when the page loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// プリセット設定画面
    /// </summary>
    public partial class PresetSettingDialog : Page
    {
        public PresetSettingDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 画面のロードイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // サイズ変更防止のため画面サイズを固定する
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // As well as disabling resizing, setting equal minimum and maximum bounds forces the
            // window to 698 wide and 580 high whatever size it opened with, because WPF clamps
            // Width and Height between those limits.
            window.ResizeMode = ResizeMode.NoResize;
            window.MinHeight = 580;
            window.MinWidth = 698;
            window.MaxHeight = 580;
            window.MaxWidth = 698;
        }
    }
}
