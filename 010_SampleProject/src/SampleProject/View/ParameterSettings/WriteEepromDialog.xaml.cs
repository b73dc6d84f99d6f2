/*
 * Once loaded, sizes the host window: a minimum of 550 by 340 and a height of 640.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.ParameterSettings
{
    /// <summary>
    /// WriteEepromDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class WriteEepromDialog : Page
    {
        public WriteEepromDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            var window = TreeHelper.FindVisualParent<Window>(this);
            window.MinWidth = 550;
            window.MinHeight = 340;
            window.Height = 640;
            // The height stays fixed at 640, while the window fits only its width to the content.
            window.SizeToContent = SizeToContent.Width;
        }
    }
}
