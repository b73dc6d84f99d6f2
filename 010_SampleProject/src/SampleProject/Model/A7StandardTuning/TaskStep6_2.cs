/*
 * Final step 6-2. It collects the tuning results and rereads the user parameters. If step 4 ran,
 * it fetches the combined FFT gain data into a new FrequencyData record and stores it and its
 * stability margin in TuningResult. It then rebuilds TunedParams from the freshly read user
 * parameters, and copies the step 3 estimates into the final Monitors.
 */
using SampleProject.Model.Device;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using System;
using System.Linq;

namespace SampleProject.Model.A7StandardTuning
{
    /// <summary>
    /// スライダ労力低減チューニング　チューニング６−２
    /// </summary>
    public class TaskStep6_2 : TaskStepBase
    {
        public TaskStep6_2(ServoAmp amp, A7TuningPreference pref, A7TuningResult result)
            : base(amp, pref, result)
        {

        }

        /// <summary>
        /// 出力した周波数特性のエラー
        /// </summary>
        public string FrequencyCharacteristicError { get; protected set; }

        /// <summary>
        /// 前処理
        /// </summary>
        /// <returns></returns>
        public override bool PreProcess()
        {
            // TunedParams is cleared here and again before it is refilled, so it holds nothing
            // while this step is running.
            A7TuningModel.Instance.TunedParams.Clear();
            FrequencyCharacteristicError = string.Empty;
            return true;
        }

        /// <summary>
        /// 実行
        /// </summary>
        /// <returns></returns>
        public override A7TuningStatus Process()
        {
            bool result = false;

            // チューニングデータ取得
            FrequencyData totalData = new FrequencyData(
                WaveGraphicData.DataType.GainSynthesisByA7Tuning,
                0,
                TargetAmp.DisplayName,
                DateTime.Now,
                TargetAmp.ProductNo,
                TargetAmp.Childs[0].ProductNo,
                TargetAmp.SerialNo,
                TargetAmp.Childs[0].SerialNo,
                TargetAmp.SequenceNo
                );

            // 結果グラフ取得
            var fftResult = FftErrorFactor.None;
            // The combined FFT data is requested only when step 4 was executed. When it was not,
            // the call is never made and the else branch runs.
            if (A7TuningModel.Instance.Pref.IsExecStep4 && TargetAmp.A7TuningGetTotalFftData(totalData, out fftResult))
            {
                // 周波数パラメータのモータ性能条件を設定
                totalData.FrequencyParameter = new FrequencyParameter(TargetAmp.FrequencyParameter);
                // The amp's frequency parameter is copied into a new FrequencyParameter before the
                // torque/speed setting is changed, so the change is made on the copy.
                totalData.FrequencyParameter.SetTorqueSpeedAuto();

                // パラメータバックアップを周波数特性データに保存
                totalData.Parameters = TargetAmp.GetBackupParameters();

                // 項番を付加
                int index = 1;
                // This walks the list from the newest entry and raises each entry's Index by one
                // until it reaches an entry whose Index is already at or above its position from
                // the end. For example, with Indexes 0 then 5 from the end, 0 becomes 1, and the
                // loop stops at 5 because 5 >= 2.
                foreach (FrequencyData data in Enumerable.Reverse(TargetAmp.FrequencyDataList))
                {
                    // チューニング実行分の項番を確保
                    if (data.Index >= index++)
                    {
                        break;
                    }
                    data.Index++;
                }
                TuningResult.ResultFrequencyData = totalData;
                TuningResult.StabilityMargin = totalData.StabilityMargin;
                result = true;
            }
            // 取得エラー
            else
            {
                // A skipped or failed fetch still goes on to completion. ResultFrequencyData and
                // StabilityMargin are then not set by this call.
                result = true;
            }

            if (result)
            {
                A7TuningModel.Instance.TunedParams.Clear();

                // ユーザパラメータを読み直して、退避する
                TargetAmp.ReadParameters(true); 
                // The user parameters are read from Childs[0] of A7TuningModel's Target, not from
                // TargetAmp. Each one is stored as a new Parameter that keeps its read work
                // buffer.
                foreach(Parameter param in A7TuningModel.Instance.Target.Childs[0].SettingParameters
                    .Where(x=>x.ParameterType == ParameterType.USER))
                {
                    Parameter newParam = new Parameter(param, isClearEditedValue: false,isKeepReadWorkBuffer : true);
                    A7TuningModel.Instance.TunedParams.Add(newParam);
                }

                // Completion is marked before the monitors are copied. The method then returns
                // Complete.
                IsComplated = true;

                // モニタ出力の保存
                TuningResult.Monitors.InertiaRatio = TuningResult.Step3Monitors.InertiaRatio;
                // These four final estimates come from Step3Monitors. That is either step 3's last
                // in-progress reading, or step 2's values when step 3 was skipped.
                TuningResult.Monitors.UnbalancedLoad = TuningResult.Step3Monitors.UnbalancedLoad;
                TuningResult.Monitors.DynamicFrictionTorque = TuningResult.Step3Monitors.DynamicFrictionTorque;
                TuningResult.Monitors.ViscousFrictionTorque = TuningResult.Step3Monitors.ViscousFrictionTorque;

                // 全チューニング終了に遷移
                return A7TuningStatus.Complete;
            }
            else
            {
                return A7TuningStatus.Step6_2;
            }
        }
    }
}
