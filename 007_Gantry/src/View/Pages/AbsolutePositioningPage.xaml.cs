using System.Windows.Controls;

namespace Gantry.View.Pages
{
    /// <summary>
    /// 絶対位置決め画面: speed, acceleration, deceleration and target of the selected axis.
    /// </summary>
    public partial class AbsolutePositioningPage : Page
    {
        public AbsolutePositioningPage()
        {
            InitializeComponent();
        }
    }
}
