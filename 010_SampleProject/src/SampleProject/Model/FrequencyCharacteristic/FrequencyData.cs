/*
 * Holds one frequency-characteristic measurement: amplifier and motor identity, the raw
 * time-series waves as int lists, and the frequency, gain and phase lists derived from them.
 * BuildA6IOBuffer needs ResultDatas filled and its scaling factors passed in, such as those from
 * the static Calc methods. It splits the buffer into input and output waves and, only when Datas
 * is still empty, runs the FFT steps to fill Datas. FreqList, Gain1List and Phase1List are then
 * copied from Datas, so Datas is the list they follow.
 */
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
            // A null array becomes an empty list, and each value is cut toward zero by the int
            // cast, so 2.7 becomes 2 and -2.7 becomes -2.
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
        /// A6：アンプから読むときのトルク→回転数換算率。
        /// 呼び出し元（A6ServoAmp.GetTotalFftData、FcdFileIO の A6 レイアウト読込）はエンコーダ分解能(0x90 05)と
        /// 0x20 40/41 を渡すが、それらから入力の尺度を決める式はどの呼び出し元にも無いため、入力は換算せずに使う(1)。
        /// </summary>
        public static double CalcA6TorqueToRpmCoefficient(bool isLinear, long encoderResolution, long inductanceResolution, long inductance)
        {
            return 1.0;
        }

        /// <summary>
        /// A6：FFTファイル(.fcd)のトルク→回転数換算率。
        /// 呼び出し元（FcdFileIO）は Pr0.04、Pr1.01、Pr16.12 を渡す。メインプログラムの FFT 画面(FrmFft の ExecFFT)は
        /// 同じ3つのパラメータでトルク指令の振幅・オフセットを 10000000 / (0.657973626 × Pr1.01 × (100 + Pr0.04) × Pr16.12) 倍し、
        /// Pr16.12 が 0 以下なら 20 を使う。.fcd5 は3つとも 0 を渡す（使わない）ので、そのときは換算しない(1)。
        /// </summary>
        public static double CalcA6FileTorqueToRpmCoefficient(double inertiaRatio, long torqueSetting, long kt)
        {
            // Example: inertiaRatio 100, torqueSetting 1, kt 0 gives ktValue 20 and divisor
            // 0.657973626 × 1 × 200 × 20 ≈ 2631.89, so the factor is about 3799.5.
            double ktValue = kt <= 0 ? 20 : kt;
            double divisor = 0.657973626 * torqueSetting * (100 + inertiaRatio) * ktValue;
            // The divisor is zero when torqueSetting is 0 or inertiaRatio is -100, and the method
            // then returns 1 instead of dividing.
            return divisor == 0 ? 1.0 : 10000000 / divisor;
        }

        /// <summary>
        /// A6：出力の単位変換係数。
        /// 呼び出し元はファイル読込で (true, false, 0)、アンプからの読込で (false, 直動か, 単位系選択 0x90) を渡す。
        /// メインプログラムの FFT 画面は出力を換算せずにゲイン・位相を求めるため、係数は 1 とする。
        /// </summary>
        public static double CalcA6UnitConvertCoefficient(bool isFile, bool isLinear, long unitSetting)
        {
            return 1.0;
        }

        /// <summary>
        /// A6：バッファから読んだ測定値(ResultDatas)を入出力波形に分け、周波数・ゲイン・位相を求める。
        /// 各値のビット0が入力の向き（0:オフセット－振幅、1:オフセット＋振幅）、残りのビットが出力（FFT2.FFT_BunRi と同じ）。
        /// 速度閉ループ(測定モード0)以外はトルク指令なので、振幅とオフセットに torqueToRpmCoefficient を掛ける（メインプログラムの ExecFFT と同じ）。
        /// 周波数は 1 / (A6ServoAmp.FrequencySpan × (サンプリングレート番号 + 1) × 点数) 刻み。
        /// ファイルから周波数ごとの測定値(Datas)を読んであればそれを使い、無ければここで求めた値を入れる(0.1Hz 未満は除く)。
        /// </summary>
        public void BuildA6IOBuffer(FrequencyParameter parameter, double torqueToRpmCoefficient, double unitConvertCoefficient, int samplingRate)
        {
            // With fewer than two buffered values the method returns at once, leaving the wave
            // lists, Datas and the three derived lists as they were.
            short n = (short)this.ResultDatas.Count;
            if (n < 2)
            {
                return;
            }

            // Example: mode 1 with amplitude 100, offset 10 and coefficient 0.5 passes 50 and 5 to
            // the splitter; mode 0 passes 100 and 10 unchanged.
            double scale = parameter.MeasurementMode == 0 ? 1.0 : torqueToRpmCoefficient;
            var input = new double[n];
            var output = new double[n];
            FFT2.FFT_Methods.FFT_BunRi(input, output, this.ResultDatas.ToArray(), parameter.Amplitude * scale, parameter.Offset * scale, n);
            this.InputDataList = input.Select(v => (int)v).ToList();
            // The output coefficient is applied before truncating to int, while the input wave is
            // stored without any coefficient.
            this.OutputData1List = output.Select(v => (int)(v * unitConvertCoefficient)).ToList();

            // Datas is filled only when empty, so a second call on the same object keeps the first
            // call's per-frequency values and only refreshes the wave lists.
            if (this.Datas.Count == 0)
            {
                var ix = new double[n];
                var iy = new double[n];
                var ox = new double[n];
                var oy = new double[n];
                var gain = new double[n];
                var phase = new double[n];
                FFT2.FFT_Methods.FFT_EnZan(ix, iy, input, n);
                // Both transforms use the unrounded double waves, not the truncated int lists
                // stored above, so gain and phase are free of that rounding.
                FFT2.FFT_Methods.FFT_EnZan(ox, oy, output.Select(v => v * unitConvertCoefficient).ToArray(), n);
                FFT2.FFT_Methods.FFT_ShinPuku(gain, ix, iy, ox, oy, 1, n);
                FFT2.FFT_Methods.FFT_ISou(phase, ix, iy, ox, oy, 1, n);
                // Example: with samplingRate 0 and n 4096 the step is 1 / (FrequencySpan × 4096);
                // each increase of the rate number divides the step further.
                double step = 1.0 / (Device.A6ServoAmp.FrequencySpan * (samplingRate + 1) * n);
                for (int i = 0; i < n / 2; i++)
                {
                    // Index 0 (0 Hz) is always skipped; with a step of 0.04 Hz, indices 1 and 2
                    // (0.04 and 0.08) are also skipped and index 3 at 0.12 Hz is the first kept.
                    // The negated test keeps a point at exactly 0.1 Hz.
                    if (!(i * step < 0.1))
                    {
                        this.Datas.Add(new MeasurementData(i * step, gain[i], phase[i]));
                    }
                }
            }

            // These three lists are rebuilt from Datas on each call that gets past the count
            // check, replacing earlier contents, so index i of each refers to the same point.
            this.FreqList = this.Datas.Select(d => d.Frequency).ToList();
            this.Gain1List = this.Datas.Select(d => d.Gain).ToList();
            this.Phase1List = this.Datas.Select(d => d.Phase).ToList();
        }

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

            /// <summary>
            /// Get-only, so a point never changes after it is added to Datas.
            /// </summary>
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
                // A null sequence becomes an empty list, and ToList copies the values, so later
                // changes to the source do not reach Values.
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
