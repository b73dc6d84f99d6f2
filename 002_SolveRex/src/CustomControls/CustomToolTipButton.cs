/*
 * Adds a bool IsToolTipShow dependency property, default false, to a standard Button; what it does
 * depends on the styles or bindings that read it.
 */
using System.Windows;
using System.Windows.Controls;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// ToolTipを表示するかを示すIsToolTipShowプロパティを持つボタン
    /// </summary>
    public class CustomToolTipButton : Button
    {
        /// <summary>
        /// プロパティ: IsToolTipShow
        /// </summary>
        public static readonly DependencyProperty IsToolTipShowProperty =
            DependencyProperty.Register("IsToolTipShow", typeof(bool), typeof(CustomToolTipButton), new PropertyMetadata(false));

        /// <summary>
        /// ToolTipを表示するかの取得と設定
        /// </summary>
        public bool IsToolTipShow
        {
            get { return (bool)this.GetValue(IsToolTipShowProperty); }
            set { this.SetValue(IsToolTipShowProperty, value); }
        }
    }
}
