using System.Windows.Controls;

namespace SampleProject.View.Setup
{
    public partial class WarningLevelPage : Page
    {
        public WarningLevelPage()
        {
            InitializeComponent();
        }
    }
}
