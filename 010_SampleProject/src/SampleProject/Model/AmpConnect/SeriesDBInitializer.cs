/*
 * Copies the series-information DB files bundled in the "DataBase/SeriesInfo" folder beside the
 * executing assembly into a "DB" folder under the app data path. That folder holds a ValidDB part
 * and an InvalidDB part. IsNeedInitialize asks for a refresh when the DB folder is missing or the
 * stored LastVersion differs from the assembly's informational version. Initialize refreshes the
 * files and then stores the current version, so a later IsNeedInitialize returns false until the
 * version changes. Any file names under InvalidDB are never copied into ValidDB.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using SampleProject.Model.Logs;

namespace SampleProject.Model.AmpConnect
{
    /// <summary>機種情報DBの初期化を行うクラス</summary>
    public static class SeriesDBInitializer
    {
        /// <summary>初期化が必要かどうか確認する</summary>
        /// <returns>必要な場合はtrue、そうでなければfalseを返す</returns>
        public static bool IsNeedInitialize()
        {
            // With no DB folder nothing has been copied yet, so the version check is skipped.
            if (!Directory.Exists(Path.Combine(AppPath.Instance.AppDataBasePath, "DB")))
            {
                return true;
            }

            var lastVersion = Assembly.GetExecutingAssembly()
                                      .GetCustomAttribute<AssemblyInformationalVersionAttribute>()
                                      .InformationalVersion;

            // This is a plain string inequality, so any change triggers a refresh, an older
            // version as well as a newer one.
            return AppSettings.Instance.LastVersion != lastVersion;
        }

        /// <summary>DBの初期化を行う</summary>
        public static void Initialize()
        {
            if (!Directory.Exists(Path.Combine(AppPath.Instance.AppDataBasePath, "DB")))
            {
                // The ValidDB and InvalidDB subfolders are created only together with DB itself.
                // The two update methods list both subfolders.
                Directory.CreateDirectory(Path.Combine(AppPath.Instance.AppDataBasePath, "DB"));
                Directory.CreateDirectory(Path.Combine(AppPath.Instance.AppDataBasePath, "DB", "ValidDB"));
                Directory.CreateDirectory(Path.Combine(AppPath.Instance.AppDataBasePath, "DB", "InvalidDB"));
            }

            try
            {
                // Refreshes the InvalidDB files first, then ValidDB. The ValidDB step reads the
                // InvalidDB folder listing to decide what to skip.
                UpdateInvalidSeriesDB();
                UpdateValidSeriesDB();
            }
            catch (Exception e)
            {
                // The failure is only logged. Execution continues, so the new version is still
                // saved, and IsNeedInitialize will not ask again for this version even if copying
                // stopped part way.
                P7Log.Print(P7LogTypes.Exception, "DB展開エラー " + e.Message, 1);
            }

            var newVersion = Assembly.GetExecutingAssembly()
                                     .GetCustomAttribute<AssemblyInformationalVersionAttribute>().InformationalVersion;

            // Storing the version and calling Save are what make IsNeedInitialize return false on
            // the next start.
            AppSettings.Instance.LastVersion = newVersion;
            AppSettings.Instance.Save();
        }

        private static void UpdateInvalidSeriesDB()
        {
            var seriesDBPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location)
                , "DataBase", "SeriesInfo");
            var appDBPath = Path.Combine(AppPath.Instance.AppDataBasePath, "DB", "InvalidDB");

            var seriesDBFiles = Directory.GetFiles(seriesDBPath).Select(path => Path.GetFileName(path));
            var appDBFiles = Directory.GetFiles(appDBPath).Select(path => Path.GetFileName(path));

            // Only names present in both folders are refreshed, compared case-sensitively by file
            // name. For bundled {A,B,C} and InvalidDB {B,D}, only B is overwritten, and D is left
            // as it is.
            foreach (var name in seriesDBFiles.Intersect(appDBFiles))
            {
                // The final argument true overwrites the existing copy with the bundled file.
                File.Copy(Path.Combine(seriesDBPath, name), Path.Combine(appDBPath, name), true);
            }
        }


        private static void UpdateValidSeriesDB()
        {
            var seriesDBPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "DataBase", "SeriesInfo");
            var appSeriesPath = Path.Combine(AppPath.Instance.AppDataBasePath, "DB", "ValidDB");
            var appDBPath = Path.Combine(AppPath.Instance.AppDataBasePath, "DB", "InvalidDB");

            var validSeriesDBFiles = Directory.GetFiles(seriesDBPath).Select(path => Path.GetFileName(path));
            var invalidSeriesDBFiles = Directory.GetFiles(appDBPath).Select(path => Path.GetFileName(path));

            // Every bundled file not listed in InvalidDB goes to ValidDB. For bundled {A,B,C} and
            // InvalidDB {B}, A and C are copied and replace any existing copies.
            foreach (var name in validSeriesDBFiles.Except(invalidSeriesDBFiles))
            {
                File.Copy(Path.Combine(seriesDBPath, name), Path.Combine(appSeriesPath, name), true);
            }
        }
    }
}
