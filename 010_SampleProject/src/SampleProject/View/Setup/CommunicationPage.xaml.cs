/*
 * Code-behind that sets the view model's left column width to half the width of the StackPanel
 * whose size changed.
 */
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.View.Setup
{
    /// <summary>
    /// CommunicationPage.xaml の相互作用ロジック
    /// </summary>
    public partial class CommunicationPage : Page
    {
        public CommunicationPage()
        {
            InitializeComponent();
        }
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel)
            {
                StackPanel grid = (sender as StackPanel);
                // The 2-pixel deduction comes first: an ActualWidth of 302 gives (302 - 2) * 0.5 =
                // 150 pixels.
                var width = grid.ActualWidth-2;
                (DataContext as ViewModel.Setup.CommunicationPageVm).GridColWidthLeft = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }
    }
}
