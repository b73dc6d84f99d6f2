/*
 * Code-behind for a page whose content comes entirely from its XAML.
 */
using System.Windows.Controls;

namespace SampleProject.View.A6Tuning
{
    public partial class AutoAdjustmentA6SelectorPage : Page
    {
        public AutoAdjustmentA6SelectorPage()
        {
            InitializeComponent();
        }
    }
}
