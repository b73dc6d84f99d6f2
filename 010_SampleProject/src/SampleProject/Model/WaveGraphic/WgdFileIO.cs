/*
 * Reads and writes waveform measurement files as plain comma-separated text. Each file is a series
 * of sections, and every section ends with a "#----" separator line. To save, SaveWgd7File puts
 * the sections together from the Create* helpers (device info, trigger and sampling settings,
 * optional timestamp, sample rows, parameters, then optional presets, evaluation or view range,
 * and system info last), finds a free file name and writes the lines as UTF-8. To load,
 * LoadWgd7File chooses between two parser families by the extension (wgc/wgd/wgp 5 or 6, or wgd7)
 * and drops every line that begins with '#'. Each Parse* method then finds its own header anywhere
 * in the remaining lines with a case-sensitive Contains and takes the first match. The settings
 * parse has to succeed first, because the data, parameter and view parsers all read the channel
 * layout from the WaveGraphicParameter it builds.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Windows.Media;
using OxyPlot.Axes;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.Linear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;
using SampleProject.ViewModel.WaveGraphic;

namespace SampleProject.Model.WaveGraphic
{
  public class WgdFileIO
  {
    /// <summary>
    /// Written as the last line of every section. LoadWgd7File drops every line whose first
    /// character is '#', so no parser ever sees these separators.
    /// </summary>
    protected const string WelvarexFileIOSeparatorLine = "#----------------------------------------------";
    protected const string FileHedderFileVersion = "FileVersion";
    /// <summary>
    /// CreateInfoDataList writes this exact line into every file it builds. On load, GetFileVersion
    /// finds it through the shorter header, and a version of 0 or more selects the newer field
    /// order in ParseParameterSectionWELVAREX7File.
    /// </summary>
    protected const string FileHedderFileVersion0 = "FileVersion,0";
    protected const string FileHedderModel = "Model";
    protected const string FileHedderModel2 = "MODEL";
    /// <summary>
    /// The wgd7 loader needs a line with this header: ParseMotorProductIdSectionForWELVAREX7File
    /// returns false without it, and the load then ends with AnotherError.
    /// </summary>
    protected const string FileHeaderMotorProductId = "MOTOR PRODUCT ID";
    protected const string FileHeaderMotorSerial = "MOTOR SERIAL";
    protected const string FileHeaderParameter = "PARAMETER";
    protected const string FileHeaderPreset = "PRESET";
    protected const string FileHeaderRectBold = "VIEW RECT BOLD";
    protected const string FileHeaderRectColor = "VIEW RECT COLOR";
    protected const string FileHeaderRectSmoothing = "VIEW RECT SMOOTHING";
    protected const string FileHeaderViewRectX = "VIEW RECT X";
    protected const string FileHeaderViewRectY = "VIEW RECT Y";
    /// <summary>
    /// The header without a trailing comma is the search key for data rows. The comma form below is
    /// the write prefix, and the row number is appended to it directly.
    /// </summary>
    protected const string FileHeaderWaveGraphData2 = "WAVE GRAPH DATA";
    /// <summary>
    /// CreateMeasurementDataList appends a four-digit row number to this prefix, so "WAVE GRAPH
    /// DATA,0001" puts the row number in field 1. Both data readers check that field for
    /// continuity.
    /// </summary>
    protected const string FileHeaderWaveGraphData = "WAVE GRAPH DATA,";
    protected const string FileHeaderWaveGraphDate = "WAVE GRAPH DATE";
    /// <summary>
    /// Search key for ParseDateTimestamp. The comma form below is the write prefix, and the
    /// timestamp value is appended to it directly.
    /// </summary>
    protected const string FileHeaderWaveGraphDispTriggerTimeStamp2 = "WAVE GRAPH DISP TRIGGER TIMESTAMP";
    protected const string FileHeaderWaveGraphDispTriggerTimeStamp = "WAVE GRAPH DISP TRIGGER TIMESTAMP,";
    protected const string FileHeaderWaveGraphNum = "WAVE GRAPH NUM";
    protected const string FileHeaderWaveGraphSampling = "WAVE GRAPH SAMPLING";
    /// <summary>
    /// The plain (non-STATUS) headers on this and the following lines are used only when
    /// CheckWgcFile matches. The STATUS variants are used by wgd7 files and by the other 5/6
    /// extensions.
    /// </summary>
    protected const string FileHeaderWaveGraphSingnalNo = "WAVE GRAPH SIGNALNO";
    protected const string FileHeaderWaveGraphStatusEvaluationStartTime = "WAVE GRAPH STATUS EVALUATION START TIME";
    protected const string FileHeaderWaveGraphStatusEvaluationValue = "WAVE GRAPH STATUS EVALUATION VALUE";
    protected const string FileHeaderWaveGraphStatusNum = "WAVE GRAPH STATUS NUM";
    protected const string FileHeaderWaveGraphStatisSampling = "WAVE GRAPH STATUS SAMPLING";
    protected const string FileHeaderWaveGraphStatusSignalNo = "WAVE GRAPH STATUS SIGNALNO";
    protected const string FileHeaderWaveGraphStatusSubSetA = "WAVE GRAPH STATUS SUBSET_A";
    protected const string FileHeaderWaveGraphStatusSubSetB = "WAVE GRAPH STATUS SUBSET_B";
    protected const string FileHeaderWaveGraphStatusTrigerSet = "WAVE GRAPH STATUS TRIGERSET";
    protected const string FileHeaderWaveGraphSubSetA = "WAVE GRAPH SUBSET_A";
    protected const string FileHeaderWaveGraphSubSetB = "WAVE GRAPH SUBSET_B";
    protected const string FileHeaderWaveGraphTrigerSet = "WAVE GRAPH TRIGERSET";

    /// <summary>
    /// Carries the extra data that the dialog overload of SaveWgd7File passes to CreateWgd7File.
    /// PresetList is read only when IsSavePreset is true. WaveGraphList and
    /// GraphTargetMeasureDataList are read only by CreateRangeList, which uses the same index into
    /// both, so the two collections must stay in step.
    /// </summary>
    public class Wgd7FileList
    {
      public List<WaveGraphicParameter> PresetList { get; set; }

      public ObservableCollection<WaveGraphicMeasurementGraphItem> WaveGraphList { get; set; }

      public ObservableCollection<GraphTargetMeasureData>[] GraphTargetMeasureDataList { get; set; }

      public bool IsSavePreset { get; set; }
    }

    /// <summary>
    /// Holds the payload for one file. FileName carries no extension; ".wgd7" and any "(n)" suffix
    /// are added when the path is built. The evaluation values reach disk only through the
    /// list-based SaveWgd7File overload. SaveMeasurementData is read only when a view-range section
    /// is written.
    /// </summary>
    public class Wgd7FileData
    {
      /// <summary>
      /// Same extension that CheckIsWelvarex7WaveFile tests for and that both save paths append.
      /// </summary>
      public const string WaveGraphFileExtension = ".wgd7";

      public SaveMeasurementDataDialogVm.SaveMeasurementData SaveMeasurementData { get; set; }

      public string FileName { get; set; }

      public WaveGraphicData WaveData { get; set; }

      public double EvaluationStartTime { get; set; }

      public double EvaluationValue { get; set; }
    }

    /// <summary>
    /// Writes one wgd7 file for each dialog entry marked as a save target and returns true only if
    /// every write succeeded. errFileWrite ends up holding the last exception seen. ngFilePath
    /// collects every failed path, each one preceded by "\n". A failure does not stop the loop,
    /// except for the HResult checked at the bottom.
    /// </summary>
    public static bool SaveWgd7File(
      ObservableCollection<SaveMeasurementDataDialogVm.SaveMeasurementData> saveMeasurementDatas,
      WgdFileIO.Wgd7FileList wgd7FileList,
      string baseFolderPath,
      ref Exception errFileWrite,
      ref string ngFilePath)
    {
      bool isAllWritten = true;
      errFileWrite = (Exception) null;
      ngFilePath = string.Empty;
      // Entries whose IsSaveTarget is false are skipped and leave no trace in the error outputs.
      foreach (SaveMeasurementDataDialogVm.SaveMeasurementData saveMeasurementData in ((IEnumerable<SaveMeasurementDataDialogVm.SaveMeasurementData>) saveMeasurementDatas).Where<SaveMeasurementDataDialogVm.SaveMeasurementData>((Func<SaveMeasurementDataDialogVm.SaveMeasurementData, bool>) (v => v.IsSaveTarget)))
      {
        WgdFileIO.Wgd7FileData fileData = new WgdFileIO.Wgd7FileData();
        fileData.FileName = saveMeasurementData.FileName;
        fileData.WaveData = saveMeasurementData.WaveGraphicData;
        // The evaluation section is never written by this overload, so these zeros stay in memory
        // only. When such a file is loaded, the evaluation outputs keep their -10000 defaults.
        fileData.EvaluationValue = 0.0;
        fileData.EvaluationStartTime = 0.0;
        fileData.SaveMeasurementData = saveMeasurementData;
        // Index 0 leaves the view-range section out. Any higher index selects a tab title in
        // GraphNameList, and CreateRangeList looks that title up.
        bool isSaveRange = false;
        if (saveMeasurementData.SelectedNameIndex > 0)
          isSaveRange = true;
        List<List<string>> wgd7File = WgdFileIO.CreateWgd7File(saveMeasurementData.Amp, fileData, wgd7FileList, isSaveRange);
        string fileName = fileData.FileName + ".wgd7";
        string filePath = baseFolderPath + "\\" + fileName;
        // Existing files are never overwritten here. If "data.wgd7" exists, the name becomes
        // "data(1).wgd7", then "data(2).wgd7", and so on until File.Exists returns false.
        int suffixNumber = 1;
        while (File.Exists(filePath))
        {
          fileName = string.Format("{0}({1}){2}", (object) fileData.FileName, (object) suffixNumber, (object) ".wgd7");
          filePath = baseFolderPath + "\\" + fileName;
          ++suffixNumber;
        }
        try
        {
          // The false argument truncates or creates the file. Encoding.UTF8 writes a byte-order
          // mark at the start of the file.
          using (StreamWriter streamWriter = new StreamWriter(filePath, false, Encoding.UTF8))
          {
            foreach (IEnumerable<string> strings in wgd7File)
            {
              foreach (string line in strings)
                streamWriter.WriteLine(line);
            }
          }
          // Set only after the using block has closed the stream without throwing, so a failed
          // write leaves IsSaved as it was.
          saveMeasurementData.WaveGraphicData.IsSaved = true;
        }
        catch (Exception ex)
        {
          isAllWritten = false;
          errFileWrite = ex;
          // Each failure adds "\n" plus the path, so the collected string starts with a newline.
          // Two failures give "\nA\nB".
          StringBuilder stringBuilder = new StringBuilder(ngFilePath);
          stringBuilder.Append("\n");
          stringBuilder.Append(filePath);
          ngFilePath = stringBuilder.ToString();
        }
        // After a failure with this exact HResult, the method returns at once and skips the
        // remaining targets. Any other failure lets the loop go on to the next file, and the
        // method still returns false at the end.
        if (!isAllWritten && errFileWrite.HResult == -2147024784)
          return isAllWritten;
      }
      return isAllWritten;
    }

    /// <summary>
    /// Builds the file as a list of sections in the order they are written. The timestamp section
    /// is skipped for A6 amps. Presets come after the main settings, so the main STATUS lines are
    /// the first match when the loader searches for the shared header text. The system-info
    /// section, which carries the EOF marker, is always last.
    /// </summary>
    public static List<List<string>> CreateWgd7File(
      ServoAmp amp,
      WgdFileIO.Wgd7FileData data,
      WgdFileIO.Wgd7FileList wgd7FileList,
      bool isSaveRange)
    {
      // Each inner list is one section whose last line is the separator, except the system-info
      // section, which ends with FileIOHelper's EOF lines.
      List<List<string>> wgd7File = new List<List<string>>();
      wgd7File.Add(WgdFileIO.CreateInfoDataList(amp, data));
      wgd7File.Add(WgdFileIO.CreateSettingDataList(amp, data));
      if (!amp.IsA6)
        wgd7File.Add(WgdFileIO.CreateTimestampDataList(amp, data));
      wgd7File.Add(WgdFileIO.CreateMeasurementDataList(amp, data));
      wgd7File.Add(WgdFileIO.CreateParameterDataList(data));
      if (wgd7FileList.IsSavePreset)
        wgd7File.Add(WgdFileIO.CreatePresetList(amp.ProductNo, wgd7FileList.PresetList));
      if (isSaveRange)
        wgd7File.Add(WgdFileIO.CreateRangeList(data.SaveMeasurementData, wgd7FileList.WaveGraphList, wgd7FileList.GraphTargetMeasureDataList));
      wgd7File.Add(WgdFileIO.CreateSystemInfoDataList());
      return wgd7File;
    }

    /// <summary>
    /// Writes one file per entry in dataList. Unlike the dialog overload, it includes the
    /// evaluation section and leaves out presets and view range. With isOverwrite true, an existing
    /// file of the same name is replaced. With false, a "(n)" suffix is searched for as in the
    /// other overload. Write errors are swallowed, and no result is returned.
    /// </summary>
    public static void SaveWgd7File(
      ServoAmp amp,
      string baseFolderPath,
      List<WgdFileIO.Wgd7FileData> dataList,
      bool isOverwrite = true)
    {
      foreach (WgdFileIO.Wgd7FileData data in dataList)
      {
        List<List<string>> wgd7File = new List<List<string>>();
        wgd7File.Add(WgdFileIO.CreateInfoDataList(amp, data));
        wgd7File.Add(WgdFileIO.CreateSettingDataList(amp, data));
        if (!amp.IsA6)
          wgd7File.Add(WgdFileIO.CreateTimestampDataList(amp, data));
        wgd7File.Add(WgdFileIO.CreateMeasurementDataList(amp, data));
        wgd7File.Add(WgdFileIO.CreateParameterDataList(data));
        // The only writer of WAVE GRAPH STATUS EVALUATION VALUE and START TIME lines, which
        // LoadWgd7File reads back into its evaluation outputs.
        wgd7File.Add(WgdFileIO.CreateEvaluationDataList(data));
        wgd7File.Add(WgdFileIO.CreateSystemInfoDataList());
        string fileName = data.FileName + ".wgd7";
        string filePath = string.Format("{0}\\{1}", (object) baseFolderPath, (object) fileName);
        int suffixNumber = 1;
        while (File.Exists(filePath))
        {
          if (isOverwrite)
          {
            // On overwrite the original path in filePath is kept unchanged, and the loop ends after
            // the first existence check.
            fileName = data.FileName + ".wgd7";
            break;
          }
          fileName = string.Format("{0}({1}){2}", (object) data.FileName, (object) suffixNumber, (object) ".wgd7");
          filePath = string.Format("{0}\\{1}", (object) baseFolderPath, (object) fileName);
          ++suffixNumber;
        }
        try
        {
          using (StreamWriter streamWriter = new StreamWriter(filePath, false, Encoding.UTF8))
          {
            foreach (List<string> stringList in wgd7File)
            {
              foreach (string line in stringList)
                streamWriter.WriteLine(line);
            }
          }
        }
        catch (Exception ex)
        {
          // A failure stops the remaining files only when it is an IOException with this specific
          // HResult. Any other exception is ignored, and the next entry is still attempted.
          if (ex is IOException && ex.HResult == -2147024784)
            break;
        }
      }
    }

    /// <summary>
    /// Loads one waveform file into a WaveGraphicData plus view and preset data, and reports the
    /// outcome as a FileLoadResult instead of throwing. The model and settings sections are
    /// required. The data, parameter and view sections can fail without failing the load; their
    /// outputs then keep the defaults set below.
    /// </summary>
    public static FileLoadResult LoadWgd7File(
      string filePath,
      out WaveGraphicData loadWaveGraphicData,
      out WaveGraphicMeasurementGraphItem.AxisRangeInfo xRangeInfo,
      out List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> yRangeInfos,
      out List<WaveGraphicParameter> presetSettings,
      out double evaluationValue,
      out double evaluationStartTime,
      out WaveGraphFileViewState waveGraphFileViewState)
    {
      // Stays at -1 when there is no FileVersion line, which makes
      // ParseParameterSectionWELVAREX7File use the older column order.
      int fileVersion = -1;
      loadWaveGraphicData = (WaveGraphicData) null;
      xRangeInfo = (WaveGraphicMeasurementGraphItem.AxisRangeInfo) null;
      yRangeInfos = (List<WaveGraphicMeasurementGraphItem.AxisRangeInfo>) null;
      presetSettings = (List<WaveGraphicParameter>) null;
      // -10000 marks "not present". It is kept whenever no wgd7 evaluation line exists or its
      // value fails to parse.
      evaluationValue = -10000.0;
      evaluationStartTime = -10000.0;
      waveGraphFileViewState = (WaveGraphFileViewState) null;
      bool isWelvarex6File = WgdFileIO.CheckIsWelvarex6WaveFile(filePath);
      bool isWelvarex7File = WgdFileIO.CheckIsWelvarex7WaveFile(filePath);
      // Exactly one of the two extension checks must match. A path that matches neither, or both,
      // returns AnotherError here.
      if (isWelvarex6File == isWelvarex7File)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("Extension Errror filePath:" + filePath));
        return FileLoadResult.AnotherError;
      }
      if (!isWelvarex7File && !isWelvarex6File)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("Welvarex7以外のファイルのため読込エラー filePath:" + filePath));
        return FileLoadResult.NotSupportExtension;
      }
      try
      {
        // The whole file is read into memory first. Every later parser searches this list again
        // for its own headers.
        List<string> stringList = new List<string>();
        using (StreamReader streamReader = new StreamReader(filePath))
        {
          while (!streamReader.EndOfStream)
          {
            string line = streamReader.ReadLine();
            // Only lines with '#' in the first column are dropped. Lines that contain '#' further
            // along, such as the ",#name" parameter lines of 5/6 files, are kept.
            if (line.IndexOf("#") != 0)
              stringList.Add(line);
          }
        }
        if (WgdFileIO.GetFileVersion(stringList, out int version))
          fileVersion = version;
        string productId = string.Empty;
        MotorType motorType = MotorType.Basic;
        if (isWelvarex6File)
        {
          // A failed model parse with an empty productId (no MODEL line, or too few fields) is
          // NotSupportVersion. If the id was read but SeriesInfo does not know it, the id is
          // non-empty and the result is AnotherError.
          if (!WgdFileIO.ParseModelSectionForWELVAREX6File(stringList, out productId, out string _, out motorType))
            return string.IsNullOrEmpty(productId) ? FileLoadResult.NotSupportVersion : FileLoadResult.AnotherError;
        }
        else
        {
          string serialNo;
          if (!WgdFileIO.ParseModelSectionForWELVAREX7File(stringList, out productId, out serialNo))
            return string.IsNullOrEmpty(productId) ? FileLoadResult.NotSupportVersion : FileLoadResult.AnotherError;
          // Required for wgd7: a missing MOTOR PRODUCT ID line fails the load, even for non-linear
          // amps whose motorType stays Basic.
          if (!WgdFileIO.ParseMotorProductIdSectionForWELVAREX7File(stringList, productId, out motorType))
            return FileLoadResult.AnotherError;
        }
        WaveGraphicParameter parameter = (WaveGraphicParameter) null;
        if (isWelvarex6File)
        {
          // CheckWgcFile decides whether the plain or the STATUS-prefixed setting headers are
          // searched for.
          if (!WgdFileIO.ParseSettingSectionWELVAREX6File(stringList, WgdFileIO.CheckWgcFile(filePath), productId, out parameter))
            return string.IsNullOrEmpty(productId) ? FileLoadResult.NotSupportVersion : FileLoadResult.AnotherError;
        }
        else if (!WgdFileIO.ParseSettingSectionWELVAREX7File(stringList, fileVersion, productId, out parameter))
          return string.IsNullOrEmpty(productId) ? FileLoadResult.NotSupportVersion : FileLoadResult.AnotherError;
        // These fields come from the model and motor sections and from the file name, so they are
        // set after parsing and replace whatever the settings parser left in them.
        parameter.MotorType = motorType;
        parameter.ProductId = productId;
        parameter.WaveGraphicParameterName = $"{Resources.MeasurementCondition}_{Path.GetFileName(filePath)}";
        parameter.SeriesName = SeriesInfo.Instance.GetSeriesName(productId);
        // This parser always returns true and falls back to DateTime.Now, so its result is not
        // checked.
        WgdFileIO.ParseDateTimeSection(stringList, out DateTime dateTime);
        // Only wgd7 files have a trigger timestamp. Other files, and wgd7 files without the line,
        // get 0.
        ulong timestamp = isWelvarex7File ? WgdFileIO.ParseDateTimestamp(stringList) : 0UL;
        loadWaveGraphicData = new WaveGraphicData(WaveGraphicData.DataType.File, 0, Path.GetFileName(filePath), dateTime, timestamp, productId)
        {
          WaveGraphicParameter = parameter
        };
        // Counts loaded file datas that share this file name. If the file is already open twice
        // with SameFileCount 0 and 1, the new one gets 2. With no match, the constructor's value
        // is kept.
        IEnumerable<WaveGraphicData> source = ((IEnumerable<WaveGraphicData>) WelvarexManager.Instance.WaveGraphicFileDatas).Where<WaveGraphicData>((Func<WaveGraphicData, bool>) (x => x.FileName == Path.GetFileName(filePath)));
        if (source.Count<WaveGraphicData>() > 0)
          loadWaveGraphicData.SameFileCount = source.Max<WaveGraphicData>((Func<WaveGraphicData, int>) (x => x.SameFileCount)) + 1;
        // Runs for both formats. The result is an empty list when there are no PRESET lines or
        // their count is not a multiple of five.
        WgdFileIO.ParsePresetSettingSection(stringList, fileVersion, productId, filePath, out presetSettings);
        if (isWelvarex6File)
        {
          // A false return leaves DataList as the constructor set it, and the load still returns
          // Success.
          if (WgdFileIO.ParseWaveGraphDataSectionWELVAREX6File(stringList, productId, parameter, out Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> waveDatas))
            loadWaveGraphicData.DataList = waveDatas;
        }
        else if (WgdFileIO.ParseWaveGraphDataSectionWELVAREX7File(stringList, productId, parameter, out Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> waveDatas))
          loadWaveGraphicData.DataList = waveDatas;
        if (isWelvarex6File)
        {
          // Same rule as for the data section: a parameter parse failure only leaves Parameters
          // unset.
          if (WgdFileIO.ParseParameterSectionWELVAREX6File(stringList, productId, out List<WaveGraphicData.LightParameter> lightParameters))
            loadWaveGraphicData.Parameters = lightParameters;
        }
        else if (WgdFileIO.ParseParameterSectionWELVAREX7File(stringList, productId, fileVersion, motorType, out List<WaveGraphicData.LightParameter> lightParameters))
          loadWaveGraphicData.Parameters = lightParameters;
        if (isWelvarex6File)
        {
          WaveGraphicMeasurementGraphItem.AxisRangeInfo parsedXRangeInfo;
          List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> parsedYRangeInfos;
          // The X and Y ranges are copied out only on success. waveGraphFileViewState is an out
          // argument of the parser itself, so it keeps whatever the parser assigned even when it
          // returns false.
          if (WgdFileIO.ParseViewRectSectionWELVAREX6File(stringList, productId, parameter, out parsedXRangeInfo, out parsedYRangeInfos, out waveGraphFileViewState))
          {
            xRangeInfo = parsedXRangeInfo;
            yRangeInfos = parsedYRangeInfos;
          }
        }
        else
        {
          WaveGraphicMeasurementGraphItem.AxisRangeInfo parsedXRangeInfo;
          List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> parsedYRangeInfos;
          if (WgdFileIO.ParseViewRectSectionWELVAREX7File(stringList, parameter, out parsedXRangeInfo, out parsedYRangeInfos, out waveGraphFileViewState))
          {
            xRangeInfo = parsedXRangeInfo;
            yRangeInfos = parsedYRangeInfos;
          }
        }
        if (isWelvarex7File)
        {
          // Both evaluation lines are read only for wgd7 files. Field 1 is parsed with the current
          // culture, the same culture used when CreateEvaluationDataList formats it.
          string evaluationValueLine = ((IEnumerable<string>) stringList).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusEvaluationValue))).FirstOrDefault<string>();
          if (evaluationValueLine != null)
          {
            string[] strArray = evaluationValueLine.Split(',');
            double result;
            if (((IEnumerable<string>) strArray).Count<string>() > 1 && double.TryParse(strArray[1], out result))
              evaluationValue = result;
          }
          string evaluationStartTimeLine = ((IEnumerable<string>) stringList).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusEvaluationStartTime))).FirstOrDefault<string>();
          if (evaluationStartTimeLine != null)
          {
            string[] strArray = evaluationStartTimeLine.Split(',');
            double result;
            if (((IEnumerable<string>) strArray).Count<string>() > 1 && double.TryParse(strArray[1], out result))
              evaluationStartTime = result;
          }
        }
        return FileLoadResult.Success;
      }
      catch (UnauthorizedAccessException ex)
      {
        P7Log.Print(P7LogTypes.Exception, (object) ("アクセス権限エラー StackTrace:" + ex.StackTrace + "\nMessage:" + ex.Message));
        return FileLoadResult.AcessDeniedError;
      }
      catch (Exception ex)
      {
        P7Log.Print(P7LogTypes.Exception, (object) ("ファイルロードエラー StackTrace:" + ex.StackTrace + "\nMessage:" + ex.Message));
        return FileLoadResult.AnotherError;
      }
    }

    public static bool CheckIsWelvarex6WaveFile(string filePath)
    {
      // The pattern is not anchored, so it matches anywhere in the extension returned with its
      // dot. ".wgd6", ".wgc5" and ".wgp6" all match, while ".wgd7" does not.
      return Regex.IsMatch(Path.GetExtension(filePath), "wg[cdp][56]");
    }

    public static bool CheckIsWelvarex7WaveFile(string filePath)
    {
      // Unanchored as well: any extension containing "wgd7" counts as a wgd7 file.
      return Regex.IsMatch(Path.GetExtension(filePath), "wgd7");
    }

    /// <summary>
    /// This must stay consistent with CheckIsWelvarex6WaveFile: .wgc files are the legacy subset
    /// whose setting headers carry no "STATUS" word.
    /// </summary>
    public static bool CheckWgcFile(string filePath)
    {
      return Regex.IsMatch(Path.GetExtension(filePath), "wgc[56]");
    }

    /// <summary>
    /// Turns light parameters into "PARAMETER,assortment,no,value,name" lines. This is the layout
    /// that ParseParameterSectionWELVAREX7File reads when fileVersion is 0 or more (value in field
    /// 3, name in field 4). When two parameters map to the same Parameter.GetId, only the first one
    /// is written.
    /// </summary>
    public static void CreateSaveParameterList(
      List<WaveGraphicData.LightParameter> parameters,
      out List<string> parameterCsvDatas)
    {
      parameterCsvDatas = new List<string>();
      List<int> savedIds = new List<int>();
      foreach (WaveGraphicData.LightParameter parameter in parameters)
      {
        int id = Parameter.GetId(parameter.Assrotment, parameter.No);
        if (!savedIds.Contains(id))
        {
          savedIds.Add(id);
          string name = parameter.Name;
          // Names of SYSTEM-type assortments are replaced by the ForManufacturerUse resource
          // before writing, so the real name never reaches the file.
          if (Parameter.GetParameterType(parameter.Assrotment) == ParameterType.SYSTEM)
            name = Resources.ForManufacturerUse;
          parameterCsvDatas.Add($"{WgdFileIO.FileHeaderParameter},{parameter.Assrotment.ToString()},{parameter.No.ToString()},{parameter.Value.ToString()},{name}");
        }
      }
      // The separator is added even when parameters is empty, so the section is never missing.
      parameterCsvDatas.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
    }

    /// <summary>
    /// Takes the first line containing "FileVersion" and parses field 1 as an int. For
    /// "FileVersion,0" it returns true with 0. A missing line, a single field or a non-numeric
    /// value returns false and leaves -1.
    /// </summary>
    protected static bool GetFileVersion(List<string> fileDatas, out int fileVersion)
    {
      fileVersion = -1;
      string input = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHedderFileVersion))).FirstOrDefault<string>();
      if (input != null)
      {
        string[] strArray = input.Split(',');
        int result;
        if (((IEnumerable<string>) strArray).Count<string>() > 1 && int.TryParse(strArray[1], out result))
        {
          fileVersion = result;
          return true;
        }
      }
      return false;
    }

    /// <summary>
    /// Builds the header section: tool version, FileVersion, the model line, optional motor lines,
    /// then the amp version lines. The model line holds nick name, series, product number and
    /// serial in fields 1 to 4. The wgd7 loader reads the product id from field 3 and the serial
    /// from field 4.
    /// </summary>
    protected static List<string> CreateInfoDataList(
      ServoAmp amp,
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> source = new List<string>();
      source.Add(FileIOHelper.CreateToolVersionInfo());
      source.Add(WgdFileIO.FileHedderFileVersion0);
      string seriesName = amp?.SeriesName ?? string.Empty;
      source.Add($"{WgdFileIO.FileHedderModel},{amp.NickName},{seriesName},{amp.ProductNo},{amp.SerialNo}");
      // Linear amps write the motor product id converted from the measurement's MotorType and an
      // empty serial field. Otherwise the first child device supplies both values. If neither
      // branch applies, no MOTOR PRODUCT ID line is written, and the wgd7 loader requires one.
      if (SeriesInfo.Instance.IsLinearAmp(amp.ProductNo))
      {
        source.Add($"{WgdFileIO.FileHeaderMotorProductId},{MotorProductIdConverter.GetMotorProductId((byte) saveMeasurementData.WaveData.WaveGraphicParameter.MotorType)}");
        source.Add(WgdFileIO.FileHeaderMotorSerial + ",");
      }
      else if (amp.Childs != null && amp.Childs.Count > 0)
      {
        source.Add($"{WgdFileIO.FileHeaderMotorProductId},{amp.Childs[0].ProductNo}");
        source.Add($"{WgdFileIO.FileHeaderMotorSerial},{amp.Childs[0].SerialNo}");
      }
      source.AddRange((IEnumerable<string>) FileIOHelper.CreateAmpVersionInfo(amp.VersionInfo));
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;
    }

    /// <summary>
    /// Last section of every file: FileIOHelper's system-info lines followed by its EOF lines. No
    /// separator is added after them.
    /// </summary>
    protected static List<string> CreateSystemInfoDataList()
    {
      List<string> stringList = new List<string>();
      stringList.AddRange((IEnumerable<string>) FileIOHelper.CreateSystemInfoDataList());
      stringList.AddRange((IEnumerable<string>) FileIOHelper.CreateEOF());
      return stringList;
    }

    /// <summary>
    /// Builds the five STATUS setting lines that ParseSettingSectionWELVAREX7File reads back. The
    /// loop over five cases fills one array per case, and each case writes only its own array, so
    /// the order of the cases does not matter. The date line is written first so
    /// ParseDateTimeSection can find it.
    /// </summary>
    protected static List<string> CreateSettingDataList(
      ServoAmp amp,
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> source = new List<string>();
      WaveGraphicParameter waveGraphicParameterForPolymorphism = saveMeasurementData.WaveData.WaveGraphicParameterForPolymorphism;
      // One slot per analog channel, then one per digital data type. The reader expects this many
      // fields after the header and tolerates one analog field fewer.
      string[] signalNos = new string[waveGraphicParameterForPolymorphism.MeasurementParameter.ChNum + WaveGraphicDigitalSignalPackageParameter.ChannelCount];
      string[] samplingFields = new string[2];
      string[] triggerSetFields = new string[2];
      string[] subSetAFields = new string[4];
      string[] subSetBFields = new string[4];
      // The item DB is always fetched for MotorType.Basic, whatever the measurement's motor type.
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(amp.ProductNo, MotorType.Basic);
      for (int section = 0; section < 5; ++section)
      {
        switch (section)
        {
          case 0:
            for (int chNum = 0; chNum < waveGraphicParameterForPolymorphism.MeasurementParameter.ChNum; ++chNum)
            {
              int? signalNo;
              // Unused analog channels are written as -1. On load, -1 is turned back into
              // byte.MaxValue in Channels.
              if (!waveGraphicParameterForPolymorphism.MeasurementParameter.IsUsed(chNum))
                signalNo = new int?(-1);
              else
                signalNo = new int?((int) waveGraphicParameterForPolymorphism.MeasurementParameter.Channels[chNum]);
              signalNos[chNum] = signalNo.Value.ToString();
            }
            int digitalCh = 0;
            while (digitalCh < WaveGraphicDigitalSignalPackageParameter.ChannelCount)
            {
              // Digital data types not found in the item DB are written as -1, which the reader
              // accepts and casts back to byte (255).
              WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (x => x.Id == (int) waveGraphicParameterForPolymorphism.DigitalSignalPackageParameter.DataType[digitalCh])).FirstOrDefault<WaveGraphItem>();
              int? signalNo;
              if (waveGraphItem != null)
                signalNo = new int?((int) waveGraphicParameterForPolymorphism.DigitalSignalPackageParameter.DataType[digitalCh]);
              else
                signalNo = new int?(-1);
              signalNos[waveGraphicParameterForPolymorphism.MeasurementParameter.ChNum + digitalCh] = signalNo.Value.ToString();
              ++digitalCh;
              continue;
            }
            continue;
          case 1:
            // SamplingCycle is divided by 1000 here, and the reader multiplies by 1000 again. A
            // cycle of 250000 is written as "250" and read back as 250000.
            samplingFields[0] = (waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.SamplingCycle / 1000.0).ToString();
            // Written as "1" or "0", the only values the wgd7 reader accepts in this field.
            samplingFields[1] = waveGraphicParameterForPolymorphism.TriggerAveraging ? "1" : "0";
            continue;
          case 2:
            // Position and combination are written as integers. The reader checks them with
            // Enum.TryParse and the upper bounds 7 and 4.
            triggerSetFields[0] = ((int) waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TrgPosition).ToString();
            triggerSetFields[1] = ((int) waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TrgCombination).ToString();
            continue;
          case 3:
            // Both trigger subsets are written as target, filter, level, slope, with target and
            // level first passed through the local conversion below. The reader expects exactly
            // this order in fields 1 to 4.
            int trgTarget1 = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[0].TrgTarget;
            int trgLevels1 = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[0].TrgLevels;
            int fileTrgTarget1;
            int fileTrgLevels1;
            (fileTrgTarget1, fileTrgLevels1) = ConversionTriggerIdForDriveRecorder(trgTarget1, trgLevels1);
            subSetAFields[0] = fileTrgTarget1.ToString();
            subSetAFields[1] = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[0].Filter.ToString();
            subSetAFields[2] = fileTrgLevels1.ToString();
            subSetAFields[3] = ((int) waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[0].TrgSlope).ToString();
            continue;
          case 4:
            int trgTarget2 = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[1].TrgTarget;
            int trgLevels2 = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[1].TrgLevels;
            int fileTrgTarget2;
            int fileTrgLevels2;
            (fileTrgTarget2, fileTrgLevels2) = ConversionTriggerIdForDriveRecorder(trgTarget2, trgLevels2);
            subSetBFields[0] = fileTrgTarget2.ToString();
            subSetBFields[1] = waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[1].Filter.ToString();
            subSetBFields[2] = fileTrgLevels2.ToString();
            subSetBFields[3] = ((int) waveGraphicParameterForPolymorphism.BootParameterForPolymorphism.TriggerParameters[1].TrgSlope).ToString();
            continue;
          default:
            continue;
        }
      }
      // The literal equals FileHeaderWaveGraphDate plus a comma. The format string is the first
      // one ParseDateTimeSection tries; in .NET custom formats '/' and ':' are culture separators,
      // so a round trip expects the same culture.
      source.Add("WAVE GRAPH DATE," + saveMeasurementData.WaveData.MeasurementTime.ToString("yyyy/MM/dd HH:mm:ss.fff"));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusSignalNo, signalNos));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatisSampling, samplingFields));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusTrigerSet, triggerSetFields));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusSubSetA, subSetAFields));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusSubSetB, subSetBFields));
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;

      (int, int) ConversionTriggerIdForDriveRecorder(int trgTarget, int trgLevel)
      {
        switch (trgTarget)
        {
          case 44:
            return (129, 0);
          case byte.MaxValue:
            return (0, 0);
          default:
            return (trgTarget, trgLevel);
        }
      }
    }

    /// <summary>
    /// Writes the trigger timestamp as one line. The header constant already ends with a comma, so
    /// the value becomes field 1, which ParseDateTimestamp reads as a ulong.
    /// </summary>
    protected static List<string> CreateTimestampDataList(
      ServoAmp amp,
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> source = new List<string>();
      string timeStamp = saveMeasurementData.WaveData.TimeStamp.ToString();
      source.Add(WgdFileIO.FileHeaderWaveGraphDispTriggerTimeStamp + timeStamp);
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;
    }

    /// <summary>
    /// Writes one "WAVE GRAPH DATA,nnnn,v1,v2,..." line per sample. Columns follow the order of
    /// dataList.Keys. The wgd7 reader assigns columns by walking the used channels in slot order,
    /// so the two orders must agree for values to land on the right channel. Each key's list must
    /// hold at least SamplingDataNum entries.
    /// </summary>
    protected static List<string> CreateMeasurementDataList(
      ServoAmp amp,
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> source = new List<string>();
      Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> dataList = saveMeasurementData.WaveData.DataList;
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(amp.ProductNo, MotorType.Basic);
      List<ushort> keys = ((IEnumerable<ushort>) dataList.Keys).ToList<ushort>();
      List<List<double>> rows = new List<List<double>>();
      for (int index = 0; index < saveMeasurementData.WaveData.WaveGraphicParameterForPolymorphism.SamplingDataNum; ++index)
      {
        List<double> row = new List<double>();
        foreach (ushort key in keys)
        {
          // Values are divided by the item's Scaling, and the reader multiplies by it again. With
          // Scaling 0.1, a value of 12.5 is written as 125 and read back as 12.5. Keys with no DB
          // item, such as the digital-signal key, are written unscaled.
          double value = dataList[key][index].Value;
          double scaling = 1.0;
          WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (x => x.Id == (int) key)).FirstOrDefault<WaveGraphItem>();
          if (waveGraphItem != null)
            scaling = 1.0 / waveGraphItem.Scaling;
          row.Add(value * scaling);
        }
        rows.Add(row);
      }
      for (int index = 0; index < rows.Count; ++index)
        source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphData + string.Format("{0:0000}", (object) (index + 1)), rows[index]));
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;
    }

    /// <summary>
    /// Thin wrapper that uses the same line format as CreateSaveParameterList, so saved files and
    /// other callers of that method produce the same parameter section.
    /// </summary>
    protected static List<string> CreateParameterDataList(
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> parameterCsvDatas;
      WgdFileIO.CreateSaveParameterList(saveMeasurementData.WaveData.Parameters, out parameterCsvDatas);
      return parameterCsvDatas;
    }

    /// <summary>
    /// Two single-value lines whose field 1 LoadWgd7File parses as a double, plus the separator.
    /// </summary>
    protected static List<string> CreateEvaluationDataList(
      WgdFileIO.Wgd7FileData saveMeasurementData)
    {
      List<string> source = new List<string>();
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusEvaluationValue, new string[1]
      {
        saveMeasurementData.EvaluationValue.ToString()
      }));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderWaveGraphStatusEvaluationStartTime, new string[1]
      {
        saveMeasurementData.EvaluationStartTime.ToString()
      }));
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;
    }

    /// <summary>
    /// Rebuilds saved presets from lines containing "PRESET". Each preset is five lines in file
    /// order: signal numbers, sampling, trigger set, subset A, subset B. A count of zero, or one
    /// that is not a multiple of five, yields an empty list. Each group is passed to the wgd7
    /// settings parser, which finds the STATUS headers as substrings inside lines such as "PRESET01
    /// WAVE GRAPH STATUS SIGNALNO,...".
    /// </summary>
    protected static void ParsePresetSettingSection(
      List<string> fileDatas,
      int fileVersion,
      string productId,
      string filePath,
      out List<WaveGraphicParameter> presetSettings)
    {
      presetSettings = new List<WaveGraphicParameter>();
      List<string> presetLines = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderPreset))).ToList<string>();
      int linesPerPreset = 5;
      if (presetLines.Count <= 0 || presetLines.Count % linesPerPreset != 0)
        return;
      int splitSize = linesPerPreset;
      // Groups lines by index / 5 and numbers the groups from 0. Ten lines give groups 0 and 1,
      // named with "000" and "001". A group that fails to parse is skipped, and the numbering of
      // later groups does not change.
      foreach (var grouping in presetLines.Select((v, i) => new { v, i }).GroupBy(x => x.i / splitSize).Select(g => g.Select(x => x.v)).Select((value, index) => new { value, index }))
      {
        WaveGraphicParameter parameter;
        if (WgdFileIO.ParseSettingSectionWELVAREX7File(grouping.value.ToList<string>(), fileVersion, productId, out parameter))
        {
          parameter.WaveGraphicParameterName = string.Format(Resources.PresetCondition, (object) $"{grouping.index:d3}", (object) Path.GetFileName(filePath));
          parameter.SeriesName = SeriesInfo.Instance.GetSeriesName(productId);
          presetSettings.Add(parameter);
        }
      }
    }

    /// <summary>
    /// Takes the first line containing "Model" and needs at least five fields. productId and
    /// serialNo are assigned before the series check, so on an unknown product the caller sees a
    /// non-empty id and returns AnotherError instead of NotSupportVersion.
    /// </summary>
    protected static bool ParseModelSectionForWELVAREX7File(
      List<string> fileDatas,
      out string productId,
      out string serialNo)
    {
      productId = string.Empty;
      serialNo = string.Empty;
      // The search is case-sensitive. "Model" finds the current header, while legacy files use
      // "MODEL" and are handled by the WELVAREX6 parser.
      string input = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHedderModel))).FirstOrDefault<string>();
      if (input == null)
        return false;
      string[] strArray = input.Split(',');
      if (((IEnumerable<string>) strArray).Count<string>() < 5)
        return false;
      productId = strArray[3];
      serialNo = strArray[4];
      // True only when SeriesInfo knows a series name for the product id.
      return SeriesInfo.Instance.GetSeriesName(productId) != null;
    }

    /// <summary>
    /// Needs a MOTOR PRODUCT ID line with at least two fields, even if field 1 is empty. Only
    /// linear amps turn field 1 into a motor type; every other product keeps MotorType.Basic and
    /// still gets true.
    /// </summary>
    protected static bool ParseMotorProductIdSectionForWELVAREX7File(
      List<string> fileDatas,
      string productId,
      out MotorType motorType)
    {
      motorType = MotorType.Basic;
      string input = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderMotorProductId))).FirstOrDefault<string>();
      if (input == null)
        return false;
      string[] strArray = input.Split(',');
      if (((IEnumerable<string>) strArray).Count<string>() < 2)
        return false;
      string motorProductId = strArray[1];
      if (SeriesInfo.Instance.IsLinearAmp(productId))
        motorType = MotorProductIdConverter.GetMotorTypeValue(motorProductId);
      return true;
    }

    /// <summary>
    /// Rebuilds a WaveGraphicParameter from the five STATUS setting lines. Each line is the first
    /// match of its header, which is why the main settings must come before any PRESET lines in the
    /// file. Any missing line, a missing item DB, an unknown signal id, an out-of-range value or a
    /// bad field count logs and returns false, and the half-filled parameter is left in the out
    /// argument. Presets call it on five-line groups, and drive-recorder callers get the derived
    /// parameter type.
    /// </summary>
    protected static bool ParseSettingSectionWELVAREX7File(
      List<string> fileDatas,
      int fileVersion,
      string productId,
      out WaveGraphicParameter waveGraphicParameter,
      bool isDriveRecorderMode = false)
    {
      if (isDriveRecorderMode)
        waveGraphicParameter = (WaveGraphicParameter) new DriveRecorderWaveGraphicParameter(productId);
      else
        waveGraphicParameter = new WaveGraphicParameter(productId);
      string signalNoLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusSignalNo))).FirstOrDefault<string>();
      if (signalNoLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"{WgdFileIO.FileHeaderWaveGraphStatusSignalNo}が存在しない");
        return false;
      }
      string samplingLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatisSampling))).FirstOrDefault<string>();
      if (samplingLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"{WgdFileIO.FileHeaderWaveGraphStatisSampling}が存在しない");
        return false;
      }
      string triggerSetLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusTrigerSet))).FirstOrDefault<string>();
      if (triggerSetLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"{WgdFileIO.FileHeaderWaveGraphStatusTrigerSet}が存在しない");
        return false;
      }
      string subSetALine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusSubSetA))).FirstOrDefault<string>();
      if (subSetALine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"{WgdFileIO.FileHeaderWaveGraphStatusSubSetA}が存在しない");
        return false;
      }
      string subSetBLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphStatusSubSetB))).FirstOrDefault<string>();
      if (subSetBLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"{WgdFileIO.FileHeaderWaveGraphStatusSubSetB}が存在しない");
        return false;
      }
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(productId, MotorType.Basic);
      if (waveGraphitemDb == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "DBが見つからない");
        return false;
      }
      string[] signalNos = signalNoLine.Split(',');
      int analogChCount = 0;
      // First pass only counts analog channels: ids found in the DB with Size other than 1,
      // excluding -1 and DigitalSignal. A non-numeric entry ends the parse here.
      for (int index = 1; index < signalNos.Length; ++index)
      {
        short data;
        if (short.TryParse(signalNos[index], out data))
        {
          short chData = data;
          if (waveGraphitemDb.Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (item => item.Id == (int) chData && item.Size != 1)).FirstOrDefault<WaveGraphItem>() != null && (int) chData != -1 && (int) chData != WaveGraphicMeasurementParameter.DigitalSignal)
            ++analogChCount;
        }
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) "測定項目にintでない値が含まれる");
          return false;
        }
      }
      // If the file holds more analog channels than the default ChNum, Channels is resized to the
      // file's count and every slot is set to byte.MaxValue before the values are filled in.
      if (waveGraphicParameter.MeasurementParameter.ChNum < analogChCount)
      {
        waveGraphicParameter.MeasurementParameter.ChNum = analogChCount;
        waveGraphicParameter.MeasurementParameter.Channels = new ushort[analogChCount];
        for (int index = 0; index < analogChCount; ++index)
          waveGraphicParameter.MeasurementParameter.Channels[index] = (ushort) byte.MaxValue;
      }
      int chNum = waveGraphicParameter.MeasurementParameter.ChNum;
      int digitalChCount = WaveGraphicDigitalSignalPackageParameter.ChannelCount;
      // The field count after the header must equal ChNum plus the digital channel count. One
      // fewer is also accepted by dropping the last analog slot, which then keeps its constructor
      // value.
      if (((IEnumerable<string>) signalNos).Count<string>() - 1 != chNum + digitalChCount)
      {
        --chNum;
        if (((IEnumerable<string>) signalNos).Count<string>() - 1 != chNum + digitalChCount)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目数が不一致 期待値:{chNum + digitalChCount} ファイル内:{((IEnumerable<string>) signalNos).Count<string>()}");
          return false;
        }
      }
      for (int index = 0; index < chNum; ++index)
      {
        short data;
        if (short.TryParse(signalNos[index + 1], out data))
        {
          short chData = data;
          // Unlike the counting pass, this check accepts any DB id regardless of Size, so
          // single-bit items can still sit in analog slots.
          if (waveGraphitemDb.Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (item => item.Id == (int) chData)).FirstOrDefault<WaveGraphItem>() == null && (int) chData != -1 && (int) chData != WaveGraphicMeasurementParameter.DigitalSignal)
          {
            P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目にDBに存在しないIDが含まれる ID:{chData}");
            return false;
          }
          // -1 is stored as byte.MaxValue, the same value used to fill resized slots. The view
          // parsers skip channels holding byte.MaxValue.
          waveGraphicParameter.MeasurementParameter.Channels[index] = (int) chData == -1 ? (ushort) byte.MaxValue : (ushort) chData;
        }
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) "測定項目にintでない値が含まれる");
          return false;
        }
      }
      for (int index = 0; index < digitalChCount; ++index)
      {
        int result;
        // Digital data types follow the analog fields, starting at field chNum + 1.
        if (int.TryParse(signalNos[index + 1 + chNum], out result))
        {
          if (waveGraphitemDb.Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (item => item.Id == result)).FirstOrDefault<WaveGraphItem>() == null && result != -1 && result != WaveGraphicMeasurementParameter.DigitalSignal)
          {
            P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目にDBに存在しないIDが含まれる ID:{result}");
            return false;
          }
          // The cast is unchecked, so a file value of -1 becomes 255 (byte.MaxValue), the value
          // the view parsers treat as an empty digital slot.
          waveGraphicParameter.DigitalSignalPackageParameter.DataType[index] = (byte) result;
        }
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) "測定項目にintでない値が含まれる");
          return false;
        }
      }
      string[] samplingFields = samplingLine.Split(',');
      if (((IEnumerable<string>) samplingFields).Count<string>() < 2)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "サンプリング周期が不足");
        return false;
      }
      double samplingValue;
      if (double.TryParse(samplingFields[1], out samplingValue))
        waveGraphicParameter.BootParameter.SamplingCycle = (long) (samplingValue * 1000.0);
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("サンプリング周期がParseできない " + samplingFields[1]));
        return false;
      }
      if (productId != null)
      {
        // The cycle must be a whole multiple of the product's minimum and at most 32000 times it.
        // For a minimum m of 62500 (the A7 value), 125000 passes, and 93750 fails with a remainder
        // of 31250. This check returns false without logging.
        long samplingCycleMin = SeriesInfo.Instance.IsA7(productId) ? 62500L : A6ServoAmp.GetSamplingCycleMin(productId);
        if (waveGraphicParameter.BootParameter.SamplingCycle < samplingCycleMin || waveGraphicParameter.BootParameter.SamplingCycle > samplingCycleMin * 32000L || waveGraphicParameter.BootParameter.SamplingCycle % samplingCycleMin > 0L)
          return false;
      }
      // The averaging flag is optional. If it is present it must be exactly "0" or "1". A line
      // with only a cycle turns averaging on.
      if (((IEnumerable<string>) samplingFields).Count<string>() > 2)
      {
        if (!(samplingFields[2] == "0") && !(samplingFields[2] == "1"))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("データ平均が許容範囲でない " + samplingFields[2]));
          return false;
        }
        waveGraphicParameter.TriggerAveraging = samplingFields[2] == "1";
      }
      else
        waveGraphicParameter.TriggerAveraging = true;
      string[] triggerSetFields = triggerSetLine.Split(',');
      if (((IEnumerable<string>) triggerSetFields).Count<string>() < 3)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "トリガ設定が不足");
        return false;
      }
      // Enum.TryParse accepts numeric strings even for undefined members, so the byte upper bound
      // is what keeps out values such as "9".
      if (Enum.TryParse<TriggerPosition>(triggerSetFields[1], out TriggerPosition trgPosition) && (byte) trgPosition <= 7)
        waveGraphicParameter.BootParameter.TrgPosition = trgPosition;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("TriggerPositionにParseできない " + triggerSetFields[1]));
        return false;
      }
      if (Enum.TryParse<TriggerCombination>(triggerSetFields[2], out TriggerCombination trgCombination) && (byte) trgCombination <= 4)
        waveGraphicParameter.BootParameter.TrgCombination = trgCombination;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("TriggerCombinationにParseできない " + triggerSetFields[2]));
        return false;
      }
      string[] subSetAFields = subSetALine.Split(',');
      if (((IEnumerable<string>) subSetAFields).Count<string>() < 5)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1が不足 " + subSetALine));
        return false;
      }
      byte trgTarget1;
      // The target is required to be a byte. The level check below then looks this target up in
      // the DB, so an unknown target fails there.
      if (byte.TryParse(subSetAFields[1], out trgTarget1))
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgTarget = trgTarget1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1ターゲットにParseできない " + subSetAFields[1]));
        return false;
      }
      byte filter1;
      // The filter is an index and must be below the number of entries in WelvarexManager's
      // TriggerFilterList.
      if (byte.TryParse(subSetAFields[2], out filter1) && (int) filter1 < WelvarexManager.Instance.TriggerFilterList.Count)
        waveGraphicParameter.BootParameter.TriggerParameters[0].Filter = filter1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1FilterにParseできない " + subSetAFields[2]));
        return false;
      }
      int trgLevels1;
      if (int.TryParse(subSetAFields[3], out trgLevels1))
      {
        WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (x => x.Id == (int) trgTarget1)).FirstOrDefault<WaveGraphItem>();
        if (waveGraphItem == null)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1LevelにParseできない " + subSetAFields[3]));
          return false;
        }
        // Level limits depend on the target item's Size: Size 1 allows only 0 or 1, and Size 16
        // allows the short range -32768 to 32767. Other sizes accept any int.
        if (waveGraphItem.Size == 1 && trgLevels1 != 0 && trgLevels1 != 1 || waveGraphItem.Size == 16 && (trgLevels1 < (int) short.MinValue || trgLevels1 > (int) short.MaxValue))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1LevelにParseできない " + subSetAFields[3]));
          return false;
        }
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels = trgLevels1;
      }
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1LevelにParseできない " + subSetAFields[3]));
        return false;
      }
      TriggerSlope trgSlope1;
      // Slopes above 5 are rejected, again because Enum.TryParse accepts undefined numeric values.
      if (Enum.TryParse<TriggerSlope>(subSetAFields[4], out trgSlope1) && (byte) trgSlope1 <= 5)
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope = trgSlope1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1SlopeにParseできない " + subSetAFields[4]));
        return false;
      }
      string[] subSetBFields = subSetBLine.Split(',');
      if (((IEnumerable<string>) subSetBFields).Count<string>() < 5)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2が不足 " + subSetBLine));
        return false;
      }
      byte trgTarget2;
      if (byte.TryParse(subSetBFields[1], out trgTarget2))
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgTarget = trgTarget2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2ターゲットにParseできない " + subSetBFields[1]));
        return false;
      }
      byte filter2;
      if (byte.TryParse(subSetBFields[2], out filter2) && (int) filter2 < WelvarexManager.Instance.TriggerFilterList.Count)
        waveGraphicParameter.BootParameter.TriggerParameters[1].Filter = filter2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2FilterにParseできない " + subSetBFields[2]));
        return false;
      }
      int trgLevels2;
      if (int.TryParse(subSetBFields[3], out trgLevels2))
      {
        WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (x => x.Id == (int) trgTarget2)).FirstOrDefault<WaveGraphItem>();
        if (waveGraphItem == null)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2LevelにParseできない " + subSetBFields[3]));
          return false;
        }
        if (waveGraphItem.Size == 1 && trgLevels2 != 0 && trgLevels2 != 1 || waveGraphItem.Size == 16 && (trgLevels2 < (int) short.MinValue || trgLevels2 > (int) short.MaxValue))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2LevelにParseできない " + subSetBFields[3]));
          return false;
        }
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgLevels = trgLevels2;
      }
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2LevelにParseできない " + subSetBFields[3]));
        return false;
      }
      TriggerSlope trgSlope2;
      if (Enum.TryParse<TriggerSlope>(subSetBFields[4], out trgSlope2) && (byte) trgSlope2 <= 5)
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgSlope = trgSlope2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2SlopeにParseできない " + subSetBFields[4]));
        return false;
      }
      return true;
    }

    /// <summary>
    /// Rebuilds the sample dictionary from "WAVE GRAPH DATA" rows. Each row must have exactly one
    /// value per used channel after the header and row-number fields. Values are multiplied by the
    /// item's Scaling. Times are (row - 1) * SamplingCycle / 1,000,000, so a cycle of 250000 gives
    /// 0, 0.25, 0.5 for rows 1 to 3.
    /// </summary>
    protected static bool ParseWaveGraphDataSectionWELVAREX7File(
      List<string> fileDatas,
      string productId,
      WaveGraphicParameter parameter,
      out Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> waveDatas)
    {
      waveDatas = new Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>>();
      WaveGraphicMeasurementParameter measurementParameter = parameter.MeasurementParameter;
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(productId, MotorType.Basic);
      if (waveGraphitemDb == null)
        return false;
      int readRows = 0;
      foreach (string input in ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphData2))).ToList<string>())
      {
        string[] strArray = input.Split(',');
        int usedChNum = measurementParameter.GetUsedChNum();
        // Field count minus 2 (header and row number) must equal the number of used channels. With
        // 3 used channels, a row needs 5 fields.
        if (((IEnumerable<string>) strArray).Count<string>() - 2 != usedChNum)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目数とデータ列数が不一致のためエラー File:{((IEnumerable<string>) strArray).Count<string>() - 1} 設定:{usedChNum}");
          return false;
        }
        int column = 0;
        // Columns are consumed in channel-slot order, skipping unused slots, so column 0 belongs
        // to the first used slot.
        for (int chNum = 0; chNum < measurementParameter.ChNum; ++chNum)
        {
          if (measurementParameter.IsUsed(chNum))
          {
            ushort channel = measurementParameter.Channels[chNum];
            if (!waveDatas.ContainsKey(channel))
              waveDatas.Add(channel, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());
            WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (d => d.Id == (int) channel)).FirstOrDefault<WaveGraphItem>();
            // The digital-signal channel may be missing from the DB; it is then read with a
            // scaling of 1.0. Any other unknown channel fails the parse.
            if (waveGraphItem == null && (int) channel != WaveGraphicMeasurementParameter.DigitalSignal)
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) $"DBに存在しない測定項目 SignalId:{channel}");
              return false;
            }
            double scaling = waveGraphItem == null ? 1.0 : waveGraphItem.Scaling;
            WaveGraphicMeasurementGraphItem.MeasurementData measurementData = new WaveGraphicMeasurementGraphItem.MeasurementData();
            double result;
            if (double.TryParse(strArray[column + 2], out result))
              measurementData.Value = double.Parse(strArray[column + 2]) * scaling;
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("Parseできないためエラー " + strArray[column + 2]));
              return false;
            }
            double rowNo;
            if (double.TryParse(strArray[1], out rowNo))
            {
              // Row numbers must run 1, 2, 3 in file order. A repeated or skipped number such as
              // "0003" after "0001" fails the parse.
              if (rowNo == (double) (readRows + 1))
                measurementData.Time = parameter.BootParameter.SamplingCycle / 1000f / 1000f * (rowNo - 1.0);
              else
              {
                P7Log.Print(P7LogTypes.Abnormal, (object) ("Timeが不連続 " + strArray[1]));
                return false;
              }
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("TimeをParseできないためエラー " + strArray[1]));
              return false;
            }
            waveDatas[channel].Add(measurementData);
            ++column;
          }
        }
        ++readRows;
      }
      return true;
    }

    /// <summary>
    /// Builds light parameters from lines containing "PARAMETER". With fileVersion 0 or more the
    /// fields are assortment, no, value, name. With -1 the value and name swap places (name in
    /// field 3, value in field 4). Lines with fewer than four fields or non-numeric numbers are
    /// skipped. Only a missing parameter DB fails the whole section.
    /// </summary>
    protected static bool ParseParameterSectionWELVAREX7File(
      List<string> fileDatas,
      string productId,
      int fileVersion,
      MotorType motorType,
      out List<WaveGraphicData.LightParameter> lightParameters)
    {
      lightParameters = new List<WaveGraphicData.LightParameter>();
      List<Parameter> parameterDb = WelvarexManager.Instance.GetParameterDB(productId);
      if (parameterDb == null)
        return false;
      foreach (string input in ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderParameter))).ToList<string>())
      {
        string name;
        if (((IEnumerable<string>) input.Split(',')).Count<string>() >= 4)
        {
          int assortment = -1;
          int no = -1;
          long value = -1;
          if (fileVersion >= 0)
          {
            if (!int.TryParse(input.Split(',')[1], out assortment) || !int.TryParse(input.Split(',')[2], out no) || !long.TryParse(input.Split(',')[3], out value))
              continue;
            name = input.Split(',')[4];
          }
          else
          {
            if (!int.TryParse(input.Split(',')[1], out assortment) || !int.TryParse(input.Split(',')[2], out no) || !long.TryParse(input.Split(',')[4], out value))
              continue;
            name = input.Split(',')[3];
          }
          int id = Parameter.GetId(assortment, no);
          string unit;
          string displayValue;
          InputTypes inputType;
          Parameter dbParameter = ((IEnumerable<Parameter>) parameterDb).Where<Parameter>((Func<Parameter, bool>) (p => p.Id == id)).FirstOrDefault<Parameter>();
          // Ids missing from the DB get a stand-alone Parameter built from the file's name and
          // value, and it supplies DisplayValue, InputType and Unit.
          if (dbParameter == null)
          {
            Parameter placeholder = new Parameter(new Parameter(id, -1, -1, (short) -1, (byte) 0, name, "-", string.Empty, "-", 0, 0, value, 0, 0, name, string.Empty, 1.0, (byte) 0, (byte) 0, (short) 0, (short) 0, 0, 0, 0, 0, 1, (byte) 0, (byte) 1, 0, (byte) 0, (short) 0, (short) 0, (short) 0, (short) 0, string.Empty, (ushort) 0, (ushort) 0), false, true)
            {
              Value = value
            };
            displayValue = placeholder.DisplayValue;
            inputType = placeholder.InputType;
            unit = placeholder.Unit;
          }
          else
          {
            // Disabled DB entries are shown under the ForManufacturerUse name with unit "-", as
            // CreateSaveParameterList does for SYSTEM types.
            if (dbParameter.IsEnable)
            {
              name = dbParameter.Name;
              unit = dbParameter.Unit;
            }
            else
            {
              name = Resources.ForManufacturerUse;
              unit = "-";
            }
            Parameter valueParameter = new Parameter(dbParameter, false, true)
            {
              Value = value
            };
            displayValue = valueParameter.DisplayValue;
            inputType = valueParameter.InputType;
          }
          lightParameters.Add(new WaveGraphicData.LightParameter(Parameter.GetId(assortment, no), assortment, no, unit, name, false, true)
          {
            DisplayValue = displayValue,
            Value = value,
            InputType = inputType
          });
          // For linear amps the motor-type names are applied to the whole list after every added
          // line. Each pass sets the same values, so the result matches a single pass at the end.
          if (SeriesInfo.Instance.IsLinearAmp(productId))
          {
            List<MotorTypeParameter> motorTypeParameterDb = WelvarexManager.Instance.GetMotorTypeParameterDB(productId, (byte) motorType);
            if (motorTypeParameterDb != null)
              WgdFileIO.ConvertParameterDB(lightParameters, motorTypeParameterDb);
          }
        }
      }
      return true;
    }

    /// <summary>
    /// Returns field 1 of the first timestamp line as a ulong. A missing line, a single field or an
    /// unparsable value all give 0, the same value used for files without a timestamp.
    /// </summary>
    protected static ulong ParseDateTimestamp(List<string> fileDatas)
    {
      string input = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphDispTriggerTimeStamp2))).FirstOrDefault<string>();
      if (input == null)
        return 0;
      string[] strArray = input.Split(',');
      if (((IEnumerable<string>) strArray).Count<string>() < 2)
        return 0;
      ulong result;
      return !ulong.TryParse(strArray[1], out result) ? 0UL : result;
    }

    /// <summary>
    /// Never fails: a missing line, missing field or unparsable date gives DateTime.Now. The format
    /// with milliseconds is tried first, then the one without.
    /// </summary>
    protected static bool ParseDateTimeSection(List<string> fileDatas, out DateTime dateTime)
    {
      string dateLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphDate))).FirstOrDefault<string>();
      if (dateLine == null)
      {
        dateTime = DateTime.Now;
        return true;
      }
      string[] strArray = dateLine.Split(',');
      if (((IEnumerable<string>) strArray).Count<string>() >= 2)
      {
        CultureInfo currentCulture = CultureInfo.CurrentCulture;
        DateTimeStyles none = DateTimeStyles.None;
        if (!DateTime.TryParseExact(strArray[1], "yyyy/MM/dd HH:mm:ss.fff", (IFormatProvider) currentCulture, none, out dateTime) && !DateTime.TryParseExact(strArray[1], "yyyy/MM/dd HH:mm:ss", (IFormatProvider) currentCulture, none, out dateTime))
          dateTime = DateTime.Now;
      }
      else
        dateTime = DateTime.Now;
      return true;
    }

    /// <summary>
    /// Reads the view state that CreateRangeList writes. The X line is required and must have
    /// exactly three fields. Y lines must have four fields, with field 1 (the channel index)
    /// ignored. Color, bold and smoothing lines are optional. It returns true only when the Y-line
    /// count equals the number of used analog channels, so a file whose Y lines were skipped on
    /// save fails here.
    /// </summary>
    protected static bool ParseViewRectSectionWELVAREX7File(
      List<string> fileDatas,
      WaveGraphicParameter waveGraphicParameter,
      out WaveGraphicMeasurementGraphItem.AxisRangeInfo xRangeInfo,
      out List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> yRangeInfo,
      out WaveGraphFileViewState waveGraphFileState)
    {
      int usedAnalogChNum = waveGraphicParameter.MeasurementParameter.GetUsedAnalogChNum();
      int usedChNum = waveGraphicParameter.DigitalSignalPackageParameter.GetUsedChNum();
      string xRangeLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderViewRectX))).FirstOrDefault<string>();
      List<string> yRangeLines = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderViewRectY))).ToList<string>();
      string colorLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderRectColor))).FirstOrDefault<string>();
      string boldLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderRectBold))).FirstOrDefault<string>();
      string smoothingLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderRectSmoothing))).FirstOrDefault<string>();
      // Default X range: not auto, -1 to -1. It is replaced only when the X line parses.
      xRangeInfo = new WaveGraphicMeasurementGraphItem.AxisRangeInfo(false, -1.0, -1.0);
      yRangeInfo = new List<WaveGraphicMeasurementGraphItem.AxisRangeInfo>();
      waveGraphFileState = new WaveGraphFileViewState();
      if (xRangeLine != null)
      {
        string[] strArray = xRangeLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() == 3)
        {
          double minimum = 0.0;
          double maximum = 0.0;
          if (double.TryParse(strArray[1], out minimum) && double.TryParse(strArray[2], out maximum))
          {
            // IsAutoRange comes from CheckRangeData, which for the X axis is true whenever maximum
            // is not below minimum.
            xRangeInfo.IsAutoRange = WgdFileIO.CheckRangeData(minimum, maximum, false);
            xRangeInfo.Minimum = minimum;
            xRangeInfo.Maximum = maximum;
          }
          else
            return false;
        }
        else
          return false;
      }
      else
        return false;
      foreach (string yRangeLine in yRangeLines)
      {
        string[] strArray = yRangeLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() == 4)
        {
          double minimum = 0.0;
          double maximum = 0.0;
          if (double.TryParse(strArray[2], out minimum) && double.TryParse(strArray[3], out maximum))
            yRangeInfo.Add(new WaveGraphicMeasurementGraphItem.AxisRangeInfo(WgdFileIO.CheckRangeData(minimum, maximum, true), minimum, maximum));
          else
            return false;
        }
        else
          return false;
      }
      if (colorLine != null)
      {
        string[] strArray = colorLine.Split(',');
        // Needs at least one field per used analog and digital channel after the header. Extra
        // fields are ignored.
        if (((IEnumerable<string>) strArray).Count<string>() < usedAnalogChNum + usedChNum + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("色設定が不足 " + colorLine));
          return false;
        }
        int dataCount = 0;
        // Color fields are consumed in the order used for writing: analog slots first, skipping
        // DigitalSignal and byte.MaxValue, then digital data types that are not byte.MaxValue.
        for (int chNum = 0; chNum < waveGraphicParameter.MeasurementParameter.Channels.Length && dataCount < usedAnalogChNum; ++chNum)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[chNum];
          switch (channel)
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              if (WgdFileIO.ParseLineColor(strArray, dataCount, channel, waveGraphFileState.Color))
              {
                ++dataCount;
                continue;
              }
              return false;
          }
        }
        for (int digitalCh = 0; digitalCh < waveGraphicParameter.DigitalSignalPackageParameter.DataType.Length && dataCount < usedAnalogChNum + usedChNum; ++digitalCh)
        {
          byte channel = waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalCh];
          if ((int) channel != (int) byte.MaxValue)
          {
            if (!WgdFileIO.ParseLineColor(strArray, dataCount, (ushort) channel, waveGraphFileState.Color))
              return false;
            ++dataCount;
          }
        }
      }
      if (boldLine != null)
      {
        string[] strArray = boldLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < usedAnalogChNum + usedChNum + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定が不足 " + boldLine));
          return false;
        }
        int dataCount = 0;
        for (int chNum = 0; chNum < waveGraphicParameter.MeasurementParameter.Channels.Length && dataCount < usedAnalogChNum; ++chNum)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[chNum];
          switch (channel)
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              int result;
              if (int.TryParse(strArray[dataCount + 1], out result))
              {
                // Bold keys for analog channels are the low byte of the channel code.
                // Dictionary.Add throws if a code repeats, and LoadWgd7File turns that into
                // AnotherError.
                waveGraphFileState.BoldState.Add((ushort) (byte) channel, result > 0);
                ++dataCount;
                continue;
              }
              P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定値にParseできない " + strArray[dataCount + 1]));
              return false;
          }
        }
        for (int digitalCh = 0; digitalCh < waveGraphicParameter.DigitalSignalPackageParameter.DataType.Length && dataCount < usedAnalogChNum + usedChNum; ++digitalCh)
        {
          byte channel = waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalCh];
          if ((int) channel != (int) byte.MaxValue)
          {
            int result;
            if (int.TryParse(strArray[dataCount + 1], out result))
            {
              waveGraphFileState.BoldState.Add((ushort) channel, result > 0);
              ++dataCount;
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定値にParseできない " + strArray[dataCount + 1]));
              return false;
            }
          }
        }
      }
      if (smoothingLine != null)
      {
        string[] strArray = smoothingLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < 2)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("スムージング値が不足 " + smoothingLine));
          return false;
        }
        int result;
        if (int.TryParse(strArray[1], out result))
          waveGraphFileState.Smoothing = result;
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("スムージング値にParseできない " + strArray[1]));
          return false;
        }
      }
      // Color, bold and smoothing can all succeed while this still returns false because the
      // Y-line count does not match.
      return yRangeInfo.Count == usedAnalogChNum;
    }

    /// <summary>
    /// Writes each preset of the amp's series as five "PRESETnn ..." setting lines plus a
    /// separator. Presets from other series are skipped, and nn counts only the presets written,
    /// from 01. The item DB used to validate digital data types is taken from the first EditDevices
    /// entry, not from productNo.
    /// </summary>
    private static List<string> CreatePresetList(
      string productNo,
      List<WaveGraphicParameter> presetList)
    {
      List<string> source = new List<string>();
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(WelvarexManager.Instance.EditDevices[0].ProductNo, MotorType.Basic);
      string seriesName = SeriesInfo.Instance.GetSeriesName(productNo);
      int presetNumber = 1;
      foreach (WaveGraphicParameter preset in presetList)
      {
        if (!(seriesName != preset.SeriesName))
        {
          WaveGraphicParameter target = preset;
          string[] signalNos = new string[target.MeasurementParameter.ChNum + WaveGraphicDigitalSignalPackageParameter.ChannelCount];
          string[] samplingFields = new string[2];
          string[] triggerSetFields = new string[2];
          string[] subSetAFields = new string[4];
          string[] subSetBFields = new string[4];
          for (int section = 0; section < 5; ++section)
          {
            switch (section)
            {
              case 0:
                for (int chNum = 0; chNum < target.MeasurementParameter.ChNum; ++chNum)
                {
                  int? signalNo;
                  if (!target.MeasurementParameter.IsUsed(chNum))
                    signalNo = new int?(-1);
                  else
                    signalNo = new int?((int) target.MeasurementParameter.Channels[chNum]);
                  signalNos[chNum] = signalNo.Value.ToString();
                }
                int digitalCh = 0;
                while (digitalCh < WaveGraphicDigitalSignalPackageParameter.ChannelCount)
                {
                  WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (x => x.Id == (int) target.DigitalSignalPackageParameter.DataType[digitalCh])).FirstOrDefault<WaveGraphItem>();
                  int? signalNo;
                  if (waveGraphItem != null)
                    signalNo = new int?((int) target.DigitalSignalPackageParameter.DataType[digitalCh]);
                  else
                    signalNo = new int?(-1);
                  signalNos[target.MeasurementParameter.ChNum + digitalCh] = signalNo.Value.ToString();
                  ++digitalCh;
                  continue;
                }
                continue;
              case 1:
                samplingFields[0] = (target.BootParameter.SamplingCycle / 1000.0).ToString();
                samplingFields[1] = target.TriggerAveraging ? "1" : "0";
                continue;
              case 2:
                triggerSetFields[0] = ((int) target.BootParameter.TrgPosition).ToString();
                triggerSetFields[1] = ((int) target.BootParameter.TrgCombination).ToString();
                continue;
              case 3:
                // Trigger targets and levels are written as stored here, without the target
                // conversion applied in CreateSettingDataList.
                subSetAFields[0] = target.BootParameter.TriggerParameters[0].TrgTarget.ToString();
                subSetAFields[1] = target.BootParameter.TriggerParameters[0].Filter.ToString();
                subSetAFields[2] = target.BootParameter.TriggerParameters[0].TrgLevels.ToString();
                subSetAFields[3] = ((int) target.BootParameter.TriggerParameters[0].TrgSlope).ToString();
                continue;
              case 4:
                subSetBFields[0] = target.BootParameter.TriggerParameters[1].TrgTarget.ToString();
                subSetBFields[1] = target.BootParameter.TriggerParameters[1].Filter.ToString();
                subSetBFields[2] = target.BootParameter.TriggerParameters[1].TrgLevels.ToString();
                subSetBFields[3] = ((int) target.BootParameter.TriggerParameters[1].TrgSlope).ToString();
                continue;
              default:
                continue;
            }
          }
          // The prefix "PRESET01 " keeps the STATUS header as a substring, so
          // ParsePresetSettingSection can pass the group straight to the wgd7 settings parser.
          source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderPreset + $"{presetNumber:00} " + WgdFileIO.FileHeaderWaveGraphStatusSignalNo, signalNos));
          source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderPreset + $"{presetNumber:00} " + WgdFileIO.FileHeaderWaveGraphStatisSampling, samplingFields));
          source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderPreset + $"{presetNumber:00} " + WgdFileIO.FileHeaderWaveGraphStatusTrigerSet, triggerSetFields));
          source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderPreset + $"{presetNumber:00} " + WgdFileIO.FileHeaderWaveGraphStatusSubSetA, subSetAFields));
          source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderPreset + $"{presetNumber:00} " + WgdFileIO.FileHeaderWaveGraphStatusSubSetB, subSetBFields));
          source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
          ++presetNumber;
        }
      }
      return source;
    }

    /// <summary>
    /// Writes the view-range section for one measurement: X range, one Y line per used analog
    /// channel, then line colors, bold flags and smoothing of the chosen graph tab. The tab is
    /// found by matching GraphTabTitle to GraphNameList[SelectedNameIndex], and its position in
    /// waveGraphList also selects the matching graphTargetMeasureDataList entry.
    /// </summary>
    private static List<string> CreateRangeList(
      SaveMeasurementDataDialogVm.SaveMeasurementData saveMeasurementData,
      ObservableCollection<WaveGraphicMeasurementGraphItem> waveGraphList,
      ObservableCollection<GraphTargetMeasureData>[] graphTargetMeasureDataList)
    {
      List<string> source = new List<string>();
      WaveGraphicMeasurementGraphItem target = ((IEnumerable<WaveGraphicMeasurementGraphItem>) waveGraphList).Where<WaveGraphicMeasurementGraphItem>((Func<WaveGraphicMeasurementGraphItem, bool>) (x => x.GraphTabTitle == saveMeasurementData.GraphNameList[saveMeasurementData.SelectedNameIndex])).FirstOrDefault<WaveGraphicMeasurementGraphItem>();
      int index = waveGraphList.IndexOf(target);
      bool hasAnalogCh = false;
      WaveGraphicMeasurementParameter measurementParameter = saveMeasurementData.WaveGraphicData.WaveGraphicParameter.MeasurementParameter;
      // Looks for any used channel that is not digital. That decides whether the X range is read
      // from the analog plot or the digital plot, and whether Y lines are written at all.
      for (byte chNum = 0; (int) chNum < measurementParameter.ChNum; ++chNum)
      {
        if (measurementParameter.IsUsed(chNum) && !measurementParameter.IsDigitalCh(chNum))
        {
          hasAnalogCh = true;
          break;
        }
      }
      // While this measurement's line is visible in the tab, the live axis limits are saved.
      // Otherwise the per-line backup in XValueBackUp is used. If neither applies, no X line is
      // written, and the wgd7 view parser then returns false on load.
      if (((IEnumerable<GraphTargetMeasureData>) graphTargetMeasureDataList[index]).Any<GraphTargetMeasureData>((Func<GraphTargetMeasureData, bool>) (x => x.WaveGraphicData == saveMeasurementData.WaveGraphicData && x.IsVisible)))
      {
        if (hasAnalogCh)
        {
          Axis axisX = target.PlotData.GetAxisX();
          double actualMaximum = axisX.ActualMaximum;
          double actualMinimum = axisX.ActualMinimum;
          source.Add($"{WgdFileIO.FileHeaderViewRectX},{actualMinimum.ToString()},{actualMaximum.ToString()}");
        }
        else
        {
          Axis axisX = target.DigitalPlotData.GetAxisX();
          double actualMaximum = axisX.ActualMaximum;
          double actualMinimum = axisX.ActualMinimum;
          source.Add($"{WgdFileIO.FileHeaderViewRectX},{actualMinimum.ToString()},{actualMaximum.ToString()}");
        }
      }
      else if (target.XValueBackUp.ContainsKey(saveMeasurementData.WaveGraphicData.LineTag))
      {
        double maximum = target.XValueBackUp[saveMeasurementData.WaveGraphicData.LineTag].Maximum;
        double minimum = target.XValueBackUp[saveMeasurementData.WaveGraphicData.LineTag].Minimum;
        source.Add($"{WgdFileIO.FileHeaderViewRectX},{minimum.ToString()},{maximum.ToString()}");
      }
      if (hasAnalogCh)
      {
        for (byte chNum = 0; (int) chNum < measurementParameter.ChNum; ++chNum)
        {
          if (measurementParameter.IsUsed(chNum) && !measurementParameter.IsDigitalCh(chNum))
          {
            // Field 1 of each Y line is the channel slot index, which the reader skips. The limits
            // come from the live axis when the line exists in the plot, otherwise from the
            // target's YValueBackUp. If both are missing, no Y line is written.
            ushort channel = measurementParameter.Channels[(int) chNum];
            string itemName = WelvarexManager.Instance.GetWaveGraphicMeasurementItemName(saveMeasurementData.WaveGraphicData.AmpProductId, (int) channel, saveMeasurementData.WaveGraphicData.Parameters, saveMeasurementData.WaveGraphicData.WaveGraphicParameter.MotorType);
            string yaxisTag = WaveGraphItem.GetYAxisTag(channel, itemName);
            if (target.PlotData.GetLine(yaxisTag, saveMeasurementData.WaveGraphicData.LineTag) != null)
            {
              MultiLinearAxis multiLinearAxis = target.PlotData.GetAxisY(yaxisTag);
              source.Add($"{WgdFileIO.FileHeaderViewRectY},{chNum.ToString()},{((Axis) multiLinearAxis).ActualMinimum.ToString()},{((Axis) multiLinearAxis).ActualMaximum.ToString()}");
            }
            else
            {
              GraphTargetMeasureData graphTargetMeasureData = ((IEnumerable<GraphTargetMeasureData>) graphTargetMeasureDataList[index]).Where<GraphTargetMeasureData>((Func<GraphTargetMeasureData, bool>) (x => x.Code == channel && x.ItemName == itemName && x.WaveGraphicData == saveMeasurementData.WaveGraphicData)).FirstOrDefault<GraphTargetMeasureData>();
              if (graphTargetMeasureData != null && graphTargetMeasureData.YValueBackUp != null)
                source.Add($"{WgdFileIO.FileHeaderViewRectY},{chNum.ToString()},{graphTargetMeasureData.YValueBackUp.Minimum.ToString()},{graphTargetMeasureData.YValueBackUp.Maximum.ToString()}");
            }
          }
        }
      }
      // Colors and bold flags cover every entry in the tab's target list, not just this
      // measurement's lines. On load, the reader takes only as many fields as the file's own
      // channels need.
      ObservableCollection<GraphTargetMeasureData> observableCollection = graphTargetMeasureDataList[index];
      string[] lineColors = new string[observableCollection.Count];
      string[] boldFlags = new string[observableCollection.Count];
      for (int entryIndex = 0; entryIndex < observableCollection.Count; ++entryIndex)
      {
        // Writes "#RRGGBB" with two upper-case hex digits per channel. A color of (255, 128, 0)
        // becomes "#FF8000", the 7-character form ParseLineColor requires.
        lineColors[entryIndex] = "#" + observableCollection[entryIndex].LineColor.R.ToString("X2") + observableCollection[entryIndex].LineColor.G.ToString("X2") + observableCollection[entryIndex].LineColor.B.ToString("X2");
        boldFlags[entryIndex] = !observableCollection[entryIndex].IsBold ? "0" : "1";
      }
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderRectColor, lineColors));
      source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderRectBold, boldFlags));
      if (waveGraphList != null)
        source.Add(WgdFileIO.CreateFileTag(WgdFileIO.FileHeaderRectSmoothing, new string[1]
        {
          waveGraphList[index].Smoothing.ToString()
        }));
      source.Add(WgdFileIO.WelvarexFileIOSeparatorLine);
      return source;
    }

    /// <summary>
    /// Joins header and fields with commas. An empty body gives the header alone, and { "1", "2" }
    /// gives "header,1,2".
    /// </summary>
    private static string CreateFileTag(string header, string[] body)
    {
      StringBuilder stringBuilder = new StringBuilder(header);
      for (int index = 0; index < body.Length; ++index)
        stringBuilder.Append("," + body[index]);
      return stringBuilder.ToString();
    }

    /// <summary>
    /// Same join for sample rows. Values are formatted by interpolation with the current culture.
    /// </summary>
    private static string CreateFileTag(string header, List<double> body)
    {
      StringBuilder stringBuilder = new StringBuilder(header);
      for (int index = 0; index < body.Count; ++index)
        stringBuilder.Append($",{body[index]}");
      return stringBuilder.ToString();
    }

    /// <summary>
    /// Reads sample rows of 5/6 files, where analog values come first and digital values follow in
    /// separate columns. Analog columns become one series per channel, multiplied by the DB
    /// Scaling. All used digital columns of a row are packed into a single bit mask under the
    /// DigitalSignal key. Used analog channels are assumed to sit in the first slots, which is how
    /// ParseSettingSectionWELVAREX6File fills Channels.
    /// </summary>
    private static bool ParseWaveGraphDataSectionWELVAREX6File(
      List<string> fileDatas,
      string productId,
      WaveGraphicParameter parameter,
      out Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>> waveDatas)
    {
      waveDatas = new Dictionary<ushort, List<WaveGraphicMeasurementGraphItem.MeasurementData>>();
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(productId, MotorType.Basic);
      if (waveGraphitemDb == null)
        return false;
      WaveGraphicMeasurementParameter measurementParameter = parameter.MeasurementParameter;
      WaveGraphicDigitalSignalPackageParameter signalPackageParameter = parameter.DigitalSignalPackageParameter;
      int usedAnalogChNum = measurementParameter.GetUsedAnalogChNum();
      int usedChNum = signalPackageParameter.GetUsedChNum();
      int readRows = 0;
      foreach (string input in ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHeaderWaveGraphData2))).ToList<string>())
      {
        string[] strArray = input.Split(',');
        // Empty fields are not counted, so trailing commas do not change the column count. The
        // count excludes the header and the row number.
        int count = ((IEnumerable<string>) strArray).Count<string>((Func<string, bool>) (d => !string.IsNullOrEmpty(d))) - 2;
        if (count != usedAnalogChNum + usedChNum)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目設定とデータ数が不一致 データ数:{count},アナログ設定:{usedAnalogChNum},デジタル設定:{usedChNum} ファイル行:{input}");
          return false;
        }
        int column = 2;
        for (int chNum = 0; chNum < usedAnalogChNum; ++chNum)
        {
          if (parameter.MeasurementParameter.IsUsed(chNum))
          {
            ushort channel = measurementParameter.Channels[chNum];
            if (!waveDatas.ContainsKey(channel))
              waveDatas.Add(channel, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());
            WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (d => d.Id == channel)).FirstOrDefault<WaveGraphItem>();
            if (waveGraphItem == null)
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) $"DBに存在しない測定項目 SignalId:{channel}");
              return false;
            }
            WaveGraphicMeasurementGraphItem.MeasurementData measurementData = new WaveGraphicMeasurementGraphItem.MeasurementData();
            double value;
            if (double.TryParse(strArray[column], out value))
              measurementData.Value = double.Parse(strArray[column]) * waveGraphItem.Scaling;
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("Parseできないためエラー ファイル行内容:" + input));
              return false;
            }
            double sampleRowNo;
            if (double.TryParse(strArray[1], out sampleRowNo))
            {
              // Analog times use (row - 1) * SamplingCycle / 1,000,000 without the row-continuity
              // check. Continuity is checked once per row, below.
              measurementData.Time = parameter.BootParameter.SamplingCycle / 1000f / 1000f * (sampleRowNo - 1.0);
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("TimeをParseできないためエラー " + strArray[1]));
              return false;
            }
            waveDatas[channel].Add(measurementData);
            ++column;
          }
        }
        if (!waveDatas.ContainsKey((ushort) WaveGraphicMeasurementParameter.DigitalSignal))
          waveDatas.Add((ushort) WaveGraphicMeasurementParameter.DigitalSignal, new List<WaveGraphicMeasurementGraphItem.MeasurementData>());
        int digitalColumn = 2 + usedAnalogChNum;
        int digitalBits = 0;
        // Bit dataType is set when that column's value is nonzero. With three used types and
        // values 1, 0, 1, the mask is 0b101 = 5.
        for (int dataType = 0; dataType < usedChNum; ++dataType)
        {
          if (signalPackageParameter.IsUsed(dataType))
          {
            double digitalValue;
            if (double.TryParse(strArray[digitalColumn], out digitalValue))
            {
              if (digitalValue != 0.0)
                digitalBits |= 1 << dataType;
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) $"Parseできないためエラー ファイル行内容:{input}, Index:{digitalColumn}");
              return false;
            }
            ++digitalColumn;
          }
        }
        double time = 0.0;
        int rowNo;
        if (int.TryParse(strArray[1], out rowNo))
        {
          // Rows must be numbered 1, 2, 3 in file order. The digital sample's time is the same
          // (row - 1) * SamplingCycle, divided by 1,000,000 below.
          if (rowNo == readRows + 1)
            time = (double) parameter.BootParameter.SamplingCycle * (double) (rowNo - 1);
          else
          {
            P7Log.Print(P7LogTypes.Abnormal, (object) ("Timeが不連続 " + strArray[1]));
            return false;
          }
        }
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("TimeをParseできないためエラー " + strArray[1]));
          return false;
        }
        WaveGraphicMeasurementGraphItem.MeasurementData digitalData = new WaveGraphicMeasurementGraphItem.MeasurementData()
        {
          Time = time / 1000.0 / 1000.0,
          Value = (double) digitalBits
        };
        waveDatas[(ushort) WaveGraphicMeasurementParameter.DigitalSignal].Add(digitalData);
        ++readRows;
      }
      return true;
    }

    /// <summary>
    /// Takes the first line containing "MODEL" (upper case) and needs at least four fields. The
    /// product id is field 2 up to the first '_' ("AAA_1" gives "AAA"), and the serial is field 3.
    /// Linear amps get MotorType.Liner. The result is true only for products SeriesInfo knows.
    /// </summary>
    private static bool ParseModelSectionForWELVAREX6File(
      List<string> fileDatas,
      out string productId,
      out string serialNo,
      out MotorType motorType)
    {
      productId = string.Empty;
      serialNo = string.Empty;
      motorType = MotorType.Basic;
      string input = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(WgdFileIO.FileHedderModel2))).FirstOrDefault<string>();
      if (input == null)
        return false;
      string[] strArray = input.Split(',');
      if (((IEnumerable<string>) strArray).Count<string>() < 4)
        return false;
      productId = strArray[2].Split('_')[0];
      serialNo = strArray[3];
      if (SeriesInfo.Instance.IsLinearAmp(productId))
        motorType = MotorType.Liner;
      return SeriesInfo.Instance.GetSeriesName(productId) != null;
    }

    /// <summary>
    /// Reads parameter lines of the form "assortment,no,value,#name", found by the ",#" they
    /// contain; these lines survive the loader's '#' filter because '#' is not at index 0. Unlike
    /// the wgd7 reader, one short or non-numeric line fails the whole section. Names and units are
    /// resolved against the DB in the same way.
    /// </summary>
    private static bool ParseParameterSectionWELVAREX6File(
      List<string> fileDatas,
      string productId,
      out List<WaveGraphicData.LightParameter> lightParameters)
    {
      lightParameters = new List<WaveGraphicData.LightParameter>();
      List<Parameter> parameterDb = WelvarexManager.Instance.GetParameterDB(productId);
      if (parameterDb == null)
        return false;
      foreach (string input in ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(",#"))).ToList<string>())
      {
        string[] strArray = input.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < 4)
          return false;
        int assortment = -1;
        int no = -1;
        long value = -1;
        if (!int.TryParse(strArray[0], out assortment) || !int.TryParse(strArray[1], out no) || !long.TryParse(strArray[2], out value))
          return false;
        // Drops the leading '#' of the name field, so "#Gain" becomes "Gain".
        string name = strArray[3].Substring(1);
        int id = Parameter.GetId(assortment, no);
        string unit = string.Empty;
        string displayValue;
        Parameter dbParameter = ((IEnumerable<Parameter>) parameterDb).Where<Parameter>((Func<Parameter, bool>) (p => p.Id == id)).FirstOrDefault<Parameter>();
        if (dbParameter == null)
        {
          Parameter placeholder = new Parameter(new Parameter(id, -1, -1, (short) -1, (byte) 0, name, "-", string.Empty, "-", 0, 0, value, 0, 0, name, string.Empty, 1.0, (byte) 0, (byte) 0, (short) 0, (short) 0, 0, 0, 0, 0, 1, (byte) 0, (byte) 1, 0, (byte) 0, (short) 0, (short) 0, (short) 0, (short) 0, string.Empty, (ushort) 0, (ushort) 0), false, true)
          {
            Value = value
          };
          displayValue = placeholder.DisplayValue;
          unit = placeholder.Unit;
        }
        else
        {
          if (dbParameter.IsEnable)
          {
            name = dbParameter.Name;
            unit = dbParameter.Unit;
          }
          else
          {
            name = Resources.ForManufacturerUse;
            unit = "-";
          }
          Parameter valueParameter = new Parameter(dbParameter, false, true)
          {
            Value = value
          };
          displayValue = valueParameter.DisplayValue;
        }
        lightParameters.Add(new WaveGraphicData.LightParameter(Parameter.GetId(assortment, no), assortment, no, unit, name, false, true)
        {
          DisplayValue = displayValue,
          Value = value
        });
      }
      return true;
    }

    /// <summary>
    /// Rebuilds settings from 5/6 files. isWgcFile chooses the plain or STATUS header names.
    /// Besides the five setting lines, a NUM line giving the column count is also required. Signal
    /// ids of 60 or more are packed into digital slots, and smaller ids into analog slots, both
    /// filled from slot 0 upward. The enum fields are parsed without the range checks the wgd7
    /// parser applies.
    /// </summary>
    private static bool ParseSettingSectionWELVAREX6File(
      List<string> fileDatas,
      bool isWgcFile,
      string productId,
      out WaveGraphicParameter waveGraphicParameter)
    {
      waveGraphicParameter = new WaveGraphicParameter(productId);
      string signalNoHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphSingnalNo : WgdFileIO.FileHeaderWaveGraphStatusSignalNo;
      string signalNoLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(signalNoHeader))).FirstOrDefault<string>();
      if (signalNoLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (signalNoHeader + "がない"));
        return false;
      }
      string numHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphNum : WgdFileIO.FileHeaderWaveGraphStatusNum;
      string numLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(numHeader))).FirstOrDefault<string>();
      if (numLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (numHeader + "がない"));
        return false;
      }
      string samplingHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphSampling : WgdFileIO.FileHeaderWaveGraphStatisSampling;
      string samplingLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(samplingHeader))).FirstOrDefault<string>();
      if (samplingLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (samplingHeader + "がない"));
        return false;
      }
      string triggerSetHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphTrigerSet : WgdFileIO.FileHeaderWaveGraphStatusTrigerSet;
      string triggerSetLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(triggerSetHeader))).FirstOrDefault<string>();
      if (triggerSetLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (triggerSetHeader + "がない"));
        return false;
      }
      string subSetAHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphSubSetA : WgdFileIO.FileHeaderWaveGraphStatusSubSetA;
      string subSetALine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(subSetAHeader))).FirstOrDefault<string>();
      if (subSetALine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (subSetAHeader + "がない"));
        return false;
      }
      string subSetBHeader = isWgcFile ? WgdFileIO.FileHeaderWaveGraphSubSetB : WgdFileIO.FileHeaderWaveGraphStatusSubSetB;
      string subSetBLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains(subSetBHeader))).FirstOrDefault<string>();
      if (subSetBLine == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) (subSetBHeader + "がない"));
        return false;
      }
      string[] numFields = numLine.Split(',');
      int columnCount;
      if (((IEnumerable<string>) numFields).Count<string>() < 2 || !int.TryParse(numFields[1], out columnCount))
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "列数が見つからない");
        return false;
      }
      string[] signalNos = signalNoLine.Split(',');
      int chNum = waveGraphicParameter.MeasurementParameter.ChNum;
      // This format always has 16 digital slots. The signal line must have exactly ChNum + 16
      // fields, header included.
      int digitalChCount = 16;
      if (((IEnumerable<string>) signalNos).Count<string>() != chNum + digitalChCount)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目数が不一致 期待値:{chNum + digitalChCount} ファイル内:{((IEnumerable<string>) signalNos).Count<string>()}");
        return false;
      }
      List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(productId, MotorType.Basic);
      if (waveGraphitemDb == null)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "DBが見つからない");
        return false;
      }
      int analogSlot = 0;
      int digitalSlot = 0;
      for (int index = 1; index < chNum + digitalChCount; ++index)
      {
        int signalId;
        // Empty fields past the NUM column count are skipped. An empty field at or before that
        // count fails the int parse below.
        if (!string.IsNullOrEmpty(signalNos[index]) || index <= columnCount)
        {
          if (int.TryParse(signalNos[index], out signalId))
          {
            if (waveGraphitemDb.Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (item => item.Id == signalId)).FirstOrDefault<WaveGraphItem>() == null && signalId != WaveGraphicMeasurementParameter.DigitalSignal)
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) $"DBに存在しない項目 ID:{signalId}");
              return false;
            }
            // Ids of 60 or more fill the next digital slot, and SetDigitalSignalUseToLastUnUsedCh
            // also claims an analog channel for the digital signal. Lower ids fill the next analog
            // slot.
            if (signalId >= 60)
            {
              waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalSlot++] = (byte) signalId;
              waveGraphicParameter.MeasurementParameter.SetDigitalSignalUseToLastUnUsedCh();
            }
            else
              waveGraphicParameter.MeasurementParameter.Channels[analogSlot++] = (byte) signalId;
          }
          else
          {
            P7Log.Print(P7LogTypes.Abnormal, (object) "測定項目にintでない値が含まれる");
            return false;
          }
        }
      }
      string[] samplingFields = samplingLine.Split(',');
      if (((IEnumerable<string>) samplingFields).Count<string>() < 2)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "サンプリング周期が不足");
        return false;
      }
      double samplingTime;
      int samplingMultiplier;
      // The cycle is field 1 times field 2 times 1,000,000,000, truncated to long. "0.000125,2"
      // gives 250000.
      if (double.TryParse(samplingFields[1], out samplingTime) && int.TryParse(samplingFields[2], out samplingMultiplier))
        waveGraphicParameter.BootParameter.SamplingCycle = (long) (samplingTime * (double) samplingMultiplier * 1000.0 * 1000.0 * 1000.0);
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("サンプリング周期がParseできない " + samplingLine));
        return false;
      }
      string[] triggerSetFields = triggerSetLine.Split(',');
      if (((IEnumerable<string>) triggerSetFields).Count<string>() < 3)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) "トリガ設定が不足");
        return false;
      }
      TriggerPosition trgPosition;
      if (Enum.TryParse<TriggerPosition>(triggerSetFields[1], out trgPosition))
        waveGraphicParameter.BootParameter.TrgPosition = trgPosition;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("TriggerPositionにParseできない " + triggerSetFields[1]));
        return false;
      }
      TriggerCombination trgCombination;
      // In this format the combination is in field 3 and averaging in field 4. Field 2 is not
      // read.
      if (Enum.TryParse<TriggerCombination>(triggerSetFields[3], out trgCombination))
        waveGraphicParameter.BootParameter.TrgCombination = trgCombination;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("TriggerCombinationにParseできない " + triggerSetFields[3]));
        return false;
      }
      TriggerAveraging trgAveraging;
      // An unparsable averaging field is logged but not fatal; averaging is then turned on.
      if (Enum.TryParse<TriggerAveraging>(triggerSetFields[4], out trgAveraging))
        waveGraphicParameter.TriggerAveraging = trgAveraging == TriggerAveraging.Enable;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("TriggerAveragingにParseできない " + triggerSetFields[4]));
        waveGraphicParameter.TriggerAveraging = true;
      }
      string[] subSetAFields = subSetALine.Split(',');
      if (((IEnumerable<string>) subSetAFields).Count<string>() < 4)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1が不足 " + subSetALine));
        return false;
      }
      byte trgTarget1;
      if (byte.TryParse(subSetAFields[1], out trgTarget1))
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgTarget = trgTarget1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1ターゲットにParseできない " + subSetAFields[1]));
        return false;
      }
      byte filter1;
      if (!byte.TryParse(subSetAFields[2], out filter1))
      {
        // A filter of "-1" is accepted and stored as 0. Any other value that is not a byte fails.
        if (!(subSetAFields[2] == "-1"))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1FilterにParseできない " + subSetAFields[2]));
          return false;
        }
        waveGraphicParameter.BootParameter.TriggerParameters[0].Filter = 0;
      }
      else
        waveGraphicParameter.BootParameter.TriggerParameters[0].Filter = filter1;
      int trgLevels1;
      if (int.TryParse(subSetAFields[3], out trgLevels1))
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgLevels = trgLevels1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1LevelにParseできない " + subSetAFields[3]));
        return false;
      }
      TriggerSlope trgSlope1;
      if (Enum.TryParse<TriggerSlope>(subSetAFields[4], out trgSlope1))
        waveGraphicParameter.BootParameter.TriggerParameters[0].TrgSlope = trgSlope1;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ1SlopeにParseできない " + subSetAFields[4]));
        return false;
      }
      string[] subSetBFields = subSetBLine.Split(',');
      if (((IEnumerable<string>) subSetBFields).Count<string>() < 4)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2が不足 " + subSetBLine));
        return false;
      }
      byte trgTarget2;
      if (byte.TryParse(subSetBFields[1], out trgTarget2))
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgTarget = trgTarget2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2ターゲットにParseできない " + subSetBFields[1]));
        return false;
      }
      byte filter2;
      if (!byte.TryParse(subSetBFields[2], out filter2))
      {
        if (!(subSetBFields[2] == "-1"))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2FilterにParseできない " + subSetBFields[2]));
          return false;
        }
        waveGraphicParameter.BootParameter.TriggerParameters[1].Filter = 0;
      }
      else
        waveGraphicParameter.BootParameter.TriggerParameters[1].Filter = filter2;
      int trgLevels2;
      if (int.TryParse(subSetBFields[3], out trgLevels2))
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgLevels = trgLevels2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2LevelにParseできない " + subSetBFields[3]));
        return false;
      }
      TriggerSlope trgSlope2;
      if (Enum.TryParse<TriggerSlope>(subSetBFields[4], out trgSlope2))
        waveGraphicParameter.BootParameter.TriggerParameters[1].TrgSlope = trgSlope2;
      else
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("トリガ2SlopeにParseできない " + subSetBFields[4]));
        return false;
      }
      return true;
    }

    /// <summary>
    /// Turns the 5/6 display settings into the same view-state outputs as the wgd7 parser. The TIME
    /// line gives zoom and scroll for X, and the OFFSET and RANGE lines together give Y limits.
    /// COLOR, BOLD, DISP and SMOOTHING fill the view state. Missing optional lines leave their
    /// outputs at null or empty, and the method still returns true.
    /// </summary>
    private static bool ParseViewRectSectionWELVAREX6File(
      List<string> fileDatas,
      string productNo,
      WaveGraphicParameter waveGraphicParameter,
      out WaveGraphicMeasurementGraphItem.AxisRangeInfo xRangeInfo,
      out List<WaveGraphicMeasurementGraphItem.AxisRangeInfo> yRangeInfoList,
      out WaveGraphFileViewState waveGraphFileState)
    {
      int usedAnalogChNum = waveGraphicParameter.MeasurementParameter.GetUsedAnalogChNum();
      int usedChNum = waveGraphicParameter.DigitalSignalPackageParameter.GetUsedChNum();
      string timeLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH TIME"))).FirstOrDefault<string>();
      string offsetLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH OFFSET"))).FirstOrDefault<string>();
      string rangeLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH RANGE"))).FirstOrDefault<string>();
      string colorLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH COLOR"))).FirstOrDefault<string>();
      string boldLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH BOLD"))).FirstOrDefault<string>();
      string smoothingLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH SMOOTHING"))).FirstOrDefault<string>();
      string dispLine = ((IEnumerable<string>) fileDatas).Where<string>((Func<string, bool>) (d => d.Contains("WAVE GRAPH DISP"))).FirstOrDefault<string>();
      xRangeInfo = (WaveGraphicMeasurementGraphItem.AxisRangeInfo) null;
      yRangeInfoList = (List<WaveGraphicMeasurementGraphItem.AxisRangeInfo>) null;
      waveGraphFileState = new WaveGraphFileViewState();
      if (timeLine != null)
      {
        string[] strArray = timeLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < 4)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("WAVE GRAPH TIMEが不足 " + timeLine));
          return false;
        }
        int scroll;
        // Scroll is field 3 and must be 0 to 1024. Zoom is field 2 and must be 1 to 64 (2 to the
        // 6th).
        if (!int.TryParse(strArray[3], out scroll) || scroll < 0 || scroll > 1024)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("スクロール量にParseできない " + strArray[1]));
          return false;
        }
        int zoom;
        if (!int.TryParse(strArray[2], out zoom) || zoom < 1 || zoom > (int) Math.Pow(2.0, 6.0))
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("倍率にParseできない " + strArray[2]));
          return false;
        }
        // A zoom of 1 leaves xRangeInfo null. Above 1, the visible window is span / zoom, moved by
        // scroll / 1024 of the remaining span.
        if (zoom > 1)
        {
          xRangeInfo = new WaveGraphicMeasurementGraphItem.AxisRangeInfo(true, -1.0, -1.0);
          // span is the full record length in seconds. With span 10, zoom 4 and scroll 512: window
          // 2.5, shift 3.75, maximum 6.25, minimum 3.75.
          double span = waveGraphicParameter.BootParameter.SamplingCycle / 1000f / 1000f * waveGraphicParameter.SamplingDataNum;
          double window = span / (double) zoom;
          double shift = (span - window) * (double) scroll / 1024.0;
          xRangeInfo.Maximum = window + shift;
          xRangeInfo.Minimum = xRangeInfo.Maximum - window;
          xRangeInfo.IsAutoRange = WgdFileIO.CheckRangeData(xRangeInfo.Minimum, xRangeInfo.Maximum, false);
        }
      }
      if (offsetLine != null && rangeLine != null)
      {
        string[] offsetFields = offsetLine.Split(',');
        if (((IEnumerable<string>) offsetFields).Count<string>() < waveGraphicParameter.MeasurementParameter.GetUsedChNum() + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("WAVE GRAPH OFFSETが不足 " + offsetLine));
          return false;
        }
        int offsetCount = 0;
        List<double> offsets = new List<double>();
        // Offsets are read by channel slot (field index + 1), skipping digital and unused slots,
        // so their positions match the channel layout and not a packed list.
        for (int index = 0; index < offsetFields.Length && offsetCount < usedAnalogChNum && index < waveGraphicParameter.MeasurementParameter.ChNum; ++index)
        {
          switch (waveGraphicParameter.MeasurementParameter.Channels[index])
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              double offset;
              if (double.TryParse(offsetFields[index + 1], out offset))
              {
                offsets.Add(offset);
                ++offsetCount;
                continue;
              }
              P7Log.Print(P7LogTypes.Abnormal, (object) ("スクロール量にParseできない " + offsetFields[index + 1]));
              return false;
          }
        }
        string[] rangeFields = rangeLine.Split(',');
        if (((IEnumerable<string>) rangeFields).Count<string>() < waveGraphicParameter.MeasurementParameter.GetUsedAnalogChNum() + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("WAVE GRAPH RANGEが不足 " + rangeLine));
          return false;
        }
        int rangeCount = 0;
        List<int> rangeIndexes = new List<int>();
        for (int index = 0; index < rangeFields.Length && rangeCount < usedAnalogChNum && index < waveGraphicParameter.MeasurementParameter.ChNum; ++index)
        {
          switch (waveGraphicParameter.MeasurementParameter.Channels[index])
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              int result;
              if (int.TryParse(rangeFields[index + 1], out result))
              {
                // Range indexes must be 0 to 39, the size of the table built below.
                if (result >= 0)
                {
                  if (result < 40)
                  {
                    rangeIndexes.Add(result);
                    ++rangeCount;
                    continue;
                  }
                  P7Log.Print(P7LogTypes.Abnormal, (object) ("倍率インデックスが範囲外 " + rangeFields[index + 1]));
                  return false;
                }
                P7Log.Print(P7LogTypes.Abnormal, (object) ("倍率インデックスが範囲外 " + rangeFields[index + 1]));
                return false;
              }
              P7Log.Print(P7LogTypes.Abnormal, (object) ("倍率インデックスにParseできない " + rangeFields[index + 1]));
              return false;
          }
        }
        // Entry 0 is 0.0005, and each further entry multiplies the previous one by RateListItems,
        // cycling through that list. If the list were {2, 2.5, 2}, the table would run 0.0005,
        // 0.001, 0.0025, 0.005, and so on.
        decimal[] rangeTable = new decimal[40];
        rangeTable[0] = 0.0005m;
        for (int index = 1; index < rangeTable.Length; ++index)
          rangeTable[index] = rangeTable[index - 1] * WelvarexManager.Instance.RateListItems[(index - 1) % WelvarexManager.Instance.RateListItems.Count];
        List<WaveGraphItem> waveGraphitemDb = WelvarexManager.Instance.GetWaveGraphItemDB(productNo, MotorType.Basic);
        if (waveGraphitemDb == null)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("プロダクト番号からシリーズ特定が不可 " + productNo));
          return false;
        }
        int analogIndex = 0;
        yRangeInfoList = new List<WaveGraphicMeasurementGraphItem.AxisRangeInfo>();
        for (int index = 0; index < waveGraphicParameter.MeasurementParameter.ChNum && analogIndex < offsets.Count; ++index)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[index];
          if ((int) channel != WaveGraphicMeasurementParameter.DigitalSignal && (int) channel != (int) byte.MaxValue)
          {
            WaveGraphItem waveGraphItem = ((IEnumerable<WaveGraphItem>) waveGraphitemDb).Where<WaveGraphItem>((Func<WaveGraphItem, bool>) (a => a.Id == (int) channel)).FirstOrDefault<WaveGraphItem>();
            if (waveGraphItem == null)
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) $"測定項目が取得できない {channel}");
              return false;
            }
            // The selected range is split into five units, and the offset moves the window of
            // plus/minus 5 units. A range of 0.01 with offset 1 gives unit 0.002, maximum 0.008
            // and minimum -0.012.
            double unit = decimal.ToDouble(rangeTable[rangeIndexes[analogIndex]]) / 5.0;
            double maximum = (5.0 - offsets[analogIndex]) * unit;
            double minimum = (-5.0 - offsets[analogIndex]) * unit;
            yRangeInfoList.Add(new WaveGraphicMeasurementGraphItem.AxisRangeInfo(WgdFileIO.CheckRangeData(minimum, maximum, true), minimum, maximum));
            ++analogIndex;
          }
        }
      }
      if (colorLine != null)
      {
        string[] strArray = colorLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < usedAnalogChNum + usedChNum + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("色設定が不足 " + colorLine));
          return false;
        }
        // Converts each integer color into the "#RRGGBB" text form. Bit fields at offsets 0, 8 and
        // 16, each 8 bits wide, become red, green and blue, so ParseLineColor can read old and new
        // files alike. Field 0 (the header) is copied unchanged, and blank fields become empty
        // strings.
        string[] colorList = new string[strArray.Length];
        for (int index = 0; index < strArray.Length; ++index)
        {
          if (index == 0)
          {
            colorList[index] = strArray[index];
          }
          else if (string.IsNullOrWhiteSpace(strArray[index]))
          {
            colorList[index] = string.Empty;
          }
          else
          {
            int result;
            if (int.TryParse(strArray[index], out result))
            {
              long red = BitValueUtility.GetBitRangeValue((long) result, 0, 8);
              long green = BitValueUtility.GetBitRangeValue((long) result, 8, 8);
              long blue = BitValueUtility.GetBitRangeValue((long) result, 16, 8);
              colorList[index] = "#" + red.ToString("X2") + green.ToString("X2") + blue.ToString("X2");
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("色にParseできない " + strArray[index]));
              return false;
            }
          }
        }
        int dataCount = 0;
        for (int chNum = 0; chNum < waveGraphicParameter.MeasurementParameter.Channels.Length && dataCount < usedAnalogChNum; ++chNum)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[chNum];
          switch (channel)
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              if (WgdFileIO.ParseLineColor(colorList, dataCount, channel, waveGraphFileState.Color))
              {
                ++dataCount;
                continue;
              }
              return false;
          }
        }
        for (int digitalCh = 0; digitalCh < waveGraphicParameter.DigitalSignalPackageParameter.DataType.Length && dataCount < usedAnalogChNum + usedChNum; ++digitalCh)
        {
          byte channel = waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalCh];
          if ((int) channel != (int) byte.MaxValue)
          {
            if (!WgdFileIO.ParseLineColor(colorList, dataCount, (ushort) channel, waveGraphFileState.Color))
              return false;
            ++dataCount;
          }
        }
      }
      if (boldLine != null)
      {
        string[] strArray = boldLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < usedAnalogChNum + usedChNum + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定が不足 " + boldLine));
          return false;
        }
        int dataCount = 0;
        for (int chNum = 0; chNum < waveGraphicParameter.MeasurementParameter.Channels.Length && dataCount < usedAnalogChNum; ++chNum)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[chNum];
          switch (channel)
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              int result;
              if (int.TryParse(strArray[dataCount + 1], out result))
              {
                waveGraphFileState.BoldState.Add((ushort) (byte) channel, result > 0);
                ++dataCount;
                continue;
              }
              P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定値にParseできない " + strArray[dataCount + 1]));
              return false;
          }
        }
        for (int digitalCh = 0; digitalCh < waveGraphicParameter.DigitalSignalPackageParameter.DataType.Length && dataCount < usedAnalogChNum + usedChNum; ++digitalCh)
        {
          byte channel = waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalCh];
          if ((int) channel != (int) byte.MaxValue)
          {
            int result;
            if (int.TryParse(strArray[dataCount + 1], out result))
            {
              waveGraphFileState.BoldState.Add((ushort) channel, result > 0);
              ++dataCount;
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("太線設定値にParseできない " + strArray[dataCount + 1]));
              return false;
            }
          }
        }
      }
      if (dispLine != null)
      {
        string[] strArray = dispLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < usedAnalogChNum + usedChNum + 1)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("線の表示設定が不足 " + dispLine));
          return false;
        }
        int dataCount = 0;
        for (int chNum = 0; chNum < waveGraphicParameter.MeasurementParameter.Channels.Length && dataCount < usedAnalogChNum; ++chNum)
        {
          ushort channel = waveGraphicParameter.MeasurementParameter.Channels[chNum];
          switch (channel)
          {
            case WaveGraphicMeasurementParameter.DigitalSignal:
            case (ushort) byte.MaxValue:
              continue;
            default:
              int result;
              if (int.TryParse(strArray[dataCount + 1], out result))
              {
                // Any nonzero value marks the line as shown. Keys follow the same low-byte rule as
                // the bold flags.
                waveGraphFileState.ViewState.Add((ushort) (byte) channel, result != 0);
                ++dataCount;
                continue;
              }
              P7Log.Print(P7LogTypes.Abnormal, (object) ("線の表示にParseできない " + strArray[dataCount + 1]));
              return false;
          }
        }
        for (int digitalCh = 0; digitalCh < waveGraphicParameter.DigitalSignalPackageParameter.DataType.Length && dataCount < usedAnalogChNum + usedChNum; ++digitalCh)
        {
          byte channel = waveGraphicParameter.DigitalSignalPackageParameter.DataType[digitalCh];
          if ((int) channel != (int) byte.MaxValue)
          {
            int result;
            if (int.TryParse(strArray[dataCount + 1], out result))
            {
              waveGraphFileState.ViewState.Add((ushort) channel, result != 0);
              ++dataCount;
            }
            else
            {
              P7Log.Print(P7LogTypes.Abnormal, (object) ("線の表示にParseできない " + strArray[dataCount + 1]));
              return false;
            }
          }
        }
      }
      if (smoothingLine != null)
      {
        string[] strArray = smoothingLine.Split(',');
        if (((IEnumerable<string>) strArray).Count<string>() < 2)
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("スムージング値が不足 " + smoothingLine));
          return false;
        }
        int result;
        if (int.TryParse(strArray[1], out result))
          waveGraphFileState.Smoothing = result;
        else
        {
          P7Log.Print(P7LogTypes.Abnormal, (object) ("スムージング値にParseできない " + strArray[1]));
          return false;
        }
      }
      return true;
    }

    /// <summary>
    /// Parses the "#RRGGBB" entry at dataCount + 1 (field 0 is the header) and adds it under code.
    /// The entry must be exactly 7 characters starting with '#', so "#FF8000" gives (255, 128, 0).
    /// A repeated code makes Dictionary.Add throw.
    /// </summary>
    private static bool ParseLineColor(
      string[] colorList,
      int dataCount,
      ushort code,
      Dictionary<ushort, Color> colors)
    {
      if (colorList[dataCount + 1].Length != 7 || colorList[dataCount + 1].IndexOf("#") != 0)
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("色設定にParseできない " + colorList[dataCount + 1]));
        return false;
      }
      string redHex = colorList[dataCount + 1].Substring(1, 2);
      string greenHex = colorList[dataCount + 1].Substring(3, 2);
      string blueHex = colorList[dataCount + 1].Substring(5, 2);
      byte red;
      byte green;
      byte blue;
      if (!byte.TryParse(redHex, NumberStyles.HexNumber, (IFormatProvider) NumberFormatInfo.CurrentInfo, out red) || !byte.TryParse(greenHex, NumberStyles.HexNumber, (IFormatProvider) NumberFormatInfo.CurrentInfo, out green) || !byte.TryParse(blueHex, NumberStyles.HexNumber, (IFormatProvider) NumberFormatInfo.CurrentInfo, out blue))
      {
        P7Log.Print(P7LogTypes.Abnormal, (object) ("色設定にParseできない " + colorList[dataCount + 1]));
        return false;
      }
      colors.Add(code, Color.FromRgb(red, green, blue));
      return true;
    }

    /// <summary>
    /// Decides the auto-range flag. It is false when maximum is below minimum. For X that is the
    /// only test. For Y, one tenth of the span must also be a whole number: 0 to 30 passes (3), 0
    /// to 25 fails (2.5), and 0 to 1 fails (0.1).
    /// </summary>
    private static bool CheckRangeData(double min, double max, bool isYAxis)
    {
      if (max < min)
        return false;
      if (!isYAxis)
        return true;
      double step = Math.Abs(max - min) / 10.0;
      return step == (double) (int) step;
    }

    /// <summary>
    /// Replaces name and unit of each light parameter that has a matching motor-type entry. For
    /// ENUM inputs, the display text becomes the motor-type entry's SelectItems at the parameter's
    /// Value. ToDictionary throws if linearDb holds the same Id twice.
    /// </summary>
    private static void ConvertParameterDB(
      List<WaveGraphicData.LightParameter> db,
      List<MotorTypeParameter> linearDb)
    {
      Dictionary<int, MotorTypeParameter> dictionary = ((IEnumerable<MotorTypeParameter>) linearDb).ToDictionary<MotorTypeParameter, int>((Func<MotorTypeParameter, int>) (x => x.Id));
      foreach (WaveGraphicData.LightParameter lightParameter in db)
      {
        MotorTypeParameter motorTypeParameter;
        if (dictionary.TryGetValue(lightParameter.Id, out motorTypeParameter))
        {
          lightParameter.Name = motorTypeParameter.Name;
          lightParameter.Unit = motorTypeParameter.Unit;
          if (lightParameter.InputType == InputTypes.ENUM)
            lightParameter.DisplayValue = motorTypeParameter.SelectItems[lightParameter.Value];
        }
      }
    }
  }
}
