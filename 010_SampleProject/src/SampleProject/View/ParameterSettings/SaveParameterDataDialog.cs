/*
 * Code-behind for a save page that, on load, switches its hosting DialogWindow to a fixed starting
 * size.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// SaveParameterDataDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class SaveParameterDataDialog : Page
    {
        public SaveParameterDataDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var parent = TreeHelper.FindVisualParent<DialogWindow>(this);

            // Manual comes first so the explicit sizes below, not the content, decide the window
            // size.
            parent.SizeToContent = SizeToContent.Manual;
            int width = 900;
            int height = 600;
            parent.Width = width;
            parent.Height = height;
            // The minimums equal the starting size, so the window cannot be made smaller than 900
            // by 600.
            parent.MinWidth = width;
            parent.MinHeight = height;
        }
    }
}
