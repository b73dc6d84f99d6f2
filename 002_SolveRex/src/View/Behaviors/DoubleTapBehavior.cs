/*
 * Recognizes a double tap on the attached element through WPF manipulation events and runs the
 * bound command with its parameter. Loaded turns manipulation on and subscribes to
 * ManipulationStarted and ManipulationCompleted, and Unloaded unsubscribes them.
 * ManipulationStarted compares each new touch with the time and origin of the previous one. When
 * both are close enough, it sets isDoubleTap and ends the manipulation at once.
 * ManipulationCompleted then consumes that flag, clears the stored time and invokes the command.
 */
using System;
using System.Windows;
using System.Windows.Input;
using System.Windows.Interactivity;
namespace SolveRex.View.Behaviors
{
    /// <summary>
    /// ダブルタップ時のコマンドを実行するBehavior
    /// </summary>
    public class DoubleTapBehavior : Behavior<FrameworkElement>
    {
        /// <summary>
        /// ダブルタップ判定の有効時間(ms)
        /// </summary>
        private const double DoubleTapTimeRange = 800;
        /// <summary>
        /// ダブルタップ判定の有効範囲(ピクセル)
        /// </summary>
        private const double DoubleTapPositionRange = 15;
        /// <summary>
        /// ダブルタップ判定の移動量（ピクセル)
        /// </summary>
        private const double DoubleTapTranslationRange = 10;

        /// <summary>
        /// ダブルタップ時に実行されるコマンド
        /// </summary>
        public static readonly DependencyProperty DoubleTapCommandProperty =
            DependencyProperty.Register("DoubleTapCommand", typeof(ICommand), typeof(DoubleTapBehavior), new PropertyMetadata(null));

        /// <summary>
        /// ダブルタップ時に渡すパラメータ
        /// </summary>
        public static readonly DependencyProperty DoubleTapCommandParameterProperty =
            DependencyProperty.Register("DoubleTapCommandParameter", typeof(object), typeof(DoubleTapBehavior), new PropertyMetadata(null));

        /// <summary>
        /// ダブルタップ時に実行されるコマンド
        /// </summary>
        public ICommand DoubleTapCommand
        {
            get { return (ICommand)GetValue(DoubleTapCommandProperty); }
            set { SetValue(DoubleTapCommandProperty, value); }
        }

        /// <summary>
        /// ダブルタップ時に渡すパラメータ
        /// </summary>
        public object DoubleTapCommandParameter
        {
            get { return GetValue(DoubleTapCommandParameterProperty); }
            set { SetValue(DoubleTapCommandParameterProperty, value); }
        }

        /// <summary>
        /// ダブルタップ判定
        /// </summary>
        private bool isDoubleTap;
        /// <summary>
        /// 前回のタップ日時
        /// </summary>
        private DateTime beforeTapTime;
        /// <summary>
        /// 前回のタップ位置
        /// </summary>
        private Point beforeTapPoint;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public DoubleTapBehavior()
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
            // Manipulation handlers are added in Loaded and removed in Unloaded, so each
            // subscription is paired with its removal across load cycles.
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
            // Without IsManipulationEnabled the element raises no manipulation events, and the tap
            // detection below would never run.
            AssociatedObject.IsManipulationEnabled = true;
            AssociatedObject.ManipulationStarted += (AssociatedObject_ManipulationStarted);
            AssociatedObject.ManipulationCompleted += (AssociatedObject_ManipulationCompleted);
        }

        /// <summary>
        /// Unloadedイベント（AssociatedObject)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AssociatedObject_Unloaded(object sender, RoutedEventArgs e)
        {
            AssociatedObject.ManipulationStarted -= (AssociatedObject_ManipulationStarted);
            AssociatedObject.ManipulationCompleted -= (AssociatedObject_ManipulationCompleted);
        }

        private void AssociatedObject_ManipulationStarted(object sender, ManipulationStartedEventArgs e)
        {
            DateTime now = DateTime.Now;
            // Time since the previous tap started. beforeTapTime starts at DateTime.MinValue, the
            // field default that is also restored after a double tap, so the first tap gives a
            // huge span and cannot be the second of a pair. Example: taps 500 ms apart pass the
            // 800 ms limit, and taps 900 ms apart do not.
            double passedTimeSpan = Math.Abs((DateTime.Now - beforeTapTime).TotalMilliseconds);
            if (passedTimeSpan <= DoubleTapTimeRange)
            {
                // Offset between the previous origin and this one, with each axis checked
                // separately against 15 pixels. After a tap at (100, 200), a tap at (110, 212)
                // qualifies with offsets 10 and 12, while (120, 200) does not, since 20 is over.
                Vector movedPosition = beforeTapPoint - e.ManipulationOrigin;
                if (Math.Abs(movedPosition.X) <= DoubleTapPositionRange &&
                       Math.Abs(movedPosition.Y) <= DoubleTapPositionRange)
                {
                    isDoubleTap = true;
                    // Completing the manipulation here raises ManipulationCompleted right away, so
                    // the command runs without waiting for the finger to lift.
                    e.Complete();
                }
            }
            // The current tap is stored as the reference for the next one even when it completed a
            // pair. The completion handler then clears the time, so a third quick tap cannot pair
            // with the second.
            beforeTapTime = now;
            beforeTapPoint = e.ManipulationOrigin;
        }

        private void AssociatedObject_ManipulationCompleted(object sender, ManipulationCompletedEventArgs e)
        {
            bool isManipulationCompleted = true;
            if (isManipulationCompleted)
            {
                // Only a completion that follows a detected double tap acts. Ordinary single-tap
                // completions leave the stored time and point in place for pairing with the next
                // tap.
                if (isDoubleTap)
                {
                    isDoubleTap = false;

                    // ダブルタップ判定後に開放した場合はシングル判定を抑制するためクリア
                    beforeTapTime = DateTime.MinValue;

                    // コマンド実行
                    if (DoubleTapCommand != null)
                    {
                        // CanExecute is asked with the same parameter first, so a command that
                        // reports false is skipped without any feedback.
                        if (DoubleTapCommand.CanExecute(DoubleTapCommandParameter))
                        {
                            DoubleTapCommand.Execute(DoubleTapCommandParameter);
                        }
                    }
                }
            }
            else
            {
                isDoubleTap = false;

                // タップ判定をキャンセルしたのでクリア
                beforeTapTime = DateTime.MinValue;
            }
        }


        #endregion

    }
}
