using SolveRex.ViewModel;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// Base of the pages that MotorAutoSetupPageVm switches between (tuning results, steps 1 to
    /// 3): the overlay shown while tuning runs, and the calls made when a page is shown or left.
    /// </summary>
    public abstract class MotorAutoSetupStepPageBase : ViewModelBase
    {
        private bool isOverlay;
        private string overlayText;

        public virtual bool IsOverlay
        {
            get { return this.isOverlay; }
            set { this.isOverlay = value; this.OnPropertyChanged(() => this.IsOverlay); }
        }

        public virtual string OverlayText
        {
            get { return this.overlayText; }
            set { this.overlayText = value; this.OnPropertyChanged(() => this.OverlayText); }
        }

        /// <summary>ページが表示された</summary>
        public virtual void Shown()
        {
        }

        /// <summary>ページから離れる</summary>
        public virtual void Closing()
        {
        }

        /// <summary>解析データ(MASファイル)が変わった</summary>
        public virtual void NotifyMasDataChanged()
        {
        }
    }
}
