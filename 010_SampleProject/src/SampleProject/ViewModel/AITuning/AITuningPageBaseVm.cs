/*
 * View model of the AI tuning dialog. It holds the current page and the recovery-start and applied
 * flags, plus static helpers that check for and restore the parameters backed up in
 * AICoreSentinel's singleton preferences. Closing is handed to the current page.
 */
using SampleProject.Model.AITuning;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.AITuning
{
    /// <summary>
    /// AIチューニングダイアログのViewModel
    /// ※調整前にバックアップしたパラメータは、調整結果を適用せずに閉じた時に呼出し元が戻す
    /// </summary>
    public class AITuningPageBaseVm : DialogVmBase
    {
        private PageVmBase currentPageVm;

        /// <summary>
        /// 前回の続きから開始するか
        /// </summary>
        public bool IsRecoveryStart { get; set; }

        /// <summary>
        /// 調整結果を適用したか
        /// </summary>
        public bool IsApplied { get; set; }

        /// <summary>
        /// 表示中のページのViewModel
        /// </summary>
        public PageVmBase CurrentPageVm
        {
            get { return this.currentPageVm; }
            set
            {
                this.currentPageVm = value;
                this.OnPropertyChanged(() => this.CurrentPageVm);
            }
        }

        /// <summary>
        /// 前回の続きから開始できるか(前回の調整でバックアップしたパラメータが残っている)
        /// </summary>
        public static bool IsEnableRecoveryStart()
        {
            // True when at least one backed-up parameter remains.
            return AICoreSentinel.Instance.Pref.BackupParameters.Count > 0;
        }

        /// <summary>
        /// バックアップしたパラメータをアンプに戻す
        /// </summary>
        public static void RestoreParameters()
        {
            // Passes the sentinel's current Target to RecoveryParameter on the preferences, so the
            // restore goes to whichever target the sentinel holds at call time.
            AICoreSentinel.Instance.Pref.RecoveryParameter(AICoreSentinel.Instance.Target);
        }

        /// <summary>
        /// パラメータを戻す必要があるか(調整結果を適用せずに閉じた)
        /// </summary>
        public bool IsRecoveryParameter()
        {
            // True whenever IsApplied is still false, however the dialog was closed.
            return !this.IsApplied;
        }

        /// <summary>
        /// 閉じる前に表示中のページを閉じる
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // With no current page the result is false; otherwise the page's own answer is
            // returned.
            return this.CurrentPageVm?.Closing(closeReason) ?? false;
        }
    }
}
