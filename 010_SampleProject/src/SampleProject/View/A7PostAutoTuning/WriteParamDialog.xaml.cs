/*
 * On load, sets the minimum and starting size of whatever Window hosts this page.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;


namespace SampleProject.View.A7PostAutoTuning
{
    public partial class WriteParamDialog : Page
    {
        public WriteParamDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
                Window window = TreeHelper.FindVisualParent<Window>(this);
        
                window.MinWidth = 550;
                window.MinHeight = 340;
                window.Height = 640;
                // Set last: width follows the content while the explicit 640 height and the
                // minimums stay in force.
                window.SizeToContent = SizeToContent.Width;
        }
    }
}
