/*
 * Shows the servo amplifier's EEPROM difference-parameter list from the shared ServoAmp and, on
 * confirm, writes the parameters. The constructor binds to the amp and loads the list. Confirming
 * runs the write on a background thread while the view shows a splash dialog through events. Other
 * events then let the view close the splash, close the window or reactivate the dialog. After a
 * write that completes, the list is refreshed.
 */
using static SolveRex.MessageDialog;
using SolveRex.ViewModel;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using System;
using System.Collections.Generic;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Input;
using AmpState = MotorAutoSetup.Model.ServoAmp.ConnectionState;

namespace MotorAutoSetup.ViewModel.Dialogs
{
    public class WriteEepromDialogVm : ViewModelBase
    {
        /// <summary>
        /// Minimum time, in milliseconds, that the write keeps the splash dialog up; shorter writes
        /// are padded with a sleep.
        /// </summary>
        private const int MinSplashTime = 500;

        public List<DifferenceParameter> DifferenceParameters { get; set; } = new List<DifferenceParameter>();

        private ServoAmp amp;

        private bool isEnableConfirm = true;


        public WriteEepromDialogVm()
        {
            ConfirmCommand = new DelegateCommand(ConfirmCommandExecute);
            CancelCommand = new DelegateCommand(CancelCommandExecute);
            amp = MotorAutoSetupManager.Instance.ServoAmp;
            // Initial list; UpdateParameterList below refreshes it and reassigns it with change
            // notification.
            DifferenceParameters = amp.DifferenceParameters.EepDifferenceParameterList;
            UpdateParameterList();
        }

        public event EventHandler<EventArgs> CloseWindowEvent;
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        public event EventHandler<EventArgs> CloseSplashDialogEvent;
        public event EventHandler<EventArgs> ActiveDialogEvent;

        public string Title => Resources.parameterwritedialogRomOnly;

        public ICommand ConfirmCommand { get; set; }

        public ICommand CancelCommand { get; set; }

        public bool IsExitWriteParameter { get; set; }

        public bool IsAbortWriteParameter { get; set; }

        public bool IsEnableConfirm
        {
            get
            {
                return isEnableConfirm;
            }
            set
            {
                isEnableConfirm = value;
                OnPropertyChanged(() => IsEnableConfirm);
            }
        }

        /// <summary>
        /// async void lets the command delegate start the write; the bool it returns is discarded
        /// here.
        /// </summary>
        public async void ConfirmCommandExecute()
        {
            await WriteEEPROMCommandExecute();
        }

        public void CancelCommandExecute()
        {
            CloseWindowEvent?.Invoke(this, null);
        }

        public void UpdateParameterList()
        {
            // IsExitWriteParameter simply mirrors the bool returned by the refresh.
            if (amp.DifferenceParameters.UpdateEepDifferenceParameterList())
            {
                IsExitWriteParameter = true;
            }
            else
            {
                IsExitWriteParameter = false;
            }

            // Read again after the refresh so the bound list and its notification reflect the
            // refreshed state.
            DifferenceParameters = amp.DifferenceParameters.EepDifferenceParameterList;

            OnPropertyChanged(() => DifferenceParameters);
            OnPropertyChanged(() => IsExitWriteParameter);
        }

        private async Task<bool> WriteEEPROMCommandExecute()
        {
            var e = new ShowMessageArgs { Message = Resources.MsgWritingEEPROM };
            ShowSplashDialogEvent?.Invoke(this, e);

            var ret = false;
            // Runs off the UI thread and sets ret. Example: a 120 ms write then sleeps 380 ms, so
            // about 500 ms pass before continuing.
            await Task.Run(() =>
            {
                var start = DateTime.Now;
                ret = MotorAutoSetupManager.Instance.ServoAmp.WriteParameters();
                var elapse = DateTime.Now - start;
                if (elapse.TotalMilliseconds < MinSplashTime)
                {
                    Thread.Sleep(MinSplashTime - (int)elapse.TotalMilliseconds);
                }
            });

            // The splash is closed only if the amp still reports Connected.
            if (amp.GetAmpState() == AmpState.Connected)
            {
                CloseSplashDialogEvent?.Invoke(this, null);
            }

            var result = MessageBoxResult.None;
            if (ret)
            {
                // When a reboot is flagged, an OK/Cancel prompt runs on the UI dispatcher. Any
                // answer but OK returns false without closing the window or refreshing the list.
                // This includes None when no page view model exists.
                if (amp.DifferenceParameters.RebootFlag)
                {
                    Application.Current.Dispatcher.Invoke(() =>
                    {
                        result = MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(
                            Resources.MsgNeedReintroductionPowerSupply, MessageTypes.OkCancel)
                        ?? MessageBoxResult.None;
                    });
                    if (result != MessageBoxResult.OK)
                    {
                        return false;
                    }
                }
                if (amp.GetAmpState() == AmpState.Connected)
                {
                    CloseWindowEvent?.Invoke(this, null);
                }
            }
            else
            {
                string msg;
                // The message depends on the connection state after the write, so it can separate
                // a lost connection from a plain write failure.
                if (amp.GetAmpState() != AmpState.Connected)
                {
                    msg = Resources.ConnectFailedWriteEeprom;
                }
                else
                {
                    msg = Resources.FailedWriteEeprom;
                }
                Application.Current.Dispatcher.Invoke(() =>
                {
                    result = MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(msg, MessageTypes.OkCancel)
                    ?? MessageBoxResult.None;
                });
                // The answer to the failure prompt is not used. The dialog is reactivated and
                // false is returned.
                ActiveDialogEvent?.Invoke(this, null);
                return false;
            }

            // Reached only after a write that completes and is not cancelled.
            UpdateParameterList();
            return true;
        }
    }
}
