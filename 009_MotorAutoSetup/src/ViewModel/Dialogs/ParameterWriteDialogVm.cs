/*
 * Writes the parameters whose values differ from the amplifier's. The constructor builds the
 * difference list once. ConfirmCommand sends that list on a worker thread while a splash is shown;
 * when WriteMode is RamAndRom and the send succeeded, it then rebuilds the EEPROM difference list
 * and writes it. A failure leaves the dialog open and raises ActiveDialogEvent. Success shows a
 * message, tells the current page that the data changed and closes the window.
 */
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;

namespace MotorAutoSetup.ViewModel.Dialogs
{
    /// <summary>
    /// Lists the parameters whose shown value differs from the amplifier's and writes them: to
    /// the amplifier only, or to the amplifier and then to EEPROM.
    /// </summary>
    public class ParameterWriteDialogVm : ViewModelBase
    {
        private const int MinSplashTime = 500;

        public enum WriteModes
        {
            RamOnly,
            RamAndRom
        }

        private readonly ServoAmp amp;
        private WriteModes writeMode = WriteModes.RamOnly;

        public ParameterWriteDialogVm()
        {
            this.amp = MotorAutoSetupManager.Instance.ServoAmp;
            this.ConfirmCommand = new DelegateCommand(this.ConfirmCommandExecute);
            this.CancelCommand = new DelegateCommand(() => this.CloseWindowEvent?.Invoke(this, null));
            // The list is built once per dialog, and its return value decides whether Confirm may
            // write anything at all.
            this.IsExitWriteParameter = this.amp.DifferenceParameters.UpdateWriteDifferenceParameterList();
            this.DifferenceParameters = this.amp.DifferenceParameters.WriteDifferenceParameterList;
        }

        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;
        public event EventHandler<EventArgs> ActiveDialogEvent;

        public string Title => Resources.MsgParameterWriteDiarogTitle;
        public List<DifferenceParameter> DifferenceParameters { get; private set; }
        public bool IsExitWriteParameter { get; private set; }
        public DelegateCommand ConfirmCommand { get; private set; }
        public DelegateCommand CancelCommand { get; private set; }

        public WriteModes WriteMode
        {
            get { return this.writeMode; }
            set { this.writeMode = value; this.OnPropertyChanged(() => this.WriteMode); }
        }

        private async void ConfirmCommandExecute()
        {
            if (!this.IsExitWriteParameter)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrNotSelectedWriteTargetParameter, Application.Current.MainWindow);
                return;
            }
            this.ShowSplashDialogEvent?.Invoke(this, new ShowMessageArgs { Message = Resources.MsgParameterWriting });
            bool sent = false;
            // Starts true, so a RamOnly write, which never reaches the EEPROM step, cannot fail
            // there.
            bool written = true;
            await Task.Run(() =>
            {
                var start = DateTime.Now;
                sent = this.amp.SendParameters();
                if (sent && this.WriteMode == WriteModes.RamAndRom)
                {
                    // The EEPROM difference list is rebuilt only after the send succeeded.
                    this.amp.DifferenceParameters.UpdateEepDifferenceParameterList();
                    written = this.amp.WriteParameters();
                }
                var elapse = DateTime.Now - start;
                // Pads the work up to MinSplashTime: work that took 120 ms sleeps 380 ms more, and
                // work over 500 ms adds nothing.
                if (elapse.TotalMilliseconds < MinSplashTime)
                {
                    Thread.Sleep(MinSplashTime - (int)elapse.TotalMilliseconds);
                }
            });
            this.CloseSplashDialogEvent?.Invoke(this, null);

            if (!sent || !written)
            {
                // If sent is true here, only the EEPROM step failed, so that message is chosen;
                // otherwise the send failed. The dialog stays open for another try.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, sent ? Resources.FailedWriteEeprom : Resources.MsgErrorFailedSendParameter, Application.Current.MainWindow);
                this.ActiveDialogEvent?.Invoke(this, null);
                return;
            }
            // A RAM-only write adds the note that EEPROM still needs writing.
            string message = this.WriteMode == WriteModes.RamOnly ? Resources.MsgSuccessSendParameter + "\n" + Resources.MsgNeedWriteEEPROM : Resources.MsgSuccessSendParameter;
            MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, message, Application.Current.MainWindow);
            MotorAutoSetupManager.Instance.GetPageVm()?.NotifyMasDataChanged();
            this.CloseWindowEvent?.Invoke(this, null);
        }
    }
}
