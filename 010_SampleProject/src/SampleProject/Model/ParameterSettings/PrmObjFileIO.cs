/*
 * Writes and reads amplifier parameters as line-based CSV files, with parameter and object entries
 * kept in separate files. Saving writes, for each marked amplifier, three header lines followed by
 * one PARAMETER line per saveable parameter of the matching kind. It stops at the first file that
 * fails to write. Loading checks the extension, reads every line, and collects the product number,
 * the date text and the parameter entries. It then requires a product number and at least one
 * entry. Each entry becomes a copy of the product's database definition when one has that ID, and
 * otherwise an undefined parameter. The public loaders then filter the list or compare the product
 * number.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.Managers;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.ParameterSettings;

namespace SampleProject.Model.ParameterSettings
{
    /// <summary>
    /// パラメータファイル（.prm7）とオブジェクトファイル（.obj7）の読み書き。
    /// 1行1項目のCSV：PRODUCT,品番／SERIAL,シリアル番号／DATE,保存日時／PARAMETER,分類,番号,値,名前
    /// （PARAMETER の行は周波数特性などの測定ファイルにも同じ形で書く）。
    /// </summary>
    public static class PrmObjFileIO
    {
        public const string ParameterFileExtension = ".prm7";
        public const string ObjectFileExtension = ".obj7";

        private const string HeaderProduct = "PRODUCT";
        private const string HeaderSerial = "SERIAL";
        private const string HeaderDate = "DATE";
        private const string HeaderParameter = "PARAMETER";

        /// <summary>パラメータの行を作る</summary>
        public static void CreateSaveParameterList(IEnumerable<WaveGraphicData.LightParameter> parameters, out List<string> lines)
        {
            // These are the same PARAMETER lines as in the save files, but without header lines.
            lines = parameters.Select(p => ParameterLine(p.Assrotment, p.No, p.Value, p.Name)).ToList();
        }

        /// <summary>
        /// 保存対象のアンプのパラメータを、フォルダの「ファイル名＋拡張子」に書く（isObjectFile ならオブジェクト）。
        /// 失敗したときは例外と、そのファイルのパスを返す。
        /// </summary>
        public static bool SaveParameterDataFile(IEnumerable<SaveParameterDataDialogVm.SaveParameterData> items, string directory, bool isObjectFile, DateTime date, out Exception exception, out string ngFilePath)
        {
            exception = null;
            ngFilePath = string.Empty;
            // Items that are not save targets or have no amplifier are skipped. If no item
            // qualifies, nothing is written and the result is true.
            foreach (var item in items.Where(i => i.IsSaveTarget && i.Amp != null))
            {
                var path = Path.Combine(directory ?? string.Empty, item.FileName + (isObjectFile ? ObjectFileExtension : ParameterFileExtension));
                // The first child motor's setting parameters are used when present. The
                // amplifier's own list is used only when there is no child or its list is null.
                var parameters = item.Amp.Childs.FirstOrDefault()?.SettingParameters ?? item.Amp.Parameters;
                // Load stores the DATE text as is in detail and does not parse it.
                var lines = new List<string>
                {
                    HeaderProduct + "," + item.Amp.ProductNo,
                    HeaderSerial + "," + item.Amp.SerialNo,
                    HeaderDate + "," + date.ToString("yyyy/MM/dd HH:mm:ss", CultureInfo.InvariantCulture),
                };
                // An object file holds only OBJECT parameters, and a parameter file holds only
                // user and system ones. Unused parameters are left out of both.
                lines.AddRange(parameters
                    .Where(p => (p.ParameterType == ParameterType.OBJECT) == isObjectFile && p.IsEnableSave)
                    .Select(p => ParameterLine(p.Assrotment, p.No, p.Value, p.Name)));
                try
                {
                    // An existing file is overwritten. Files already written for earlier items
                    // stay in place if a later write fails.
                    File.WriteAllLines(path, lines);
                }
                catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is NotSupportedException || ex is ArgumentException)
                {
                    // Only these four exception types become a false result. Any other exception
                    // propagates.
                    exception = ex;
                    ngFilePath = path;
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// パラメータファイルを読む（isUserParameterOnly ならユーザーパラメータだけ、isExcludeManufacturerUse ならメーカー使用のパラメータを除く）
        /// </summary>
        public static FileLoadResult LoadParameterFile(string path, out List<Parameter> parameters, out string productNo, out string detail, bool isUserParameterOnly, bool isExcludeManufacturerUse)
        {
            var result = Load(path, ParameterFileExtension, out parameters, out productNo, out detail);
            if (result == FileLoadResult.Success)
            {
                // Filtering happens only on success. ParameterType comes from the definition's
                // ObjectCode, or from the assortment for undefined entries.
                parameters = parameters
                    .Where(p => !isUserParameterOnly || p.ParameterType == ParameterType.USER)
                    .Where(p => !isExcludeManufacturerUse || !p.CheckManufacturerUse())
                    .ToList();
            }

            return result;
        }

        /// <summary>オブジェクトファイルを読む（ファイルの品番が違えば NonProductNoError）</summary>
        public static FileLoadResult LoadObjectFile(string path, out List<Parameter> parameters, out string productNo, out string detail, string targetProductNo)
        {
            var result = Load(path, ObjectFileExtension, out parameters, out productNo, out detail);
            // The check is skipped when targetProductNo is empty. On a mismatch the out values are
            // still filled.
            if (result == FileLoadResult.Success && !string.IsNullOrEmpty(targetProductNo) && productNo != targetProductNo)
            {
                return FileLoadResult.NonProductNoError;
            }

            return result;
        }

        private static string ParameterLine(int assortment, int no, long value, string name)
        {
            // Commas in the name become spaces, because Load splits on ',' and reads the name from
            // the fifth field. For example, assortment 3, number 12, value -5 and name "A,B" give
            // "PARAMETER,3,12,-5,A B". An empty name is written as "-".
            return string.Join(",", HeaderParameter, assortment, no, value, string.IsNullOrEmpty(name) ? "-" : name.Replace(",", " "));
        }

        private static FileLoadResult Load(string path, string extension, out List<Parameter> parameters, out string productNo, out string detail)
        {
            parameters = new List<Parameter>();
            productNo = string.Empty;
            detail = string.Empty;
            // The extension is compared case-insensitively, so ".PRM7" is accepted. Nothing is
            // read when it does not match.
            if (!string.Equals(Path.GetExtension(path), extension, StringComparison.OrdinalIgnoreCase))
            {
                return FileLoadResult.NotSupportExtension;
            }

            string[] lines;
            try
            {
                // A missing file raises FileNotFoundException, which is an IOException, and so
                // gives AnotherError. Other exception types propagate.
                lines = File.ReadAllLines(path);
            }
            catch (UnauthorizedAccessException)
            {
                return FileLoadResult.AcessDeniedError;
            }
            catch (IOException)
            {
                return FileLoadResult.AnotherError;
            }

            var settings = new List<ParameterSetting>();
            var names = new Dictionary<int, string>();
            // Fields are split on every comma with no quoting. SERIAL lines, unknown first fields
            // and lines with too few fields are ignored.
            foreach (var fields in lines.Select(l => l.Split(',')))
            {
                switch (fields[0])
                {
                    // When PRODUCT appears more than once, the last one wins.
                    case HeaderProduct when fields.Length > 1:
                        productNo = fields[1];
                        break;
                    case HeaderDate when fields.Length > 1:
                        detail = fields[1];
                        break;
                    // A line whose numbers do not parse is skipped silently. Fields after the
                    // fifth are ignored.
                    case HeaderParameter when fields.Length >= 5 && int.TryParse(fields[1], out var assortment) && int.TryParse(fields[2], out var no) && long.TryParse(fields[3], out var value):
                        // For example, assortment 3 and number 12 give ID 3012000.
                        var id = Parameter.GetId(assortment, no);
                        settings.Add(new ParameterSetting { Id = id, Value = value });
                        // A repeated ID adds a second setting, but the name comes from the last
                        // line with that ID. The duplicate becomes two parameters.
                        names[id] = fields[4];
                        break;
                }
            }

            // The product number is checked first, so a file with neither a product nor entries
            // reports NonProductNoError.
            if (string.IsNullOrEmpty(productNo))
            {
                return FileLoadResult.NonProductNoError;
            }

            if (settings.Count == 0)
            {
                return FileLoadResult.DataBlankError;
            }

            // 品番の定義があればその定義に値を入れ、なければファイルの名前で定義のないパラメータとする
            var definitions = PanatermManager.Instance.GetParameterDB(productNo) ?? new List<Parameter>();
            foreach (var setting in settings)
            {
                var definition = definitions.FirstOrDefault(d => d.Id == setting.Id);
                // A definition is copied, so the database list is not changed. An undefined entry
                // takes the name from the file in place of the manufacturer-use text.
                var parameter = definition != null ? new Parameter(definition, false, false) : new Parameter(setting) { Name = names[setting.Id] };
                // A defined parameter keeps the database FactoryDefaultValue, and only Value takes
                // the file's value.
                parameter.Value = setting.Value;
                parameters.Add(parameter);
            }

            return FileLoadResult.Success;
        }
    }
}
