/*
 * Code-behind for the AI tuning base page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.AITuning
{
    public partial class AITuningPageBase : Page
    {
        public AITuningPageBase()
        {
            InitializeComponent();
        }
    }
}
