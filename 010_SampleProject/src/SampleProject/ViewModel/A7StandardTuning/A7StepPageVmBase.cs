/*
 * Base for the step pages of A7 standard auto tuning. It supplies permissive default hooks for
 * advancing, closing, alarms and file drops, which derived steps can override. IsTuningStarted is
 * static, so every step instance shares one value. Alarm dialogs go through the page's
 * ShowDialogWindow when it is set, and otherwise through the main window's view model.
 */
using System.Windows;
using SampleProject.ViewModel.Alarm;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.A7StandardTuning
{
    /// <summary>
    /// A7標準オートチューニングの各ステップページのViewModelの基底クラス
    /// </summary>
    public class A7StepPageVmBase : PageVmBase
    {
        /// <summary>
        /// 警報が発報されたか
        /// </summary>
        public bool IsAlarm { get; protected set; }

        /// <summary>
        /// 標準チューニングが動いているか (ステップ1で初期化、ステップ2の開始でオン)
        /// </summary>
        public static bool IsTuningStarted { get; set; }

        /// <summary>
        /// 次のステップに移行可能か
        /// </summary>
        public virtual bool CanNextStep()
        {
            // By default a step always allows moving to the next one.
            return true;
        }

        /// <summary>
        /// ダイアログを閉じてよいか(最後のステップで確認する)
        /// </summary>
        public virtual bool ConfirmCloseDialog()
        {
            return true;
        }

        /// <summary>
        /// 警報が発報されたときのコールバック
        /// </summary>
        public virtual void CallbackHasAlarm()
        {
            // Once set, IsAlarm is never cleared by this class.
            this.IsAlarm = true;
        }

        /// <summary>
        /// ドロップされたファイルを読み込む
        /// </summary>
        /// <param name="files">ファイルパス</param>
        public virtual void DropFile(string[] files)
        {
        }

        /// <summary>
        /// アラーム・警告ダイアログを表示する
        /// </summary>
        protected void ShowAlarmAndWarningDialog()
        {
            var vm = new AlarmAndWarningDialogVm();
            // Without a ShowDialogWindow handler, the dialog goes to the MainWindowVm of the
            // application's main window. If that DataContext is not a MainWindowVm, nothing is
            // shown.
            if (this.ShowDialogWindow != null)
            {
                this.ShowDialogWindow(vm);
            }
            else
            {
                (Application.Current.MainWindow.DataContext as MainWindowVm)?.ShowDialogWindow(vm);
            }
        }
    }
}
