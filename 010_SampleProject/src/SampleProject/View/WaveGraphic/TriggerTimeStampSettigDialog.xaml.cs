/*
 * Disables resizing of the window hosting the trigger timing page once the page loads. No size
 * bounds are set, so the window keeps whatever size it opens with.
 */
using SolveRex.Utilities.Helpers;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.WaveGraphic
{
    /// <summary>
    /// トリガータイミングを定義する
    /// </summary>
    public partial class TriggerTimeStampSettigDialog : Page
    {
        public TriggerTimeStampSettigDialog()
        {
            InitializeComponent();
        }

        private void Page_Loaded(object sender, RoutedEventArgs e)
        {
            Window window = TreeHelper.FindVisualParent<Window>(this);
            window.ResizeMode = ResizeMode.NoResize;
        }
    }
}
