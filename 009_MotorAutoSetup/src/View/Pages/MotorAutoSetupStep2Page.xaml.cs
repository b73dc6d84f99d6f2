using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// Step 2: linear auto-setup and current gain tuning.
    /// </summary>
    public partial class MotorAutoSetupStep2Page : UserControl
    {
        public MotorAutoSetupStep2Page()
        {
            InitializeComponent();
        }
    }
}
