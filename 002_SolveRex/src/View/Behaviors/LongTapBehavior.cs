/*
 * Detects a long press on the attached element by touch and runs the bound command with its
 * parameter. Loaded turns off the stylus press-and-hold gesture and subscribes to touch down, up
 * and move. Unloaded restores the gesture, unsubscribes and stops any pending timer. TouchDown
 * records the point and starts a 700 ms DispatcherTimer. Lifting the finger or moving more than 30
 * pixels on either axis stops the timer, and a tick that arrives first runs the command once.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interactivity;
using System.Windows.Threading;

namespace SolveRex.View.Behaviors
{
    public class LongTapBehavior : Behavior<FrameworkElement>
    {
        /// <summary>
        /// ロングタップ時に実行されるコマンド
        /// </summary>
        public static readonly DependencyProperty LongTapCommandProperty =
            DependencyProperty.Register("LongTapCommand", typeof(ICommand), typeof(LongTapBehavior), new PropertyMetadata(null));

        /// <summary>
        /// ロングタップ時に渡すパラメータ
        /// </summary>
        public static readonly DependencyProperty LongTapCommandParameterProperty =
            DependencyProperty.Register("LongTapCommandParameter", typeof(object), typeof(LongTapBehavior), new PropertyMetadata(null));

        /// <summary>
        /// ロングタップ時に実行されるコマンド
        /// </summary>
        public ICommand LongTapCommand
        {
            get { return (ICommand)GetValue(LongTapCommandProperty); }
            set { SetValue(LongTapCommandProperty, value); }
        }

        /// <summary>
        /// ロングタップ時に渡すパラメータ
        /// </summary>
        public object LongTapCommandParameter
        {
            get { return GetValue(LongTapCommandParameterProperty); }
            set { SetValue(LongTapCommandParameterProperty, value); }
        }

        /// <summary>
        /// ドラッグの閾値
        /// </summary>
        private readonly int dragDistance = 30;

        /// <summary>
        /// ロングタップの時間(ms)
        /// </summary>
        private readonly int longTapTime = 700;

        /// <summary>
        /// タッチの位置
        /// </summary>
        private Point? startPoint = null;

        /// <summary>
        /// ロングタップ判定のタイマー
        /// </summary>
        private DispatcherTimer longTapTimer;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public LongTapBehavior()
            : base()
        {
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
        }

        /// <summary>
        /// Loadedイベント(AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Loaded(object sender, RoutedEventArgs e)
        {
            // Press-and-hold is turned off so that a held touch is not taken over by the stylus
            // press-and-hold (right-click) gesture while this behavior's timer runs. Unloaded
            // turns it back on.
            Stylus.SetIsPressAndHoldEnabled(AssociatedObject, false);

            AssociatedObject.TouchDown += new EventHandler<TouchEventArgs>(AssociatedObject_TouchDown);
            AssociatedObject.TouchUp += new EventHandler<TouchEventArgs>(AssociatedObject_TouchUp);
            AssociatedObject.TouchMove += new EventHandler<TouchEventArgs>(AssociatedObject_TouchMove);
        }

        /// <summary>
        /// Unloadedイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Unloaded(object sender, RoutedEventArgs e)
        {
            Stylus.SetIsPressAndHoldEnabled(AssociatedObject, true);

            AssociatedObject.TouchDown -= new EventHandler<TouchEventArgs>(AssociatedObject_TouchDown);
            AssociatedObject.TouchUp -= new EventHandler<TouchEventArgs>(AssociatedObject_TouchUp);
            AssociatedObject.TouchMove -= new EventHandler<TouchEventArgs>(AssociatedObject_TouchMove);

            // The timer is stopped here so that a tick cannot run the command after the element
            // has been unloaded.
            if (longTapTimer != null)
            {
                longTapTimer.Stop();
                longTapTimer = null;
            }
        }

        /// <summary>
        /// TouchDownイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_TouchDown(object sender, TouchEventArgs e)
        {
            // The start point is taken relative to the element itself, the same frame that later
            // moves are measured in. Any earlier timer is stopped first so only one countdown
            // exists, and a new touch restarts the 700 ms wait from its own point.
            this.startPoint = e.GetTouchPoint(this.AssociatedObject).Position;
            StopTimer();

            longTapTimer = new DispatcherTimer();
            longTapTimer.Interval = TimeSpan.FromMilliseconds(longTapTime);
            longTapTimer.Tick += new EventHandler(ExecuteLongTap);
            longTapTimer.Start();
        }

        /// <summary>
        /// TouchUpイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_TouchUp(object sender, TouchEventArgs e)
        {
            // Lifting before the tick cancels the long tap. Lifting after the tick does nothing,
            // because the timer has already been stopped and cleared.
            StopTimer();
        }

        /// <summary>
        /// TouchMoveイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_TouchMove(object sender, TouchEventArgs e)
        {
            // Moving too far cancels the pending command. Small movements within the threshold
            // keep the timer running.
            if (IsTouchMoveOverDragThreshold(e))
            {
                StopTimer();
            }
        }

        #endregion

        /// <summary>
        /// 横か縦に所定のドラッグがあるか
        /// </summary>
        /// <param name="e">タッチイベント</param>
        /// <returns>True : ドラッグされました</returns>
        private bool IsTouchMoveOverDragThreshold(TouchEventArgs e)
        {
            // Returns false before any touch-down. Example: from a start of (10, 10), a touch at
            // (45, 12) gives dx 35, which is over 30, so the timer stops. A touch at (40, 40)
            // gives 30 on each axis, which is not over, so the timer keeps running.
            if (!this.startPoint.HasValue)
            {
                return false;
            }
            Point currentPosition = e.GetTouchPoint(this.AssociatedObject).Position;
            return Math.Abs(currentPosition.X - this.startPoint.Value.X) > dragDistance ||
                Math.Abs(currentPosition.Y - this.startPoint.Value.Y) > dragDistance;
        }

        /// <summary>
        /// コマンドを実行する
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ExecuteLongTap(object sender, EventArgs e)
        {
            // The timer is stopped before the command runs, because a DispatcherTimer keeps
            // ticking every interval and would otherwise repeat the command while the finger stays
            // down.
            StopTimer();
            if (LongTapCommand != null)
            {
                if (LongTapCommand.CanExecute(LongTapCommandParameter))
                {
                    LongTapCommand.Execute(LongTapCommandParameter);
                }
            }
        }

        /// <summary>
        /// Timerを停止する
        /// </summary>
        private void StopTimer()
        {
            // Stopping and nulling the timer together lets callers invoke this at any time without
            // checking state. When no timer exists, the call does nothing.
            if (longTapTimer != null)
            {
                longTapTimer.Stop();
                longTapTimer = null;
            }
        }
    }
}
