/*
 * Adds to an OxyPlot linear axis a pan in whole major-tick steps that keeps a running total of the
 * shift, so PanReset can undo only the pan and leave any zoom in place.
 */
using OxyPlot.Axes;

namespace SampleProject.ViewModel.WaveGraphic
{
    /// <summary>
    /// 1つのグラフに複数並べる数値軸。目盛単位の縦パンと、そのパンだけを戻す機能を持つ
    /// </summary>
    public class MultiLinearAxis : LinearAxis
    {
        /// <summary>Pan(int)で動かした量(データ単位)</summary>
        private double panOffset;

        /// <summary>
        /// 目盛1つ分ずつ表示範囲をずらす
        /// </summary>
        /// <param name="step">ずらす目盛の数(正で表示範囲が上がる)</param>
        public void Pan(int step)
        {
            // For example, with a major step of 0.5, Pan(2) raises both bounds by 1 and adds 1 to
            // panOffset.
            double delta = step * ActualMajorStep;
            panOffset += delta;
            Zoom(ActualMinimum + delta, ActualMaximum + delta);
        }

        /// <summary>
        /// Pan(int)でずらした分だけ戻す(ズームはそのまま)
        /// </summary>
        public void PanReset()
        {
            if (panOffset == 0)
            {
                return;
            }

            // Subtracts the summed offset from the current bounds, so any zoom applied in between
            // is kept.
            Zoom(ActualMinimum - panOffset, ActualMaximum - panOffset);
            panOffset = 0;
        }

        /// <summary>
        /// ズーム・パンを戻した(変えた)ことを軸変更イベントで知らせる
        /// </summary>
        public void ZoomPanResetEventFire()
        {
            panOffset = 0;
            OnAxisChanged(new AxisChangedEventArgs(AxisChangeTypes.Reset, 0, 0));
        }
    }
}
