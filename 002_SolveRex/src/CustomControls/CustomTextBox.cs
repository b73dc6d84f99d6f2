/*
 * Holds back TextChanged while an IME composition is in progress, but only when
 * IsConversionTextChangedEnabled is false; the default is true. Three TextCompositionManager
 * preview handlers, registered in the constructor, keep imeFlg current. A composition start sets
 * the flag, and a completed input or an update with empty composition text clears it.
 * OnTextChanged consults the flag and marks the event handled instead of forwarding it.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// IME変換中のTextChangedイベントを抑制できるテキストボックス
    /// </summary>
    public class CustomTextBox : TextBox
    {
        /// <summary>
        /// プロパティ: IsConversionTextChangedEnabled
        /// </summary>
        public static readonly DependencyProperty IsConversionTextChangedEnabledProperty =
            DependencyProperty.Register("IsConversionTextChangedEnabled", typeof(bool), typeof(CustomTextBox), new PropertyMetadata(true));

        /// <summary>
        /// IME入力中か
        /// </summary>
        bool imeFlg = false;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public CustomTextBox()
            : base()
        {
            // IMEの初期化
            TextCompositionManager.AddPreviewTextInputHandler(
                this, new TextCompositionEventHandler(OnPreviewTextInput));
            // The flag set here stays set until OnPreviewTextInput or an empty update clears it.
            TextCompositionManager.AddPreviewTextInputStartHandler(
                this, new TextCompositionEventHandler(OnPreviewTextInputStart));
            TextCompositionManager.AddPreviewTextInputUpdateHandler(
                this, new TextCompositionEventHandler(OnPreviewTextInputUpdate));
        }

        /// <summary>
        /// IME変換中にもTextChangedイベントを発生させるかの取得と設定
        /// </summary>
        public bool IsConversionTextChangedEnabled
        {
            get { return (bool)this.GetValue(IsConversionTextChangedEnabledProperty); }
            set { this.SetValue(IsConversionTextChangedEnabledProperty, value); }
        }

        /// <summary>
        /// IME変換中はTextChangedイベントを抑制する
        /// </summary>
        /// <param name="e"></param>
        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            // Only when both hold is the change swallowed; otherwise the base class raises
            // TextChanged as usual.
            if (this.imeFlg && !this.IsConversionTextChangedEnabled)
            {
                // IMEによる変換中なら
                e.Handled = true;
                return;
            }

            base.OnTextChanged(e);
        }

        /// <summary>
        /// IME入力完了イベントのハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnPreviewTextInput(object sender, TextCompositionEventArgs e)
        {
            // Completed input ends the composition, so TextChanged is forwarded again from here
            // on.
            this.imeFlg = false;
        }
        /// <summary>
        /// IME入力開始イベントのハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnPreviewTextInputStart(object sender, TextCompositionEventArgs e)
        {
            // From here until the composition ends, every TextChanged is treated as part of the
            // composition.
            this.imeFlg = true;
        }
        /// <summary>
        /// IME入力アップデートイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnPreviewTextInputUpdate(object sender, TextCompositionEventArgs e)
        {
            // 変換中の文字列が無くなったら入力中ではない
            if (e.TextComposition.CompositionText.Length == 0)
            {
                this.imeFlg = false;
            }
        }
    }
}
