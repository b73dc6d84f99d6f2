using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// Current response and frequency response graphs of the checked result columns.
    /// </summary>
    public partial class TuningResultGraphPage : UserControl
    {
        public TuningResultGraphPage()
        {
            InitializeComponent();
        }
    }
}
