/*
 * Keeps the view model's left grid column at half the scroll viewer's width each time the viewer
 * is resized.
 */
using System.Windows;
using System.Windows.Controls;
using SampleProject.ViewModel.AnalogInput;

namespace SampleProject.View.AnalogInput
{
    /// <summary>
    /// Interaction logic for AnalogInputPage.xaml
    /// </summary>
    public partial class AnalogInputPage : Page
    {
        public AnalogInputPage()
        {
            InitializeComponent();
        }

        #region Event_Handler
        private void ScrollViewer_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is ScrollViewer scrollViewer)
            {
                // For example, an ActualWidth of 802 gives 800, so the left column is set to 400.
                var width = scrollViewer.ActualWidth - 2;
                ((AnalogInputPageVm)DataContext).GridColWidthLeft = new GridLength(width * 0.5);
            }
        }
        #endregion
    }
}
