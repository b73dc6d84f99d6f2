using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// Step 1: motor parameters, thrust limit, magnetic-pole input.
    /// </summary>
    public partial class MotorAutoSetupStep1Page : UserControl
    {
        public MotorAutoSetupStep1Page()
        {
            InitializeComponent();
        }
    }
}
