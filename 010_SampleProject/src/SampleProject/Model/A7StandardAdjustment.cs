/*
 * Holds the inputs for an A7 standard adjustment run as bindable properties, plus a list of result
 * records. Each writable property stores its value in the backing field and then calls the base
 * class's OnPropertyChanged with a lambda naming itself. The paired Min/Max getters return fixed
 * constants, and the setters do not check values against them. The two command-input getters that
 * have no setter always report WELVAREX7. Defaults come from the field initializers and the
 * parameterless constructor. The copy constructor rebuilds the settings from an existing instance
 * but starts with an empty Datas list.
 */
using System.Collections.Generic;
using SolveRex.ViewModel;
using SampleProject.Properties;

namespace SampleProject.Model
{
    /// <summary>
    /// Derives from ViewModelBase for the OnPropertyChanged helper used by every notifying setter.
    /// AdjustmentLevel and Datas are plain auto-properties and raise no notification.
    /// </summary>
    public class A7StandardAdjustment : ViewModelBase
    {
        //目標整定時間
        int targetStabilizationTime = 10;
        /// <summary>
        /// Starts at 10, and the parameterless constructor sets it to 10 again.
        /// TargetStabilizationTimeMin and TargetStabilizationTimeMax report a range of 1 to 5000.
        /// </summary>
        public int TargetStabilizationTime
        {
            get { return targetStabilizationTime; }
            set
            {
                targetStabilizationTime = value;
                // The field is written before the notification, so a listener that reads the
                // property sees the new value. Every setter in this class follows this order.
                this.OnPropertyChanged(() => TargetStabilizationTime);
            }
        }

        public int TargetStabilizationTimeMin
        {
            get
            {
                return 1;
            }
        }

        public int TargetStabilizationTimeMax
        {
            get
            {
                return 5000;
            }
        }

        //調整レベル
        public AdjustmentLevels AdjustmentLevel { get; set; }

        /// <summary>
        /// Low is 0, so an AdjustmentLevel that is never assigned reads as Low. Mid and High follow
        /// as 1 and 2.
        /// </summary>
        public enum AdjustmentLevels
        {
            /// <summary>
            /// 低
            /// </summary>
            Low = 0,

            /// <summary>
            /// 中
            /// </summary>
            Mid,

            /// <summary>
            /// 高
            /// </summary>
            High
        }

        //用途
        public List<string> Purposes { get; } = new List<string>() { Resources.Positioning, Resources.ProcessingMachine };

        /// <summary>
        /// Null until the parameterless constructor sets it to the first entry of Purposes, or the
        /// copy constructor copies the backup's value. Nothing ties the stored string to the list's
        /// entries.
        /// </summary>
        string purpose;
        public string Purpose
        {
            get { return purpose; }
            set
            {
                purpose = value;
                this.OnPropertyChanged(() => Purpose);
            }
        }

        //位置決め精度
        int positioningAccuracy;
        /// <summary>
        /// The field's default is 0, but the parameterless constructor sets this to
        /// PositioningAccuracyMin, so a new instance reads 10. An instance built from a backup gets
        /// the backup's value instead.
        /// </summary>
        public int PositioningAccuracy
        {
            get { return positioningAccuracy; }
            set
            {
                positioningAccuracy = value;
                this.OnPropertyChanged(() => PositioningAccuracy);
            }
        }
        public int PositioningAccuracyMin
        {
            get { return 10; }
        }
        /// <summary>
        /// Upper bound 5000, the same as TargetStabilizationTimeMax. Like the other bounds, it is
        /// only reported and never applied by the setter.
        /// </summary>
        public int PositioningAccuracyMax
        {
            get { return 5000; }
        }

        //ロード調整実施フラグ
        bool isExecLoadAdjustment;
        /// <summary>
        /// The backing field has no initializer, so this flag starts false. Every other IsExec flag
        /// in the class starts true.
        /// </summary>
        public bool IsExecLoadAdjustment
        {
            get { return isExecLoadAdjustment; }
            set
            {
                isExecLoadAdjustment = value;
                this.OnPropertyChanged(() => IsExecLoadAdjustment);
            }
        }

        //FBゲイン調整フラグ
        bool isExecFBGain = true;
        public bool IsExecFBGain
        {
            get { return isExecFBGain; }
            set
            {
                isExecFBGain = value;
                this.OnPropertyChanged(() => IsExecFBGain);
            }
        }

        //FFゲイン調整フラグ
        bool isExecFFGain = true;
        public bool IsExecFFGain
        {
            get { return isExecFFGain; }
            set
            {
                isExecFFGain = value;
                this.OnPropertyChanged(() => IsExecFFGain);
            }
        }

        //慣性比調整フラグ
        bool isExecInertiaRatio = true;
        public bool IsExecInertiaRatio
        {
            get
            {
                return isExecInertiaRatio;
            }
            set
            {
                isExecInertiaRatio = value;
                this.OnPropertyChanged(() => IsExecInertiaRatio);
            }
        }

        //トルク条件調査フラグ
        bool isExecTorque = true;
        public bool IsExecTorque
        {
            get { return isExecTorque; }
            set
            {
                isExecTorque = value;
                this.OnPropertyChanged(() => IsExecTorque);
            }
        }

        //負荷変動条件調査フラグ
        bool isExecLoadVariation = true;
        public bool IsExecLoadVariation
        {
            get { return isExecLoadVariation; }
            set
            {
                isExecLoadVariation = value;
                this.OnPropertyChanged(() => IsExecLoadVariation);
            }
        }

        //粘性摩擦条件調査フラグ
        bool isExecViscousFriction = true;
        public bool IsExecViscousFriction
        {
            get { return isExecViscousFriction; }
            set
            {
                isExecViscousFriction = value;
                this.OnPropertyChanged(() => IsExecViscousFriction);
            }
        }

        //FBゲイン調整に入力するFBゲイン値
        int fBGain = 11;
        /// <summary>
        /// Defaults to 11, inside the 1 to 31 range reported by FBGainMin and FBGainMax.
        /// </summary>
        public int FBGain
        {
            get { return fBGain; }
            set
            {
                fBGain = value;
                this.OnPropertyChanged(() => FBGain);
            }
        }
        public int FBGainMin
        {
            get { return 1; }
        }
        public int FBGainMax
        {
            get { return 31; }
        }

        //FBゲイン調整時ゲイン変更指令入力源(WELVAREX7)
        public CommandInputs FBGainCommandInputs
        {
            // Fixed source with no setter, so FB gain adjustment always takes its command input
            // from WELVAREX7 regardless of FFGainCommandInputs.
            get { return CommandInputs.WELVAREX7; }
        }

        //FFゲイン調整時ゲイン変更指令入力源
        /// <summary>
        /// FFゲイン調整時ゲイン変更指令入力源
        /// </summary>
        public CommandInputs FFGainCommandInputs
        {
            get { return fFGainCommandInputs; }
            set
            {
                fFGainCommandInputs = value;
                this.OnPropertyChanged(() => FFGainCommandInputs);
            }
        }
        /// <summary>
        /// Left at its default, which is WELVAREX7 because that member is 0.
        /// </summary>
        CommandInputs fFGainCommandInputs;

        //指令応答時間
        int targetCommandResponseTime = 10;
        /// <summary>
        /// Defaults to 10, within the 1 to 100 range reported by the Min/Max getters below.
        /// </summary>
        public int TargetCommandResponseTime
        {
            get { return targetCommandResponseTime; }
            set
            {
                targetCommandResponseTime = value;
                this.OnPropertyChanged(() => TargetCommandResponseTime);
            }
        }
        public int TargetCommandResponseTimeMax
        {
            get { return 100; }
        }
        public int TargetCommandResponseTimeMin
        {
            get { return 1; }
        }

        //指令移動方向運転時ゲイン変更指令入力源
        CommandInputs moveBackOperationCommandInputs;
        /// <summary>
        /// The backing field has no initializer, so this starts at WELVAREX7 (value 0) until it is
        /// set.
        /// </summary>
        public CommandInputs MoveBackOperationCommandInputs
        {
            get { return moveBackOperationCommandInputs; }
            set
            {
                moveBackOperationCommandInputs = value;
                this.OnPropertyChanged(() => MoveBackOperationCommandInputs);
            }
        }

        //オーバーシュート許可
        bool isAllowOverShoot = true;
        public bool IsAllowOverShoot
        {
            get
            {
                return isAllowOverShoot;
            }
            set
            {
                isAllowOverShoot = value;
                this.OnPropertyChanged(() => IsAllowOverShoot);
            }
        }

        //微振動レベル
        int allowableVibrationLevel = 10;
        /// <summary>
        /// Defaults to 10. AllowableVibrationLevelMin and AllowableVibrationLevelMax report a range
        /// of 1 to 100.
        /// </summary>
        public int AllowableVibrationLevel
        {
            get
            {
                return allowableVibrationLevel;
            }
            set
            {
                allowableVibrationLevel = value;
                this.OnPropertyChanged(() => AllowableVibrationLevel);
            }
        }
        public int AllowableVibrationLevelMax
        {
            get { return 100; }
        }
        public int AllowableVibrationLevelMin
        {
            get { return 1; }
        }

        //制振制御調査フラグ
        bool isExecDampingControl = true;
        public bool IsExecDampingControl
        {
            get
            {
                return isExecDampingControl;
            }
            set
            {
                isExecDampingControl = value;
                this.OnPropertyChanged(() => IsExecDampingControl);
            }
        }

        //ロード調整時指令入力源
        /// <summary>
        /// ロード調整時指令入力源(WELVAREX7)
        /// </summary>
        public CommandInputs LoadAdjustmentCommandInputs
        {
            // Getter only, so load adjustment always reports WELVAREX7 as its source, whatever
            // FFGainCommandInputs or MoveBackOperationCommandInputs hold.
            get { return CommandInputs.WELVAREX7; }
        }

        /// <summary>
        /// ゲイン変更のための指令入力源
        /// </summary>
        public enum CommandInputs
        {
            /// <summary>
            /// Welvarex7
            /// </summary>
            WELVAREX7 = 0,

            /// <summary>
            ///　コントローラ
            /// </summary>
            Controller
        }

        //目標速度(r/min)
        int targetSpeed = 500;
        /// <summary>
        /// Defaults to 500 and, unlike the tuning values above, has no Min/Max getters.
        /// </summary>
        public int TargetSpeed
        {
            get { return targetSpeed; }
            set
            {
                targetSpeed = value;
                this.OnPropertyChanged(() => TargetSpeed);
            }
        }

        //目標加減速時間(ms)
        int targetAccelerationTime = 100;
        public int TargetAccelerationTime
        {
            get { return targetAccelerationTime; }
            set
            {
                targetAccelerationTime = value;
                this.OnPropertyChanged(() => TargetAccelerationTime);
            }
        }

        //移動量
        int targetMovement = 83886080;
        /// <summary>
        /// Has no range getters, and neither do TargetSpeed, TargetAccelerationTime or
        /// TargetWaitTime, so any int is accepted.
        /// </summary>
        public int TargetMovement
        {
            get { return targetMovement; }
            set
            {
                targetMovement = value;
                this.OnPropertyChanged(() => TargetMovement);
            }
        }

        //目標静止時間
        int targetWaitTime = 1000;
        public int TargetWaitTime
        {
            get
            {
                return targetWaitTime;
            }
            set
            {
                targetWaitTime = value;
                this.OnPropertyChanged(() => TargetWaitTime);
            }
        }

        /// <summary>
        /// Result records, one A7StandardAdjustmentData per entry. The setter can replace the whole
        /// list without a change notification, and the copy constructor does not carry entries
        /// over.
        /// </summary>
        public List<A7StandardAdjustmentData> Datas { get; set; } = new List<A7StandardAdjustmentData>();

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public A7StandardAdjustment()
        {
            //初期値
            Purpose = Purposes[0];
            // Uses the Min getter, so the starting accuracy is 10.
            PositioningAccuracy = PositioningAccuracyMin;
            // Assigns the same 10 the field initializer already gives, which raises a change
            // notification for it.
            TargetStabilizationTime = 10;
        }

        /// <summary>
        /// The parameterless constructor does not run here, so the field initializers give the
        /// starting values and each assignment below overwrites them through the notifying setters.
        /// Datas stays a new empty list and Purposes is rebuilt from Resources, so only the
        /// settings come from backup. A null backup throws NullReferenceException on the first
        /// read.
        /// </summary>
        public A7StandardAdjustment(A7StandardAdjustment backup)
        {
            // AdjustmentLevel is an auto-property, so it is copied without a notification. Every
            // later line raises one.
            AdjustmentLevel = backup.AdjustmentLevel;
            AllowableVibrationLevel = backup.AllowableVibrationLevel;
            FBGain = backup.FBGain;
            FFGainCommandInputs = backup.FFGainCommandInputs;
            IsAllowOverShoot = backup.IsAllowOverShoot;
            IsExecDampingControl = backup.IsExecDampingControl;
            IsExecFBGain = backup.IsExecFBGain;
            IsExecFFGain = backup.IsExecFFGain;
            IsExecInertiaRatio = backup.IsExecInertiaRatio;
            IsExecLoadAdjustment = backup.IsExecLoadAdjustment;
            IsExecLoadVariation = backup.IsExecLoadVariation;
            IsExecTorque = backup.IsExecTorque;
            IsExecViscousFriction = backup.IsExecViscousFriction;
            MoveBackOperationCommandInputs = backup.MoveBackOperationCommandInputs;
            PositioningAccuracy = backup.PositioningAccuracy;
            // Copied as is, so a backup holding a value that is not in Purposes passes it on.
            Purpose = backup.Purpose;
            TargetAccelerationTime = backup.TargetAccelerationTime;
            TargetCommandResponseTime = backup.TargetCommandResponseTime;
            TargetMovement = backup.TargetMovement;
            TargetSpeed = backup.TargetSpeed;
            TargetStabilizationTime = backup.TargetStabilizationTime;
            TargetWaitTime = backup.TargetWaitTime;
        }
    }
}
