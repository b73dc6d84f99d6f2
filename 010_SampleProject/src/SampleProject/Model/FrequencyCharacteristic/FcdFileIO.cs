/*
 * Reads and writes frequency-characteristic measurement files for servo drives as comma-separated
 * "KEY,value" lines. SaveFrequencyFileFcd7 picks a free file name for each item and lets
 * WriteFrequencyData write identity lines, signal settings, measurement rows, display settings,
 * parameters and end markers, with '#' separator lines between sections. LoadFcd7File reads that
 * layout back line by line, but it only creates the FrequencyData when the motor product ID line
 * arrives, so most later keys depend on the identity lines coming first. LoadA6FFTFile works in
 * two passes: ReadA6FFTFile collects raw strings, then ConvertDataFromFileToInnerForA6FFT builds
 * the data by field position and derives axis ranges and view settings. After loading, the signal
 * settings go through GetRangeValue-based checks that replace out-of-range values with fixed
 * defaults.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Media;
using SampleProject.Model.Device;
using SampleProject.Model.Linear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.FrequencyCharacteristic;

namespace SampleProject.Model.FrequencyCharacteristic
{
    /// <summary>
    /// 周波数特性データファイルのロード＆セーブ処理
    /// </summary>
    public class FcdFileIO
    {
        #region 定数
        // ファイルヘッダー情報
        /// <summary>パナタームファイル区切り線</summary>
        private const string WelvarexFileIOSeparatorLine = "#----------------------------------------------";
        /// <summary>周波数特性ファイル拡張子</summary>
        private const string FreqFileExtentionFcd5 = ".fcd5";
        /// <summary>周波数特性ファイル拡張子</summary>
        private const string FreqFileExtention = ".fcd7";
        /// <summary>周波数特性ファイル拡張子</summary>
        private const string FreqFileExtentionFcp5 = ".fcp5";
        /// <summary>周波数特性ファイル使用ヘッダ：モデル名</summary>
        private const string FileHedderModel2 = "MODEL";
        /// <summary>周波数特性ファイル使用ヘッダ：モータモデル名</summary>
        private const string FileHeaderMinasA = "MINAS-A";
        /// <summary>周波数特性ロードファイル使用ヘッダ：モータモデル名</summary>
        private const string FileHeaderMotorModel = "MOTOR MODEL";
        /// <summary>周波数特性ファイル使用ヘッダ：ツールバージョン</summary>
        private const string FileHeaderToolVersionMonFile = "ToolVersion";
        /// <summary>周波数特性ファイル使用ヘッダ：ドライバシリーズ</summary>
        private const string FileHeaderSeries = "SERIES";
        /// <summary>周波数特性ファイル使用ヘッダ：ドライバプロダクトID</summary>
        private const string FileHeaderProductId = "PRODUCT ID";
        /// <summary>周波数特性ファイル使用ヘッダ：ドライバシリアル番号</summary>
        private const string FileHeaderSerial = "SERIAL";
        /// <summary>周波数特性ファイル使用ヘッダ：モータプロダクトID</summary>
        private const string FileHeaderMotorProductId = "MOTOR PRODUCT ID";
        /// <summary>周波数特性ファイル使用ヘッダ：モータシリアル番号</summary>
        private const string FileHeaderMotorSerial = "MOTOR SERIAL";
        /// <summary>周波数特性ファイル使用ヘッダ：測定モード</summary>
        private const string FileHeaderMesurementMode = "MEASUREMENT MODE";
        /// <summary>周波数特性ファイル使用ヘッダ：制御モード</summary>
        private const string FileHeaderControlMode = "CONTROL MODE";
        /// <summary>周波数特性ファイル使用ヘッダ：入力信号種類</summary>
        private const string FileHeaderInputSignalsSelect = "INPUT SIGNALS SELECT";
        /// <summary>周波数特性ファイル使用ヘッダ：出力信号種類 2/0/1</summary>
        private const string FileHeaderOutputSignalsSelect = "OUTPUT SIGNALS SELECT";
        /// <summary>周波数特性ファイル使用ヘッダ：出力信号種類 1</summary>
        private const string FileHeaderOutputSignal1Select = "OUTPUT SIGNAL1 SELECT";
        /// <summary>周波数特性ファイル使用ヘッダ：出力信号種類 2</summary>
        private const string FileHeaderOutputSignal2Select = "OUTPUT SIGNAL2 SELECT";
        /// <summary>周波数特性ファイル使用ヘッダ：指令加算信号</summary>
        private const string FileHeaderTestSignal = "TEST SIGNAL";
        /// <summary>周波数特性ファイル使用ヘッダ：指令加算信号種類</summary>
        private const string FileHeaderTestSignalSelect = "TEST SIGNAL SELECT";
        /// <summary>周波数特性ファイル使用ヘッダ：サンプリング周期</summary>
        private const string FileHeaderSamplingRate = "SAMPLING RATE";
        /// <summary>周波数特性ファイル使用ヘッダ：入力信号1振幅</summary>
        private const string FileHeaderInputSignal1Amplitude = "INPUT SIGNAL1 AMPLITUDE";
        /// <summary>周波数特性ファイル使用ヘッダ：入力信号1オフセット</summary>
        private const string FileHeaderInputSignal1Offset = "INPUT SIGNAL1 OFFSET";
        /// <summary>周波数特性ファイル使用ヘッダ：入力信号2振幅</summary>
        private const string FileHeaderInputSignal2Amplitude = "INPUT SIGNAL2 AMPLITUDE";
        /// <summary>周波数特性ファイル使用ヘッダ：入力信号2オフセット</summary>
        private const string FileHeaderInputSignal2Offset = "INPUT SIGNAL2 OFFSET";
        /// <summary>周波数特性ファイル使用ヘッダ：測定開始周波数</summary>
        private const string FileHeaderStartFreq = "START FREQ";
        /// <summary>周波数特性ファイル使用ヘッダ：測定終了周波数</summary>
        private const string FileHeaderLastFreq = "LAST FREQ";
        /// <summary>周波数特性ファイル使用ヘッダ：測定終了可変レンジ</summary>
        private const string FileHeaderMovableRange = "MOVABLE RANGE";
        /// <summary>周波数特性ファイル使用ヘッダ：周波数特性用測定データ(A6)</summary>
        private const string FileHeaderFreqGraphData = "FREQ GRAPH DATA";
        /// <summary>周波数特性ファイル使用ヘッダ：周波数特性用測定データ(A7)</summary>
        private const string FileHeaderFreqGraphRef = "FREQ GRAPH REF";
        /// <summary>周波数特性ファイル使用ヘッダ：共振周波数</summary>
        private const string FileHeaderResonanceData = "RESONANCE DATA";
        /// <summary>周波数特性ファイル使用ヘッダ：反共振周波数</summary>
        private const string FileHeaderAntiResonanceData = "ANTI RESONANCE DATA";
        /// <summary>周波数特性ファイル使用ヘッダ：FFTグラフ用演算データ(A6)</summary>
        private const string FileHeaderFFTGraphData = "FFT GRAPH DATA";
        /// <summary>周波数特性ファイル使用ヘッダ：FFTグラフ用演算データ(A7)</summary>
        private const string FileHeaderFFTGraphRef = "FFT GRAPH REF";
        /// <summary>周波数特性ファイル使用ヘッダ：最終制御モード出力条件値</summary>
        private const string FileHeaderFreqGraphCondition = "FREQ GRAPH CONDITION";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定X軸</summary>
        private const string FileHeaderGraphscalX = "GRAPH SCALE X";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定Y軸(ゲイン)</summary>
        private const string FileHeaderFreqGraphScaleYGain = "GRAPH SCALE Y GAIN";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定Y軸(位相)</summary>
        private const string FileHeaderFreqGraphScaleYPhase = "GRAPH SCALE Y PHASE";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定カラー</summary>
        private const string FileHeaderFreqGraphColor = "GRAPH COLOR";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定太線</summary>
        private const string FileHeaderFreqGraphBold = "GRAPH BOLD";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定1本カーソル表示</summary>
        private const string FileHeaderFreqGraphCursor = "GRAPH CURSOR";
        /// <summary>周波数特性ファイル使用ヘッダ：グラフ表示設定平滑化設定</summary>
        private const string FileHeaderFreqGraphSmoothing = "GRAPH SMOOTHING";
        /// <summary>周波数特性ファイル使用ヘッダ：指令値データ</summary>
        private const string FileHeaderFreqTimeSeriesDataInput1 = "FREQ TIME SERIES DATA INPUT1";
        /// <summary>周波数特性ファイル使用ヘッダ：出力データ1データ</summary>
        private const string FileHeaderFreqTimeSeriesDataOutput1 = "FREQ TIME SERIES DATA OUTPUT1";
        /// <summary>周波数特性ファイル使用ヘッダ：全パラメーター</summary>
        private const string FileHeaderParameter = "PARAMETER";
        /// <summary>周波数特性ファイル使用ヘッダ：CSVファイルの終端</summary>
        private const string FileHeaderCsvEnd = "CSV END";
        #endregion 定数

        #region プロパティ

        /// <summary>
        /// グラフ軸範囲
        /// </summary>
        public class AxisRange
        {
            /// <summary>
            /// コンストラクタ
            /// </summary>
            /// <param name="min">軸最小値(%)</param>
            /// <param name="max">軸最大値(%)</param>
            public AxisRange(int min, int max)
            {
                // Values are stored as given, and nothing checks that Min is below Max. The
                // loaders fill these either with integers read straight from a file or with limits
                // computed from the A6 view settings.
                Min = min;
                Max = max;
            }

            /// <summary>
            /// 軸最小値(%)
            /// </summary>
            public int Min { get; set; }

            /// <summary>
            /// 軸最大値(%)
            /// </summary>
            public int Max { get; set; }
        }

        #endregion プロパティ

        #region パブリック メソッド

        /// <summary>
        /// 周波数特性測定データファイルを保存する（複数指定可）
        /// </summary>
        /// <param name="saveDatas">保存周波数特性データリスト</param>
        /// <param name="baseFolderPath">保存フォルダパス</param>
        /// <param name="frequencyDatas">表示周波数特性データリスト</param>
        /// <param name="gainData">周波数特性ゲイングラフ表示設定</param>
        /// <param name="phaseData">周波数特性位相グラフ表示設定</param>
        /// <param name="smoothing">平滑化移動平均値</param>
        /// <param name="writeException">保存エラー(WindowsMessageBox用)</param>
        /// <param name="ngFiles">保存失敗ファイル</param>
        public static void SaveFrequencyFileFcd7(
            List<SaveFFTFileDialogVm.FFTFileSelectItem> saveDatas,
            string baseFolderPath,
            ObservableCollection<FrequencyData> frequencyDatas,
            FrequencyCharacteristicPlot gainData,
            FrequencyCharacteristicPlot phaseData,
            int smoothing,
            out Exception writeException,
            out StringBuilder ngFiles)
        {
            // 各ファイル保存
            var filePath = string.Empty;
            // writeException and ngFiles are reset before the loop, so an empty saveDatas list
            // reports no error and an empty failure list. Each item is saved in its own try block,
            // so one failure does not stop the others, except for the single HResult case handled
            // in the catch.
            writeException = null;
            ngFiles = new StringBuilder();
            foreach (var saveData in saveDatas)
            {
                try
                {
                    // 同じ名前ファイルが存在する場合、ファイル名に(n)を付けて保存する
                    var count = 1;
                    // The first candidate is "name.ext". If that file exists, the loop tries
                    // "name(1).ext", "name(2).ext" and so on, raising count by one per collision.
                    // Example: if report.fcd7 and report(1).fcd7 both exist, the data is written
                    // to report(2).fcd7. This naming step never picks a path that already exists
                    // at the time of the check.
                    filePath = Path.Combine(baseFolderPath, saveData.FileName + "." + saveData.FileExtension);
                    while (File.Exists(filePath))
                    {
                        filePath = Path.Combine(baseFolderPath, string.Format("{0}({1}).{2}", saveData.FileName, count++, saveData.FileExtension));
                    }

                    // 保存
                    using (var stream = new StreamWriter(filePath, false, Encoding.UTF8))
                    {
                        // "GRAPH SCALE X"から"CSV END"までを出力する
                        WriteFrequencyData(stream, saveData.FrequencyData, frequencyDatas, gainData, phaseData, smoothing);
                    }
                }
                // 本来は具体的な例外ごとに処理を分けるべきだと思うが、他に様に合わせて汎用的にキャッチする
                catch (Exception ex)
                {
                    // writeException keeps only the most recent exception. ngFiles collects every
                    // failed path, joined by "\n", so they can all be shown in one message.
                    writeException = ex;
                    if (ngFiles.Length > 0)
                    {
                        ngFiles.Append("\n");
                    }

                    // filePath is declared outside the loop so the catch block can report the path
                    // that this item was being written to.
                    ngFiles.Append(filePath);

                    // This one IOException HResult ends the whole save at once, so later items are
                    // neither attempted nor listed in ngFiles. Any other exception only skips the
                    // current item.
                    if (ex is IOException 
                            && ex.HResult == unchecked((int)0x80070070)) // ディスクが一杯な場合
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// 周波数特性データファイル(.fcd7)を読込む
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="freqData">周波数特性データ</param>
        /// <param name="xRange">X軸値範囲</param>
        /// <param name="gainRange">Gainグラフ表示設定値</param>
        /// <param name="phaseRange">Phaseグラフ表示設定値</param>
        /// <param name="frequencyFileViewState">ファイル設定情報</param>
        /// <returns>true 成功</returns>
        public static FileLoadResult LoadFcd7File(string filePath, out FrequencyData freqData, out AxisRange xRange, out AxisRange gainRange, out AxisRange phaseRange, out FrequencyFileViewState frequencyFileViewState)
        {
            // Every out value starts as null, so each early return, whether for a rejected
            // extension or a bad line, leaves null in whatever had not been built yet.
            freqData = null;
            xRange = null;
            gainRange = null;
            phaseRange = null;
            frequencyFileViewState = null;

            // 拡張子確認
            if (Path.GetExtension(filePath).ToLower() != FreqFileExtention)
            {
                // The extension is lower-cased before the comparison, so ".FCD7" is accepted as
                // well. Every other extension, including .fcd5 and .fcp5, is rejected before the
                // file is opened.
                return FileLoadResult.NotSupportExtension;
            }

            try
            {
                // These identity values are gathered from the SERIES, PRODUCT ID and SERIAL lines
                // and used when the MOTOR PRODUCT ID line creates freqData, so those lines must
                // come first. WriteFrequencyData writes them in that order.
                var productId = string.Empty;
                var motorProductId = string.Empty;
                var serialNo = string.Empty;
                var seriesName = string.Empty;
                var isA6 = false;

                // ファイル読込
                using (var stream = new StreamReader(filePath))
                {
                    // Each line is split on commas and handled according to its first field. Keys
                    // that match no branch, such as the tool version, motor serial, movable range
                    // and resonance lines, pass through the whole if chain and are ignored.
                    while (!stream.EndOfStream)
                    {
                        var line = stream.ReadLine();
                        var settings = line.Split(',');

                        // A line without a comma is accepted only as a '#' comment, which covers
                        // the separator lines WriteFrequencyData writes between sections. Any
                        // other single-field line, including an empty line, fails the whole load.
                        if (settings.Length < 2)
                        {
                            if (settings[0].IndexOf("#") == 0)
                            {
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderSeries)
                        {
                            seriesName = settings[1];
                            continue;
                        }

                        if (settings[0] == FileHeaderSerial)
                        {
                            // A blank serial number rejects the file, while the SERIES value is
                            // stored without any check.
                            if (string.IsNullOrWhiteSpace(settings[1]))
                            {
                                return FileLoadResult.AnotherError;
                            }

                            serialNo = settings[1];
                            continue;
                        }

                        if (settings[0] == FileHeaderProductId)
                        {
                            // The product ID must be known to SeriesInfo and must be an A7 or A6
                            // model; otherwise NonProductNoError reports that the file belongs to
                            // another product. The isA6 value set here decides how the amplitude
                            // and offset lines are stored and which completeness check runs at the
                            // end.
                            if (string.IsNullOrWhiteSpace(SeriesInfo.Instance.GetSeriesName(settings[1])) 
                                    || (!SeriesInfo.Instance.IsA7(settings[1]) && !SeriesInfo.Instance.IsA6(settings[1])))
                            {
                                return FileLoadResult.NonProductNoError;
                            }
                            
                            productId = settings[1];
                            isA6 = SeriesInfo.Instance.IsA6(productId);
                            continue;
                        }

                        if (settings[0] == FileHeaderMotorProductId)
                        {
                            motorProductId = settings[1];
                            if (isA6)
                            {
                                // A6 data gets four arrays of MaxMeasureNumber zeros up front, and
                                // its FrequencyParameter is built with the A6 flag. If a file
                                // contains a second MOTOR PRODUCT ID line, freqData is created
                                // again and everything loaded in between is dropped.
                                freqData = new FrequencyData(WaveGraphicData.DataType.FrequencyChara, 0, Path.GetFileNameWithoutExtension(filePath), DateTime.Now, productId, motorProductId, new double[FrequencyData.MaxMeasureNumber], new double[FrequencyData.MaxMeasureNumber], new double[FrequencyData.MaxMeasureNumber], new double[FrequencyData.MaxMeasureNumber], serialNo, string.Empty, 0);
                                
                                freqData.FrequencyParameter = new FrequencyParameter(productId, true);
                            }
                            else
                            {
                                // The A7 constructor gets no preallocated arrays. Its lists are
                                // filled later by the FFT GRAPH REF and time-series lines, which
                                // are appended one at a time.
                                freqData = new FrequencyData(WaveGraphicData.DataType.FrequencyChara, 0, Path.GetFileNameWithoutExtension(filePath), DateTime.Now, productId, serialNo, null, null, 0);

                                freqData.FrequencyParameter = new FrequencyParameter(productId, false);
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderMesurementMode)
                        {
                            int id;

                            // The file stores the mode value, not its display name, so the loop
                            // searches the name-to-value dictionary for the first entry with that
                            // value. An unknown value leaves the selection as the constructor set
                            // it and still counts as read. A non-numeric value, or this line
                            // arriving before freqData exists, fails the load.
                            if (freqData != null && int.TryParse(settings[1], out id))
                            {
                                foreach (var pair in freqData.FrequencyParameter.MeasurementModes) // Dictionary<string(モード名), int(モード値)>から検索
                                {
                                    if (pair.Value == id)
                                    {
                                        freqData.FrequencyParameter.SelectedMeasurementModeItem = pair.Key;
                                        break;
                                    }
                                }

                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderSamplingRate)
                        {
                            int samplingRateIndex = 0;

                            // The stored number is an index into SamplingRates, so both the index
                            // and the display string at that position are set. Example: with four
                            // rates, 2 selects SamplingRates[2], while 4 or -1 fails the load.
                            if (int.TryParse(settings[1], out samplingRateIndex)
                                    && freqData != null
                                    && samplingRateIndex >= 0
                                    && samplingRateIndex < freqData.FrequencyParameter.SamplingRates.Count)
                            {
                                freqData.FrequencyParameter.SamplingRate = samplingRateIndex;
                                freqData.FrequencyParameter.SelectedSamplingRate = freqData.FrequencyParameter.SamplingRates[samplingRateIndex];
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderInputSignal1Amplitude)
                        {
                            if (freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            // For A7 data the line is skipped when the current settings do not use
                            // input signal 1, but A6 data always reads it. When the line is read,
                            // the value must parse. It goes to Amplitude for A6 data or to
                            // InputSignal1AmplitudeValue for A7 data, the same choice
                            // WriteFrequencyData makes.
                            if (!freqData.FrequencyParameter.NeedInputSignal1() && !isA6)
                            {
                                continue;
                            }

                            int value;

                            if (!int.TryParse(settings[1], out value))
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (isA6)
                            {
                                freqData.FrequencyParameter.Amplitude = value;
                            }
                            else
                            {
                                freqData.FrequencyParameter.InputSignal1AmplitudeValue = value;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderInputSignal1Offset)
                        {
                            if (freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            // This check makes no exception for A6 data, so for A6 data as well
                            // the offset is read only when NeedInputSignal1 returns true. A
                            // skipped line is not parsed at all.
                            if (!freqData.FrequencyParameter.NeedInputSignal1())
                            {
                                continue;
                            }

                            int value;

                            if (!int.TryParse(settings[1], out value))
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (isA6)
                            {
                                freqData.FrequencyParameter.Offset = value;
                            }
                            else
                            {
                                freqData.FrequencyParameter.InputSignal1OffsetValue = value;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderInputSignal2Amplitude)
                        {
                            if (freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            // Input signal 2 values are doubles and are read only when
                            // NeedInputSignal2, or NeedInputSignal2Offset for the offset, allows
                            // them. A malformed value on a skipped line therefore does not fail
                            // the load.
                            if (!freqData.FrequencyParameter.NeedInputSignal2())
                            {
                                continue;
                            }

                            double value;

                            if (!double.TryParse(settings[1], out value))
                            {
                                return FileLoadResult.AnotherError;
                            }

                            freqData.FrequencyParameter.InputSignal2AmplitudeValue = value;
                            continue;
                        }

                        if (settings[0] == FileHeaderInputSignal2Offset)
                        {
                            if (freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (!freqData.FrequencyParameter.NeedInputSignal2Offset())
                            {
                                continue;
                            }

                            double value;

                            if (!double.TryParse(settings[1], out value))
                            {
                                return FileLoadResult.AnotherError;
                            }

                            freqData.FrequencyParameter.InputSignal2OffsetValue = value;
                            continue;
                        }

                        if (settings[0] == FileHeaderTestSignal)
                        {
                            int testsignal;

                            if (freqData != null && int.TryParse(settings[1], out testsignal))
                            {
                                // The loop has no break, so if several display names share the
                                // numeric value, the last one in enumeration order is selected. If
                                // nothing matches, the current selection stays.
                                foreach (var pair in freqData.FrequencyParameter.TestSignals) // Dictionary<string(表示名), int(テスト信号の種類)>から検索
                                {
                                    if (pair.Value == testsignal)
                                    {
                                        freqData.FrequencyParameter.TestSignalSelectedItem = pair.Key;
                                    }
                                }

                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderTestSignalSelect)
                        {
                            byte testsignalselect;

                            // These manual-mode selectors are lenient. A value that does not parse
                            // as a byte, or that is not defined in its enum, is ignored and the
                            // line still counts as read. This also applies to the control mode,
                            // input signal and output signal selectors below, whereas keys such as
                            // the measurement mode fail the load on bad input.
                            if (freqData != null && byte.TryParse(settings[1], out testsignalselect) && Enum.IsDefined(typeof(FftSelectTestSignals), testsignalselect))
                            {
                                freqData.FrequencyParameter.ManualSelectTestSignal = (FftSelectTestSignals)testsignalselect;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderControlMode)
                        {
                            byte controlMode;

                            if (freqData != null && byte.TryParse(settings[1], out controlMode) && Enum.IsDefined(typeof(FftControlMode), controlMode))
                            {
                                freqData.FrequencyParameter.ManualControlMode = (FftControlMode)controlMode;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderInputSignalsSelect)
                        {
                            byte inputSignal;

                            if (freqData != null && byte.TryParse(settings[1], out inputSignal) && Enum.IsDefined(typeof(FftInputSignals), inputSignal))
                            {
                                freqData.FrequencyParameter.ManualInputSignal = (FftInputSignals)inputSignal;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderOutputSignalsSelect)
                        {
                            int outputSignals;

                            // Only 0 and 1 are taken for DataNo. Any other value is ignored
                            // without failing the load.
                            if (freqData != null && int.TryParse(settings[1], out outputSignals) && outputSignals >= 0 && outputSignals < 2)
                            {
                                freqData.FrequencyParameter.DataNo = outputSignals;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderOutputSignal1Select)
                        {
                            byte outputSignal1;

                            if (freqData != null && byte.TryParse(settings[1], out outputSignal1) && Enum.IsDefined(typeof(FftOutputSignals), outputSignal1))
                            {
                                freqData.FrequencyParameter.ManualOutputSignal1 = (FftOutputSignals)outputSignal1;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderOutputSignal2Select)
                        {
                            byte outputSignal2;

                            if (freqData != null && byte.TryParse(settings[1], out outputSignal2) && Enum.IsDefined(typeof(FftOutputSignals), outputSignal2))
                            {
                                freqData.FrequencyParameter.ManualOutputSignal2 = (FftOutputSignals)outputSignal2;
                            }

                            continue;
                        }

                        if (settings[0] == FileHeaderStartFreq)
                        {
                            int startFrequency;

                            // The start and last frequencies only need to be integers and to
                            // follow freqData's creation. Their range is checked later in
                            // DefaultIfOutOfRangeForA7, and only when the chirp test signal is
                            // selected.
                            if (int.TryParse(settings[1], out startFrequency) && freqData != null)
                            {
                                freqData.FrequencyParameter.StartFrequency = startFrequency;
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderLastFreq)
                        {
                            int endFrequency;

                            if (int.TryParse(settings[1], out endFrequency) && freqData != null)
                            {
                                freqData.FrequencyParameter.EndFrequency = endFrequency;
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqTimeSeriesDataInput1)
                        {
                            int inputData1;

                            if (freqData != null && int.TryParse(settings[1], out inputData1))
                            {
                                // Each time-series line appends one integer sample, so the order
                                // of the lines is the sample order. For A7 data, the final check
                                // requires exactly MaxMeasureNumber samples in each series.
                                freqData.InputDataList.Add(inputData1);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqTimeSeriesDataOutput1)
                        {
                            int outputData1;

                            if (freqData != null && int.TryParse(settings[1], out outputData1))
                            {
                                freqData.OutputData1List.Add(outputData1);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFFTGraphRef)
                        {
                            double frequency;
                            
                            // An FFT GRAPH REF line carries frequency, gain and phase in fields 1
                            // to 3. If a line has fewer fields, the array index throws and the
                            // outer catch turns that into AnotherError. The three lists grow
                            // together, and for A7 data each must end with MaxMeasureNumber / 2
                            // entries.
                            if (freqData != null && double.TryParse(settings[1], out frequency))
                            {
                                freqData.FreqList.Add(frequency);
                            }
                            else 
                            {
                                return FileLoadResult.AnotherError;
                            }

                            double gain;

                            if (freqData != null && double.TryParse(settings[2], out gain))
                            {
                                freqData.Gain1List.Add(gain);
                            }
                            else
                            {
                                return FileLoadResult.AnotherError;
                            }

                            double phase;

                            if (freqData != null && double.TryParse(settings[3], out phase))
                            {
                                freqData.Phase1List.Add(phase);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderGraphscalX)
                        {
                            // Each of the three axis-scale lines needs an integer minimum and
                            // maximum, and freqData must already exist. WriteFrequencyData writes
                            // the floor of the minimum and the ceiling of the maximum, so a
                            // reloaded range always encloses the one that was plotted.
                            if (settings.Length < 3)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            int min, max;

                            if (freqData != null && int.TryParse(settings[1], out min) && int.TryParse(settings[2], out max))
                            {
                                xRange = new AxisRange(min, max);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqGraphScaleYGain)
                        {
                            if (settings.Length < 3)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            int min, max;

                            if (freqData != null && int.TryParse(settings[1], out min) && int.TryParse(settings[2], out max))
                            {
                                gainRange = new AxisRange(min, max);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqGraphScaleYPhase)
                        {
                            if (settings.Length < 3)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            int min, max;

                            if (freqData != null && int.TryParse(settings[1], out min) && int.TryParse(settings[2], out max))
                            {
                                phaseRange = new AxisRange(min, max);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqGraphColor)
                        {
                            // The color must be exactly seven characters in the form "#RRGGBB";
                            // the first character itself is not checked. Example: "#1E90FF" splits
                            // into 1E, 90 and FF, giving red 30, green 144 and blue 255. The view
                            // state object is created by whichever display line comes first.
                            if (settings.Length < 2 || settings[1].Length != 7 || freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (frequencyFileViewState == null)
                            {
                                frequencyFileViewState = new FrequencyFileViewState();
                            }

                            var redText = settings[1].Substring(1, 2);
                            var greenText = settings[1].Substring(3, 2);
                            var blueText = settings[1].Substring(5, 2);
                            byte red, green, blue;

                            if (byte.TryParse(redText, NumberStyles.HexNumber, NumberFormatInfo.CurrentInfo, out red)
                                    && byte.TryParse(greenText, NumberStyles.HexNumber, NumberFormatInfo.CurrentInfo, out green)
                                    && byte.TryParse(blueText, NumberStyles.HexNumber, NumberFormatInfo.CurrentInfo, out blue))
                            {
                                frequencyFileViewState.Color = Color.FromRgb(red, green, blue);
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }

                        if (settings[0] == FileHeaderFreqGraphBold)
                        {
                            int bold;

                            // Bold accepts only 0 or 1. This branch and the cursor and smoothing
                            // branches end without continue, which has the same effect because
                            // nothing follows the if chain in the loop body.
                            if (settings.Length < 2 || !int.TryParse(settings[1], out bold) || bold < 0 || bold > 1 || freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (frequencyFileViewState == null)
                            {
                                frequencyFileViewState = new FrequencyFileViewState();
                            }

                            frequencyFileViewState.IsBold = bold > 0 ? true : false;
                        }
                        else if (settings[0] == FileHeaderFreqGraphCursor)
                        {
                            double cursor;

                            // A cursor value from 0 to 8000 sets the cursor position and also
                            // turns the cursor display on. WriteFrequencyData always writes this
                            // line, so any fcd7 file whose cursor value lies in range reloads with
                            // the cursor shown.
                            if (settings.Length < 2 || !double.TryParse(settings[1], out cursor) || cursor < 0 || cursor > 8000 || freqData == null)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (frequencyFileViewState == null)
                            {
                                frequencyFileViewState = new FrequencyFileViewState();
                            }

                            frequencyFileViewState.CursorValue = cursor;
                            frequencyFileViewState.IsViewCursor = true;
                        }
                        else if (settings[0] == FileHeaderFreqGraphSmoothing)
                        {
                            int smoothing;

                            // Smoothing must lie between 1 and 25, the same bounds the A6
                            // converter clamps to. Here a value outside them fails the load
                            // instead, and freqData is not required.
                            if (settings.Length < 2 || !int.TryParse(settings[1], out smoothing) || smoothing < 1 || smoothing > 25)
                            {
                                return FileLoadResult.AnotherError;
                            }

                            if (frequencyFileViewState == null)
                            {
                                frequencyFileViewState = new FrequencyFileViewState();
                            }

                            frequencyFileViewState.Smoothing = smoothing;
                        }
                        else if (settings[0] == FileHeaderParameter)
                        {
                            // A parameter line needs at least five fields: two numeric ID parts, a
                            // long value, and a non-blank fifth field passed into the
                            // LightParameter. The ID is factory * 1000000 + ors * 1000, with each
                            // product truncated to int. Example: "PARAMETER,1,2,300,x" gives ID
                            // 1000000 + 2000 = 1002000 with value 300. Lines that fail any check
                            // are skipped, not rejected.
                            double factory, ors;
                            long value;

                            if (settings.Length >= 5 && freqData != null
                                    && double.TryParse(settings[1], out factory) && double.TryParse(settings[2], out ors)
                                    && !string.IsNullOrWhiteSpace(settings[4]) && long.TryParse(settings[3], out value))
                            {
                                var id = (int)(factory * 1000000) + (int)(ors * 1000);

                                freqData.Parameters.Add(new WaveGraphicData.LightParameter(id, Parameter.GetAnssrotment(id), Parameter.GetNo(id), string.Empty, settings[4], false, true) { Value = value });
                            }

                            continue;
                        }
                        else if (settings[0] == FileHeaderFFTGraphData)
                        {
                            double frequency, gain, phase;

                            // A6 measurement rows carry frequency, gain and phase in fields 1 to 3
                            // and are appended to Datas in file order.
                            if (freqData != null && double.TryParse(settings[1], out frequency) && double.TryParse(settings[2], out gain) && double.TryParse(settings[3], out phase))
                            {
                                freqData.Datas.Add(new FrequencyData.MeasurementData(frequency, gain, phase));
                                continue;
                            }

                            return FileLoadResult.AnotherError;
                        }
                        else if (settings[0] == FileHeaderFreqGraphData)
                        {
                            short amp;

                            // Only field 2 is read. Field 1 is the four-digit row number
                            // WriteFrequencyData writes, so rows are appended in file order
                            // whatever that number says.
                            if (freqData != null && short.TryParse(settings[2], out amp))
                            {
                                freqData.ResultDatas.Add(amp);
                            }
                            else
                            {
                                return FileLoadResult.AnotherError;
                            }
                        }
                    }
                }

                // データチェック
                if (isA6)
                {
                    // A6 data only needs freqData to exist. Its row counts are not compared with
                    // MaxMeasureNumber here.
                    if (freqData == null)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "ファイルロードエラー:測定データ欠損 or 存在しない");
                        return FileLoadResult.AnotherError;
                    }

                    DefaultIfOutOfRangeForA6(freqData);
                }
                else
                {
                    // A7 data must be complete: MaxMeasureNumber input samples and output samples,
                    // and half that many frequency, gain and phase rows. Example: if
                    // MaxMeasureNumber were 4096, each FFT list would need exactly 2048 entries,
                    // and one row missing or one row too many fails the load.
                    if (freqData == null || freqData.InputDataList.Count != FrequencyData.MaxMeasureNumber 
                            || freqData.OutputData1List.Count != FrequencyData.MaxMeasureNumber 
                            || freqData.FreqList.Count != FrequencyData.MaxMeasureNumber / 2
                            || freqData.Gain1List.Count != FrequencyData.MaxMeasureNumber / 2 
                            || freqData.Phase1List.Count != FrequencyData.MaxMeasureNumber / 2)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "ファイルロードエラー:測定データ欠損 or 存在しない");
                        return FileLoadResult.AnotherError;
                    }

                    DefaultIfOutOfRangeForA7(freqData);
                }

                // A file without a single accepted PARAMETER line is rejected, because the
                // parameter list is used for display and, for A6 data, for the conversion
                // coefficients below.
                if (freqData.Parameters.Count == 0)
                {
                    return FileLoadResult.AnotherError;
                }

                // ロード用パラメータ更新
                UpdateLoadLightParameters(freqData.AmpProductId, freqData.Parameters, motorProductId);

                // WriteFrequencyData writes no time-series lines for A6 data, so the IO buffers
                // are rebuilt here. Four parameters looked up by fixed ID feed two coefficients:
                // the torque-to-rpm one from the linear flag plus three values, and the unit one
                // from the speed-limit value with the first flag false. The stored sampling-rate
                // index is passed on as the rate.
                if (isA6)
                {
                    // 線形モータ時はパラメータ値を単位変換する
                    var isLinear = SeriesInfo.Instance.IsLinearAmp(freqData.AmpProductId);
                    var encoderOutPut = freqData.Parameters.Where(x => x.Id == 9005000).FirstOrDefault().Value;
                    var torqueLimit = freqData.Parameters.Where(x => x.Id == 20040000).FirstOrDefault().Value;
                    var torqueAccMax = freqData.Parameters.Where(x => x.Id == 20041000).FirstOrDefault().Value;
                    var speedLimitAccMax = freqData.Parameters.Where(x => x.Id == 9000000).FirstOrDefault().Value;
                    var torqueRpmCoefficient = FrequencyData.CalcA6TorqueToRpmCoefficient(isLinear, encoderOutPut, torqueLimit, torqueAccMax);
                    var convertCoefficient = FrequencyData.CalcA6UnitConvertCoefficient(false, isLinear, speedLimitAccMax);
                    var rate = freqData.FrequencyParameter.SamplingRate;

                    freqData.BuildA6IOBuffer(freqData.FrequencyParameter, torqueRpmCoefficient, convertCoefficient, rate);
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                // Access-denied failures get their own result. Every other exception, including an
                // index past the end of a short line, becomes AnotherError. Values already
                // assigned to the out parameters before the exception are not reset.
                P7Log.Print(P7LogTypes.Exception, "アクセス権限エラー" + " StackTrace:" + ex.StackTrace + "\n" + "Message:" + ex.Message);
                return FileLoadResult.AcessDeniedError;
            }
            catch (Exception ex)
            {
                P7Log.Print(P7LogTypes.Exception, "ファイルロードエラー" + " StackTrace:" + ex.StackTrace + "\n" + "Message:" + ex.Message);
                return FileLoadResult.AnotherError;
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// A6のFFTデータファイル読込処理
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="freqData">読込む周波数特性データ</param>
        /// <param name="xRange">横軸表示範囲</param>
        /// <param name="gainRange">ゲイングラフ表示範囲</param>
        /// <param name="phaseRange">位相グラフ表示範囲</param>
        /// <param name="frequencyFileViewState">周波数特性ファイル設定情報</param>
        /// <returns>true:成功</returns>
        public static FileLoadResult LoadA6FFTFile(string filePath, out FrequencyData freqData, out AxisRange xRange, out AxisRange gainRange, out AxisRange phaseRange, out FrequencyFileViewState frequencyFileViewState)
        {
            // This loader does not check the file extension. It accepts whatever ReadA6FFTFile can
            // parse, and the .fcp5 and .fcd5 extensions only change how parameters and the
            // measurement mode are treated.
            freqData = null;
            xRange = null;
            gainRange = null;
            phaseRange = null;
            frequencyFileViewState = null;

            // ReadA6FFTFile first splits the file into these four string collections.
            // ConvertDataFromFileToInnerForA6FFT then interprets them by field position without
            // touching the file again.
            var settings = new Dictionary<string, List<string>>(); // <データ種類ヘッダ名, 設定値>
            var parameters = new List<WaveGraphicData.LightParameter>(); // 読出し専用固有パラメーター領域のパラメーター情報
            var freqMeasurementDataList = new List<List<string>>();
            var fftMeasurementDataList = new List<List<string>>();

            // ファイル読出し
            Exception exception = null;
            if (ReadA6FFTFile(filePath, settings, freqMeasurementDataList, fftMeasurementDataList, parameters, ref exception))
            {
                var result = ConvertDataFromFileToInnerForA6FFT(filePath, settings, freqMeasurementDataList, fftMeasurementDataList, parameters, out freqData, out xRange, out gainRange, out phaseRange, out frequencyFileViewState);
                // The range defaults run only when conversion left freqData set. The conversion's
                // own result code is returned unchanged.
                if (freqData != null)
                {
                    DefaultIfOutOfRangeForA6(freqData);
                }

                return result;
            }
            else if (exception != null)
            {
                // A failed read is reported as access denied only when ReadA6FFTFile stored an
                // exception, which it does only for UnauthorizedAccessException. An empty file or
                // any other read error becomes AnotherError.
                return FileLoadResult.AcessDeniedError;
            }
            else
            {
                return FileLoadResult.AnotherError;
            }
        }
        #endregion パブリック メソッド

        #region プライベート メソッド

        /// <summary>
        /// 周波数特性データファイルへデータを保存
        /// </summary>
        /// <param name="stream">ファイル保持</param>
        /// <param name="freqData">周波数特性データ</param>
        /// <param name="frequencyDatas">表示周波数特性データリスト</param>
        /// <param name="gainData">周波数特性ゲイングラフ表示設定</param>
        /// <param name="phaseData">周波数特性位相グラフ表示設定</param>
        /// <param name="smoothing">平滑化移動平均値</param>
        private static void WriteFrequencyData(StreamWriter stream, FrequencyData freqData, ObservableCollection<FrequencyData> frequencyDatas, FrequencyCharacteristicPlot gainData, FrequencyCharacteristicPlot phaseData, int smoothing)
        {
            // ツールバージョン
            var assmName = Assembly.GetExecutingAssembly().GetName();
            // The file is written in the key,value layout LoadFcd7File reads back: identity lines,
            // signal settings, measurement rows, display settings, result or time-series rows,
            // parameters, system info and end markers. Separator lines start with '#' and contain
            // no comma, which is what lets the loader skip them. Numbers use the current culture's
            // formatting, and the loader's TryParse calls also parse with the current culture.
            stream.WriteLine(FileHeaderToolVersionMonFile + "," + assmName.Version.ToString());

            // ドライバシリーズ名
            stream.WriteLine(FileHeaderSeries + "," + (SeriesInfo.Instance.GetSeriesName(freqData.AmpProductId) ?? string.Empty));

            // ドライバプロダクトID
            stream.WriteLine(FileHeaderProductId + "," + freqData.AmpProductId);

            // ドライバシリアル番号
            stream.WriteLine(FileHeaderSerial + "," + freqData.AmpSerialNo);

            // モータプロダクトID
            stream.WriteLine(FileHeaderMotorProductId + "," + freqData.MotorProductId);

            // モータシリアル番号
            stream.WriteLine(FileHeaderMotorSerial + "," + freqData.MotorSetialNo);

            // ドライババージョン情報情報
            var pin = freqData.AmpProductId + "_" + freqData.AmpSerialNo;
            // Version information is written only when a device whose PIN equals the product ID
            // and serial joined by "_" is in the manager's edit list. Otherwise that block is left
            // out and the separator follows the identity lines directly.
            var ampVm = WelvarexManager.Instance.EditDevices.FirstOrDefault(v => v.PIN == pin);
            if (ampVm != null)
            {
                foreach (var info in FileIOHelper.CreateAmpVersionInfo(ampVm.VersionInfo))
                {
                    stream.WriteLine(info);
                }
            }
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 測定モード
            stream.WriteLine(FileHeaderMesurementMode + "," + freqData.FrequencyParameter.MeasurementMode.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 制御モード
            stream.WriteLine(FileHeaderControlMode + "," + ((int)freqData.FrequencyParameter.ManualControlMode).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 入力信号種類
            stream.WriteLine(FileHeaderInputSignalsSelect + "," + ((int)freqData.FrequencyParameter.ManualInputSignal).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 出力信号種類
            stream.WriteLine(FileHeaderOutputSignalsSelect + "," + freqData.FrequencyParameter.DataNo.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 出力信号種類 1
            stream.WriteLine(FileHeaderOutputSignal1Select + "," + ((int)freqData.FrequencyParameter.ManualOutputSignal1).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 出力信号種類 2
            stream.WriteLine(FileHeaderOutputSignal2Select + "," + ((int)freqData.FrequencyParameter.ManualOutputSignal2).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 指令加算信号
            stream.WriteLine(FileHeaderTestSignal + "," + freqData.FrequencyParameter.TestSinal.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 指令加算信号種類
            stream.WriteLine(FileHeaderTestSignalSelect + "," + ((int)freqData.FrequencyParameter.ManualSelectTestSignal).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // サンプリング周期
            stream.WriteLine(FileHeaderSamplingRate + "," + freqData.FrequencyParameter.SamplingRate.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 入力信号1振幅
            var isA6 = SeriesInfo.Instance.IsA6(freqData.AmpProductId);
            // A6 data keeps its first input signal in Amplitude and Offset, while A7 data keeps it
            // in the InputSignal1 values. LoadFcd7File chooses the same field from the product ID,
            // so both places must stay in step.
            stream.WriteLine(FileHeaderInputSignal1Amplitude + "," + (isA6 ? freqData.FrequencyParameter.Amplitude : freqData.FrequencyParameter.InputSignal1AmplitudeValue).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 入力信号1オフセット
            stream.WriteLine(FileHeaderInputSignal1Offset + "," + (isA6 ? freqData.FrequencyParameter.Offset : freqData.FrequencyParameter.InputSignal1OffsetValue).ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 入力信号2振幅
            stream.WriteLine(FileHeaderInputSignal2Amplitude + "," + freqData.FrequencyParameter.InputSignal2AmplitudeValue.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 入力信号2オフセット
            stream.WriteLine(FileHeaderInputSignal2Offset + "," + freqData.FrequencyParameter.InputSignal2OffsetValue.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 測定開始周波数
            stream.WriteLine(FileHeaderStartFreq + "," + freqData.FrequencyParameter.StartFrequency.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 測定終了周波数
            stream.WriteLine(FileHeaderLastFreq + "," + freqData.FrequencyParameter.EndFrequency.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 測定終了可変レンジ
            stream.WriteLine(FileHeaderMovableRange + ",");
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // A6 data writes its measurement rows as FFT GRAPH DATA with default number
            // formatting. A7 data writes FFT GRAPH REF rows rounded to two decimals with "f2", so
            // 12.3456 is saved as 12.35 and the reloaded value differs from the one in memory.
            if (SeriesInfo.Instance.IsA6(freqData.AmpProductId))
            {
                // 周波数特性用測定データ
                for (int index = 0; index < freqData.Datas.Count; index++)
                {
                    stream.WriteLine(FileHeaderFFTGraphData + "," + freqData.Datas[index].Frequency.ToString() + "," + freqData.Datas[index].Gain.ToString() + "," + freqData.Datas[index].Phase.ToString());
                }
            }
            else
            {
                // 演算用測定データ(calcDatasにセット済み)
                for (int index = 0; index < freqData.Gain1List.Count; index++)
                {
                    // The loop count comes from Gain1List, and FreqList and Phase1List are read at
                    // the same positions, so each must hold at least as many entries as Gain1List.
                    stream.WriteLine(FileHeaderFFTGraphRef + "," + freqData.FreqList[index].ToString("f2") + "," + freqData.Gain1List[index].ToString("f2") + "," + freqData.Phase1List[index].ToString("f2"));
                }
            }

            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 共振周波数
            stream.WriteLine(FileHeaderResonanceData + ",");
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // 反共振周波数
            stream.WriteLine(FileHeaderAntiResonanceData + ",");
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // グラフ表示設定
            stream.WriteLine(FileHeaderGraphscalX + "," + Math.Floor(gainData.GetAxisX().ActualMinimum).ToString() + "," + Math.Ceiling(gainData.GetAxisX().ActualMaximum).ToString());
            stream.WriteLine(FileHeaderFreqGraphScaleYGain + "," + Math.Floor(gainData.GetAxisY(0).ActualMinimum).ToString() + "," + Math.Ceiling(gainData.GetAxisY(0).ActualMaximum).ToString());
            stream.WriteLine(FileHeaderFreqGraphScaleYPhase + "," + Math.Floor(phaseData.GetAxisY(0).ActualMinimum).ToString() + "," + Math.Ceiling(phaseData.GetAxisY(0).ActualMaximum).ToString());
            // The color is written as "#" plus two uppercase hex digits for each channel, the
            // seven-character form the loader requires. Alpha is not saved.
            stream.WriteLine(FileHeaderFreqGraphColor + ",#" + freqData.LineColor.R.ToString("X2") + freqData.LineColor.G.ToString("X2") + freqData.LineColor.B.ToString("X2"));
            stream.WriteLine(FileHeaderFreqGraphBold + "," + (freqData.IsBold ? 1 : 0).ToString());
            // Cursol1Frequency is written with default formatting whether or not the cursor is
            // shown. The loader accepts 0 to 8000 for this line and rejects the file otherwise.
            stream.WriteLine(FileHeaderFreqGraphCursor + "," + freqData.Cursol1Frequency);
            stream.WriteLine(FileHeaderFreqGraphSmoothing + "," + smoothing.ToString());
            stream.WriteLine(WelvarexFileIOSeparatorLine);

            // A6 data writes its result values as numbered FREQ GRAPH DATA rows. A7 data writes
            // its input and output time series instead, each series followed by a separator.
            if (SeriesInfo.Instance.IsA6(freqData.AmpProductId))
            {
                // 最終制御モード出力条件値
                for (int index = 0; index < freqData.ResultDatas.Count; index++)
                {
                    // The row number is one-based and padded to four digits, so index 0 is written
                    // as 0001 and index 41 as 0042. The loader skips this field.
                    stream.WriteLine(FileHeaderFreqGraphData + "," + string.Format("{0:0000}", (index + 1)) + "," + freqData.ResultDatas[index].ToString());
                }

                stream.WriteLine(WelvarexFileIOSeparatorLine);
            }
            else
            {
                // 指令値データ
                foreach (var inData in freqData.InputDataList)
                {
                    stream.WriteLine(FileHeaderFreqTimeSeriesDataInput1 + "," + inData.ToString());
                }

                stream.WriteLine(WelvarexFileIOSeparatorLine);

                // 出力データ1データ
                foreach (var outData in freqData.OutputData1List)
                {
                    stream.WriteLine(FileHeaderFreqTimeSeriesDataOutput1 + "," + outData.ToString());
                }

                stream.WriteLine(WelvarexFileIOSeparatorLine);
            }

            // 全パラメータ
            List<string> paramList;
            // PrmObjFileIO builds the parameter lines. LoadFcd7File keeps only lines whose first
            // field is PARAMETER, so the helper's output format decides which parameters survive a
            // save and reload.
            PrmObjFileIO.CreateSaveParameterList(freqData.Parameters, out paramList);

            foreach (var param in paramList)
            {
                stream.WriteLine(param);
            }

            // System information and the end-of-file lines come last, after all parameters, so
            // every data line comes before the end markers.
            foreach (var info in FileIOHelper.CreateSystemInfoDataList(false))
            {
                stream.WriteLine(info);
            }

            // ファイルの終端
            foreach (var eof in FileIOHelper.CreateEOF())
            {
                stream.WriteLine(eof);
            }
        }


        /// <summary>
        /// A6 FFTデータファイル 読出し処理
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="settings">設定情報</param>
        /// <param name="freqMeasurementDataList">実行値グラフデータ情報</param>
        /// <param name="fftMeasurementDataList">周波数特性グラフデータ情報</param>
        /// <param name="parameters">A6周波数特性固有パラメーター</param>
        /// <param name="exception">アクセス権限エラーexception情報</param>
        /// <returns>true 成功</returns>
        static bool ReadA6FFTFile(string filePath, Dictionary<string, List<string>> settings, List<List<string>> freqMeasurementDataList, List<List<string>> fftMeasurementDataList, List<SampleProject.Model.WaveGraphic.WaveGraphicData.LightParameter> parameters, ref Exception exception)
        {
            // isFcp5 decides whether lines that start with a digit are kept as parameters. The
            // comparison is case-sensitive. exception is cleared first so the caller can test it
            // after a false return.
            var isFcp5 = Path.GetExtension(filePath) == FreqFileExtentionFcp5;
            exception = null;

            try
            {
                // ファイル読出し
                using (var stream = new StreamReader(filePath))
                {
                    // The first line is read and thrown away before the loop. If no line can be
                    // read, the file is empty and is rejected with a log entry.
                    if (stream.ReadLine() == null)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "ファイルロードエラー:測定データ欠損 or 存在しない");
                        return false;
                    }

                    while (!stream.EndOfStream)
                    {
                        var line = stream.ReadLine();

                        // Lines starting with '#' are comments. A line whose first field is CSV
                        // END stops reading, so anything after it is ignored.
                        if (line.IndexOf("#") == 0)
                        {
                            continue;
                        }

                        var strs = line.Split(',');
                        if (strs[0] == FileHeaderCsvEnd)
                        {
                            break;
                        }

                        // A first field that starts with a digit marks a parameter line made of
                        // two integers and a value. It is kept only for .fcp5 files, where
                        // Parameter.GetId combines the two integers into one ID. int.Parse and
                        // long.Parse throw on bad text, which ends the read with false and a
                        // logged error.
                        if (Regex.IsMatch(strs[0], "^[0-9]")) // パナタームパラメーター
                        {
                            if (isFcp5)
                            {
                                var id = Parameter.GetId(int.Parse(strs[0]), int.Parse(strs[1]));

                                parameters.Add(new WaveGraphicData.LightParameter(id, Parameter.GetAnssrotment(id), Parameter.GetNo(id), string.Empty, string.Empty, false, true) { Value = long.Parse(strs[2]) });
                            }
                        }
                        else if (strs[0] == FileHeaderFreqGraphRef || strs[0] == FileHeaderFFTGraphRef)
                        {
                            // Reference rows of either kind are dropped in this format.
                            continue;
                        }
                        else if (strs[0] == FileHeaderFreqGraphData)
                        {
                            // A data row keeps every field after its key, so position 0 of each
                            // stored list is the first field after the key. The converter reads
                            // positions 1 to 3 of FFT rows and position 3 of FREQ rows.
                            var measurementDatas = strs.ToList();
                            measurementDatas.RemoveAt(0);
                            freqMeasurementDataList.Add(measurementDatas);
                        }
                        else if (strs[0] == FileHeaderFFTGraphData)
                        {
                            var measurementDatas = strs.ToList();
                            measurementDatas.RemoveAt(0);
                            fftMeasurementDataList.Add(measurementDatas);
                        }
                        else
                        {
                            // Any other key becomes a settings entry that holds the fields after
                            // it. If a key repeats, only the last line's fields remain, because
                            // the list is replaced rather than extended.
                            if (!settings.ContainsKey(strs[0]))
                            {
                                settings.Add(strs[0], new List<string>());
                            }

                            var settingData = strs.ToList();
                            settingData.RemoveAt(0);
                            settings[strs[0]] = settingData;
                        }
                    }
                }
            }
            catch (UnauthorizedAccessException ex)
            {
                exception = ex;
                P7Log.Print(P7LogTypes.Exception, "アクセス権限エラー" + " StackTrace:" + ex.StackTrace + "\n" + "Message:" + ex.Message);
                return false;
            }
            catch (Exception ex)
            {
                // Other failures are logged but leave exception null, which LoadA6FFTFile maps to
                // AnotherError instead of access denied.
                P7Log.Print(P7LogTypes.Exception, "ファイルロードエラー" + " StackTrace:" + ex.StackTrace + "\n" + "Message:" + ex.Message);
                return false;
            }

            return true;
        }

        /// <summary>
        /// A6 FFTデータファイル情報から周波数特性データ変換
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="settings">設定情報</param>
        /// <param name="freqMeasurementDataList">実行値グラフデータ情報</param>
        /// <param name="fftMeasurementDataList">周波数特性グラフデータ情報</param>
        /// <param name="parameters">A6周波数特性固有パラメーター</param>
        /// <param name="freqData">コンバート周波数特性データ</param>
        /// <param name="xRange">コンバート横軸表示範囲</param>
        /// <param name="gainRange">コンバートゲイングラフ表示範囲</param>
        /// <param name="phaseRange">コンバート位相グラフ表示範囲</param>
        /// <param name="frequencyFileViewState">コンバート周波数特性ファイル設定情報</param>
        /// <returns></returns>
        static FileLoadResult ConvertDataFromFileToInnerForA6FFT(string filePath, Dictionary<string, List<string>> settings, List<List<string>> freqMeasurementDataList, List<List<string>> fftMeasurementDataList, List<SampleProject.Model.WaveGraphic.WaveGraphicData.LightParameter> parameters, out FrequencyData freqData, out AxisRange xRange, out AxisRange gainRange, out AxisRange phaseRange, out FrequencyFileViewState frequencyFileViewState)
        {
            // The raw A6 collections are read by field position. A missing key, a short row or an
            // unparsable number throws, and the catch at the end clears freqData and returns
            // AnotherError.
            freqData = null;
            xRange = null;
            gainRange = null;
            phaseRange = null;
            frequencyFileViewState = null;

            try
            {
                // 基本情報
                var productId = string.Empty;
                var motorProductId = string.Empty;
                var serialNo = string.Empty;

                // SeriesInfoと照合して製品かを判断する
                if (!settings.ContainsKey(FileHedderModel2))
                {
                    return FileLoadResult.NonProductNoError;
                }

                // MODEL must have at least three fields. Field 2 is kept as productId when it is
                // not blank, and field 1 is the model checked below. A model that starts with the
                // FileHeaderMinasA text is turned away as another product before any SeriesInfo
                // lookup.
                if (!string.IsNullOrWhiteSpace(settings[FileHedderModel2][2]))
                {
                    productId = settings[FileHedderModel2][2];
                }

                if (settings[FileHedderModel2][1].IndexOf(FileHeaderMinasA) == 0)
                {
                    return FileLoadResult.NonProductNoError;
                }

                // ロード対象ファイルが製品かどうかはGetSeriesName関数を呼出して判定する。Get関数からnullが返された場合、別の製品と判断するようにしておく
                var key = settings[FileHedderModel2][1].Replace("_", string.Empty); // A6系ファイルではアンダーバーが余計に入る * fcd7ファイル時はProductIDからアンダーバーを消していない。読むときには作るときと同じ設定にしてパースを行う
                // The series lookup uses the model with its underscores removed; for example,
                // "AB_CD12" becomes "ABCD12". That stripped key, not productId, is what
                // FrequencyData and FrequencyParameter are built with below.
                if (string.IsNullOrWhiteSpace(SeriesInfo.Instance.GetSeriesName(key)))
                {
                    return FileLoadResult.NonProductNoError;
                }

                // MOTOR MODEL must be present. Field 0 becomes motorProductId and field 1 becomes
                // serialNo when they are not blank; otherwise they stay empty.
                if(!string.IsNullOrWhiteSpace(settings[FileHeaderMotorModel][0]))
                {
                    motorProductId = settings[FileHeaderMotorModel][0];
                }

                if(!string.IsNullOrWhiteSpace(settings[FileHeaderMotorModel][1]))
                {
                    serialNo = settings[FileHeaderMotorModel][1];
                }

                // 測定データ仮生成
                var measureNumber = FrequencyData.MaxMeasureNumber;
                
                // All four arrays are preallocated with MaxMeasureNumber entries, as in the A6
                // branch of LoadFcd7File. The data name comes from the file name without its
                // extension.
                freqData = new FrequencyData(WaveGraphicData.DataType.FrequencyChara, 0, Path.GetFileNameWithoutExtension(filePath), DateTime.Now, key, motorProductId, new double[measureNumber], new double[measureNumber], new double[measureNumber], new double[measureNumber], productId, serialNo, 0);

                // 周波数特性パラメーター情報
                var conditions = settings[FileHeaderFreqGraphCondition];

                // FREQ GRAPH CONDITION supplies the signal settings by position: field 1 is the
                // sampling-rate index, fields 2 and 3 are amplitude and offset, and field 6 is the
                // measurement mode. An index outside SamplingRates throws and fails the
                // conversion.
                freqData.FrequencyParameter = new FrequencyParameter(key, true)
                {
                    Amplitude = int.Parse(conditions[2]),
                    Offset = int.Parse(conditions[3])
                };
                
                freqData.FrequencyParameter.SelectedSamplingRate = freqData.FrequencyParameter.SamplingRates[int.Parse(conditions[1])];

                // 測定モード
                var mode = int.Parse(conditions[6]);

                // A mode value found in the dictionary selects its name. Any other value apart
                // from 3 leaves the constructor's default selection in place.
                if (freqData.FrequencyParameter.MeasurementModes.ContainsValue(mode))
                {
                    foreach (var key2 in freqData.FrequencyParameter.MeasurementModes.Keys)
                    {
                        if (freqData.FrequencyParameter.MeasurementModes[key2] == mode)
                        {
                            freqData.FrequencyParameter.SelectedMeasurementModeItem = key2;
                            break;
                        }
                    }
                }
                else
                {
                    if (conditions[6] == "3") // A6で相当する測定モード値が無い場合で、最終制御モードの行が3は、7を指すために最終制御モードを選択状態にする
                    {
                        foreach (var key3 in freqData.FrequencyParameter.MeasurementModes.Keys)
                        {
                            if (freqData.FrequencyParameter.MeasurementModes[key3] == 7)
                            {
                                freqData.FrequencyParameter.SelectedMeasurementModeItem = key3;
                                break;
                            }
                        }
                    }
                }

                var isFcd5 = Path.GetExtension(filePath) == FreqFileExtentionFcd5;
                // An .fcd5 file is accepted only when the resolved measurement mode is 0. freqData
                // is already built at this point, so it is still set when AnotherError comes back,
                // and LoadA6FFTFile then applies its range defaults to it.
                if (isFcd5 && freqData.FrequencyParameter.MeasurementMode != 0)
                {
                    return FileLoadResult.AnotherError;
                }

                // パラメータ作成
                var paramDef = WelvarexManager.Instance.GetParameterDB(freqData.AmpProductId);
                // Parameters come only from .fcp5 files, and only those found in the product's
                // definitions are kept. Each takes its name and unit from its definition, and a
                // temporary Parameter built from the definition supplies the display value and
                // input type. Parameters without a definition are dropped.
                foreach (var param in parameters)
                {
                    var def = paramDef.Where(x => x.Id == param.Id).FirstOrDefault();
                    if (def == null)
                    {
                        continue;
                    }
                    else
                    {
                        param.Name = def.Name;
                        param.Unit = def.Unit;

                        var prm = new Parameter(def, false, true);
                        prm.Value = param.Value;
                        param.DisplayValue = prm.DisplayValue;
                        param.InputType = prm.InputType;
                        freqData.Parameters.Add(param);
                    }
                }

                // Linear-motor names and units then override the definition values, using the
                // motor model read above.
                ConvertLinearParameter(freqData.Parameters, freqData.AmpProductId, motorProductId);

                // Measurement rows and the IO buffer are built only when FFT rows exist. Without
                // them, Datas stays empty.
                if (fftMeasurementDataList.Count > 0) // 演算用測定データ(FFT GRAPH DATA)
                {
                    foreach (var data in fftMeasurementDataList)
                    {
                        // Fields 1 to 3 of each FFT row become frequency, gain and phase, and
                        // field 0 is not read.
                        freqData.Datas.Add(new FrequencyData.MeasurementData(double.Parse(data[1]), double.Parse(data[2]), double.Parse(data[3])));
                    }

                    // The result array always has MaxMeasureNumber entries. Rows beyond the number
                    // of FREQ rows in the file stay 0, and more FREQ rows than that throw on the
                    // index.
                    var datas = new short[measureNumber];
                    var i = 0;

                    foreach (var strs in freqMeasurementDataList)
                    {
                        // After "#0x" is removed, the rest parses as a signed 16-bit hex value, so
                        // "00FF" gives 255 and "FFFF" gives -1.
                        datas[i] = short.Parse(strs[3].Replace("#0x", string.Empty), NumberStyles.HexNumber); // 0xFFFF表記のため、0xを消去してパースする
                        i++;
                    }

                    freqData.ResultDatas = datas.ToList();

                    // For .fcd5 files, the three parameter-based inputs are 0, since only .fcp5
                    // files load parameters. For other files each input is read from the loaded
                    // parameter with the given ID. The scale start is multiplied by its
                    // definition's IncreaseValue before the coefficient is computed.
                    var minimumScaleX = isFcd5 ? 0 : freqData.Parameters.Where(x => x.Id == 4000).FirstOrDefault().Value; // 1~5000Hz グラフでの横開始位置
                    var increaseValue = paramDef.Where(x => x.Id == 4000).FirstOrDefault().IncreaseValue;
                    var torqueSetting = isFcd5 ? 0 : freqData.Parameters.Where(x => x.Id == 1001000).FirstOrDefault().Value; // トルク指令のゲイン(% / V)
                    var encoderOutPut = isFcd5 ? 0 : freqData.Parameters.Where(x => x.Id == 16012000).FirstOrDefault().Value; // 出力チャンネルの分解能情報
                    var torqueRpmCoefficient = FrequencyData.CalcA6FileTorqueToRpmCoefficient(minimumScaleX * increaseValue, torqueSetting, encoderOutPut); // トルク・回転数変換係数
                    var convertCoefficient = FrequencyData.CalcA6UnitConvertCoefficient(true, false, 0); // 単位変換係数

                    int count;
                    // SelectedSamplingRate is a display string. If it is not a plain integer, the
                    // rate passed on is 0.
                    var rate = int.TryParse(freqData.FrequencyParameter.SelectedSamplingRate, out count) ? count : 0;

                    // A6 FFTファイルには時刻歴波形情報は無しだが、PCもCDも使用するので強制的に掛け合わせて波形データを作る
                    freqData.BuildA6IOBuffer(freqData.FrequencyParameter, torqueRpmCoefficient, convertCoefficient, rate);
                }

                // グラフ表示設定情報
                var freqGraphView = settings["FREQ GRAPH VIEW"];

                // グラフ表示設定情報：Gain軸最大、最小値(%)計算
                var gainAxisMax = int.Parse(freqGraphView[0]) * -1;
                // FREQ GRAPH VIEW must be present with at least nine fields: 0 and 1 are the gain
                // limits, 2 and 3 the phase limits, 4 and 5 the X offset and scale, 6 smoothing, 7
                // the cursor flag and 8 the cursor position. The gain fields are negated, so for
                // the check below the file must hold field 0 between 0 and 2000 and field 1
                // between -5000 and -1300.
                var gainAxisMin = int.Parse(freqGraphView[1]) * -1;
                // Inside the bounds, minRatio runs from 0 to 1 over 1300 to 5000, and the range
                // width is 120 * (1 - minRatio) + 40, so from 40 to 160. maxRatio places the top.
                // Example: gainAxisMax -1000 and gainAxisMin 1300 give maxRatio 0.5, minRatio 0,
                // width 160, top 160 - 80 = 80 and bottom 80 - 160 = -80. Values outside the
                // bounds leave gainRange null.
                if (gainAxisMax <= 0 && gainAxisMax >= -2000 && gainAxisMin >= 1300 && gainAxisMin <= 5000)
                {
                    double maxRatio = (2000f + gainAxisMax) / 2000f;
                    double minRatio = (gainAxisMin - 1300f) / 3700f;
                    var range = 120 * (1 - minRatio) + 40;
                    var minValue = range * -1;
                    var maxSpec = range - (range * maxRatio);
                    if (maxSpec > range)
                    {
                        maxSpec = range;
                    }

                    var minSpec = maxSpec - range;
                    if (minSpec < minValue)
                    {
                        minSpec = minValue;
                    }

                    // The int casts truncate both limits toward zero.
                    gainRange = new AxisRange((int)minSpec, (int)maxSpec);
                }

                // グラフ表示設定情報：Phase軸最大、最小値(%)計算
                var phaseAxisMax = int.Parse(freqGraphView[2]) * -1;
                var phaseAxisMin = int.Parse(freqGraphView[3]) * -1;
                // Phase uses the same scheme with a width of 180 to 720 over 280 to 1110. Example:
                // phaseAxisMax 0 and phaseAxisMin 280 give maxRatio 1, minRatio 0, width 720, top
                // 0 and bottom -720.
                if (phaseAxisMax <= 0 && phaseAxisMax >= -2000 && phaseAxisMin >= 280 && phaseAxisMin <= 1110)
                {
                    double maxRatio = (2000f + phaseAxisMax) / 2000f;
                    double minRatio = (phaseAxisMin - 280f) / 830f;
                    var range = 540 * (1 - minRatio) + 180;
                    var minValue = range * -1;
                    var maxSpec = range - (range * maxRatio);
                    if (maxSpec > range)
                    {
                        maxSpec = range;
                    }

                    var minSpec = maxSpec - range;
                    if (minSpec < minValue)
                    {
                        minSpec = minValue;
                    }

                    phaseRange = new AxisRange((int)minSpec, (int)maxSpec);
                }

                // グラフ表示設定情報：周波数特性グラフ 横軸最大最小値位置設定
                var offsetValue = int.Parse(freqGraphView[4]); // グラフ横軸(％)下限指定値
                var maxSacleValue = int.Parse(freqGraphView[5]); // グラフ横軸スケール(倍率)
                // The X limits sit on a log scale: start = offset * scale / 1000, and the limits
                // are 10 raised to -start / scale and to (5000 - start) / scale, each rounded up.
                // Example: offset 0 and scale 2500 give 1 and 100, while offset -1000 and scale
                // 2000 give start -2000 and limits 10 and ceil(10^3.5) = 3163. Outside the bounds,
                // xRange stays null.
                if (maxSacleValue >= 1600 && maxSacleValue < 5000 && offsetValue >= -2060 && offsetValue <= 200)
                {
                    var start = offsetValue * maxSacleValue / 1000f;
                    var min = (int)Math.Ceiling(Math.Pow(10, (-start) / (double)maxSacleValue));
                    var max = (int)Math.Ceiling(Math.Pow(10, (5000f - start) / (double)maxSacleValue));
                    xRange = new AxisRange(min, max);
                }

                // グラフ表示設定情報：平滑化設定
                frequencyFileViewState = new FrequencyFileViewState();

                // Smoothing is clamped to the range 1 to 25 here, whereas the .fcd7 loader rejects
                // values outside that range.
                frequencyFileViewState.Smoothing = int.Parse(freqGraphView[6]);
                if (frequencyFileViewState.Smoothing < 1)
                {
                    frequencyFileViewState.Smoothing = 1;
                }
                else if (frequencyFileViewState.Smoothing > 25)
                {
                    frequencyFileViewState.Smoothing = 25;
                }

                // グラフ表示設定情報：1本カーソル表示設定
                frequencyFileViewState.IsViewCursor = int.Parse(freqGraphView[7]) > 0;

                // The cursor position is a log-scale index: for 1 to 3410 the cursor takes the
                // frequency of Datas row ceil(10^(position / 1000)). Example: 2000 selects row
                // 100, and 3410 selects row 2571. A position outside that range hides the cursor
                // even if field 7 asked for it, and a row past the end of Datas throws and fails
                // the conversion.
                var cursor1Position = int.Parse(freqGraphView[8]);
                if (cursor1Position >= 1 && cursor1Position <= 3410)
                {
                    var position = (int)Math.Ceiling(Math.Pow(10, cursor1Position / 1000f));
                    frequencyFileViewState.CursorValue = freqData.Datas[position].Frequency;
                }
                else
                {
                    frequencyFileViewState.IsViewCursor = false;
                }
            }
            catch (Exception ex)
            {
                // freqData is cleared, so LoadA6FFTFile skips its range defaults for a failed
                // conversion.
                freqData = null;
                P7Log.Print(P7LogTypes.Exception, "ファイルロードエラー" + " StackTrace:" + ex.StackTrace + "\n" + "Message:" + ex.Message);
                return FileLoadResult.AnotherError;
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// ロード周波数特性ロード時のパラメータ情報をロードデータ情報で置き換える
        /// </summary>
        /// <param name="productId">製品プロダクトID</param>
        /// <param name="parameters">読込ロードデータ情報</param>
        /// <param name="motorProductId">読込みモータプロダクトID</param>
        private static void UpdateLoadLightParameters(string productId, List<SampleProject.Model.WaveGraphic.WaveGraphicData.LightParameter> parameters, string motorProductId)
        {
            // Every loaded parameter gets a name, unit, display value and input type from the
            // product's definitions, and linear-motor overrides are applied after that. paramDef
            // may be null, in which case every parameter goes through the placeholder path.
            var paramDef = WelvarexManager.Instance.GetParameterDB(productId); // パラメーター定義ファイルを取得

            foreach (var param in parameters)
            {
                var def = paramDef != null ? paramDef.FirstOrDefault(x => x.Id == param.Id) : null;
                if (def == null) // デフォルトファイルから合致するデータがない場合、無効扱いとして初期化
                {
                    // Without a definition, a placeholder Parameter is built from the parameter's
                    // own ID, name and value. The parameter stays in the list and still gets a
                    // display value and input type.
                    var item = new Parameter(param.Id, -1, -1, -1, 0, param.Name, "-", string.Empty, "-", 0, 0, param.Value, 0, 0, param.Name, string.Empty, 1, 0, 0, 0, 0, 0, 0, 0, 1, 0, 1, 0, 0, 0, 0, 0, 0, 0, string.Empty, 0, 0);

                    param.Name = item.Name;
                    param.Unit = item.Unit;

                    var prm = new Parameter(item, false, true);
                    prm.Value = param.Value;
                    param.DisplayValue = prm.DisplayValue;
                    param.InputType = prm.InputType;
                }
                else
                {
                    // A disabled definition keeps the value but shows the manufacturer-use label
                    // with "-" as its unit, instead of the definition's name.
                    if (def.IsEnable) // 読出したパラメーターIDがFCD周波数特性データのパラメーター定義ファイルと合致する場合は読出したパラメーターID置き換え
                    {
                        param.Name = def.Name;
                        param.Unit = def.Unit;
                    }
                    else
                    {
                        param.Name = Resources.ForManufacturerUse;
                        param.Unit = "-";
                    }

                    // The display value always comes from a fresh Parameter built on the
                    // definition, so the raw value is formatted by that definition's rules.
                    var prm = new Parameter(def, false, true);
                    prm.Value = param.Value;
                    param.DisplayValue = prm.DisplayValue;
                    param.InputType = prm.InputType;
                }
            }

            // The linear overrides run after the definitions, so they take effect for any ID
            // present in both.
            ConvertLinearParameter(parameters, productId, motorProductId);
        }

        /// <summary>
        /// リニア接続時のパラメーター置き換え処理
        /// </summary>
        /// <param name="parameter">パラメーター</param>
        /// <param name="productId">製品プロダクトID</param>
        /// <param name="motorProductId">モータプロダクトID</param>
        private static void ConvertLinearParameter(List<SampleProject.Model.WaveGraphic.WaveGraphicData.LightParameter> parameter, string productId, string motorProductId)
        {
            // Only linear amplifiers are changed. The motor type comes from the motor product ID
            // and selects a per-type definition list; if that list is missing, nothing changes.
            if (SeriesInfo.Instance.IsLinearAmp(productId))
            {
                var type = MotorProductIdConverter.GetMotorTypeValue(motorProductId);

                var defDic = WelvarexManager.Instance.GetMotorTypeParameterDB(productId, (byte)type);
                if (defDic != null)
                {
                    // The list is keyed by ID for lookup, and ToDictionary throws if two entries
                    // share an ID.
                    var dic = defDic.ToDictionary(x => x.Id);

                    foreach (var item in parameter)
                    {
                        MotorTypeParameter motorTypeParameter;
                        if (dic.TryGetValue(item.Id, out motorTypeParameter))
                        {
                            item.Name = motorTypeParameter.Name;
                            item.Unit = motorTypeParameter.Unit;

                            // For enum parameters, the display text is read again from the motor
                            // type's SelectItems, using the raw value as the index.
                            if (item.InputType == InputTypes.ENUM)
                            {
                                item.DisplayValue = motorTypeParameter.SelectItems[item.Value];
                            }
                        }
                    }
                }
            }
        }
        #endregion プライベート メソッド

        #region ファイル読込時FFT表示周波数設定調整処理
        /// <summary>
        /// Used after A6 loading: an amplitude outside its limits becomes 50 and an offset outside
        /// its limits becomes 0, and the speed-loop mode then adds a combined check.
        /// SelectedMeasurementModeItem must be a key of MeasurementModes, or the lookup throws.
        /// </summary>
        static void DefaultIfOutOfRangeForA6(FrequencyData frequencyData)
        {
            var fp = frequencyData.FrequencyParameter;
            
            fp.Amplitude = GetRangeValue(fp.Amplitude, fp.AmplitudeMinimum, fp.AmplitudeMaximum, 50);
            fp.Offset = GetRangeValue(fp.Offset, fp.OffsetMinimum, fp.OffsetMaximum, 0);

            var mode =fp.MeasurementModes[fp.SelectedMeasurementModeItem];

            if(mode == 0) // 速度ループ制御モードの場合         
            {
                // In mode 0, the sum of the absolute amplitude and offset must stay within
                // AmplitudeOffsetMax. Otherwise the offset is reset to 0. If the sum is in range,
                // the offset is kept.
                var sum = Math.Abs(fp.Amplitude) + Math.Abs(fp.Offset);
                // Example: with AmplitudeOffsetMax 100, amplitude 80 and offset -30 give a sum of
                // 110, so the offset drops to 0 and the amplitude is kept. The lower bound for the
                // sum is OffsetMinimum.
                fp.Offset = (sum >= fp.OffsetMinimum && sum <= fp.AmplitudeOffsetMax) ? fp.Offset : 0;
            }
        }
        /// <summary>
        /// Used after A7 data is loaded from an .fcd7 file. The chirp frequency limits are checked
        /// in every mode, then the measurement mode decides which signal values are checked, and
        /// modes not in the table go to SetOtherMode.
        /// </summary>
        static void DefaultIfOutOfRangeForA7(FrequencyData frequencyData)
        {
            var fp = frequencyData.FrequencyParameter;

            // 共通動作
            if (fp.TestSignals[fp.TestSignalSelectedItem] == 1) // 測定信号：チャープ 
            {
                // Start is checked first, so End's lower bound uses the corrected start. Example
                // with EndFrequencyLimit 1000: a start of 1500 becomes 0, an end of 50 then stays
                // because it lies in 1 to 1000, and an end of 0 would become 100.
                fp.StartFrequency = GetRangeValue(fp.StartFrequency, 0, fp.EndFrequencyLimit - 1, 0);
                fp.EndFrequency = GetRangeValue(fp.EndFrequency, fp.StartFrequency + 1, fp.EndFrequencyLimit, 100); 
            }


            // The table maps three measurement modes to their handlers and is rebuilt on every
            // call. The selected mode's integer value is cast to FftMeasureMode to find the
            // handler.
            var measurementModeDic = new Dictionary<FftMeasureMode, FuncParamDelegate>()
            {
                { FftMeasureMode.Speed_Loop, SetSpeedCloseLoopMode },
                { FftMeasureMode.TorqueSpeedPosicClosedLoop, SetTorqueSpeedPosClosedLoopMode },
                { FftMeasureMode.Manual, SetManualMode },
            };

            var key = (FftMeasureMode)fp.MeasurementModes[fp.SelectedMeasurementModeItem];

            FuncParamDelegate func;
            if(measurementModeDic.TryGetValue(key, out func))
            {
                func(fp);
            }
            else
            {
                SetOtherMode(fp);
            }
        }

        // 関数セット
        #region 

        // 速度制御モード
        static void SetSpeedCloseLoopMode(FrequencyParameter fp)
        {
            // The speed loop checks only input signal 1: the amplitude falls back to 50 and the
            // offset to 0 when outside their limits.
            fp.InputSignal1AmplitudeValue = GetRangeValue(fp.InputSignal1AmplitudeValue, fp.InputSignal1AmplitudeMin, fp.InputSignal1AmplitudeMax, 50);
            fp.InputSignal1OffsetValue = GetRangeValue(fp.InputSignal1OffsetValue, fp.InputSignal1OffsetMin, fp.InputSignal1OffsetMax, 0);
        }
        // トルク・速度・位置閉ループ
        static void SetTorqueSpeedPosClosedLoopMode(FrequencyParameter fp)
        {
            // The closed loop checks both inputs, and input 2's amplitude falls back to 1 rather
            // than 0.
            fp.InputSignal1AmplitudeValue = GetRangeValue(fp.InputSignal1AmplitudeValue, fp.InputSignal1AmplitudeMin, fp.InputSignal1AmplitudeMax, 50);
            fp.InputSignal1OffsetValue = GetRangeValue(fp.InputSignal1OffsetValue, fp.InputSignal1OffsetMin, fp.InputSignal1OffsetMax, 0);
        
            fp.InputSignal2AmplitudeValue = GetRangeValue(fp.InputSignal2AmplitudeValue, fp.InputSignal2AmplitudeMin, fp.InputSignal2AmplitudeMax, 1);
            fp.InputSignal2OffsetValue = GetRangeValue(fp.InputSignal2OffsetValue, fp.InputSignal2OffsetMin, fp.InputSignal2OffsetMax, 0);
        }
        // 手動モード(トルク・速度・位置開閉ループ時のデフォルト値あり)
        static void SetManualMode(FrequencyParameter fp)
        {
            // The disturbance-torque test signals use input 2 with a fixed amplitude range of 0 to
            // 1000. Every other manual signal uses input 1.
            if (fp.ManualSelectTestSignal == FftSelectTestSignals.PreFilterDisturbanceTorque
                || fp.ManualSelectTestSignal == FftSelectTestSignals.PostFilterDisturbanceTorque)
            {
                fp.InputSignal2AmplitudeValue = GetRangeValue(fp.InputSignal2AmplitudeValue, 0, 1000, 1);
                fp.InputSignal2OffsetValue = GetRangeValue(fp.InputSignal2OffsetValue, fp.InputSignal2OffsetMin, fp.InputSignal2OffsetMax, 0);
            }
            else
            {

                // Analog input command widens input 1 to the full signed 16-bit range: 32767 as
                // the maximum for amplitude and offset, and -32768 as the offset minimum. The
                // amplitude's lower limit is 0 for every manual signal.
                var inputSignal1AmplitudeMax = fp.ManualSelectTestSignal == FftSelectTestSignals.AnalogInputCommand ? 32767 : fp.InputSignal1AmplitudeMax; 
                var inputSignal1OffsetMax = fp.ManualSelectTestSignal == FftSelectTestSignals.AnalogInputCommand ? 32767 : fp.InputSignal1OffsetMax;
                var inputSignal1OffsetMin = fp.ManualSelectTestSignal == FftSelectTestSignals.AnalogInputCommand ? -32768 : fp.InputSignal1OffsetMin;

                fp.InputSignal1AmplitudeValue = GetRangeValue(fp.InputSignal1AmplitudeValue, 0, inputSignal1AmplitudeMax, 50);
                fp.InputSignal1OffsetValue = GetRangeValue(fp.InputSignal1OffsetValue, inputSignal1OffsetMin, inputSignal1OffsetMax, 0);
            }
        }

        /// <summary>
        /// A mode without its own handler checks only input signal 2 and leaves input 1 as loaded.
        /// </summary>
        static void SetOtherMode(FrequencyParameter fp)
        {
            fp.InputSignal2AmplitudeValue = GetRangeValue(fp.InputSignal2AmplitudeValue, fp.InputSignal2AmplitudeMin, fp.InputSignal2AmplitudeMax, 1);
            fp.InputSignal2OffsetValue = GetRangeValue(fp.InputSignal2OffsetValue, fp.InputSignal2OffsetMin, fp.InputSignal2OffsetMax, 0);
        }

        #endregion

        /// <summary>
        /// Returns the value when it lies between min and max inclusive, and the default otherwise;
        /// it does not clamp. Example: GetRangeValue(120, 0, 100, 50) gives 50, not 100, and if min
        /// is greater than max every value yields the default.
        /// </summary>
        static T GetRangeValue<T>(T value, T min, T max, T defaultValue)
            where T : IComparable<T>
        {
            if (value.CompareTo(min) >= 0 && value.CompareTo(max) <= 0)
            {
                return value;
            }
            return defaultValue;
        }

        /// <summary>
        /// The signature shared by the mode handlers in the table that DefaultIfOutOfRangeForA7
        /// builds.
        /// </summary>
        delegate void FuncParamDelegate(FrequencyParameter fp);
        #endregion
    }
}
