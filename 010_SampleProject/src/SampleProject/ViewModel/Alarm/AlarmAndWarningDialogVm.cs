using System;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.Alarm
{
    /// <summary>
    /// アラーム・警告ダイアログのViewModel
    /// ※関連ページへの移動はイベントでメインウィンドウに依頼する
    /// </summary>
    public class AlarmAndWarningDialogVm : DialogVmBase
    {
        /// <summary>
        /// 関連パラメータのページへ移動する時のイベント(SolutionParameterEventArgs)
        /// </summary>
        public event EventHandler NavigateToParameterPageEvent;

        /// <summary>
        /// ドライブレコーダのページへ移動する時のイベント
        /// </summary>
        public event EventHandler NavigateToDriveRecorderPageEvent;

        /// <summary>
        /// 劣化診断のページへ移動する時のイベント
        /// </summary>
        public event EventHandler NavigateToDeteriorationDiagnosisPageEvent;

        public AlarmAndWarningDialogVm()
        {
        }

        /// <summary>
        /// 関連パラメータのページへ移動する
        /// </summary>
        /// <param name="e">関連パラメータの情報</param>
        public void NavigateToParameterPage(EventArgs e)
        {
            this.NavigateToParameterPageEvent?.Invoke(this, e);
        }

        /// <summary>
        /// ドライブレコーダのページへ移動する
        /// </summary>
        public void NavigateToDriveRecorderPage()
        {
            this.NavigateToDriveRecorderPageEvent?.Invoke(this, EventArgs.Empty);
        }

        /// <summary>
        /// 劣化診断のページへ移動する
        /// </summary>
        public void NavigateToDeteriorationDiagnosisPage()
        {
            this.NavigateToDeteriorationDiagnosisPageEvent?.Invoke(this, EventArgs.Empty);
        }
    }
}
