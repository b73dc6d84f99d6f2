/*
 * Code-behind that sizes layout from live measurements: half the StackPanel width goes to the view
 * model's left column, and ScrollArea's width tracks the ScrollViewer, minus 16 pixels while its
 * vertical scroll bar is shown. Key presses other than Escape are marked handled in a button's
 * preview handler, so the button never acts on them.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SampleProject.View.TrialRun
{
    /// <summary>
    /// LimitSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class LimitSettingPage : Page
    {
        public LimitSettingPage()
        {
            InitializeComponent();
        }
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel)
            {
                StackPanel grid = (sender as StackPanel);
                var width = grid.ActualWidth - 2;
                (DataContext as ViewModel.TrialRun.LimitSettingPageVm).GridColWidthLeft = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }

        private void ScrollViewer_LayoutUpdated(object sender, EventArgs e)
        {
            if (ScrollViewer.ComputedVerticalScrollBarVisibility == Visibility.Visible)
            {
                // With the scroll bar visible, a 300-pixel viewer gives a 284-pixel ScrollArea;
                // widths under 16 clamp to 0, since a negative Width is invalid.
                double width = ScrollViewer.ActualWidth - 16;

                if (width < 0)
                {
                    ScrollArea.Width = 0;
                }
                else
                {
                    ScrollArea.Width = width;
                }
            }
            else
            {
                ScrollArea.Width = ScrollViewer.ActualWidth;
            }
        }
        private void Button_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key != Key.Escape) e.Handled = true;
        }
    }
}
