using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// Current response and frequency response graphs of the connected amplifier.
    /// </summary>
    public partial class Step2GraphPage : UserControl
    {
        public Step2GraphPage()
        {
            InitializeComponent();
        }
    }
}
