/*
 * Code-behind that keeps ScrollArea as wide as the ScrollViewer, reserving 16 pixels whenever the
 * vertical scroll bar is computed visible, and blocks every key but Escape from reaching buttons
 * that use its preview handler.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SampleProject.View.TrialRun
{
    /// <summary>
    /// ZphaseSearchPage.xaml の相互作用ロジック
    /// </summary>
    public partial class ZphaseSearchPage : Page
    {
        public ZphaseSearchPage()
        {
            InitializeComponent();
        }

        private void ScrollViewer_LayoutUpdated(object sender, EventArgs e)
        {
            if (ScrollViewer.ComputedVerticalScrollBarVisibility == Visibility.Visible)
            {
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
                // LayoutUpdated fires after each layout pass, so once the scroll bar hides, the
                // next pass restores the full width.
                ScrollArea.Width = ScrollViewer.ActualWidth;
            }
        }
        private void Button_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (e.Key != Key.Escape) e.Handled = true;
        }
    }
}
