/*
 * Limits the TextBox by text elements rather than characters whenever MaxElement is zero or more,
 * by recomputing the built-in MaxLength from the counts of UTF-16 chars and text elements. The
 * paste handler works out the text that a paste will produce, and the text-change handler reads
 * the current Text; both run the same trimming and arithmetic. Enter and loss of keyboard focus
 * both push Text to its binding source, when a binding exists.
 */
using System.Globalization;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;

namespace SolveRex.CustomControls
{
    public class MaxElementTextBox : TextBox
    {
        #region MaxLengthFix

        /// <summary>
        /// The default of int.MinValue leaves the limit off: both handlers return at once for any
        /// negative value, so MaxLength is only touched once a value of zero or more is set.
        /// </summary>
        public static readonly DependencyProperty MaxElementProperty =
            DependencyProperty.Register("MaxElement", typeof(int), typeof(MaxElementTextBox),
                // デフォルト値として、 Int.MinValue をセットしておく
                new PropertyMetadata(int.MinValue));
        /// <summary>
        /// True only while the focus-loss handler runs UpdateSource, so a nested focus loss raised
        /// during that push is skipped instead of pushing again.
        /// </summary>
        private bool isLostKeyboardFocusLockFlag = false;

        /// <summary>
        /// 入力できる文字数(バイト・エレメント)を設定する。<br/>
        /// maxlengthプロパティとの併用非対応<br/>
        /// 半角記号、半角数字のmaxlengthは2,<br/>
        /// 半角英語、全角記号、全角数字のmaxlengthは3,<br/>
        /// 全角英語、ひらがな、全角カタカナは4,<br/>
        /// 漢字は5に設定する。単位がバイトなので、要注意。
        /// </summary>
        public int MaxElement
        {
            get { return (int)GetValue(MaxElementProperty); }
            set { SetValue(MaxElementProperty, value); }
        }

        public MaxElementTextBox()
        {
            TextChanged += this.MaxLengthFix_TextChanged;
            // The pasting event is raised before the clipboard text is inserted, so MaxLength can
            // be set from the text the paste is about to produce.
            DataObject.AddPastingHandler(this, OnPaste);
        }

        protected override void OnPreviewKeyDown(KeyEventArgs e)
        {
            if (e.Key == Key.Return)
            {
                //バインディングエラーによってソースがクリアされたのならセットし直す (初期値)
                // Enter pushes the current text to the binding source right away, whatever the
                // binding's update trigger is.
                BindingOperations.GetBindingExpression(this, TextProperty)?.UpdateSource();
            }

            //Returnキー押下時に指定したイベントを発生させる
            //e.NewFocusがnullになるのを防ぐ
            OnKeyDown(e);
        }

        /// <summary>
        /// フォーカスが変更されたときの処理
        /// </summary>
        protected override void OnPreviewLostKeyboardFocus(KeyboardFocusChangedEventArgs e)
        {
            //進むキーが押されたかどうかを確認する
            IInputElement ie = e.NewFocus;

            //同じEvent時は飛ばす、EditorContextMenu選択時は飛ばす
            if (!isLostKeyboardFocusLockFlag && (ie == null || ie.GetType().Name != "EditorContextMenu"))
            {
                isLostKeyboardFocusLockFlag = true;

                //バインディングエラーによってソースがクリアされたのならセットし直す (検証時)
                BindingOperations.GetBindingExpression(this, TextProperty)?.UpdateSource();

                isLostKeyboardFocusLockFlag = false;
            }
        }

        /// <summary>
        /// 貼り付け時の処理
        /// </summary>
        private void OnPaste(object sender,DataObjectPastingEventArgs e)
        {
            if(MaxElement < 0)
                return;

            // The true argument also accepts data that can be converted to Unicode text; any other
            // data is pasted with MaxLength left as it was.
            if (!e.SourceDataObject.GetDataPresent(DataFormats.UnicodeText, true))
                return; //文字列出ない時は処理をしない
            string text = e.SourceDataObject.GetData(DataFormats.UnicodeText) as string;

            if (string.IsNullOrEmpty(text))
                return; //空文字列の時は処理をしない

            //貼り付け前のSelectionStartを覚える
            int startPos = SelectionStart;
            //選択されている文字列の長さを覚える
            int selectedTextLength = SelectionLength;

            //貼り付ける文字列を作成
            string beforeText = Text.Substring(0, startPos);
            // beforeText is Text with the selection removed, which is the part the paste replaces;
            // for example, Text "abcdef" with SelectionStart 2 and SelectionLength 2 gives "abef".
            beforeText += Text.Substring(startPos + selectedTextLength);

            //貼り付けられた文字列を作成
            string afterText = beforeText.Substring(0, startPos) + text;
            // Inserting at startPos gives the predicted result, so pasting "XY" into the example
            // yields "abXYef".
            afterText += beforeText.Substring(startPos);

            //貼り付けられていた文字列が長い時は、決められた文字数分の文字列にしておく
            //貼り付けた文字列全てが入りきらなかった時も、途中で切っておく
            if (new StringInfo(afterText).LengthInTextElements > MaxElement)
            {
                // Trimming by text elements never splits a surrogate pair or a combining sequence;
                // this string only feeds the MaxLength figure and does not change what gets
                // pasted.
                afterText = new StringInfo(afterText).SubstringByTextElements(0, MaxElement); ;
            }

            //全角・半角文字のバイト数からMaxLengthを算出する
            int te = afterText.Length;
            int tet = new StringInfo(afterText).LengthInTextElements;
            int sat = te - tet;
            int tat = tet - sat;
            // sat is the number of UTF-16 chars beyond one per text element, and tat is tet minus
            // sat. With MaxElement 5 and "abc": te 3, tet 3, sat 0, tat 3, so MaxLength is 7. A
            // lone surrogate-pair emoji gives te 2, tet 1, sat 1, tat 0, so MaxLength is 10.
            MaxLength = (MaxElement * 2) - tat;
        }

        /// <summary>
        /// テキスト変更時-入力できるバイト数を制限する
        /// </summary>
        private void MaxLengthFix_TextChanged(object sender, TextChangedEventArgs e)
        {
            if (MaxElement < 0)
                return;

            string tempText = Text;
            if (new StringInfo(tempText).LengthInTextElements > MaxElement)
            {
                // Text itself is never rewritten here; only MaxLength moves, and it is based on
                // the trimmed copy.
                tempText = new StringInfo(tempText).SubstringByTextElements(0, MaxElement);
            }

            int te = tempText.Length;
            int tet = new StringInfo(tempText).LengthInTextElements;
            int sat = te - tet;
            int tat = tet - sat;
            MaxLength = (MaxElement * 2) - tat;
        }

        #endregion

    }


}
