/*
 * View model of the AI tuning setting page. It holds the selected purpose index for binding and
 * two flags recording whether the operation count field and the settings grid have been clicked
 * once.
 */
using SampleProject.ViewModel.Pages;

namespace SampleProject.ViewModel.AITuning
{
    /// <summary>
    /// AIチューニング設定ページのViewModel
    /// </summary>
    public class AITuningSettingPageVm : PageVmBase
    {
        private int purposeTypeSelectIndex;

        /// <summary>
        /// 選択中の調整目的のインデックス
        /// </summary>
        public int PurposeTypeSelectIndex
        {
            get { return this.purposeTypeSelectIndex; }
            set
            {
                // Notified on every set, with no range check against the purpose list.
                this.purposeTypeSelectIndex = value;
                this.OnPropertyChanged(() => this.PurposeTypeSelectIndex);
            }
        }

        /// <summary>
        /// 動作回数欄を一度クリックしたか
        /// </summary>
        public bool IsOperationCountClicked { get; set; }

        /// <summary>
        /// 設定表を一度クリックしたか
        /// </summary>
        public bool IsDataGridClicked { get; set; }
    }
}
