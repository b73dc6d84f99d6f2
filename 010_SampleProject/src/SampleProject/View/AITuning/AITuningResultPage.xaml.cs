/*
 * Code-behind for the AI tuning result page, which only loads its XAML layout.
 */
using System.Windows.Controls;

namespace SampleProject.View.AITuning {
    /// <summary>
    /// AITuningResultPage.xaml の相互作用ロジック
    /// </summary>
    public partial class AITuningResultPage : Page {
        public AITuningResultPage() {
            InitializeComponent();
        }
    }
}
