/*
 * Exposes an IsTouched dependency property, default false, that is true from a touch-down until
 * that touch is lifted or leaves the button; styles or bindings can read it apart from mouse
 * state.
 */
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// タッチ判定対応のトグルボタン
    /// </summary>
    public class CustomToggleButton : ToggleButton
    {
        /// <summary>
        /// プロパティ: IsTouched
        /// </summary>
        public static readonly DependencyProperty IsTouchedProperty =
            DependencyProperty.Register("IsTouched", typeof(bool), typeof(CustomToggleButton), new PropertyMetadata(false));

        /// <summary>
        /// タッチ中の取得と設定
        /// </summary>
        public bool IsTouched
        {
            get { return (bool)GetValue(IsTouchedProperty); }
            set { SetValue(IsTouchedProperty, value); }
        }

        /// <summary>
        /// タッチ開始時のイベント
        /// </summary>
        /// <param name="e"></param>
        protected override void OnTouchDown(TouchEventArgs e)
        {
            // Manipulation is switched on at the first touch-down and never switched off in this
            // class, so it stays on for later touches too.
            this.IsManipulationEnabled = true;
            this.IsTouched = true;
            base.OnTouchDown(e);
        }

        /// <summary>
        /// タッチ終了時のイベント
        /// </summary>
        /// <param name="e"></param>
        protected override void OnTouchUp(TouchEventArgs e)
        {
            // Clearing the flag before the base call means handlers of the base touch-up already
            // see IsTouched as false.
            this.IsTouched = false;
            base.OnTouchUp(e);
        }

        /// <summary>
        /// タッチ離脱時のイベント
        /// </summary>
        /// <param name="e"></param>
        protected override void OnTouchLeave(TouchEventArgs e)
        {
            // Leave clears the flag as well, so sliding a finger off the button ends the touched
            // state without lifting it.
            this.IsTouched = false;
            base.OnTouchLeave(e);
        }
    }
}
