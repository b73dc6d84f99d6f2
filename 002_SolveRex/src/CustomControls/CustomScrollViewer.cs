/*
 * Scrolls its content automatically while a drag moves near its edges, scrolls sideways with the
 * mouse wheel when no vertical scrollbar is visible, and filters manipulation deltas by their
 * source. On drag enter, SetAutoScrollArea sizes the edge bands into scrollAreaWidth and
 * scrollAreaHeight. Each drag-over then calls AutoScroll, which reuses those fields and moves the
 * offsets by HorizontalMovement or VerticalMovement. The bands therefore reflect the control size
 * at the moment the drag entered. A manipulation delta reaches the base handler only when its
 * original source equals the one recorded when the manipulation started.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// スクロール可能なビューワ
    /// </summary>
    public class CustomScrollViewer:ScrollViewer
    {
        /// <summary>
        /// プロパティ: AutoScrollAreaHeight
        /// </summary>
        public static readonly DependencyProperty AutoScrollAreaHeightProperty =
                    DependencyProperty.Register("AutoScrollAreaHeight", typeof(double), typeof(CustomScrollViewer), new PropertyMetadata((double)50));

        /// <summary>
        /// プロパティ: AutoScrollAreaWidth
        /// </summary>
        public static readonly DependencyProperty AutoScrollAreaWidthProperty =
                    DependencyProperty.Register("AutoScrollAreaWidth", typeof(double), typeof(CustomScrollViewer), new PropertyMetadata((double)50));

        /// <summary>
        /// プロパティ: IsAutoScroll
        /// </summary>
        public static readonly DependencyProperty IsAutoScrollProperty =
                    DependencyProperty.Register("IsAutoScroll", typeof(bool), typeof(CustomScrollViewer), new PropertyMetadata(true));

        /// <summary>
        /// プロパティ:HorizontalMovement
        /// </summary>
        public static readonly DependencyProperty HorizontalMovementProperty =
                    DependencyProperty.Register("HorizontalMovement", typeof(double), typeof(CustomScrollViewer), new PropertyMetadata((double)10));


        /// <summary>
        /// プロパティ:VerticalMovement
        /// </summary>
        public static readonly DependencyProperty VerticalMovementProperty =
                    DependencyProperty.Register("VerticalMovement", typeof(double), typeof(CustomScrollViewer), new PropertyMetadata((double)10));

        /// <summary>
        /// Edge band sizes, computed on drag enter and read on every drag-over; both are zero until
        /// the first drag enters.
        /// </summary>
        private double scrollAreaHeight = 0;
        private double scrollAreaWidth = 0;


        /// <summary>
        /// Start event of the latest manipulation; OnManipulationDelta compares its OriginalSource
        /// with the OriginalSource of each delta.
        /// </summary>
        private ManipulationStartedEventArgs lastManipulationStartedEventArgs;

        /// <summary>
        /// 自動スクロール エリアの垂直方向下の位置から高さの取得
        /// </summary>
        /// <value>The height of the automatic scroll area.</value>
        public double AutoScrollAreaHeight
        {
            get { return (double)GetValue(AutoScrollAreaHeightProperty); }
            set { SetValue(AutoScrollAreaHeightProperty, value); }
        }

        /// <summary>
        /// 自動スクロール エリアの水平方向左の位置から幅の取得
        /// </summary>
        /// <value>The width of the automatic scroll area.</value>
        public double AutoScrollAreaWidth
        {
            get { return (double)GetValue(AutoScrollAreaWidthProperty); }
            set { SetValue(AutoScrollAreaWidthProperty, value); }
        }


        /// <summary>
        /// 自動スクロール の存在有無の取得 
        /// </summary>
        /// <value><c>true</c> if this instance is automatic scroll; otherwise, <c>false</c>.</value>
        public bool IsAutoScroll
        {
            get { return (bool)GetValue(IsAutoScrollProperty); }
            set { SetValue(IsAutoScrollProperty, value); }
        }

        /// <summary>
        /// 自動スクロール（Move）中の水平方向への移動量の取得
        /// </summary>
        /// <value>The horizontal movement.</value>
        public double HorizontalMovement
        {
            get { return (double)GetValue(HorizontalMovementProperty); }
            set { SetValue(HorizontalMovementProperty, value); }
        }

        /// <summary>
        /// 自動スクロール（Move）中の垂直方向への移動量の取得
        /// </summary>
        /// <value>The vertical movement.</value>
        public double VerticalMovement
        {
            get { return (double)GetValue(VerticalMovementProperty); }
            set { SetValue(VerticalMovementProperty, value); }
        }


        protected override void OnPreviewDragEnter(DragEventArgs e)
        {
            if (IsAutoScroll)
            {
                // Recomputing on every drag enter keeps the bands in step with the current
                // ActualWidth and ActualHeight.
                SetAutoScrollArea();
            }

            OnDragEnter(e);
        }

        protected override void OnPreviewDragOver(DragEventArgs e)
        {
            if (IsAutoScroll)
            {
                // Each drag-over event moves the content by one step of HorizontalMovement or
                // VerticalMovement (10 by default) when the pointer is inside a band.
                AutoScroll(e);
            }

            base.OnPreviewDragOver(e);
        }

        /// <summary>
        /// 垂直スクロールバーが表示されていない場合、マウスホイールを使って水平方向にスクロールさせます。
        /// </summary>
        /// <param name="e"></param>
        protected override void OnMouseWheel(MouseWheelEventArgs e)
        {
            // When the vertical bar is collapsed or hidden, the wheel drives horizontal scrolling
            // instead.
            if (ComputedVerticalScrollBarVisibility != Visibility.Visible)
            {
                // Delta is positive for wheel-up, so subtracting it moves the view left; one
                // wheel-up notch with a Delta of 120 lowers the horizontal offset by 120.
                ScrollToHorizontalOffset(this.ContentHorizontalOffset - e.Delta);
                // Returning skips the base handler, which would otherwise scroll vertically for
                // the same wheel event.
                return;
            }

            base.OnMouseWheel(e);
        }

        protected override void OnManipulationStarted(ManipulationStartedEventArgs e)
        {
            base.OnManipulationStarted(e);
            // Stored after the base call, so the field always refers to the most recent
            // manipulation start.
            lastManipulationStartedEventArgs = e;
        }
        protected override void OnManipulationDelta(ManipulationDeltaEventArgs e)
        {
            // Deltas that arrive before any manipulation start, or whose original source differs
            // from that of the start, never reach the base handler, so the viewer does not pan for
            // them; they are not marked handled either.
            if (lastManipulationStartedEventArgs != null)
            {
                if (lastManipulationStartedEventArgs.OriginalSource.Equals(e.OriginalSource))
                {
                    base.OnManipulationDelta(e);
                }
            }
        }

        private void SetAutoScrollArea()
        {
            // The configured band is used only when two of them fit with room left in the middle;
            // otherwise each band is a third of the size. Example: ActualWidth 80 with
            // AutoScrollAreaWidth 50 gives 80 > 100 false, so each band is about 26.7 wide; with
            // ActualWidth 300 the band is 50.
            if (this.ActualWidth > AutoScrollAreaWidth * 2)
            {
                scrollAreaWidth = AutoScrollAreaWidth;
            }
            else
            {
                scrollAreaWidth = this.ActualWidth / 3;
            }

            if (this.ActualHeight > AutoScrollAreaHeight * 2)
            {
                scrollAreaHeight = AutoScrollAreaHeight;
            }
            else
            {
                scrollAreaHeight = this.ActualHeight / 3;
            }
        }

        /// <summary>
        /// The horizontal and vertical checks are independent, so a pointer in a corner scrolls
        /// both axes in the same call.
        /// </summary>
        private void AutoScroll(DragEventArgs e)
        {
            Point p = e.GetPosition(this);

            // A position from 0 to the band width counts as the left band and scrolls left; the
            // right band covers the last scrollAreaWidth units up to ActualWidth and scrolls
            // right.
            if (0 <= p.X && p.X <= scrollAreaWidth)
            {
                ScrollToHorizontalOffset(this.ContentHorizontalOffset - HorizontalMovement);
            }
            else if (this.ActualWidth - scrollAreaWidth <= p.X && p.X <= this.ActualWidth)
            {
                ScrollToHorizontalOffset(this.ContentHorizontalOffset + HorizontalMovement);
            }

            // The top band scrolls up and the bottom band scrolls down; positions outside the
            // control, such as a negative Y, match neither band.
            if (0 <= p.Y && p.Y <= scrollAreaHeight)
            {
                ScrollToVerticalOffset(this.ContentVerticalOffset - VerticalMovement);
            }
            else if (this.ActualHeight - scrollAreaHeight <= p.Y && p.Y <= this.ActualHeight)
            {
                ScrollToVerticalOffset(this.ContentVerticalOffset + VerticalMovement);
            }
        }
    }
}
