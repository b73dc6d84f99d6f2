/*
 * Passes the paths of files dropped onto the graph tab control to the view model. That view model
 * is read from DataContext on every access, which requires DataContext to be a WaveGraphVm. The
 * drop is ignored while a measurement is running, when the drag carries no file list, or when that
 * list is empty. The checks run in that order, so the running-measurement check happens before the
 * drag data is even inspected.
 */
using SampleProject.ViewModel.WaveGraphic;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// 波形グラフコントロール
    /// </summary>
    public partial class WaveGraph : Page
    {
        /// <summary>
        /// DataContextにセットしているViewModelのプロパティ
        /// </summary>
        private WaveGraphVm _viewModel => (WaveGraphVm)this.DataContext;

        /// <summary>
        /// constructor
        /// </summary>
        public WaveGraph()
        {
            InitializeComponent();
        }

        /// <summary>
        /// グラフをドロップした時のイベント
        /// </summary>
        /// <param name="sender">送信元オブジェクト</param>
        /// <param name="e">イベント情報</param>
        private void GraphTabControl_PreviewDrop(object sender, DragEventArgs e)
        {
            // 測定中はファイルの読込みを不可とする
            if (_viewModel.IsMeasuring)
            {
                return;
            }

            // ドラッグしているファイル一覧を取得
            if (!e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                // Drags that carry something other than files, such as text, have no FileDrop
                // format and stop here.
                return;
            }

            // ファイルが無い場合は何もしない
            var paths = (string[])e.Data.GetData(DataFormats.FileDrop);
            // FileDrop data is an array of path strings. When the array has zero entries there is
            // nothing to hand to the view model.
            if (paths.Length == 0)
            {
                return;
            }

            // 波形ファイル以外をドロップした場合はいったん無視としている(未サポート)
            _viewModel.DropMesasurementFile(paths);
        }
    }
}
