/*
 * Locks the size of the window hosting the page that chooses what to do with a measurement
 * waveform file, once that page loads.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 測定波形ファイルを開くは動作選択画面
    /// </summary>
    public partial class MeasurementReadFileDialog : Page
    {
        /// <summary>
        /// constructor
        /// </summary>
        public MeasurementReadFileDialog()
        {
            InitializeComponent();
        }

        /// <summary>
        /// DialogWindowがロードされた時の動作
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void DialogWindow_Loaded(object sender, RoutedEventArgs e)
        {
            // The window is found by walking up the visual tree from this page, so it can only be
            // reached once the page sits inside it. Resizing is then disabled entirely.
            Window window = TreeHelper.FindVisualParent<Window>(this);
            window.ResizeMode = ResizeMode.NoResize;
        }

    }
}
