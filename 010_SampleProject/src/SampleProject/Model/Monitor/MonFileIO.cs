/*
 * Loads and saves servo-amplifier monitor logs in two text formats, and keeps a binary temp file
 * of every sample for each amplifier. LoadMonitorFileForMon7 reads a sectioned CSV that holds
 * several amplifiers, and LoadMonitorFileForMon5 reads a single-amplifier log. Both build replay
 * dummy amplifiers, fill their monitor items with graph points and append each decoded sample to
 * that amplifier's temp file. SaveMonitorFileForMon7 writes the .mon7 layout back, taking the
 * first 100 samples from memory and reading later ones back from the temp file. All these methods
 * share the static tempFileList, so an amplifier's entry and file must exist before any write or
 * read can reach it.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Resources;
using System.IO;
using System.Collections;
using System.Text;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.Monitor;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.ParameterSettings;
using System.Text.RegularExpressions;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Logs;
using System.Globalization;

namespace SampleProject.Model.Monitor
{
    /// <summary>
    /// モニタ画面入出力クラス
    /// </summary>
    public class MonFileIO
    {
        /// <summary>
        /// Caption row written right after the [Parameter Setting] marker. It begins with '#', so
        /// the loader skips it and reads each parameter row purely by position as amp index,
        /// parameter Id and value.
        /// </summary>
        private const string FileHeaderParameterSettingColum = "#AmpNo,ParameterId,Value";
        /// <summary>
        /// Caption row for the [High/Low Target] section, skipped on load because of its leading
        /// '#'. Each data row below it holds an amp index followed by the target pin numbers.
        /// </summary>
        private const string FileHeaderHighLowTargetColum = "#AmpNo,SI No.,SI No.,SI No.";
        /// <summary>
        /// Leading columns of the log data caption row. The loader skips it because it starts with
        /// '#', so data columns are found by position rather than by these names.
        /// </summary>
        private const string LogHeader =
            "#PlotNo,アンプ番号,Date,制御モード,アンプ指令位置偏差,エンコーダ指令位置偏差,外部スケール指令位置偏差,アンプパルス総和,エンコーダパルス総和,外部スケールパルス総和,エンコーダ1回転データ," +
            "エンコーダ回転数,実速度,トルク指令,負荷率,回生負荷率,電源電圧値,アンプ内温度,エンコーダステータス,外部スケール絶対位置,外部スケールステータス,警告番号,エラー番号,アンプディレーティングモニタ," +
            "指令圧力,実圧力,圧力偏差,X3-IN1(Physical),X3-IN2(Physical),X3-OUT(Physical)";
        /// <summary>
        /// Suffix pieces for the X4 captions built in SaveMonitorFileForMon7. For input 1 the
        /// pieces join to X4-IN1(Physical),X4-IN1(Count): one caption for the level column and one
        /// for the on/off count column that follow each pin in a data row.
        /// </summary>
        private const string FileHeaderLogDataColumCount = "(Count)";
        private const string FileHeaderLogDataColumPhysicalIN = "(Physical),X4-IN";
        private const string FileHeaderLogDataColumPhysicalOut = "(Physical),X4-Out";
        /// <summary>
        /// Only this extension is accepted by LoadMonitorFileForMon7. The path's extension is
        /// lowercased before the comparison, so .MON7 also passes.
        /// </summary>
        private const string MoniterFileExtension = ".mon7";

        /// <summary>
        /// Section markers. A line starting with '[' is compared against these and switches the
        /// parser mode, and the rows that follow are read in that mode until the next marker.
        /// </summary>
        private const string FileHeaderDispSetting = "[Disp Setting]";
        private const string FileHeaderHighLowTarget = "[High/Low Target]";
        private const string FileHeaderLogData = "[Log Data]";
        private const string FileHeaderMonitorDispHeader = "[Monitor Disp Header]";
        private const string FileHeaderParameterSetting = "[Parameter Setting]";
        /// <summary>
        /// First field of the mon5 row whose second field holds the product number and the serial,
        /// separated by a space.
        /// </summary>
        private const string FileHeaderAmpName = "Amp Name";
        private const string FileHeaderDispName = "DisplayName";
        private const string FileHeaderEnableStatus = "EnableStatus";
        private const string FileHeaderInterval = "Interval";
        private const string FileHeaderLogDataColumLogic = "Logic";
        /// <summary>
        /// Written after the other per-amp rows of [Disp Setting]. On load, the MOTOR PRODUCT ID
        /// row is where the replay amps are created, so the ProductNo, SerialNumber and DisplayName
        /// rows must come before it.
        /// </summary>
        private const string FileHeaderMotorProductId = "MOTOR PRODUCT ID";
        private const string FileHeaderMotorSerial = "MOTOR SERIAL";
        private const string FileHeaderProductNo = "ProductNo";
        private const string FileHeaderSerialNumber = "SerialNumber";
        private const string FileHeaderSeriesName = "SeriesName";
        private const string FileHeaderToolVersionMonFile = "ToolVersion";

        private const string FileHeaderLogDataColumX4IN = "X4-IN";
        private const string FileHeaderLogDataColumX4OUT = "X4-OUT";
        private const string FileHeaderLogDataColumX7Pin = "X7-Pin1,X7-Pin2,[blank],";
        /// <summary>
        /// First field of the optional first row under [Log Data]. The remaining fields list the
        /// variable numbers in the same order as the value columns of each log row.
        /// </summary>
        private const string FileHeaderLogDataAnalogOrder = "AnalogOrder";
        /// <summary>
        /// Rows starting with either CPU VER marker are skipped inside [Disp Setting]. A row
        /// starting with CSV END is not added to the log rows.
        /// </summary>
        private const string FileHeaderCpuVer = "CPU VER";
        private const string FileHeaderCpuVerExt = "CPU VER EXT";
        private const string FileHeaderCsvEnd = "CSV END";

        /// <summary>
        /// Divisors that turn the mon5 torque and load-rate text into the integer units kept in the
        /// amp state. A file value of 1 becomes 20 for torque and 5 for load rate, and the int cast
        /// truncates the result.
        /// </summary>
        private const double ScalingTorque = 0.05;
        private const double ScalingLoadRate = 0.2;

        /// <summary>
        /// The unselected-signal label, read from the resources for several cultures, so a mon5
        /// target label saved under any of these languages is recognised as "no target". A culture
        /// without its own resource string gets the resource manager's fallback string.
        /// </summary>
        private static readonly List<string> NoSelecteds = new List<string>()
        {
            new ResourceManager("SampleProject.Properties.Resources", typeof(MonFileIO).Assembly).GetString("MonitorSignalUnselectedLabel", new CultureInfo("ja-JA")),
            new ResourceManager("SampleProject.Properties.Resources", typeof(MonFileIO).Assembly).GetString("MonitorSignalUnselectedLabel", new CultureInfo("zh-CN")),
            new ResourceManager("SampleProject.Properties.Resources", typeof(MonFileIO).Assembly).GetString("MonitorSignalUnselectedLabel", new CultureInfo("ko-KR")),
            new ResourceManager("SampleProject.Properties.Resources", typeof(MonFileIO).Assembly).GetString("MonitorSignalUnselectedLabelForA6", new CultureInfo("en-US"))
        };

        /// <summary>
        /// Shared by every method here, with one entry per amplifier found by comparing Amp with
        /// ==. Each entry holds the temp file path and its reader and writer streams. Lookups take
        /// the first match, and only RemoveTempFile drops an entry from the list.
        /// </summary>
        static List<MonitorPageVm.TempFileStream> tempFileList = new List<MonitorPageVm.TempFileStream>();

        /// <summary>
        /// モニタファイル読込
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <param name="fileRecordDate">ログ採取日時</param>
        /// <param name="singlLabelType">信号ラベルの種類</param>
        /// <param name="monitorDisplayTypes">モニタ表示種類(Display or Setting)</param>
        /// <returns>読込結果</returns>
        public static FileLoadResult LoadMonitorFileForMon7(string filePath, ref List<ServoAmp> replayAmpList, ref DateTime fileRecordDate, SignalLabelType singlLabelType, MonitorDisplayTypes monitorDisplayTypes)
        {
            //ファイル拡張子が.mon7以外
            if (Path.GetExtension(filePath).ToLower() != MoniterFileExtension)
            {
                // Rejected before the file is opened, so replayAmpList and fileRecordDate are left
                // as the caller passed them.
                return FileLoadResult.AnotherError;
            }

            // Parse state kept across lines. mode is the current section; head gathers parameter
            // rows and list gathers log rows, so both can be validated after the whole file is
            // read.
            var mode = MonitorReadSection.Unknown;
            var head = new List<string[]>();
            var list = new List<string[]>();
            // One list of saved monitor items per replay amp, indexed by the amp number used in
            // the log rows.
            var loadValueList = new List<List<MonitorItem>>();
            string[] productNoArray = new string[0], serialNoArray = new string[0], displayNames = new string[0];
            string[] enableStatuses = new string[0];
            int interval = 0;

            // ログ採取日時の初期化
            fileRecordDate = DateTime.Now;

            using (StreamReader reader = new StreamReader(filePath))
            {
                while (reader.ReadLine() is string line)
                {
                    // Comment rows are dropped, including every caption row that the save method
                    // writes.
                    if (line.Substring(0, 1) == "#")
                    {
                        continue;
                    }

                    if (line.Substring(0, 1) == "[")
                    {
                        // The line must equal the marker exactly, with nothing after it.
                        if (line == FileHeaderDispSetting)
                        {
                            mode = MonitorReadSection.DispSetting;
                        }
                        else if (line == FileHeaderParameterSetting)
                        {
                            mode = MonitorReadSection.ParameterSetting;
                        }
                        else if (line == FileHeaderHighLowTarget)
                        {
                            mode = MonitorReadSection.HighLowTarget;
                        }
                        else if (line == FileHeaderLogData)
                        {
                            // All per-amp rows of [Disp Setting] must have given the same number
                            // of entries. This check relies on that section coming before [Log
                            // Data].
                            if ((productNoArray.Length != enableStatuses.Length)
                                || (productNoArray.Length != displayNames.Length))
                            {
                                return FileLoadResult.AnotherError;
                            }
                            else
                            {
                                // Runs only for amps already built from the MOTOR PRODUCT ID row.
                                // The interval must be one of the configured sampling cycles; with
                                // no amps, the loop body never runs and the interval goes
                                // unchecked.
                                foreach (var amp in replayAmpList)
                                {
                                    if (WelvarexManager.Instance.SamplingCycles.Any(x => x.Cycle == interval) == false)
                                    {
                                        return FileLoadResult.DataBlankError;
                                    }

                                    // Each replay amp gets the file's interval and a new temp file
                                    // registered in tempFileList. LoadLogDataMon7 writes every
                                    // sample into that file, and SaveMonitorFileForMon7 later
                                    // reads it back beyond the 100th sample.
                                    amp.MonitorMeasuredData.SamplingCycle = interval;
                                    tempFileList.Add(new MonitorPageVm.TempFileStream() { Amp = amp});
                                    tempFileList.Last().CreateTempFile();
                                }

                                // ログ項目出力用の領域作成
                                foreach (var amp in replayAmpList)
                                {
                                    // Built in the same order and with the same filter as in
                                    // SaveMonitorFileForMon7, so entry n matches amp number n
                                    // written in each log row.
                                    var itemList = new List<MonitorItem>();
                                    itemList.AddRange(amp.MonitorItemInternal.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                                    itemList.AddRange(amp.MonitorItemEncorderInfo.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                                    itemList.AddRange(amp.MonitorItemPulse.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                                    loadValueList.Add(itemList);
                                }
                            }
                            // Set even when there are no amps, so the log rows are still
                            // collected.
                            mode = MonitorReadSection.LogData;
                        }
                        else
                        {
                            // Rows under an unrecognised marker are read but ignored, because the
                            // switch below has no case for Unknown.
                            mode = MonitorReadSection.Unknown;
                        }
                    }
                    else
                    {
                        // Plain comma split with no quoting, so a field such as a display name
                        // must not contain a comma or every later column shifts.
                        var items = line.Split(',');
                        var result = FileLoadResult.Success;
                        switch (mode)
                        {
                            case MonitorReadSection.DispSetting:
                                // Version rows share this section but carry no settings, so they
                                // are not passed on.
                                if (items[0] != FileHeaderCpuVer && items[0] != FileHeaderCpuVerExt)
                                {
                                    // The current interval is passed in, so rows other than
                                    // Interval leave it unchanged.
                                    result = LoadDispSetting(items, ref productNoArray, ref serialNoArray, ref displayNames, ref enableStatuses, out interval, interval, replayAmpList, singlLabelType, monitorDisplayTypes);
                                }
                                break;
                            case MonitorReadSection.ParameterSetting:
                                // Parameter rows are only stored here. They are counted per amp
                                // and applied after the whole file has been read.
                                head.Add(items);
                                break;
                            case MonitorReadSection.HighLowTarget:
                                // Applied at once, so it needs the amps created earlier in [Disp
                                // Setting]; an amp number beyond them fails the load.
                                result = LoadHighLowTarget(items, replayAmpList);
                                break;
                            case MonitorReadSection.LogData:
                                // Every other row of the section is kept for later validation and
                                // decoding.
                                if (items[0] != FileHeaderCsvEnd)
                                {
                                    list.Add(items);
                                }
                                break;
                        }
                        // The first failing row ends the load. Amps already added and temp files
                        // already registered stay as they are.
                        if (result != FileLoadResult.Success)
                        {
                            return result;
                        }
                    }
                }
            }

            // When present, the AnalogOrder row is taken off the log rows, so only sample rows
            // reach the checks and decoding below. When it is absent, analogOrders stays null and
            // LoadLogDataMon7 uses its built-in variable order.
            string[] analogOrders = null;
            if (list.Count > 0 && list[0].Length != 0 && list[0][0] == FileHeaderLogDataAnalogOrder)
            {
                if (list[0].Length < 2)
                {
                    return FileLoadResult.AnotherError;
                }

                analogOrders = list[0].Skip(1).ToArray();

                list.RemoveAt(0);
            }

            // Checks each amp index before anything is applied. int.Parse throws FormatException
            // on a non-numeric amp or plot field, and that exception leaves this method instead of
            // becoming a FileLoadResult.
            for (int i = 0; i < replayAmpList.Count; i++)
            {
                // Gathers this amp's parameter rows. Their count must equal the number of IO
                // parameters of the amp's first child, the same set the save method writes, or the
                // load ends with DataBlankError.
                var ampSetting = new List<string[]>();
                foreach (var paramread in head)
                {
                    if (int.Parse(paramread[0]) == i)
                    {
                        ampSetting.Add(paramread);
                    }
                }
                //IOのパラメータ数と比較
                if (replayAmpList[i].Childs[0].SettingParameters.Where(x => x.IsIo).Count() != ampSetting.Count)
                {
                    return FileLoadResult.DataBlankError;
                }

                // Collects the plot number (first column) of every log row whose amp column is i,
                // in file order.
                var highLowTargets = new List<int>();
                foreach (var targetPin in list)
                {
                    if (i == int.Parse(targetPin[1]))
                    {
                        highLowTargets.Add(int.Parse(targetPin[0]));
                    }
                }
                int count = 0;

                // Plot numbers must run 0, 1, 2, ... with no gap or repeat. For rows 0, 1, 3 the
                // check fails at 3, because count is 2 there.
                foreach (var val in highLowTargets)
                {
                    if (count != val)
                    {
                        return FileLoadResult.DataBlankError;
                    }
                    count++;
                }
            }

            // アンプパラメータ設定
            var result2 = FileLoadResult.Success;
            // Parameters are applied only after every amp has passed the checks above, and each
            // one updates both the setting copy and the display copy.
            foreach (var val in head)
            {
                result2 = LoadParameterSetting(val, replayAmpList);
                if (result2 != FileLoadResult.Success)
                {
                    return result2;
                }
            }

            // Rows are decoded in file order. Each one adds graph points, appends a record to the
            // amp's temp file and advances that amp's sample count.
            foreach (var val in list)
            {
                result2 = LoadLogDataMon7(analogOrders, val, loadValueList, replayAmpList, interval, ref fileRecordDate);
                if (result2 != FileLoadResult.Success)
                {
                    return result2;
                }
            }

            // Places the monitor item of each high/low target pin into the matching slot of
            // SelectedDigitalGraphItems, which InitAmpMonitorArray filled with three placeholders.
            // A target stored as 0 finds an item only if one has PinNo 0; otherwise its slot keeps
            // the placeholder.
            foreach (var amp in replayAmpList)
            {
                // ファイル記録対象ピンの記録データ分析
                for (int i = 0; i < amp.MonitorMeasuredData.HighLowCountTarget.Count; i++)
                {
                    var pinNo = amp.MonitorMeasuredData.HighLowCountTarget[i];
                    var item = amp.MonitorItemPhysicStatus.FirstOrDefault(x => x.PinNo == pinNo && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));
                    if (item != null)
                    {
                        amp.SelectedDigitalGraphItems[i] = item;
                    }
                }
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// モニタファイル読込
        /// </summary>
        /// <param name="filePath">ファイルパス</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <param name="fileRecordDate">ログ採取日時</param>
        /// <param name="selectAmp">親モニタ画面で現在選択中のアンプ情報</param>
        /// <param name="singlLabelType">信号ラベルの種類</param>
        /// <param name="monitorDisplayTypes">モニタ表示種類(Display or Setting)</param>
        /// <returns>読込結果</returns>
        public static FileLoadResult LoadMonitorFileForMon5(string filePath, List<ServoAmp> replayAmpList, ref DateTime fileRecordDate, ServoAmp selectAmp, SignalLabelType singlLabelType, MonitorDisplayTypes monitorDisplayTypes)
        {
            // A mon5 file holds one amplifier, so intervals and productNoArray end up with at most
            // one element. teatPlotStart records the plot number of each log row for the sequence
            // check after reading.
            MonitorReadSection mode = MonitorReadSection.Unknown;
            // Replaced by the date column of the row whose plot number is 0, if there is one.
            fileRecordDate = DateTime.Now;

            int[] intervals = new int[0];
            string line;
            string[] productNoArray = new string[0];
            string[] displayNames = new string[0];

            List<int> teatPlotStart = new List<int>();

            using (var reader = new System.IO.StreamReader(filePath))
            {
                while ((line = reader.ReadLine()) != null)
                {
                    if (line.Substring(0, 1) == "#")
                    {
                        continue;
                    }
                    if (line.Substring(0, 1) == "[")
                    {
                        // Only the first comma field is compared, so a marker line may carry more
                        // fields after it.
                        string[] items = line.Split(',');
                        if (items[0] == FileHeaderDispSetting)
                        {
                            mode = MonitorReadSection.DispSetting;
                        }
                        else if (items[0] == FileHeaderLogData)
                        {
                            // Before log rows are accepted, there must be an amp from an Amp Name
                            // row and an Interval row whose value is a configured sampling cycle.
                            if (replayAmpList.Count < 1 ||
                                intervals.Length < 1 ||
                                WelvarexManager.Instance.SamplingCycles.Any(x => x.Cycle == intervals[0]) == false)
                            {
                                return FileLoadResult.DataBlankError;
                            }
                            // Each Amp Name row replaces productNoArray with one element but adds
                            // another amp. A file with two Amp Name rows therefore gives 1 against
                            // 2 and fails here.
                            if (productNoArray.Length != replayAmpList.Count())
                            {
                                return FileLoadResult.AnotherError;
                            }
                            mode = MonitorReadSection.LogData;
                        }
                        else if (items[0] == FileHeaderMonitorDispHeader)
                        {
                            // This section's rows are high/low targets for the single amp, and
                            // they reuse the HighLowTarget mode.
                            mode = MonitorReadSection.HighLowTarget;
                        }
                        else
                        {
                            mode = MonitorReadSection.Unknown;
                        }
                    }
                    else
                    {
                        string[] items = line.Split(',');
                        FileLoadResult result = FileLoadResult.Success;
                        switch (mode)
                        {
                            case MonitorReadSection.DispSetting:
                                result = LoadDispSettingForMon5(items, ref intervals, ref productNoArray, ref replayAmpList, ref displayNames, singlLabelType, monitorDisplayTypes);
                                break;
                            case MonitorReadSection.HighLowTarget:
                                // Each row appends one target entry to the first amp, so row order
                                // decides the target slot.
                                result = LoadHighLowDispSettingForMon5(replayAmpList[0], items);
                                break;
                            case MonitorReadSection.LogData:
                                CyleVik.Models.AmpState state = null;
                                ExtendLogicalSignals extendedSignalState = null;
                                bool[] bits = new bool[128];
                                // Fills state, extendedSignalState and bits from fixed column
                                // positions. The locals set just above are replaced by the out
                                // values.
                                result = LoadLogDataForMon5(productNoArray[0], items, ref fileRecordDate, out state, out extendedSignalState, out bits);

                                // 一時ファイルにも記録しておく
                                WriteTempFile(intervals[0] * (replayAmpList[0].MonitorMeasuredData.RealAmpStateDataCount + 1), replayAmpList[0],
                                    new MonitorAmpState()
                                    {
                                        State = state,
                                        SignalState = extendedSignalState
                                    });
                                // Flushed at once so the reader stream on the same file can see
                                // the record.
                                FlushTempFile(replayAmpList[0]);
                                AddFileDataForMon5(replayAmpList[0], selectAmp, (intervals[0] * (replayAmpList[0].MonitorMeasuredData.RealAmpStateDataCount + 1)), state, extendedSignalState, bits);
                                // Collected for the check below that plot numbers run 0, 1, 2, ...
                                // in file order.
                                teatPlotStart.Add(int.Parse(items[0]));
                                break;
                            default:
                                break;
                        }
                        if (result != FileLoadResult.Success)
                        {
                            return result;
                        }
                    }
                }
            }

            // Rows must carry plot numbers 0, 1, 2, ... in order. A gap or repeat, such as 0, 2,
            // returns DataBlankError after the data has already been loaded into the amp.
            int teatPlot = 0;
            foreach (int plot in teatPlotStart)
            {
                if (teatPlot != plot)
                {
                    return FileLoadResult.DataBlankError;
                }

                teatPlot++;
            }

            // Reached with no amp only when the file had no [Log Data] section; nothing is loaded
            // and Success is still returned.
            if (replayAmpList.Count == 0)
            {
                return FileLoadResult.Success;
            }

            var amp = replayAmpList[0];
            // Replaces the default of 1000 set by InitAmpMonitorArray with the file's interval.
            amp.MonitorMeasuredData.SamplingCycle = intervals[0];

            // ファイル記録対象ピンの記録データ分析
            for (int i = 0; i < amp.MonitorMeasuredData.HighLowCountTarget.Count; i++)
            {
                // Same slot mapping as at the end of the mon7 load, applied to the single amp.
                var pinNo = amp.MonitorMeasuredData.HighLowCountTarget[i];
                var item = amp.MonitorItemPhysicStatus.FirstOrDefault(x => x.PinNo == pinNo && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));
                if (item != null)
                {
                    amp.SelectedDigitalGraphItems[i] = item;
                }
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// モニタファイル保存
        /// </summary>
        /// <param name="filePath">Monファイルパス</param>
        /// <param name="selectedAmp">選択されているアンプ</param>
        public static void SaveMonitorFileForMon7(string filePath, ServoAmp selectedAmp, DateTime measurementDate, out Exception writeException)
        {
            // Errors are reported through writeException instead of being thrown, and a file
            // already partly written is left on disk.
            writeException = null;

            try
            {
                // Amp numbers in the file are indexes into this list, so its order defines amp 0,
                // 1, ... for the loader.
                var ampList = WelvarexManager.Instance.EditDevices.Where(d => d.IsMeasuringTarget).ToList();

                // ファイルに書き込む
                using (StreamWriter writer = new StreamWriter(filePath))
                {
                    writer.WriteLine(FileIOHelper.CreateToolVersionInfo());

                    writer.WriteLine(FileHeaderDispSetting);
                    // A single interval, taken from the selected amp, is written for every amp in
                    // the file, and the loader gives all replay amps this one value.
                    writer.WriteLine($"Interval,{selectedAmp.MonitorMeasuredData.SamplingCycle}");
                    // Each of these rows lists one entry per amp in ampList order. The loader
                    // requires the SerialNumber and DisplayName counts to match ProductNo, then
                    // splits each display name at its first '_' and parses the digits before it as
                    // the sequence number.
                    writer.WriteLine($"ProductNo," + string.Join(",", ampList.Select(d => d.ProductNo)));
                    writer.WriteLine($"SerialNumber," + string.Join(",", ampList.Select(d => d.SerialNo)));
                    writer.WriteLine($"SeriesName," + string.Join(",", ampList.Select(d => d.SeriesName)));
                    writer.WriteLine($"DisplayName," + string.Join(",", ampList.Select(d => d.DisplayName)));
                    // Every amp is written as enabled; the loader only checks that the count
                    // matches.
                    writer.WriteLine($"EnableStatus," + string.Join(",", ampList.Select(d => $"1")));
                    // PSA/PATH対応用項目追加
                    writer.WriteLine($"MOTOR PRODUCT ID," + string.Join(",", ampList.Select(d => d.Childs != null && d.Childs.Count > 0 ? d.Childs[0].ProductNo : string.Empty)));
                    writer.WriteLine($"MOTOR SERIAL," + string.Join(",", ampList.Select(d => d.Childs != null && d.Childs.Count > 0 ? d.Childs[0].SerialNo : string.Empty)));

                    var versions = FileIOHelper.CreateMultiAmpVersionInfo(ampList.Select(x => x.VersionInfo).ToList());

                    foreach (var version in versions)
                    {
                        writer.WriteLine(version);
                    }
                    // Only IO parameters of each amp's first child are saved, one row per
                    // parameter, and the loader expects exactly that count per amp.
                    writer.WriteLine(FileHeaderParameterSetting);
                    writer.WriteLine(FileHeaderParameterSettingColum);

                    int ampNo = 0;
                    foreach (var amp in ampList)
                    {
                        foreach (var parameter in amp.Childs[0].SettingParameters.Where(x => x.IsIo))
                        {
                            writer.WriteLine(string.Format("{0},{1},{2}", ampNo, parameter.Id, parameter.Value));
                        }
                        ampNo++;
                    }

                    writer.WriteLine(FileHeaderHighLowTarget);
                    writer.WriteLine(FileHeaderHighLowTargetColum);
                    ampNo = 0;
                    foreach (var amp in ampList)
                    {
                        // A target of 0 is written as -1, and the loader turns negatives back into
                        // 0. Targets 5, 0, 7 for amp 0 become the row 0,5,-1,7.
                        string highLowTargetStr = string.Join(",", amp.MonitorMeasuredData.HighLowCountTarget.Select(x => x == 0 ? "-1" : x.ToString()));
                        writer.WriteLine(string.Format("{0},{1}", ampNo, highLowTargetStr));
                        ampNo++;
                    }

                    var stringBuilder = new StringBuilder();
                    writer.WriteLine(FileHeaderLogData);

                    // AnalogOrder出力
                    var builder = new StringBuilder();
                    // The AnalogOrder row lists SaveCommand2FVars in the same order used for the
                    // value columns below, so the loader can map each column back to its variable
                    // number.
                    builder.Append(FileHeaderLogDataAnalogOrder);

                    foreach (var analogOrder in WelvarexFileIO.SaveCommand2FVars)
                    {
                        builder.Append("," + analogOrder);
                    }
                    writer.WriteLine(builder.ToString());

                    // ヘッダー
                    stringBuilder.Append(LogHeader);
                    stringBuilder.Append(",");
                    //物理ポート追加
                    stringBuilder.Append(string.Join(",", Enumerable.Range(1, 10).Select(x => FileHeaderLogDataColumX4IN + x + FileHeaderLogDataColumPhysicalIN + x + FileHeaderLogDataColumCount)));
                    stringBuilder.Append(",");
                    stringBuilder.Append(string.Join(",", Enumerable.Range(1, 6).Select(x => FileHeaderLogDataColumX4OUT + x + FileHeaderLogDataColumPhysicalOut + x + FileHeaderLogDataColumCount)));
                    stringBuilder.Append(",");
                    stringBuilder.Append(FileHeaderLogDataColumX7Pin);
                    //論理ポート追加
                    stringBuilder.Append(string.Join(",", Enumerable.Range(0, 128).Select(x => "Logic(" + x + ")")));
                    stringBuilder.Append(",");
                    stringBuilder.Append(string.Join(",", Enumerable.Range(1, 3).Select(x => Properties.Resources.AnalogInput + x)));
                    writer.WriteLine(stringBuilder.ToString());

                    //for文回数用に最大データ数取得
                    int count = 0;
                    // Rows are written up to the largest sample count of any amp. An amp with
                    // fewer samples is skipped at the higher plot numbers.
                    foreach (var amp in ampList)
                    {
                        int ampCount = amp.MonitorMeasuredData.RealAmpStateDataCount;
                        if (count < ampCount)
                        {
                            count = ampCount;
                        }
                    }

                    //格納ファイルを１行ずつ追記するため自動フラッシュON
                    writer.Flush();
                    // Anything buffered so far is written out first, and AutoFlush then sends
                    // every later WriteLine to the file as it is made.
                    writer.AutoFlush = true;

                    // Saved items per amp in ampList order, built with the same filter the loader
                    // uses.
                    var monitorItemList = new List<List<MonitorItem>>();
                    foreach (var amp in ampList)
                    {
                        var itemList = new List<MonitorItem>();
                        itemList.AddRange(amp.MonitorItemInternal.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                        itemList.AddRange(amp.MonitorItemEncorderInfo.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                        itemList.AddRange(amp.MonitorItemPulse.Where(x => WelvarexFileIO.SaveCommand2FVars.Contains(x.Command2FVarNo)));
                        monitorItemList.Add(itemList);
                    }

                    //すべてのレコードデータ分、アンプ全て一緒に1行ずつ書き込む
                    for (int plotCount = 0; plotCount < count; plotCount++)
                    {
                        // Rows are interleaved by plot: plot 0 of amp 0, plot 0 of amp 1, then
                        // plot 1 of each, and so on. The loader groups them back by the amp
                        // column.
                        ampNo = 0;
                        foreach (var amp in ampList)
                        {
                            // アンプごとに現在記録データの個数が違う場合がある
                            if (plotCount >= amp.MonitorMeasuredData.RealAmpStateDataCount)
                            {
                                ampNo++;
                                continue;
                            }
                            // 最初にプロットNo保存
                            stringBuilder.Clear();
                            // Columns 0 and 1 are the plot number and the amp index that the
                            // loader uses for its sequence and range checks.
                            stringBuilder.Append($"{plotCount},");
                            // アンプNo保存
                            stringBuilder.Append($"{ampNo},");
                            // 記録開始時刻に記録時間T1を加算(日付保存)
                            stringBuilder.Append($"{measurementDate.AddMilliseconds(amp.MonitorMeasuredData.SamplingCycle * (plotCount + 1)).ToString("yyyy/MM/dd HH:mm:ss.fff")},");
                            MonitorAmpState state = null;
                            // MonitorAmpStateList holds at most the first 100 samples, so up to
                            // 100 the state comes from memory. Beyond that, every sample is read
                            // back from the temp file by index, which gives null when the amp has
                            // no temp file or reader.
                            if (amp.MonitorMeasuredData.RealAmpStateDataCount <= 100)
                            {
                                state = amp.MonitorMeasuredData.MonitorAmpStateList[plotCount];
                            }
                            else
                            {
                                state = GetAmpStateFromFile(amp, plotCount);
                            }

                            // One column per saved variable. 0 is written when the amp lacks that
                            // item, when no state was found, or when the variable has no state
                            // field.
                            foreach (var cmdVerNo in WelvarexFileIO.SaveCommand2FVars)
                            {
                                var monitorItem = monitorItemList[ampNo].FirstOrDefault(x => x.Command2FVarNo == cmdVerNo);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromState(state.State, monitorItem.Command2FVarNo, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($"{value},");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }
                                }
                                else
                                {
                                    stringBuilder.Append("0,");
                                }
                            }
                            // Two columns for the first two X3 inputs, padded with zeros below
                            // when the amp has fewer.
                            var x3PhysicalSignals = amp.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3).Take(2).ToList();
                            foreach (var monitorItem in x3PhysicalSignals)
                            {
                                if (state.State != null)
                                {
                                    stringBuilder.Append($"{(state.State.X3PhysicalSignals[monitorItem.Command2FX3PhysicalSignalBit] ? 1 : 0)},");
                                }
                                else
                                {
                                    stringBuilder.Append("0,");
                                }
                            }
                            for (int i = x3PhysicalSignals.Count; i < 2; i++)
                            {
                                stringBuilder.Append("0,");
                            }
                            {
                                // A third X3 column repeats the level of the first X3 input, and
                                // the loader reads it back into that same item.
                                var monitorItem = amp.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalInputSignalX3);
                                if (monitorItem != null && state.State != null)
                                {
                                    stringBuilder.Append($"{(state.State.X3PhysicalSignals[monitorItem.Command2FX3PhysicalSignalBit] ? 1 : 0)},");
                                }
                                else
                                {
                                    stringBuilder.Append("0,");
                                }
                            }
                            // Ten X4 inputs matched by physical bit number, each written as level
                            // then on/off count. The count for this plot comes from OnOffCounts,
                            // which gains one entry per loaded sample, or is 0 once that list is
                            // shorter.
                            for (int physicalInputSignalX4 = 0; physicalInputSignalX4 < 10; physicalInputSignalX4++)
                            {
                                var monitorItem = amp.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalInputSignalX4 && x.Command33PhysicalSignalBit == physicalInputSignalX4);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($"{value},");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }

                                    stringBuilder.Append(plotCount < monitorItem.OnOffCounts.Count ? $"{monitorItem.OnOffCounts[plotCount]}," : "0,");
                                }
                                else
                                {
                                    stringBuilder.Append("0,0,");
                                }
                            }

                            // Six X4 outputs in the same level-and-count layout.
                            for (int physicalOutputSignalX4 = 0; physicalOutputSignalX4 < 6; physicalOutputSignalX4++)
                            {
                                var monitorItem = amp.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalOutputSignalX4 && x.Command33PhysicalSignalBit == physicalOutputSignalX4);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($"{value},");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }

                                    stringBuilder.Append(plotCount < monitorItem.OnOffCounts.Count ? $"{monitorItem.OnOffCounts[plotCount]}," : "0,");
                                }
                                else
                                {
                                    stringBuilder.Append("0,0,");
                                }
                            }

                            //モニタID予約を表示(0固定)
                            stringBuilder.Append("0,0,0");

                            // After three reserved zero columns, the logic columns follow in four
                            // blocks of 32. The first two blocks are inputs by Command2F bit 0..31
                            // and outputs by Command2F bit 32..63; the last two are inputs and
                            // outputs by Command33 bit 0..31. The reserved columns end without a
                            // comma, so each later value is written with a leading comma.
                            for (int logicInputSignal = 0; logicInputSignal <= 31; logicInputSignal++)
                            {
                                var monitorItem = amp.MonitorItemLogicInStatus.FirstOrDefault(x => x.Command2FLogicalSignalBit == logicInputSignal);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($",{value}");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }
                                }
                                else
                                {
                                    stringBuilder.Append(",0");
                                }
                            }

                            // Outputs use Command2F bits 32..63, the same numbering that the
                            // loader and GetValueFromExtendedSignalState shift down by 32.
                            for (int logicOutputSignal = 32; logicOutputSignal <= 63; logicOutputSignal++)
                            {
                                var monitorItem = amp.MonitorItemLogicOutStatus.FirstOrDefault(x => x.Command2FLogicalSignalBit == logicOutputSignal);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($",{value}");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }
                                }
                                else
                                {
                                    stringBuilder.Append(",0");
                                }
                            }

                            // The two extended blocks select items by Command33 bit 0..31 instead.
                            for (int logicInputSignal = 0; logicInputSignal <= 31; logicInputSignal++)
                            {
                                var monitorItem = amp.MonitorItemLogicInStatus.FirstOrDefault(x => x.Command33LogicalSignalBit == logicInputSignal);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($",{value}");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }
                                }
                                else
                                {
                                    stringBuilder.Append(",0");
                                }
                            }

                            for (int logicOutputSignal = 0; logicOutputSignal <= 31; logicOutputSignal++)
                            {
                                var monitorItem = amp.MonitorItemLogicOutStatus.FirstOrDefault(x => x.Command33LogicalSignalBit == logicOutputSignal);
                                if (monitorItem != null && state != null)
                                {
                                    bool isEnableValue;
                                    var value = GetValueFromExtendedSignalState(monitorItem, state.SignalState, out isEnableValue);
                                    if (isEnableValue)
                                    {
                                        stringBuilder.Append($",{value}");
                                    }
                                    else
                                    {
                                        stringBuilder.Append("0,");
                                    }
                                }
                                else
                                {
                                    stringBuilder.Append(",0");
                                }
                            }

                            // Up to three analog inputs; each item's variable number picks the
                            // state field, and missing inputs are padded below.
                            var AnalogInputList = amp.MonitorItemAnalogInput.Take(3).ToList();
                            foreach (var val in AnalogInputList)
                            {
                                bool isEnableValue;
                                var value = GetValueFromState(state.State, val.Command2FVarNo, out isEnableValue);
                                if (isEnableValue)
                                {
                                    stringBuilder.Append($",{value}");
                                }
                                else
                                {
                                    stringBuilder.Append("0,");
                                }
                            }


                            //アナログ入力数が足りなかった場合はダミーで0挿入
                            for (int i = AnalogInputList.Count; i < 3; i++)
                            {
                                stringBuilder.Append("0,");
                            }
                            writer.WriteLine(stringBuilder.ToString());
                            ampNo++;
                        }
                    }
                    // System info lines and then the end-of-file lines follow the last data row.
                    foreach (var line in FileIOHelper.CreateSystemInfoDataList(true))
                    {
                        writer.WriteLine(line);
                    }
                    foreach (var line in FileIOHelper.CreateEOF())
                    {
                        writer.WriteLine(line);
                    }
                }
            }
            catch (Exception ex)
            {
                // The using block has already disposed the writer by the time the exception is
                // captured here.
                writeException = ex;
            }
        }

        /// <summary>
        /// 一時ファイルからのモニタ取得
        /// </summary>
        /// <param name="dev">アンプ</param>
        /// <param name="index">インデックス</param>
        /// <returns>モニタ取得</returns>
        public static MonitorAmpState GetAmpStateFromFile(ServoAmp dev, int index)
        {
            // Returns null when the amp has no registered temp file.
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file == null)
            {
                return null;
            }

            // Holding the file's reader lock keeps the seek and the read of one record from
            // interleaving with another reader call on the same file.
            lock (file.LockFileReader)
            {
                if (file == null || file.FileReader == null)
                {
                    return null;
                }

                // Records have a fixed size, so sample n starts at n × TemporaryRecordSize bytes;
                // index 150 seeks 150 record lengths into the file. This holds only while
                // WriteTempFile writes exactly that many bytes per record.
                file.FileReader.BaseStream.Position = index * WelvarexFileIO.TemporaryRecordSize;
                return ReadTempFile(dev);
            }
        }

        /// <summary>
        /// 一時ファイルの新規作成
        /// </summary>
        /// <param name="dev">アンプ</param>
        public static void InitTempFile(ServoAmp dev)
        {
            // Registers the amp once, so a second call for the same amp adds nothing. No stream is
            // opened here.
            if (tempFileList.Any(x => x.Amp == dev) == false)
            {
                tempFileList.Add(new MonitorPageVm.TempFileStream() { Amp = dev });
            }
        }

        /// <summary>
        /// 一時ファイルの最新行を出力
        /// </summary>
        /// <param name="dev">アンプ</param>
        /// <param name="currentTime">時間</param>
        public static void OutputTempFile(ServoAmp dev, int currentTime)
        {
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file == null)
            {
                return;
            }

            // Appends the newest in-memory state under the writer lock and flushes it so reads can
            // see it. Last throws InvalidOperationException if the state list is still empty.
            lock (file.LockFileWriter)
            {
                WriteTempFile(currentTime, dev, dev.MonitorMeasuredData.MonitorAmpStateList.Last());
                FlushTempFile(dev);
            }
        }

        /// <summary>
        /// 一時ファイルへの書き込み
        /// </summary>
        /// <param name="time">時間</param>
        /// <param name="dev">アンプ</param>
        /// <param name="monitorAmpState">状態</param>
        public static void WriteTempFile(int time, ServoAmp dev, MonitorAmpState monitorAmpState)
        {
            // An amp with no entry or no open writer is skipped without error, so samples are
            // dropped until a temp file has been created.
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file == null || file.FileWriter == null)
            {
                return;
            }

            // 各種アンプ状態の出力
            file.FileWriter.Write(time);
            // Field order and types must stay identical to ReadTempFile, which reads the values
            // back one by one with ReadInt32 and ReadBoolean. Any change here also changes the
            // record size that GetAmpStateFromFile uses to seek.
            file.FileWriter.Write(monitorAmpState.State.ControlMode);
            file.FileWriter.Write(monitorAmpState.State.Pin14Voltage);
            file.FileWriter.Write(monitorAmpState.State.Pin16Voltage);
            file.FileWriter.Write(monitorAmpState.State.Pin18Voltage);
            file.FileWriter.Write(monitorAmpState.State.PowerSupplyVoltage);
            file.FileWriter.Write(monitorAmpState.State.Temperature);
            file.FileWriter.Write(monitorAmpState.State.CommandPulseSum);
            file.FileWriter.Write(monitorAmpState.State.EncoderFeedbackPulseSum);
            file.FileWriter.Write(monitorAmpState.State.EncoderDeviation);
            file.FileWriter.Write(monitorAmpState.State.EncoderSingleTurn);
            file.FileWriter.Write(monitorAmpState.State.EncoderMultiTurn);
            file.FileWriter.Write(monitorAmpState.State.EncoderStatus);
            file.FileWriter.Write(monitorAmpState.State.ExternalScaleFeedbackPulseSum);
            file.FileWriter.Write(monitorAmpState.State.ExternalScaleDeviation);
            file.FileWriter.Write(monitorAmpState.State.ExternalScaleAbsolutePosition);
            file.FileWriter.Write(monitorAmpState.State.ExternalScaleStatus);
            file.FileWriter.Write(monitorAmpState.State.PositionDeviation);
            file.FileWriter.Write(monitorAmpState.State.RealSpeed);
            file.FileWriter.Write(monitorAmpState.State.Torque);
            file.FileWriter.Write(monitorAmpState.State.LoadRate);
            file.FileWriter.Write(monitorAmpState.State.RegenerationLoadRate);
            file.FileWriter.Write(monitorAmpState.State.AlarmNo);
            file.FileWriter.Write(monitorAmpState.State.ErrorStatusNo);
            file.FileWriter.Write(monitorAmpState.State.AmpDeratingMonitor);
            file.FileWriter.Write(monitorAmpState.State.PressureDirection);
            file.FileWriter.Write(monitorAmpState.State.PressureActual);
            file.FileWriter.Write(monitorAmpState.State.PressureDeviation);
            // Array lengths are not written, so the reader relies on a new AmpState and
            // ExtendLogicalSignals having arrays of the same lengths.
            for (int i = 0; i < monitorAmpState.State.PinCounts.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.State.PinCounts[i]);
            }
            for (int i = 0; i < monitorAmpState.State.X4PhysicalSignals.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.State.X4PhysicalSignals[i]);
            }
            for (int i = 0; i < monitorAmpState.State.X3PhysicalSignals.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.State.X3PhysicalSignals[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.LogicalInputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.LogicalInputSignal[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.LogicalOutputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.LogicalOutputSignal[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.ExtendedLogicalInputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.ExtendedLogicalInputSignal[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.ExtendedLogicalOutputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.ExtendedLogicalOutputSignal[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.PhysicalInputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.PhysicalInputSignal[i]);
            }
            for (int i = 0; i < monitorAmpState.SignalState.PhysicalOutputSignal.Length; i++)
            {
                file.FileWriter.Write(monitorAmpState.SignalState.PhysicalOutputSignal[i]);
            }
        }

        /// <summary>
        /// 一時ファイルへの記録の変更保存
        /// </summary>
        /// <param name="dev">フラッシュ対象アンプ</param>
        public static void FlushTempFile(ServoAmp dev)
        {
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file == null || file.FileWriter == null)
            {
                return;
            }

            // Sends buffered bytes to the file so the separate reader stream sees the latest
            // records.
            file.FileWriter.Flush();
        }

        /// <summary>
        /// 一時ファイルフォルダ内の削除
        /// </summary>
        public static void DeleteAllTempFile()
        {
            P7Log.Print(P7LogTypes.Normal, "一時ファイル削除 開始");

            // モニタ一時退避ファイル削除
            foreach (var temp in tempFileList)
            {
                // Every stream is closed first so the files are not held open when the folder is
                // emptied. The list entries themselves stay registered.
                temp.CloseTempFile();
            }

            DeleteTempFile();

            P7Log.Print(P7LogTypes.Normal, "一時ファイル削除 終了");
        }

        /// <summary>
        /// 一時ファイルフォルダ内の削除
        /// </summary>
        public static void DeleteTempFile()
        {
            // Folder of the temp files; a missing folder means there is nothing to delete.
            var dev = AppPath.Instance.MonitorTempFilePath;
            if (Directory.Exists(dev) == false)
            {
                return;
            }

            DirectoryInfo info = new DirectoryInfo(dev);
            FileInfo[] fileInfos = info.GetFiles();
            // Only files directly in the folder are removed. A file that cannot be deleted, such
            // as one still open, is skipped and the rest are still tried.
            foreach (var fileInfo in fileInfos)
            {
                try
                {
                    fileInfo.Delete();
                }
                catch
                {
                }
            }
        }

        /// <summary>
        /// 一時ファイルの削除
        /// </summary>
        /// <param name="amp">一時ファイルの作成アンプ</param>
        public static void DeleteTempFile(ServoAmp amp)
        {
            var file = tempFileList.Where(x => x.Amp == amp).FirstOrDefault();
            if (file != null)
            {
                // The streams are closed before the delete. The entry stays in tempFileList, and a
                // failed delete is ignored.
                file.CloseTempFile();

                try
                {
                    if (string.IsNullOrWhiteSpace(file.FilePath) == false)
                    {
                        System.IO.File.Delete(file.FilePath);
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// 一時ファイルの削除
        /// </summary>
        /// <param name="dev">削除対象アンプ</param>
        public static void RemoveTempFile(ServoAmp dev)
        {
            // Closes and deletes the amp's file first, then drops its entry so later lookups for
            // this amp find nothing.
            DeleteTempFile(dev);

            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file != null)
            {
                tempFileList.Remove(file);
            }
        }

        /// <summary>
        /// 一時ファイルの破棄
        /// </summary>
        public static void DisposeTempFile()
        {
            // Closes both streams of every entry and sets them to null. The entries and files
            // remain, so later writes and reads for these amps return early until a file is
            // created again.
            foreach (var file in tempFileList)
            {
                if (file.FileReader != null)
                {
                    file.FileReader.Close();
                    file.FileReader.Dispose();
                    file.FileReader = null;
                }
                if (file.FileWriter != null)
                {
                    file.FileWriter.Close();
                    file.FileWriter.Dispose();
                    file.FileWriter = null;
                }
            }
        }

        /// <summary>
        /// 一時ファイルの再作成
        /// </summary>
        /// <param name="dev">対象アンプ</param>
        public static void RefreshTempFile(ServoAmp dev)
        {
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file != null)
            {
                // Closes and then recreates the amp's temp file. An amp that was never registered
                // is left alone.
                file.CloseTempFile();
                file.CreateTempFile();
            }
        }

        #region Load用 PrivateMethod

        /// <summary>
        /// モニタ表示設定の読込
        /// </summary>
        /// <param name="items">読込項目</param>
        /// <param name="productNoArray">商品番号</param>
        /// <param name="serialNoArray">シリアル番号</param>
        /// <param name="displayNames">表示名</param>
        /// <param name="enableStatuses">有効フラグ</param>
        /// <param name="interval">記録間隔</param>
        /// <param name="currentInterval">現在記録間隔</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadDispSetting(string[] items, ref string[] productNoArray, ref string[] serialNoArray, ref string[] displayNames, ref string[] enableStatuses, out int interval, int currentInterval, List<ServoAmp> replayAmpList, SignalLabelType singlLabelType, MonitorDisplayTypes monitorDisplayTypes)
        {
            // Called once per row of [Disp Setting]; interval keeps the previous value unless this
            // row is the Interval row.
            interval = currentInterval;
            if (items[0] == FileHeaderInterval)
            {
                // The interval is only parsed here. LoadMonitorFileForMon7 checks it against the
                // configured sampling cycles when [Log Data] starts.
                interval = int.Parse(items[1]);
            }
            else if (items[0] == FileHeaderProductNo)
            {
                productNoArray = items.Skip(1).ToArray();
                foreach (var val in productNoArray)
                {
                    // Every product number must be known to SeriesInfo, otherwise the load stops
                    // with NonProductNoError.
                    if (SeriesInfo.Instance.GetSeriesName(val) == null)
                    {
                        return FileLoadResult.NonProductNoError;
                    }
                }
            }
            else if (items[0] == FileHeaderSerialNumber)
            {
                serialNoArray = items.Skip(1).ToArray();
                // Compared with the ProductNo row already read, so ProductNo has to come first;
                // otherwise its length is still 0 and this row fails.
                if ((productNoArray.Length != (items.Length - 1)))
                {
                    return FileLoadResult.AnotherError;
                }
            }
            else if (items[0] == FileHeaderDispName)
            {
                // Same rule as for serial numbers: one display name per product number, read after
                // the ProductNo row.
                displayNames = items.Skip(1).ToArray();
                if ((productNoArray.Length != (items.Length - 1)))
                {
                    return FileLoadResult.AnotherError;
                }
            }
            else if (items[0] == FileHeaderEnableStatus)
            {
                // Stored without checks here. Its count is compared with the ProductNo count when
                // [Log Data] starts.
                enableStatuses = items.Skip(1).ToArray();
            }
            //PSA/PATH対応用にモーター製品番号、モーターシリアルを追加
            else if (items[0] == FileHeaderMotorProductId)
            {
                // The replay amps are created from this row, using the product numbers, serials
                // and display names from the rows before it.
                var motorProId = items.Skip(1).ToArray();
                if (motorProId.Length == productNoArray.Length)
                {
                    for (int i = 0; i < motorProId.Length; i++)
                    {
                        // The motor type stays Basic unless the amp is a linear amp, in which case
                        // the motor product id from this row selects it. id is that type's byte
                        // value as text.
                        MotorType type = MotorType.Basic;
                        string id = ((byte)type).ToString();
                        if (SeriesInfo.Instance.IsLinearAmp(productNoArray[i]) == true)
                        {
                            type = MotorProductIdConverter.GetMotorTypeValue(motorProId[i]);
                            id = ((byte)type).ToString();
                        }

                        ServoAmp amp = null;
                        // A6 products get an A6 replay dummy; all others get an A7 one.
                        if (SeriesInfo.Instance.IsA6(productNoArray[i]) == true)
                        {
                            amp = new A6ServoAmp(null) { IsReplayDummy = true };
                        }
                        else
                        {
                            amp = new A7ServoAmp(null) { IsReplayDummy = true };
                        }

                        //モニタ機能ではアンプ側のパラメータ情報は見る必要がないので製品RevもBlankで問題ない
                        amp.UpdateForOffline(productNoArray[i], serialNoArray[i], string.Empty, isLoadParameter: true, null, id);
                        // Set on the first child before InitAmpMonitorArray runs, because that
                        // method copies Childs[0].LinearAmpType into every monitor item it
                        // creates.
                        amp.Childs[0].LinearAmpType = type;

                        // The display name splits at its first '_': the digits before it become
                        // SequenceNo and the rest becomes the nickname, so No.1_Axis gives 1 and
                        // Axis. A name without '_', or without a digit before it, makes Substring
                        // or int.Parse throw.
                        var index = displayNames[i].IndexOf("_");
                        amp.SequenceNo = int.Parse(Regex.Replace(displayNames[i].Substring(0, index), "[^0-9]", string.Empty));
                        amp.NickName = displayNames[i].Substring(index + 1);
                        InitAmpMonitorArray(amp, singlLabelType, monitorDisplayTypes);

                        // Amps are added in column order, so each list index matches the amp
                        // number used in later rows.
                        replayAmpList.Add(amp);
                    }
                }
                else
                {
                    // A motor row whose count differs from ProductNo fails the load.
                    return FileLoadResult.AnotherError;
                }
            }
            return FileLoadResult.Success;
        }

        /// <summary>
        /// モニタ表示設定の読込
        /// </summary>
        /// <param name="items">読込項目</param>
        /// <param name="intervals">記録間隔</param>
        /// <param name="productNoArray">商品番号</param>
        /// <param name="ampList">モニタ表示アンプリスト</param>
        /// <param name="displayNames">表示名</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadDispSettingForMon5(string[] items, ref int[] intervals, ref string[] productNoArray, ref List<ServoAmp> ampList, ref string[] displayNames, SignalLabelType singlLabelType, MonitorDisplayTypes monitorDisplayTypes)
        {
            if (items[0] == FileHeaderInterval)
            {
                // Stored as a one-element array and validated when [Log Data] starts.
                intervals = new int[] { int.Parse(items[1]) };
            }
            else if (items[0] == FileHeaderAmpName)
            {
                // The second field splits at spaces: the first token with every '_' removed is the
                // product number, and the second token is the serial. So P_1 S9 gives P1 and S9.
                var amp = items[1].Split(' ');
                productNoArray = new string[] { amp[0].Replace("_", string.Empty) };
                //モニタ5はA6専用機能
                if (SeriesInfo.Instance.IsA6(productNoArray[0]))
                {
                    // Only A6 products are accepted here; any other product ends the load with
                    // NonProductNoError.
                    var dev = new A6ServoAmp(null) { IsReplayDummy = true };
                    dev.UpdateForOffline(productNoArray[0], amp[1], string.Empty, isLoadParameter: true, null, "");
                    InitAmpMonitorArray(dev, singlLabelType, monitorDisplayTypes);
                    ampList.Add(dev);

                    //リプレイ用モニタデータはモニタ5用にも作っておく
                    var tempFile = new MonitorPageVm.TempFileStream() { Amp = dev};
                    // Unlike the mon7 path, the temp file is created and registered as soon as the
                    // amp exists, so log rows can be written to it straight away.
                    tempFile.CreateTempFile();
                    tempFileList.Add(tempFile);
                }
                else
                {
                    return FileLoadResult.NonProductNoError;
                }
            }

            return FileLoadResult.Success;
        }

        //アンプにひも付くモニタ画面の情報をオフライン再生用に初期化する
        private static void InitAmpMonitorArray(ServoAmp amp, SignalLabelType singlLabelType, MonitorDisplayTypes monitorDisplayTypes)
        {
            // Rebuilds every monitor item collection of a replay amp from its initial pin list,
            // keeping only enabled entries, after clearing earlier measured data.
            if (amp == null)
            {
                return;
            }
            var pinList = amp.GetInitMonitorPinInfoList();

            amp.ClearMonitorMeasuredData();
            amp.MonitorItemInternal.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.AmpInformation && x.IsEnable == true))
            {
                amp.MonitorItemInternal.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MotorType = amp.Childs[0].LinearAmpType });
            }

            amp.MonitorItemPulse.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.PulseSum && x.IsEnable == true))
            {
                amp.MonitorItemPulse.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MotorType = amp.Childs[0].LinearAmpType });
            }

            amp.MonitorItemEncorderInfo.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.EncoderScale && x.IsEnable == true))
            {
                amp.MonitorItemEncorderInfo.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, Parameters = amp.Childs[0].SettingParameters, MotorType = amp.Childs[0].LinearAmpType });
            }

            amp.MonitorItemAnalogInput.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.AnalogInput && x.IsEnable == true))
            {
                // Analog input items are created only for analog-type amps. For other amps, the
                // analog columns are not read on load and are padded with zeros on save.
                if (SeriesInfo.Instance.IsAnalogTypeServoAmp(amp.ProductNo) == true)
                {
                    amp.MonitorItemAnalogInput.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
                }
            }

            // X4 inputs, X4 outputs, X3 inputs and X3 outputs are added in that order, so a
            // FirstOrDefault for an X3 input finds the first enabled X3 input of the pin list.
            amp.MonitorItemPhysicStatus.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX4 && x.IsEnable == true))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MonitorDisplayType = monitorDisplayTypes, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
            }
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX4 && x.IsEnable == true))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MonitorDisplayType = monitorDisplayTypes, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
            }
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3 && x.IsEnable == true))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MonitorDisplayType = monitorDisplayTypes, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
            }
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX3 && x.IsEnable == true))
            {
                amp.MonitorItemPhysicStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MonitorDisplayType = monitorDisplayTypes, Parameters = amp.Childs[0].SettingParameters, ProductNo = amp.ProductNo, MotorType = amp.Childs[0].LinearAmpType });
            }


            amp.MonitorItemLogicInStatus.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.LogicalInputSignal && x.IsEnable == true))
            {
                amp.MonitorItemLogicInStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MotorType = amp.Childs[0].LinearAmpType });
            }
            amp.MonitorItemLogicOutStatus.Clear();
            foreach (var val in pinList.Where(x => x.Type == MonitorItemType.LogicalOutputSignal && x.IsEnable == true))
            {
                amp.MonitorItemLogicOutStatus.Add(new MonitorItem(val) { UseSignalNickName = singlLabelType, MotorType = amp.Childs[0].LinearAmpType });
            }

            // Default cycle, replaced by the file's interval in both load paths.
            amp.MonitorMeasuredData.SamplingCycle = 1000;
            // Three placeholder slots for the digital graph. The load paths replace them by index
            // with the items of the high/low target pins.
            if (amp.SelectedDigitalGraphItems.Count == 0)
            {
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
                amp.SelectedDigitalGraphItems.Add(new MonitorItem());
            }
        }

        /// <summary>
        /// Highlow記録対象の読込
        /// </summary>
        /// <param name="items">読込項目</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadHighLowTarget(string[] items, List<ServoAmp> replayAmpList)
        {
            // The row layout is amp index, then target pins. An index beyond the amps built so far
            // fails the load, and int.Parse throws FormatException on a non-numeric index.
            var ampNo = int.Parse(items[0]);
            if (ampNo >= replayAmpList.Count)
            {
                return FileLoadResult.AnotherError;
            }
            foreach (var val in items.Skip(1))
            {
                // Negative entries, which the save writes for "no target", become 0 before the
                // cast to byte, and a non-numeric entry fails the load. Values are appended, so
                // two rows for one amp give a longer list.
                if (int.TryParse(val, out int value))
                {
                    replayAmpList[ampNo].MonitorMeasuredData.HighLowCountTarget.Add((byte)(value < 0 ? 0 : value));
                }
                else
                {
                    return FileLoadResult.AnotherError;
                }
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// Turns one mon5 target label into one HighLowCountTarget entry for the amp. The entry is
        /// 0 when the label is an unselected label or cannot be resolved, so every row fills
        /// exactly one slot in order. Always returns Success.
        /// </summary>
        private static FileLoadResult LoadHighLowDispSettingForMon5(ServoAmp amp, string[] items)
        {
            int targetPinNo = 0;
            string code = string.Empty;
            var targetName = items[1];
            if (NoSelecteds.Contains(targetName) == false)
            {
                // The signal code is the text between the first '(' and the next ')', and the pin
                // number is the first two characters. A label 12 X(S1) gives code S1 and pin 12.
                var targetCode = targetName.Remove(0, targetName.IndexOf("(") + 1);
                targetCode = targetCode.Remove(targetCode.IndexOf(")"));
                code = targetCode;

                if (int.TryParse(targetName.Substring(0, 2), out targetPinNo))
                {
                    // The pin number is looked up in the product's pin table, then replaced by the
                    // PinNo of the X4 item whose name contains that entry's parameter name. If the
                    // table has no such pin, it becomes 0.
                    var list = WelvarexManager.Instance.GetPinsFromDbByProductNo(amp.ProductNo);

                    var result = list?.FirstOrDefault(x => x.PinNoList.Contains(targetPinNo));
                    if (result != null)
                    {
                        var item = amp.MonitorItemPhysicStatus.FirstOrDefault(x => (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4) && x.Name.Contains(result.ParamName));
                        targetPinNo = item.PinNo;
                    }
                    else
                    {
                        targetPinNo = 0;
                    }
                }
            }

            // Only a resolved pin with a code is stored. Its item gets the signal info whose code
            // matches, looked up for the Basic motor type.
            if (string.IsNullOrEmpty(code) == false && targetPinNo > 0)
            {
                var signalInfo = WelvarexManager.Instance.GetSignalFromDbByProductNo(amp.ProductNo, MotorType.Basic).FirstOrDefault(x => x.SignalCode == code);

                var item = amp.MonitorItemPhysicStatus.FirstOrDefault(x => (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4) && x.PinNo == targetPinNo);
                item.DummyPinSignalInfo = signalInfo;

                amp.MonitorMeasuredData.HighLowCountTarget.Add((byte)targetPinNo);
            }
            else
            {
                // An unresolved label still adds a 0, which keeps later rows in their slots.
                amp.MonitorMeasuredData.HighLowCountTarget.Add(0);
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// パラメーター設定の読込
        /// </summary>
        /// <param name="items">読込項目</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadParameterSetting(string[] items, List<ServoAmp> replayAmpList)
        {
            // The row layout is amp index, parameter Id, value, all parsed with int.Parse.
            var amp = int.Parse(items[0]);
            var id = int.Parse(items[1]);
            var value = int.Parse(items[2]);

            // An amp index past the replay amps fails the load.
            if (amp >= replayAmpList.Count)
            {
                return FileLoadResult.AnotherError;
            }

            // The value goes to both the setting copy and the display copy of the parameter. An Id
            // found in neither is ignored without error.
            var actionPara = replayAmpList[amp].Childs[0].SettingParameters.FirstOrDefault(x => x.Id == id);
            if (actionPara != null)
            {
                actionPara.Value = value;
            }
            var displayPara = replayAmpList[amp].Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == id);
            if (displayPara != null)
            {
                displayPara.Value = value;
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// ログデータの読込
        /// </summary>
        /// <param name="analogOrders">アナログ順(Null ok)</param>
        /// <param name="items">読込項目</param>
        /// <param name="loadValueList">読み込んだ値</param>
        /// <param name="replayAmpList">モニタ表示アンプリスト</param>
        /// <param name="interval">記録間隔</param>
        /// <param name="fileRecordDate">ログ採取日時</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadLogDataMon7(string[] analogOrders, string[] items, List<List<MonitorItem>> loadValueList, List<ServoAmp> replayAmpList, int interval, ref DateTime fileRecordDate)
        {
            // Graph time is interval × plot number, so with interval 500, plot 3 is drawn at 1500
            // and plot 0 at 0.
            var plotNo = int.Parse(items[0]);
            var time = (double)interval * plotNo;

            var amp = int.Parse(items[1]);
            // The amp column must index one of the replay amps.
            if (amp < 0 || amp >= replayAmpList.Count)
            {
                return FileLoadResult.AnotherError;
            }

            //一つのファイルに複数アンプの記録が書けるので先頭アンプの先頭行で日時を取得
            if (amp == 0 && (int)time == 0)
            {
                fileRecordDate = DateTime.Parse(items[2]);
            }

            var dev = replayAmpList[amp];

            var state = new MonitorAmpState() { State = new CyleVik.Models.AmpState(), SignalState = new ExtendLogicalSignals() };
            int[] commands;

            // Without an AnalogOrder row, the built-in variable order is assumed. With one, each
            // listed number names the variable of the matching column.
            if (analogOrders == null)
            {
                commands = WelvarexFileIO.NonPressureVersionCommand2FVars;
            }
            else
            {
                commands = new int[analogOrders.Length];

                for (int i = 0; i < commands.Length; i++)
                {
                    commands[i] = int.Parse(analogOrders[i]);
                }
            }

            // Columns 0 to 2 are plot, amp and date, so values start at column 3, and no advances
            // one column per value. With N variables, the column layout is: X3 from 3+N, X4 inputs
            // from 6+N, reserved columns from 38+N, logic from 41+N, analog inputs from 169+N.
            int no = 3;
            // 各種アンプ状態の入力
            foreach (var cmdVerNo in commands)
            {
                // The column is consumed even when the amp has no item for this variable, which
                // keeps later columns aligned.
                var value = int.Parse(items[no++]);
                var item = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == cmdVerNo);
                if (item != null)
                {
                    // Only the first 100 values become graph points; later rows update
                    // CommandValue alone.
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                }
            }
            // The state record is built from each item's CommandValue after the updates above. A
            // variable without an item gives 0.
            state.State.ControlMode = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 0)?.CommandValue ?? 0;
            state.State.PowerSupplyVoltage = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 4)?.CommandValue ?? 0;
            state.State.Temperature = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 5)?.CommandValue ?? 0;
            state.State.CommandPulseSum = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 6)?.CommandValue ?? 0;
            state.State.EncoderFeedbackPulseSum = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 7)?.CommandValue ?? 0;
            state.State.EncoderDeviation = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 8)?.CommandValue ?? 0;
            state.State.EncoderSingleTurn = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 9)?.CommandValue ?? 0;
            state.State.EncoderMultiTurn = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 10)?.CommandValue ?? 0;
            state.State.EncoderStatus = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 11)?.CommandValue ?? 0;
            state.State.ExternalScaleFeedbackPulseSum = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 12)?.CommandValue ?? 0;
            state.State.ExternalScaleDeviation = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 13)?.CommandValue ?? 0;
            state.State.ExternalScaleAbsolutePosition = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 14)?.CommandValue ?? 0;
            state.State.ExternalScaleStatus = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 15)?.CommandValue ?? 0;
            state.State.PositionDeviation = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 16)?.CommandValue ?? 0;
            state.State.RealSpeed = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 17)?.CommandValue ?? 0;
            state.State.Torque = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 18)?.CommandValue ?? 0;
            state.State.LoadRate = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 19)?.CommandValue ?? 0;
            state.State.RegenerationLoadRate = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 20)?.CommandValue ?? 0;
            state.State.AlarmNo = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 21)?.CommandValue ?? 0;
            state.State.ErrorStatusNo = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 22)?.CommandValue ?? 0;
            state.State.AmpDeratingMonitor = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 42)?.CommandValue ?? 0;
            state.State.PressureDirection = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 43)?.CommandValue ?? 0;
            state.State.PressureActual = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 44)?.CommandValue ?? 0;
            state.State.PressureDeviation = loadValueList[amp].FirstOrDefault(x => x.Command2FVarNo == 45)?.CommandValue ?? 0;

            // Two X3 input columns come first, then filler columns for any X3 inputs the amp
            // lacks. A value of 1 sets the item's X3 bit.
            var x3PhysicalSignals = dev.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX3).Take(2).ToList();
            foreach (var val in x3PhysicalSignals)
            {
                var value = int.Parse(items.Skip(no++).First());
                if (val.CommandValues.Count < 100)
                {
                    val.AddCommandValue(time, value);
                }
                else
                {
                    val.CommandValue = value;
                }
                state.State.X3PhysicalSignals[val.Command2FX3PhysicalSignalBit] = value == 1;
            }

            //存在しないX3入力分の列はスキップ
            for (int i = x3PhysicalSignals.Count; i < 2; i++)
            {
                no++;
            }

            // The third X3 column goes to the first X3 input again and overwrites its bit with
            // this value.
            var physicalInputSignalX3 = dev.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalInputSignalX3);
            var x3Value = int.Parse(items.Skip(no++).First());
            if (physicalInputSignalX3 != null)
            {
                if (physicalInputSignalX3.CommandValues.Count < 100)
                {
                    physicalInputSignalX3.AddCommandValue(time, x3Value);
                }
                else
                {
                    physicalInputSignalX3.CommandValue = x3Value;
                }
                state.State.X3PhysicalSignals[physicalInputSignalX3.Command2FX3PhysicalSignalBit] = x3Value == 1;
            }

            // Each X4 input uses a level column and an on/off count column, and both are consumed
            // even when the amp has no item. The count is appended to OnOffCounts on every row,
            // with no 100-point cap, so the save can index it by plot number.
            for (int physicalInputSignalX4 = 0; physicalInputSignalX4 < 10; physicalInputSignalX4++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var pulseCount = int.Parse(items.Skip(no++).First());

                var item = dev.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalInputSignalX4 && x.Command33PhysicalSignalBit == physicalInputSignalX4);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    item.OnOffCount = pulseCount;
                    item.OnOffCounts.Add(pulseCount);
                    state.SignalState.PhysicalInputSignal[physicalInputSignalX4] = value == 1;
                }
            }

            // X4 outputs use the same two-column layout.
            for (int physicalOutputSignalX4 = 0; physicalOutputSignalX4 < 6; physicalOutputSignalX4++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var pulseCount = int.Parse(items.Skip(no++).First());

                var item = dev.MonitorItemPhysicStatus.FirstOrDefault(x => x.Type == MonitorItemType.PhysicalOutputSignalX4 && x.Command33PhysicalSignalBit == physicalOutputSignalX4);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    item.OnOffCount = pulseCount;
                    item.OnOffCounts.Add(pulseCount);
                    state.SignalState.PhysicalOutputSignal[physicalOutputSignalX4] = value == 1;
                }
            }

            //don't use monitor ID 3つ分はスキップ
            no += 3;

            // Four blocks of 32 logic columns, in the order the save writes them; a value of 1
            // sets the matching flag.
            for (int logicInputSignal = 0; logicInputSignal <= 31; logicInputSignal++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var item = dev.MonitorItemLogicInStatus.FirstOrDefault(x => x.Command2FLogicalSignalBit == logicInputSignal);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    state.SignalState.LogicalInputSignal[logicInputSignal] = value == 1;
                }
            }

            for (int logicOutputSignal = 32; logicOutputSignal <= 63; logicOutputSignal++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var item = dev.MonitorItemLogicOutStatus.FirstOrDefault(x => x.Command2FLogicalSignalBit == logicOutputSignal);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    // Output bits 32..63 land in LogicalOutputSignal at bit − 32, so bit 40 sets
                    // index 8.
                    state.SignalState.LogicalOutputSignal[logicOutputSignal - 32] = value == 1;
                }
            }

            for (int logicInputSignal = 0; logicInputSignal <= 31; logicInputSignal++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var item = dev.MonitorItemLogicInStatus.FirstOrDefault(x => x.Command33LogicalSignalBit == logicInputSignal);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    state.SignalState.ExtendedLogicalInputSignal[logicInputSignal] = value == 1;
                }
            }

            for (int logicOutputSignal = 0; logicOutputSignal <= 31; logicOutputSignal++)
            {
                var value = int.Parse(items.Skip(no++).First());
                var item = dev.MonitorItemLogicOutStatus.FirstOrDefault(x => x.Command33LogicalSignalBit == logicOutputSignal);
                if (item != null)
                {
                    if (item.CommandValues.Count < 100)
                    {
                        item.AddCommandValue(time, value);
                    }
                    else
                    {
                        item.CommandValue = value;
                    }
                    state.SignalState.ExtendedLogicalOutputSignal[logicOutputSignal] = value == 1;
                }
            }

            //アナログ入力の列は存在する分だけ読み込む
            if (dev.MonitorItemAnalogInput.Count > 0)
            {
                // Analog columns are read only while the row still has columns, so a shorter row
                // leaves the remaining analog items unchanged.
                foreach (var val in dev.MonitorItemAnalogInput)
                {
                    if (no <= items.Length - 1)
                    {
                        var value = int.Parse(items.Skip(no++).First());

                        if (val != null)
                        {
                            if (val.CommandValues.Count < 100)
                            {
                                val.AddCommandValue(time, value);
                            }
                            else
                            {
                                val.CommandValue = value;
                            }
                        }
                    }
                }
                state.State.Pin14Voltage = dev.MonitorItemAnalogInput.FirstOrDefault(x => x.Command2FVarNo == 1)?.CommandValue ?? 0;
                state.State.Pin16Voltage = dev.MonitorItemAnalogInput.FirstOrDefault(x => x.Command2FVarNo == 2)?.CommandValue ?? 0;
                state.State.Pin18Voltage = dev.MonitorItemAnalogInput.FirstOrDefault(x => x.Command2FVarNo == 3)?.CommandValue ?? 0;
            }

            // PinCounts slot i takes the latest on/off count of the X4 item for high/low target i,
            // or 0 when no item has that pin. The loop stops at the shorter of the two lengths.
            for (int i = 0; i < state.State.PinCounts.Length; i++)
            {
                if (i >= dev.MonitorMeasuredData.HighLowCountTarget.Count)
                {
                    break;
                }

                var pinNo = dev.MonitorMeasuredData.HighLowCountTarget[i];
                var item = dev.MonitorItemPhysicStatus.FirstOrDefault(x => x.PinNo == pinNo && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));
                state.State.PinCounts[i] = item?.OnOffCounts?.Last() ?? 0;
            }

            // The temp file time is SamplingCycle × (records so far + 1). With cycle 500, the
            // first record is stored at 500 while its graph time above is 0.
            state.Time = dev.MonitorMeasuredData.SamplingCycle * (dev.MonitorMeasuredData.RealAmpStateDataCount + 1);
            // Every row is written and flushed to the temp file, which SaveMonitorFileForMon7
            // reads back once an amp has more than 100 samples.
            WriteTempFile(state.Time, dev, state);
            FlushTempFile(dev);

            // Only the first 100 states are kept in memory. RealAmpStateDataCount counts every row
            // and equals the index at which the next record will sit in the temp file.
            if (dev.MonitorMeasuredData.MonitorAmpStateList.Count < 100)
            {
                dev.MonitorMeasuredData.MonitorAmpStateList.Add(state);
            }

            dev.MonitorMeasuredData.RealAmpStateDataCount++;

            return FileLoadResult.Success;
        }

        /// <summary>
        /// ログデータの読込
        /// </summary>
        /// <param name="productNo">アンプ製品名</param>
        /// <param name="items">読込項目</param>
        /// <param name="dt">採取日時</param>
        /// <param name="ampState">アンプ情報</param>
        /// <param name="extendLogicalSignals">拡張ロジ信号</param>
        /// <param name="bits">ビット配列</param>
        /// <returns>読込結果</returns>
        private static FileLoadResult LoadLogDataForMon5(string productNo, string[] items, ref DateTime dt, out CyleVik.Models.AmpState ampState, out ExtendLogicalSignals extendLogicalSignals, out bool[] bits)
        {
            ampState = new CyleVik.Models.AmpState();
            extendLogicalSignals = new ExtendLogicalSignals();
            bits = new bool[128];

            // Rows with fewer than 64 columns fail, because the decoding below reads fixed
            // positions up to column 63.
            if (items.Count() < 64)
            {
                return FileLoadResult.AnotherError;
            }
            // The row with plot number 0 supplies the recording date from column 1.
            if (items[0] == "0")
            {
                dt = DateTime.Parse(items[1]);
            }

            // Fixed column positions. Torque and load rate are divided by their scaling constants
            // and truncated.
            ampState = new CyleVik.Models.AmpState()
            {
                ControlMode = int.Parse(items[6]),
                PositionDeviation = int.Parse(items[22]),
                EncoderDeviation = int.Parse(items[14]),
                ExternalScaleDeviation = int.Parse(items[19]),
                CommandPulseSum = int.Parse(items[12]),
                EncoderFeedbackPulseSum = int.Parse(items[13]),
                ExternalScaleFeedbackPulseSum = int.Parse(items[18]),
                EncoderSingleTurn = int.Parse(items[15]),
                EncoderMultiTurn = int.Parse(items[16]),
                EncoderStatus = int.Parse(items[17]),
                RealSpeed = int.Parse(items[23]),
                Torque = (int)(double.Parse(items[24]) / ScalingTorque),
                LoadRate = (int)(double.Parse(items[25]) / ScalingLoadRate),
                RegenerationLoadRate = int.Parse(items[26]),
                PowerSupplyVoltage = int.Parse(items[10]),
                Temperature = int.Parse(items[11])
            };

            // Pin counts come from column 29 onward, one column per PinCounts slot.
            for (int i = 0; i < ampState.PinCounts.Length; i++)
            {
                ampState.PinCounts[i] = int.Parse(items[29 + i]);
            }

            List<PinParamInfo> list = IoSettings.Instance.GetPinParamAllocations(productNo);
            // X4 levels are packed eight per column from column 32: bit i is bit i%8 of column
            // 32+i/8. So bit 10 is tested with mask 4 in column 33.
            for (int i = 0; i < ampState.X4PhysicalSignals.Length; i++)
            {
                ampState.X4PhysicalSignals[i] = (int.Parse(items[32 + (i / 8)]) & (int)Math.Pow(2, i % 8)) > 0;
            }

            // Physical inputs SI1..SI10 and outputs SO1..SO6 take the X4 level at their allocated
            // first pin, where pin 1 is bit 0. A name without an allocation leaves its flag false.
            for (int i = 0; i < 10; i++)
            {
                PinParamInfo input = list.Where((PinParamInfo x) => x.ParamName == "SI" + (i + 1) && x.IsInput).FirstOrDefault();
                if (input != null)
                {
                    extendLogicalSignals.PhysicalInputSignal[i] = ampState.X4PhysicalSignals[input.FirstPinNo - 1];
                }
            }
            for (int i = 0; i < 6; i++)
            {
                PinParamInfo output = list.Where((PinParamInfo x) => x.ParamName == "SO" + (i + 1) && x.IsInput == false).FirstOrDefault();
                if (output != null)
                {
                    extendLogicalSignals.PhysicalOutputSignal[i] = ampState.X4PhysicalSignals[output.FirstPinNo - 1];
                }
            }

            // X3 levels are packed the same way from column 39, and the logical signals from
            // column 40.
            for (int i = 0; i < ampState.X3PhysicalSignals.Length; i++)
            {
                ampState.X3PhysicalSignals[i] = (int.Parse(items[39 + (i / 8)]) & (int)Math.Pow(2, i % 8)) > 0;
            }

            for (int i = 0; i < ampState.LogicalSignals.Length; i++)
            {
                ampState.LogicalSignals[i] = (int.Parse(items[40 + (i / 8)]) & (int)Math.Pow(2, i % 8)) > 0;
            }

            // Analog voltages are multiplied by 100 and truncated, so 1.25 becomes 125.
            ampState.Pin14Voltage = (int)(double.Parse(items[7]) * 100);
            ampState.Pin16Voltage = (int)(double.Parse(items[8]) * 100);
            ampState.Pin18Voltage = (int)(double.Parse(items[9]) * 100);

            //拡張版追加ビット情報解析
            int j = 0;
            // Each of columns 40..47 is expanded into 32 bits, lowest bit first on little-endian
            // hosts, and copied at an offset that advances by only 8. Each next column therefore
            // overwrites all but the low byte of the one before, and bits 0..63 end up holding the
            // low byte of each column in turn.
            foreach (var val in items.Skip(40).Take(8))
            {
                if (val != null)
                {
                    BitArray bitArray = new BitArray(BitConverter.GetBytes(int.Parse(val)));
                    bitArray.Cast<bool>().ToArray().CopyTo(bits, j);
                }
                j += 8;
            }
            //拡張版解析
            if (!string.IsNullOrEmpty(items[62]) && !string.IsNullOrEmpty(items[63]))
            {
                // When columns 62 and 63 are both present, each fills a full 32 bits, at 64 and at
                // 96. This completes the 128 flags that AddFileDataForMon5 splits into four logic
                // arrays.
                foreach (var val in items.Skip(62).Take(2))
                {
                    if (val != null)
                    {
                        BitArray bitArray = new BitArray(BitConverter.GetBytes(int.Parse(val)));
                        bitArray.Cast<bool>().ToArray().CopyTo(bits, j);
                    }
                    j += 32;
                }
            }

            return FileLoadResult.Success;
        }

        /// <summary>
        /// モニタデータの追加
        /// </summary>
        /// <param name="dev">Monファイルから読み込まれたアンプ</param>
        /// <param name="selectAmp">Onlineで現在モニタに表示されているアンプ</param>
        /// <param name="time">記録時間</param>
        /// <param name="state">アンプ情報</param>
        /// <param name="extendedSignalState">拡張ロジ信号</param>
        private static void AddFileDataForMon5(ServoAmp dev, ServoAmp selectAmp, int time, CyleVik.Models.AmpState state, ExtendLogicalSignals extendedSignalState, bool[] bits)
        {
            // Turns one decoded mon5 row into graph points, on/off counts and a stored state for
            // the replay amp.
            var tempState = new MonitorAmpState();
            if (state != null)
            {
                // Graph points are added only for the first 100 samples.
                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count < 100)
                {
                    SetResultFromAmpState(time, dev.MonitorItemInternal, state, selectAmp);
                    SetResultFromAmpState(time, dev.MonitorItemEncorderInfo, state, selectAmp);
                    SetResultFromAmpState(time, dev.MonitorItemPulse, state, selectAmp);

                    foreach (var item in dev.MonitorItemPhysicStatus)
                    {
                        // X3のみ、設定関係なしにレベルで保存する必要があるのでここの処理のみ相違
                        if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                        {
                            // X3 items are stored as raw levels from the X3 bits here, because
                            // SetResultFromExtendedSignalState skips them.
                            int value = state.X3PhysicalSignals[item.Command2FX3PhysicalSignalBit] ? 1 : 0;
                            item.CommandValues.Add(new OxyPlot.DataPoint(time, value));
                            item.DisplayValues.Add(new OxyPlot.DataPoint(time, double.Parse(item.GetDisplayValue(value))));
                        }
                    }
                }
                tempState.State = state;
            }
            if (extendedSignalState != null && bits != null)
            {
                // The 128 flags are split into blocks of 32: logical inputs, logical outputs,
                // extended inputs and extended outputs.
                for (int i = 0; i < 32; i++)
                {
                    extendedSignalState.LogicalInputSignal[i] = bits[i];
                }
                for (int i = 0; i < 32; i++)
                {
                    extendedSignalState.LogicalOutputSignal[i] = bits[i + 32];
                }
                for (int i = 0; i < 32; i++)
                {
                    extendedSignalState.ExtendedLogicalInputSignal[i] = bits[i + 64];
                }
                for (int i = 0; i < 32; i++)
                {
                    extendedSignalState.ExtendedLogicalOutputSignal[i] = bits[i + 96];
                }

                if (dev.MonitorMeasuredData.MonitorAmpStateList.Count < 100)
                {
                    // The control mode comes from the state. Without a state it falls back to the
                    // amp's control-mode item, and otherwise to Position.
                    ControlModeTypes controlMode = ControlModeTypes.Position;
                    if (state != null)
                    {
                        controlMode = (ControlModeTypes)state.ControlMode;
                    }
                    else
                    {
                        var chItem = dev.MonitorItemInternal.Where(x => x.Type == MonitorItemType.AmpInformation && x.Command2FVarNo == 0).FirstOrDefault();
                        if (chItem != null)
                        {
                            controlMode = chItem.CurrentControlMode;
                        }
                    }

                    SetResultFromExtendedSignalState(time, dev.MonitorItemPhysicStatus, extendedSignalState, controlMode);
                    SetResultFromExtendedSignalState(time, dev.MonitorItemLogicInStatus, extendedSignalState, controlMode);
                    SetResultFromExtendedSignalState(time, dev.MonitorItemLogicOutStatus, extendedSignalState, controlMode);
                }

                tempState.SignalState = extendedSignalState;
            }

            // The first three high/low targets must exist, since targetPins[0..2] are indexed
            // directly. Each X4 item whose pin matches target n gets PinCounts[n], every other X4
            // item gets 0, and one count is appended per sample with no cap.
            var targetPins = dev.MonitorMeasuredData.HighLowCountTarget;
            var list = WelvarexManager.Instance.GetMonitorPinInfoDB(dev.ProductNo);

            MonitorPinInfo info1 = null;
            MonitorPinInfo info2 = null;
            MonitorPinInfo info3 = null;

            info1 = list.FirstOrDefault(x => x.IsEnable && x.PinNo == targetPins[0] && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));
            info2 = list.FirstOrDefault(x => x.IsEnable && x.PinNo == targetPins[1] && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));
            info3 = list.FirstOrDefault(x => x.IsEnable && x.PinNo == targetPins[2] && (x.Type == MonitorItemType.PhysicalInputSignalX4 || x.Type == MonitorItemType.PhysicalOutputSignalX4));

            foreach (var item in dev.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalInputSignalX4))
            {
                if (item != null)
                {
                    if (info1 != null && item.Id == info1.Id)
                    {
                        item.OnOffCount = state.PinCounts[0];
                        item.OnOffCounts.Add(state.PinCounts[0]);
                    }
                    else if (info2 != null && item.Id == info2.Id)
                    {
                        item.OnOffCount = state.PinCounts[1];
                        item.OnOffCounts.Add(state.PinCounts[1]);
                    }
                    else if (info3 != null && item.Id == info3.Id)
                    {
                        item.OnOffCount = state.PinCounts[2];
                        item.OnOffCounts.Add(state.PinCounts[2]);
                    }
                    else
                    {
                        item.OnOffCount = 0;
                        item.OnOffCounts.Add(0);
                    }
                }
            }
            foreach (var item in dev.MonitorItemPhysicStatus.Where(x => x.Type == MonitorItemType.PhysicalOutputSignalX4))
            {
                if (item != null)
                {
                    if (info1 != null && item.Id == info1.Id)
                    {
                        item.OnOffCount = state.PinCounts[0];
                        item.OnOffCounts.Add(state.PinCounts[0]);
                    }
                    else if (info2 != null && item.Id == info2.Id)
                    {
                        item.OnOffCount = state.PinCounts[1];
                        item.OnOffCounts.Add(state.PinCounts[1]);
                    }
                    else if (info3 != null && item.Id == info3.Id)
                    {
                        item.OnOffCount = state.PinCounts[2];
                        item.OnOffCounts.Add(state.PinCounts[2]);
                    }
                    else
                    {
                        item.OnOffCount = 0;
                        item.OnOffCounts.Add(0);
                    }
                }
            }

            // Only the first 100 states are kept in memory, while the counter keeps counting every
            // sample.
            if (dev.MonitorMeasuredData.MonitorAmpStateList.Count < 100)
            {
                dev.MonitorMeasuredData.MonitorAmpStateList.Add(tempState);
            }
            dev.MonitorMeasuredData.RealAmpStateDataCount++;
        }

        /// <summary>
        /// 一時ファイルからの読み出し
        /// </summary>
        /// <param name="dev">読み出し対象アンプ</param>
        /// <returns>アンプ情報</returns>
        private static MonitorAmpState ReadTempFile(ServoAmp dev)
        {
            // Expects the reader to sit at the start of a record, as GetAmpStateFromFile arranges
            // under the reader lock. Reading past the end throws EndOfStreamException.
            var file = tempFileList.Where(x => x.Amp == dev).FirstOrDefault();
            if (file == null || file.FileReader == null)
            {
                return null;
            }

            MonitorAmpState monitorAmpState = new MonitorAmpState
            {
                State = new CyleVik.Models.AmpState(),
                SignalState = new ExtendLogicalSignals()
            };

            // 読み取り用ファイルから読み込み
            monitorAmpState.Time = file.FileReader.ReadInt32();

            // Fields are read in exactly the order WriteTempFile wrote them.
            monitorAmpState.State.ControlMode = file.FileReader.ReadInt32();
            monitorAmpState.State.Pin14Voltage = file.FileReader.ReadInt32();
            monitorAmpState.State.Pin16Voltage = file.FileReader.ReadInt32();
            monitorAmpState.State.Pin18Voltage = file.FileReader.ReadInt32();
            monitorAmpState.State.PowerSupplyVoltage = file.FileReader.ReadInt32();
            monitorAmpState.State.Temperature = file.FileReader.ReadInt32();
            monitorAmpState.State.CommandPulseSum = file.FileReader.ReadInt32();
            monitorAmpState.State.EncoderFeedbackPulseSum = file.FileReader.ReadInt32();
            monitorAmpState.State.EncoderDeviation = file.FileReader.ReadInt32();
            monitorAmpState.State.EncoderSingleTurn = file.FileReader.ReadInt32();
            monitorAmpState.State.EncoderMultiTurn = file.FileReader.ReadInt32();
            monitorAmpState.State.EncoderStatus = file.FileReader.ReadInt32();
            monitorAmpState.State.ExternalScaleFeedbackPulseSum = file.FileReader.ReadInt32();
            monitorAmpState.State.ExternalScaleDeviation = file.FileReader.ReadInt32();
            monitorAmpState.State.ExternalScaleAbsolutePosition = file.FileReader.ReadInt32();
            monitorAmpState.State.ExternalScaleStatus = file.FileReader.ReadInt32();
            monitorAmpState.State.PositionDeviation = file.FileReader.ReadInt32();
            monitorAmpState.State.RealSpeed = file.FileReader.ReadInt32();
            monitorAmpState.State.Torque = file.FileReader.ReadInt32();
            monitorAmpState.State.LoadRate = file.FileReader.ReadInt32();
            monitorAmpState.State.RegenerationLoadRate = file.FileReader.ReadInt32();
            monitorAmpState.State.AlarmNo = file.FileReader.ReadInt32();
            monitorAmpState.State.ErrorStatusNo = file.FileReader.ReadInt32();
            monitorAmpState.State.AmpDeratingMonitor = file.FileReader.ReadInt32();
            monitorAmpState.State.PressureDirection = file.FileReader.ReadInt32();
            monitorAmpState.State.PressureActual = file.FileReader.ReadInt32();
            monitorAmpState.State.PressureDeviation = file.FileReader.ReadInt32();

            // Array lengths come from a new AmpState and ExtendLogicalSignals, so they match the
            // writer only while those lengths stay the same.
            for (int i = 0; i < monitorAmpState.State.PinCounts.Length; i++)
            {
                monitorAmpState.State.PinCounts[i] = file.FileReader.ReadInt32();
            }

            for (int i = 0; i < monitorAmpState.State.X4PhysicalSignals.Length; i++)
            {
                monitorAmpState.State.X4PhysicalSignals[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.State.X3PhysicalSignals.Length; i++)
            {
                monitorAmpState.State.X3PhysicalSignals[i] = file.FileReader.ReadBoolean();
            }

            for (int i = 0; i < monitorAmpState.SignalState.LogicalInputSignal.Length; i++)
            {
                monitorAmpState.SignalState.LogicalInputSignal[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.SignalState.LogicalOutputSignal.Length; i++)
            {
                monitorAmpState.SignalState.LogicalOutputSignal[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.SignalState.ExtendedLogicalInputSignal.Length; i++)
            {
                monitorAmpState.SignalState.ExtendedLogicalInputSignal[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.SignalState.ExtendedLogicalOutputSignal.Length; i++)
            {
                monitorAmpState.SignalState.ExtendedLogicalOutputSignal[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.SignalState.PhysicalInputSignal.Length; i++)
            {
                monitorAmpState.SignalState.PhysicalInputSignal[i] = file.FileReader.ReadBoolean();
            }
            for (int i = 0; i < monitorAmpState.SignalState.PhysicalOutputSignal.Length; i++)
            {
                monitorAmpState.SignalState.PhysicalOutputSignal[i] = file.FileReader.ReadBoolean();
            }

            return monitorAmpState;
        }


        /// <summary>
        /// 随時格納配列へのステート情報割合
        /// </summary>
        /// <param name="time">増加記録時間</param>
        /// <param name="itemList">格納対象リスト</param>
        /// <param name="state">取得した値</param>
        /// <param name="selectAmp"></param>
        private static void SetResultFromAmpState(int time, ObservableCollection<MonitorItem> itemList, CyleVik.Models.AmpState state, ServoAmp selectAmp, bool isInsertFront = false)
        {
            // For each item, appends a command point and a display point at time, or inserts both
            // at the front when isInsertFront is set.
            foreach (var item in itemList)
            {
                bool result = false;
                var value = GetValueFromState(state, item.Command2FVarNo, out result);

                if (result)
                {
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, value));
                    }
                    else
                    {
                        item.CommandValues.Add(new OxyPlot.DataPoint(time, value));
                    }
                }
                else
                {
                    //値が取得できない項目は最終入力値を入れる
                    if (item.CommandValues.Count > 0)
                    {
                        // Repeats the Y of the last point in the list, or uses 0 when the list is
                        // empty.
                        value = (int)item.CommandValues.Last().Y;
                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, item.CommandValues.Last().Y));
                        }
                        else
                        {
                            item.CommandValues.Add(new OxyPlot.DataPoint(time, item.CommandValues.Last().Y));
                        }
                    }
                    else
                    {
                        value = 0;
                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, 0));
                        }
                        else
                        {
                            item.CommandValues.Add(new OxyPlot.DataPoint(time, 0));
                        }
                    }
                }

                //ここは加工対象を表示用にも格納しておく
                if ((item.Type == MonitorItemType.AmpInformation && item.Command2FVarNo == 0) ||
                    (item.Type == MonitorItemType.AmpInformation && item.Command2FVarNo == 21))
                {
                    // The control mode (variable 0) and the alarm number (variable 21) keep their
                    // raw value as the display value.
                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new OxyPlot.DataPoint(time, value));
                    }
                    else
                    {
                        item.DisplayValues.Add(new OxyPlot.DataPoint(time, value));
                    }
                }
                else
                {
                    double displayValue = 0;
                    // Pulse-sum items get a display point of 0 here. Their offset mode and offset
                    // come from selectAmp's OffsetValues keyed by item Id, and are left as they
                    // are when selectAmp is null.
                    if (item.Type == MonitorItemType.PulseSum)
                    {
                        if (selectAmp != null)
                        {
                            if (selectAmp.MonitorMeasuredData.OffsetValues.ContainsKey(item.Id))
                            {
                                item.IsPulseOffsetMode = true;
                                item.OffsetValue = selectAmp.MonitorMeasuredData.OffsetValues[item.Id];
                            }
                            else
                            {
                                item.IsPulseOffsetMode = false;
                                item.OffsetValue = 0;
                            }
                        }
                    }
                    else
                    {
                        // Other items use the text from GetDisplayValue, parsed with double.Parse
                        // under the current culture.
                        displayValue = double.Parse(item.GetDisplayValue(value));
                    }

                    if (isInsertFront)
                    {
                        item.DisplayValues.Insert(0, new OxyPlot.DataPoint(time, displayValue));
                    }
                    else
                    {
                        item.DisplayValues.Add(new OxyPlot.DataPoint(time, displayValue));
                    }
                }
            }
        }

        /// <summary>
        /// 随時格納配列へのステート情報割合
        /// </summary>
        /// <param name="time">増加記録時間</param>
        /// <param name="itemList">格納対象リスト</param>
        /// <param name="state">取得した値</param>
        /// <param name="controlMode">制御指令モード</param>
        private static void SetResultFromExtendedSignalState(int time, ObservableCollection<MonitorItem> itemList, ExtendLogicalSignals state, ControlModeTypes controlMode, bool isInsertFront = false)
        {
            foreach (var item in itemList)
            {
                if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    // X3は別途格納するのでここでは格納しない
                    continue;
                }

                // The value comes from the signal array chosen by item type. When none applies,
                // the last Y is repeated, or 0 is used for an empty list.
                bool isEnableValue = false;
                int iOResponse = GetValueFromExtendedSignalState(item, state, out isEnableValue);

                if (isEnableValue)
                {
                    // CurrentControlMode is set on every path before GetDisplayValue is called
                    // below.
                    item.CurrentControlMode = controlMode;
                    if (isInsertFront)
                    {
                        item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, iOResponse));
                    }
                    else
                    {
                        item.CommandValues.Add(new OxyPlot.DataPoint(time, iOResponse));
                    }
                }
                else
                {
                    //値が取得できない項目は最終入力値を入れる
                    if (item.CommandValues.Count > 0)
                    {
                        iOResponse = (int)item.CommandValues.Last().Y;
                        item.CurrentControlMode = controlMode;
                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, item.CommandValues.Last().Y));
                        }
                        else
                        {
                            item.CommandValues.Add(new OxyPlot.DataPoint(time, item.CommandValues.Last().Y));
                        }
                    }
                    else
                    {
                        iOResponse = 0;
                        item.CurrentControlMode = controlMode;
                        if (isInsertFront)
                        {
                            item.CommandValues.Insert(0, new OxyPlot.DataPoint(time, 0));
                        }
                        else
                        {
                            item.CommandValues.Add(new OxyPlot.DataPoint(time, 0));
                        }
                    }
                }

                // The display point is the GetDisplayValue text parsed as a double.
                if (isInsertFront)
                {
                    item.DisplayValues.Insert(0, new OxyPlot.DataPoint(time, double.Parse(item.GetDisplayValue(iOResponse))));
                }
                else
                {
                    item.DisplayValues.Add(new OxyPlot.DataPoint(time, double.Parse(item.GetDisplayValue(iOResponse))));
                }
            }
        }

        /// <summary>
        /// アンプ情報CMDVARの値取得
        /// </summary>
        /// <param name="state">値格納ステート</param>
        /// <param name="command2FVarNo">取得対象情報の種別</param>
        /// <param name="isEnableValue">値格納有無</param>
        /// <returns>指定種類で取得した値</returns>
        private static int GetValueFromState(CyleVik.Models.AmpState state, int command2FVarNo, out bool isEnableValue)
        {
            // Maps a variable number to its AmpState field. Numbers with no case, such as 23 to
            // 41, return 0 with isEnableValue false, which callers treat as "no value".
            int value = 0;
            isEnableValue = true;
            switch (command2FVarNo)
            {
                case 0:                                 // 制御指令モード
                    value = state.ControlMode; //指令モード(位置/速度/トルク/全閉)             0:位置制御/1:内部速度制御/2:アナログ速度制御/3:アナログトルク制御/4:フルクローズ制御
                    break;
                case 1:                                 // アナログ入力1
                    value = state.Pin14Voltage; // X7コネクタ(PIN14)への入力電圧
                    break;
                case 2:                                 // アナログ入力2
                    value = state.Pin16Voltage; // X7コネクタ(PIN16)への入力電圧
                    break;
                case 3:                                 // アナログ入力3
                    value = state.Pin18Voltage; // X7コネクタ(PIN18)への入力電圧
                    break;
                case 4:                                 // 電源電圧
                    value = state.PowerSupplyVoltage; // VDC(主回路制御モジュール基盤の電源電圧
                    break;
                case 5:                                 // アンプ内温度
                    value = state.Temperature; // 放熱器温度
                    break;
                case 6:                                 // アンプパルス総和
                    value = state.CommandPulseSum; // アンプ指令位置偏差積分値
                    break;
                case 7:                                 // エンコーダパルス総和
                    value = state.EncoderFeedbackPulseSum; // エンコーダ帰還位置積分値
                    break;
                case 8:                                 // エンコーダ指令位置偏差
                    value = state.EncoderDeviation; // エンコーダ指令位置偏差積分値
                    break;
                case 9:                                 // エンコーダ１回転データ
                    value = state.EncoderSingleTurn; // エンコーダ１回転内位置データ
                    break;
                case 10:                                // エンコーダ回転数
                    value = state.EncoderMultiTurn; // エンコーダ積算回転数
                    break;
                case 11:                                // エンコーダステータス
                    value = state.EncoderStatus; // エンコーダステータス(絶対位置系)
                    break;
                case 12:                                // 外部スケールパルス総和
                    value = state.ExternalScaleFeedbackPulseSum; // 外部スケール積算帰還カウント値
                    break;
                case 13:                                // 外部スケール指令位置偏差
                    value = state.ExternalScaleDeviation; // 外扁帰還位置積分値
                    break;
                case 14:                                // 外部スケール絶対位置
                    value = state.ExternalScaleAbsolutePosition; // 外部絶対位置(インクリメンタル値)データ
                    break;
                case 15:                                // 外部スケールステータス
                    value = state.ExternalScaleStatus; // 外スステータス(絶対位置系)
                    break;
                case 16:                                // アンプ指令位置偏差
                    value = state.PositionDeviation; // 指令-帰還位置偏差パルス数
                    break;
                case 17:                                // 実速度
                    value = state.RealSpeed; // 実速度
                    break;
                case 18:                                // トルク指令
                    value = state.Torque; // 実トルク(ＤＣ母線電流相当分をＦＦ補償で削除したもの)
                    break;
                case 19:                                // 負荷率
                    value = state.LoadRate; // 負荷率
                    break;
                case 20:                                // 回生負荷率
                    value = state.RegenerationLoadRate; // 回生負荷率
                    break;
                case 21:                                // 警告番号
                    value = state.AlarmNo; // 警報番号
                    break;
                case 22:                                // エラー番号
                    value = state.ErrorStatusNo; // 警告番号
                    break;
                case 42:                                // アンプディレーティングモニタ
                    value = state.AmpDeratingMonitor; // アンプディレーティングモニタ情報
                    break;
                case 43:                                // 指令圧力
                    value = state.PressureDirection; // 指令圧力データ
                    break;
                case 44:                                // 実圧力
                    value = state.PressureActual; // 実圧力データ
                    break;
                case 45:                                // 圧力偏差
                    value = state.PressureDeviation; // 圧力偏差データ
                    break;
                default:                                                    // 上記以外は格納値の有無のフラグを指定
                    isEnableValue = false;
                    break;
            }

            return value;
        }

        /// <summary>
        /// EXT/LOGIによるIOのIO状態取得
        /// </summary>
        /// <param name="item">対象項目</param>
        /// <param name="state">値格納ステート</param>
        /// <param name="isEnableValue">個別データかどうか</param>
        /// <returns>指定ピンのIO状態</returns>
        private static int GetValueFromExtendedSignalState(MonitorItem item, ExtendLogicalSignals state, out bool isEnableValue)
        {
            // Reads one flag as 0 or 1 from the array chosen by item type. X3 and any other type
            // return 0 with isEnableValue false.
            int value = 0;
            isEnableValue = true;

            switch (item.Type)
            {
                case MonitorItemType.PhysicalInputSignalX4:    // 物理ポートSI
                    value = state.PhysicalInputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    break;
                case MonitorItemType.PhysicalOutputSignalX4:   // 物理ポートSO
                    value = state.PhysicalOutputSignal[item.Command33PhysicalSignalBit] ? 1 : 0;
                    break;
                case MonitorItemType.LogicalInputSignal:      // LogIn
                    // A Command2F bit of -1 or less means the item is addressed by its Command33
                    // bit in the extended array.
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        value = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                    }
                    else
                    {
                        value = state.ExtendedLogicalInputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                case MonitorItemType.LogicalOutputSignal:     // LogOut
                    if (item.Command2FLogicalSignalBit > -1)
                    {
                        // An output-typed item marked as an input reads the input array.
                        // Otherwise, Command2F bits 32..63 map to output index bit − 32, so bit 35
                        // reads index 3.
                        if (item.IsInput)
                        {
                            value = state.LogicalInputSignal[item.Command2FLogicalSignalBit] ? 1 : 0;
                        }
                        else
                        {
                            value = state.LogicalOutputSignal[item.Command2FLogicalSignalBit - 32] ? 1 : 0;
                        }
                    }
                    else
                    {
                        value = state.ExtendedLogicalOutputSignal[item.Command33LogicalSignalBit] ? 1 : 0;
                    }
                    break;
                default:                        // 上記以外は格納値の有無のフラグを指定
                    isEnableValue = false;
                    break;
            }

            return value;
        }
        #endregion Load用 PrivateMethod
    }
}
