/*
 * Saves and loads setup data files. On save, MASFileData is flattened into a private FileContent
 * of plain values and written as indented JSON: parameters become ParameterContent rows, colors
 * become 32-bit numbers, and the wave and FFT lists are included. Loading reverses these steps.
 * Failures are not thrown to the caller; they come back as FileSaveResult or FileLoadResult
 * values, and the loaded data comes back through an out argument. A load checks the extension
 * first, then runs the optional series check on the stored amplifier number, and only then builds
 * MASFileData, taking the file name without its extension as FileName.
 */
using Newtonsoft.Json;
using OxyPlot;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;

namespace MotorAutoSetup.Model
{
    /// <summary>
    /// Reads and writes setup data files (.lms): MASFileData as JSON text.
    /// </summary>
    public static class MASFileIO
    {
        public const string Extension = ".lms";

        public enum FileSaveResult
        {
            Success,
            PathTooLong,
            AnotherError
        }

        public enum FileLoadResult
        {
            Success,
            NotSupportExtension,
            AccessDenied,
            DiffSeries,
            AnotherError
        }

        /// <summary>
        /// フォルダに FileName + .lms で保存する
        /// </summary>
        public static FileSaveResult SaveMASFile(string baseFolderPath, MASFileData fileData)
        {
            try
            {
                // Creates the folder and any missing parents, and does nothing if it already
                // exists. A file of the same name is overwritten.
                Directory.CreateDirectory(baseFolderPath);
                string path = Path.Combine(baseFolderPath, fileData.FileName + Extension);
                File.WriteAllText(path, JsonConvert.SerializeObject(ToFile(fileData), Formatting.Indented));
                return FileSaveResult.Success;
            }
            catch (PathTooLongException)
            {
                return FileSaveResult.PathTooLong;
            }
            catch (Exception)
            {
                return FileSaveResult.AnotherError;
            }
        }

        /// <summary>
        /// 保存ファイルを読み込む。シリーズ判定関数 (MotorAutoSetupManager.CheckDiffSeriesFunc) があれば、
        /// 違うシリーズのファイルは読まない。
        /// </summary>
        public static FileLoadResult LoadMASFile(string path, Func<string, bool> checkDiffSeries, out MASFileData fileData)
        {
            // Set first, so every failure path leaves the out argument null.
            fileData = null;
            // The comparison ignores case, so "setup.LMS" is accepted and "setup.json" is refused
            // without opening the file.
            if (!string.Equals(Path.GetExtension(path), Extension, StringComparison.OrdinalIgnoreCase))
            {
                return FileLoadResult.NotSupportExtension;
            }
            try
            {
                // JSON members absent from the file keep FileContent's defaults. The parameter and
                // convertible lists start empty, while the wave lists and the setup list start
                // null and are replaced in FromFile.
                var file = JsonConvert.DeserializeObject<FileContent>(File.ReadAllText(path));
                // The series check runs only when both a check function and amplifier data are
                // present, so a file without AmpData is accepted. A false return from the function
                // means a different series.
                if (checkDiffSeries != null && file.AmpData != null && !checkDiffSeries(file.AmpData.AmpNum))
                {
                    return FileLoadResult.DiffSeries;
                }
                fileData = FromFile(file);
                fileData.FileName = Path.GetFileNameWithoutExtension(path);
                return FileLoadResult.Success;
            }
            catch (UnauthorizedAccessException)
            {
                // Access denial while reading maps to AccessDenied.
                return FileLoadResult.AccessDenied;
            }
            catch (Exception)
            {
                // A missing file, invalid JSON or a failure while rebuilding in FromFile all map
                // to AnotherError.
                return FileLoadResult.AnotherError;
            }
        }

        /// <summary>
        /// Each parameter becomes one row with its definition and both values, and Select records
        /// whether it was a selection input. Convertibles keeps only the parameters that have a
        /// convertible form, looked up by assort and number.
        /// </summary>
        private static FileContent ToFile(MASFileData data)
        {
            var wave = data.WaveGraphics;
            return new FileContent
            {
                TimeStamp = data.TimeStamp,
                AmpData = data.AmpData,
                Parameters = data.Parameters.GetAllParameter().Select(p => new ParameterContent
                {
                    Assort = p.Assort, No = p.No, Name = p.Name, Unit = p.Unit,
                    Select = p.InputType == ParameterInputType.SelectInput, Items = p.SelectionItems.ToArray(),
                    Max = p.Max, Min = p.Min, IncreaseValue = p.IncreaseValue, DecimalPlaces = p.DecimalPlaces,
                    Attribute = p.Attribute, SettingValue = p.SettingValue, DisplayValue = p.DisplayValue
                }).ToList(),
                Convertibles = data.Parameters.GetAllParameter().Select(p => data.Parameters.GetConvertibleParameter(p.Assort, p.No))
                    .Where(c => c != null).ToList(),
                RealColor = wave.RealColor.ToUint(),
                CommandColor = wave.CommandColor.ToUint(),
                SamplingCycle = wave.SamplingCycle,
                SamplingTime = wave.SamplingTime,
                Overshoot = wave.OvershootValue,
                Measurement = wave.MeasurementDataList,
                Gain = wave.GainList,
                Phase = wave.PhaseList,
                LinearAutoSetupParameter = data.LinearAutoSetupParameter
            };
        }

        /// <summary>
        /// Rebuilds each parameter through the ParametersConfig constructor, with Select mapped
        /// back to Combo. A parameter with a matching convertible entry is registered as
        /// convertible; the others are registered plainly.
        /// </summary>
        private static MASFileData FromFile(FileContent file)
        {
            var data = new MASFileData { TimeStamp = file.TimeStamp, AmpData = file.AmpData };
            foreach (var p in file.Parameters)
            {
                var config = new ParametersConfig(p.Assort, p.No, p.Name, p.Select ? ParametersConfig.InputTypes.Combo : ParametersConfig.InputTypes.None,
                    p.Unit, p.SettingValue, p.Max, p.Min, p.Items, p.IncreaseValue, p.DecimalPlaces, p.Attribute);
                // Set after construction because the constructor makes every value equal to
                // SettingValue. Without this step, a display value edited before saving would be
                // lost.
                config.DisplayValue = p.DisplayValue;
                // A linear search for each parameter; if entries repeat, the first match wins.
                var convertible = file.Convertibles.FirstOrDefault(c => c.Assort == p.Assort && c.No == p.No);
                if (convertible == null)
                {
                    data.Parameters.SetParameters(config);
                }
                else
                {
                    data.Parameters.SetConvertibleParameter(config, convertible.PartsList, convertible.Type);
                }
            }
            // Pr9.00 decides how convertible parameters are shown. It is applied only after every
            // parameter is registered, and skipped when the file has no Pr9.00.
            var motorType = data.Parameters.GetParameter(9, 0);
            if (motorType != null)
            {
                data.Parameters.ChangeShowTypeForConvertibleParameters(motorType);
            }
            // Null wave lists become empty lists, so later code can clear and enumerate them.
            data.WaveGraphics = new WaveGraphics
            {
                RealColor = OxyColor.FromUInt32(file.RealColor),
                CommandColor = OxyColor.FromUInt32(file.CommandColor),
                SamplingCycle = file.SamplingCycle,
                SamplingTime = file.SamplingTime,
                OvershootValue = file.Overshoot,
                MeasurementDataList = file.Measurement ?? new List<MeasurementData>(),
                GainList = file.Gain ?? new List<CurrentGraphPoint>(),
                PhaseList = file.Phase ?? new List<CurrentGraphPoint>()
            };
            data.LinearAutoSetupParameter = file.LinearAutoSetupParameter ?? new List<LinearAutoSetupParameter>();
            return data;
        }

        /// <summary>
        /// The private JSON shape of the file. Its property names are the JSON keys, so renaming
        /// one means files saved before no longer fill that value.
        /// </summary>
        private class FileContent
        {
            public DateTime? TimeStamp { get; set; }
            public AmpData AmpData { get; set; }
            public List<ParameterContent> Parameters { get; set; } = new List<ParameterContent>();
            public List<ConvertibleParameter> Convertibles { get; set; } = new List<ConvertibleParameter>();
            public uint RealColor { get; set; }
            public uint CommandColor { get; set; }
            public double SamplingCycle { get; set; }
            public short SamplingTime { get; set; }
            public string Overshoot { get; set; }
            public List<MeasurementData> Measurement { get; set; }
            public List<CurrentGraphPoint> Gain { get; set; }
            public List<CurrentGraphPoint> Phase { get; set; }
            public List<LinearAutoSetupParameter> LinearAutoSetupParameter { get; set; }
        }

        /// <summary>
        /// One saved parameter row: the definition, selection items, range, step and decimal
        /// places, plus the amplifier value and the displayed value.
        /// </summary>
        private class ParameterContent
        {
            public int Assort { get; set; }
            public int No { get; set; }
            public string Name { get; set; }
            public string Unit { get; set; }
            public bool Select { get; set; }
            public string[] Items { get; set; }
            public long Max { get; set; }
            public long Min { get; set; }
            public double IncreaseValue { get; set; }
            public int DecimalPlaces { get; set; }
            public long Attribute { get; set; }
            public long SettingValue { get; set; }
            public long DisplayValue { get; set; }
        }
    }
}
