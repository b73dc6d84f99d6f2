/*
 * Runs one polled step of the tuning sequence. PreProcess resets the step's flags and, when an
 * upper controller is in use, raises the PLC request event on a pool thread.
 * ComplateUpperControllerOperation records that the outside operation is done. Each Process call
 * then exchanges one operation code with the amp and returns Step5 to keep polling, Step6_1 once
 * status bit 0x10 is set, or Error.
 */
using System.Threading.Tasks;
using SampleProject.Model.Device;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// Step5
    /// </summary>
    public class TaskStep5 : TaskStepBase
    {
        /// <summary>
        /// 上位制御指令操作完了
        /// </summary>
        private bool isComplatedUpperControllerOperation;

        /// <summary>
        /// Ensures that operation 0x0008 is sent in only one Process call per PreProcess.
        /// </summary>
        private bool onlyOnceStartStep5Command = true;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="amp"></param>
        /// <param name="pref"></param>
        /// <param name="result"></param>
        public TaskStep5(ServoAmp amp, A7TuningPreference pref, A7TuningResult result) : base(amp, pref, result)
        {
        }

        /// <summary>
        /// 上位制御指令操作完了設定
        /// </summary>
        public override void ComplateUpperControllerOperation()
        {
            // Process reads this flag on its next call, and only together with UseUpperController
            // does it cause the 0x0008 code to be sent.
            this.isComplatedUpperControllerOperation = true;
        }

        /// <summary>
        /// 前処理
        /// </summary>
        public override bool PreProcess()
        {
            // Both flags are reset so that a rerun of the step waits again for the outside
            // operation and sends 0x0008 again.
            this.isComplatedUpperControllerOperation = false;
            this.onlyOnceStartStep5Command = true;
            this.IsComplated = false;
            this.TuningError = 0;
            // Cleared so that only a nonzero frequency reported during this run is kept, because
            // the override below skips zero readings.
            this.TuningResult.Monitors.VibrationFrequency = 0;
            if (this.Preference.UseUpperController)
            {
                // The handler runs on a pool thread and the task is discarded, so PreProcess
                // returns true without waiting for it.
                _ = Task.Run(delegate
                  {
                      this.RequestPLCCommandEvent?.Invoke(this);
                  });
            }
            return true;
        }

        /// <summary>
        /// 処理
        /// </summary>
        public override A7TuningStatus Process()
        {
            short operation = 0x0000;
            // For example, the first poll after the outside operation completes sends 0x0008, and
            // every later poll sends 0x0000.
            if (Preference.UseUpperController && this.isComplatedUpperControllerOperation && this.onlyOnceStartStep5Command)
            {
                operation = 0x0008;
                this.onlyOnceStartStep5Command = false;
            }
            byte status = 0;
            byte error = 0;
            short alert = 0;
            A7TuningResult.TuningResultMonitors monitors = new A7TuningResult.TuningResultMonitors();
            // A failed exchange returns Error without touching TuningError or TuningAlert.
            if (!TargetAmp.StartA7Tuning(operation, ref status, ref error, ref alert, ref monitors))
            {
                //エラーの場合
                return A7TuningStatus.Error;
            }

            SaveTuningResultMonitor(monitors);
            // Status bit 0x40 marks an alert. The alert and error codes are stored only on this
            // path.
            bool isAlert = (status & 0x40) > 0;
            if (error != 0 || isAlert)
            {
                this.TuningError = error;
                TuningAlert = alert;
                return A7TuningStatus.Error;
            }

            // Status bit 0x10 means the amp has finished this stage.
            if (CheckBitFlag(status, 0x10))
            {
                this.IsComplated = true;
                return A7TuningStatus.Step6_1;
            }
            else
            {
                return A7TuningStatus.Step5; //Step5継続
            }
        }
        /// <summary>
        /// Filters the monitors before saving them. A resonance frequency of 5000 or a vibration
        /// frequency of 0 is not copied, and the two frequencies are copied here because the base
        /// method does not copy them. The remaining fields are copied only when CommandMovement is
        /// above 0, so an exchange reporting 0 leaves the earlier values in place.
        /// </summary>
        protected override void SaveTuningResultMonitor(A7TuningResult.TuningResultMonitors monitors)
        {
            if (monitors.ResonanceFrequency != 5000)
            {
                TuningResult.Monitors.ResonanceFrequency = monitors.ResonanceFrequency;
            }

            if (monitors.VibrationFrequency != 0)
            {
                TuningResult.Monitors.VibrationFrequency = monitors.VibrationFrequency;
            }
            if (monitors.CommandMovement <= 0)
                return;
            base.SaveTuningResultMonitor(monitors);
        }
    }
}
