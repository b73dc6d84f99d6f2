/*
 * Holds one snapshot of a servo driver's readings: scalar monitor values plus fixed-size arrays of
 * pin counts and of physical and logical I/O signals. The array lengths come from the constants at
 * the top, and every new instance allocates its own arrays through the property initializers. The
 * copy constructor builds an independent snapshot: scalars are assigned, and each array is filled
 * element by element into the new instance's arrays, so later changes to the source's arrays do
 * not reach the copy. IsStoState stores nothing itself and reads a fixed index of LogicalSignals,
 * and Device holds one instance as its State.
 */
using System;

namespace CyleVik.Models
{
    /// <summary>
    /// ドライバ状態クラス
    /// </summary>
    [Serializable]
    public class AmpState
    {
        /// <summary>
        /// Length of PinCounts. The copy constructor copies exactly this many entries, so a source
        /// whose PinCounts was replaced by a shorter array makes it throw IndexOutOfRangeException.
        /// </summary>
        public const int ReadTargetPins = 3;
        /// <summary>
        /// Length of X4PhysicalSignals, one flag per entry.
        /// </summary>
        public const int X4Pins = 50;
        /// <summary>
        /// Length of X3PhysicalSignals, one flag per entry.
        /// </summary>
        public const int X3Pins = 8;
        /// <summary>
        /// Length of LogicalSignals, which must stay above 62 because IsStoState reads index 62.
        /// </summary>
        public const int LogicalPins = 64;

        /// <summary>
        /// ピンの個数
        /// </summary>
        public int[] PinCounts { get; set; } = new int[ReadTargetPins];

        /// <summary>
        /// I/F情報 物理信号（X4）
        /// </summary>
        public bool[] X4PhysicalSignals { get; set; } = new bool[X4Pins];

        /// <summary>
        /// I/F情報 物理信号（X3）
        /// </summary>
        public bool[] X3PhysicalSignals { get; set; } = new bool[X3Pins];

        /// <summary>
        /// I/F情報 論理信号
        /// </summary>
        public bool[] LogicalSignals { get; set; } = new bool[LogicalPins];


        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AmpState()
        {
            
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="src">コピー元</param>
        public AmpState(AmpState src)
        {
            // Every scalar member is an int, so plain assignment gives the copy its own values
            // with nothing shared.
            ControlMode = src.ControlMode;
            Pin14Voltage = src.Pin14Voltage;
            Pin16Voltage = src.Pin16Voltage;
            Pin18Voltage = src.Pin18Voltage;
            PowerSupplyVoltage = src.PowerSupplyVoltage;
            Temperature = src.Temperature;
            CommandPulseSum = src.CommandPulseSum;
            EncoderFeedbackPulseSum = src.EncoderFeedbackPulseSum;
            EncoderDeviation = src.EncoderDeviation;
            EncoderSingleTurn = src.EncoderSingleTurn;
            EncoderMultiTurn = src.EncoderMultiTurn;
            EncoderStatus = src.EncoderStatus;
            ExternalScaleFeedbackPulseSum = src.ExternalScaleFeedbackPulseSum;
            ExternalScaleDeviation = src.ExternalScaleDeviation;
            ExternalScaleAbsolutePosition = src.ExternalScaleAbsolutePosition;
            ExternalScaleStatus = src.ExternalScaleStatus;
            PositionDeviation = src.PositionDeviation;
            RealSpeed = src.RealSpeed;
            Torque = src.Torque;
            LoadRate = src.LoadRate;
            RegenerationLoadRate = src.RegenerationLoadRate;
            AlarmNo = src.AlarmNo;
            ErrorStatusNo = src.ErrorStatusNo;
            AmpDeratingMonitor = src.AmpDeratingMonitor;
            PressureDirection = src.PressureDirection;
            PressureActual = src.PressureActual;
            PressureDeviation = src.PressureDeviation;

            // Loop bounds come from this instance's freshly allocated arrays, not from src, so the
            // copy always has the constant lengths. For example, if src.PinCounts had been
            // replaced by a 5-element array, only its first 3 entries are copied.
            for (int idx = 0; idx < PinCounts.Length; ++idx)
            {
                PinCounts[idx] = src.PinCounts[idx];
            }

            // Copies up to X4Pins (50) flags; a source array with fewer entries throws here.
            for (int idx = 0; idx < X4PhysicalSignals.Length; ++idx)
            {
                X4PhysicalSignals[idx] = src.X4PhysicalSignals[idx];
            }

            // Copies up to X3Pins (8) flags under the same length rule.
            for (int idx = 0; idx < X3PhysicalSignals.Length; ++idx)
            {
                X3PhysicalSignals[idx] = src.X3PhysicalSignals[idx];
            }

            // Copying LogicalSignals also carries IsStoState over, because that property is
            // derived from index 62 of this array.
            for (int idx = 0; idx < LogicalSignals.Length; ++idx)
            {
                LogicalSignals[idx] = src.LogicalSignals[idx];
            }
        }

        /// <summary>
        /// 制御モード
        /// </summary>
        public int ControlMode { get; set; } = default;

        /// <summary>
        /// Pin14相当 電圧
        /// </summary>
        public int Pin14Voltage { get; set; } = default;

        /// <summary>
        /// Pin16相当 電圧
        /// </summary>
        public int Pin16Voltage { get; set; } = default;

        /// <summary>
        /// Pin18相当 電圧
        /// </summary>
        public int Pin18Voltage { get; set; } = default;

        /// <summary>
        /// 主回路電圧
        /// </summary>
        public int PowerSupplyVoltage { get; set; } = default;

        /// <summary>
        /// 温度
        /// </summary>
        public int Temperature { get; set; } = default;

        /// <summary>
        /// 指令パルス位置
        /// </summary>
        public int CommandPulseSum { get; set; } = default;

        /// <summary>
        /// エンコーダポジションフィードバックパルス位置
        /// </summary>
        public int EncoderFeedbackPulseSum { get; set; } = default;

        /// <summary>
        /// エンコーダポジション偏差
        /// </summary>
        public int EncoderDeviation { get; set; } = default;

        /// <summary>
        /// エンコーダシングルターン位置
        /// </summary>
        public int EncoderSingleTurn { get; set; } = default;

        /// <summary>
        /// エンコーダマルチターン位置
        /// </summary>
        public int EncoderMultiTurn { get; set; } = default;

        /// <summary>
        /// エンコーダ状態
        /// </summary>
        public int EncoderStatus { get; set; } = default;

        /// <summary>
        /// 外部スケールポジションフィードバックパルス位置
        /// </summary>
        public int ExternalScaleFeedbackPulseSum { get; set; } = default;

        /// <summary>
        /// 外部スケールポジション偏差
        /// </summary>
        public int ExternalScaleDeviation { get; set; } = default;

        /// <summary>
        /// 外部スケール絶対位置
        /// </summary>
        public int ExternalScaleAbsolutePosition { get; set; } = default;

        /// <summary>
        /// 外部スケール状態                
        /// </summary>
        public int ExternalScaleStatus { get; set; } = default;

        /// <summary>
        /// 位置偏差（指令位置－エンコーダ位置）
        /// </summary>
        public int PositionDeviation { get; set; } = default;

        /// <summary>
        /// 実速度
        /// </summary>
        public int RealSpeed { get; set; } = default;

        /// <summary>
        /// トルク
        /// </summary>
        public int Torque { get; set; } = default;

        /// <summary>
        /// 負荷率
        /// </summary>
        public int LoadRate { get; set; } = default;

        /// <summary>
        /// 回生負荷率
        /// </summary>
        public int RegenerationLoadRate { get; set; } = default;

        /// <summary>
        /// アラームNo取得
        /// </summary>
        public int AlarmNo { get; set; } = default;

        /// <summary>
        /// エラーステータス
        /// </summary>
        public int ErrorStatusNo { get; set; } = default;

        /// <summary>
        /// ステータス(BB状態)
        /// </summary>
        public bool IsStoState => LogicalSignals[62];

        /// <summary>
        /// アンプ制限情報
        /// </summary>
        public int AmpDeratingMonitor { get; set; } = default;

        /// <summary>
        /// 圧力正負状態
        /// </summary>
        public int PressureDirection { get; set; } = default;

        /// <summary>
        /// 圧力値
        /// </summary>
        public int PressureActual { get; set; } = default;

        /// <summary>
        /// 圧力偏差値
        /// </summary>
        public int PressureDeviation { get; set; } = default;
    }
}
