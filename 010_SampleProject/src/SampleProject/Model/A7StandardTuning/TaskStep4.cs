/*
 * Runs tuning step 4 in two phases. Each Process call polls StartA7Tuning in mode 0. Flag bit 0x04
 * marks the end of phase 1, and a later bit 0x08 marks the end of phase 2, which moves tuning to
 * step 5. Errors are handled as in the earlier steps.
 */
using SampleProject.Model.Device;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// スライダ労力低減チューニング　チューニング４
    /// </summary>
    public class TaskStep4 : TaskStepBase
    {
        public TaskStep4(ServoAmp amp, A7TuningPreference pref, A7TuningResult result)
            : base(amp, pref, result)
        {
        }

        /// <summary>
        /// Set once bit 0x04 has been seen; it gates the phase 2 check. PreProcess resets it.
        /// </summary>
        private bool isComplatedPhase1;
        /// <summary>
        /// True from the end of phase 1 until bit 0x08 completes the step.
        /// </summary>
        public bool IsPhase2 { get { return isComplatedPhase1 && !IsComplated; } }

        /// <summary>
        /// 前処理
        /// </summary>
        /// <returns></returns>
        public override bool PreProcess()
        {
            this.IsComplated = false;
            this.TuningError = 0;
            // Clearing this flag makes a rerun of the step start again from phase 1.
            isComplatedPhase1 = false;
            return true;
        }

        /// <summary>
        /// 実行
        /// </summary>
        /// <returns></returns>
        public override A7TuningStatus Process()
        {
            short mode = 0;
            byte bitFlags = 0;
            byte error = 0;
            short alertNo = 0;
            A7TuningResult.TuningResultMonitors monitors = new A7TuningResult.TuningResultMonitors();

            // チューニング開始
            if (this.TargetAmp.StartA7Tuning(mode, ref bitFlags, ref error, ref alertNo, ref monitors))
            {
                // 推定値格納
                this.SaveTuningResultMonitor(monitors);

                bool isParameterSetting = (bitFlags & 0x40) > 0;

                // エラー発生
                if (error != 0 || isParameterSetting)
                {
                    TuningError = error;
                    TuningAlert = alertNo;
                    return A7TuningStatus.Error;
                }

                // The phases are checked one per poll. A poll showing 0x04 and 0x08 together
                // records only phase 1 and returns Step4. A 0x08 seen before phase 1 ends is
                // ignored.
                if (!isComplatedPhase1 && CheckBitFlag(bitFlags, 0x04))
                {
                    // フェーズ１完了
                    isComplatedPhase1 = true;
                }
                else if (isComplatedPhase1 && CheckBitFlag(bitFlags, 0x08))
                {
                    // フェーズ２完了
                    IsComplated = true;
                    // ステップ5へ遷移
                    return A7TuningStatus.Step5;
                }
                // Both the in-progress case and the phase 1 completion case keep the sequence on
                // step 4.
                return A7TuningStatus.Step4;
            }
            else
            {
                return A7TuningStatus.Error;
            }
        }
    }
}
