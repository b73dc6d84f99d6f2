/*
 * Runs the step-3 measurement. StartMeasurementCommand checks that tuning may start, asks the user
 * to confirm, and then runs CheckCurrentResponse on a worker thread while the page overlay is
 * shown. The graph view-model redraws from the amplifier's own measuring events. This page
 * re-raises IsTuning on every tuning event the amplifier sends.
 */
using MotorAutoSetup.Common;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using SolveRex;
using System.Threading.Tasks;
using System.Windows;

namespace MotorAutoSetup.ViewModel.Pages
{
    /// <summary>
    /// Step 3: measures the command current response and frequency response with the gains that
    /// are set, to check the result of step 2.
    /// </summary>
    public class MotorAutoSetupStep3PageVm : MotorAutoSetupStepPageBase
    {
        private readonly ServoAmp amp;

        public MotorAutoSetupStep3PageVm()
        {
            this.amp = MotorAutoSetupManager.Instance.ServoAmp;
            this.StartMeasurementCommand = new DelegateCommand(this.StartMeasurementCommandExecute);
            this.StopMeasurementCommand = new DelegateCommand(() => this.amp.IsStep2StopTuningClick = true);
            // Auto scale is on for this page's graphs.
            this.Step3GraphPageVm = new Step2GraphPageVm(true);
            this.CurrentProportionalGainParamConfig = this.amp.Parameters.GetParameter(9, 13);
            this.CurrentIntegrativeGainParamConfig = this.amp.Parameters.GetParameter(9, 14);
            this.amp.ReceiveAutoTuningEventHandler -= this.ReceiveAutoTuningEvent;
            this.amp.ReceiveAutoTuningEventHandler += this.ReceiveAutoTuningEvent;
        }

        public DelegateCommand StartMeasurementCommand { get; private set; }
        public DelegateCommand StopMeasurementCommand { get; private set; }
        public Step2GraphPageVm Step3GraphPageVm { get; private set; }
        public ParametersConfig CurrentProportionalGainParamConfig { get; private set; }
        public ParametersConfig CurrentIntegrativeGainParamConfig { get; private set; }

        public bool IsTuning => this.amp.IsStep3Tuning;

        public override bool IsOverlay
        {
            get { return base.IsOverlay; }
            // Setting the overlay also sets it on the graph, so both are covered while measuring.
            set { base.IsOverlay = value; this.Step3GraphPageVm.IsOverlay = value; }
        }

        private async void StartMeasurementCommandExecute()
        {
            string msg = this.amp.TuningStartFailedMsg();
            // An empty message means tuning may start; any other message is shown and the
            // measurement does not begin.
            if (msg != string.Empty)
            {
                MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(msg, MessageDialog.MessageTypes.OK);
                return;
            }
            string confirm = Resources.MsgChangeParameterCaution + "\n" + Resources.MsgMotorNoLoadCaution + "\n" + Resources.MsgLinearAutoSetupStart;
            confirm = confirm.Replace("%TUNING%", Resources.MsgMeasurement);
            // If there is no page view-model, the result is null, which is not Yes, so nothing is
            // measured.
            if (MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(confirm, MessageDialog.MessageTypes.YesNo) != MessageBoxResult.Yes)
            {
                return;
            }

            MotorAutoSetupManager.Instance.ShowOverlay(true, Resources.MsgMeasuring);
            bool result = false;
            // msg is reused for CheckCurrentResponse's message. It is shown only when the check
            // failed and the message is not empty.
            await Task.Run(() => result = this.amp.CheckCurrentResponse(out msg));
            MotorAutoSetupManager.Instance.ShowOverlay(false, Resources.MsgMeasuring);
            if (!result && msg != string.Empty)
            {
                MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(msg, MessageDialog.MessageTypes.OK);
            }
        }

        private void ReceiveAutoTuningEvent(object sender, ServoAmp.TuningStatus status)
        {
            // The status is ignored; every event makes the view read IsTuning again.
            this.OnPropertyChanged(() => this.IsTuning);
        }
    }
}
