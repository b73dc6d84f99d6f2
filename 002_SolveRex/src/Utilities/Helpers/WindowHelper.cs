/*
 * Centres a window on the primary screen's work area by computing its Left and Top from the
 * window's size.
 */
using System.Windows;

namespace SolveRex.Utilities.Helpers
{
    /// <summary>
    /// ウィンドウの配置を補助するクラス
    /// </summary>
    public static class WindowHelper
    {
        /// <summary>
        /// ウィンドウを作業領域（プライマリ画面）の中央に配置します
        /// </summary>
        public static void SetWindowPositionScreenCenter(Window window)
        {
            Rect area = SystemParameters.WorkArea;
            // An Auto size reads as NaN, so the laid-out size is used instead; e.g. a work area
            // 1920 wide from 0 and a width of 800 give Left 560.
            double width = double.IsNaN(window.Width) ? window.ActualWidth : window.Width;
            double height = double.IsNaN(window.Height) ? window.ActualHeight : window.Height;
            window.WindowStartupLocation = WindowStartupLocation.Manual;
            window.Left = area.Left + (area.Width - width) / 2;
            window.Top = area.Top + (area.Height - height) / 2;
        }
    }
}
