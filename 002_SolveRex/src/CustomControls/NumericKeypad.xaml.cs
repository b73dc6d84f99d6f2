/*
 * Implements an on-screen keypad popup that edits the TextBox passed to ShowKeypad, which must be
 * called first. Until then, or when the target is not a TextBox, every key does nothing. Each
 * button's Tag selects its action in Key_Click. Digits, the culture's decimal separator and the
 * negative sign go in as text compositions, so the target checks them as typed input. Back, Clear
 * and removing a sign edit the text directly. Enter is raised on the target as a Return key press
 * and then closes the popup.
 */
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// 数値入力用のキーパッド（ポップアップ）。
    /// キーは対象テキストボックスへの文字入力として送られるので、NumericBox の入力規則がそのまま働き、
    /// Enter は Return キーとして送られて値が確定します。
    /// </summary>
    public partial class NumericKeypad : Popup
    {
        /// <summary>
        /// 入力先のテキストボックス
        /// </summary>
        private TextBox target;

        public NumericKeypad()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// 小数点キーの有効/無効を取得または設定します
        /// </summary>
        public bool IsDecimalEnabled
        {
            get { return this.DecimalButton.IsEnabled; }
            set { this.DecimalButton.IsEnabled = value; }
        }

        /// <summary>
        /// 符号反転キーの有効/無効を取得または設定します
        /// </summary>
        public bool IsNegateEnabled
        {
            get { return this.NegateButton.IsEnabled; }
            set { this.NegateButton.IsEnabled = value; }
        }

        /// <summary>
        /// 対象の位置にキーパッドを表示します
        /// </summary>
        public void ShowKeypad(UIElement target, PlacementMode placement)
        {
            // A target that is not a TextBox still positions and opens the popup, but leaves no
            // box for the keys to act on.
            this.target = target as TextBox;
            this.PlacementTarget = target;
            this.Placement = placement;
            this.IsOpen = true;
        }

        /// <summary>
        /// 対象がフォーカスを失ったときにキーパッドを閉じます
        /// </summary>
        public void LostKeyFocus()
        {
            this.IsOpen = false;
        }

        private void Key_Click(object sender, RoutedEventArgs e)
        {
            if (this.target == null)
            {
                return;
            }

            NumberFormatInfo format = CultureInfo.CurrentCulture.NumberFormat;
            string key = (string)((Button)sender).Tag;
            switch (key)
            {
                case "Back":
                    // With nothing selected, the character left of the caret is selected and then
                    // removed; for example, "123" with the caret at the end becomes "12". With the
                    // caret at the start and nothing selected, the text does not change.
                    if (this.target.SelectionLength == 0 && this.target.CaretIndex > 0)
                    {
                        this.target.Select(this.target.CaretIndex - 1, 1);
                    }
                    this.target.SelectedText = string.Empty;
                    break;
                case "Clear":
                    this.target.Clear();
                    break;
                case "Enter":
                    // The popup closes even when SendKey could not deliver the key.
                    this.SendKey(Key.Return);
                    this.IsOpen = false;
                    break;
                case "Decimal":
                    // The separator comes from the current culture, so it is not always a period.
                    this.SendText(format.NumberDecimalSeparator);
                    break;
                case "Negate":
                    // An existing sign is cut from the text directly. Otherwise the caret moves to
                    // the start so the sign sent next lands in front; for example, "5" becomes
                    // "-5" if the target accepts it.
                    if (this.target.Text.StartsWith(format.NegativeSign))
                    {
                        this.target.Text = this.target.Text.Substring(format.NegativeSign.Length);
                    }
                    else
                    {
                        this.target.CaretIndex = 0;
                        this.SendText(format.NegativeSign);
                    }
                    break;
                default:
                    this.SendText(key);
                    break;
            }
        }

        /// <summary>
        /// 文字入力として対象へ送ります（対象の OnTextInput が入力を検証します）
        /// </summary>
        private void SendText(string text)
        {
            TextCompositionManager.StartComposition(new TextComposition(InputManager.Current, this.target, text));
        }

        /// <summary>
        /// キー押下として対象へ送ります
        /// </summary>
        private void SendKey(Key key)
        {
            PresentationSource source = PresentationSource.FromVisual(this.target);
            if (source == null)
            {
                return;
            }

            // Only PreviewKeyDown is raised, with a zero timestamp. A target that is not currently
            // displayed has no presentation source and receives nothing.
            this.target.RaiseEvent(new KeyEventArgs(Keyboard.PrimaryDevice, source, 0, key) { RoutedEvent = Keyboard.PreviewKeyDownEvent });
        }
    }
}
