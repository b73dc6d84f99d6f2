/*
 * Runs tuning step 3. Each Process call polls the servo amp with StartA7Tuning in mode 0 until the
 * amp reports flag bit 0x02. PreProcess only clears the completion and error state; it does not
 * contact the amp. While the step is running, each poll's six estimates overwrite Step3Monitors.
 * On completion, an E7S amp gets a backup-value write, and the next step is chosen from the same
 * preferences that TaskStep2 uses.
 */
using SampleProject.Model.WaveGraphic;
using SampleProject.Model.Device;
using SampleProject.Types.Enums;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// スライダ労力低減チューニング　チューニング３
    /// </summary>
    public class TaskStep3 : TaskStepBase
    {
        public TaskStep3(ServoAmp amp, A7TuningPreference pref, A7TuningResult result)
            : base(amp, pref, result)
        {
        }

        /// <summary>
        /// 前処理
        /// </summary>
        /// <returns></returns>
        public override bool PreProcess()
        {
            this.IsComplated = false;
            this.TuningError = 0;
            return true;
        }

        /// <summary>
        /// 実行
        /// </summary>
        /// <returns></returns>
        public override A7TuningStatus Process()
        {
            // Mode 0 is the same continuation mode that TaskStep2.Process uses.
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

                // As in step 2, bit 0x40 or a nonzero error code sends the tuning to Error.
                bool isParameterSetting = (bitFlags & 0x40) > 0;

                // エラー発生
                if (error != 0 || isParameterSetting)
                {
                    TuningError = error;
                    TuningAlert = alertNo;
                    return A7TuningStatus.Error;
                }
                // ステップ3完了
                if (CheckBitFlag(bitFlags, 0x02))
                {
                    // 次回の処理で完了にする
                    IsComplated = true;
                    // E7Sとき、2.23へバックアップしておいた値を退避する
                    if (SeriesInfo.Instance.IsSeriesE7S(TargetAmp.ProductNo))
                    {
                        // This write happens before the next step is returned, and only for
                        // product numbers that SeriesInfo identifies as E7S.
                        A7TuningModel.Instance.WriteBackupvalueToPr2_23();
                    }
                    // Step 4 is chosen when RTAT, load change restraint or notch filter is
                    // enabled; otherwise the next step is 5.
                    if (Preference.IsRTAT || Preference.IsLoadChangeRestraint || Preference.IsNotchFilter)
                    {
                        return A7TuningStatus.Step4;
                    }

                    // ステップ5へ
                    return A7TuningStatus.Step5;
                }
                // チューニング途中
                else
                {
                    // Only in-progress polls store values here, so Step3Monitors holds the last
                    // reading taken before bit 0x02 appeared. The completing poll's estimates
                    // reach only SaveTuningResultMonitor.
                    TuningResult.Step3Monitors.InertiaRatio = monitors.InertiaRatio;
                    TuningResult.Step3Monitors.UnbalancedLoad = monitors.UnbalancedLoad;
                    TuningResult.Step3Monitors.DynamicFrictionTorque = monitors.DynamicFrictionTorque;
                    TuningResult.Step3Monitors.ViscousFrictionTorque = monitors.ViscousFrictionTorque;
                    TuningResult.Step3Monitors.ResonanceFrequency = monitors.ResonanceFrequency;
                    TuningResult.Step3Monitors.VibrationFrequency = monitors.VibrationFrequency;

                    // ステップ3へ遷移
                    return A7TuningStatus.Step3;
                }
            }
            else
            {
                return A7TuningStatus.Error;
            }
        }

        /// <summary>
        /// 結果のモニタを保存
        /// </summary>
        /// <param name="monitors"></param>
        protected override void SaveTuningResultMonitor(A7TuningResult.TuningResultMonitors monitors)
        {
            // As in TaskStep2, a resonance frequency of exactly 5000 is not copied into Monitors.
            if (monitors.ResonanceFrequency != 5000)
            {
                TuningResult.Monitors.ResonanceFrequency = monitors.ResonanceFrequency;
            }
            base.SaveTuningResultMonitor(monitors);
        }
    }
}
