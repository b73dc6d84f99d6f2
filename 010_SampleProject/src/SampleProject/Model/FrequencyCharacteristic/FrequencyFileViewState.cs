/*
 * Plain settable view state saved with a frequency file; a new instance starts with a blue line,
 * normal thickness, no cursor shown and smoothing 1.
 */
using System.Windows.Media;

namespace SampleProject.Model.FrequencyCharacteristic
{
    /// <summary>
    /// 周波数特性ファイルに保存したグラフの表示状態（線の色・太さ、カーソル、スムージング）
    /// </summary>
    public class FrequencyFileViewState
    {
        public Color Color { get; set; } = Colors.Blue;
        public bool IsBold { get; set; }
        public double CursorValue { get; set; }
        public bool IsViewCursor { get; set; }
        public int Smoothing { get; set; } = 1;
    }
}
