using System.Windows.Controls;

namespace SampleProject.View.SafetySettings
{
    public partial class SwitchAssignPage : Page
    {
        public SwitchAssignPage()
        {
            InitializeComponent();
        }
    }
}
