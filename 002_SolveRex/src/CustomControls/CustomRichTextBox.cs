/*
 * Holds back TextChanged while an IME composition is in progress, but only when
 * IsConversionTextChangedEnabled is false. Its default is true, so by default every change is
 * passed on. The constructor registers three TextCompositionManager preview handlers that keep the
 * imeFlg field up to date: a composition start sets it, and either final text input or an update
 * with empty composition text clears it. OnTextChanged reads that flag and marks the event handled
 * instead of passing it on. OnPreviewKeyDown also stops IME-processed keys while any text is
 * selected.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    /// <summary>
    /// IME変換中のTextChangedイベントを抑制できるRichTextBox
    /// </summary>
    public class CustomRichTextBox : RichTextBox
    {
        /// <summary>
        /// プロパティ: IsConversionTextChangedEnabled
        /// </summary>
        public static readonly DependencyProperty IsConversionTextChangedEnabledProperty =
            DependencyProperty.Register("IsConversionTextChangedEnabled", typeof(bool), typeof(CustomRichTextBox), new PropertyMetadata(true));

        /// <summary>
        /// IME入力中か
        /// </summary>
        bool imeFlg = false;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public CustomRichTextBox()
           : base()
        {
            // IMEの初期化
            TextCompositionManager.AddPreviewTextInputHandler(
                this, new TextCompositionEventHandler(OnPreviewTextInput));
            // Start sets the flag, and it stays set until a completed input or an empty update
            // clears it, so every TextChanged raised in between counts as part of the composition.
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
        /// 選択中にImeProcessedキーが押された場合はハンドル済みとする
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            // Count() counts the characters of the selected text, so any non-empty selection
            // combined with an IME-processed key ends the key here and the base handler never runs
            // for it.
            if (Selection.Text.Count() > 0 && e.Key == Key.ImeProcessed)
            {
                e.Handled = true;
            }
            else
            {
                base.OnPreviewKeyDown(e);
            }
        }

        /// <summary>
        /// IME変換中はTextChangedイベントを抑制する
        /// </summary>
        /// <param name="e"></param>
        protected override void OnTextChanged(TextChangedEventArgs e)
        {
            // Both conditions must hold. Outside a composition, or with the property left at true,
            // the event reaches the base class, which raises TextChanged to subscribers.
            if (this.imeFlg && !this.IsConversionTextChangedEnabled)
            {
                // IMEによる変換中なら
                e.Handled = true;
                // Returning without calling the base means subscribers never see the intermediate
                // composition text, only the change that follows the final input.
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
            // Final text arriving ends the composition, so later TextChanged events pass through
            // again.
            this.imeFlg = false;
        }
        /// <summary>
        /// IME入力開始イベントのハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void OnPreviewTextInputStart(object sender, TextCompositionEventArgs e)
        {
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
