/*
 * Sets the size behaviour of the DialogWindow hosting the parameter comparison page when the page
 * loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// パラメータ比較ダイアログ
    /// </summary>
    public partial class ParameterCompareDialog : Page
    {
        public ParameterCompareDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// ロードイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void Page_Loaded(object sender, System.Windows.RoutedEventArgs e)
        {
            // ダイアログとして必要なサイズをセットする
            DialogWindow window = TreeHelper.FindVisualParent<DialogWindow>(this);
            // With resizing disabled, the user cannot drag the window edges. The minimums of 800
            // by 450 still keep the window from opening smaller than that.
            window.ResizeMode = System.Windows.ResizeMode.NoResize;
            window.MinWidth = 800;
            window.MinHeight = 450;
        }
    }
}
