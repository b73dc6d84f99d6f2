/*
 * A Button that tracks touch state in the IsTouched dependency property, so styles or bindings can
 * react while a finger is on it. The flag is set on touch down and cleared on touch up or touch
 * leave. IsBlink is a second bindable flag that this class only stores and never changes itself.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
  public class CustomButton : Button
  {
    public CustomButton()
    {
    }

    public bool IsTouched
    {
      get { return (bool)GetValue(IsTouchedProperty); }
      set { SetValue(IsTouchedProperty, value); }
    }

    /// <summary>
    /// Defaults to false, so a button that was never touched reports as untouched.
    /// </summary>
    public static readonly DependencyProperty IsTouchedProperty =
        DependencyProperty.Register("IsTouched", typeof(bool), typeof(CustomButton), new PropertyMetadata(false));

    public bool IsBlink
    {
      get { return (bool)GetValue(IsBlinkProperty); }
      set { SetValue(IsBlinkProperty, value); }
    }

    public static readonly DependencyProperty IsBlinkProperty =
        DependencyProperty.Register("IsBlink", typeof(bool), typeof(CustomButton), new PropertyMetadata(false));

    protected override void OnTouchDown(TouchEventArgs e)
    {
      // タッチイベントが有効化されていない場合、有効にする（直接OnTouch_Downを呼び出してもイベントが登録されない為）
      this.IsManipulationEnabled = true;

      IsTouched = true;

      base.OnTouchDown(e);
    }

    protected override void OnTouchUp(TouchEventArgs e)
    {
      IsTouched = false;

      base.OnTouchUp(e);
    }

    protected override void OnTouchLeave(TouchEventArgs e)
    {
      // Clearing on leave as well keeps the flag from staying true when the finger slides off the
      // button before lifting.
      IsTouched = false;

      base.OnTouchLeave(e);
    }
  }
}
