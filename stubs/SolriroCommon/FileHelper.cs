// Stand-in for SolriroCommon.Utilities.Helpers.FileHelper (the maker's library, not available
// here): the members Gantry calls. Serialized files are JSON through Newtonsoft.Json, which honours
// [DataContract]/[DataMember] and IsReference; the file holds the format version beside the data.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace SolriroCommon.Utilities.Helpers
{
    public static class FileHelper
    {
        /// <summary>
        /// File formats for Serialize and Deserialize.
        /// </summary>
        public enum SerializeFormat
        {
            Json,
        }

        private static JsonSerializerSettings Settings => new JsonSerializerSettings
        {
            Formatting = Formatting.Indented,
        };

        /// <summary>
        /// Writes obj to path with its format version and application version.
        /// </summary>
        /// <returns>true when the file was written</returns>
        public static bool Serialize(object obj, string path, SerializeFormat format, Version version, string appVersion, IList<Type> knownTypes)
        {
            try
            {
                var root = new JObject
                {
                    ["Version"] = version?.ToString(),
                    ["AppVersion"] = appVersion,
                    ["Data"] = JToken.FromObject(obj, JsonSerializer.Create(Settings)),
                };
                File.WriteAllText(path, root.ToString(Formatting.Indented));
                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Reads an object of type T written by Serialize.
        /// </summary>
        /// <returns>the object, or null when the file is missing, unreadable or of a newer format version</returns>
        public static object Deserialize<T>(string path, SerializeFormat format, Version version, string appVersion)
        {
            try
            {
                var root = JObject.Parse(File.ReadAllText(path));
                Version fileVersion;
                if (version != null && Version.TryParse((string)root["Version"], out fileVersion) && fileVersion > version)
                {
                    return null;
                }

                var data = root["Data"];
                return data == null ? null : (object)data.ToObject<T>(JsonSerializer.Create(Settings));
            }
            catch (Exception)
            {
                return null;
            }
        }

        /// <summary>
        /// Reads a text file: one row per line, each line split at separator.
        /// </summary>
        public static IList<IList<string>> ReadSeparatedFile(string path, char separator)
        {
            return File.ReadAllLines(path)
                .Select(line => (IList<string>)line.Split(separator).ToList())
                .ToList();
        }
    }
}
