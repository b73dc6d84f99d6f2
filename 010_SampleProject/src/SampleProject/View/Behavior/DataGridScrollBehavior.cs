/*
 * Keeps a DataGrid's vertical scroll position and a bindable attached double in step, in both
 * directions. Turning EnableBindingScroll on finds the ScrollViewer inside the grid's template and
 * hooks its ScrollChanged event. After that, each scroll walks up to the DataGrid and writes
 * VerticalOffset into Scroll, and writing Scroll from a binding moves the ScrollViewer. One static
 * handler serves every grid.
 */
using SolveRex.CustomControls;
using SampleProject.ViewModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Interactivity;
using System.Windows.Media;

namespace SampleProject.View.Behavior
{
    public static class DataGridScrollBehavior
    {
        public static readonly DependencyProperty EnableBindingScrollProperty =
            DependencyProperty.RegisterAttached(
                name: "EnableBindingScroll",
                propertyType: typeof(bool),
                ownerType: typeof(DataGridScrollBehavior),
                defaultMetadata: new FrameworkPropertyMetadata() { DefaultValue = false, PropertyChangedCallback = (d, e) => EnableBindingScrollChanged(d, e), BindsTwoWayByDefault = true }
                );


        /// <summary>
        /// Unlike EnableBindingScroll, this is not two-way by default, so a binding needs
        /// Mode=TwoWay to receive offsets from user scrolling.
        /// </summary>
        public static readonly DependencyProperty ScrollProperty =
                DependencyProperty.RegisterAttached(name: "Scroll",
                                                    propertyType: typeof(double),
                                                    ownerType: typeof(DataGridScrollBehavior),
                                                    defaultMetadata: new FrameworkPropertyMetadata()
                                                    { DefaultValue = 0.0, PropertyChangedCallback = (d, e) => ScrollChanged(d, e) }
                );


        public static bool GetEnableBindingScroll(DependencyObject obj) => (bool)obj.GetValue(EnableBindingScrollProperty);
        public static void SetEnableBindingScroll(DependencyObject obj, bool value) => obj.SetValue(EnableBindingScrollProperty, value);
        public static double GetScroll(DependencyObject obj) => (double)obj.GetValue(ScrollProperty);
        public static void SetScroll(DependencyObject obj, double value) => obj.SetValue(ScrollProperty, value);


        /// <summary>
        /// The handler is removed around ScrollToVerticalOffset so it is not subscribed during the
        /// call. It is then added back whether or not EnableBindingScroll is true.
        /// </summary>
        private static void ScrollChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Control viewer = sender as Control;
            if (viewer == null)
                return;


            if (!(e.NewValue is double))
                return;

            double newValue = (double)e.NewValue;

            ScrollViewer scrollViewer = GetScrollViewer(viewer);
            if (scrollViewer != null)
            {
                scrollViewer.ScrollChanged -= Viewer_ScrollChanged;
                scrollViewer.ScrollToVerticalOffset(newValue);
                scrollViewer.ScrollChanged += Viewer_ScrollChanged;
            }
        }
        /// <summary>
        /// Returns a ScrollViewer as it is. For a DataGrid it expects the template's first visual
        /// child to be a Decorator, such as a Border, whose Child is the ScrollViewer. Any other
        /// type or layout gives null.
        /// </summary>
        private static ScrollViewer GetScrollViewer(UIElement element)
        {
            if (element is ScrollViewer)
            {
                return element as ScrollViewer;
            }

            DataGrid dataGrid = element as DataGrid;

            if (element == null)
                return null;

            if (dataGrid == null)
                return null;



            // Builds the template's visuals now, so the lookup works even before the grid has been
            // laid out.
            dataGrid.ApplyTemplate();

            if (VisualTreeHelper.GetChildrenCount(dataGrid) <= 0)
                return null;

            var border = VisualTreeHelper.GetChild(dataGrid, 0) as Decorator;

            if (border == null)
                return null;

            return border.Child as ScrollViewer;
        }
        /// <summary>
        /// Climbs visual parents recursively until it finds a DataGrid, and returns null on
        /// reaching the root.
        /// </summary>
        private static DataGrid GetDataGrid(DependencyObject element)
        {
            if (element is DataGrid)
            {
                return element as DataGrid;
            }

            DependencyObject p = VisualTreeHelper.GetParent(element);
            if (p == null)
                return null;

            DataGrid parentDataGrid = p as DataGrid;
            if (parentDataGrid != null)
                return parentDataGrid;


            return GetDataGrid(p);
        }



        private static void EnableBindingScrollChanged(DependencyObject sender, DependencyPropertyChangedEventArgs e)
        {
            Control viewer = sender as Control;
            if (viewer == null)
                return;


            if (!(e.NewValue is bool))
                return;
            bool newValue = (bool)e.NewValue;



            ScrollViewer scrollViewer = GetScrollViewer(viewer);
            if (scrollViewer == null)
                return;

            // Removing first leaves at most one subscription after repeated true values, and makes
            // false detach the handler.
            scrollViewer.ScrollChanged -= Viewer_ScrollChanged;

            if (newValue)
                scrollViewer.ScrollChanged += Viewer_ScrollChanged;
        }

        private static void Viewer_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            ScrollViewer scrollViewer = sender as ScrollViewer;
            if (scrollViewer == null)
                return;


            var dataGrid = GetDataGrid(scrollViewer);
            if (dataGrid == null)
                return;

            // This also triggers ScrollChanged above with the offset the grid already has.
            SetScroll(dataGrid, scrollViewer.VerticalOffset);
        }



    }
}
