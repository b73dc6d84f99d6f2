/*
 * Only loads the page's XAML through InitializeComponent and holds no other logic.
 */
using System.Windows.Controls;

namespace SampleProject.View.A7StandardTuning
{
    /// <summary>
    /// Interaction logic for AutoAdjustmentA7Step2Page.xaml
    /// </summary>
    public partial class AutoAdjustmentA7Step2Page : Page
    {
        public AutoAdjustmentA7Step2Page()
        {
            InitializeComponent();
        }
    }
}
