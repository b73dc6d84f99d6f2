/*
 * Drives a frequency-characteristic page around one selected servo amp, fanning that amp and every
 * page event out to a frequency graph view model and a gain-tuning view model. Shown picks the amp
 * from the selected edit devices. Assigning the amp pushes it into both children before they are
 * shown. Connection changes are filtered to the selected amp. An amp that drops offline with its
 * servo on has its measurement flags reset, or the user is told. Closing refuses to leave while a
 * measurement or FFT servo-on is active, except on application exit, and only otherwise forwards
 * closing to both children.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows;

using SolveRex;

using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;


namespace SampleProject.ViewModel.FrequencyCharacteristic
{
    public class LoggingFrequencyCharacteristicPageVm : PageVmBase, IDeviceConnectionChanged, IParameterChanged
    {
        #region Constructor

        public LoggingFrequencyCharacteristicPageVm()
        {
            FrequencyGraph = new FrequencyCharacteristicGraphVm(true, true)
            {
                CurrentParentVm = this
            };
            // The gain-tuning view model receives this page as its owner, as the graph does
            // through CurrentParentVm.
            GainTuningA7PageVm = new GainTuningA7PageVm(this);
        }

        #endregion

        #region Public Properties

        public GainTuningA7PageVm GainTuningA7PageVm { get; set; }

        public FrequencyCharacteristicGraphVm FrequencyGraph { get; set; }

        public ServoAmp SelectedAmp
        {
            get
            {
                return selectedAmp;
            }
            set
            {
                // Both children get the new amp before any notification is raised. The closing
                // DeviceConnectionChanged call runs the same offline handling as a real connection
                // event, so page state follows the new amp at once. A null amp still passes that
                // method's Contains check because the one-item list holds null.
                selectedAmp = value;
                GainTuningA7PageVm.SelectedAmp = value;
                FrequencyGraph.SelectedAmp = value;
                this.OnPropertyChanged(() => SelectedAmp);
                this.OnPropertyChanged(() => IsOnline);
                DeviceConnectionChanged(new List<ServoAmp> { SelectedAmp });
            }
        }

        /// <summary>
        /// False when no amp is selected, so bindings never see a null.
        /// </summary>
        public bool IsOnline => SelectedAmp?.IsOnline ?? false;

        public bool IsEnableParameterPolling
        {
            get
            {
                return isEnableParameterPolling;
            }

            set
            {
                // Polling is started or stopped on every assignment, even when the value did not
                // change.
                isEnableParameterPolling = value;
                if (isEnableParameterPolling)
                {
                    GainTuningA7PageVm.StartPolling();
                }
                else
                {
                    GainTuningA7PageVm.StopPolling();
                }
                this.OnPropertyChanged(() => IsEnableParameterPolling);
            }
        }

        #endregion

        #region Public Methods

        public override void Shown()
        {
            // Takes the first edit device flagged IsSelected, or null if none. Assigning through
            // the property hands it to both children before their own Shown runs.
            SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
            FrequencyGraph.Shown();
            GainTuningA7PageVm.Shown();
        }

        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // While a measurement runs, the close is refused unless the application is exiting.
            // The message depends on whether a device change caused it, and true is returned
            // without calling the children's Closing.
            if (FrequencyGraph.IsFrequencyMeasuring && closeReason != CloseReason.ExitAppcaition)
            {
                var message = closeReason == CloseReason.DeviceChanged ?
                    Resources.MsgErrorCanNotChangeDeviceMeasuring : Resources.MsgErrDisableModeChangeOnMeasuring;

                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, message, Application.Current.MainWindow);

                return true;
            }

            // The same refusal applies while the graph reports FFT servo-on.
            if (FrequencyGraph.IsFFTServoOn && closeReason != CloseReason.ExitAppcaition)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgErrDisableModeChangeOnServoOn,
                    Application.Current.MainWindow);
                return true;
            }

            // Reached only when neither check refused, so the children are closed and false is
            // returned.
            FrequencyGraph.Closing(closeReason);
            GainTuningA7PageVm.Closing();
            return false;
        }

        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Events that do not include the currently selected amp are ignored entirely.
            if (!devs.Contains(SelectedAmp))
            {
                return;
            }

            // Handles an amp whose servo is on but which is no longer online: the graph's
            // measuring flag is cleared first.
            if (SelectedAmp != null && SelectedAmp.IsServoOn && !SelectedAmp.IsOnline)
            {
                FrequencyGraph.IsFrequencyMeasuring = false;
                // Under manual servo-on, a pending manual-measurement flag is just reset. Without
                // that flag the disconnect message appears. Dispatcher.Invoke shows the dialog on
                // the UI thread whatever thread raised the event.
                if (!FrequencyGraph.IsAutoServoOn)
                {
                    if (FrequencyGraph.IsMeasuringAtManualServoOn)
                    {
                        FrequencyGraph.IsMeasuringAtManualServoOn = false;
                    }
                    else
                    {
                        Application.Current.Dispatcher.Invoke(() =>
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK,
                                Resources.MsgDisconnectedServoOff2, Application.Current.MainWindow));
                    }
                }
            }

            // Children see the same device list only after the page's own offline handling.
            FrequencyGraph.DeviceConnectionChanged(devs);
            GainTuningA7PageVm.DeviceConnectionChanged(devs);

            UpdateIsEnableProperties();
        }

        public void ParameterValueChanged()
        {
            FrequencyGraph?.UpdateChoicesOnParameters();
        }

        public void UpdateOnDeleteDevice(ServoAmp deleteDevice, bool isNeedRenumberAxis)
        {
            FrequencyGraph.UpdateOnDeleteDevice(deleteDevice, isNeedRenumberAxis);
        }
        #endregion

        #region Private Methods

        private void UpdateIsEnableProperties()
        {
            this.OnPropertyChanged(() => IsOnline);
        }

        #endregion

        #region Private Fields

        private ServoAmp selectedAmp;

        private bool isEnableParameterPolling;

        #endregion
    }
}
