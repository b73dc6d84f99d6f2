/*
 * Code-behind that sizes layout from measured widths. Each StackPanel size change sets the jog,
 * step and common left columns in the view model to half the panel width. After every layout pass
 * ScrollArea is matched to the ScrollViewer, less 16 pixels while the vertical scroll bar shows. A
 * button preview handler swallows every key except Escape.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using SolveRex.CustomControls;

namespace SampleProject.View.TrialRun
{
    /// <summary>
    /// TrialRunPage.xaml の相互作用ロジック
    /// </summary>
    public partial class TrialRunPage : Page
    {
        public TrialRunPage()
        {
            InitializeComponent();
        }
        private void Grid_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            if (sender is StackPanel)
            {
                StackPanel grid = (sender as StackPanel);
                var width = grid.ActualWidth - 2;

                // Jog, step and common sections all receive the same half-width value, so a
                // 502-pixel panel sets each left column to 250 pixels.
                ViewModel.TrialRun.TrialRunPageVm vm = (DataContext as ViewModel.TrialRun.TrialRunPageVm);
                vm.GridColWidthLeftJog = new GridLength(width * 0.5, GridUnitType.Pixel);
                vm.GridColWidthLeftStep = new GridLength(width * 0.5, GridUnitType.Pixel);
                vm.GridColWidthLeftCommon = new GridLength(width * 0.5, GridUnitType.Pixel);
            }
        }

        private void ScrollViewer_LayoutUpdated(object sender, EventArgs e)
        {
            if (ScrollViewer.ComputedVerticalScrollBarVisibility == Visibility.Visible)
            {
                // A 200-pixel viewer with its scroll bar visible leaves 184 pixels; anything under
                // 16 is clamped to 0 below.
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
            // Handling the tunnelling event keeps the bubbling KeyDown from firing, so keys such
            // as Space or Enter cannot activate the button; Escape passes through.
            if (e.Key != Key.Escape) e.Handled = true;
        }
    }
}
