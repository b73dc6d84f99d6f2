/*
 * View model of the gain-limit dialog for a given amp. It holds the protection switch and
 * detection level edited in the dialog, and records in IsDialogOk which button closed it. Both
 * commands set the flag before asking the dialog base to close, so the result is already set by
 * the time the close happens.
 */
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    /// <summary>
    /// ゲイン制限(発振保護機能)ダイアログのViewModel
    /// ※OKで閉じた時だけ呼出し元が設定値をアンプに反映する
    /// </summary>
    public class GainLimitDialogVm : DialogVmBase
    {
        private bool isEnableProtective;
        private int oscillationDetectionLevel;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="selectedAmp">対象アンプ</param>
        public GainLimitDialogVm(ServoAmp selectedAmp)
        {
            // The amp is kept for the caller and the view only. IsEnableProtective and
            // OscillationDetectionLevel start at false and 0 and are not loaded from the amp here.
            this.SelectedAmp = selectedAmp;
            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCancelCommand);
        }

        /// <summary>
        /// 対象アンプ
        /// </summary>
        public ServoAmp SelectedAmp { get; }

        /// <summary>
        /// OKで閉じたか
        /// </summary>
        public bool IsDialogOk { get; private set; }

        /// <summary>
        /// 発振保護機能を有効にするか
        /// </summary>
        public bool IsEnableProtective
        {
            get { return this.isEnableProtective; }
            set
            {
                this.isEnableProtective = value;
                this.OnPropertyChanged(() => this.IsEnableProtective);
            }
        }

        /// <summary>
        /// 発振検出レベル
        /// </summary>
        public int OscillationDetectionLevel
        {
            get { return this.oscillationDetectionLevel; }
            set
            {
                this.oscillationDetectionLevel = value;
                // The level is stored as given, with no range check.
                this.OnPropertyChanged(() => this.OscillationDetectionLevel);
            }
        }

        public DelegateCommand OkCommand { get; private set; }

        public DelegateCommand CancelCommand { get; private set; }

        private void ExecuteOkCommand()
        {
            this.IsDialogOk = true;
            // IsDialogOk is set before the close call, so anything reacting to the close already
            // sees true.
            this.CloseDialogWindow(this);
        }

        private void ExecuteCancelCommand()
        {
            // If neither command runs, for example when the window is closed another way, the flag
            // stays at its initial false, the same as Cancel.
            this.IsDialogOk = false;
            this.CloseDialogWindow(this);
        }
    }
}
