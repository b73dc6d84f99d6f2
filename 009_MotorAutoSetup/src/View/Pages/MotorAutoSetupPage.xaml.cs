using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// The page switcher: tuning results and steps 1 to 3.
    /// </summary>
    public partial class MotorAutoSetupPage : UserControl
    {
        public MotorAutoSetupPage()
        {
            InitializeComponent();
        }
    }
}
