/*
 * Reads and caches firmware version and revision strings from an A6 drive. Initialize creates one
 * dictionary entry per GetVersionAndRevisionSelectMain value. Each entry pairs a version string
 * with a revision list of one empty string, or six for FPGA, and the A6... properties read fixed
 * indexes of those lists. Update first reads the CPU1 version and revision and the CPU2 version
 * with dedicated commands. Then, for each kind, it sends ComGetVersionAndRevision with mode 0 for
 * the version and modes 1 to n for its n revisions. ReadServoAmpVersionInfo fills the same
 * dictionary from a ServoAmpVersionInfo instead. Any failure logs and stops, keeping the values
 * already stored.
 */
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Logs;
using SampleProject.Model.ProjectFile;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.DeviceInformation.FirmwareVersionInfo
{
    public class A6FirmwareVersionInfo : IFirmwareVersionInfo
    {
        /// <summary>
        /// 通信インスタンスを取得する関数
        /// </summary>
        private readonly Func<ICom> getCom;

        /// <summary>
        /// ファームウェアバージョン情報
        /// </summary>
        private Dictionary<GetVersionAndRevisionSelectMain, Tuple<string,List<string>>> versions = new Dictionary<GetVersionAndRevisionSelectMain, Tuple<string, List<string>>>();

        /// <summary>
        /// CPU1ソフトウェアバージョン情報
        /// </summary>
        public string CPU1Version { get; private set; } = string.Empty;

        /// <summary>
        /// CPU2ソフトウェアバージョン情報
        /// </summary>
        public string CPU2Version { get; private set; } = string.Empty;

        /// <summary>
        /// CPU1ソフトウェアリビジョン情報
        /// </summary>
        public string CPU1Revision { get; private set; } = string.Empty;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="getComFunc"></param>
        public A6FirmwareVersionInfo(Func<ICom> getComFunc)
        {
            // The getter is called again by each private read method, so every request asks it for
            // a connection.
            this.getCom = getComFunc;

            // Initialize replaces the empty dictionary from the field initializer. Without it,
            // every A6... property would throw KeyNotFoundException.
            this.Initialize();
        }

        /// <summary>
        /// CPU1メインバージョン
        /// </summary>
        public string A6CPU1MainVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Main].Item1; } }
        /// <summary>
        /// CPU1メインリビジョン
        /// </summary>
        public string A6CPU1MainRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Main].Item2[0]; } }
        /// <summary>
        /// CPU1ブートバージョン
        /// </summary>
        public string A6CPU1BootVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Boot].Item1; } }
        /// <summary>
        /// CPU1ブートリビジョン
        /// </summary>
        public string A6CPU1BootRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Boot].Item2[0]; } }
        /// <summary>
        /// CPU2メインバージョン
        /// </summary>
        public string A6CPU2MainVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Main].Item1; } }
        /// <summary>
        /// CPU2メインリビジョン
        /// </summary>
        public string A6CPU2MainRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Main].Item2[0]; } }
        /// <summary>
        /// CPU2ブートバージョン
        /// </summary>
        public string A6CPU2BootVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Boot].Item1; } }
        /// <summary>
        /// CPU2ブートリビジョン
        /// </summary>
        public string A6CPU2BootRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Boot].Item2[0]; } }
        /// <summary>
        /// FPGAバージョン
        /// </summary>
        public string A6FPGAVer { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item1; } }
        /// <summary>
        /// FPGAリビジョン1
        /// </summary>
        public string A6FPGARev1 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[0]; } }
        /// <summary>
        /// FPGAリビジョン2
        /// </summary>
        public string A6FPGARev2 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[1]; } }
        /// <summary>
        /// FPGAリビジョン3
        /// </summary>
        public string A6FPGARev3 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[2]; } }
        /// <summary>
        /// FPGAリビジョン4
        /// </summary>
        public string A6FPGARev4 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[3]; } }
        /// <summary>
        /// FPGAリビジョン5
        /// </summary>
        public string A6FPGARev5 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[4]; } }
        /// <summary>
        /// FPGAリビジョン6
        /// </summary>
        public string A6FPGARev6 { get { return this.versions[GetVersionAndRevisionSelectMain.FPGA].Item2[5]; } }
        /// <summary>
        /// CPU1共通バージョン
        /// </summary>
        public string A6CPU1CommonVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Common].Item1; } }
        /// <summary>
        /// CPU1共通リビジョン
        /// </summary>
        public string A6CPU1CommonRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU1Common].Item2[0]; } }
        /// <summary>
        /// CPU2共通バージョン
        /// </summary>
        public string A6CPU2CommonVer { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Common].Item1; } }
        /// <summary>
        /// CPU2共通リビジョン
        /// </summary>
        public string A6CPU2CommonRev { get { return this.versions[GetVersionAndRevisionSelectMain.CPU2Common].Item2[0]; } }
        /// <summary>
        /// Diagバージョン
        /// </summary>
        public string A6DiagVer { get { return this.versions[GetVersionAndRevisionSelectMain.Diag].Item1; } }
        /// <summary>
        /// Diagリビジョン
        /// </summary>
        public string A6DiagRec { get { return this.versions[GetVersionAndRevisionSelectMain.Diag].Item2[0]; } }
        /// <summary>
        /// 安全系CPU1バージョン
        /// </summary>
        public string A6SafetyCPU1Ver { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyCPU1].Item1; } }
        /// <summary>
        /// 安全系CPU1リビジョン
        /// </summary>
        public string A6SafetyCPU1Rev { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyCPU1].Item2[0]; } }
        /// <summary>
        /// 安全系CPU2バージョン
        /// </summary>
        public string A6SafetyCPU2Ver { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyCPU2].Item1; } }
        /// <summary>
        /// 安全系CPU2リビジョン
        /// </summary>
        public string A6SafetyCPU2Rev { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyCPU2].Item2[0]; } }
        /// <summary>
        /// 安全系FPGAバージョン
        /// </summary>
        public string A6SafetyFPGAVer { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyFPGA].Item1; } }
        /// <summary>
        /// 安全系FPGAリビジョン
        /// </summary>
        public string A6SafetyFPGARev { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyFPGA].Item2[0]; } }
        /// <summary>
        /// 安全系CPUブートバージョン
        /// </summary>
        public string A6SafetyCPUBootVer { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyBoot].Item1; } }
        /// <summary>
        /// 安全系CPUブートリビジョン
        /// </summary>
        public string A6SafetyCPUBootRev { get { return this.versions[GetVersionAndRevisionSelectMain.SafetyBoot].Item2[0]; } }

        /// <summary>
        /// アンプの情報を更新する
        /// </summary>
        public void Update()
        {
            if (this.getCom == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getCom is null");
                return;
            }

            ICom com = this.getCom();

            if (com == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "com is null");
                return;
            }

            // ソフトウェアバージョン(CPU1)・リビジョンの取得
            if (!GetSoftVersionCpu1AndRevision(out var version1, out var revision1)) return;
            // Assigned only after the read succeeded, so a failed read keeps the previous CPU1
            // strings.
            this.CPU1Version = version1;
            this.CPU1Revision = revision1;

            // ソフトウェアバージョン(CPU2)の取得
            if (!GetSoftVersionCpu2(out var version2)) return;
            // A failure at this step leaves CPU1 already updated but CPU2 and the dictionary
            // unchanged.
            this.CPU2Version = version2;

            {
                // Copying the keys first lets the loop write new tuples back into the dictionary
                // without enumerating the collection it is changing.
                foreach(GetVersionAndRevisionSelectMain kind in this.versions.Keys.ToList())
                {
                    var item = this.versions[kind];
                    if (item == null)
                    {
                        P7Log.Print(P7LogTypes.Abnormal, $"this.vesions[kind] is null");
                        return;
                    }
                    // バージョンの取得
                    if (!GetVersion(kind, 0, out var version))
                    {
                        P7Log.Print(P7LogTypes.Abnormal, $"バージョンの取得失敗　k:{kind}");
                        // Stopping here leaves earlier kinds updated with the new values and later
                        // kinds with their old ones.
                        return;
                    }
                    // The revision index and the mode number differ by one. For FPGA, revisions 0
                    // to 5 are requested with modes 1 to 6, and every other kind uses mode 1 only.
                    int mode = 0;
                    var revList = new List<string>();
                    // The old list is walked only for its length, which fixes how many revisions
                    // are requested. Its contents are not read.
                    foreach (var _ in item.Item2)
                    {
                        mode++;
                        // リビジョンの取得
                        if (!GetVersion(kind, mode, out var rev))
                        {
                            P7Log.Print(P7LogTypes.Abnormal, $"リビジョンの取得失敗　k:{kind} m:{mode}");
                            return;
                        }

                        revList.Add(rev);
                    }

                    // revList has the same length as the list it replaces, so the index-based
                    // A6... properties stay in range.
                    this.versions[kind] = new Tuple<string, List<string>>(version, revList);
                }
            }
        }

        /// <summary>
        /// アンプ情報のファームウェアバージョン情報を読み込む
        /// </summary>
        /// <param name="ampVersionInfo">書き込んだファイルから読み込みだけしたファームウェアバージョン情報</param>
        public void ReadServoAmpVersionInfo(ServoAmpVersionInfo ampVersionInfo)
        {
            // A null argument leaves the dictionary as it was.
            if (ampVersionInfo == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "ampVersionInfo is null");
                return;
            }
            // Each entry is rebuilt with a one-item revision list, so the Item2[0] properties keep
            // working after loading.
            versions[GetVersionAndRevisionSelectMain.CPU1Boot] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU1BootVer, new List<string>() { ampVersionInfo.A6CPU1BootRev });
            versions[GetVersionAndRevisionSelectMain.CPU1Main] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU1MainVer, new List<string>() { ampVersionInfo.A6CPU1MainRev });
            versions[GetVersionAndRevisionSelectMain.CPU2Main] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU2MainVer, new List<string>() { ampVersionInfo.A6CPU2MainRev });
            versions[GetVersionAndRevisionSelectMain.CPU2Boot] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU2BootVer, new List<string>() { ampVersionInfo.A6CPU2BootRev });
            // Rev1 to Rev6 land at indexes 0 to 5. This is the order Update uses for modes 1 to 6,
            // and the count matches the six FPGA properties.
            versions[GetVersionAndRevisionSelectMain.FPGA] = new Tuple<string, List<string>>(ampVersionInfo.A6FPGAVer, new List<string>() { ampVersionInfo.A6FPGARev1, ampVersionInfo.A6FPGARev2, ampVersionInfo.A6FPGARev3, ampVersionInfo.A6FPGARev4, ampVersionInfo.A6FPGARev5, ampVersionInfo.A6FPGARev6 });
            versions[GetVersionAndRevisionSelectMain.CPU1Common] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU1CommonVer, new List<string>() { ampVersionInfo.A6CPU1CommonRev });
            versions[GetVersionAndRevisionSelectMain.CPU2Common] = new Tuple<string, List<string>>(ampVersionInfo.A6CPU2CommonVer, new List<string>() { ampVersionInfo.A6CPU2CommonRev });
            versions[GetVersionAndRevisionSelectMain.Diag] = new Tuple<string, List<string>>(ampVersionInfo.A6DiagVer, new List<string>() { ampVersionInfo.A6DiagRec });
            versions[GetVersionAndRevisionSelectMain.SafetyCPU1] = new Tuple<string, List<string>>(ampVersionInfo.A6SafetyCPU1Ver, new List<string>() { ampVersionInfo.A6SafetyCPU1Rev });
            versions[GetVersionAndRevisionSelectMain.SafetyCPU2] = new Tuple<string, List<string>>(ampVersionInfo.A6SafetyCPU2Ver, new List<string>() { ampVersionInfo.A6SafetyCPU2Rev });
            versions[GetVersionAndRevisionSelectMain.SafetyFPGA] = new Tuple<string, List<string>>(ampVersionInfo.A6SafetyFPGAVer, new List<string>() { ampVersionInfo.A6SafetyFPGARev });
            versions[GetVersionAndRevisionSelectMain.SafetyBoot] = new Tuple<string, List<string>>(ampVersionInfo.A6SafetyCPUBootVer, new List<string>() { ampVersionInfo.A6SafetyCPUBootRev });

        }

        /// <summary>
        /// 初期化
        /// </summary>
        private void Initialize()
        {
            // The result is, for example, FPGA → ("", six ""), and every other kind → ("", one
            // ""). These list lengths decide how many revision requests Update sends per kind.
            versions = Enum.GetValues(typeof(GetVersionAndRevisionSelectMain)).Cast<GetVersionAndRevisionSelectMain>().ToDictionary(key => key,
                                           value => (value == GetVersionAndRevisionSelectMain.FPGA) ? Tuple.Create(string.Empty, Enumerable.Repeat(string.Empty, 6).ToList()) : Tuple.Create(string.Empty, Enumerable.Repeat(string.Empty, 1).ToList()));
        }

        /// <summary>
        /// 指定された種類のバージョン・リビジョンを取得する
        /// </summary>
        /// <param name="kind">取得する項目（バージョンorリビジョン）</param>
        /// <param name="mode"></param>
        /// <param name="version">取得した値</param>
        /// <returns>取得に成功ならtrue</returns>
        private bool GetVersion(GetVersionAndRevisionSelectMain kind, int mode, out string version)
        {
            // The out value is set first, so every failure path returns an empty string.
            version = string.Empty;

            if (this.getCom == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getCom is null");
                return false;
            }

            ICom com = this.getCom();

            if (com == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "com is null");
                return false;
            }

            // Mode 0 asks for the version of the kind, and modes 1 and up ask for its revisions.
            ComGetVersionAndRevision commandData = new ComGetVersionAndRevision(kind, mode);

            if (!com.SendCommand(commandData))
            {
                P7Log.Print(P7LogTypes.Abnormal, "バージョン(リビジョン)の取得失敗");
                return false;
            }
            // The command object carries the reply, and it is read only after SendCommand reports
            // success.
            version = commandData.VersionOrRevisionInfo;
            return true;
        }

        /// <summary>
        /// ソフトウェアバージョン(CPU2)を取得する
        /// </summary>
        /// <param name="version">ソフトウェアバージョン(CPU2)</param>
        /// <returns>取得に成功ならtrue</returns>
        private bool GetSoftVersionCpu2(out string version)
        {
            // Set before the checks, so a false return always comes with an empty string.
            version = string.Empty;

            if (this.getCom == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getCom is null");
                return false;
            }

            ICom com = this.getCom();

            if (com == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "com is null");
                return false;
            }

            ComGetSoftVersionCpu2 commandData = new ComGetSoftVersionCpu2();

            if (!com.SendCommand(commandData))
            {
                P7Log.Print(P7LogTypes.Abnormal, "CPU2バージョン情報取得に失敗");
                return false;
            }
            // Only this one string is read from the CPU2 command. Update keeps it in CPU2Version,
            // apart from the dictionary.
            version = commandData.VersionInfo;
            return true;
        }

        /// <summary>
        /// ソフトウェアバージョン(CPU1)・リビジョンを取得する
        /// </summary>
        private bool GetSoftVersionCpu1AndRevision(out string version, out string revision)
        {
            // Both outputs start empty, so a failure never returns half of a pair.
            version = string.Empty;
            revision = string.Empty;

            if (this.getCom == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "getCom is null");
                return false;
            }

            ICom com = this.getCom();

            if (com == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "com is null");
                return false;
            }

            ComGetSoftVersionCpu1AndRevision commandData = new ComGetSoftVersionCpu1AndRevision();

            if (!com.SendCommand(commandData))
            {
                P7Log.Print(P7LogTypes.Abnormal, "CPU1のソフトバージョン・リビジョンの取得に失敗");
                return false;
            }

            // One command returns both CPU1 strings, which Update copies into CPU1Version and
            // CPU1Revision.
            version = commandData.VersionInfo;
            revision = commandData.RevisionInfo;
            return true;
        }
    }
}
