using System.Windows;

namespace SampleProject
{
    /// <summary>
    /// アプリケーション（MainWindow を開く）
    /// </summary>
    public partial class App : Application
    {
    }
}
