/*
 * Lets the user drag the attached element with mouse or touch, starting a WPF drag-and-drop of its
 * DataContext and showing a DragAdorner built from the element that follows the pointer. Input
 * handlers are attached only while IsEnabled is true, either by the property callback or by
 * Loaded, and a press records a start point in DragScope coordinates. A mouse move past the system
 * drag distance, or a touch move past 30 pixels vertically, calls StartDrag. StartDrag stays
 * inside DragDrop.DoDragDrop while handlers on DragScope keep the adorner centred on the cursor.
 * Afterwards its finally block removes the adorner and handlers and resets the drag state and any
 * touch capture.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Interactivity;
using SolriroCommon.Logs;
using SolveRex.View.Adorners;

namespace SolveRex.View.Behaviors
{
    /// <summary>
    /// ドラッグビヘイビア
    /// </summary>
    public class FrameworkElementDragBehavior : Behavior<FrameworkElement>
    {
        /// <summary>ドラッグアドナーの不透明度のプロパティ</summary>
        public static readonly DependencyProperty OverlayOpacityProperty =
            DependencyProperty.Register("OverlayOpacity", typeof(double), typeof(FrameworkElementDragBehavior), new PropertyMetadata(0.5));

        /// <summary>ドラッグアドナーの拡大率（1:100%)のプロパティ</summary>
        public static readonly DependencyProperty OverlayScaleProperty =
            DependencyProperty.Register("OverlayScale", typeof(double), typeof(FrameworkElementDragBehavior), new PropertyMetadata(0.5));

        /// <summary>ドラッグのスコープのプロパティ DragScope</summary>
        public static readonly DependencyProperty DragScopeProperty =
            DependencyProperty.Register("DragScope", typeof(UIElement), typeof(FrameworkElementDragBehavior), new PropertyMetadata(null));

        /// <summary>ドラッグの有効／無効のプロパティ</summary>
        public static readonly DependencyProperty IsEnabledProperty =
            DependencyProperty.Register("IsEnabled", typeof(bool), typeof(FrameworkElementDragBehavior), new PropertyMetadata(false, IsEnabledPropertyChangedCallback));

        /// <summary>
        /// Vertical distance in pixels that a touch must move from startPoint before a drag starts;
        /// horizontal touch movement is ignored. Example: start Y 100 and current Y 131 starts a
        /// drag, while Y 130 does not.
        /// </summary>
        private readonly int touchMoveOverVerticalDragDistance = 30;

        /// <summary>ドラッグ判定 true:ドラッグ</summary>
        private bool isDragging = false;

        /// <summary>マウスの位置</summary>
        private Point? startPoint = null;

        /// <summary>オーバーレイの要素</summary>
        private DragAdorner overlayElement;

        /// <summary>タッチしたデバイス情報</summary>
        private TouchDevice touchDevice = null;


        /// <summary>
        /// ドラッグアドナーの不透明度
        /// </summary>
        public double OverlayOpacity
        {
            get { return (double)GetValue(OverlayOpacityProperty); }
            set { SetValue(OverlayOpacityProperty, value); }
        }

        /// <summary>
        /// ドラッグアドナーの拡大率
        /// </summary>
        public double OverlayScale
        {
            get { return (double)GetValue(OverlayScaleProperty); }
            set { SetValue(OverlayScaleProperty, value); }
        }

        /// <summary>
        /// ドラッグのスコープ。通常はウィンドウ
        /// </summary>
        public UIElement DragScope
        {
            get { return (UIElement)GetValue(DragScopeProperty); }
            set { SetValue(DragScopeProperty, value); }
        }

        /// <summary>
        /// ドラッグの有効／無効
        /// </summary>
        public bool IsEnabled
        {
            get { return (bool)GetValue(IsEnabledProperty); }
            set { SetValue(IsEnabledProperty, value); }

        }

        /// <summary>
        /// ドラッグ対象
        /// </summary>
        private FrameworkElement DragSource
        {
            // The dragged element is always the element the behavior is attached to. It is the
            // source passed to DoDragDrop, the element the adorner is built from and the owner of
            // any touch capture.
            get { return AssociatedObject; }
        }

        #region Behavior<FrameworkElement>

        /// <summary>
        /// Behaviorの下地を作る
        /// </summary>
        protected override void OnAttached()
        {
            base.OnAttached();
            AssociatedObject.Loaded += (AssociatedObject_Loaded);
            AssociatedObject.Unloaded += (AssociatedObject_Unloaded);

            // When DragScope is not set, it falls back to the content of the hosting window.
            // Window.GetWindow can return null before the element is in a window, which is why
            // Loaded repeats this lookup.
            if (this.DragScope == null)
            {
                Window window = Window.GetWindow(this.AssociatedObject);
                if (window != null)
                {
                    this.DragScope = window.Content as FrameworkElement;
                }
            }
            // マニュピレーションを有効にする
            AssociatedObject.IsManipulationEnabled = true;
        }

        /// <summary>
        /// IsEnabledプロパティ変更コールバック
        /// </summary>
        /// <param name="d"></param>
        /// <param name="e"></param>
        private static void IsEnabledPropertyChangedCallback(DependencyObject d, DependencyPropertyChangedEventArgs e)
        {
            var that = d as FrameworkElementDragBehavior;
            if (that != null)
            {
                // The callback runs whenever IsEnabled changes, including before the behavior is
                // attached. In that case nothing is wired here, and Loaded adds the handlers later
                // if IsEnabled is already true.
                if (that.AssociatedObject == null) return;

                if (that.IsEnabled)
                {
                    // Handlers are registered with handledEventsToo set to true, so presses and
                    // moves still reach the behavior when a child element has already marked them
                    // handled.
                    that.AssociatedObject.AddHandler(Mouse.MouseDownEvent, new MouseButtonEventHandler(that.AssociatedObject_MouseDown), true);
                    that.AssociatedObject.AddHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(that.AssociatedObject_MouseUp), true);
                    that.AssociatedObject.AddHandler(Mouse.MouseMoveEvent, new MouseEventHandler(that.AssociatedObject_MouseMove), true);

                    that.AssociatedObject.AddHandler(UIElement.TouchDownEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchDown), true);
                    that.AssociatedObject.AddHandler(UIElement.TouchUpEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchUp), true);
                    that.AssociatedObject.AddHandler(UIElement.TouchMoveEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchMove), true);
                }
                else
                {
                    // RemoveHandler matches on target and method, so a newly created delegate
                    // removes the one added earlier. Clearing overlayElement drops the behavior's
                    // reference to the adorner.
                    that.AssociatedObject.RemoveHandler(Mouse.MouseDownEvent, new MouseButtonEventHandler(that.AssociatedObject_MouseDown));
                    that.AssociatedObject.RemoveHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(that.AssociatedObject_MouseUp));
                    that.AssociatedObject.RemoveHandler(Mouse.MouseMoveEvent, new MouseEventHandler(that.AssociatedObject_MouseMove));

                    that.AssociatedObject.RemoveHandler(UIElement.TouchDownEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchDown));
                    that.AssociatedObject.RemoveHandler(UIElement.TouchUpEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchUp));
                    that.AssociatedObject.RemoveHandler(UIElement.TouchMoveEvent, new EventHandler<TouchEventArgs>(that.AssociatedObject_TouchMove));
                    that.overlayElement = null;
                }
            }
        }

        /// <summary>
        /// Loadedイベント(AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Loaded(object sender, RoutedEventArgs e)
        {
            if (this.DragScope == null)
            {
                Window window = Window.GetWindow(this.AssociatedObject);
                if (window != null)
                {
                    this.DragScope = window.Content as FrameworkElement;
                }
            }
            if (IsEnabled)
            {
                // The handlers are removed before being added again, so a Loaded that follows the
                // property callback, or a repeated Loaded, does not leave two copies of each
                // handler on the element.
                AssociatedObject.RemoveHandler(Mouse.MouseDownEvent, new MouseButtonEventHandler(AssociatedObject_MouseDown));
                AssociatedObject.RemoveHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(AssociatedObject_MouseUp));
                AssociatedObject.RemoveHandler(Mouse.MouseMoveEvent, new MouseEventHandler(AssociatedObject_MouseMove));
                AssociatedObject.RemoveHandler(UIElement.TouchDownEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchDown));
                AssociatedObject.RemoveHandler(UIElement.TouchUpEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchUp));
                AssociatedObject.RemoveHandler(UIElement.TouchMoveEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchMove));

                AssociatedObject.AddHandler(Mouse.MouseDownEvent, new MouseButtonEventHandler(AssociatedObject_MouseDown), true);
                AssociatedObject.AddHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(AssociatedObject_MouseUp), true);
                AssociatedObject.AddHandler(Mouse.MouseMoveEvent, new MouseEventHandler(AssociatedObject_MouseMove), true);

                AssociatedObject.AddHandler(UIElement.TouchDownEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchDown), true);
                AssociatedObject.AddHandler(UIElement.TouchUpEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchUp), true);
                AssociatedObject.AddHandler(UIElement.TouchMoveEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchMove), true);
            }
        }

        /// <summary>
        /// Unloadedイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Unloaded(object sender, RoutedEventArgs e)
        {
            // Handlers are removed only when IsEnabled is true, mirroring Loaded. When it is
            // false, the property callback has already removed them.
            if (IsEnabled)
            {
                AssociatedObject.RemoveHandler(Mouse.MouseDownEvent, new MouseButtonEventHandler(AssociatedObject_MouseDown));
                AssociatedObject.RemoveHandler(Mouse.MouseUpEvent, new MouseButtonEventHandler(AssociatedObject_MouseUp));
                AssociatedObject.RemoveHandler(Mouse.MouseMoveEvent, new MouseEventHandler(AssociatedObject_MouseMove));
                AssociatedObject.RemoveHandler(UIElement.TouchDownEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchDown));
                AssociatedObject.RemoveHandler(UIElement.TouchUpEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchUp));
                AssociatedObject.RemoveHandler(UIElement.TouchMoveEvent, new EventHandler<TouchEventArgs>(AssociatedObject_TouchMove));
                overlayElement = null;
            }
        }

        /// <summary>
        /// MouseDownイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_MouseDown(object sender, MouseButtonEventArgs e)
        {
            // Mouse presses are ignored while a touch is active, because WPF also raises promoted
            // mouse events for touch input, and only a left-button press records the start point.
            // The event is always marked handled, so elements further up the route see it only
            // through handlers registered for handled events.
            if (touchDevice == null && e.LeftButton == MouseButtonState.Pressed)
            {
                this.startPoint = e.GetPosition(this.DragScope);
            }
            e.Handled = true;
        }

        /// <summary>
        /// MouseUpイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_MouseUp(object sender, MouseButtonEventArgs e)
        {
            // Clearing the start point on left-button release means a later move cannot start a
            // drag without a new press.
            if (touchDevice == null && e.LeftButton == MouseButtonState.Released)
            {
                this.startPoint = null;
            }
        }

        /// <summary>
        /// TouchDownイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_TouchDown(object sender, TouchEventArgs e)
        {
            // Stores and captures the touch device so that moves keep arriving when the finger
            // leaves the element. The stored device also makes the mouse handlers stand aside
            // until TouchUp or the end of a drag clears it.
            this.touchDevice = e.TouchDevice;
            this.DragSource.CaptureTouch(this.touchDevice);
            this.startPoint = e.GetTouchPoint(this.DragScope).Position;
        }

        /// <summary>
        /// TouchUpイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_TouchUp(object sender, TouchEventArgs e)
        {
            // touchDevice may already be null here if StartDrag's finally block has released it,
            // hence the check before releasing the capture.
            this.startPoint = null;
            if (touchDevice != null)
            {
                DragSource.ReleaseTouchCapture(touchDevice);
                this.touchDevice = null;
            }
        }

        /// <summary>
        /// MouseMoveイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_MouseMove(object sender, MouseEventArgs e)
        {
            // Touch movement is handled in AssociatedObject_TouchMove, so promoted mouse moves are
            // skipped here and one gesture cannot start a drag through both paths.
            if (touchDevice != null)
            {
                return;

            }
            try
            {
                switch (e.LeftButton)
                {
                    case MouseButtonState.Pressed:
                        // A drag starts only when none is running, the pointer has moved past the
                        // system minimum drag distance from startPoint and the behavior is
                        // enabled. The StartDrag call does not return until the drag-and-drop
                        // operation ends.
                        if (!isDragging && IsMouseMoveOverDragThreshold(e) && IsEnabled)
                        {
                            if (StartDrag())
                            {
                                e.Handled = true;
                            }
                        }
                        break;
                    // A move with the button up and no drag running clears the start point. This
                    // also covers a release that MouseUp did not receive, such as one over another
                    // element.
                    case MouseButtonState.Released:
                        if (!isDragging)
                        {
                            this.startPoint = null;
                        }
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                // Exceptions from starting or running the drag, including those from DoDragDrop,
                // are logged as warnings and go no further than this handler.
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, "===== FrameworkElementDragBehavior.AssociatedObject_MouseMove =====");
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, ex);
            }
        }


        private void AssociatedObject_TouchMove(object sender, TouchEventArgs e)
        {
            try
            {
                // Unlike the mouse path, the touch path uses only the vertical threshold, ignores
                // StartDrag's result and leaves the event unhandled.
                if (!isDragging && IsTouchMoveOverDragThreshold(e) && IsEnabled)
                {
                    StartDrag();
                }
            }
            catch (Exception ex)
            {
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, "===== FrameworkElementDragBehavior.AssociatedObject_TouchMove =====");
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, ex);
            }
        }

        /// <summary>
        /// PreviewDragOverイベント（DragScope)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DragScope_PreviewDragOver(object sender, DragEventArgs e)
        {
            try
            {
                // The adorner moves only during this behavior's own drag and while it exists.
                // PreviewDragOver is registered with handledEventsToo, so the adorner keeps
                // following the cursor over drop targets that handle drag events.
                if (this.isDragging && this.overlayElement != null)
                {
                    // align overlay with cursor
                    Point currentLocation = e.GetPosition(DragScope);
                    // Centres the adorner on the cursor by subtracting half its rendered size.
                    // Example: a 100x40 adorner at cursor (300, 200) is placed at (250, 180).
                    Size size = overlayElement.RenderSize;
                    currentLocation.X -= size.Width / 2;
                    currentLocation.Y -= size.Height / 2;
                    this.overlayElement.Position = currentLocation;
                }
            }
            catch (Exception ex)
            {
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, "===== FrameworkElementDragBehavior.DragScope_PreviewDragOver =====");
                SolriroLog.Print(LogLevels.Warn, LogTypes.All, ex);
            }
        }

        /// <summary>
        /// DragOverイベント（DragScope)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void DragScope_DragOver(object sender, DragEventArgs e)
        {
            // This handler is registered without handledEventsToo, so it only sees DragOver events
            // that no drop target inside DragScope has handled, and it refuses the drop there. A
            // target that handles DragOver, such as FrameworkElementDropBehavior, sets its own
            // effect instead.
            e.Effects = DragDropEffects.None;
            e.Handled = true;
        }

        /// <summary>
        /// ドラッグを開始する。
        /// </summary>
        /// <returns>true:ドラッグ</returns>
        private bool StartDrag()
        {
            // isDragging is set first, so move handlers cannot start a nested drag while
            // DoDragDrop runs. The original AllowDrop is saved so the finally block can restore
            // it.
            Debug.Assert(!isDragging);
            AdornerLayer dragScopeAdornerLayer = null;
            bool origDragScopeAllowDrop = this.DragScope.AllowDrop;
            try
            {
                this.isDragging = true;
                // DragScope must accept drops to raise drag events, and both the adorner
                // positioning and the refusing DragOver handler rely on those events.
                this.DragScope.AllowDrop = true;
                this.DragScope.AddHandler(UIElement.PreviewDragOverEvent, new DragEventHandler(this.DragScope_PreviewDragOver), true);
                this.DragScope.AddHandler(UIElement.DragOverEvent, new DragEventHandler(this.DragScope_DragOver), false);
                // The adorner is built from DragSource with OverlayScale and OverlayOpacity and
                // added to DragScope's adorner layer, so it is drawn above the scope's content.
                this.overlayElement = new DragAdorner(this.DragSource, this.OverlayScale, this.OverlayOpacity, true);
                dragScopeAdornerLayer = AdornerLayer.GetAdornerLayer(this.DragScope);
                dragScopeAdornerLayer.Add(this.overlayElement);

                // Manipulation実行中は、PreviewMouseMoveが発生しないため無効にする。
                AssociatedObject.IsManipulationEnabled = false;

                // A DataContext that implements IFileDrop is dragged as file-drop data with Copy
                // allowed, and the DataContext itself is added to the same data object. Any other
                // DataContext is passed directly with Move allowed. These two effects match the
                // ones FrameworkElementDropBehavior assigns in its DragOver handler.
                IFileDrop fileDrop = this.DragSource.DataContext as IFileDrop;
                if (fileDrop != null)
                {
                    // When DragFilesPath is null or empty, a one-element list holding an empty
                    // string is used instead, so a FileDrop entry is still present.
                    List<string> fileDropPath = new List<string>() { string.Empty };
                    if (fileDrop.DragFilesPath != null && fileDrop.DragFilesPath.Count > 0)
                    {
                        fileDropPath = fileDrop.DragFilesPath;
                    }
                    DataObject data = new DataObject(DataFormats.FileDrop, fileDropPath.ToArray());
                    data.SetData(this.DragSource.DataContext);
                    // DoDragDrop does not return until the drop completes or is cancelled. The
                    // effect it returns is not used on either path.
                    DragDropEffects dde = DragDrop.DoDragDrop(this.DragSource, data, DragDropEffects.Copy);
                }
                else
                {
                    DragDropEffects dde = DragDrop.DoDragDrop(this.DragSource, this.DragSource.DataContext, DragDropEffects.Move);
                }
                return true;
            }
            finally
            {
                // Cleanup runs whether the drag finished or threw. It removes the adorner and the
                // scope handlers, restores AllowDrop, and clears startPoint so that the next drag
                // needs a new press.
                if (dragScopeAdornerLayer != null && this.overlayElement != null)
                {
                    dragScopeAdornerLayer.Remove(this.overlayElement);
                    this.overlayElement = null;
                }
                this.DragScope.RemoveHandler(UIElement.PreviewDragOverEvent, new DragEventHandler(this.DragScope_PreviewDragOver));
                this.DragScope.RemoveHandler(UIElement.DragOverEvent, new DragEventHandler(this.DragScope_DragOver));
                this.DragScope.AllowDrop = origDragScopeAllowDrop;
                this.isDragging = false;
                this.startPoint = null;
                // ドラッグ完了
                if (touchDevice != null)
                {
                    // Any touch capture is released here and the device cleared, which lets the
                    // mouse handlers act on later input.
                    DragSource.ReleaseTouchCapture(touchDevice);
                    this.touchDevice = null;
                }

                // Manipulationを再度有効にする。
                AssociatedObject.IsManipulationEnabled = true;
            }
        }

        /// <summary>
        /// マウスは横か縦にドラッグ
        /// </summary>
        /// <param name="e">マウスイベント</param>
        /// <returns>True : マウスは横か縦にドラッグされました</returns>
        private bool IsMouseMoveOverDragThreshold(MouseEventArgs e)
        {
            // Either axis is enough. If both system minimums were 4 pixels, a move from (10, 10)
            // to (15, 11) would exceed the horizontal one and return true. The result is false
            // when no press has been recorded.
            Point currentPosition = e.GetPosition(this.DragScope);
            return this.startPoint.HasValue &&
                (Math.Abs(currentPosition.X - this.startPoint.Value.X) > SystemParameters.MinimumHorizontalDragDistance ||
                Math.Abs(currentPosition.Y - this.startPoint.Value.Y) > SystemParameters.MinimumVerticalDragDistance);
        }

        /// <summary>
        /// 垂直方向へ所定のドラッグがあるか
        /// </summary>
        /// <param name="e">タッチイベント</param>
        /// <returns>True : ドラッグされました</returns>
        private bool IsTouchMoveOverDragThreshold(TouchEventArgs e)
        {
            // Returns false when there was no touch-down, or after a finished drag cleared
            // startPoint.
            if (!this.startPoint.HasValue)
            {
                return false;
            }
            Point currentPosition = e.GetTouchPoint(this.DragScope).Position;
            return this.startPoint.HasValue &&
                (Math.Abs(currentPosition.Y - this.startPoint.Value.Y) > touchMoveOverVerticalDragDistance);
        }
        #endregion

    }
}
