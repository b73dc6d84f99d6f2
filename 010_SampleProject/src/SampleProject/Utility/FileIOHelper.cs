/*
 * Builds the text lines that make up a monitor file's header and footer blocks: a tool version
 * line, a system information line, per-drive firmware version blocks separated by a dashed line,
 * and the closing "CSV END" marker. It also copies a folder tree into a ZIP archive. The methods
 * only return string lists, so the caller chooses their order and writes them out. CPU version
 * strings pass through ConvertCpuVerStr, which turns them into hex pairs of at least two digits
 * before output.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using SampleProject.Model.Device;
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;

namespace SampleProject.Utility
{
    public static class FileIOHelper
    {
        /// <summary>
        /// Section delimiter, placed before system info, after each drive block and before the end
        /// marker.
        /// </summary>
        private const string WelvarexFileIOSeparatorLine = "#----------------------------------------------";
        private const string FileHeaderToolVersionMonFile = "ToolVersion";
        private const string FileHeaderCpuVer = "CPU VER";
        private const string FileHeaderCpuVerExt = "CPU VER EXT";
        /// <summary>
        /// End marker; the trailing commas pad it to four CSV fields.
        /// </summary>
        private const string FileHeaderCsvEnd2 = "CSV END,,,";

        #region Monitorファイルメタデータ情報生成

        /// <summary>
        /// アプリケーションバージョン情報文字列の生成
        /// </summary>
        /// <returns></returns>
        public static string CreateToolVersionInfo()
        {
            var asmName = Assembly.GetExecutingAssembly().GetName();

            // Produces "ToolVersion," followed by the four-part version of the executing assembly.
            return FileHeaderToolVersionMonFile + "," + asmName.Version.ToString();
        }

        /// <summary>
        /// システム情報リスト作成
        /// </summary>
        /// <returns></returns>
        public static List<string> CreateSystemInfoDataList(bool isNeedTopSeparatorLine = true)
        {
            var ct = new List<string>();
            var assInfo = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location);

            if (isNeedTopSeparatorLine)
            {
                ct.Add(WelvarexFileIOSeparatorLine);
            }

            ct.Add(string.Format("#{0}, {1}, {2},",
                assInfo.OriginalFilename,
                assInfo.FileVersion,
                File.GetLastWriteTime(Assembly.GetExecutingAssembly().Location)));

            return ct;
        }

        /// <summary>
        /// ドライブファームウェアバージョン情報リスト作成
        /// </summary>
        /// <param name="versionInfo">ドライブのバージョン情報オブジェクト</param>
        /// <returns>ドライブのバージョン情報のリスト(文字列)</returns>
        public static List<string> CreateAmpVersionInfo(IFirmwareVersionInfo versionInfo)
        {
            var ct = new List<string>();

            // Each CPU version string becomes a hex pair, so "3.10" gives 0x03 and 0x0A and the
            // line reads "CPU VER,0x03,0x0A,<cpu2 major>,<cpu2 minor>,,,".
            var cpu1Ver = ConvertCpuVerStr(versionInfo.CPU1Version);
            var cpu2Ver = ConvertCpuVerStr(versionInfo.CPU2Version);
            ct.Add("CPU VER," + cpu1Ver.Item1 + "," + cpu1Ver.Item2 + "," + cpu2Ver.Item1 + "," + cpu2Ver.Item2 + ",,,");

            // Devices that are neither A6 nor A7 get only the CPU VER line.
            if (versionInfo is A6FirmwareVersionInfo verInfoA6)
            {
                // A6オブジェクト時の処理
                var matchArray =
                    new string[,]
                    {
                        {verInfoA6.A6CPU1MainVer, verInfoA6.A6CPU1MainRev},
                        {verInfoA6.A6CPU1BootVer, verInfoA6.A6CPU1BootRev},
                        {verInfoA6.A6CPU2MainVer, verInfoA6.A6CPU2MainRev},
                        {verInfoA6.A6CPU2BootVer, verInfoA6.A6CPU2BootRev},
                        {verInfoA6.A6FPGAVer, verInfoA6.A6FPGARev1},
                        {verInfoA6.A6CPU1CommonVer, verInfoA6.A6CPU1CommonRev},
                        {verInfoA6.A6CPU2CommonVer, verInfoA6.A6CPU2CommonRev},
                        {verInfoA6.A6DiagVer, verInfoA6.A6DiagRec},
                        {verInfoA6.A6SafetyCPU1Ver, verInfoA6.A6SafetyCPU1Rev},
                        {verInfoA6.A6SafetyCPU2Ver, verInfoA6.A6SafetyCPU2Rev},
                        {verInfoA6.A6SafetyFPGAVer, verInfoA6.A6SafetyFPGARev},
                        {verInfoA6.A6SafetyCPUBootVer, verInfoA6.A6SafetyCPUBootRev},
                    };

                // Emits one "CPU VER EXT" line for each of the 12 A6 rows; the row's position is
                // written as its index, so reordering rows changes the indexes in the file.
                for (int i = 0; i < matchArray.GetLength(0); i++)
                {
                    string infoExt;
                    switch (i)
                    {
                        case 4:
                            // The FPGA row carries five extra revision fields; when its version or
                            // revision is empty it becomes seven commas, keeping the same field
                            // count as a filled row.
                            infoExt = (matchArray[i, 0] != string.Empty && matchArray[i, 1] != string.Empty) ?
                                  i + "," + matchArray[i, 0] + "," + matchArray[i, 1] + "," + verInfoA6.A6FPGARev2 + "," + verInfoA6.A6FPGARev3 + "," + verInfoA6.A6FPGARev4 + "," + verInfoA6.A6FPGARev5 + "," + verInfoA6.A6FPGARev6 : ",,,,,,,";
                            break;
                        default:
                            // A row with an empty version or revision is written as two commas,
                            // which leaves its index, version and revision fields blank but keeps
                            // the column positions.
                            infoExt = (matchArray[i, 0] != string.Empty && matchArray[i, 1] != string.Empty) ?
                                  i + "," + matchArray[i, 0] + "," + matchArray[i, 1] : ",,";
                            break;
                    }

                    ct.Add("CPU VER EXT," + infoExt + ",");
                }
            }
            else if (versionInfo is A7FirmwareVersionInfo verInfoA7)
            {
                // A7オブジェクト時の処理
                var matchArray =
                    new string[,]
                    {
                        {verInfoA7.A7CPU1MainVer, verInfoA7.A7CPU1MainRev},
                        {verInfoA7.A7CPU1Boot1Ver, verInfoA7.A7CPU1Boot1Rev},
                        {verInfoA7.A7CPU2MainVer, verInfoA7.A7CPU2MainRev},
                        {verInfoA7.A7CPU2Boot1Ver, verInfoA7.A7CPU2Boot1Rev},
                        {verInfoA7.A7FPGAVer, verInfoA7.A7FPGARev},
                        {verInfoA7.A7FB000Ver, verInfoA7.A7FB000Rev},
                        {verInfoA7.A7FB200Ver, verInfoA7.A7FB200Rev},
                        {verInfoA7.A7FB201Ver, verInfoA7.A7FB201Rev},
                        {verInfoA7.A7FB202Ver, verInfoA7.A7FB202Rev},
                        {verInfoA7.A7FB203Ver, verInfoA7.A7FB203Rev},
                        {verInfoA7.A7FB204Ver, verInfoA7.A7FB204Rev},
                        {verInfoA7.A7FB205Ver, verInfoA7.A7FB205Rev},
                        {verInfoA7.A7FB300Ver, verInfoA7.A7FB300Rev},
                        {verInfoA7.A7FB301Ver, verInfoA7.A7FB301Rev},
                        {verInfoA7.A7FB302Ver, verInfoA7.A7FB302Rev},
                        {verInfoA7.A7FB303Ver, verInfoA7.A7FB303Rev},
                        {verInfoA7.A7FB304Ver, verInfoA7.A7FB304Rev},
                        {verInfoA7.A7FB305Ver, verInfoA7.A7FB305Rev},
                        {verInfoA7.A7FB001Ver, verInfoA7.A7FB001Rev},
                        {verInfoA7.A7FB002Ver, verInfoA7.A7FB002Rev},
                        {verInfoA7.A7FB003Ver, verInfoA7.A7FB003Rev},
                        {verInfoA7.A7FB100Ver, verInfoA7.A7FB100Rev},
                        {verInfoA7.A7FB101Ver, verInfoA7.A7FB101Rev},
                        {verInfoA7.A7FB400Ver, verInfoA7.A7FB400Rev},
                        {verInfoA7.A7CPU1Boot2Ver, verInfoA7.A7CPU1Boot2Rev},
                        {verInfoA7.A7CPU2Boot2Ver, verInfoA7.A7CPU2Boot2Rev},
                    };

                // Same layout for the 26 A7 rows, with no extra fields on any row.
                for (int i = 0; i < matchArray.GetLength(0); ++i)
                {
                    var infoExt = matchArray[i, 0] != string.Empty && matchArray[i, 1] != string.Empty
                        ? string.Format("{0},{1},{2}", i, matchArray[i, 0], matchArray[i, 1])
                        :
                        ",,";

                    ct.Add("CPU VER EXT," + infoExt + ",");
                }
            }

            return ct;
        }

        /// <summary>
        /// 複数ドライブ分のBodeファームウェアバージョン情報の生成
        /// </summary>
        /// <param name="versionInfos">複数ドライブ分のバージョン情報のリスト</param>
        /// <returns>ドライブのバージョン情報のリスト(文字列)</returns>
        public static List<string> CreateMultiAmpVersionInfo(List<IFirmwareVersionInfo> versionInfos)
        {
            var retList = new List<string>();
            retList.Add(WelvarexFileIOSeparatorLine);

            // Each drive block is followed by a separator, so an empty list yields only the
            // leading separator.
            foreach (var verInfo in versionInfos)
            {
                retList.AddRange(CreateAmpVersionInfo(verInfo));
                retList.Add(WelvarexFileIOSeparatorLine);
            }

            return retList;
        }

        public static List<string> CreateEOF()
        {
            // Footer block: separator, then the end marker.
            return new List<string>() { WelvarexFileIOSeparatorLine, FileHeaderCsvEnd2 };
        }

        public static void AddFilesToZip(ZipArchive archive, string currentFolderPath, string baseFolderName)
        {
            // Files in the folder are added first, each named by baseFolderName plus its file
            // name; each subfolder then recurses with its name appended, and empty folders produce
            // no entry.
            foreach (string file in Directory.GetFiles(currentFolderPath))
            {
                string relativePath = Path.Combine(baseFolderName, Path.GetFileName(file));
                archive.CreateEntryFromFile(file, relativePath);
            }

            foreach (string directory in Directory.GetDirectories(currentFolderPath))
            {
                AddFilesToZip(archive, directory, Path.Combine(baseFolderName, Path.GetFileName(directory)));
            }
        }

        #endregion

        /// <summary>
        /// CPU Verの変換
        /// </summary>
        /// <returns>変換済みCPUVer</returns>
        private static Tuple<string, string> ConvertCpuVerStr(string versionStr)
        {
            // Defaults to ("0","0") for null or empty input.
            Tuple<string, string> cpuVer = new Tuple<string, string>("0", "0");
            if (!string.IsNullOrEmpty(versionStr))
            {
                // Splits at the first dot only: "12" becomes ("12","0"), "7." becomes ("7","0"),
                // and "1.2.3" leaves the minor part as "2.3".
                var index = versionStr.IndexOf(".");
                if (index < 0)
                {
                    cpuVer = new Tuple<string, string>(versionStr, "0");
                }
                else
                {
                    string majorPart = versionStr.Substring(0, index);
                    string minorPart = index + 1 < versionStr.Length ? versionStr.Substring(index + 1) : "0";

                    cpuVer = new Tuple<string, string>(majorPart, minorPart);
                }
            }

            long major, minor;
            // Parts that do not parse as long become 0, so "1.2.3" yields minor 0.
            major = long.TryParse(cpuVer.Item1, out major) ? major : 0;
            minor = long.TryParse(cpuVer.Item2, out minor) ? minor : 0;

            // X2 pads to at least two hex digits; larger values widen, so 300 becomes 0x12C.
            return new Tuple<string, string>(string.Format("0x{0:X2}", major), string.Format("0x{0:X2}", minor));
        }
    }
}
