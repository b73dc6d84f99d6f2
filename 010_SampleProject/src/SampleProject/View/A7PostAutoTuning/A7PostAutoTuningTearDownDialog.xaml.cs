/*
 * Once the page loads, finds its hosting Window in the visual tree and locks it at 420 pixels
 * wide, with width, minimum and maximum all equal and resizing turned off.
 */
using System.Windows;
using System.Windows.Controls;
using SolveRex.Utilities.Helpers;

namespace SampleProject.View.A7PostAutoTuning
{
    /// <summary>
    /// A7PostAutoTuningTearDownDialog.xaml の相互作用ロジック
    /// </summary>
    public partial class A7PostAutoTuningTearDownDialog : Page
    {
        public A7PostAutoTuningTearDownDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            // Done on Loaded because the page only has a visual parent once it is in the tree.
            Window window = TreeHelper.FindVisualParent<Window>(this);
            window.Width = 420;
            window.MaxWidth = 420;
            window.MinWidth = 420;
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}
