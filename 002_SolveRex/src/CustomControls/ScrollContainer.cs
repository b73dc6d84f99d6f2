/*
 * Provides a content host whose template supplies a ScrollViewer and two buttons that scroll it
 * horizontally by a fixed step with an animation. The ScrollViewer's HorizontalOffset is read-only
 * and can't be animated directly. Each step therefore animates a private dependency property on
 * the container, and that property's change callback moves the ScrollViewer to each animated
 * value. Every ScrollChanged event re-evaluates which buttons are enabled, so the left button is
 * off at the left edge and the right button is off at the right edge.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media.Animation;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// スクロール出来る領域を定義するコンポーネント。
    /// </summary>
    [TemplatePart(Name = ScrollViewerTemplateName, Type = typeof (ScrollViewer))]
    [TemplatePart(Name = LeftButtonTemplateName, Type = typeof(Button))]
    [TemplatePart(Name = RightButtonTemplateName, Type = typeof(Button))]
    public class ScrollContainer : ContentControl
    {
        /// <summary>
        /// Template part names; a template must use these names for scrolling and the buttons to be
        /// wired.
        /// </summary>
        const string ScrollViewerTemplateName = "PART_ScrollViewer";
        const string LeftButtonTemplateName = "PART_LeftButton";
        const string RightButtonTemplateName = "PART_RightButton";

        /// <summary>
        /// Default step is 50 device-independent pixels per button click.
        /// </summary>
        public static readonly DependencyProperty OffsetDeltaProperty = DependencyProperty.Register(
        "OffsetDelta",
        typeof(double),
        typeof(ScrollContainer),
        new PropertyMetadata(50.0));

        /// <summary>
        /// Duration of one animated step in milliseconds, default 200.
        /// </summary>
        public static readonly DependencyProperty ScrollDurationProperty = DependencyProperty.Register(
        "ScrollDuration",
        typeof(int),
        typeof(ScrollContainer),
        new PropertyMetadata(200));

        /// <summary>
        /// Animation target only: ScrollToPosition animates this value and OnHorizontalChanged
        /// forwards each new value to the ScrollViewer.
        /// </summary>
        public static readonly DependencyProperty CurrentHorizontalOffsetProperty = DependencyProperty.Register(
        "CurrentHorizontalOffsetOffset",
        typeof(double),
        typeof(ScrollContainer),
        new PropertyMetadata(OnHorizontalChanged));

        static ScrollContainer()
        {
            // Makes the control use the default style keyed by its own type rather than
            // ContentControl's.
            DefaultStyleKeyProperty.OverrideMetadata(typeof(ScrollContainer), new FrameworkPropertyMetadata(typeof(ScrollContainer)));
        }

        /// <summary>
        /// もっと右、もっと左を押した場合にスクロールする移動量
        /// </summary>
        public double OffsetDelta
        {
            get { return (double)GetValue(OffsetDeltaProperty); }
            set { SetValue(OffsetDeltaProperty, value); }
        }


        /// <summary>
        /// もっと右、もっと左を押した場合にスクロールする時間
        /// </summary>
        public int ScrollDuration
        {
            get { return (int)GetValue(ScrollDurationProperty); }
            set { SetValue(ScrollDurationProperty, value); }
        }

        private double CurrentHorizontalOffset
        {
            get { return (double)GetValue(CurrentHorizontalOffsetProperty); }
            set { SetValue(CurrentHorizontalOffsetProperty, value); }
        }

        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();

            ScrollViewer scrollViewer = Template.FindName(ScrollViewerTemplateName, this) as ScrollViewer;
            if (scrollViewer != null)
            {
                scrollViewer.ScrollChanged += new ScrollChangedEventHandler(ScrollViewer_ScrollChanged);
                // Marking boundary feedback as handled stops WPF from shifting the window when a
                // touch pan runs past the end of the content.
                scrollViewer.ManipulationBoundaryFeedback += new EventHandler<ManipulationBoundaryFeedbackEventArgs>(ScrollViewer_ManipulationBoundaryFeedback);
            }


            Button left = Template.FindName(LeftButtonTemplateName, this) as Button;
            if (left != null)
            {
                // Left scrolls by minus OffsetDelta, right by plus; the delta is read at click
                // time, so later changes to OffsetDelta take effect.
                left.Click += (s, ev) => ScrollOffset(-OffsetDelta);
            }

            Button right = Template.FindName(RightButtonTemplateName, this) as Button;
            if (right != null)
            {
                right.Click += (s, ev) => ScrollOffset(OffsetDelta);
            }
        }

        /// <summary>
        /// Jumps without animation; does nothing if the template has no ScrollViewer part.
        /// </summary>
        public void ScrollToLeftEnd()
        {
            ScrollViewer scrollViewer = Template.FindName(ScrollViewerTemplateName, this) as ScrollViewer;
            if (scrollViewer == null)
                return;

            scrollViewer.ScrollToLeftEnd();
        }

        public void ScrollToRightEnd()
        {
            ScrollViewer scrollViewer = Template.FindName(ScrollViewerTemplateName, this) as ScrollViewer;
            if (scrollViewer == null)
                return;

            scrollViewer.ScrollToRightEnd();
        }

        /// <summary>
        /// Runs for each value the step animation produces, so the ScrollViewer follows the
        /// animated value.
        /// </summary>
        private static void OnHorizontalChanged(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            ScrollContainer target = d as ScrollContainer;
            if (target != null)
            {
                ScrollViewer scroller = (ScrollViewer)target.Template.FindName(ScrollViewerTemplateName, target);
                scroller.ScrollToHorizontalOffset((double)e.NewValue);
            }
        }

        void ScrollViewer_ManipulationBoundaryFeedback(object sender, ManipulationBoundaryFeedbackEventArgs e)
        {
            e.Handled = true;
        }

        private void ScrollViewer_ScrollChanged(object sender, ScrollChangedEventArgs e)
        {
            this.ResetIsEnable();
        }

        private void ScrollOffset(double delta)
        {
            ScrollViewer scrollViewer = Template.FindName(ScrollViewerTemplateName, this) as ScrollViewer;
            if (scrollViewer != null)
            {
                // For example, at offset 120 with the default delta, right targets 170 and left
                // targets 70.
                double dest = scrollViewer.HorizontalOffset + delta;
                ScrollToPosition(dest, scrollViewer);
            }
        }


        private void ScrollToPosition(double x, ScrollViewer scrollViewer)
        {
            DoubleAnimation horizonAnim = new DoubleAnimation();
            // Starting from the real offset rather than the stored animated value keeps a step
            // correct after the user has scrolled by touch or by the end methods.
            horizonAnim.From = scrollViewer.HorizontalOffset;
            horizonAnim.To = x;
            horizonAnim.Duration = new Duration(TimeSpan.FromMilliseconds(ScrollDuration));


            Storyboard destSb = new Storyboard();
            destSb.Children.Add(horizonAnim);

            Storyboard.SetTarget(horizonAnim, this);
            Storyboard.SetTargetProperty(horizonAnim, new PropertyPath(CurrentHorizontalOffsetProperty));

            destSb.Begin();
        }

        private void ResetIsEnable()
        {
            if (DesignerProperties.GetIsInDesignMode(this))
                return;

            ScrollViewer scrollViewer = Template.FindName(ScrollViewerTemplateName, this) as ScrollViewer;

            Button leftBtn = Template.FindName(LeftButtonTemplateName, this) as Button;
            Button rightBtn = Template.FindName(RightButtonTemplateName, this) as Button;
            if (leftBtn != null && rightBtn != null && scrollViewer != null)
            {
                // Exact comparison: with ScrollableWidth 300, the right button stays enabled until
                // the offset reaches exactly 300; when content fits, ScrollableWidth and offset
                // are both 0 and both buttons are disabled.
                if (scrollViewer.ScrollableWidth == scrollViewer.HorizontalOffset)
                {
                    rightBtn.IsEnabled = false;
                }
                else
                {
                    rightBtn.IsEnabled = true;
                }
                if (scrollViewer.HorizontalOffset == 0)
                {
                    leftBtn.IsEnabled = false;
                }
                else
                {
                    leftBtn.IsEnabled = true;
                }
            }
        }

    }
}
