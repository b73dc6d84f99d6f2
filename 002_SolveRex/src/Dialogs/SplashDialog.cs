/*
 * Shows a modeless busy message over an owner window and holds at most one at a time. Show creates
 * and opens a MessageDialog only when none is held, SplashChangeRequest swaps its text, and Close
 * shuts it and clears the reference so the next Show opens a fresh one.
 */
using System;
using System.Windows;
using SolveRex.ViewModel;

namespace SolveRex.Dialogs
{
    /// <summary>
    /// 処理中に表示するスプラッシュ（モードレス）。
    /// ボタンのない MessageDialog に待機アイコンとメッセージを表示し、キャンセル処理があればキャンセルボタンを出します。
    /// </summary>
    public class SplashDialog
    {
        private readonly Window owner;
        private MessageDialog dialog;

        public SplashDialog(Window owner)
        {
            this.owner = owner;
        }

        /// <summary>
        /// スプラッシュを表示します（表示中なら何もしません）
        /// </summary>
        /// <param name="message">メッセージ</param>
        /// <param name="cancelAction">キャンセルボタンで実行する処理（null ならボタンなし）</param>
        /// <param name="title">タイトル</param>
        /// <param name="showLoadingIcon">待機アイコンを表示するか</param>
        public void Show(string message, Action cancelAction = null, string title = "", bool showLoadingIcon = true)
        {
            // A second Show while one is open keeps the first message, title and cancel action;
            // use SplashChangeRequest to change the text.
            if (this.dialog != null)
            {
                return;
            }

            this.dialog = new MessageDialog(MessageDialog.MessageTypes.None, this.owner, MessageDialog.DefaultButton.Cancel);
            this.dialog.Title = title;
            this.dialog.splashText.Text = message;
            MessageDialog.SetDialogIcon(this.dialog, showLoadingIcon ? MessageDialog.MessageBoxIcon.Loading : MessageDialog.MessageBoxIcon.None);

            if (cancelAction != null)
            {
                // When no default thread culture is set, LCID 0 is passed to the resource lookup
                // for the cancel button text.
                var lang = System.Globalization.CultureInfo.DefaultThreadCurrentCulture?.LCID ?? 0;
                this.dialog.CancelButton.Content = MessageDialog.Resource.GetResource(lang, MessageDialog.Resource.ResourceId.Cancel);
                this.dialog.CancelCommand = new DelegateCommand(cancelAction);
            }

            this.dialog.Show();
        }

        /// <summary>
        /// 表示中のメッセージを変更します
        /// </summary>
        public void SplashChangeRequest(string message)
        {
            // Calls made while no splash is held are ignored.
            if (this.dialog != null)
            {
                this.dialog.splashText.Text = message;
            }
        }

        /// <summary>
        /// スプラッシュを閉じます。開いているモードレスダイアログがなければ（0）オーナーをアクティブに戻します。
        /// </summary>
        /// <param name="modelessCount">オーナー配下で開いているモードレスダイアログの数</param>
        public void Close(int modelessCount = 0)
        {
            if (this.dialog == null)
            {
                return;
            }

            this.dialog.Close();
            this.dialog = null;

            // A nonzero count leaves the owner's activation as it is.
            if (modelessCount == 0)
            {
                this.owner?.Activate();
            }
        }

        /// <summary>
        /// スプラッシュを閉じます
        /// </summary>
        public void Close(MessageDialog.MessageResults result)
        {
            // The result is ignored. This behaves like Close with a zero count, so the owner is
            // reactivated.
            this.Close(0);
        }
    }
}
