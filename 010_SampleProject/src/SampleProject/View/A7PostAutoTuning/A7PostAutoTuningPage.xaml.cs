/*
 * Code-behind for a page whose right-hand grid holds two expandable areas, the graph expander's
 * row 0 and the monitor expander's row 2. Expanding an area gives its row a star height with a
 * 128-pixel floor, and collapsing it pins the row at 44 pixels. An infinite MaxHeight marks a
 * freed row, and the expand handlers read this mark on the other row. The category frame drops its
 * back entry after each navigation.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Navigation;
using SampleProject.Properties;

namespace SampleProject.View.A7PostAutoTuning
{
    public partial class A7PostAutoTuningPage : Page
    {
        public A7PostAutoTuningPage()
        {
            InitializeComponent();
        }

        private void CategoryFrame_Navigated(object sender, NavigationEventArgs e)
        {
            Frame frame = sender as Frame;
            // Removing the back entry after every navigation keeps the frame's journal from
            // growing.
            frame?.NavigationService.RemoveBackEntry();
        }

        private void GraphExpander_Expanded(object sender, RoutedEventArgs e)
        {
            ParentAreaToFree(rightGrid.RowDefinitions[0]);
            RowDefinition row = rightGrid.RowDefinitions[2];
            // An infinite MaxHeight means row 2 is freed rather than pinned, so both rows split
            // the spare height 1* to 1*; a pinned row keeps its 44 pixels.
            if (double.IsInfinity(row.MaxHeight))
            {
                row.Height = new GridLength(1, GridUnitType.Star);
            }
        }

        private void GraphExpander_Collapsed(object sender, RoutedEventArgs e)
        {
            // Collapsed is a routed event and can bubble up from a nested expander while this one
            // stays open, so row 0 only shrinks when the graph expander itself is closed.
            if (!GraphExpander.IsExpanded)
            {
                ParentAreaToMinimum(rightGrid.RowDefinitions[0]);
            }
        }

        private void MonitorExpander_Expanded(object sender, RoutedEventArgs e)
        {
            ParentAreaToFree(rightGrid.RowDefinitions[2]);
            RowDefinition row = rightGrid.RowDefinitions[0];
            if (double.IsInfinity(row.MaxHeight))
            {
                row.Height = new GridLength(1, GridUnitType.Star);
            }
        }

        private void MonitorExpander_Collapsed(object sender, RoutedEventArgs e)
        {
            ParentAreaToMinimum(rightGrid.RowDefinitions[2]);
        }

        private void ParentAreaToFree(RowDefinition targetRow)
        {
            // An infinite MaxHeight is the freed-row mark the expand handlers test.
            targetRow.MinHeight = 128;
            targetRow.MaxHeight = double.PositiveInfinity;
            targetRow.Height = new GridLength(1, GridUnitType.Star);
        }

        private void ParentAreaToMinimum(RowDefinition targetRow)
        {
            // Setting Min, Max and Height to 44 stops star sizing from stretching the row, and the
            // finite MaxHeight marks it as pinned.
            targetRow.MinHeight = 44;
            targetRow.MaxHeight = 44;
            targetRow.Height = new GridLength(44);
        }
    }
}
