/*
 * Stores per-channel display settings for a waveform file, each keyed by a ushort channel number:
 * line color, bold flag and visibility, plus a Smoothing value that starts at -1.
 */
using System.Collections.Generic;
using System.Windows.Media;

namespace SampleProject.Model.WaveGraphic
{
    /// <summary>
    /// グラフ表示情報
    /// </summary>
    public class WaveGraphFileViewState
    {
        /// <summary>
        /// Color
        /// </summary>
        public Dictionary<ushort, Color> Color { get; set; } = new Dictionary<ushort, Color>();

        /// <summary>
        /// 波形表示の太字情報
        /// </summary>
        public Dictionary<ushort, bool> BoldState { get; set; } = new Dictionary<ushort, bool>();

        /// <summary>
        /// 波形表示状態保存エリア
        /// </summary>
        public Dictionary<ushort, bool> ViewState { get; set; } = new Dictionary<ushort, bool>();

        public int Smoothing { get; set; } = -1;
    }
}
