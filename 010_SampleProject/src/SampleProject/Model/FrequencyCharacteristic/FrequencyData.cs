using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Media;
using SampleProject.Model.WaveGraphic;

namespace SampleProject.Model.FrequencyCharacteristic
{
    /// <summary>
    /// 周波数特性の測定データ（時刻歴の入出力波形、周波数・ゲイン・位相、共振点、測定条件）
    /// </summary>
    public class FrequencyData : WaveGraphicData
    {
        /// <summary>時刻歴波形の点数（周波数の点数はその半分）</summary>
        public const int MaxMeasureNumber = 4096;

        /// <summary>A6の入出力波形の換算に使うパラメータ（エンコーダ分解能、インダクタンス分解能、モータインダクタンス、単位系）</summary>
        public static readonly int[] A6BufferParamIds = { 9005000, 20040000, 20041000, 9000000 };

        /// <summary>アンプとモータの品番・シリアル番号を指定して作る</summary>
        public FrequencyData(DataType type, int index, string ampOrFileName, DateTime time, string ampProductId, string motorProductId, string ampSerialNo, string motorSerialNo, int sequenceNo)
            : base(type, index, ampOrFileName, time, 0, ampProductId, sequenceNo)
        {
            this.MotorProductId = motorProductId;
            this.AmpSerialNo = ampSerialNo;
            this.MotorSetialNo = motorSerialNo;
        }

        /// <summary>アンプの品番とシリアル番号だけで作る</summary>
        public FrequencyData(DataType type, int index, string ampOrFileName, DateTime time, string ampProductId, string ampSerialNo)
            : this(type, index, ampOrFileName, time, ampProductId, string.Empty, ampSerialNo, string.Empty, 0)
        {
        }

        /// <summary>時刻歴の入出力波形を指定して作る</summary>
        public FrequencyData(DataType type, int index, string ampOrFileName, DateTime time, string ampProductId, string motorProductId,
            double[] inputData, double[] outputData1, double[] outputData2, double[] outputData3, string ampSerialNo, string motorSerialNo, int sequenceNo)
            : this(type, index, ampOrFileName, time, ampProductId, motorProductId, ampSerialNo, motorSerialNo, sequenceNo)
        {
            this.InputDataList = inputData?.Select(v => (int)v).ToList() ?? new List<int>();
            this.OutputData1List = outputData1?.Select(v => (int)v).ToList() ?? new List<int>();
            this.OutputData2List = outputData2?.Select(v => (int)v).ToList() ?? new List<int>();
            this.OutputData3List = outputData3?.Select(v => (int)v).ToList() ?? new List<int>();
        }

        /// <summary>モータの品番</summary>
        public string MotorProductId { get; set; }
        /// <summary>アンプのシリアル番号</summary>
        public string AmpSerialNo { get; set; }
        /// <summary>モータのシリアル番号</summary>
        public string MotorSetialNo { get; set; }

        /// <summary>測定条件</summary>
        public FrequencyParameter FrequencyParameter { get; set; }

        /// <summary>入力の時刻歴波形</summary>
        public List<int> InputDataList { get; set; } = new List<int>();
        /// <summary>出力1の時刻歴波形</summary>
        public List<int> OutputData1List { get; set; } = new List<int>();
        /// <summary>出力2の時刻歴波形</summary>
        public List<int> OutputData2List { get; set; } = new List<int>();
        /// <summary>出力3の時刻歴波形</summary>
        public List<int> OutputData3List { get; set; } = new List<int>();

        /// <summary>周波数</summary>
        public List<double> FreqList { get; set; } = new List<double>();
        /// <summary>ゲイン</summary>
        public List<double> Gain1List { get; set; } = new List<double>();
        /// <summary>位相</summary>
        public List<double> Phase1List { get; set; } = new List<double>();

        /// <summary>周波数ごとの測定値（A6：ファイルとグラフに使う）</summary>
        public List<MeasurementData> Datas { get; set; } = new List<MeasurementData>();
        /// <summary>アンプのバッファから読んだ測定値</summary>
        public List<short> ResultDatas { get; set; } = new List<short>();
        /// <summary>安定余裕</summary>
        public StabilityMarginData StabilityMargin { get; set; }
        /// <summary>共振点と反共振点</summary>
        public List<ResonanceData> ResonanceDatas { get; set; } = new List<ResonanceData>();

        /// <summary>出力信号1を手動で選んだか</summary>
        public bool IsManualOutputSignal1 { get; set; }
        /// <summary>線の色</summary>
        public Color LineColor { get; set; } = Colors.Blue;
        /// <summary>線を太く表示するか</summary>
        public bool IsBold { get; set; }
        /// <summary>カーソル1の周波数</summary>
        public double Cursol1Frequency { get; set; }

        /// <summary>
        /// 周波数ごとの測定値
        /// </summary>
        public class MeasurementData
        {
            public MeasurementData(double frequency, double gain, double phase)
            {
                this.Frequency = frequency;
                this.Gain = gain;
                this.Phase = phase;
            }

            public double Frequency { get; }
            public double Gain { get; }
            public double Phase { get; }
        }

        /// <summary>
        /// 安定余裕（アンプが返す値の並び）
        /// </summary>
        public class StabilityMarginData
        {
            public StabilityMarginData(IEnumerable<double> values)
            {
                this.Values = values?.ToList() ?? new List<double>();
            }

            public List<double> Values { get; }
        }

        /// <summary>
        /// 共振点と反共振点の組
        /// </summary>
        public class ResonanceData
        {
            public ResonanceData(int no, MeasurementData resonance, MeasurementData antiResonance)
            {
                this.No = no;
                this.Resonance = resonance;
                this.AntiResonance = antiResonance;
            }

            public int No { get; }
            public MeasurementData Resonance { get; }
            public MeasurementData AntiResonance { get; }
        }
    }
}
