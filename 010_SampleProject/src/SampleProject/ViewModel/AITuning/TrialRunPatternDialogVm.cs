/*
 * View model of the trial run pattern dialog. It starts on a TrialRunPatternSettingPageVm and
 * forwards its Shown and Closing calls to whichever page is current when they are called.
 */
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.AITuning
{
    /// <summary>
    /// 試運転パターンダイアログのViewModel
    /// </summary>
    public class TrialRunPatternDialogVm : DialogVmBase
    {
        private PageVmBase currentPageVm;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public TrialRunPatternDialogVm()
        {
            // The field is assigned directly, so no change notice is raised; bindings read this
            // first page when they first evaluate.
            this.currentPageVm = new TrialRunPatternSettingPageVm();
        }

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
        /// 表示された際に呼び出すメソッド
        /// </summary>
        public override void Shown()
        {
            // Does nothing if CurrentPageVm has been set to null.
            this.CurrentPageVm?.Shown();
        }

        /// <summary>
        /// 閉じる前に表示中のページを閉じる
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // With no current page Closing returns false; otherwise the page's own answer is
            // returned.
            return this.CurrentPageVm?.Closing(closeReason) ?? false;
        }
    }
}
