/*
 * Connects a Window to its view model. When OwnerWindow is set, the window's DataContext, which
 * must be a WindowVmBase, receives a reference to the window. That view model then gets Shown
 * after the first render and Closing when the window starts to close.
 */
using System;
using System.Windows;
using System.Windows.Interactivity;

namespace SampleProject.View.Behavior
{
    public class WindowBehavior : Behavior<UIElement>
    {
        public static readonly DependencyProperty OwnerWindowProperty =
            DependencyProperty.Register("OwnerWindow", typeof(Window), typeof(WindowBehavior), new FrameworkPropertyMetadata() { BindsTwoWayByDefault = false, DefaultValue = null, SubPropertiesDoNotAffectRender = true, PropertyChangedCallback = OwnerWindowPropertyChange });



        public Window OwnerWindow
        {
            get { return (Window)GetValue(OwnerWindowProperty); }
            set { SetValue(OwnerWindowProperty, value); }
        }


        private static void OwnerWindowPropertyChange(DependencyObject dpObj, DependencyPropertyChangedEventArgs e)
        {
            WindowBehavior windowBehavior = dpObj as WindowBehavior;
            if (windowBehavior != null)
            {
                // The cast throws if the DataContext is not a WindowVmBase, so the DataContext
                // must be assigned before OwnerWindow is bound.
                var winVm = (ViewModel.WindowVmBase)windowBehavior.OwnerWindow.DataContext;
                winVm.OwnerWindow = windowBehavior.OwnerWindow;
                windowBehavior.OwnerWindow.ContentRendered +=
                    (object sender, EventArgs args) => {
                        ((ViewModel.WindowVmBase)windowBehavior.OwnerWindow.DataContext).Shown();
                    };

                // The Closing arguments are passed on, so the view model can cancel the close by
                // setting Cancel. Both handlers read DataContext when the event fires, not the
                // view model captured above.
                windowBehavior.OwnerWindow.Closing +=
                   (object sender, System.ComponentModel.CancelEventArgs args) =>
                   {
                       ((ViewModel.WindowVmBase)windowBehavior.OwnerWindow.DataContext).Closing(args);
                   };
            }
        }
    }
}
