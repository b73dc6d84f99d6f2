using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// Step 3: measurement with the set gains.
    /// </summary>
    public partial class MotorAutoSetupStep3Page : UserControl
    {
        public MotorAutoSetupStep3Page()
        {
            InitializeComponent();
        }
    }
}
