/*
 * Wraps one wave graph view model, created in General mode, and passes the page's shown
 * notification, measuring state and dropped file paths straight to it.
 */
using SampleProject.ViewModel.WaveGraphic;

namespace SampleProject.ViewModel.Pages
{
    /// <summary>
    /// 測定(波形グラフ)ページのViewModel
    /// </summary>
    public class MeasurementPageVm : PageVmBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MeasurementPageVm()
        {
            // The graph is built once and exposed read-only, so every forwarded call reaches the
            // same instance for the page's lifetime.
            this.WaveGraphVm = new WaveGraphVm(WaveGraphCoreVm.WaveGraphMode.General);
        }

        /// <summary>
        /// 波形グラフのViewModel
        /// </summary>
        public WaveGraphVm WaveGraphVm { get; }

        /// <summary>
        /// 測定中か
        /// </summary>
        public bool IsMeasuring => this.WaveGraphVm.IsMeasuring;

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public override void Shown()
        {
            this.WaveGraphVm.Shown();
        }

        /// <summary>
        /// ドロップされた測定ファイルを読み込む
        /// </summary>
        /// <param name="filePaths">ファイルパス</param>
        public void DropMesasurementFile(string[] filePaths)
        {
            this.WaveGraphVm.DropMesasurementFile(filePaths);
        }
    }
}
