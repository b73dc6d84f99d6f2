/*
 * Code-behind for a page with a DataGrid that contains ComboBoxes. GotFocus and LostFocus keep
 * track of which ComboBox has focus. The grid's PreviewMouseWheel handler takes over wheel events
 * and raises a fresh MouseWheel event on the grid's parent, so the page scrolls instead of the
 * grid. A wheel event is left alone when it is already handled, or when the pointer is over the
 * focused ComboBox, so that ComboBox can still use the wheel.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SampleProject.View.IOSetting
{
    /// <summary>
    /// IOSettingPage.xaml の相互作用ロジック
    /// </summary>
    public partial class IOSettingPage : Page
    {
        /// <summary>フォーカスがあたっているComboBox</summary>
        private ComboBox focusedComboBox;

        /// <summary>初期化処理</summary>
        public IOSettingPage()
        {
            InitializeComponent();
        }

        /// <summary>
        /// DataGrid上でのマウスホイールの動きを親に伝えます
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.Input.MouseWheelEventArgs オブジェクト</param>
        private void DataGrid_PreviewMouseWheel(object sender, MouseWheelEventArgs e)
        {
            // ComboBoxを選択し、スクロールして他のConboBoxの選択項目が変更（ドロップダウンで選択してしまう）ことを回避するため。
            // フォーカスがあたっているかつ、ホバーしていないComboBoxの場合に処理を行う
            var isFocusedComboBox = (this.focusedComboBox != null) && this.focusedComboBox.IsMouseOver;

            // DataGrid上でのホイールイベントを伝播させる
            if (e.Handled == false && isFocusedComboBox == false)
            {
                // Marking the original event handled keeps the grid from scrolling, or a hovered
                // ComboBox from changing, with the same wheel turn.
                e.Handled = true;

                // A new event object copies the device, timestamp and delta; for example, one
                // notch of a typical wheel gives a Delta of 120 either way.
                var eventArgs = new MouseWheelEventArgs(e.MouseDevice, e.Timestamp, e.Delta);
                // MouseWheelEvent is the bubbling UIElement event, so once raised on the parent it
                // moves on up to whatever scroll container is above.
                eventArgs.RoutedEvent = MouseWheelEvent;
                eventArgs.Source = sender;
                (((Control)sender).Parent as UIElement)?.RaiseEvent(eventArgs);
            }
        }

        /// <summary>
        /// フォーカスをあてているComboBoxを取得する
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.RoutedEventArgs オブジェクト</param>
        private void ComboBox_GotFocus(object sender, RoutedEventArgs e)
        {
            // Updated on every focus change, so only the ComboBox focused most recently is
            // remembered.
            this.focusedComboBox = (ComboBox)sender;
        }

        /// <summary>
        /// フォーカスを失ったComboBoxを取得する
        /// </summary>
        /// <param name="sender">イベントの発生元のオブジェクト</param>
        /// <param name="e">イベントデータを格納する System.Windows.RoutedEventArgs オブジェクト</param>
        private void ComboBox_LostFocus(object sender, RoutedEventArgs e)
        {
            // Cleared when any ComboBox loses focus, which turns the wheel forwarding back on
            // everywhere.
            this.focusedComboBox = null;
        }
    }
}
