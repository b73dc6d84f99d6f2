/*
 * Backs a comment entry dialog where the user edits Comment. OK accepts the text only when it has
 * at most 20 lines. Otherwise it requests an error message through ShowMessageDialogEvent and the
 * dialog stays open. OK and Cancel both close through CloseWindowEvent, and the caller tells them
 * apart by reading Ok, which is set only on a successful OK.
 */
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Linq;
using System.Windows;

namespace Gantry.ViewModel.Dialogs
{
    /// <summary>
    /// コメント入力ダイアログ用のViewModel
    /// </summary>
    public class GantryCommentDialogVm:ViewModelBase
    {
        public GantryCommentDialogVm()
        {
            this.OkCommand = new DelegateCommand(this.OkCommandExec, CanOkCommandExec);
            this.CancelCommand = new DelegateCommand(this.CancelCommandExec);
        }

        /// <summary>
        /// ウインドウを閉じる要求イベント
        /// </summary>
        public event EventHandler<EventArgs> CloseWindowEvent;

        /// <summary>
        /// ダイアログメッセージを表示する要求イベント
        /// </summary>
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;

        /// <summary>
        /// コメント文字列の入力が完了したか
        /// </summary>
        public bool Ok { get; private set; }
        /// <summary>
        /// コメント情報の確定コマンド
        /// </summary>
        public DelegateCommand OkCommand { get; private set; }


        /// <summary>
        /// キャンセルコマンド
        /// </summary>
        public DelegateCommand CancelCommand { get; private set; }

        /// <summary>
        /// コメント文字列
        /// </summary>
        private string comment;
        /// <summary>
        /// コメント文字列
        /// </summary>
        public String Comment
        {
            set
            {
                this.comment = value;
                this.OnPropertyChanged(() => Comment);
            }
            get
            {
                return this.comment;
            }
        }

        /// <summary>
        /// ダイアログメッセージ表示処理
        /// </summary>
        public MessageBoxResult ShowMessageDialog(String message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.OkNg)
        {
            ShowMessageArgs arg = new ShowMessageArgs() { Message = message, Type = type };

            // The subscriber is expected to show the message and write the user's choice into
            // arg.Result; with no subscriber, the args' initial Result is returned.
            this.ShowMessageDialogEvent?.Invoke(this, arg);

            return arg.Result;
        }

        /// <summary>
        /// コメント情報の確定コマンドの実行
        /// </summary>
        public void OkCommandExec()
        {
            // A null Comment skips the line check and is accepted as is.
            if (Comment != null)
            {
                // Line count is the number of newline characters plus one, so 19 '\n' give 20
                // lines (accepted) and 20 give 21 (rejected); CRLF line ends count once each,
                // since only '\n' is counted.
                int lineFeedNumber = Comment.ToList().Where(c => c.Equals('\n')).Count() + 1;
                if (lineFeedNumber > 20)
                {
                    this.ShowMessageDialog(Properties.Resources.MsgErrorTooManyCommentLines);
                    return;
                }
            }

            this.Ok = true;

            this.CloseWindowEvent?.Invoke(this, null);
        }
        /// <summary>
        /// コメント情報の確定コマンドの実行可制御を行う
        /// </summary>
        public bool CanOkCommandExec()
        {
            //現バージョでは常に実行可
            return true;
        }
        /// <summary>
        /// キャンセルコマンドの実行
        /// </summary>
        public void CancelCommandExec()
        {
            // Leaves Ok false, so the caller treats the dialog as cancelled.
            this.CloseWindowEvent?.Invoke(this, null);
        }
    }
}
