/*
 * Code-behind for the life assessment page; it only loads its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.TroubleShooting
{
    public partial class LifeAssessmentPage : Page
    {
        public LifeAssessmentPage()
        {
            InitializeComponent();
        }
    }
}
