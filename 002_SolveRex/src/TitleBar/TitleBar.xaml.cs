/*
 * Provides a window title bar whose minimize, maximize and close buttons appear according to the
 * VisibleButtons flags. Each button acts on whatever window contains the control. Pressing the
 * left mouse button on the bar starts a window drag.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.TitleBar
{
    /// <summary>
    /// タイトルバーに表示するボタンを表します（組み合わせ可）。
    /// </summary>
    [Flags]
    public enum ButtonVisibility
    {
        /// <summary>
        /// The values are distinct bits so they combine; for example, Minimize | Close is 5 and
        /// shows those two buttons only.
        /// </summary>
        None = 0,
        Minimize = 1,
        Maximize = 2,
        Close = 4,
    }

    /// <summary>
    /// ウィンドウのタイトルと、VisibleButtons で選んだ最小化/最大化/閉じるボタンを表示するタイトルバー。
    /// タイトル部分のドラッグでウィンドウを移動します。
    /// </summary>
    public partial class TitleBar : UserControl
    {
        public static readonly DependencyProperty TitleProperty =
            DependencyProperty.Register("Title", typeof(string), typeof(TitleBar), new PropertyMetadata(string.Empty));

        public static readonly DependencyProperty VisibleButtonsProperty =
            DependencyProperty.Register("VisibleButtons", typeof(ButtonVisibility), typeof(TitleBar),
                new PropertyMetadata(ButtonVisibility.Close, (d, e) => ((TitleBar)d).UpdateButtons()));

        public TitleBar()
        {
            this.InitializeComponent();
            // Needed because the change callback does not run for the default value. It must
            // follow InitializeComponent, which creates the buttons.
            this.UpdateButtons();
        }

        /// <summary>
        /// タイトルを取得または設定します
        /// </summary>
        public string Title
        {
            get { return (string)GetValue(TitleProperty); }
            set { SetValue(TitleProperty, value); }
        }

        /// <summary>
        /// 表示するボタンを取得または設定します
        /// </summary>
        public ButtonVisibility VisibleButtons
        {
            get { return (ButtonVisibility)GetValue(VisibleButtonsProperty); }
            set { SetValue(VisibleButtonsProperty, value); }
        }

        private void UpdateButtons()
        {
            // Collapsed rather than Hidden, so an absent button takes no space in the bar.
            this.MinimizeButton.Visibility = this.VisibleButtons.HasFlag(ButtonVisibility.Minimize) ? Visibility.Visible : Visibility.Collapsed;
            this.MaximizeButton.Visibility = this.VisibleButtons.HasFlag(ButtonVisibility.Maximize) ? Visibility.Visible : Visibility.Collapsed;
            this.CloseButton.Visibility = this.VisibleButtons.HasFlag(ButtonVisibility.Close) ? Visibility.Visible : Visibility.Collapsed;
        }

        private void TitleBar_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            // Called from the left-button-down handler, since DragMove needs the left button held.
            Window.GetWindow(this)?.DragMove();
        }

        private void MinimizeButton_Click(object sender, RoutedEventArgs e)
        {
            Window.GetWindow(this).WindowState = WindowState.Minimized;
        }

        private void MaximizeButton_Click(object sender, RoutedEventArgs e)
        {
            Window window = Window.GetWindow(this);
            // Toggles the state: a maximized window is restored, and any other state, minimized
            // included, becomes maximized.
            window.WindowState = window.WindowState == WindowState.Maximized ? WindowState.Normal : WindowState.Maximized;
        }

        private void CloseButton_Click(object sender, RoutedEventArgs e)
        {
            Window.GetWindow(this).Close();
        }
    }
}
