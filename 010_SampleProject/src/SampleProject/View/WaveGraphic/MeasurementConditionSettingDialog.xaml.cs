/*
 * Sizes the DialogWindow that hosts the measurement condition page once the page loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// MeasurementConditionSettingDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class MeasurementConditionSettingDialog : Page
    {
        public MeasurementConditionSettingDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 画面初期化
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // ダイアログとして必要なサイズをセットする
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // Content sizing is turned off so that the fixed height of 600 applies. No width is
            // set, so the window keeps its current width, but it can be no narrower than 600 and
            // no shorter than 600.
            window.SizeToContent = System.Windows.SizeToContent.Manual;
            window.Height = 600;
            window.MinWidth = 600;
            window.MinHeight = 600;
        }

    }
}
