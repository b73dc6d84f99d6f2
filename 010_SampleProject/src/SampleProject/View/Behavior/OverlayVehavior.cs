/*
 * Lets a view model show or hide an OverlayControl through a bindable bool. Each change of
 * OverlayVisiblity is copied into the overlay's ControlVisibility. Overlay must be set before
 * OverlayVisiblity changes, because the callback dereferences it without a null check.
 */
using SolveRex.UserControls;
using System.Windows;
using System.Windows.Interactivity;

namespace SampleProject.View.Behavior
{
    public class OverlayVehavior : Behavior<UIElement>
    {
        public static readonly DependencyProperty OverlayProperty =
            DependencyProperty.Register("Overlay", typeof(OverlayControl), typeof(OverlayVehavior), new PropertyMetadata());

        public static readonly DependencyProperty OverlayVisiblityProperty =
            DependencyProperty.Register("OverlayVisiblity", typeof(bool), typeof(OverlayVehavior), new FrameworkPropertyMetadata() { DefaultValue = false, PropertyChangedCallback = OverlayVisiblityPropertyChange, BindsTwoWayByDefault =  true });

        public OverlayControl Overlay
        {
            get => (OverlayControl)GetValue(OverlayProperty);
            set => SetValue(OverlayProperty, value);
        }
        public bool OverlayVisiblity
        {
            get => (bool)GetValue(OverlayVisiblityProperty);
            set => SetValue(OverlayVisiblityProperty, value);
        }


        /// <summary>
        /// Runs only when the value actually changes, so the default false never reaches the
        /// overlay. The overlay keeps its own state until the first change.
        /// </summary>
        private static void OverlayVisiblityPropertyChange(DependencyObject dpObj, DependencyPropertyChangedEventArgs e)
        {
            OverlayVehavior splashDialogVehavior = dpObj as OverlayVehavior;
            if (splashDialogVehavior != null)
            {
                splashDialogVehavior.Overlay.ControlVisibility = splashDialogVehavior.OverlayVisiblity;
            }
        }
    }
}
