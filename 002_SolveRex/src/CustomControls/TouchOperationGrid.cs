/*
 * Recognizes double taps and double-tap-then-drag gestures on a grid from WPF manipulation events.
 * Each manipulation start is compared with the previous one by time and position. The delta
 * handler forwards movement during a second touch as a swipe, and the completion handler raises
 * the double-tap event only when the touch barely moved. The three overrides share the
 * previous-tap fields and flags, and completion resets them for the next gesture.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// タッチ操作用のグリッドです。
    /// 
    /// ダブルタップの共通処理と、ダブルタップ時のスワイプイベント処理をサポートします。
    /// </summary>
    public class TouchOperationGrid : Grid
    {
        // ダブルタップの時間範囲(ms)
        private const double DoubleTapTimeRange = 800;
        // ダブルタップの位置の移動範囲(px)
        private const double DoubleTapPositionRange = 15;
        // ダブルタップの決定UP時の移動量判定(px)
        private const double DoubleTapTranslationRange = 10;

        // 前回のタップ時間
        private DateTime beforeTapTime;
        // 前回のタップ座標
        private Point beforeTapPoint;
        // ダブルタップ中
        private Boolean isDoubleTap;

        // ダブルタップ移動中
        private Boolean isDoubleTapSwipe;


        // ダブルタップの決定通知
        public event Action<object, ManipulationCompletedEventArgs> ManipulationDoubleTap;

        // ダブルタップの移動中通知
        public event Action<object, ManipulationDeltaEventArgs> ManipulationDoubleTapSwipe;



        protected override void OnManipulationStarted(ManipulationStartedEventArgs e)
        {
            base.OnManipulationStarted(e);

            // 前回のタップと今回のタップが近かったらダブルタップ
            DateTime now = DateTime.Now;
            // Example: a second touch 500 ms after the first and within 15 px on both axes counts
            // as a double tap; at 900 ms it is treated as a new first tap.
            Double time = Math.Abs((DateTime.Now - beforeTapTime).TotalMilliseconds);

            // A second touch within the time window enters swipe mode even if it lands far from
            // the first one.
            if (time <= DoubleTapTimeRange)
            {
                // ダブルタップの移動中
                isDoubleTapSwipe = true;

                // 前回とタップ位置を比較
                Vector vector = beforeTapPoint - e.ManipulationOrigin;

                if (Math.Abs(vector.X) <= DoubleTapPositionRange && Math.Abs(vector.Y) <= DoubleTapPositionRange)
                {
                    // ダブルタップ
                    isDoubleTap = true;
                }
            }

            // 前回の位置を更新
            beforeTapTime = now;
            beforeTapPoint = e.ManipulationOrigin;
        }

        protected override void OnManipulationDelta(ManipulationDeltaEventArgs e)
        {
            base.OnManipulationDelta(e);

            // ダブルタップの移動中
            if (isDoubleTapSwipe)
            {

                if (ManipulationDoubleTapSwipe != null)
                {
                    ManipulationDoubleTapSwipe(this, e);
                }

                // ダブルタップの移動中は他でイベントを拾わないため、決定でダブルタップを発火
                isDoubleTap = false;

                e.Handled = true;
            }
        }

        protected override void OnManipulationCompleted(ManipulationCompletedEventArgs e)
        {
            base.OnManipulationCompleted(e);

            // MEMO
            // 移動検知が効かない場合を想定して
            // Upタイミングで移動範囲をチェック。

            double y = Math.Abs(e.TotalManipulation.Translation.Y);
            double x = Math.Abs(e.TotalManipulation.Translation.X);

            // ダブルタップで移動量が少なかった場合通知
            if(y <= DoubleTapTranslationRange && x <= DoubleTapTranslationRange)
            {
                // isDoubleTap is set only by a close second touch and cleared by any delta while
                // in swipe mode, so a second touch that reports movement never fires the event.
                if (isDoubleTap)
                {
                    // ダブルタップフラグをリセット
                    isDoubleTap = false;

                    // 以降のダブルタップを検知しないように初期化する。
                    beforeTapTime = DateTime.MinValue;

                    if (ManipulationDoubleTap != null)
                    {
                        ManipulationDoubleTap(this, e);
                    }

                }
            }
            else
            {
                // Moving more than 10 px on either axis cancels a pending double tap and makes the
                // next touch a first tap again.
                isDoubleTap = false;

                // タップ範囲外であれば以降のダブルタップを検知しないように初期化する。
                beforeTapTime = DateTime.MinValue;

            }

            // ダブルタップの移動は終了
            isDoubleTapSwipe = false;
        }
    }
}
