/*
 * Builds the folder paths once, lazily, under LocalApplicationData/SampleProject and shares them
 * through one instance. The constructor only combines paths and does not create any folder.
 */
using System;
using System.IO;

namespace SampleProject.Model
{
    /// <summary>
    /// アプリケーションが使うフォルダのパス（設定・ログ・一時ファイル・機種定義DBは利用者のアプリデータ）
    /// </summary>
    public class AppPath
    {
        /// <summary>
        /// Lazy&lt;T&gt; with a factory and no mode argument is thread-safe, so the instance is
        /// created once even if first read from several threads.
        /// </summary>
        private static readonly Lazy<AppPath> instance = new Lazy<AppPath>(() => new AppPath());

        private AppPath()
        {
            this.AppDataBasePath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "SampleProject");
            this.DBFilePath = Path.Combine(this.AppDataBasePath, "DB");
            this.LogPath = Path.Combine(this.AppDataBasePath, "Log");
            this.MonitorTempFilePath = Path.Combine(this.AppDataBasePath, "MonitorTemp");
        }

        public static AppPath Instance => instance.Value;

        /// <summary>共通DB（エンコーダ、製品情報など機種によらない表）のファイル</summary>
        public static string CommonDBFilePath => Path.Combine(Instance.DBFilePath, "Common.db");

        /// <summary>設定などを置くフォルダ</summary>
        public string AppDataBasePath { get; }

        /// <summary>機種定義DBのフォルダ</summary>
        public string DBFilePath { get; }

        /// <summary>ログのフォルダ</summary>
        public string LogPath { get; }

        /// <summary>モニタの一時ファイルのフォルダ</summary>
        public string MonitorTempFilePath { get; }
    }
}
