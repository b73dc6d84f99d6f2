/*
 * Backs the confirmation shown when leaving the post-auto-tuning page. It asks whether to keep the
 * inertia (or mass) setting and the notch setting. The caller reads ResultValue and the two hold
 * flags after the window closes.
 */
using SolveRex.ViewModel;
using SampleProject.Properties;
using SampleProject.ViewModel.Dialogs;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    public class A7PostAutoTuningTearDownDialogVm : DialogVmBase
    {
        private bool isHoldInertiaMode;
        private bool isHoldNotchMode;
        private bool isLinear;
        public A7PostAutoTuningTearDownDialogVm(bool isLinear)
        {
            // Starts false, so closing without OK reads as a cancel.
            this.ResultValue = false;

            this.isLinear = isLinear;

            this.OkCommand = new DelegateCommand(this.ExecuteOkCommand);
            this.CancelCommand = new DelegateCommand(this.ExecuteCnacelCommand);
        }
        public string Title { get { return Resources.TitleA7PostAutoTuningTearDownDialog; } }
        public string TextInertiaMode
        {
            // Linear motors get the mass-ratio wording instead of inertia ratio.
            get { return this.isLinear ? Resources.AutomaticMassRatioSetup : Resources.AutomaticInertiaRatioSetup; }
        }
        public bool IsHoldInertiaMode
        {
            get { return this.isHoldInertiaMode; }
            set
            {
                this.isHoldInertiaMode = value;
                this.OnPropertyChanged(() => this.IsHoldInertiaMode);
            }
        }
        public bool IsHoldNotchMode
        {
            get { return this.isHoldNotchMode; }
            set
            {
                this.isHoldNotchMode = value;
                this.OnPropertyChanged(() => this.IsHoldNotchMode);
            }
        }
        public DelegateCommand OkCommand { get; }
        public DelegateCommand CancelCommand { get; }
        private void ExecuteOkCommand()
        {
            this.ResultValue = true;
            this.CloseDialogWindow(this);
        }
        /// <summary>
        /// Cancel closes with ResultValue left false.
        /// </summary>
        private void ExecuteCnacelCommand()
        {
            this.CloseDialogWindow(this);
        }
    }
}
