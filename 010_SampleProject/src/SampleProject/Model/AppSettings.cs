/*
 * Keeps the application's user settings in one lazily created object that is saved as JSON in
 * appSettings.json under AppPath.Instance.AppDataBasePath. The first read of Instance loads the
 * file if it exists, or writes the defaults if it does not, and then starts a FileSystemWatcher.
 * The watcher reloads the file after each write and raises EventSettingsFileChanged. Load tries up
 * to three times and copies the values into the shared object through Apply. Save serializes the
 * shared object under a static lock, also with up to three attempts.
 */
using SampleProject.Model.Logs;
using SampleProject.Utility;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Threading;

namespace SampleProject.Model
{
    /// <summary>
    /// シングルトン。
    /// 使われ方 AppSettings.Instance.hogehoge
    /// </summary>
    [DataContract]
    public class AppSettings
    {
        /// <summary>
        /// The static lock keeps two Save calls in this process from writing the file at the same
        /// time. Load does not take it.
        /// </summary>
        private static readonly object FileLockObject = new object();

        private static readonly string FileName = "appSettings.json";

        /// <summary>
        /// Evaluated once when the type is initialized. Its directory,
        /// AppPath.Instance.AppDataBasePath, is also the directory the watcher observes.
        /// </summary>
        private static readonly string FilePath = Path.Combine(AppPath.Instance.AppDataBasePath, FileName);

        /// <summary>
        /// 言語
        /// </summary>
        [DataMember]
        public int Language { get; set; } = -1;

        /// <summary>
        /// 最終アプリケーションバージョン
        /// </summary>
        [DataMember]
        public string LastVersion { get; set; } = Assembly.GetExecutingAssembly().GetCustomAttribute<AssemblyInformationalVersionAttribute>().InformationalVersion;

        /// <summary>
        /// アンプごとの実行情報
        /// </summary>
        [DataMember]
        public List<AmpExecutionInfo> AmpExecutionInfos { get; set; } = new List<AmpExecutionInfo>();

        private static AppSettings instance = null;

        /// <summary>
        /// Private, so code outside the class reaches the settings only through Instance.
        /// </summary>
        private AppSettings()
        {
        }

        #region C#推奨のシングルトンパターン
        /// <summary>
        /// インスタンスを返す。
        /// 初回のみ、ファイルを保存する。それ以降はファイルから読み出し。結果インスタンスをメモリに保持。
        /// </summary>
        public static AppSettings Instance
        {
            get
            {
                if (instance == null)
                {
                    // Assigned before loading because Apply writes into instance and Save
                    // serializes instance, so both need the new object in place.
                    instance = new AppSettings();

                    // If the file exists, its values replace the defaults. If it is missing, the
                    // defaults are written out so later starts find it, including the current
                    // LastVersion and a Language of -1.
                    if (File.Exists(FilePath))
                    {
                        // インスタンス化後にファイルが存在するなら読み込み
                        if (!instance.Load())
                        {
                            P7Log.Print(P7LogTypes.Abnormal, "AppSettingのファイルLoadに失敗", 1);
                        }
                    }
                    else
                    {
                        // 起動時のファイルが存在しないなら保存
                        instance.Save();
                    }

                    // FileWatcherの生成
                    if (instance.fileWatcher == null)
                    {
                        // Created after the initial load or save, so that startup write is not
                        // reported. It watches LastWrite on appSettings.json only. Later Save
                        // calls from this process also trigger it, so each save is followed by a
                        // reload.
                        instance.fileWatcher = new FileSystemWatcher();
                        instance.fileWatcher.Path = AppPath.Instance.AppDataBasePath;
                        instance.fileWatcher.NotifyFilter = NotifyFilters.LastWrite;
                        instance.fileWatcher.Filter = FileName;
                        instance.fileWatcher.Changed += instance.FileWatcher_Changed;
                        instance.fileWatcher.EnableRaisingEvents = true;
                    }
                }
                return instance;
            }
        }
        #endregion

        #region ファイル変更の通知機能（FileWatcher）
        /// <summary>
        /// 設定ファイルの変更を検出するためのイベントハンドラー
        /// </summary>
        public event EventHandler EventSettingsFileChanged;

        /// <summary>
        /// ファイルの変更を検出するFileWatcher
        /// </summary>
        private FileSystemWatcher fileWatcher;

        /// <summary>
        /// 設定ファイル変更時に呼ばれるイベントハンドラー
        /// </summary>
        /// <param name="sender"> イベント発行者 </param>
        /// <param name="e"> イベント引数 </param>
        private void FileWatcher_Changed(object sender, FileSystemEventArgs e)
        {
            // Runs on a thread-pool thread chosen by FileSystemWatcher. EventSettingsFileChanged
            // is raised with null arguments whether or not the reload succeeded.
            if (!Load())
            {
                P7Log.Print(P7LogTypes.Abnormal, "AppSettingのファイルLoadに失敗", 1);
            }
            this.EventSettingsFileChanged?.Invoke(this, null);
        }
        #endregion

        #region Load/Save
        /// <summary>
        /// 保存されたファイルからインスタンスを再構築する。（復元）
        /// </summary>
        /// <returns>読込が成功したらTrue</returns>
        public bool Load()
        {
            // ファイルロックがかかっていそうなら再チャレンジ
            const byte RetryLimit = 3;
            // Up to three attempts. A null result or an IOException waits 100 ms and tries again,
            // and a successful read applies the values and stops. Any other exception is logged
            // and returns false at once, which is the only path that returns false.
            for (byte retry = 0; retry < RetryLimit; retry++)
            {
                try
                {
                    AppSettings dataFromFile = JsonHelper.JsonFileLoads<AppSettings>(FilePath);
                    if (dataFromFile != null)
                    {
                        Apply(dataFromFile);
                        break;
                    }
                    else
                    {
                        Thread.Sleep(100);
                    }
                }
                catch (Exception ex)
                {
                    if (ex is IOException)
                    {
                        Thread.Sleep(100);
                        continue;
                    }
                    else
                    {
                        P7Log.Print(P7LogTypes.Exception, $"読み込み時にエラー発生\r\nmsg{ex.Message}", 1);
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// 保存。
        /// </summary>
        /// <returns>保存成功ならTrue</returns>
        public bool Save()
        {
            lock (FileLockObject)
            {
                // ファイルロックされていたら再チャレンジ（現在試行を含めて3回）
                const byte RetryLimit = 3;
                for (byte retry = 0; retry < RetryLimit; retry++)
                {
                    // Writes the shared instance. Each failure is logged and followed by a 100 ms
                    // pause, and false is returned only after all three attempts fail.
                    if (!JsonHelper.JsonFileDumps(instance, FilePath, false))
                    {
                        P7Log.Print(P7LogTypes.Exception, "通常は保存できるファイル。できなくても、ユーザ設定が保存されないが継続は可能", 1);
                        Thread.Sleep(100);
                    }
                    else
                    {
                        return true;
                    }
                }
                return false;
            }
        }
        #endregion

        #region 適用
        /// <summary>
        /// 各値を更新する。
        /// </summary>
        /// <param name="settings">読込設定</param>
        private void Apply(AppSettings settings)
        {
            instance.Language = settings.Language;
            // If the file has no LastVersion, this falls back to the running assembly's
            // informational version, the same value the property initializer uses.
            instance.LastVersion = settings.LastVersion ?? Assembly.GetExecutingAssembly().GetCustomAttribute<AssemblyInformationalVersionAttribute>().InformationalVersion;
            instance.A7TuningPerspective = settings.A7TuningPerspective;
            // Takes over the loaded list object rather than copying its entries, so code still
            // holding the previous AmpExecutionInfos list does not see the loaded entries.
            instance.AmpExecutionInfos = settings.AmpExecutionInfos;
            instance.SavePathMeasuementData = settings.SavePathMeasuementData;
            instance.IsLogOutput = settings.IsLogOutput;
            instance.SaveTimeUnitFormats = settings.SaveTimeUnitFormats;
        }

        #endregion

        #region 1．メニュー項目
        #region A． A7用

        /// <summary>
        /// A7調整画面での表示モード切替用のフラグ変数
        /// </summary>
        [DataMember]
        public int A7TuningPerspective { get; set; }

        #endregion
        #endregion

        #region 3.FFT(高速フーリエ変換)
        [DataMember]
        public int IsLogOutput { get; set; }

        // 7. i.測定データ　保存先・取り出し先
        [DataMember]
        public string SavePathMeasuementData { get; set; }

        // 7. i.測定データ　時間単位
        [DataMember]
        public int SaveTimeUnitFormats { get; set; }
        #endregion
        /// <summary>
        /// アンプごとの実行情報クラス
        /// </summary>
        [DataContract]
        public class AmpExecutionInfo
        {
            /// <summary>
            /// コンストラクタ 
            /// </summary>
            /// <param name="serial">アンプのソフトシリアル</param>
            /// <param name="pId">実行したプロセスID</param>
            public AmpExecutionInfo(string serial, int pId)
            {
                // Stores both values as given. The pair is saved with the rest of AppSettings
                // through AmpExecutionInfos.
                this.Serial = serial;
                this.PId = pId;
            }

            /// <summary>
            /// アンプのソフトシリアル
            /// </summary>
            [DataMember]
            public string Serial { get; set; }

            /// <summary>
            /// プロセスID
            /// </summary>
            [DataMember]
            public int PId { get; set; }
        }
    }
}
