/*
 * Startup runs in a fixed order: the data folder first, then the culture, then logging, then the
 * series database check.
 */
using System.IO;
using System.Windows;
using SampleProject.Model;
using SampleProject.Model.AmpConnect;
using SampleProject.Model.Language;
using SampleProject.Model.Logs;

namespace SampleProject
{
    /// <summary>
    /// アプリケーション（MainWindow を開く）
    /// </summary>
    public partial class App : Application
    {
        /// <summary>起動時の準備（言語、ログ（保存された設定がオンのときだけ StartLog が始める）、機種定義DBの展開）: StartupUri の MainWindow より先に動く</summary>
        protected override void OnStartup(StartupEventArgs e)
        {
            // The base call comes first, so the Startup event is raised before these steps run.
            base.OnStartup(e);
            Directory.CreateDirectory(AppPath.Instance.AppDataBasePath); // 設定ファイル（AppSettings）とその監視のフォルダ
            LanguageSettings.SetupCulture();
            P7Log.StartLog(P7LogSettings.Instance.LogLevel, P7LogSettings.Instance.LogTypeSettings, AppPath.Instance.LogPath);
            // Initialize runs only when IsNeedInitialize asks for it, so a normal start skips it.
            if (SeriesDBInitializer.IsNeedInitialize())
            {
                SeriesDBInitializer.Initialize();
            }
        }
    }
}
