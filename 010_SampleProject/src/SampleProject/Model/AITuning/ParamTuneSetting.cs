/*
 * Holds one parameter's AI tuning setup: whether it is adjusted, its allowed range and its step
 * size, and raises change notifications for the UI. A new setting takes the matching entry from
 * the motor's display parameters and reads capability bits from the parameter's AITuningType.
 * SetInitData then loads the product's AI settings and runs four lookup tables in ParamTuneAdjust
 * to fill the adjust flag, the initial value, the range and the step. A loaded setting instead
 * restores saved values and clamps the saved range into the parameter's Min and Max. The static
 * WritePercentageChange writes fixed and backed-up values to the current target, and CalcRange
 * clips a proposed range first by a limit table and then by the parameter's own bounds.
 */
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.ParameterSettings;
using SampleProject.ViewModel;
using System;
using System.Collections.Generic;
using System.Linq;

namespace SampleProject.Model.AITuning
{
    /// <summary>
    /// パラメータ調整用の設定クラス
    /// </summary>
    public class ParamTuneSetting : ViewModelBase
    {
        /// <summary>調整対象か</summary>
        private bool isAdjustTarget;
        /// <summary>分解能</summary>
        private long resolution;
        /// <summary>調整後の設定値の最小値</summary>
        private long minRange;
        /// <summary>調整後の設定値の最大値</summary>
        private long maxRange;

        /// <summary>
        /// 新規設定用のコンストラクタ
        /// </summary>
        /// <param name="param">設定項目</param>
        /// <param name="resolution">分解能</param>
        public ParamTuneSetting(Motor motor, Parameter param, int resolution)
        {
            // Fields are set directly here, so no change notification fires while the object is
            // built; SetInitData may later overwrite the adjust flag through the IsAdjustTarget
            // property.
            this.isAdjustTarget = false;
            this.resolution = resolution;

            // The parameter's AITuningType is read as a bit mask. For example, a value of 3 sets
            // CanAdjustRange and CanSetInitialValue, so IsAiTuning and EnableInitialVale become
            // true while IsAiParameter stays false.
            var aiTuningType = (AITuningType)param.AITuningType;
            IsAiTuning = aiTuningType.HasFlag(AITuningType.CanAdjustRange);
            EnableInitialVale = aiTuningType.HasFlag(AITuningType.CanSetInitialValue);
            IsAiParameter = aiTuningType.HasFlag(AITuningType.CanAdjustTargetCheck);

            var assrotment = param.Assrotment;
            var no = param.No;
            // The motor's own display parameter with the same Assrotment and No is used, not the
            // passed-in instance. If none matches, Parameter stays null and the range stays 0 to
            // 0.
            var findParam = motor.DisplayParameters.FirstOrDefault(x => x.Assrotment == assrotment && x.No == no);
            if(findParam != null)
            {
                Parameter = motor.DisplayParameters.FirstOrDefault(x => x.Assrotment == assrotment && x.No == no);
                // The range starts as the full parameter bounds and is narrowed by SetInitData
                // when the product's AI settings cover this parameter id.
                minRange = Parameter.Min;
                maxRange = Parameter.Max;
                SetInitData(findParam.Id);
            }
        }

        /// <summary>
        /// 保存用設定情報からのコンストラクタ
        /// </summary>
        /// <param name="loadParam">保存対象のパラメータ</param>
        /// <param name="isAiParameter">調整対象パラメータかどうか</param>
        public ParamTuneSetting(Motor motor, AITuningPreferenceDatas.ParamTuneSettingDatas loadParam, bool isAiParameter)
        {
            this.isAdjustTarget = loadParam.IsAdjustTarget;

            // Saved settings are matched by Id. With no match, Parameter stays null, the range
            // stays 0 to 0 and both capability flags stay false, while the step size and
            // IsAiParameter are still taken from the saved data and the caller.
            var param = motor.DisplayParameters.FirstOrDefault(x => x.Id == loadParam.Id);
            if (param != null)
            {
                Parameter = param;
                // Writes the saved value into the display parameter object itself, so the motor's
                // parameter list sees the restored value as well.
                param.Value = loadParam.Value;
                // The saved range is clamped into the parameter's current bounds. For example,
                // with Min 0 and Max 500, a saved range of -20 to 800 becomes 0 to 500.
                this.minRange = (loadParam.MinRange < param.Min) ? param.Min : loadParam.MinRange;
                this.maxRange = (param.Max < loadParam.MaxRange) ? param.Max : loadParam.MaxRange;

                var aiTuningType = (AITuningType)Parameter.AITuningType;
                IsAiTuning = aiTuningType.HasFlag(AITuningType.CanAdjustRange);
                EnableInitialVale = aiTuningType.HasFlag(AITuningType.CanSetInitialValue);
            }

            this.resolution = loadParam.Resolution;
            IsAiParameter = isAiParameter;
        }

        /// <summary>
        /// 調整対象フラグ
        /// </summary>
        public bool IsAdjustTarget
        {
            get
            {
                return this.isAdjustTarget;
            }
            set
            {
                // Returns early on an unchanged value so no redundant notification is raised;
                // Resolution, MinRange and MaxRange follow the same pattern.
                if (this.isAdjustTarget == value)
                {
                    return;
                }
                this.isAdjustTarget = value;
                OnPropertyChanged(() => IsAdjustTarget);
            }
        }

        /// <summary>
        /// パラメータ情報モデル
        /// </summary>
        public Parameter Parameter { get; private set; }

        /// <summary>
        /// 分解能の値
        /// </summary>
        public long Resolution
        {
            get
            {
                return this.resolution;
            }
            set
            {
                if (this.resolution == value)
                {
                    return;
                }
                this.resolution = value;
                OnPropertyChanged(() => Resolution);
            }
        }
        /// <summary>
        /// 分解能の最大値
        /// </summary>
        public int ResolutionMax
        {
            get
            {
                // A reversed range gives 0 instead of a negative span. Otherwise the span is the
                // difference cast to int; for example, a range of -100 to 400 gives 500.
                if (this.minRange > this.maxRange)
                {
                    return 0;
                }

                return (int)(this.maxRange - this.minRange);
            }
        }

        /// <summary>
        /// 範囲の最小値
        /// </summary>
        public long MinRange
        {
            get
            {
                return this.minRange;
            }
            set
            {
                if (this.minRange == value)
                {
                    return;
                }
                this.minRange = value;
                OnPropertyChanged(() => MinRange);
                // ResolutionMax depends on both bounds, so it is re-announced whenever either
                // bound changes.
                OnPropertyChanged(() => ResolutionMax);
            }
        }

        /// <summary>
        /// 範囲の最大値
        /// </summary>
        public long MaxRange
        {
            get
            {
                return this.maxRange;
            }
            set
            {
                if (this.maxRange == value)
                {
                    return;
                }
                this.maxRange = value;
                OnPropertyChanged(() => MaxRange);
                OnPropertyChanged(() => ResolutionMax);
            }
        }

        /// <summary>
        /// Capability flags are fixed at construction. In the load constructor IsAiParameter comes
        /// from the caller rather than from the bit mask.
        /// </summary>
        public bool EnableInitialVale { get; }
        public bool IsAiTuning { get; }
        public bool IsAiParameter { get; }

        /// <summary>
        /// パラメータ変化率の書き込み処理
        /// </summary>
        /// <returns>処理結果</returns>
        public static bool WritePercentageChange()
        {
            try
            {
                // Targets the servo amplifier currently held by AICoreSentinel. Any exception
                // raised while building the list or writing makes the method return false.
                var target = AICoreSentinel.Instance.Target;

                // 初期値設定送信パラメータ集
                List<WaveGraphic.WaveGraphicData.LightParameter> writeParams = new List<WaveGraphic.WaveGraphicData.LightParameter>();
                // Four fixed assrotment/number pairs with fixed values go first in the list.
                // Writes happen in list order, so these are sent before the backed-up entries.
                writeParams.Add(new WaveGraphic.WaveGraphicData.LightParameter(Parameter.GetId(0, 2), 0, 2, string.Empty, string.Empty, false, true) { Value = 0 });
                writeParams.Add(new WaveGraphic.WaveGraphicData.LightParameter(Parameter.GetId(2, 74), 2, 74, string.Empty, string.Empty, false, true) { Value = 0 });
                writeParams.Add(new WaveGraphic.WaveGraphicData.LightParameter(Parameter.GetId(6, 31), 6, 31, string.Empty, string.Empty, false, true) { Value = 0 });
                writeParams.Add(new WaveGraphic.WaveGraphicData.LightParameter(Parameter.GetId(6, 32), 6, 32, string.Empty, string.Empty, false, true) { Value = 2181 });

                // 1パラメータセットページ

                var ps1 = target.Childs[0].SettingParameters.Where(x => x.Assrotment == 1 && (106 <= x.No && x.No <= 115));
                // Only assrotment 1, numbers 106 to 115, of the first child's setting parameters
                // are restored, each from the matching entry in the preference backup. Entries
                // with no backup are skipped and not written.
                foreach (var param in ps1)
                {
                    var findParam = AICoreSentinel.Instance.Pref.BackupParameters
                        .Where(x => x.Assrotment == param.Assrotment && x.No == param.No)
                        .FirstOrDefault();
                    if (findParam != null)
                    {
                        writeParams.Add(new WaveGraphic.WaveGraphicData.LightParameter(Parameter.GetId(param.Assrotment, param.No), param.Assrotment, param.No, string.Empty, string.Empty, false, true) { Value = findParam.Value });
                    }
                    
                }


                // Each entry is written to RAM and ROM in order. The first result other than Ok
                // stops the loop and returns false, and earlier writes stay in place.
                foreach ( var param in writeParams)
                {
                    if (target.WriteParameterToRAMAndROMSingle(param.Assrotment, param.No, param.Value) != Types.Enums.ParameterWriteResult.Ok)
                    {
                        return false;
                    }
                }
            }
            catch
            {
                return false;
            }

            return true;
        }

        /// <summary>
        /// 調整した範囲の計算処理
        /// </summary>
        private static void CalcRange(Parameter targetParam, long rangeLow, long rangeHigh, RangeConditions conditionFlag, Types.Enums.AiTuningAdjustRangeLimitationType limitType, List<Tuple<long, long>> limits, out long resultLow, out long resultHigh)
        {
            // Working bounds start as the proposed range, so NoLimit and any unlisted limit type
            // pass it unchanged to the final clip.
            var newRangeLow = rangeLow;
            var newRangeHigh = rangeHigh;
            switch (limitType)
            {
                // Range uses only limits[0], so the list needs at least one entry. Each bound is
                // kept when inside that limit and otherwise replaced by the limit's matching end;
                // for example, a limit of 10 to 100 with a proposal of 5 to 50 gives 10 to 50.
                case Types.Enums.AiTuningAdjustRangeLimitationType.Range:
                    // システム推奨の範囲でクリップ
                    newRangeLow = (limits[0].Item1 <= rangeLow && rangeLow <= limits[0].Item2) ? rangeLow : limits[0].Item1;
                    newRangeHigh = (limits[0].Item1 <= rangeHigh && rangeHigh <= limits[0].Item2) ? rangeHigh : limits[0].Item2;
                    break;
                case Types.Enums.AiTuningAdjustRangeLimitationType.MultiRange:
                    // NoConditional keeps the proposal. The out values set here are overwritten
                    // after the switch by the same final clip that applies to every type.
                    if (conditionFlag == RangeConditions.NoConditional)
                    {
                        resultLow = rangeLow;
                        resultHigh = rangeHigh;
                        break;
                    }
                    // システム推奨の範囲でクリップ
                    var idx = (int)conditionFlag - 1;
                    // The condition value selects the limit entry one below its number, clamped to
                    // the last entry. With two entries, condition 1 uses index 0 and condition 3
                    // falls back to index 1.
                    if (idx >= limits.Count)
                    {
                        idx = limits.Count - 1;
                    }
                    newRangeLow = (limits[idx].Item1 <= rangeLow && rangeLow <= limits[idx].Item2) ? rangeLow : limits[idx].Item1;
                    newRangeHigh = (limits[idx].Item1 <= rangeHigh && rangeHigh <= limits[idx].Item2) ? rangeHigh : limits[idx].Item2;
                    break;

                case Types.Enums.AiTuningAdjustRangeLimitationType.NoLimit:
                    // 制限なし
                    // 何もしない
                    break;
            }

            // パラメータ制約範囲でクリップ
            resultLow = (newRangeLow < targetParam.Min) ? targetParam.Min : newRangeLow;
            // Only the low bound is raised to Min and only the high bound is lowered to Max. A low
            // bound above Max or a high bound below Min is left as it is.
            resultHigh = (newRangeHigh > targetParam.Max) ? targetParam.Max : newRangeHigh;
        }

        /// <summary>
        /// 初期値設定処理
        /// </summary>
        private void SetInitData(int id)
        {
            // Each lookup below returns early on failure without throwing. With no product
            // settings or no entry for this id nothing changes. With a missing table entry, the
            // earlier steps keep their effect; for example, a missing range type leaves the
            // initial value set but keeps the range at the parameter bounds.
            var target = AICoreSentinel.Instance.Target;
            // AIチューニング設定のロード
            var aiParamSettings = Managers.PanatermManager.Instance.GetAiParameterSettings(target.ProductNo);
            if (aiParamSettings == null)
            {
                return;
            }

            // 該当項目を取得
            var settingItem = aiParamSettings.FirstOrDefault(x => x.ParameterId == id);
            if (settingItem == null)
            {
                return;
            }

            // 調整対象取得
            // 調整対象値取得
            if (!ParamTuneAdjust.AdjustTargetCheckTypeFuncs.TryGetValue(settingItem.AdjustTargetCheckType, out var adjustTargetCheckFunc))
            {
                P7Log.Print(P7LogTypes.Abnormal, $"異常なチェック状態種別を検出 type:{settingItem.AdjustTargetCheckType}");
                return;
            }

            // Goes through the IsAdjustTarget property, so unlike the other assignments in this
            // method it raises a change notification.
            this.IsAdjustTarget = adjustTargetCheckFunc(new Tuple<ServoAmp, Parameter>(target, this.Parameter));

            // 初期値取得
            // 初期値計算
            if (!ParamTuneAdjust.AdjustInitialTypeFuncs.TryGetValue(settingItem.AdjustInitialType, out var initFunc))
            {
                P7Log.Print(P7LogTypes.Abnormal, $"異常な初期値種別を検出 type:{settingItem.AdjustInitialType}");
                return;
            }

            // The computed initial value goes straight into the shared Parameter before any range
            // check; it is corrected against the tuned range at the end of this method.
            this.Parameter.Value = initFunc(new Tuple<AiParameterSettings, ServoAmp, Parameter>(settingItem, target, this.Parameter));

            // 調整範囲取得
            var range = new Tuple<AiParameterSettings, ServoAmp, Parameter>(settingItem, target, this.Parameter);

            // 調整範囲計算処理
            if (!ParamTuneAdjust.AdjustRangeTypeFuncs.TryGetValue(settingItem.AdjustRangeType, out var rangeFunc))
            {
                P7Log.Print(P7LogTypes.Abnormal, $"異常な範囲種別を検出 type:{settingItem.AdjustRangeType}");
                return;
            }

            // The range function returns a tuple with the proposed low and high bounds in its
            // first two items. Its third item is the RangeConditions value that CalcRange uses to
            // pick a limit entry.
            var limitRange = rangeFunc(range);

            // 調整範囲取得
            // 調整範囲条件取得
            if (!ParamTuneAdjust.AdjustRangeLimitationTypeFuncs.TryGetValue(settingItem.AdjustRangeLimitationType, out var adjustRangeLimitFunc))
            {
                P7Log.Print(P7LogTypes.Abnormal, $"異常な範囲制限事項種別を検出 type:{settingItem.AdjustRangeLimitationType}");
                return;
            }
            // A copy of the configured limit values goes to the limitation function, which turns
            // it into the list of low/high pairs that CalcRange indexes.
            var source = new List<long>(settingItem.AdjustRangeLimitationValues);
            var adjustRangeLimitation = adjustRangeLimitFunc(source);

            // 調整パラメータの制限処理
            CalcRange(this.Parameter, limitRange.Item1, limitRange.Item2, limitRange.Item3, settingItem.AdjustRangeLimitationType, adjustRangeLimitation,
                out var lowRange, out var heightRange);
            // Assigned to the fields directly, so MinRange, MaxRange and ResolutionMax raise no
            // notification here.
            this.minRange = lowRange;
            this.maxRange = heightRange;

            // 最後にチェック
            // 対象範囲のパラメータは、範囲外の場合は1にする
            bool isFunctionSelect = (1106000 <= this.Parameter.Id && this.Parameter.Id <= 1115000);
            this.Parameter.Value = (isFunctionSelect && ((this.maxRange < this.Parameter.Value) || (this.Parameter.Value < this.minRange))) ? 1 : this.Parameter.Value;
            // Ids 1106000 to 1115000 are set to 1 when their value lies outside the tuned range.
            // Then a value below the parameter Min becomes minRange and one above Max becomes
            // maxRange; for example, with Min 0, range 10 to 50 and value -3, the result is 10.
            this.Parameter.Value = (this.Parameter.Value < this.Parameter.Min) ? this.minRange : this.Parameter.Value;
            this.Parameter.Value = (this.Parameter.Value > this.Parameter.Max) ? this.maxRange : this.Parameter.Value;

            // 分解能を設定
            this.resolution = settingItem.AdjustStepSize;
        }
        #region AITuningType
        /// <summary>
        /// Flags enum decoded from Parameter.AITuningType. Each bit enables one capability on its
        /// own, and None means the parameter has none of them.
        /// </summary>
        [Flags]
        private enum AITuningType
        {
            None = 0,
            /// <summary>範囲調整可能</summary>
            CanAdjustRange = 0x0001,
            /// <summary>初期値調整可能</summary>
            CanSetInitialValue = 0x0002,
            /// <summary>調整対象チェック対応パラメータ</summary>
            CanAdjustTargetCheck = 0x0004,
        }
        #endregion
    }
}
