using System.Windows.Controls;

namespace SampleProject.View.SafetySettings
{
    public partial class SafetyGraphPage : Page
    {
        public SafetyGraphPage()
        {
            InitializeComponent();
        }
    }
}
