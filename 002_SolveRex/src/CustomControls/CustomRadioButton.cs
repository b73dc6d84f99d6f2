/*
 * A RadioButton with the same touch tracking as CustomButton: IsTouched is set on touch down and
 * cleared on touch up or touch leave.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
  public class CustomRadioButton : RadioButton
  {
    public bool IsTouched
    {
      get { return (bool)GetValue(IsTouchedProperty); }
      set { SetValue(IsTouchedProperty, value); }
    }

    public static readonly DependencyProperty IsTouchedProperty =
        DependencyProperty.Register("IsTouched", typeof(bool), typeof(CustomRadioButton), new PropertyMetadata(false));

    protected override void OnTouchDown(TouchEventArgs e)
    {
      // タッチイベントが有効化されていない場合、有効にする（直接OnTouch_Downを呼び出してもイベントが登録されない為）
      this.IsManipulationEnabled = true;

      // Manipulation is enabled just before the flag is set, so the later touch events are
      // delivered and can clear it.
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
      // Clearing the flag on leave stops it from sticking when the touch moves off the control
      // before lifting.
      IsTouched = false;

      base.OnTouchLeave(e);
    }
  }
}
