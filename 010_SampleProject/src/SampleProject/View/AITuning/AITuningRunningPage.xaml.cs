/*
 * Code-behind for the AI tuning running page; the constructor just builds the XAML-defined
 * content.
 */
using System.Windows.Controls;


namespace SampleProject.View.AITuning {
    /// <summary>
    /// AITuningRunningPage.xaml の相互作用ロジック
    /// </summary>
    public partial class AITuningRunningPage : Page {
        public AITuningRunningPage() {
            InitializeComponent();
        }
    }
}
