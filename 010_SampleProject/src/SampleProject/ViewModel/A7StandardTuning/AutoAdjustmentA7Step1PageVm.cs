/*
 * Backs the first step of the A7 standard tuning screen: it takes the tuning preferences from the
 * shared A7TuningModel, validates them through a set of gated error properties, and writes them to
 * the target amplifier's RAM when the user moves on. Shown copies model.Pref into Pref and enables
 * easy tuning only for E7-family products. It also zeroes the movement limits, sends Prepare, and
 * subscribes to servo-state and 100 ms polling events, which Closing removes once the servo is
 * off. Every gated IsError property returns false until HasErrorConfig sets isExecuteErrorCheck;
 * after that the grouped results drive CanNextStep and ExpandedOpenCheck. Oscillation restraint,
 * target settling time and count condition come from the easy-tuning tables while easy tuning is
 * valid, and from Pref otherwise. Pref can also be filled from a .omt7 file through the load
 * command or drag and drop.
 */
using ConetCommon;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using System.Collections.ObjectModel;
using System.IO;
using Microsoft.Win32;
using SampleProject.Model.Managers;
using SampleProject.Model.Device;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Logs;
using SampleProject.ViewModel.TrialRun;
using SampleProject.Model;
using SampleProject.Drivers;

namespace SampleProject.ViewModel.A7StandardTuning
{
    /// <summary>
    /// ＜標準調整＞ライズ5　簡単チューニング設定
    /// </summary>
    public class AutoAdjustmentA7Step1PageVm : A7StepPageVmBase
    {
        #region プライベート変数

        /// <summary>
        /// 振動抑制の設定値
        /// </summary>
        readonly Dictionary<EasyTuningSetting, short> autoOscillationRestraintLevels =
            new Dictionary<EasyTuningSetting, short>
            {
                [EasyTuningSetting.Response] = 60,
                [EasyTuningSetting.Balance] = 80,
                [EasyTuningSetting.Stability] = 100
            };

        /// <summary>
        /// 目標整定時間の設定値
        /// </summary>
        readonly Dictionary<EasyTuningSetting, short> autoTargetSettingTimes =
            new Dictionary<EasyTuningSetting, short>
            {
                [EasyTuningSetting.Response] = 30,
                [EasyTuningSetting.Balance] = 102,
                [EasyTuningSetting.Stability] = 400
            };

        /// <summary>
        /// 整定時間カウント条件の設定値
        /// </summary>
        readonly Dictionary<EasyTuningSetting, A7TuningPreference.SettingTimeCountConditionType> autoSettingTimeCountConditions =
            new Dictionary<EasyTuningSetting, A7TuningPreference.SettingTimeCountConditionType>
            {
                [EasyTuningSetting.Response] = A7TuningPreference.SettingTimeCountConditionType.Started,
                [EasyTuningSetting.Balance] = A7TuningPreference.SettingTimeCountConditionType.Finished,
                [EasyTuningSetting.Stability] = A7TuningPreference.SettingTimeCountConditionType.Finished
            };

        /// <summary>
        /// 調整設定
        /// </summary>
        private A7TuningPreference pref;

        /// <summary>
        /// 左側のサイズ
        /// </summary>
        private System.Windows.GridLength gridColWidthLeft;

        /// <summary>
        /// 簡単チューニング設定
        /// </summary>
        private bool useEasyTuning;

        /// <summary>
        /// 選択された簡単チューニング設定
        /// </summary>
        private EasyTuningSetting selectedEasyTuning;

        /// <summary>
        /// 振動抑制の設定値
        /// </summary>
        private short autoOscillationRestraintLevelValue;

        /// <summary>
        /// 目標整定時間の設定値
        /// </summary>
        private short autoTargetSettingTimeValue;

        /// <summary>
        /// 整定時間カウント条件の設定値
        /// </summary>
        private A7TuningPreference.SettingTimeCountConditionType autoSettingTimeCountCondition;

        /// <summary>
        /// 詳細設定(簡単チューニング設定を使用している場合はfalse)
        /// </summary>
        private bool useDetailSetting;

        /// <summary>
        /// フィットゲイン機能が有効かどうか
        /// </summary>
        private bool isEnableFitGain;

        /// <summary>
        /// 選択された安定余裕の定義
        /// </summary>
        private int selectedStabilityMarginIndex;

        /// <summary>
        /// ヘルプ表示
        /// </summary>
        private System.Windows.Visibility helpVisibility;

        /// <summary>
        /// ヘルプタイトル
        /// </summary>
        private string helpTitle;

        /// <summary>
        /// 送出済みのPrepareコマンド
        /// </summary>
        private bool wasSendPrepare;

        /// <summary>
        /// エラーチェック
        /// </summary>
        private bool isExecuteErrorCheck;
        #endregion
        #region プロパティ
        /// <summary>
        /// 詳細設定のヘルプ項目
        /// </summary>
        public ObservableCollection<Tuple<string, string>> DetailSettingHelpItems { get; set; } = new ObservableCollection<Tuple<string, string>>();

        /// <summary>
        /// 可動範囲
        /// </summary>
        public int MoveRange => LimitSettingPageVm.TargetDevice.MovementMax - LimitSettingPageVm.TargetDevice.MovementMin;

        /// <summary>
        /// 最高速度リミットレベル
        /// </summary>
        public double Pr5_13_OverSpeedLevelValue => LimitSettingPageVm.IsAutoOverSpeedLevel ? LimitSettingPageVm.AutoOverSpeedLevelValue : (LimitSettingPageVm.OverSpeedLevel?.NumericValue ?? 0);

        /// <summary>
        /// 制限設定:ジョグ速度（運転範囲検証用）がPr2.70エラー
        /// </summary>
        public bool IsErrorAdjustJogSpeedOverAdjustAcceleration
        {
            // Compares the jog speed with an effective ceiling built from AdjustAcceleration,
            // Pr5_13_OverSpeedLevelValue and the device parameter with Assrotment 0x10 and No 13.
            // Example: AdjustAcceleration 5000 and a parameter value of 3000 give a ceiling of
            // 3000, so a jog speed of 3500 is an error.
            get
            {
                // isExecuteErrorCheck is assigned only in HasErrorConfig, so this and every other
                // gated check stays false until the first validation run.
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                short adjAcce = Pref.AdjustAcceleration;
                // FirstOrDefault leaves param_13 null when the device has no such parameter, and
                // that ends the check without an error.
                var param_13 = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x10 && p.No == 13).FirstOrDefault();
                if (param_13 == null)
                {
                    return false;
                }
                // A zero AdjustAcceleration falls back to the Pr5_13 level and, if that is also
                // zero, to the parameter value; the short casts drop any fractional part.
                if (adjAcce == 0) 
                {
                    adjAcce = (short)this.Pr5_13_OverSpeedLevelValue;
                    if (adjAcce == 0)
                    {
                        adjAcce = (short)param_13.Value;
                    }
                }
                else
                {
                    // A non-zero AdjustAcceleration is capped by the parameter value, taking the
                    // smaller of the two.
                    adjAcce = Pref.AdjustAcceleration > param_13.Value ? (short)param_13.Value : Pref.AdjustAcceleration;
                }
                return  Pref.AdjustJogSpeed > adjAcce;
            }
        }

        /// <summary>
        /// 制限設定:ジョグ速度（運転範囲検証用）がオーバー速度レベル
        /// </summary>
        public bool IsErrorAdjustJogSpeedOverOverSpeedLevel
        {
            // Same pattern as the jog check above, but the ceiling is the over-speed level instead
            // of AdjustAcceleration, and UseUpperController is not considered.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                long overSpeedValue = 0;
                var param_13 = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x10 && p.No == 13).FirstOrDefault();
                if (param_13 == null)
                {
                    return false;
                }

                // A zero level means the parameter value alone; otherwise the smaller of level and
                // parameter is used. Example: level 4000 and parameter 3000 give 3000, so a jog
                // speed of 3200 is an error.
                if (this.Pr5_13_OverSpeedLevelValue == 0)
                {
                    overSpeedValue = param_13.Value;
                }
                else
                {
                    overSpeedValue = this.Pr5_13_OverSpeedLevelValue < param_13.Value ? (long)this.Pr5_13_OverSpeedLevelValue: param_13.Value;
                }
                return Pref.AdjustJogSpeed > overSpeedValue;
            }
        }

        /// <summary>
        /// 調整条件：調整対象がすべてOFF
        /// </summary>
        public bool IsErrorAnyOneOfAdjustmentTargetIsOn
        {
            // Reports an error when all ten adjustment-target flags are off, so at least one
            // target must be chosen.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }


                // The rule applies only while the adjustment targets are visible, that is for
                // non-E7 products or in maker mode.
                if (!IsAdjustmentConditionTargetVisibility)
                {
                    return false;
                }

                if (!Pref.IsInertiaRate && !Pref.IsUnbalancedLoad && !Pref.IsDynamicFriction && !Pref.IsViscousFriction &&
                   !Pref.IsRTAT && !Pref.IsRTATFF && !Pref.IsLoadChangeRestraint && !Pref.IsNotchFilter && !Pref.IsDamping1Filter && !Pref.IsDamping2Filter)
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// 制限設定（可動範囲が許容回転数未満）エラー
        /// </summary>
        public bool IsErrorMovementRangeUnderPermitRotations
        {
            // Runs only when at least one of inertia ratio, unbalanced load, dynamic friction or
            // viscous friction is on; IsErrorMovementUnderPermitRotations covers the opposite
            // case.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                if (!Pref.IsInertiaRate && !Pref.IsUnbalancedLoad && !Pref.IsDynamicFriction && !Pref.IsViscousFriction)
                {
                    return false;
                }
                // Both limits come from group 0x2 parameters 68 and 69, the same two that Shown
                // writes as 0x44 and 0x45.
                var maxp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 68).FirstOrDefault();
                var minp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 69).FirstOrDefault();
                // パラメータが取得できない場合は、判定しない
                if (maxp == null || minp == null)
                {
                    return false;
                }
                // A parameter missing from the list has already ended the check above, so both
                // values exist here.
                var movementRange = maxp.Value - minp.Value;

                // Gear ratio parameters are taken from the first child of the model's target.
                var ampInfo = A7TuningModel.Instance.Target;
                var motorInfo = ampInfo.Childs[0];
                double gear = ampInfo.ElectronicGearSetting.GetGearRatio(motorInfo.SettingParameters, 0, false);
                double enc = ampInfo.EncoderInfo.ResolutionNum;
                // The span is multiplied by gear ratio over encoder resolution. Example: span
                // 100000, gear 1 and resolution 1000000 give 0.1, below 0.375, so the error is
                // raised unless an upper controller is used.
                var value = (movementRange) * (gear / enc);
                return !Pref.UseUpperController && value < 0.375;
            }
        }

        /// <summary>
        /// 許容オーバーシュート量
        /// </summary>
        public int PermitOverShoot => (int)((long)Pref.PermitOverShoot * Pref.PositioningFinishRange / 100);

        /// <summary>
        /// 制御指令条件:移動量が0エラー
        /// </summary>
        public bool IsErrorMovement
        {
            // Raised only when all four identification flags are off, no upper controller is used
            // and Movement is zero; the two checks below follow the same shape for MaxSpeed and
            // AccelerationTime.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // 可動範囲を許容回転数未満エラーで見る
                bool condInput = !(Pref.IsInertiaRate || Pref.IsUnbalancedLoad || Pref.IsDynamicFriction || Pref.IsViscousFriction);

                return !Pref.UseUpperController && condInput && Pref.Movement == 0;
            }
        }

        /// <summary>
        /// 制御指令条件:移動速度が0エラー
        /// </summary>
        public bool IsErrorMaxSpeed
        {
            // Same gating as IsErrorMovement, testing MaxSpeed for zero.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // 可動範囲を許容回転数未満エラーで見る
                bool condInput = !(Pref.IsInertiaRate || Pref.IsUnbalancedLoad || Pref.IsDynamicFriction || Pref.IsViscousFriction);

                return !Pref.UseUpperController && condInput && Pref.MaxSpeed == 0;
            }
        }

        /// <summary>
        /// 制御指令条件:加減速時間が0エラー
        /// </summary>
        public bool IsErrorAccelerationTime
        {
            // Same gating as IsErrorMovement, testing AccelerationTime for zero.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // 可動範囲を許容回転数未満エラーで見る
                bool condInput = !(Pref.IsInertiaRate || Pref.IsUnbalancedLoad || Pref.IsDynamicFriction || Pref.IsViscousFriction);

                return !Pref.UseUpperController && condInput && Pref.AccelerationTime == 0;
            }
        }

        /// <summary>
        /// 制御指令条件:目標整定時間の整定状態なら待ち時間＋運転時間を端数切り上げに制限エラー
        /// </summary>
        public bool IsErrorTargetSettingTimeFinishedType
        {
            // With count condition Finished, the effective target settling time must stay below
            // WaitTime minus WaitTimeSettingLowerLimit.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // Example: easy tuning Balance gives 102 and Finished; WaitTime 200 with a lower
                // limit of 100 leaves 100, and 102 >= 100 flags the error.
                return !Pref.UseUpperController && UseSettingTimeCountCondition() == A7TuningPreference.SettingTimeCountConditionType.Finished &&
                       UseTargetSettingTimeValue() >= (Pref.WaitTime - WaitTimeSettingLowerLimit);
            }
        }

        /// <summary>
        /// 待ち時間＋運転時間による動作中の長さ（秒）
        /// </summary>
        public int WaitMoveTime
        {
            // Adds the operation time, rounded up, to WaitTime less the lower limit; whether
            // CalculateOperationTime succeeded is not checked here.
            get
            {
                // 運転にかかる時間[秒]
                double operationTime;
                bool isTriangleOperation;
                double timeConst;
                A7TuningModel.Instance.Target.CalculateOperationTime(Pref.Movement, Pref.MaxSpeed, Pref.AccelerationTime, out operationTime, out isTriangleOperation, out timeConst);
                // Example: WaitTime 300, lower limit 100 and an operation time of 1.2 give 200 + 2
                // = 202.
                return Pref.WaitTime - WaitTimeSettingLowerLimit + (int)Math.Ceiling(operationTime);
            }
        }

        /// <summary>
        /// 待ち時間＋運転時間による動作中の長さ（秒）
        /// </summary>
        public int MaxMoveTime
        {
            // Same computation as WaitMoveTime without subtracting the lower limit, so the result
            // is larger by WaitTimeSettingLowerLimit.
            get
            {
                // 運転にかかる時間[秒]
                double operationTime;
                bool isTriangleOperation;
                double timeConst;
                A7TuningModel.Instance.Target.CalculateOperationTime(Pref.Movement, Pref.MaxSpeed, Pref.AccelerationTime, out operationTime, out isTriangleOperation, out timeConst);
                return Pref.WaitTime + (int)Math.Ceiling(operationTime);
            }
        }

        /// <summary>
        /// 待ち時間の設定下限値
        /// </summary>
        public int WaitTimeSettingLowerLimit { get { return A7TuningModel.Instance.WaitTimeSettingLowerLimit; } }

        /// <summary>
        /// 制御指令条件:目標整定時間の開始待ち状態なら運転時間＋目標整定時間＋待ち時間を端数切り上げに制限
        /// </summary>
        public bool IsErrorTargetSettingTimeStarted
        {
            // With count condition Started, the effective target settling time must stay below
            // WaitTime minus the lower limit plus the unrounded operation time.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // 運転にかかる時間[秒]
                double operationTime;
                bool isTriangleOperation;
                double timeConst;
                // A failed operation time calculation reports no error, as does any zero among
                // Movement, MaxSpeed and AccelerationTime below.
                if (!A7TuningModel.Instance.Target.CalculateOperationTime(Pref.Movement, Pref.MaxSpeed, Pref.AccelerationTime, out operationTime, out isTriangleOperation, out timeConst))
                {
                    return false;
                }

                return !Pref.UseUpperController && UseSettingTimeCountCondition() == A7TuningPreference.SettingTimeCountConditionType.Started &&
                       UseTargetSettingTimeValue() >= Pref.WaitTime - WaitTimeSettingLowerLimit + operationTime &&
                       Pref.Movement != 0 && Pref.MaxSpeed != 0 && Pref.AccelerationTime != 0;
            }
        }

        /// <summary>
        /// 制御指令条件:運転時間が10sec以上エラー
        /// </summary>
        public bool IsErrorOperationTimeOverAmpLimit_Id259
        {
            // Flags WaitTime plus operation time reaching 10000 when no upper controller is used
            // and all three motion values are non-zero.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                // 運転にかかる時間[秒]
                double operationTime;
                bool isTriangleOperation;
                double timeConst;
                // If CalculateOperationTime returns false, the check is not judged.
                if (!A7TuningModel.Instance.Target.CalculateOperationTime(Pref.Movement, Pref.MaxSpeed, Pref.AccelerationTime, out operationTime, out isTriangleOperation, out timeConst))
                {
                    return false;
                }
                return !Pref.UseUpperController && Pref.WaitTime+operationTime >= 10000 &&
                       Pref.Movement != 0 && Pref.MaxSpeed != 0 && Pref.AccelerationTime != 0;
            }
        }

        /// <summary>
        /// 制限設定：移動量（運転範囲検証用）がINP距離よりも小さいエラー
        /// </summary>
        public bool IsErrorPositioningFinishRangeUnderMovement
        {
            // Positioning finish range at or above Movement is an error when no upper controller
            // is used.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                // A zero Movement is not judged here.
                if (Pref.Movement == 0)
                {
                    return false;
                }

                return !Pref.UseUpperController && Pref.PositioningFinishRange >= Pref.Movement;
            }
        }

        /// <summary>
        /// 運転範囲の絶対値を取得します
        /// </summary>
        public int MoveAbsRange => Math.Abs(LimitSettingPageVm.TargetDevice.MovementMax - LimitSettingPageVm.TargetDevice.MovementMin);

        /// <summary>
        /// 制限設定:移動量（運転範囲検証用）が可動範囲以上の値
        /// </summary>
        public bool IsErrorMovementUnderMoveRange
        {
            // Movement must not exceed the absolute span between parameters 68 and 69, nor the
            // fixed ceiling 1073741823.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                // Devices using MockCom skip this check.
                if (LimitSettingPageVm.TargetDevice.Comm is MockCom)
                {
                    return false;
                }

                var maxp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 68).FirstOrDefault();
                var minp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 69).FirstOrDefault();
                if (maxp == null || minp == null)
                {
                    return false;
                }
                var val_maxp = maxp.Value;
                var val_minp = minp.Value;
                var range = val_maxp - val_minp;

                // All three motion values must be non-zero for the error to be raised. Example: a
                // span of -20000 is taken as 20000, so Movement 25000 is an error.
                return !Pref.UseUpperController && Pref.Movement != 0 && Pref.MaxSpeed != 0 && Pref.AccelerationTime != 0 && (Pref.Movement > Math.Abs(range) || Pref.Movement > 1073741823);
            }
        }

        /// <summary>
        /// 制限設定:最高速度が速度リミット設定（Pr2.70）以上の値
        /// </summary>
        public bool IsErrorMaxSpeedUnderAccelLevel2_70
        {
            // The ceiling is AdjustAcceleration capped by the Assrotment 0x10 No 13 parameter, or
            // that parameter alone when AdjustAcceleration is zero; unlike the jog check, the
            // Pr5_13 level plays no part here.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                var param_13 = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x10 && p.No == 13).FirstOrDefault();
                if (param_13 == null)
                {
                    return false;
                }
                short adjAcce = Pref.AdjustAcceleration;
                if (adjAcce == 0)
                {
                    adjAcce = (short)param_13.Value;
                }
                else
                {
                    // Example: AdjustAcceleration 4000 with parameter 6000 gives 4000, so MaxSpeed
                    // 4500 is an error.
                    adjAcce = Pref.AdjustAcceleration < param_13.Value ? Pref.AdjustAcceleration : (short)param_13.Value;
                }
                return !Pref.UseUpperController && Pref.MaxSpeed > adjAcce;
            }
        }

        /// <summary>
        /// 制限設定:最高速度がオーバー速度レベル（Pr5.13）以上の値
        /// </summary>
        public bool IsErrorMaxSpeedUnderAccelLevel5_13
        {
            // The over-speed level starts from Pr5_13_OverSpeedLevelValue and is then capped by
            // the Assrotment 0x10 No 13 parameter.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                double overSpeedValue = this.Pr5_13_OverSpeedLevelValue;

                // In automatic mode the level is replaced by the device parameter with Assrotment
                // 5 and No 13.
                if (LimitSettingPageVm.IsAutoOverSpeedLevel)
                {
                    // 自動検出
                    var tmp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 5 && p.No == 13).FirstOrDefault()?.Value;
                    overSpeedValue = tmp.Value;
                }

                var param_13 = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x10 && p.No == 13).FirstOrDefault();
                if (param_13 == null)
                {
                    return false;
                }
                // Example with a cap of 6000: a level of 7000 becomes 6000, a level of 0 becomes
                // 6000, and a level of 5000 stays 5000.
                if (overSpeedValue == 0)
                {
                    overSpeedValue = param_13.Value;
                }
                else if (overSpeedValue > param_13.Value)
                {
                    overSpeedValue = param_13.Value;
                }
                return !Pref.UseUpperController && Pref.MaxSpeed > overSpeedValue;
            }
        }


        /// <summary>
        /// 制御指令条件:制限設定（移動量がPositive/ReverseSoftLimit範囲である）エラー
        /// </summary>
        public bool IsErrorMoveRangeUnderPermitOverShoot
        {
            // Compares PermitOverShoot with the span between parameters 68 and 69. Devices using
            // MockCom, missing parameters and an upper controller produce no error.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                if (LimitSettingPageVm.TargetDevice.Comm is MockCom)
                {
                    // 足回り無しの場合は、判定しない
                    return false;
                }

                var maxp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 68).FirstOrDefault();
                var minp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 69).FirstOrDefault();
                if (maxp == null || minp == null)
                {
                    // SLMパラメータが取得できない場合は、判定しない
                    return false;
                }
                var maxpVal = maxp.Value;
                var minpVal = minp.Value;
                var range = maxpVal - minpVal;

                // PermitOverShoot is Pref.PermitOverShoot percent of PositioningFinishRange, and
                // the long cast keeps the product from overflowing int. Example: 10 and 500 give
                // 10*500/100 = 50, so a span of 50 or less is an error.
                return !Pref.UseUpperController && PermitOverShoot >= range;
            }
        }

        /// <summary>
        /// 制御指令条件:制限設定（移動量がPositive/ReverseSoftLimit範囲である）エラー
        /// </summary>
        public bool IsMoveRangeUnderZero
        {
            // Reports a span between parameters 68 and 69 that is zero or negative. It has the
            // same skips as the overshoot check above.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                if (LimitSettingPageVm.TargetDevice.Comm is MockCom)
                {
                    // 足回り無しの場合は、判定しない
                    return false;
                }

                var maxp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 68).FirstOrDefault();
                var minp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 69).FirstOrDefault();
                if (maxp == null || minp == null)
                {
                    // SLMパラメータが取得できない場合は、判定しない
                    return false;
                }
                var maxpVal = maxp.Value;
                var minpVal = minp.Value;
                var range = maxpVal - minpVal;

                return !Pref.UseUpperController && range <= 0;
            }
        }

        /// <summary>
        /// 制御指令条件:可動範囲が 0 よりも大きいエラー
        /// </summary>
        public bool IsMoveRangeOverZero
        {
            // This check is not gated by isExecuteErrorCheck, and it reads MovementMax and
            // MovementMin of the limit page's device rather than the parameters.
            get
            {
                if (MoveRange > 0)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// 制限設定：（INP距離がPositive/ReverseSoftLimitの差の範囲内である）エラー
        /// </summary>
        public bool IsErrorPositioningFinishRange
        {
            // Positioning finish range must be smaller than the span between parameters 68 and 69.
            // Unlike its neighbours, this check does not consider UseUpperController.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                if (LimitSettingPageVm.TargetDevice.Comm is MockCom)
                {
                    // 足回り無しの場合は、判定しない
                    return false;
                }

                var maxp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 68).FirstOrDefault();
                var minp = LimitSettingPageVm.TargetDevice.SettingParameters.Where(p => p.Assrotment == 0x2 && p.No == 69).FirstOrDefault();
                if (maxp == null || minp == null)
                {
                    // SLMパラメータが取得できない場合は、判定しない
                    return false;
                }
                var maxpVal = maxp.Value;
                var minpVal = minp.Value;
                var range = maxpVal - minpVal;

                return Pref.PositioningFinishRange >= range;
            }
        }

        /// <summary>
        /// 設定値の運転条件が、運転時加速度の数値が正しくない場合のエラー
        /// </summary>
        public bool IsErrorOutOfRangeOperationAcceleration
        {
            // Requires the operation acceleration to be above 125000 and no larger than the series
            // limit.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }

                if (LimitSettingPageVm.TargetDevice.Comm is MockCom)
                {
                    // 足回り無しの場合は、判定しない
                    return false;
                }

                // Any zero motion value reports no error here, which also keeps AccelerationTime
                // out of the divisor.
                if (Pref.Movement == 0 || Pref.MaxSpeed == 0 || Pref.AccelerationTime == 0)
                {
                    return false;
                }

                var ampInfo = A7TuningModel.Instance.Target;
                // 電子ギア分子回転指定 (encoder_count)
                double pulsePerRevolution = ampInfo.ElectronicGearSetting.GetPulsePerRevolution(ampInfo.Childs[0].SettingParameters);
                // MaxSpeed over AccelerationTime, scaled by 1000/60 and by pulses per revolution.
                // Example: MaxSpeed 3000, AccelerationTime 100 and 1000 pulses give 30 * 16.67 *
                // 1000 = 500000, which passes.
                double operationAcceleration = ((double)Pref.MaxSpeed / (double)Pref.AccelerationTime) * (1000 / 60.0) * pulsePerRevolution;

                // シリーズ毎の上限を取得
                ulong limitValue = SeriesInfo.Instance.GetSpeedCalcBits(ampInfo.ProductNo, ampInfo.VersionInfo) == 64 ? UInt64.MaxValue : UInt32.MaxValue;
                // The limit is UInt64.MaxValue when the series uses 64-bit speed calculation and
                // UInt32.MaxValue otherwise.
                return operationAcceleration <= 125000 || operationAcceleration > limitValue;
            }
        }

        /// <summary>
        /// オーバーフローエラー文。
        /// </summary>
        public string ErrorOutOfRangeOperationAccelerationStr
        {
            // Builds the message from the same bounds as the check: 125001 as the first allowed
            // value and the series-dependent maximum, both formatted with thousands separators.
            get
            {
                var ampInfo = A7TuningModel.Instance.Target;
                var min = 125001;
                var max = SeriesInfo.Instance.GetSpeedCalcBits(ampInfo.ProductNo, ampInfo.VersionInfo) == 64 ? UInt64.MaxValue : UInt32.MaxValue;
                return string.Format(Properties.Resources.SetAccelerationRange, min.ToString("N0"), max.ToString("N0"));
            }
        }

        /// <summary>
        /// 制限設定（可動範囲が許容回転数未満）エラー
        /// </summary>
        public bool IsErrorMovementUnderPermitRotations
        {
            // Runs only when all four identification flags are off; Movement scaled by gear ratio
            // over encoder resolution must reach 1/6000.
            get
            {
                if (!isExecuteErrorCheck)
                {
                    return false;
                }
                //　簡易チューニング機能
                if (Pref.IsInertiaRate || Pref.IsUnbalancedLoad || Pref.IsDynamicFriction || Pref.IsViscousFriction)
                {
                    return false;
                }

                var ampInfo = A7TuningModel.Instance.Target;
                var motorInfo = ampInfo.Childs[0];
                double gear = ampInfo.ElectronicGearSetting.GetGearRatio(motorInfo.SettingParameters, 0, false);
                double enc = ampInfo.EncoderInfo.ResolutionNum;
                var value = Pref.Movement * (gear / enc);

                // Example: Movement 100, gear 1 and resolution 1000000 give 0.0001, below about
                // 0.000167, so the error is raised unless an upper controller is used.
                return !Pref.UseUpperController && value < 1d / 6000d;
            }
        }

        /// <summary>
        /// 制限設定：（可動範囲がDrvInhibitのLIMIT設定以内である）エラー
        /// </summary>
        public bool IsErrorLimitSetting
        {
            // Each sub-check is read into a local first, so all three getters run on every read.
            get
            {
                bool err_12 = IsErrorMoveRangeUnderPermitOverShoot;
                bool err_13 = IsErrorPositioningFinishRange;
                bool err_14 = IsErrorMovementRangeUnderPermitRotations;
                return err_12 || err_13 || err_14;
            }
        }

        /// <summary>
        /// 制限設定：詳細設定の保護機能
        /// </summary>
        public bool IsErrorDetailedProtectionFunction
        {
            // ExpandedOpenCheck uses this result to open the detailed protection panel.
            get
            {
                bool err_1 = IsErrorAdjustJogSpeedOverAdjustAcceleration;
                bool err_2 = IsErrorMaxSpeedUnderAccelLevel2_70;
                bool err_3 = IsErrorAdjustJogSpeedOverOverSpeedLevel;
                return err_1 || err_2 || err_3;
            }
        }

        /// <summary>
        /// 制限設定：要求性能
        /// </summary>
        public bool IsErrorRequiredPerformance
        {
            // IsErrorPositioningFinishRangeUnderMovement and both settling-time checks also feed
            // IsErrorCommandCondition, so one fault can open two panels.
            get
            {
                bool err_1 = IsErrorPositioningFinishRangeUnderMovement;
                bool err_2 = IsErrorMoveRangeUnderPermitOverShoot;
                bool err_3 = IsErrorTargetSettingTimeStarted;
                bool err_4 = IsErrorTargetSettingTimeFinishedType;
                bool err_5 = IsErrorPositioningFinishRange;
                return err_1 || err_2 || err_3 || err_4 || err_5;
            }
        }

        /// <summary>
        /// 制限設定:調整条件
        /// </summary>
        public bool IsErrorTuningConditions
        {
            // Only one check belongs to the tuning-conditions group.
            get
            {
                bool err_1 = IsErrorAnyOneOfAdjustmentTargetIsOn;
                return err_1;
            }
        }

        /// <summary>
        /// 制限設定：制御指令条件
        /// </summary>
        public bool IsErrorCommandCondition
        {
            // Collects the motion and speed checks; IsErrorMaxSpeedUnderAccelLevel2_70 is shared
            // with the detailed protection group.
            get
            {
                bool err_1 = IsErrorPositioningFinishRangeUnderMovement;
                bool err_2 = IsErrorTargetSettingTimeStarted;
                bool err_3 = IsErrorTargetSettingTimeFinishedType;
                bool err_4 = IsErrorAccelerationTime;
                bool err_5 = IsErrorMaxSpeed;
                bool err_6 = IsErrorMaxSpeedUnderAccelLevel2_70;
                bool err_7 = IsErrorMaxSpeedUnderAccelLevel5_13;
                bool err_8 = IsErrorMovement;
                bool err_9 = IsErrorMovementUnderMoveRange;
                bool err_10 = IsErrorOperationTimeOverAmpLimit_Id259;
                bool err_11 = IsErrorOutOfRangeOperationAcceleration;
                bool err_13 = IsErrorMovementUnderPermitRotations;
                return err_1 || err_2 || err_3 || err_4 || err_5 ||
                       err_6 || err_7 || err_8 || err_9 || err_10 ||
                       err_11 || err_13;
            }
        }

        /// <summary>
        /// 詳細設定の保護機能の展開状態
        /// </summary>
        public bool IsExpandedDetailedProtectionFunction { get; set; }
        /// <summary>
        /// 要求性能の展開状態
        /// </summary>
        public bool IsExpandedRequiredPerformance { get; set; }
        /// <summary>
        /// 調整条件の展開状態
        /// </summary>
        public bool IsExpandedTuningConditions { get; set; }
        /// <summary>
        /// 制御指令条件の展開状態
        /// </summary>
        public bool IsExpandedCommandCondition { get; set; }

        /// <summary>
        /// 調整設定
        /// </summary>
        public A7TuningPreference Pref
        {
            // Setting Pref notifies only Pref itself; the computed error properties are refreshed
            // by RaiseAllPropertyChanged in HasErrorConfig and FileLoad.
            get { return pref; }
            set { pref = value; OnPropertyChanged(() => Pref); }
        }

        /// <summary>
        /// 左側のサイズ
        /// </summary>
        public System.Windows.GridLength GridColWidthLeft
        {
            get { return gridColWidthLeft; }
            set { gridColWidthLeft = value; OnPropertyChanged(() => GridColWidthLeft); }
        }

        /// <summary>
        /// 簡単チューニング設定
        /// </summary>
        public bool UseEasyTuning
        {
            get { return useEasyTuning; }
            // IsValidEasyTuning is notified as well because it depends on this flag, and turning
            // easy tuning off forces detailed settings on.
            set
            {
                useEasyTuning = value; OnPropertyChanged(() => UseEasyTuning);
                OnPropertyChanged(() => IsValidEasyTuning);

                // 無効なとき
                if (!useEasyTuning)
                {
                    // 詳細設定を使用
                    UseDetailSetting = true;
                }
            }
        }

        /// <summary>
        /// 選択された簡単チューニング設定
        /// </summary>
        public EasyTuningSetting SelectedEasyTuning
        {
            get { return selectedEasyTuning; }
            // Copies the chosen preset's three values from the lookup tables; for example, Balance
            // sets 80, 102 and Finished. EasyTuningSetting.None is not a key in any table, so
            // assigning it would throw KeyNotFoundException.
            set
            {
                selectedEasyTuning = value;

                // 選択された設定値を適用する
                autoOscillationRestraintLevelValue = autoOscillationRestraintLevels[selectedEasyTuning];
                autoTargetSettingTimeValue = autoTargetSettingTimes[selectedEasyTuning];
                autoSettingTimeCountCondition = autoSettingTimeCountConditions[selectedEasyTuning];

                // Notifications are raised only after all three values are set, so bindings read a
                // complete preset.
                OnPropertyChanged(() => SelectedEasyTuning);
                OnPropertyChanged(() => IsValidEasyTuning);
                OnPropertyChanged(() => AutoOscillationRestraintLevelValue);
                OnPropertyChanged(() => AutoTargetSettingTimeValue);
                OnPropertyChanged(() => AutoSettingTimeCountCondition);
            }
        }

        /// <summary>
        /// 簡単チューニング設定が有効かどうか
        /// </summary>
        public bool IsValidEasyTuning => UseEasyTuning && selectedEasyTuning != EasyTuningSetting.None;

        /// <summary>
        /// 振動抑制の設定値
        /// </summary>
        public short AutoOscillationRestraintLevelValue => autoOscillationRestraintLevelValue;

        /// <summary>
        /// 目標整定時間の設定値
        /// </summary>
        public short AutoTargetSettingTimeValue => autoTargetSettingTimeValue;

        /// <summary>
        /// 整定時間カウント条件の設定値
        /// </summary>
        public A7TuningPreference.SettingTimeCountConditionType AutoSettingTimeCountCondition => autoSettingTimeCountCondition;

        /// <summary>
        /// 詳細設定(簡単チューニング設定を使用している場合はfalse)
        /// </summary>
        public bool UseDetailSetting
        {
            get { return useDetailSetting; }
            // Turning detailed settings off also collapses the help panel.
            set
            {
                useDetailSetting = value; OnPropertyChanged(() => UseDetailSetting);

                // 無効なとき
                if (!useDetailSetting)
                {
                    // ヘルプ表示を非表示
                    HelpVisibility = System.Windows.Visibility.Collapsed;
                }
            }
        }

        /// <summary>
        /// フィットゲイン機能が有効かどうか
        /// </summary>
        public bool IsEnableFitGain
        {
            get { return isEnableFitGain; }
            set { isEnableFitGain = value; OnPropertyChanged(() => IsEnableFitGain); }
        }

        /// <summary>
        /// 制限設定のViewModel
        /// </summary>
        public LimitSettingPageVm LimitSettingPageVm { get; }
        #endregion

        #region 公開コマンド
        /// <summary>
        /// サーボON状態
        /// </summary>
        public bool IsServoOn => A7TuningModel.Instance.Target.Childs[0].IsServoOn;

        /// <summary>
        /// ファイルからの読込
        /// </summary>
        public DelegateCommand LoadSettingCommand { get; }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        public DelegateCommand ProtectiveRoleHelp { get; }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        public DelegateCommand RequiredPerformanceHelp { get; }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        public DelegateCommand ConditioningRegimenHelp { get; }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        public DelegateCommand Step5OperatingCommandHelp { get; }

        /// <summary>
        /// 調整後の安定余裕の定義
        /// </summary>
        public List<Tuple<A7TuningPreference.StabilityMarginTypes, string>> StabilityMarginItems { get; } =
            new List<Tuple<A7TuningPreference.StabilityMarginTypes, string>>
            {
                Tuple.Create(A7TuningPreference.StabilityMarginTypes.Response, Properties.Resources.StabilityMarginResponse),
                Tuple.Create(A7TuningPreference.StabilityMarginTypes.Balance, Properties.Resources.StabilityMarginBalance),
                Tuple.Create(A7TuningPreference.StabilityMarginTypes.Stability, Properties.Resources.StabilityMarginStability),
                Tuple.Create(A7TuningPreference.StabilityMarginTypes.Manual, Properties.Resources.StabilityMarginManual),
            };

        /// <summary>
        /// 選択された安定余裕の定義
        /// </summary>
        public int SelectedStabilityMarginIndex
        {
            // Keeps the list index in step with Pref.StabilityMarginType and, for the preset
            // types, with Pref.StabilityMargin.
            get { return selectedStabilityMarginIndex; }
            set
            {
                // Re-selecting the same index returns without touching Pref.
                if (selectedStabilityMarginIndex == value)
                {
                    return;
                }

                selectedStabilityMarginIndex = value;

                // A negative index is stored but is neither applied to Pref nor notified.
                if (value < 0)
                {
                    return;
                }

                // Preset types write StabilityMargin 60, 80 or 100; Manual leaves the current
                // StabilityMargin untouched, so a loaded or typed value survives.
                Pref.StabilityMarginType = StabilityMarginItems[value].Item1;
                switch (Pref.StabilityMarginType)
                {
                    case A7TuningPreference.StabilityMarginTypes.Response:
                        Pref.StabilityMargin = 60;
                        break;
                    case A7TuningPreference.StabilityMarginTypes.Balance:
                        Pref.StabilityMargin = 80;
                        break;
                    case A7TuningPreference.StabilityMarginTypes.Stability:
                        Pref.StabilityMargin = 100;
                        break;
                }
                // The notification comes last, after Pref has been updated.
                OnPropertyChanged(() => SelectedStabilityMarginIndex);
            }
        }

        /// <summary>
        /// ヘルプ表示
        /// </summary>
        public System.Windows.Visibility HelpVisibility
        {
            get { return helpVisibility; }
            set { helpVisibility = value; OnPropertyChanged(() => HelpVisibility); }
        }

        /// <summary>
        /// ヘルプタイトル
        /// </summary>
        public string HelpTitle
        {
            get { return helpTitle; }
            set { helpTitle = value; OnPropertyChanged(() => HelpTitle); }
        }

        /// <summary>
        /// 調整条件:可動部アンバランス量の補正トルクのプロパティ表示による動作
        /// </summary>
        public bool IsAdjustmentConditionTargetVisibility =>
            !SeriesInfo.Instance.IsFamilyE7(A7TuningModel.Instance.Target?.ProductNo) ||
            WelvarexManager.Instance.IsMakerMode;

        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public AutoAdjustmentA7Step1PageVm()
        {
            // The help commands only fill HelpTitle and DetailSettingHelpItems; LoadSettingCommand
            // goes through FileLoad.
            LoadSettingCommand = new DelegateCommand(ExecuteLoadSettingCommand);
            ProtectiveRoleHelp = new DelegateCommand(ExecuteProtectiveRoleHelp);
            RequiredPerformanceHelp = new DelegateCommand(ExecuteRequiredPerformanceHelp);
            ConditioningRegimenHelp = new DelegateCommand(ExecuteConditioningRegimenHelp);
            Step5OperatingCommandHelp = new DelegateCommand(ExecuteStep5OperatingCommandHelp);

            // The embedded limit page targets the first child of the model's target, or null when
            // there is no target, with IsEnableRegistEvent off.
            LimitSettingPageVm = new LimitSettingPageVm(true, false, false)
            {
                TargetDevice = A7TuningModel.Instance.Target?.Childs.FirstOrDefault(),
                IsEnableRegistEvent = false
            };

            // These handlers copy the jog speed and jog time edited on the limit page into Pref.
            LimitSettingPageVm.UpdateLimitJogSpeedEvent += UpdateLimitJogSpeedEvent;
            LimitSettingPageVm.UpdateLimitSpeedTimeEvent += UpdateLimitSpeedTimeEvent;

            // 可動範囲保存フラグ
            LimitSettingPageVm.IsKeepMovementRange = true;

            // 調整スタートフラグの初期化
            IsTuningStarted = false;
        }

        /// <summary>
        /// 画面表示時
        /// </summary>
        public override void Shown()
        {
            // 標準調整サーボアンプ情報を読み込む
            A7TuningModel model = A7TuningModel.Instance;

            //調整設定を読み込んで、画面の表示を更新する
            Pref = model.Pref;

            // フィットゲイン機能が有効かどうか
            var motor = model.Target?.Childs[0];
            // Bit 0 of the parameter with Assrotment 0x006 and No 47 decides whether fit gain is
            // enabled; a missing parameter means disabled.
            var setting = motor?.SettingParameters.FirstOrDefault(p => p.Assrotment == 0x006 && p.No == 47);
            IsEnableFitGain = setting != null && (setting.Value & 0x0001) == 0x0001;
            // The result is mirrored into Pref so later steps can read it from the preferences.
            Pref.IsEnableFitGain = IsEnableFitGain;

            // RISE5のみ簡単チューニングを使用可能にする
            bool isUseEasyTuning = SeriesInfo.Instance.IsFamilyE7(A7TuningModel.Instance.Target.ProductNo);
            // Easy tuning starts on only for E7-family products; otherwise the setter forces
            // UseDetailSetting on. The preset is then reset to Stability each time the page is
            // shown.
            UseEasyTuning = isUseEasyTuning;

            // 安定余裕が初めて選択されたときの備え
            SelectedEasyTuning = EasyTuningSetting.Stability;

            // 安定余裕のインデックスを取得
            for (int i = 0; i < StabilityMarginItems.Count; i++)
            {
                // Looks for the entry matching Pref.StabilityMarginType. If it equals the stored
                // index, the setter returns early and StabilityMargin is not reset to the preset
                // value.
                if (StabilityMarginItems[i].Item1 == Pref.StabilityMarginType)
                {
                    SelectedStabilityMarginIndex = i;
                    break;
                }
            }

            // 接続時リセットがなくなり、次ステップ遷移時に1回Prepareしか送らなくなったので画面遷移時にここでPrepare
            // 前回接続時からアンプ設定が変更されている可能性があるので、ネットワーク上のパラメータが変わっていないか念のためもう一度Prepareを送る
            if (!wasSendPrepare)
            {
                // Prepare is sent at most once while the amplifier stays online; a false result
                // leaves it for CheckOnline to retry.
                wasSendPrepare = model.Prepare();
            }

            // サーボON状態の変化をチェックする
            var tgt = model.Target.Childs[0];
            // 一旦イベント登録解除(2重登録防止)
            tgt.ServoStateChangeEvent -= ServoStateChangeEvent;
            // Removing the handler before adding it keeps a single subscription when Shown runs
            // more than once.
            tgt.ServoStateChangeEvent += ServoStateChangeEvent;


            // 可動範囲保存フラグ
            LimitSettingPageVm.IsKeepMovementRange = false;
            // LIMIT設定を0にする
            LimitSettingPageVm.TargetDevice.MovementMax = 0;
            // IsKeepMovementRange is switched off only around zeroing MovementMax and MovementMin,
            // then restored.
            LimitSettingPageVm.TargetDevice.MovementMin = 0;
            // 可動範囲保存フラグ
            LimitSettingPageVm.IsKeepMovementRange = true;

            // Writes the same two zeroed limits to amplifier RAM; 0x44 and 0x45 are parameters 68
            // and 69, which the range checks read.
            A7TuningModel model2 = A7TuningModel.Instance;
            model2.Target.WriteParameterToRAM(0x02, 0x44, 0, true);
            model2.Target.WriteParameterToRAM(0x02, 0x45, 0, true);

            // The limit page is shown only after the limits have been zeroed.
            LimitSettingPageVm?.Shown();

            // 100ms一旦イベント解除(2重登録防止)
            PollingManager.Instance.Event_Every100ms -= CheckOnline;
            // The same remove-then-add pattern applies to the 100 ms polling that runs
            // CheckOnline.
            PollingManager.Instance.Event_Every100ms += CheckOnline;

            // ログ出力
            P7Log.Print(P7LogTypes.Normal, "Step1Start");
        }

        /// <summary>
        /// 閉じる際
        /// </summary>
        public override bool Closing(Types.Enums.CloseReason closeReason = Types.Enums.CloseReason.Succession)
        {
            // While the servo is on, an error asks for servo off and true is returned before any
            // cleanup, so every subscription stays in place.
            if (IsServoOn)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Properties.Resources.MsgRequestServoOff,App.Current.MainWindow);
                return true;
            }

            // 可動範囲保存フラグ
            LimitSettingPageVm.IsKeepMovementRange = false;
            // ポーリングイベントをOFF(ここで解放しておかないとこのページVMやLimitSettingのポーリングイベントの解放タイミングがもう一回移動範囲のボタンを押したタイミングになるため)
            PollingManager.Instance.Event_Every100ms -= CheckOnline;
            // Unsubscribes from the same first child that Shown subscribed to.
            var tgt = A7TuningModel.Instance.Target.Childs[0];
            tgt.ServoStateChangeEvent -= ServoStateChangeEvent;
            // LIMIT設定を0にする
            LimitSettingPageVm.Closing();

            // The base result is ignored; false is returned once cleanup has run.
            base.Closing(closeReason);
            return false;
        }

        /// <summary>
        /// 次のステップに移行可能か
        /// </summary>
        public override bool CanNextStep()
        {
            // Validation runs first, and any error refuses the step.
            if (HasErrorConfig())
            {
                // On error the failing panels are expanded and detailed settings are shown, so the
                // offending fields are visible.
                ExpandedOpenCheck();
                var msg = Properties.Resources.MsgThereIsAnErrorInTheSettings;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, msg, App.Current.MainWindow);
                UseDetailSetting = true;
                return false;
            }
            var ampInfo = A7TuningModel.Instance.Target;
            var motor = ampInfo.Childs[0];
            // The current electronic gear ratio is compared with the factory default by exact
            // double equality through object.Equals.
            double curElectRatio = ampInfo.ElectronicGearSetting.GetGearRatio(motor.SettingParameters, 0, false);
            double defaultElectRatio = ampInfo.ElectronicGearSetting.GetGearRatioFactoryDefault(motor.SettingParameters, 0);

            // When the ratio differs from the default and PositioningFinishRange still equals the
            // parameter database value for Assrotment 4 No 31, a warning is shown; choosing No
            // refuses the step.
            if (!object.Equals(curElectRatio, defaultElectRatio))
            {
                // 電子ギアが工場出荷時と異なる
                var param04_31 = WelvarexManager.Instance.GetParameterDB(A7TuningModel.Instance.Target.ProductNo).Where(p => p.Assrotment == 4 && p.No == 31).FirstOrDefault();
                // INP距離がパラメータのデフォルト値から変化していない
                if (Pref.PositioningFinishRange == param04_31.Value)
                {
                    // 機械構成に合わせて電子ギア比を変更した後
                    // 2023/06/07 調整中に間違いを指摘されることがあるので、ワーニングだがExecute時も表示する
                    if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.OkCancel, Properties.Resources.MsgA7TuningWarinigMsgElectronicGearRatio, App.Current.MainWindow) == MessageBoxResult.No)
                    {
                        // キャンセルならステップを遷移しない
                        return false;
                    }
                }

            }

            // 注意メッセージ
            if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.OkCancel, Properties.Resources.MsgConfirmSafety, App.Current.MainWindow) != MessageBoxResult.Yes)
            {
                // Nothing is written to RAM unless the safety confirmation returns Yes.
                return false;
            }

            // Oscillation restraint, target settling time and count condition go through the Use
            // helpers, so easy-tuning presets replace Pref values whenever IsValidEasyTuning
            // holds.
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x4E, UseOscillationRestraintLevelValue());
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x46, Pref.AdjustAcceleration);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x47, Pref.AdjustTorqueLimit);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x4F, Pref.AdjustJogSpeed);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x50, Pref.AdjustJogTime);
            // In automatic over-speed mode the written level is twice the jog speed, for example
            // 1000 becomes 2000; otherwise the limit page's OverSpeedLevel value is used.
            long val_OverSpeedLevelValue = LimitSettingPageVm.IsAutoOverSpeedLevel ? Pref.AdjustJogSpeed * 2 : LimitSettingPageVm.OverSpeedLevel.Value;
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x05, 0x0D, val_OverSpeedLevelValue);

            // Group 0x04 No 0x1F is parameter 31, the one whose database default is compared
            // above.
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x04, 0x1F, Pref.PositioningFinishRange);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x3D, UseTargetSettingTimeValue());
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x3E, (long)UseSettingTimeCountCondition());
            // 制御設定
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x3F, Pref.PermitOverShoot);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x40, Pref.Movement);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x41, Pref.MaxSpeed);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x42, Pref.AccelerationTime);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x43, Pref.WaitTime);
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x49, Pref.StabilityMargin);

            long currentValue1;
            long currentValue2;
            // パラメータからビット値をリストに変換
            bool currentReadResult = A7TuningModel.Instance.Target.ReadParameter(0x02, 0x4B, out currentValue1) & A7TuningModel.Instance.Target.ReadParameter(0x02, 0x4C, out currentValue2);
            // Both bit parameters are read with the non-short-circuit &, so each read always runs;
            // if either fails, an error naming the target is shown and the bit parameters are not
            // written.
            if (!currentReadResult)
            {
                // 失敗したらエラー
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, string.Format(Properties.Resources.MsgErrorReadParameters, A7TuningModel.Instance.Target.DisplayName), App.Current.MainWindow);
                return false;
            }
            // Prefix movement is bit 0 and return movement bit 1, and mask 65532 (0xFFFC) keeps
            // bits 2 to 15 of the current value. Example: current 0x0007 with prefix on and return
            // off gives 0x0004 | 0x0001 = 0x0005.
            bool[] movementBits = new bool[] { Pref.IsPrefixMovement, Pref.IsReturnMovement };
            long newValue1 = ConvertBitParamListToParamValue(currentValue1, 65532, movementBits);
            // ビット値をパラメータに書き込み 
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x4B, newValue1);

            // The ten flags map to bits 0 to 9 in the listed order, with load change restraint
            // last at bit 9; mask 64512 (0xFC00) keeps bits 10 to 15.
            bool[] adjustmentTargetBits = new bool[] { Pref.IsInertiaRate, Pref.IsUnbalancedLoad, Pref.IsDynamicFriction, Pref.IsViscousFriction,
                                           Pref.IsRTAT, Pref.IsRTATFF, Pref.IsNotchFilter, Pref.IsDamping1Filter, Pref.IsDamping2Filter, Pref.IsLoadChangeRestraint };
            long newValue2 = ConvertBitParamListToParamValue(currentValue2, 64512, adjustmentTargetBits);
            // ビット値をパラメータに書き込み 
            A7TuningModel.Instance.Target.WriteParameterToRAM(0x02, 0x4C, newValue2);

            // Base CanNextStep decides the final result only after every parameter has been
            // written.
            return base.CanNextStep();
        }

        /// <summary>
        /// 警報が発報されたときのコールバック
        /// </summary>
        public override void CallbackHasAlarm()
        {
            // UIスレッドで実行させる
            System.Windows.Application.Current.Dispatcher.Invoke(() => { ShowAlarmAndWarningDialog(); });

            // Dispatcher.Invoke waits until ShowAlarmAndWarningDialog returns on the UI thread, so
            // the base callback runs afterwards.
            base.CallbackHasAlarm();
        }
        #endregion

        /// <summary>
        /// エラーチェック結果を取得
        /// </summary>
        public bool HasErrorConfig()
        {
            // The gate is set before all property changes are raised, so bindings re-read the now
            // active checks; nothing in this class clears it again.
            isExecuteErrorCheck = true;
            RaiseAllPropertyChanged();
            // || short-circuits, so the remaining groups are not evaluated once one group reports
            // an error.
            return IsErrorLimitSetting ||
                   IsErrorDetailedProtectionFunction ||
                   IsErrorRequiredPerformance ||
                   IsErrorTuningConditions ||
                   IsErrorCommandCondition;
        }

        /// <summary>
        /// エラーパネルの展開
        /// </summary>
        public void ExpandedOpenCheck()
        {
            // Panels with errors are opened, while panels that are already open stay open; this
            // never collapses a panel.
            IsExpandedDetailedProtectionFunction = IsErrorDetailedProtectionFunction || IsExpandedDetailedProtectionFunction;
            IsExpandedRequiredPerformance = IsErrorRequiredPerformance || IsExpandedRequiredPerformance;
            IsExpandedTuningConditions = IsErrorTuningConditions || IsExpandedTuningConditions;
            IsExpandedCommandCondition = IsErrorCommandCondition || IsExpandedCommandCondition;

            OnPropertyChanged(() => IsExpandedDetailedProtectionFunction);
            OnPropertyChanged(() => IsExpandedRequiredPerformance);
            OnPropertyChanged(() => IsExpandedTuningConditions);
            OnPropertyChanged(() => IsExpandedCommandCondition);
        }

        /// <summary>
        /// ドロップされたファイルが指定されたときに呼ぶ
        /// </summary>
        public override void DropFile(string[] files)
        {
            // ログ出力
            P7Log.Print(P7LogTypes.Normal, $"標準調整ファイルD&D 開始");

            // D&Dを許可しない
            if (files.Length > 1)
            {
                // More than one dropped file is rejected with an error and logged as abnormal;
                // otherwise only files[0] is loaded.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Properties.Resources.MsgErrFileDragAndDrop,App.Current.MainWindow);
                // ログ出力
                P7Log.Print(P7LogTypes.Abnormal, $"標準調整ファイルD&D 終了(複数ファイルでエラー)");
                return;
            }

            // 先頭の1件だけを採用
            FileLoad(files[0]);

            // ログ出力
            P7Log.Print(P7LogTypes.Normal, $"標準調整ファイルD&D 終了");
        }

        #region プライベートメソッド
        /// <summary>
        /// ファイル読み込み
        /// </summary>
        public async void FileLoad(string path)
        {
            // As async void, FileLoad returns to its caller at the await, and the splash stays up
            // while LoadOmt7File runs on the thread pool.
            A7TuningModel.AutoAdjustmentA7Item a7Result = null;
            Types.Enums.FileLoadResult loadResult = Types.Enums.FileLoadResult.Success;
            ShowSplash(Properties.Resources.MsgReadingFileContents, null);
            await Task.Run(() =>
            {
                // データの読み込み判定
                loadResult = A7TuningModel.LoadOmt7File(path, out a7Result);
            });
            // The splash is closed before either a result is applied or an error dialog is shown.
            CloseSplash();
            // num2Bool treats null, non-numeric text and 0 as false and any other integer as true;
            // for example "1" and "-1" give true, while "abc" gives false.
            Func<string, bool> num2Bool = loadedText => loadedText != null && int.TryParse(loadedText, out int outVal) && outVal != 0;
            // Pref is changed only when loading succeeded and produced a result, so a failed load
            // leaves all settings as they were.
            if (Types.Enums.FileLoadResult.Success == loadResult && a7Result != null)
            {
                // 読み込み結果を設定に反映する
                Pref.PositioningFinishRange = a7Result.TuningResult.Datas.PositioningAccuracy;
                Pref.TargetSettingTime = a7Result.TuningResult.Datas.TargetSettlingTime;
                // An unparsable count condition leaves outVal 0, which is cast to the enum
                // unchanged.
                int.TryParse(a7Result.TuningResult.Datas.SettlingTimeCountCondition, out int outVal);
                Pref.SettingTimeCountCondition = (A7TuningPreference.SettingTimeCountConditionType)outVal;
                Pref.PermitOverShoot = a7Result.TuningResult.Datas.AllowableOvershootAmount;
                Pref.StabilityMargin = a7Result.TuningResult.Datas.StabilityMargin;
                Pref.StartingPara = a7Result.TuningResult.Datas.AdjustmentStartSetting;
                Pref.IsPrefixMovement = num2Bool(a7Result.TuningResult.Datas.PreOperation);
                Pref.IsReturnMovement = num2Bool(a7Result.TuningResult.Datas.RecoveryAction);
                Pref.IsInertiaRate = num2Bool(a7Result.TuningResult.Datas.InertiaRatio);
                Pref.IsUnbalancedLoad = num2Bool(a7Result.TuningResult.Datas.UnevenLoadCompensation);
                Pref.IsDynamicFriction = num2Bool(a7Result.TuningResult.Datas.DynamicFrictionCompensation);
                Pref.IsViscousFriction = num2Bool(a7Result.TuningResult.Datas.ViscousFrictionCompensation);
                Pref.IsRTAT = num2Bool(a7Result.TuningResult.Datas.RTATMachineStiffnessSetting);
                Pref.IsRTATFF = num2Bool(a7Result.TuningResult.Datas.RTATFFStiffnessSetting);
                Pref.IsLoadChangeRestraint = num2Bool(a7Result.TuningResult.Datas.LoadFluctuationSuppression);
                Pref.IsNotchFilter = num2Bool(a7Result.TuningResult.Datas.Notch);
                Pref.IsDamping1Filter = num2Bool(a7Result.TuningResult.Datas.FirstDampingFilter);
                Pref.IsDamping2Filter = num2Bool(a7Result.TuningResult.Datas.SecondDampingFilter);

                Pref.OscillationRestraintLevel = a7Result.TuningResult.Datas.AllowableVibrationLevel;
                Pref.MovementMax = a7Result.TuningResult.Datas.OperatingRangeUpperLimit;
                Pref.MovementMin = a7Result.TuningResult.Datas.OperatingRangeLowerLimit;
                Pref.AdjustAcceleration = a7Result.TuningResult.Datas.AllowableMaximumSpeed;
                Pref.AdjustTorqueLimit = a7Result.TuningResult.Datas.AllowableMaximumTorque;
                // Movement, MaxSpeed, AccelerationTime and WaitTime come from the Monitors
                // section, while every earlier field comes from Datas.
                Pref.Movement = a7Result.TuningResult.Monitors.Movement;
                Pref.MaxSpeed = a7Result.TuningResult.Monitors.MaxSpeed;
                Pref.AccelerationTime = a7Result.TuningResult.Monitors.AccelerationAndDecelerationTime;
                Pref.WaitTime = a7Result.TuningResult.Monitors.WaitTime;
                // A single RaiseAllPropertyChanged refreshes every binding, including the error
                // properties, after all fields are assigned.
                RaiseAllPropertyChanged();
            }
            else
            {
                var errMessage = Properties.Resources.MsgErrorCannotRead;
                // Results not listed keep the generic cannot-read message, and NotSupportExtension
                // and AnotherError share one message.
                switch (loadResult)
                {
                    case Types.Enums.FileLoadResult.NonProductNoError: errMessage = Properties.Resources.MsgErrorCannotReadFileForProductNoError; break;
                    case Types.Enums.FileLoadResult.AcessDeniedError: errMessage = Properties.Resources.MsgErrorCannotReadFileForAcessDeniedError; break;
                    case Types.Enums.FileLoadResult.NotSupportExtension: errMessage = Properties.Resources.MsgErrorCannotReadFileForAnotherError; break;
                    case Types.Enums.FileLoadResult.AnotherError: errMessage = Properties.Resources.MsgErrorCannotReadFileForAnotherError; break;
                    case Types.Enums.FileLoadResult.DataBlankError: errMessage = Properties.Resources.MsgErrorNoReadData; break;
                }
                // 読み込み失敗のメッセージを出す
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, errMessage, App.Current.MainWindow);
            }
        }

        /// <summary>
        /// サーボアンプのサーボON状態が変化した
        /// </summary>
        private void ServoStateChangeEvent(object sender, bool isServoON)
        {
            // Re-notifies IsServoOn, which reads the first child's state, so bound controls follow
            // the amplifier.
            OnPropertyChanged(() => IsServoOn);
        }

        /// <summary>
        /// 保存したファイルを読み込む
        /// </summary>
        private void ExecuteLoadSettingCommand()
        {
            // ファイル選択ウインドウを表示
            string filePath = GetOpenFilePath(string.Empty, "WELVAREX ver.7 Data File | *.omt7");
            // A null or empty path loads nothing.
            if (string.IsNullOrEmpty(filePath))
            {
                return;
            }

            FileLoad(filePath);
        }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        private void ExecuteProtectiveRoleHelp()
        {
            // ヘルプ表示
            HelpVisibility = System.Windows.Visibility.Visible;
            // ヘルプタイトル設定
            HelpTitle = Properties.Resources.A7TuningProtectiveRoleHelpTitle;
            // 項目を削除
            DetailSettingHelpItems.Clear();
            // Each help command clears the list first, so only the chosen section's items are
            // shown.
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleOscillationRestraintLevel, Properties.Resources.A7TuningExplanationOscillationRestraintLevel));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAdjustAcceleration, Properties.Resources.A7TuningExplanationAdjustAcceleration));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAdjustTorqueLimit, Properties.Resources.A7TuningExplanationAdjustTorqueLimit));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAdjustJogSpeed, Properties.Resources.A7TuningExplanationAdjustJogSpeed));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAdjustJogTime, Properties.Resources.A7TuningExplanationAdjustJogTime));
        }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        private void ExecuteRequiredPerformanceHelp()
        {
            // ヘルプ表示
            HelpVisibility = System.Windows.Visibility.Visible;
            // ヘルプタイトル設定
            HelpTitle = Properties.Resources.A7TunineRequiredPerformanceHelpTitle;
            // 項目を削除
            DetailSettingHelpItems.Clear();
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitlePositioningFinishRange, Properties.Resources.A7TuningExplanationPositioningFinishRange));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleTargetSettingTime, Properties.Resources.A7TuningExplanationTargetSettingTime));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleSettingTimeCountCondition, Properties.Resources.A7TuningExplanationSettingTimeCountCondition));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitlePermitOverShoot, Properties.Resources.A7TuningExplanationPermitOverShoot));
        }

        /// <summary>
        /// 簡単チューニングヘルプコマンド
        /// </summary>
        private void ExecuteConditioningRegimenHelp()
        {
            // ヘルプ表示
            HelpVisibility = System.Windows.Visibility.Visible;
            // ヘルプタイトル設定
            HelpTitle = Properties.Resources.A7TuningConditioningRegimenHelpTitle;
            // 項目を削除
            DetailSettingHelpItems.Clear();
            // The first three items are always listed for this section.
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleStartingPara, Properties.Resources.A7TuningExplanationStartingPara));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleStabilityMargin, Properties.Resources.A7TuningExplanationStabilityMargin));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAdjustmentStep, Properties.Resources.A7TuningExplanationPrefixAndReturnMovement));
            // The common tuning-preference item is added under the same condition as
            // IsAdjustmentConditionTargetVisibility: maker mode or a non-E7 product.
            if (WelvarexManager.Instance.IsMakerMode || !SeriesInfo.Instance.IsFamilyE7(A7TuningModel.Instance.Target.ProductNo))
            {
                // メーカー設定 or 詳細設定
                DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleTuningPrefCommon, Properties.Resources.A7TuningExplanationTuningPrefCommon));
            }
        }

        /// <summary>
        /// 制御指令条件:制御出力指令
        /// </summary>
        private void ExecuteStep5OperatingCommandHelp()
        {
            // ヘルプ表示
            HelpVisibility = System.Windows.Visibility.Visible;
            // ヘルプタイトル設定
            HelpTitle = Properties.Resources.A7TuningOperatingCommandHelpTitle;
            // 項目を削除
            DetailSettingHelpItems.Clear();
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleUpperController, Properties.Resources.A7TuningExplanationUpperController));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleMovement, Properties.Resources.A7TuningExplanationMovement));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleMaxSpeed, Properties.Resources.A7TuningExplanationMaxSpeed));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleAccelerationTime, Properties.Resources.A7TuningExplanationAccelerationTime));
            DetailSettingHelpItems.Add(Tuple.Create(Properties.Resources.A7TuningTitleWaitTime, Properties.Resources.A7TuningExplanationWaitTime));
        }

        /// <summary>
        /// パラメータ値をビットごとに分解したときの、ビット値リストをマスクして新しいパラメータ値を生成する関数
        /// </summary>
        private long ConvertBitParamListToParamValue(long nowValue, long mask, bool[] bitParamList)
        {
            // ビット配列からビット値に変換
            long bitValue = 0;
            // Each true entry at index i sets bit i; & binds before |, so the returned value is
            // (nowValue & mask) | bitValue.
            for (int i = 0; i < bitParamList.Length; i++)
            {
                if (bitParamList[i])
                {
                    // The int shift is added to a long; the callers pass at most ten flags.
                    bitValue += 1 << i;
                }
            }
            // マスク
            return nowValue & mask | bitValue;
        }

        /// <summary>
        /// ジョグ速度の更新
        /// </summary>
        private void UpdateLimitJogSpeedEvent(object sender)
        {
            // Only a LimitSettingPageVm sender updates Pref, with the value truncated to short;
            // the notification is raised either way.
            if (sender is LimitSettingPageVm)
            {
                Pref.AdjustJogSpeed = (short)((LimitSettingPageVm)sender).JogSpeed;
            }
            OnPropertyChanged(() => Pref.AdjustJogSpeed);
        }

        /// <summary>
        /// ジョグ時間の更新
        /// </summary>
        private void UpdateLimitSpeedTimeEvent(object sender)
        {
            // Same handling as the jog speed handler, applied to the jog time.
            if (sender is LimitSettingPageVm)
            {
                Pref.AdjustJogTime = (short)((LimitSettingPageVm)sender).JogSpeedTime;
            }
            OnPropertyChanged(() => Pref.AdjustJogTime);
        }

        /// <summary>
        /// オンライン状態の確認(アンプ再起動を検出するため)
        /// </summary>
        private void CheckOnline(object sender, PollingEventArgs e)
        {
            // Runs every 100 ms while the page is shown, to detect an amplifier restart.
            var model = A7TuningModel.Instance;
            // まだオンラインになっていないのなら、処理不要
            if (!model.Target.IsOnline)
            {
                // Prepare送出済みをリセットする
                wasSendPrepare = false;
                // Going offline clears wasSendPrepare, so Prepare is sent again once the target is
                // back online.
                return;
            }

            if (model.Target.IsOnline && !wasSendPrepare)
            {
                // A false result from Prepare keeps the flag clear, so the next tick retries.
                wasSendPrepare = model.Prepare();
            }
        }

        /// <summary>
        /// 振動抑制の設定値
        /// </summary>
        private short UseOscillationRestraintLevelValue()
        {
            // Easy-tuning values apply only when easy tuning is on and a preset other than None is
            // selected; otherwise the Pref value is returned.
            if (!IsValidEasyTuning)
            {
                // 無効なとき
                return Pref.OscillationRestraintLevel;
            }
            return autoOscillationRestraintLevelValue;
        }

        /// <summary>
        /// 目標整定時間の設定値
        /// </summary>
        private short UseTargetSettingTimeValue()
        {
            // Same choice as the oscillation helper, applied to the target settling time written
            // to parameter 0x3D and used by the settling-time checks.
            if (!IsValidEasyTuning)
            {
                // 無効なとき
                return Pref.TargetSettingTime;
            }
            return autoTargetSettingTimeValue;
        }

        /// <summary>
        /// 整定時間カウント条件の設定値
        /// </summary>
        private A7TuningPreference.SettingTimeCountConditionType UseSettingTimeCountCondition()
        {
            // Same choice as the oscillation helper, applied to the count condition that selects
            // between the Started and Finished settling-time checks.
            if (!IsValidEasyTuning)
            {
                // 無効なとき
                return Pref.SettingTimeCountCondition;
            }
            return autoSettingTimeCountCondition;
        }
        #endregion
    }
}
