/*
 * Caches a version string and a revision string for each firmware part, keyed by the members of
 * GetVersionAndRevisionSelectMainA7. The constructor fills the cache with empty pairs so every
 * property lookup finds an entry. Update then refreshes the cache over the connection, sending two
 * read commands per key through GetVersion: one for the version and one for the revision.
 * ReadServoAmpVersionInfo fills the same cache from saved project data instead of the device. Each
 * public property only reads one half of a cached pair, so its value is whatever the last of those
 * two methods wrote.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Drivers.PANATERM7.A6Command;
using SampleProject.Model.Logs;


namespace SampleProject.Model.DeviceInformation.FirmwareVersionInfo
{
    /// <summary>
    /// CPU1Version and A7CPU1MainVer read the same CPU1Main entry, as do CPU2Version and
    /// A7CPU2MainVer, so each pair of names always returns the same string.
    /// </summary>
    public class A7FirmwareVersionInfo : IFirmwareVersionInfo
    {
        /// <summary>
        /// Connection factory supplied by the caller. It is invoked again for every command, so
        /// each version or revision read uses whatever ICom it returns at that moment.
        /// </summary>
        private readonly Func<ICom> getCom = null;

        /// <summary>
        /// Item1 holds the version and Item2 the revision. Initialize replaces the initializer's
        /// empty dictionary in the constructor, which is why the field is not readonly. After that,
        /// no key is added or removed; only values are replaced.
        /// </summary>
        private Dictionary<GetVersionAndRevisionSelectMainA7, Tuple<string, string>> versions = new Dictionary<GetVersionAndRevisionSelectMainA7, Tuple<string, string>>();

        /// <summary>
        /// The factory may be null: construction still succeeds and the cache is ready, but every
        /// later Update logs and stops at its first read.
        /// </summary>
        public A7FirmwareVersionInfo(Func<ICom> getComFunc)
        {
            this.getCom = getComFunc;
            // Filling the cache here means every property returns an empty string before the first
            // Update instead of throwing KeyNotFoundException.
            this.Initialize();
        }

        //-----------------------------------------
        // プロパティ
        //-----------------------------------------
        public string CPU1Version => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Main].Item1;

        /// <summary>
        /// Same cache entry as A7CPU2MainVer. Like every property here, it returns an empty string
        /// until Update or ReadServoAmpVersionInfo writes that entry.
        /// </summary>
        public string CPU2Version => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Main].Item1;

        /// <summary>
        /// Revision half (Item2) of the CPU1Main pair, the same value A7CPU1MainRev returns.
        /// </summary>
        public string CPU1Revision => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Main].Item2;

        //-----------------------------------------
        // プロパティ1
        //-----------------------------------------
        public string A7CPU1Boot1Ver => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot].Item1;


        //-----------------------------------------
        // プロパティ2
        //-----------------------------------------
        public string A7CPU1Boot1Rev => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot].Item2;


        //-----------------------------------------
        // プロパティ3
        //-----------------------------------------
        public string A7CPU1Boot2Ver => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot2].Item1;


        //-----------------------------------------
        // プロパティ4
        //-----------------------------------------
        public string A7CPU1Boot2Rev => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot2].Item2;


        //-----------------------------------------
        // プロパティ5
        //-----------------------------------------
        public string A7CPU1MainVer => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Main].Item1;


        //-----------------------------------------
        // プロパティ6
        //-----------------------------------------
        public string A7CPU1MainRev => this.versions[GetVersionAndRevisionSelectMainA7.CPU1Main].Item2;


        //-----------------------------------------
        // プロパティ7
        //-----------------------------------------
        public string A7FB000Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB000].Item1;


        //-----------------------------------------
        // プロパティ8
        //-----------------------------------------
        public string A7FB000Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB000].Item2;


        //-----------------------------------------
        // プロパティ9
        //-----------------------------------------
        public string A7FB200Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB200].Item1;


        //-----------------------------------------
        // プロパティ10
        //-----------------------------------------
        public string A7FB200Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB200].Item2;


        //-----------------------------------------
        // プロパティ11
        //-----------------------------------------
        public string A7FB201Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB201].Item1;


        //-----------------------------------------
        // プロパティ12
        //-----------------------------------------
        public string A7FB201Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB201].Item2;


        //-----------------------------------------
        // プロパティ13
        //-----------------------------------------
        public string A7FB202Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB202].Item1;


        //-----------------------------------------
        // プロパティ14
        //-----------------------------------------
        public string A7FB202Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB202].Item2;


        //-----------------------------------------
        // プロパティ15
        //-----------------------------------------
        public string A7FB203Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB203].Item1;


        //-----------------------------------------
        // プロパティ16
        //-----------------------------------------
        public string A7FB203Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB203].Item2;


        //-----------------------------------------
        // プロパティ17
        //-----------------------------------------
        public string A7FB204Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB204].Item1;


        //-----------------------------------------
        // プロパティ18
        //-----------------------------------------
        public string A7FB204Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB204].Item2;


        //-----------------------------------------
        // プロパティ19
        //-----------------------------------------
        public string A7FB205Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB205].Item1;


        //-----------------------------------------
        // プロパティ20
        //-----------------------------------------
        public string A7FB205Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB205].Item2;


        //-----------------------------------------
        // プロパティ21
        //-----------------------------------------
        public string A7FB300Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB300].Item1;


        //-----------------------------------------
        // プロパティ22
        //-----------------------------------------
        public string A7FB300Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB300].Item2;


        //-----------------------------------------
        // プロパティ23
        //-----------------------------------------
        public string A7FB301Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB301].Item1;


        //-----------------------------------------
        // プロパティ24
        //-----------------------------------------
        public string A7FB301Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB301].Item2;


        //-----------------------------------------
        // プロパティ25
        //-----------------------------------------
        public string A7FB302Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB302].Item1;


        //-----------------------------------------
        // プロパティ26
        //-----------------------------------------
        public string A7FB302Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB302].Item2;


        //-----------------------------------------
        // プロパティ27
        //-----------------------------------------
        public string A7FB303Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB303].Item1;


        //-----------------------------------------
        // プロパティ28
        //-----------------------------------------
        public string A7FB303Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB303].Item2;


        //-----------------------------------------
        // プロパティ29
        //-----------------------------------------
        public string A7FB304Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB304].Item1;


        //-----------------------------------------
        // プロパティ30
        //-----------------------------------------
        public string A7FB304Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB304].Item2;


        //-----------------------------------------
        // プロパティ31
        //-----------------------------------------
        public string A7FB305Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB305].Item1;


        //-----------------------------------------
        // プロパティ32
        //-----------------------------------------
        public string A7FB305Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB305].Item2;


        //-----------------------------------------
        // プロパティ33
        //-----------------------------------------
        public string A7FB001Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB001].Item1;


        //-----------------------------------------
        // プロパティ34
        //-----------------------------------------
        public string A7FB001Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB001].Item2;


        //-----------------------------------------
        // プロパティ35
        //-----------------------------------------
        public string A7FB002Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB002].Item1;


        //-----------------------------------------
        // プロパティ36
        //-----------------------------------------
        public string A7FB002Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB002].Item2;


        //-----------------------------------------
        // プロパティ37
        //-----------------------------------------
        public string A7FB003Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB003].Item1;


        //-----------------------------------------
        // プロパティ38
        //-----------------------------------------
        public string A7FB003Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB003].Item2;


        //-----------------------------------------
        // プロパティ39
        //-----------------------------------------
        public string A7FB100Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB100].Item1;


        //-----------------------------------------
        // プロパティ40
        //-----------------------------------------
        public string A7FB100Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB100].Item2;


        //-----------------------------------------
        // プロパティ41
        //-----------------------------------------
        public string A7FB101Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB101].Item1;


        //-----------------------------------------
        // プロパティ42
        //-----------------------------------------
        public string A7FB101Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB101].Item2;


        //-----------------------------------------
        // プロパティ43
        //-----------------------------------------
        public string A7FB400Ver => this.versions[GetVersionAndRevisionSelectMainA7.FB400].Item1;


        //-----------------------------------------
        // プロパティ44
        //-----------------------------------------
        public string A7FB400Rev => this.versions[GetVersionAndRevisionSelectMainA7.FB400].Item2;


        //-----------------------------------------
        // プロパティ45
        //-----------------------------------------
        public string A7CPU2MainVer => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Main].Item1;


        //-----------------------------------------
        // プロパティ46
        //-----------------------------------------
        public string A7CPU2MainRev => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Main].Item2;


        //-----------------------------------------
        // プロパティ47
        //-----------------------------------------
        public string A7CPU2Boot1Ver => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot].Item1;


        //-----------------------------------------
        // プロパティ48
        //-----------------------------------------
        public string A7CPU2Boot1Rev => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot].Item2;


        //-----------------------------------------
        // プロパティ49
        //-----------------------------------------
        public string A7CPU2Boot2Ver => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot2].Item1;


        //-----------------------------------------
        // プロパティ50
        //-----------------------------------------
        public string A7CPU2Boot2Rev => this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot2].Item2;


        //-----------------------------------------
        // プロパティ51
        //-----------------------------------------
        public string A7FPGAVer => this.versions[GetVersionAndRevisionSelectMainA7.FPGA].Item1;

        //-----------------------------------------
        // プロパティ52
        //-----------------------------------------
        public string A7FPGARev => this.versions[GetVersionAndRevisionSelectMainA7.FPGA].Item2;

        //-----------------------------------------
        // 更新
        //-----------------------------------------
        public void Update()
        {
            // Refreshes every cached pair from the device, two commands per key. The first
            // failure, whether a missing connection or a rejected command, logs and returns at
            // once. Keys already handled keep their new pair, while the failing key and all later
            // ones keep their previous values, and the void return gives the caller no failure
            // signal. For example, if the revision read fails on the third key, the first two
            // pairs are new and the rest are unchanged.
            GetVersionAndRevisionSelectMainA7 kind;
            // Iterating a copied list of the keys, rather than the live Keys collection, lets the
            // body replace dictionary values without disturbing the enumeration.
            foreach (GetVersionAndRevisionSelectMainA7 key in this.versions.Keys.ToList())
            {
                kind = key;
                // An entry holding null would stop the whole refresh. Entries written by
                // Initialize or ReadServoAmpVersionInfo are tuple objects, even when their strings
                // are null.
                if (this.versions[kind] == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "this.vesions[kind] is null"); return; }

                string version;
                // Mode 0 asks for the version. Version and revision are read into locals first, so
                // a kind whose revision read fails keeps its old pair rather than half of a new
                // one.
                if (!this.GetVersion(kind, 0, out version)) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, string.Format("バージョンの取得失敗　k:{0}", kind)); return; }

                string revision;
                // Mode 1 reads the revision of the same kind. This second command is sent only
                // after the version read succeeded.
                if (!this.GetVersion(kind, 1, out revision)) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, string.Format("リビジョンの取得失敗　k:{0}", kind)); return; }
                // A fresh tuple replaces the entry because Tuple items are read-only. Both halves
                // are written together, and only after both reads succeed.
                this.versions[kind] = new Tuple<string, string>(version, revision);
            }
        }

        /// <summary>
        /// Loads the cache from saved project data and sends no commands to the device. The
        /// assignments replace existing entries one at a time, and any key not assigned here keeps
        /// its current pair.
        /// </summary>
        public void ReadServoAmpVersionInfo(Model.ProjectFile.ServoAmpVersionInfo ampVersionInfo)
        {
            // A null argument logs and returns before any entry is touched, leaving the whole
            // cache as it was.
            if (ampVersionInfo == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "ampVersionInfo is null"); return; }

            // Each pair takes the named Ver and Rev fields of ampVersionInfo as they are, with no
            // check, so a null or empty field becomes a null or empty property value.
            this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot] = new Tuple<string, string>(ampVersionInfo.A7CPU1Boot1Ver, ampVersionInfo.A7CPU1Boot1Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.CPU1Boot2] = new Tuple<string, string>(ampVersionInfo.A7CPU1Boot2Ver, ampVersionInfo.A7CPU1Boot2Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot] = new Tuple<string, string>(ampVersionInfo.A7CPU1Boot2Ver, ampVersionInfo.A7CPU1Boot2Rev);
            // CPU1Main feeds CPU1Version, CPU1Revision, A7CPU1MainVer and A7CPU1MainRev alike, so
            // this one pair sets all four.
            this.versions[GetVersionAndRevisionSelectMainA7.CPU1Main] = new Tuple<string, string>(ampVersionInfo.A7CPU1MainVer, ampVersionInfo.A7CPU1MainRev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB000] = new Tuple<string, string>(ampVersionInfo.A7FB000Ver, ampVersionInfo.A7FB000Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB200] = new Tuple<string, string>(ampVersionInfo.A7FB200Ver, ampVersionInfo.A7FB200Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB201] = new Tuple<string, string>(ampVersionInfo.A7FB201Ver, ampVersionInfo.A7FB201Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB202] = new Tuple<string, string>(ampVersionInfo.A7FB202Ver, ampVersionInfo.A7FB202Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB203] = new Tuple<string, string>(ampVersionInfo.A7FB203Ver, ampVersionInfo.A7FB203Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB204] = new Tuple<string, string>(ampVersionInfo.A7FB204Ver, ampVersionInfo.A7FB204Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB205] = new Tuple<string, string>(ampVersionInfo.A7FB205Ver, ampVersionInfo.A7FB205Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB300] = new Tuple<string, string>(ampVersionInfo.A7FB300Ver, ampVersionInfo.A7FB300Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB301] = new Tuple<string, string>(ampVersionInfo.A7FB301Ver, ampVersionInfo.A7FB301Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB302] = new Tuple<string, string>(ampVersionInfo.A7FB302Ver, ampVersionInfo.A7FB302Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB303] = new Tuple<string, string>(ampVersionInfo.A7FB303Ver, ampVersionInfo.A7FB303Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB304] = new Tuple<string, string>(ampVersionInfo.A7FB304Ver, ampVersionInfo.A7FB304Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB305] = new Tuple<string, string>(ampVersionInfo.A7FB305Ver, ampVersionInfo.A7FB305Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB001] = new Tuple<string, string>(ampVersionInfo.A7FB001Ver, ampVersionInfo.A7FB001Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB002] = new Tuple<string, string>(ampVersionInfo.A7FB002Ver, ampVersionInfo.A7FB002Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB003] = new Tuple<string, string>(ampVersionInfo.A7FB003Ver, ampVersionInfo.A7FB003Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB100] = new Tuple<string, string>(ampVersionInfo.A7FB100Ver, ampVersionInfo.A7FB100Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB101] = new Tuple<string, string>(ampVersionInfo.A7FB101Ver, ampVersionInfo.A7FB101Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.FB400] = new Tuple<string, string>(ampVersionInfo.A7FB400Ver, ampVersionInfo.A7FB400Rev);
            // CPU2Main likewise feeds both CPU2Version and A7CPU2MainVer.
            this.versions[GetVersionAndRevisionSelectMainA7.CPU2Main] = new Tuple<string, string>(ampVersionInfo.A7CPU2MainVer, ampVersionInfo.A7CPU2MainRev);
            this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot] = new Tuple<string, string>(ampVersionInfo.A7CPU2Boot1Ver, ampVersionInfo.A7CPU2Boot1Rev);
            this.versions[GetVersionAndRevisionSelectMainA7.CPU2Boot2] = new Tuple<string, string>(ampVersionInfo.A7CPU2Boot2Ver, ampVersionInfo.A7CPU2Boot2Rev);
            // No device read takes place in this method, so a later successful Update overwrites
            // these values with ones read from the connection.
            this.versions[GetVersionAndRevisionSelectMainA7.FPGA] = new Tuple<string, string>(ampVersionInfo.A7FPGAVer, ampVersionInfo.A7FPGARev);

        }

        /// <summary>
        /// Builds one entry per member of GetVersionAndRevisionSelectMainA7, each holding an empty
        /// version and an empty revision, so the key set matches the enum.
        /// </summary>
        private void Initialize()
        {
            // ToDictionary throws on a duplicate key. Enum.GetValues yields a value once per
            // member name, so two members sharing one number would make this throw.
            this.versions = Enum.GetValues(typeof(GetVersionAndRevisionSelectMainA7)).Cast<GetVersionAndRevisionSelectMainA7>()
                .ToDictionary(key => key, value => new Tuple<string, string>(string.Empty, string.Empty));
        }

        /// <summary>
        /// Sends one read for the given kind and mode and returns the text through version. It
        /// returns false, with version left empty, when there is no factory, the factory returns
        /// null, or SendCommand reports failure, and it logs each case.
        /// </summary>
        private bool GetVersion(GetVersionAndRevisionSelectMainA7 kind, int mode, out string version)
        {
            // Assigned first so every false return hands back an empty string, since the out
            // parameter needs a value on all paths.
            version = string.Empty;
            if (this.getCom == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "getCom is null"); return false; }

            // The factory is invoked on every call, so Update invokes it twice for each key.
            ICom com = this.getCom.Invoke();
            if (com == null) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "com is null"); return false; }

            // Any nonzero mode is sent as 1, so only 0 selects the version. For example, mode 5 or
            // -1 becomes 1 and reads the revision.
            mode = mode == 0 ? 0 : 1;
            // A new command object is made for each read, and its result is read back from the
            // same instance after SendCommand.
            ComGetVersionAndRevisionA7 command = new ComGetVersionAndRevisionA7(kind, mode);
            // SendCommand's boolean is the only success signal checked, and
            // command.VersionOrRevisionInfo is not read when it is false.
            bool result = com.SendCommand(command);
            // This failure is logged without the kind. Update then adds its own log line naming
            // the kind.
            if (!result) { Model.Logs.P7Log.Print(P7LogTypes.Abnormal, "バージョン(リビジョン)の取得失敗"); return false; }

            // The text is returned as the command holds it, without trimming or validation.
            version = command.VersionOrRevisionInfo;
            return true;
        }
    }
}
