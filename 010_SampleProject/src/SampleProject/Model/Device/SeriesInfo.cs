/*
 * Resolves servo amplifier product numbers to series records loaded from SQLite files, and answers
 * feature questions about a product number from those records. The first read of Instance creates
 * the singleton and scans the ValidDB subfolder for .db files. The first series row of each file
 * is stored in static dictionaries keyed by file name. Every lookup first tries an exact match in
 * the special-definition table filled by AddAmpDefine, then tests each loaded record's Regexp in
 * dictionary order, and the first hit wins. Most predicates wrap GetSeriesInfo or GetSeriesName
 * and return false when nothing matches, while GetSpeedCalcBits also reads the firmware CPU1
 * version.
 */
using SampleProject.Drivers;
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;
using SampleProject.Model.Entity.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.ViewModel.AmpConnect;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

/// <summary>
/// シリーズ情報取得クラス
/// </summary>
namespace SampleProject.Model.Device
{

    
    /// <summary>
    /// The lookup tables are static, so every instance and every LoadSeriesDBs call share and add
    /// to the same three dictionaries; loading the same folder twice makes Dictionary.Add throw
    /// ArgumentException on the repeated file names.
    /// </summary>
    public class SeriesInfo
    {
        /// <summary>
        /// モータのDBファイルにある取得対象のアンプシリーズ名
        /// </summary>
        public readonly static Dictionary<string, string> MotorProductNoToSeries = new Dictionary<string, string>()
        {
            //↓全てA7系
            {"^.{3}G.*$", "A7"},

            //↓全てA6系
             {"^.{3}F.*[^M]$", "A6"},

            //↓全てE7系
            {"^.{3}F.*M$", "E7"},

        };

        /// <summary>
        /// Subfolder under the base path that LoadSeriesDBs searches recursively for *.db files.
        /// </summary>
        private readonly string validFolderName = "ValidDB";

        /// <summary>
        /// Stays null until the first Instance read.
        /// </summary>
        private static SeriesInfo instance = null;
        public string A7BSpecialID { get; } = "4001";

        /// <summary>
        /// C7ファミリ名称
        /// </summary>
        public string FamilyNameC7 { get; } = "MINAS C7.*";

        /// <summary>
        /// E7ファミリ名称
        /// </summary>
        public string FamilyNameE7 { get; } = "MINAS E7.*";

        /// <summary>
        /// E7Sシリーズ名称
        /// </summary>
        public string SeriesNameE7S { get; } = "MINAS E7S";

        /// <summary>
        /// DBファイル名の一覧
        /// </summary>
        private static Dictionary<string, SeriesInfoEntity> seriesInfoEntities = new Dictionary<string, SeriesInfoEntity>();

        /// <summary>
        /// DBファイル名と場所の一覧
        /// </summary>
        private static Dictionary<string, string> seriesDBFilePath = new Dictionary<string, string>();

        /// <summary>
        /// アンプ品番の特別定義
        /// </summary>
        private static Dictionary<string, SeriesInfoEntity> speciallyDefinedAmp = new Dictionary<string, SeriesInfoEntity>();
        /// <summary>
        /// Private so that the only way to get an object is Instance, which also triggers the
        /// database load.
        /// </summary>
        private SeriesInfo()
        {

        }

        /// <summary>
        /// インスタンス
        /// </summary>
        public static SeriesInfo Instance
        {
            get
            {
                // The field is assigned before LoadSeriesDBs runs. If loading throws, for example
                // because the folder is missing, later reads return this same object with whatever
                // was loaded and do not retry.
                if (instance == null)
                {
                    instance = new SeriesInfo();
                    // シリーズ情報の取得対象のデータベースを読込ファイルしておく。
                    instance.LoadSeriesDBs(AppPath.Instance.DBFilePath);
                }
                return instance;
            }
        }

        /// <summary>
        /// Returns the live key collection of the static table, that is the .db file names without
        /// directories.
        /// </summary>
        public IEnumerable<string> GetAllDbNames()
        {
            return seriesInfoEntities.Keys;
        }



        /// <summary>
        /// 品番よりシリーズ名を取得
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>シリーズ名</returns>
        public string GetSeriesName(string productNo)
        {
            // Returning early keeps TrimEnd from being called on null.
            if (productNo == null)
            {
                return null;
            }

            // Trailing underscores are removed, so "ABC__" is looked up as "ABC". Only this method
            // trims; GetDBName, GetSeriesInfo and the flag predicates match the number as passed.
            productNo = productNo.TrimEnd('_');

            // 先に特別定義のアンプ品番に対して、シリーズ名を取得
            foreach (var def in speciallyDefinedAmp)
            {
                // Special definitions are exact, case-sensitive key matches and take priority over
                // every regex below.
                if (def.Key.Equals(productNo))
                {
                    return def.Value.SeriesName;
                }
            }

            // シリーズ情報を取得する
            foreach (var series in seriesInfoEntities)
            {
                // A pattern matches anywhere in the number unless it is anchored, and when several
                // patterns match, the first in the dictionary's enumeration order decides.
                if (Regex.IsMatch(productNo, series.Value.Regexp))
                {
                    return series.Value.SeriesName;
                }
            }

            // Null means neither a special definition nor any loaded pattern matched.
            return null;
        }

        /// <summary>
        /// 品番からDB名（ファイル名）を取得
        /// </summary>
        /// <param name="productNo"></param>
        /// <returns></returns>
        public string GetDBName(string productNo)
        {
            // 先に特別定義のアンプ品番に対して、シリーズ名を取得
            foreach (var def in speciallyDefinedAmp)
            {
                // This method has no null guard, so a null productNo passes the Equals test as
                // false and reaches Regex.IsMatch, which throws ArgumentNullException once any
                // database is loaded.
                if (def.Key.Equals(productNo))
                {
                    return def.Value.DBName;
                }
            }

            // シリーズ情報を取得する
            foreach (var series in seriesInfoEntities)
            {
                if (Regex.IsMatch(productNo, series.Value.Regexp))
                {
                    // DBName holds the file name set in LoadSeriesDBs, so this result can be
                    // passed straight to GetSeriesDBFilePath.
                    return series.Value.DBName;
                }
            }

            return null;
        }

        /// <summary>
        /// シリーズ情報取得
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>シリーズ情報</returns>
        public SeriesInfoEntity GetSeriesInfo(string productNo)
        {
            // 先に特別定義のアンプ品番に対して、シリーズ名を取得
            foreach (var def in speciallyDefinedAmp)
            {
                if (def.Key.Equals(productNo))
                {
                    // Returns the record that AddAmpDefine borrowed from a loaded series, so a
                    // specially defined number yields the same record as the series it was mapped
                    // to.
                    return def.Value;
                }
            }

            // シリーズ情報を取得する
            foreach (var series in seriesInfoEntities)
            {
                if (Regex.IsMatch(productNo, series.Value.Regexp))
                {
                    return series.Value;
                }
            }

            return null;
        }

        /// <summary>
        /// シリーズDBファイルのパス名を取得
        /// </summary>
        /// <param name="dbName"></param>
        /// <returns></returns>
        public string GetSeriesDBFilePath(string dbName)
        {
            // Null and unknown names both return an empty string rather than null.
            if (dbName == null)
            {
                return string.Empty;
            }

            if (seriesDBFilePath.ContainsKey(dbName))
            {
                return seriesDBFilePath[dbName];
            }
            else
            {
                return string.Empty;
            }
        }
        /// <summary>
        /// データベースのロード
        /// </summary>
        /// <param name="basePath"></param>
        public void LoadSeriesDBs(string basePath)
        {
            // フォルダ配下のファイルを取得 ----
            string[] dbFiles = Directory.GetFiles(Path.Combine(basePath,validFolderName), "*.db", SearchOption.AllDirectories);

            // ファイルの情報を取得する ----
            var db = new SQLiteWrapper();
            // Each .db file under the folder is read, and files that yield no series row are
            // skipped without error.
            foreach (var file in dbFiles)
            {
                // Only the first row returned for a file is used; any further rows are ignored.
                SeriesInfoEntity entity = db.GetSeriesInfo(file).FirstOrDefault();
                // The key is the bare file name, so two files with the same name in different
                // subfolders make the second Add throw ArgumentException.
                string fileName = Path.GetFileName(file);
                if (entity != null) { 
                    entity.DBName = fileName;
                    // Both tables receive the same key in the same step, so every loaded DB name
                    // also has a path entry.
                    seriesInfoEntities.Add(fileName, entity);

                    seriesDBFilePath.Add(fileName, file);
                }
            }
        }

        /// <summary>
        /// Maps an unrecognised product number to the series whose pattern matches a known number.
        /// If several series match, the first one stored stays, because the ContainsKey guard never
        /// replaces an existing mapping.
        /// </summary>
        public void AddAmpDefine(string seriesProductNo, string undefinedProductNo)
        {
            foreach (var series in seriesInfoEntities)
            {
                if (Regex.IsMatch(seriesProductNo, series.Value.Regexp))
                {
                    if (!speciallyDefinedAmp.ContainsKey(undefinedProductNo))
                    {
                        speciallyDefinedAmp.Add(undefinedProductNo, series.Value);
                    }
                }
            }
        }

        /// <summary>
        /// For a number registered through AddAmpDefine, returns the first product code from the
        /// product info list that matches the mapped series' pattern. Any other number comes back
        /// unchanged.
        /// </summary>
        public string GetProductNoOrDefault(string productNo)
        {
            foreach (var def in speciallyDefinedAmp)
            {
                if (def.Key.Equals(productNo))
                {
                    var amp_list = WelvarexManager.Instance.GetProductInfoDB();
                    // When no catalogue code matches the pattern, the null from ?. falls through
                    // to the original productNo.
                    return amp_list.Find(i => Regex.IsMatch(i.ProductCode, def.Value.Regexp))?.ProductCode ?? productNo;
                }
            }

            return productNo;
        }


        /// <summary>
        /// 品番が存在するか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>存在する時：true 存在しない時：false</returns>
        public bool IsSeriesExisit(string productNo)
        {
            // True for special definitions as well as for numbers matched by a loaded pattern.
            return GetSeriesInfo(productNo) != null;
        }

        /// <summary>
        ///  アンプがC7ファミリかどうか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>C7ファミリ:true そうでない:false</returns>
        public bool IsFamilyC7(string productNo)
        {
            string series = GetSeriesName(productNo);
            // The family pattern is unanchored, so "MINAS C7.*" also matches a name such as "MINAS
            // C7B" and any name containing "MINAS C7".
            return series != null && Regex.IsMatch(series, FamilyNameC7);
        }

        /// <summary>
        ///  アンプがE7ファミリかどうか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>E7ファミリ:true そうでない:false</returns>
        public bool IsFamilyE7(string productNo)
        {
            string series = GetSeriesName(productNo);
            return series != null && Regex.IsMatch(series, FamilyNameE7);
        }

        /// <summary>
        /// アンプがE7Sシリーズかどうか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>E7Sシリーズ:true そうでない:false</returns>
        public bool IsSeriesE7S(string productNo)
        {
            string series = GetSeriesName(productNo);
            // A plain substring test, so any series name that contains "MINAS E7S" counts, and an
            // unknown series gives false.
            return series?.Contains(SeriesNameE7S) ?? false;
        }

        /// <summary>
        /// アンプがA6シリーズかどうか（ネットワークタイプを除く）
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A6シリーズ:true そうでない:false</returns>
        public bool IsSeriesA6S(string productNo)
        {
            // Combines the DB's A6 flag with the network-type flag, so an A6 record flagged as
            // network type returns false.
            return IsA6(productNo) && !IsNetworkTypeServoAmp(productNo);
        }

        /// <summary>
        /// アンプがA6SEシリーズかどうか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A6SEシリーズ:true そうでない:false</returns>
        public bool IsSeriesA6Se(string productNo)
        {
            string series = GetSeriesName(productNo);
            // Substring test on the series name; an unknown product number gives false through the
            // null-coalescing operator.
            return series?.Contains("A6SE") ?? false;
        }

        /// <summary>
        /// アンプがA6BCシリーズかどうかの判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A6BCシリーズ:true そうでない:false</returns>
        public bool IsSeriesA6BC(string productNo)
        {
            string series = GetSeriesName(productNo);
            return series?.Contains("A6BC") ?? false;
        }

        /// <summary>
        /// アンプがA6のシリーズかどうか
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A6の時：true 未対応または未取得の時:false</returns>
        public bool IsA6(string productNo)
        {
            // An unmatched number is treated as not A6 rather than as an error.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.IsA6;
            }
        }

        /// <summary>
        /// アンプがA7シリーズかどうか判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A7の時：true 未対応または未取得の時:false</returns>
        public bool IsA7(string productNo)
        {
            // Same pattern as IsA6, reading the record's A7 flag instead.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.IsA7;
            }
        }

        /// <summary>
        /// アンプがA7Sシリーズかどうか判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>A7の時：true 未対応または未取得の時:false</returns>
        public bool IsSeriesA7S(string productNo)
        {
            // Same split as IsSeriesA6S: the A7 flag without the network-type flag.
            return IsA7(productNo) && !IsNetworkTypeServoAmp(productNo);
        }

        /// <summary>
        /// アンプがネットワークタイプかどうかの判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>ネットワークタイプ:true そうでない:false</returns>
        public bool IsNetworkTypeServoAmp(string productNo)
        {
            // Reads the network-type flag from the matched record and returns false for numbers
            // with no record.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.IsNetworkType;
            }
        }

        /// <summary>
        /// アンプがEtherCATタイプかどうかの判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>EtherCATタイプ:true そうでない:false</returns>
        public bool IsEtherCATTypeServoAmp(string productNo)
        {
            // EtherCAT support comes only from the record's IsECATType column.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.IsECATType;
            }
        }

        /// <summary>
        /// アンプがRTEXタイプかどうかの判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>RTEXタイプ:true そうでない:false</returns>
        public bool IsRTEXTypeServoAmp(string productNo)
        {
            // RTEX support comes only from the record's IsRTEXType column.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.IsRTEXType;
            }
        }

        /// <summary>
        /// アンプがアナログタイプかどうかの判別
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>アナログタイプ:true そうでない:false</returns>
        public bool IsAnalogTypeServoAmp(string productNo)
        {
            // Analog type is reported through the record's HasAnalogIn flag.
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                return false;
            }
            else
            {
                return seriesInfoEntity.HasAnalogIn;
            }
        }

        /// <summary>
        /// タイムスタンプ機能のサポート確認
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>true:サポート false:未対応</returns>
        public bool IsSupportTimestamp(string productNo)
        {
            SeriesInfoEntity seriesInfoEntity = GetSeriesInfo(productNo);
            if (seriesInfoEntity == null)
            {
                // seriesinfo.dbに未登録の場合、サポートしない。
                return false;
            }
            else
            {
                return seriesInfoEntity.HasTimestamp;
            }
        }

        /// <summary>
        /// アンプがフロントパネルを持っているかどうか判別
        /// </summary>
        /// <param name="productNo">品番</param>
        public bool HasFrontPanel(string productNo)
        {
            // E7系シリーズか
            bool isE7 = SeriesInfo.Instance.IsFamilyE7(productNo);
            // C7系シリーズか
            bool isC7 = SeriesInfo.Instance.IsFamilyC7(productNo);
            // A6系シリーズか
            bool isA6 = SeriesInfo.Instance.IsSeriesA6S(productNo);
            // A7系シリーズか
            bool isA7 = SeriesInfo.Instance.IsSeriesA7S(productNo);

            // True when any one of the four family or series tests matches. They are called
            // through Instance, which is the same singleton as this.
            return isE7 || isC7 || isA6 || isA7;
        }

        /// <summary>
        /// 2軸アンプか判定する
        /// PQ型番のアンプか判定する
        /// </summary>
        /// <param name="productNo">品番</param>
        /// <returns>2軸アンプ：true 2軸アンプでない : false</returns>
        public bool Is2AxisAmp(string productNo)
        {
            // 品番からシリーズ情報取得 シリーズ情報が取得できない場合はfalse
            if (GetSeriesInfo(productNo) == null)
            {
                // A number with no series record is not a 2-axis amplifier, and this guard also
                // stops Substring from running on such numbers.
                return false;
            }

            // アンプ品番の2文字目がPかQならば2軸アンプ
            string divStr = productNo.Substring(1, 1);
            // Tests only the second character; for example "xPyyy" gives "P" and returns true. A
            // matched number shorter than two characters would make Substring throw
            // ArgumentOutOfRangeException.
            if (divStr == "P" || divStr == "Q")
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// リニアモータ対応アンプかどうかの判別
        /// </summary>
        /// <param name="productNo">アンプ品番</param>
        /// <returns>リニアモータ対応アンプ:true それ以外:false</returns>
        public bool IsLinearAmp(string productNo)
        {
            // False when the number has no record; otherwise the record's linear-amplifier flag.
            var seriesInfoEntity = GetSeriesInfo(productNo);
            return seriesInfoEntity == null ? false : seriesInfoEntity.IsLinearAmp;
        }

        /// <summary>
        /// Reports the record's extended parameter read/write command flag, and false for unknown
        /// numbers.
        /// </summary>
        public bool IsParameterRWCommandEx(string productNo)
        {
            var seriesInfoEntity = GetSeriesInfo(productNo);
            return seriesInfoEntity == null ? false : seriesInfoEntity.IsParameterRWCommandEx;
        }

        /// <summary>
        /// この機能を対応しているアンプか
        /// </summary>
        /// <param name="productNo">アンプ品番</param>
        /// <returns>この機能を対応しているアンプ:true それ以外:false</returns>
        public bool IsFFTExtend(string productNo)
        {
            // Reports the record's IsFFTExtend flag, and false when no record matches.
            var seriesInfoEntity = GetSeriesInfo(productNo);
            return seriesInfoEntity == null ? false : seriesInfoEntity.IsFFTExtend;
        }

        /// <summary>
        /// アンプの品番から型式を取得する。
        /// </summary>
        /// <param name="productNo">アンプの品番</param>
        /// <returns>型式名</returns>
        public string GetAmpModeName(string productNo)
        {
            // The localized unknown-model text is returned for blank input and for numbers that
            // match none of the four checks.
            string modeName = Resources.ModelNameUnknown;

            if (string.IsNullOrWhiteSpace(productNo))
            {
                return modeName;
            }

            // The order decides overlaps: E7 is tested before C7 and A7 before A6, and the first
            // true check sets the name. The two family tests use series-name patterns, while the
            // A7 and A6 tests use record flags.
            if (Instance.IsFamilyE7(productNo))
            {
                modeName = "E7";
            }
            else if (Instance.IsFamilyC7(productNo))
            {
                modeName = "C7";
            }
            else if (Instance.IsA7(productNo))
            {
                modeName = "A7";
            }
            else if (Instance.IsA6(productNo))
            {
                modeName = "A6";
            }

            return modeName;
        }

        /// <summary>
        /// パラメータにObjectとGenericがあるかどうかの判断  
        /// </summary>
        /// <param name="servoAmp">パラメータを持っているサーボ</param>
        /// <returns>bool Generic/Objectパラメータがあるかどうか</returns>
        public bool HasObjectAndGeneric(ServoAmp servoAmp)
        {
            // Only the first child's SettingParameters are inspected, and the result is true only
            // when at least one OBJECT parameter and at least one GENERIC parameter are both
            // present.
            bool Have_Object = servoAmp.Childs[0].SettingParameters.Any(p => p.ParameterType == ParameterType.OBJECT);
            bool Have_Generic = servoAmp.Childs[0].SettingParameters.Any(p => p.ParameterType == ParameterType.GENERIC);
            return Have_Object && Have_Generic;
        }



        /// <summary>
        /// Maps a motor product number to a short series name through MotorProductNoToSeries. A
        /// fourth character of "G" gives "A7". A fourth character of "F" gives "E7" when the last
        /// character is "M" and "A6" otherwise. Both F patterns need at least five characters, so
        /// "abcF" matches nothing and returns an empty string.
        /// </summary>
        public string GetMotorOmissionSeriesName(string productNo)
        {
            if (string.IsNullOrEmpty(productNo))
            {
                return string.Empty;
            }

            // 品番がどの正規表現にも合致しない場合は空文字列になります
            return MotorProductNoToSeries
                .Where(x => Regex.IsMatch(productNo, x.Key))
                .Select(x => x.Value)
                .FirstOrDefault()
                ?.ToString() ?? string.Empty;
        }

        /// <summary>
        /// レコーダがサポートされているかを確認する。
        /// </summary>
        /// <param name="productNo">アンプ品番</param>
        /// <returns>サポートであったらtrue:再モ品番から取得できない時はfalse。</returns>
        public bool HasRecorder(string productNo)
        {
            // Unknown numbers report no recorder support.
            SeriesInfoEntity entity = this.GetSeriesInfo(productNo);

            if (entity == null)
            {
                return false;
            }

            return entity.HasRecorder;
        }

        /// <summary>
        /// テレメータ、データセットにて速度性能を64bitで取るかどうかの判定
        /// </summary>
        /// <param name="productNo"></param>
        /// <returns>64or32bit</returns>
        public int GetSpeedCalcBits(string productNo, IFirmwareVersionInfo versionInfo)
        {
            // The series name comes from GetSeriesName, so trailing underscores are ignored here,
            // and an unknown series falls back to 32 bits.
            string series = this.GetSeriesName(productNo);
            if (string.IsNullOrEmpty(series))
            {
                return 32;
            }

            // Substring tests, so names that contain these texts followed by further characters
            // also count.
            var isA7S = series.Contains("MINAS A7S");
            var isC7B = series.Contains("MINAS C7B");
            var isA7B = series.Contains("MINAS A7B");
            var isA7N = series.Contains("MINAS A7N");

            // A7S and C7B use 64 bits whatever the firmware. A7B and A7N need a CPU1 version of at
            // least 1.06, so "1.05(00.04)" gives 32 and "1.06(00.01)" gives 64. A null versionInfo
            // keeps them at 32.
            if (isA7S || isC7B)
            {
                return 64;
            }
            else if ((isA7B || isA7N) && versionInfo != null && this.IsVersionGreaterThanOrEqual(versionInfo.CPU1Version, "1.06"))
            {
                return 64;
            }

            return 32;
        }

        /// <summary>
        /// バージョン番号が指定されたバージョン以上かどうかを判定する
        /// </summary>
        /// <param name="version">現在のバージョン(例: "1.05(00.04)")</param>
        /// <param name="targetVersion">比較対象のバージョン(例: "1.06")</param>
        /// <returns>現在のバージョンが対象バージョン以上ならtrue</returns>
        public bool IsVersionGreaterThanOrEqual(string version, string targetVersion)
        {
            // A null or empty current version counts as older than any target.
            if (string.IsNullOrEmpty(version))
            {
                return false;
            }

            try
            {
                // "1.05(00.04)" から "1.05" の部分を抽出
                Match match = Regex.Match(version, @"^[\d\.]+");
                // Only the leading run of digits and dots is kept, so "1.05(00.04)" becomes
                // "1.05", and a version that starts with a letter fails here.
                if (!match.Success || string.IsNullOrEmpty(match.Value))
                {
                    return false;
                }

                // Version compares components as numbers, so "1.05" is 1.5 and equals "1.5", while
                // "1.10" (minor 10) is newer than "1.06" (minor 6). A single component such as "1"
                // or a trailing dot such as "1." throws and ends in the catch.
                Version currentVersion = new Version(match.Value);
                Version compareVersion = new Version(targetVersion);

                return currentVersion >= compareVersion;
            }
            catch
            {
                // Any parse failure, including a malformed targetVersion, is reported as not newer
                // rather than thrown.
                return false;
            }
        }

        /// <summary>
        /// Reports the record's IsBlockEditor flag, and false when the product number has no series
        /// record.
        /// </summary>
        public bool HasBlockEditor(string productNo)
        {
            SeriesInfoEntity entity = this.GetSeriesInfo(productNo);

            if (entity == null)
            {
                return false;
            }

            return entity.IsBlockEditor;
        }
    }
}
