/*
 * A WPF popup whose own IsOpen is forwarded to the base popup and that stays shown only while its
 * placement target can be seen. The target's window must be active and not minimized, every
 * Expander above the popup must be expanded, and the target's top edge must lie inside the nearest
 * scroll viewer's viewport. Setting IsOpenMode to true hooks window, scroll and expander events,
 * and each of them calls ControlPopupOpen to re-check and set IsOpen. Moves and scrolls re-place
 * the popup by nudging HorizontalOffset. Opening starts an optional auto-close timer and a 500 ms
 * re-placement timer.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Threading;

namespace SolveRex.CustomControls
{
    public class CustomPopup : Popup
    {
        /// <summary>
        /// Shadows Popup.IsOpen; the change callback copies each new value to the base property,
        /// which is what actually shows or hides the popup.
        /// </summary>
        public static readonly DependencyProperty IsOpenProperty = DependencyProperty.Register(nameof(IsOpen), typeof(bool), typeof(CustomPopup), new PropertyMetadata(false, new PropertyChangedCallback(IsOpenPropertyChanged)));
        /// <summary>
        /// Milliseconds before an automatic close, read once in OnOpened and only when IsAutoClose
        /// is true.
        /// </summary>
        public static readonly DependencyProperty AutoCloseTimeProperty = DependencyProperty.Register(nameof(AutoCloseTime), typeof(int), typeof(CustomPopup), new PropertyMetadata(1500));
        public static readonly DependencyProperty IsAutoCloseProperty = DependencyProperty.Register(nameof(IsAutoClose), typeof(bool), typeof(CustomPopup), new PropertyMetadata(false));
        /// <summary>
        /// True means the popup should track its target and show whenever the target is visible;
        /// false makes ControlPopupOpen close it.
        /// </summary>
        public static readonly DependencyProperty IsOpenModeProperty = DependencyProperty.Register(nameof(IsOpenMode), typeof(bool), typeof(CustomPopup), new PropertyMetadata(false, new PropertyChangedCallback(IsOpenModePropertyChanged)));

        /// <summary>
        /// Found lazily by a visual-tree walk and kept once found, so the walk repeats only while
        /// none has been found.
        /// </summary>
        private ScrollViewer ownerScrollViewer = null;
        private List<Expander> ownerExpanders = null;
        /// <summary>
        /// Taken from PlacementTarget; its window position is compared with the scroll viewer's to
        /// decide visibility.
        /// </summary>
        private Grid ownerDockGrid = null;
        private Window ownerWindow = null;

        /// <summary>
        /// Private static field read through reflection; null when no such field exists, in which
        /// case the alignment override is skipped.
        /// </summary>
        private static readonly FieldInfo MenuDropAlignmentField = typeof(SystemParameters).GetField("_menuDropAlignment", BindingFlags.NonPublic | BindingFlags.Static);

        private DispatcherTimer timer;
        private DispatcherTimer popupControlTimer;
        /// <summary>
        /// Set when a scroll happened; the 500 ms timer re-places the popup once and clears it.
        /// </summary>
        private bool isUpdate = false;

        public bool IsOpen
        {
            get => (bool)GetValue(IsOpenProperty);
            set => SetValue(IsOpenProperty, value);
        }

        public int AutoCloseTime
        {
            get => (int)GetValue(AutoCloseTimeProperty);
            set => SetValue(AutoCloseTimeProperty, value);
        }

        public bool IsOpenMode
        {
            get => (bool)GetValue(IsOpenModeProperty);
            set => SetValue(IsOpenModeProperty, value);
        }

        public bool IsAutoClose
        {
            get => (bool)GetValue(IsAutoCloseProperty);
            set => SetValue(IsAutoCloseProperty, value);
        }

        protected override void OnOpened(EventArgs e)
        {
            // A timer left over from an earlier opening is stopped first, so each opening restarts
            // the full countdown.
            timer?.Stop();
            timer = null;

            if (IsAutoClose)
            {
                timer = new DispatcherTimer(DispatcherPriority.Normal);
                timer.Interval = TimeSpan.FromMilliseconds(AutoCloseTime);
                timer.Tick += Timer_Tick;
                timer.Start();
            }

            popupControlTimer = new DispatcherTimer(DispatcherPriority.Normal);
            popupControlTimer.Interval = TimeSpan.FromMilliseconds(500);
            popupControlTimer.Tick += PopupControlTimer_Tick;
            popupControlTimer.Start();

            base.OnOpened(e);
        }

        protected override void OnClosed(EventArgs e)
        {
            // The base popup can close on its own while this IsOpen is still true. Resetting it
            // keeps the two in step, so a later set to true is a real change and fires the
            // callback again.
            if (IsOpen == true)
            {
                IsOpen = false;
            }

            popupControlTimer?.Stop();
            popupControlTimer = null;

            base.OnClosed(e);
        }

        private static void IsOpenModePropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            CustomPopup popup = d as CustomPopup;
            if (popup == null) return;

            // The placement target is stored as the grid before the null check, so a null target
            // also clears ownerDockGrid.
            UIElement placementTargetElement = popup.PlacementTarget;
            popup.ownerDockGrid = (Grid)placementTargetElement;
            if (placementTargetElement == null) return;

            Window placementTargetWindow = Window.GetWindow(placementTargetElement);
            popup.ownerWindow = placementTargetWindow;

            if (popup.ownerScrollViewer == null)
            {
                // When the popup sits inside a DataGrid, the search restarts upward from the
                // DataGrid itself. This passes over any scroll viewer between the popup and the
                // grid and takes one that encloses the grid.
                DataGrid _DataGrid = popup.GetDependencyObjectFromVisualTree(popup, typeof(DataGrid)) as DataGrid;
                if (_DataGrid != null)
                {
                    popup.ownerScrollViewer = popup.GetDependencyObjectFromVisualTree(_DataGrid, typeof(ScrollViewer)) as ScrollViewer;
                }
                else
                {
                    popup.ownerScrollViewer = popup.GetDependencyObjectFromVisualTree(popup, typeof(ScrollViewer)) as ScrollViewer;
                }
            }

            if (popup.ownerExpanders == null)
            {
                List<DependencyObject> _Expanders = popup.GetDependencyObjectListFromVisualTree(popup, typeof(Expander));
                // The list helper never returns null, so this always stores a list, possibly
                // empty, and the walk is not repeated.
                if (_Expanders != null)
                {
                    popup.ownerExpanders = new List<Expander>();
                    foreach (var item in _Expanders)
                    {
                        popup.ownerExpanders.Add((Expander)item);
                    }
                }
            }

            // Leaving tracking mode unhooks everything hooked below. The handlers are instance
            // methods, so removal matches the same delegates.
            if (e.OldValue != null && ((bool)e.OldValue) == true)
            {
                if (placementTargetWindow != null)
                {
                    placementTargetWindow.LocationChanged -= popup.OnFollowWindowChanged;
                    placementTargetWindow.SizeChanged -= popup.OnFollowWindowChanged;

                    placementTargetWindow.Deactivated -= popup.OnActivaWindowChanged;
                    placementTargetWindow.Activated -= popup.OnActivaWindowChanged;

                    placementTargetWindow.StateChanged -= popup.OnWindowStateChanged;
                }

                if (popup.ownerScrollViewer != null)
                {
                    popup.ownerScrollViewer.ScrollChanged -= popup.OnScrollChanged;
                }

                if (popup.ownerExpanders != null)
                {
                    foreach (var item in popup.ownerExpanders)
                    {
                        item.Expanded -= popup.OnExpandedChanged;
                        item.Collapsed -= popup.OnExpandedChanged;
                    }
                }
            }

            if (e.NewValue != null && ((bool)e.NewValue) == true)
            {
                if (placementTargetWindow != null)
                {
                    placementTargetWindow.LocationChanged += popup.OnFollowWindowChanged;
                    placementTargetWindow.SizeChanged += popup.OnFollowWindowChanged;

                    placementTargetWindow.Deactivated += popup.OnActivaWindowChanged;
                    placementTargetWindow.Activated += popup.OnActivaWindowChanged;

                    placementTargetWindow.StateChanged += popup.OnWindowStateChanged;
                }

                if (popup.ownerScrollViewer != null)
                {
                    popup.ownerScrollViewer.ScrollChanged += popup.OnScrollChanged;
                }

                if (popup.ownerExpanders != null)
                {
                    foreach (var item in popup.ownerExpanders)
                    {
                        item.Expanded += popup.OnExpandedChanged;
                        item.Collapsed += popup.OnExpandedChanged;
                    }
                }
            }

            // Runs for both directions; when IsOpenMode became false this closes the popup.
            popup.ControlPopupOpen();
        }

        private static void IsOpenPropertyChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            CustomPopup popup = d as CustomPopup;
            if (popup != null)
            {
                // The field is static and process-wide, so forcing left alignment here affects
                // every popup and menu in the application, not only this one.
                if (SystemParameters.MenuDropAlignment && MenuDropAlignmentField != null)
                {
                    MenuDropAlignmentField.SetValue(null, false);
                }

                // Casting to Popup reaches the hidden base IsOpen instead of recursing into this
                // class's property.
                Popup _popup = popup;
                _popup.IsOpen = (bool)e.NewValue;
            }
        }

        private void OnActivaWindowChanged(object sender, EventArgs e)
        {
            ControlPopupOpen();
        }

        private void OnWindowStateChanged(object sender, EventArgs e)
        {
            ControlPopupOpen();
        }

        private void OnExpandedChanged(object sender, EventArgs e)
        {
            ControlPopupOpen();
        }

        /// <summary>
        /// A popup does not follow its window on its own. Bumping HorizontalOffset up by one and
        /// back leaves the value unchanged but makes the popup recompute its screen position
        /// against the target.
        /// </summary>
        private void OnFollowWindowChanged(object sender, EventArgs e)
        {
            double _offset = HorizontalOffset;
            HorizontalOffset = _offset + 1;
            HorizontalOffset = _offset;
        }

        private void OnScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            ControlPopupOpen();
            // Set after the check so the next timer tick re-places the popup once more after
            // scrolling settles.
            isUpdate = true;
        }

        /// <summary>
        /// Checks run in order, and the first one that fails sets IsOpen to false and returns.
        /// Passing every check opens the popup.
        /// </summary>
        private void ControlPopupOpen()
        {
            UIElement placementTargetElement = PlacementTarget;
            if (placementTargetElement == null) return;

            // A target that is not a Grid leaves the previously stored grid in place.
            Grid _grid = placementTargetElement as Grid;
            if (_grid != null)
            {
                ownerDockGrid = _grid;
            }

            if (IsOpenMode == false)
            {
                IsOpen = false;
                return;
            }

            Window placementTargetWindow = Window.GetWindow(placementTargetElement);
            ownerWindow = placementTargetWindow;

            if (ownerWindow == null)
            {
                IsOpen = false;
                return;
            }

            if (ownerWindow.WindowState == WindowState.Minimized)
            {
                IsOpen = false;
                return;
            }

            // A deactivated window hides the popup, and the Activated handler brings it back
            // through this same method.
            if (ownerWindow.IsActive == false)
            {
                IsOpen = false;
                return;
            }

            if (ownerScrollViewer == null)
            {
                DataGrid _DataGrid = GetDependencyObjectFromVisualTree(this, typeof(DataGrid)) as DataGrid;
                if (_DataGrid != null)
                {
                    ownerScrollViewer = GetDependencyObjectFromVisualTree(_DataGrid, typeof(ScrollViewer)) as ScrollViewer;
                }
                else
                {
                    ownerScrollViewer = GetDependencyObjectFromVisualTree(this, typeof(ScrollViewer)) as ScrollViewer;
                }
            }

            if (ownerExpanders == null)
            {
                List<DependencyObject> _Expanders = GetDependencyObjectListFromVisualTree(this, typeof(Expander));
                if (_Expanders != null)
                {
                    ownerExpanders = new List<Expander>();
                    foreach (var item in _Expanders)
                    {
                        ownerExpanders.Add((Expander)item);
                    }
                }
            }

            // Any collapsed Expander ancestor hides the popup, because the target inside it cannot
            // be seen.
            if (ownerExpanders != null && ownerExpanders.Count > 0)
            {
                foreach (var item in ownerExpanders)
                {
                    if (item.IsExpanded == false)
                    {
                        IsOpen = false;
                        return;
                    }
                }
            }

            if (ownerScrollViewer != null)
            {
                // Both points are in window coordinates, so their difference is the grid's top
                // edge measured from the scroll viewer's top.
                Point _gridPoint = ownerDockGrid.TranslatePoint(new Point(0, 0), ownerWindow);
                Point _scrollPoint = ownerScrollViewer.TranslatePoint(new Point(0, 0), ownerWindow);

                double _offset = HorizontalOffset;
                HorizontalOffset = _offset + 1;
                HorizontalOffset = _offset;

                // Example: the grid top is at Y 350, the scroll top at 100 and the viewport is 200
                // high, giving a height of 250 > 200, so the popup closes. With the grid at 150
                // the height is 50 and the popup opens. A grid scrolled above the viewport gives a
                // negative height and also closes it.
                double _height = _gridPoint.Y - _scrollPoint.Y;
                double _percent = _height / ownerScrollViewer.ViewportHeight;

                if (_height > ownerScrollViewer.ViewportHeight || _height < 0)
                {
                    IsOpen = false;
                }
                else
                {
                    IsOpen = true;
                }
            }
            else
            {
                // With no scroll viewer, only the window and expander checks decide.
                IsOpen = true;
            }
        }

        /// <summary>
        /// Checks the start object itself before walking parents. Returns the first match, which is
        /// the nearest, or null once the root is passed.
        /// </summary>
        private DependencyObject GetDependencyObjectFromVisualTree(DependencyObject startObject, Type type)
        {
            DependencyObject parent = startObject;
            while (parent != null)
            {
                if (type.IsInstanceOfType(parent))
                {
                    break;
                }
                else
                {
                    parent = VisualTreeHelper.GetParent(parent);
                }
            }
            return parent;
        }

        /// <summary>
        /// Collects every match from the start object to the root, nearest first. Returns an empty
        /// list rather than null when nothing matches.
        /// </summary>
        private List<DependencyObject> GetDependencyObjectListFromVisualTree(DependencyObject startObject, Type type)
        {
            List<DependencyObject> ancestors = new List<DependencyObject>();

            DependencyObject parent = startObject;
            while (parent != null)
            {
                if (type.IsInstanceOfType(parent))
                {
                    ancestors.Add(parent);
                }

                parent = VisualTreeHelper.GetParent(parent);
            }

            return ancestors;
        }

        private void PopupControlTimer_Tick(object sender, EventArgs e)
        {
            // Does nothing while closed or when no scroll has happened since the last tick.
            if (IsOpen == false) return;

            if (isUpdate == false) return;

            double _offset = HorizontalOffset;
            HorizontalOffset = _offset + 1;
            HorizontalOffset = _offset;
            isUpdate = false;
        }

        private void Timer_Tick(object sender, EventArgs e)
        {
            // The timer is stopped and cleared before closing, so it fires at most once per
            // opening.
            if (timer != null)
            {
                timer.Stop();
                timer = null;
                IsOpen = false;
            }
        }
    }
}
