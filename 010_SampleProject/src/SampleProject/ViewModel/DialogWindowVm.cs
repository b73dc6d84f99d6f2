/*
 * Hosts one page view model, passes the window's shown and closing events to it, and lets the
 * page's answer decide whether closing is cancelled. It also offers a command that turns the servo
 * off on the first child motor of the selected device.
 */
using System.ComponentModel;
using SolveRex.ViewModel;
using SampleProject.Model.Managers;
using SampleProject.ViewModel.Pages;
using System.Linq;

namespace SampleProject.ViewModel
{
    public class DialogWindowVm : WindowVmBase
    {
        /// <summary>
        /// Shown and Closing both call into this page, so it must be assigned before the window is
        /// shown.
        /// </summary>
        private PageVmBase dialogPageVm;

        /// <summary>
        /// Constractor.
        /// </summary>
        public DialogWindowVm()
        {
            SelectedAmpServoOffCommand = new DelegateCommand(ExecuteSelectedAmpServoOffCommand);
        }

        public PageVmBase DialogPageVm
        {
            get
            {
                return dialogPageVm;
            }

            set
            {
                dialogPageVm = value;
                // The notification names the public property, so the raised property name follows
                // that property.
                OnPropertyChanged(() => DialogPageVm);
            }
        }

        public DelegateCommand SelectedAmpServoOffCommand { get; set; }

        /// <summary>
        /// on shown window
        /// </summary>
        public override void Shown()
        {
            // DialogVmの読み込み完了後イベント
            dialogPageVm.Shown();
        }
        /// <summary>
        /// on closing window
        /// </summary>
        /// <param name="e">event info.</param>
        public override void Closing(CancelEventArgs e)
        {
            // The page's result becomes Cancel, so true keeps the window open.
            e.Cancel = dialogPageVm.Closing(Types.Enums.CloseReason.Succession);
        }
        private void ExecuteSelectedAmpServoOffCommand()
        {
            // Takes the first device marked IsSelected, and does nothing when none is marked.
            var amp = PanatermManager.Instance.EditDevices.FirstOrDefault(d => d.IsSelected);
            if (amp == null)
            {
                return;
            }

            var motor = amp.Childs.FirstOrDefault();
            // Only the first child is used, and the command stops if it is missing or offline.
            if (motor == null || !motor.IsOnline)
            {
                return;
            }

            motor.ServoOFF();
            // Raised only after ServoOFF returns, with both flags false.
            motor.ServoOffEvent?.Invoke(this, false, false);
        }
    }
}
