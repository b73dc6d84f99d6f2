/*
 * Runs tuning step 2 on the servo amp. PreProcess sends StartA7Tuning with mode 1, and each later
 * Process call sends it with mode 0 until the amp sets bit 0x01. Every successful poll passes its
 * estimates through SaveTuningResultMonitor. A nonzero error code, or flag bit 0x40, ends the step
 * with an error. On completion, Process picks step 3, 4 or 5 from the Preference options.
 */
using SampleProject.Model.Device;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using System;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// スライダ労力低減チューニング　チューニング２
    /// </summary>
    public class TaskStep2 : TaskStepBase
    {
        public TaskStep2(ServoAmp amp, A7TuningPreference pref, A7TuningResult result)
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

            // The timestamp is set before the amp is contacted, so it is updated even when the
            // start call fails.
            TuningResult.MesurementDate = DateTime.Now;

            // PreProcess sends mode 1 and Process sends mode 0. The other locals are ref outputs
            // that StartA7Tuning fills in.
            short mode = 1;
            byte bitFlags = 0;
            byte error = 0;
            short alertNo = 0;
            A7TuningResult.TuningResultMonitors monitors = new A7TuningResult.TuningResultMonitors();

            // チューニング開始
            if (this.TargetAmp.StartA7Tuning(mode, ref bitFlags, ref error, ref alertNo, ref monitors))
            {
                // 推定値格納
                this.SaveTuningResultMonitor(monitors);

                // Bit 0x40 counts as a failure just like a nonzero error code, so the step can
                // fail while TuningError is still 0.
                bool isParameterSetting = (bitFlags & 0x40) > 0;

                // エラー発生
                if (error != 0 || isParameterSetting)
                {
                    TuningError = error;
                    TuningAlert = alertNo;
                    return false;
                }

                // 完了
                if (bitFlags == 0x01)
                {
                    // Here the flags must equal 0x01 exactly. A value such as 0x03 skips this
                    // branch and reaches the plain true below. Both paths return true, so only
                    // IsComplated tells the caller that step 2 finished at once.
                    IsComplated = true;
                    return true;
                }

                return true;
            }
            else
            {
                // False means the start call itself failed. TuningError stays at the 0 set above.
                return false;
            }
        }

        /// <summary>
        /// 実行
        /// </summary>
        /// <returns></returns>
        public override A7TuningStatus Process()
        {
            // 完了通知済み
            if (IsComplated)
            {
                // After completion has been seen, later calls return Step3 without polling the amp
                // again.
                return A7TuningStatus.Step3;
            }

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

                // ステップ2完了 ステップ3に遷移
                if (CheckBitFlag(bitFlags, 0x01))
                {
                    // 次回の処理で完了にする
                    IsComplated = true;

                    // If none of the four estimation options is selected, step 3 is skipped. This
                    // step's four estimates are then copied into Step3Monitors, where TaskStep6_2
                    // reads them back as the final monitor values.
                    if (!Preference.IsInertiaRate && !Preference.IsUnbalancedLoad
                        && !Preference.IsDynamicFriction && !Preference.IsViscousFriction)
                    {
                        TuningResult.Step3Monitors.InertiaRatio = monitors.InertiaRatio;
                        TuningResult.Step3Monitors.UnbalancedLoad = monitors.UnbalancedLoad;
                        TuningResult.Step3Monitors.DynamicFrictionTorque = monitors.DynamicFrictionTorque;
                        TuningResult.Step3Monitors.ViscousFrictionTorque = monitors.ViscousFrictionTorque;

                        // ステップ4へ
                        if (Preference.IsRTAT || Preference.IsLoadChangeRestraint || Preference.IsNotchFilter)
                        {
                            // Step 4 runs only if RTAT, load change restraint or notch filter is
                            // selected. Otherwise tuning moves straight to step 5.
                            return A7TuningStatus.Step4;
                        }

                        // ステップ5へ
                        return A7TuningStatus.Step5;
                    }
                    else
                    {
                        // ステップ3へ遷移
                        return A7TuningStatus.Step3;
                    }
                }
                // チューニング途中
                else
                {
                    // ステップ2へ遷移
                    return A7TuningStatus.Step2;
                }
            }
            else
            {
                // Any failure of the start call maps to the Error status. TuningError and
                // TuningAlert are not written in that case.
                return A7TuningStatus.Error;
            }
        }

        /// <summary>
        /// 結果のモニタを保存
        /// </summary>
        /// <param name="monitors"></param>
        protected override void SaveTuningResultMonitor(A7TuningResult.TuningResultMonitors monitors)
        {
            // A resonance frequency reading of exactly 5000 is not copied into Monitors here. The
            // base method still runs for every reading.
            if (monitors.ResonanceFrequency != 5000)
            {
                TuningResult.Monitors.ResonanceFrequency = monitors.ResonanceFrequency;
            }
            base.SaveTuningResultMonitor(monitors);
        }
    }
}
