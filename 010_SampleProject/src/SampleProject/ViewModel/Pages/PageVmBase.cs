/*
 * Base class for page view models: the hosting window assigns delegates for navigation, splash,
 * message and dialog display, and derived pages override the virtual Shown and Closing hooks. The
 * file dialog helpers return the chosen path, or an empty string on cancel. The error helpers
 * build their text from resources and show it through MessageDialog directly, not through the
 * ShowMessageDialog delegate.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows;
using Microsoft.Win32;
using SolveRex;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using static SolveRex.MessageDialog;

namespace SampleProject.ViewModel.Pages
{
    /// <summary>
    /// ページのViewModelの基底クラス
    /// ※画面遷移・スプラッシュ・メッセージ・ダイアログ表示は表示元のウィンドウが紐付ける(WindowVmBase.RegisterPageEvents)
    /// </summary>
    public class PageVmBase : ViewModelBase
    {
        #region Property

        /// <summary>
        /// 画面遷移メソッド
        /// </summary>
        public Action<PageVmBase> NavigatePage { get; set; }

        /// <summary>
        /// スプラッシュ表示メソッド
        /// </summary>
        public Action<string, Action> ShowSplash { get; set; }

        /// <summary>
        /// スプラッシュ消去メソッド
        /// </summary>
        public Action CloseSplash { get; set; }

        /// <summary>
        /// MessageDialog表示メソッド
        /// </summary>
        public Func<string, MessageTypes, MessageBoxResult> ShowMessageDialog { get; set; }

        /// <summary>
        /// ダイアログウィンドウ表示メソッド
        /// </summary>
        public Func<DialogVmBase, object> ShowDialogWindow { get; set; }

        /// <summary>
        /// ページを閉じた後に呼び出すメソッド
        /// </summary>
        public Action CloseAction { get; set; }

        /// <summary>
        /// 表示結果(Shownで設定し、表示元が確認する)
        /// </summary>
        public ShownResult ShownResult { get; set; } = ShownResult.OK;

        /// <summary>
        /// タイトル
        /// </summary>
        public virtual string Title { get; set; } = string.Empty;

        #endregion

        #region Method

        /// <summary>
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public virtual void Shown()
        {
        }

        /// <summary>
        /// 閉じる前に呼び出すメソッド
        /// </summary>
        /// <param name="closeReason">閉じる理由</param>
        /// <returns>trueなら閉じるのをキャンセルする</returns>
        public virtual bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // By default closing is never cancelled, whatever the reason; an override returns true
            // to keep the page open.
            return false;
        }

        /// <summary>
        /// ファイルを開くダイアログを表示する
        /// </summary>
        /// <param name="defaultPath">初期表示パス</param>
        /// <param name="filter">ファイルフィルタ</param>
        /// <returns>選択したファイルのパス(キャンセル時は空文字)</returns>
        public virtual string GetOpenFilePath(string defaultPath, string filter)
        {
            var openFileDialog = new OpenFileDialog { Filter = filter };
            // The initial folder is set only when the path is non-blank and exists; otherwise the
            // dialog chooses its own starting folder.
            if (!string.IsNullOrWhiteSpace(defaultPath) && Directory.Exists(defaultPath))
            {
                openFileDialog.InitialDirectory = defaultPath;
            }

            // ShowDialog returns a nullable bool, so comparing with true treats both false and
            // null as no selection; callers must test for an empty string, not null.
            return openFileDialog.ShowDialog() == true ? openFileDialog.FileName : string.Empty;
        }

        /// <summary>
        /// 名前を付けて保存ダイアログを表示する
        /// </summary>
        /// <param name="defaultPath">初期表示パス</param>
        /// <param name="fileName">初期ファイル名</param>
        /// <param name="filter">ファイルフィルタ</param>
        /// <param name="overwritePrompt">上書き確認を行うか</param>
        /// <returns>選択したファイルのパス(キャンセル時は空文字)</returns>
        public virtual string GetSaveFilePath(string defaultPath, string fileName, string filter, bool overwritePrompt = true)
        {
            // Same pattern as the open dialog; OverwritePrompt defaults to true, so the dialog
            // itself asks before an existing file is replaced.
            var saveFileDialog = new SaveFileDialog { FileName = fileName, Filter = filter, OverwritePrompt = overwritePrompt };
            if (!string.IsNullOrWhiteSpace(defaultPath) && Directory.Exists(defaultPath))
            {
                saveFileDialog.InitialDirectory = defaultPath;
            }

            return saveFileDialog.ShowDialog() == true ? saveFileDialog.FileName : string.Empty;
        }

        /// <summary>
        /// ファイル書込み失敗メッセージを表示する
        /// </summary>
        /// <param name="exception">書込み時の例外</param>
        /// <param name="filePath">書込み先のファイルパス</param>
        public void ShowWriteFileErrorMessage(Exception exception, string filePath)
        {
            // Only the file name goes into the format string, followed by a new line and the
            // exception message; for example, a path ending in a.csv puts "a.csv" in the first
            // line.
            var message = string.Format(Resources.MsgErrorSaveFailureWithDetails, Path.GetFileName(filePath))
                + Environment.NewLine + exception.Message;
            // The message is owned by the application's main window, not by this page's host.
            MessageDialog.ShowDialog(MessageTypes.Error, message, Application.Current.MainWindow);
        }

        /// <summary>
        /// Config(ソフトリセット)失敗時のメッセージを表示する
        /// </summary>
        /// <param name="rebootErrorType">失敗の種類</param>
        /// <param name="ampNames">対象アンプの表示名</param>
        /// <param name="owner">メッセージの親ウィンドウ(省略時はメインウィンドウ)</param>
        public void ShowConfigOrSoftResetErrorMessageForSingleAmp(RebootErrorType rebootErrorType, List<string> ampNames, Window owner = null)
        {
            string message;
            // Each listed failure type has its own resource text; any other enum value falls back
            // to the manual reboot prompt.
            switch (rebootErrorType)
            {
                case RebootErrorType.Success:
                    // Success returns before any message is built, so callers can pass every
                    // result through unconditionally.
                    return;
                case RebootErrorType.OfflineError:
                    message = Resources.MsgErrorOffline;
                    break;
                case RebootErrorType.PowerOFFError:
                    message = Resources.MsgNeedConfigCommandAndServoOff;
                    break;
                case RebootErrorType.PowerONError:
                    message = Resources.MsgNeedReintroductionPowerSupply;
                    break;
                default:
                    message = Resources.MsgPromptNeedManualReboot;
                    break;
            }

            // Amp names come first, one per line, then the reason; for example, ["Amp1","Amp2"]
            // gives "Amp1", "Amp2", then the reason on the third line.
            message = string.Join(Environment.NewLine, ampNames) + Environment.NewLine + message;
            // When owner is omitted or null, the main window is used instead.
            MessageDialog.ShowDialog(MessageTypes.Error, message, owner ?? Application.Current.MainWindow);
        }

        #endregion
    }
}
