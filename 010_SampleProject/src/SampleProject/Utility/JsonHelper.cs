/*
 * Serializes objects to JSON files and reads them back through Newtonsoft.Json. I/O, access, JSON,
 * path-format and argument errors become a false result or the type's default value instead of an
 * exception.
 */
using System;
using System.IO;
using Newtonsoft.Json;

namespace SampleProject.Utility
{
    /// <summary>
    /// オブジェクトとJSONファイルの読み書き
    /// </summary>
    public static class JsonHelper
    {
        /// <summary>オブジェクトをJSONファイルに書く（isIndented で字下げする）。書けなければ false</summary>
        public static bool JsonFileDumps<T>(T data, string filePath, bool isIndented)
        {
            try
            {
                // Formatting.Indented puts one member per line and Formatting.None writes
                // everything on one line. WriteAllText replaces any existing file at the path.
                File.WriteAllText(filePath, JsonConvert.SerializeObject(data, isIndented ? Formatting.Indented : Formatting.None));
                return true;
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is JsonException || ex is NotSupportedException || ex is ArgumentException)
            {
                // Exception types not named in the filter are not caught and still reach the
                // caller.
                return false;
            }
        }

        /// <summary>JSONファイルを読む。読めなければ既定値（null）</summary>
        public static T JsonFileLoads<T>(string filePath)
        {
            try
            {
                return JsonConvert.DeserializeObject<T>(File.ReadAllText(filePath));
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException || ex is JsonException || ex is NotSupportedException || ex is ArgumentException)
            {
                // For a value type T this is its zero value, not null, so a failed read looks the
                // same as a stored zero. A file holding only JSON null also yields the default.
                return default(T);
            }
        }
    }
}
