/*
 * Shows a half-transparent black layer whose visibility follows the ControlVisibility dependency
 * property, so binding or setting that property to true shows it and false collapses it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;

namespace SolveRex.UserControls
{
    /// <summary>
    /// 下の画面を半透明で覆い、操作を受け付けなくするオーバーレイ。
    /// ControlVisibility が true の間だけ表示されます。
    /// </summary>
    public class OverlayControl : UserControl
    {
        /// <summary>
        /// The change callback runs only on a real change, so the default false never reaches it;
        /// that is why the constructor collapses the control itself.
        /// </summary>
        public static readonly DependencyProperty ControlVisibilityProperty =
            DependencyProperty.Register("ControlVisibility", typeof(bool), typeof(OverlayControl),
                new PropertyMetadata(false, (d, e) => ((OverlayControl)d).Visibility = (bool)e.NewValue ? Visibility.Visible : Visibility.Collapsed));

        public OverlayControl()
        {
            // Alpha 0x80 is about half opacity; a non-null background also makes the whole area
            // hit-testable, so clicks stop here.
            this.Background = new SolidColorBrush(Color.FromArgb(0x80, 0x00, 0x00, 0x00));
            this.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// オーバーレイの表示状態を取得または設定します
        /// </summary>
        public bool ControlVisibility
        {
            get { return (bool)GetValue(ControlVisibilityProperty); }
            set { SetValue(ControlVisibilityProperty, value); }
        }
    }
}
