using System.Windows.Controls;

namespace MotorAutoSetup.View.Pages
{
    /// <summary>
    /// The common buttons: open, save, copy, write, write to EEPROM.
    /// </summary>
    public partial class CommonSettingPage : UserControl
    {
        public CommonSettingPage()
        {
            InitializeComponent();
        }
    }
}
