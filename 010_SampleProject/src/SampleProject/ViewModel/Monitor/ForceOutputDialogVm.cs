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
            this.IsModeless = true;
        }

        /// <summary>
        /// ダイアログを閉じた時のイベント
        /// </summary>
        public event Action ClosedEvent;

        /// <summary>
        /// 対象アンプ
        /// </summary>
        public ServoAmp SelectedAmp { get; }

        /// <summary>
        /// 閉じる時に呼出し元へ通知する
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            this.ClosedEvent?.Invoke();
            return false;
        }
    }
}
