// Stand-in for ConetCommon's FileHelper (the maker's library is not available): opens a document
// with the desktop's viewer, reads separated text files and saves/loads objects as XML through
// DataContractSerializer with the caller's known types.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Runtime.Serialization;
using System.Text;
using System.Xml;

namespace ConetCommon.Utilities.Helpers
{
    public static partial class FileHelper
    {
        /// <summary>Result of Deserialize.</summary>
        public enum DeserializeErrors
        {
            Successed,
            FileNotFound,
            Failed,
        }

        /// <summary>Opens a PDF file with the program the desktop associates with it.</summary>
        public static bool OpenPdf(string path)
        {
            if (!File.Exists(path)) return false;
            try
            {
                Process.Start(new ProcessStartInfo(Path.GetFullPath(path)) { UseShellExecute = true });
                return true;
            }
            catch (Exception ex)
            {
                Console.Write(ex.Message);
                return false;
            }
        }

        /// <summary>Reads a text file and splits each line at the separator.</summary>
        public static IList<IList<string>> ReadSeparatedFile(string path, char separator)
        {
            var rows = new List<IList<string>>();
            foreach (var line in File.ReadAllLines(path, Encoding.Default))
            {
                rows.Add(line.Split(separator));
            }
            return rows;
        }

        /// <summary>Writes the object to the file as XML.</summary>
        public static bool Serialize<T>(T obj, List<Type> knownTypes, string filePath)
        {
            try
            {
                var serializer = new DataContractSerializer(typeof(T), knownTypes);
                using (var writer = XmlWriter.Create(filePath, new XmlWriterSettings { Indent = true }))
                {
                    serializer.WriteObject(writer, obj);
                }
                return true;
            }
            catch (Exception ex)
            {
                Console.Write(ex.Message);
                return false;
            }
        }

        /// <summary>Reads an object written by Serialize into content.</summary>
        public static DeserializeErrors Deserialize<T>(string filePath, ref object content, List<Type> knownTypes)
        {
            if (!File.Exists(filePath)) return DeserializeErrors.FileNotFound;
            try
            {
                var serializer = new DataContractSerializer(typeof(T), knownTypes);
                using (var reader = XmlReader.Create(filePath))
                {
                    content = serializer.ReadObject(reader);
                }
                return DeserializeErrors.Successed;
            }
            catch (Exception ex)
            {
                Console.Write(ex.Message);
                return DeserializeErrors.Failed;
            }
        }
    }
}
