using OxyPlot;
using System;
using System.Collections.Generic;
using System.Linq;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// The current-response wave measurement: the settings sent to the amplifier, the received
    /// samples (column 0 real current, column 1 command current), the frequency response that
    /// goes with them, and the colours they are drawn in.
    /// </summary>
    public class WaveGraphics
    {
        /// <summary>
        /// 計測状態. The host reads the real-current block while Waiting (which it also calls
        /// Over), then the command-current block while Requesting (Measured), then sets
        /// Compleated.
        /// </summary>
        public enum Status
        {
            Waiting,
            Requesting,
            Compleated,
            Measuring,
            Input_over_load_measurement,
            Error_Invalid_parameter,
            Over = Waiting,
            Measured = Requesting,
        }

        /// <summary>
        /// トリガ設定
        /// </summary>
        public class Trigger
        {
            public byte Target { get; set; }
            public byte Filter { get; set; }
            public int Level { get; set; }
            public byte Slope { get; set; }
            public byte Delay { get; set; }
        }

        /// <summary>1ブロック当たりのデータ数 × ブロック数</summary>
        public const int DataCount = 32 * 32;

        public Status NowStatus { get; set; } = Status.Waiting;
        public byte ErrorCode { get; set; }
        /// <summary>チャンネル0 (実電流)</summary>
        public byte Ch0 { get; set; } = 0x14;
        /// <summary>チャンネル1 (指令電流)</summary>
        public byte Ch1 { get; set; } = 0x15;
        /// <summary>サンプリング間隔 (最小サンプリング周期の倍数)</summary>
        public short SamplingTime { get; set; } = 1;
        public byte TriggerPosition { get; set; } = 10;
        public byte TriggerCombination { get; set; }
        public Trigger TriggerA { get; set; } = new Trigger();
        public Trigger TriggerB { get; set; } = new Trigger();
        public List<MeasurementData> MeasurementDataList { get; set; } = new List<MeasurementData>();

        /// <summary>周波数特性 (周波数[Hz], ゲイン[dB])</summary>
        public List<CurrentGraphPoint> GainList { get; set; } = new List<CurrentGraphPoint>();
        /// <summary>周波数特性 (周波数[Hz], 位相[deg])</summary>
        public List<CurrentGraphPoint> PhaseList { get; set; } = new List<CurrentGraphPoint>();

        /// <summary>グラフ番号 (未割り当ては -1)</summary>
        public int Index { get; set; } = -1;
        public OxyColor RealColor { get; set; } = OxyColors.Red;
        public OxyColor CommandColor { get; set; } = OxyColors.Blue;
        /// <summary>最小サンプリング周期 [ns]</summary>
        public double SamplingCycle { get; set; }
        public double SamplingCycleMsec { get { return this.SamplingCycle * this.SamplingTime / 1000000.0; } }
        public string OvershootValue { get; set; } = "-";

        /// <summary>
        /// Sets one column of the sample at the given address; an address not yet received is
        /// added.
        /// </summary>
        public void SetMeasurementValue(int address, int column, int value)
        {
            var data = this.MeasurementDataList.FirstOrDefault(d => d.Address == address);
            if (data == null)
            {
                data = new MeasurementData(address, 0);
                this.MeasurementDataList.Add(data);
            }
            data.Values[column] = value;
        }

        /// <summary>
        /// 計測開始前の初期化
        /// </summary>
        public void InitMeasurement()
        {
            this.MeasurementDataList.Clear();
            this.NowStatus = Status.Waiting;
            this.ErrorCode = 0;
            this.OvershootValue = "-";
        }

        /// <summary>
        /// 1チャンネル分の波形 (時間[ms], 値)
        /// </summary>
        public List<CurrentGraphPoint> GetWave(int column)
        {
            return this.MeasurementDataList.OrderBy(d => d.Address)
                .Select(d => new CurrentGraphPoint((d.Address - 1) * this.SamplingCycleMsec, d.Values[column])).ToList();
        }

        /// <summary>
        /// Overshoot of the real current over the final command value, in percent; "-" when the
        /// command never leaves zero.
        /// </summary>
        public string CalcOvershoot()
        {
            var command = this.GetWave(1);
            var real = this.GetWave(0);
            double target = command.Count == 0 ? 0 : command[command.Count - 1].Value;
            if (target == 0 || real.Count == 0)
            {
                this.OvershootValue = "-";
            }
            else
            {
                double peak = target > 0 ? real.Max(p => p.Value) : real.Min(p => p.Value);
                this.OvershootValue = Math.Max(0, (peak - target) / target * 100).ToString("F1");
            }
            return this.OvershootValue;
        }
    }
}
