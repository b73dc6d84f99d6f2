using System.Linq;
using CyleVik.Models;

namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// モニタファイルと一時ファイルの書式の定数
    /// </summary>
    public static class WelvarexFileIO
    {
        /// <summary>
        /// 加圧の列がない版のファイルの値の列（モニタ変数番号：制御モード、電源電圧～エラーステータス番号）
        /// </summary>
        public static readonly int[] NonPressureVersionCommand2FVars = new[] { 0 }.Concat(Enumerable.Range(4, 19)).ToArray();

        /// <summary>
        /// 保存する値の列（加圧なしの列に、ディレーティングと加圧の方向・実績・偏差を加えたもの）
        /// </summary>
        public static readonly int[] SaveCommand2FVars = NonPressureVersionCommand2FVars.Concat(new[] { 42, 43, 44, 45 }).ToArray();

        /// <summary>
        /// 一時ファイルの1レコードのバイト数（MonFileIO.WriteTempFile の書く順：時刻と状態の整数28個、
        /// ピンのエッジ回数、X4・X3の物理信号、論理・拡張論理・物理の入出力信号）
        /// </summary>
        public static readonly int TemporaryRecordSize =
            28 * sizeof(int)
            + AmpState.ReadTargetPins * sizeof(int)
            + AmpState.X4Pins + AmpState.X3Pins
            + ExtendLogicalSignals.LogicalInputSignals + ExtendLogicalSignals.LogicalOutputSignals
            + ExtendLogicalSignals.ExtendedLogicalInputSignals + ExtendLogicalSignals.ExtendedLogicalOutputSignals
            + ExtendLogicalSignals.ExtendedPhysicalInputSignals + ExtendLogicalSignals.ExtendedPhysicalOutputSignals;
    }
}
