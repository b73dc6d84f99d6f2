/*
 * Holds the state of a modeless force-output dialog for one servo amp and tells its caller when
 * the dialog closes. The caller swaps the target amp through Amp when the device changes and can
 * call InitOutputSignals to make bound views re-read the current amp. Closing raises ClosedEvent
 * on every close attempt, whatever the close reason.
 */
using System;
using SampleProject.Model.Device;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// 強制出力ダイアログのViewModel
    /// ※モードレスで表示し、閉じた時に呼出し元へ通知する
    /// </summary>
    public class ForceOutputDialogVm : DialogVmBase
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="selectedAmp">対象アンプ</param>
        public ForceOutputDialogVm(ServoAmp selectedAmp)
        {
            this.SelectedAmp = selectedAmp;
            // Marking the dialog modeless is what makes the close notification needed, because the
            // caller does not wait for the dialog to return.
            this.IsModeless = true;
        }

        /// <summary>
        /// ダイアログを閉じた時のイベント
        /// </summary>
        public event Action ClosedEvent;

        /// <summary>
        /// 対象アンプ
        /// </summary>
        public ServoAmp SelectedAmp { get; private set; }

        /// <summary>
        /// 対象アンプ(呼出し元がデバイス変更時に付け替える)
        /// </summary>
        public ServoAmp Amp
        {
            get { return this.SelectedAmp; }
            // The setter writes through to SelectedAmp and raises the change for SelectedAmp, so
            // views bound to SelectedAmp refresh when the caller swaps the amp.
            set { this.SelectedAmp = value; this.OnPropertyChanged(() => this.SelectedAmp); }
        }

        /// <summary>
        /// 閉じる時の確認メッセージを出さないか
        /// </summary>
        public bool IsSkipConfimMsg { get; set; }

        /// <summary>
        /// 対象アンプの出力信号を表示し直す
        /// </summary>
        public void InitOutputSignals()
        {
            // The notification is raised without changing the amp, so bindings re-read the same
            // amp's current output signals.
            this.OnPropertyChanged(() => this.SelectedAmp);
        }

        /// <summary>
        /// 閉じる時に呼出し元へ通知する
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // The event fires before returning, whatever closeReason is passed, so the caller is
            // notified on every close attempt.
            this.ClosedEvent?.Invoke();
            return false;
        }
    }
}
