using System.Windows;

namespace SampleProject.View
{
    /// <summary>
    /// メインウィンドウ（MainWindowVm を表示する）
    /// </summary>
    public partial class MainWindow : Window
    {
        public MainWindow()
        {
            this.InitializeComponent();
        }
    }
}
