/*
 * Code-behind for the safety measurement page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.SafetySettings
{
    public partial class SafetyMeasurementPage : Page
    {
        public SafetyMeasurementPage()
        {
            InitializeComponent();
        }
    }
}
