/*
 * Backs a trial-run page that sets a servo motor's protection limits (over-speed level, overload
 * level, working range, position-deviation excess and drive prohibit), its jog speed and speed
 * time constant, and servo on or off, and it jogs the motor in either direction or starts a
 * position reset. Each limit is found by an (assortment, number) pair from GetAssortmentNo and
 * read from the motor's DisplayParameters. Assigning TargetDevice wires handlers on the device and
 * its parent amplifier. Shown hooks 500 ms and 100 ms polling ticks that re-raise bound
 * properties, and Closing removes them. Before a jog or position reset, PreJogStart writes changed
 * limits to the amplifier's RAM; in automatic mode the over-speed level written is twice the jog
 * speed, and JogEnd writes the displayed level back when motion ends. The servo-on path can clear
 * alarms first, pumping the dispatcher while it waits, and asks for confirmation before switching.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Drivers.PANATERM7;
using SampleProject.Model;
using SampleProject.Model.Device;
using SampleProject.Model.ElectronicGear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.TrialRun;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.UserControls;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Utility;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;

namespace SampleProject.ViewModel.TrialRun
{
    /// <summary>
    /// 制限設定ページのViewModelクラス
    /// </summary>
    public class LimitSettingPageVm : PageVmBase
    {
        /// <summary>
        /// Ram書込み時のwaitタイム
        /// </summary>
        const int WaitClearTime = 2000;

        /// <summary>
        /// パラメータ書込み・リブート処理時のwaitタイム
        /// </summary>
        const int WaitReadWriteTime = 3000;

        #region バインディングプロパティ
        /// <summary>
        /// Backing field for GridColWidthLeft; it starts as Auto, so the left column sizes to its
        /// content until the view assigns another width through the property.
        /// </summary>
        private GridLength gridColWidthLeft = GridLength.Auto;
        #endregion

        #region メンバー変数
        /// <summary>
        /// 対象のモータ
        /// </summary>
        private Motor targetDevice;

        /// <summary>
        /// オンライン状態が変わったかを判断するフラグ
        /// </summary>
        private bool isPrevOnline;
        /// <summary>
        /// USB-BP state last seen by CheckOnline. Each 500 ms tick compares against it, so the
        /// IsUsbBP notification fires only on a transition; the TargetDevice setter seeds it so the
        /// first tick after assignment reports no change.
        /// </summary>
        private bool isPrevUsbBP;
        /// <summary>
        /// Alarm state of the parent amplifier, captured when TargetDevice is assigned and reset to
        /// false when the device is cleared.
        /// </summary>
        private bool isExistPrevAlarm;
        /// <summary>
        /// Set after this page issues a jog command; ExecuteMotorStopCommand ignores stop requests
        /// while it is false and clears it after handling one.
        /// </summary>
        private bool isStartRotateMotor = false;

        /// <summary>
        /// アラームを解除しているかどうか
        /// </summary>
        private int clearAlarmProcessResult = -1;

        /// <summary>
        /// 駆動禁止の値
        /// </summary>
        private int driveProhibitValue;
        /// <summary>
        /// While false, the parameter read and write completion handlers and ServoOffEvent return
        /// at once, so no property refresh or dialogs happen; it is changed through
        /// IsEnableRegistEvent.
        /// </summary>
        bool isEnableRegistEvent = true;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public LimitSettingPageVm(bool isUsedAutoTuning = false, bool isUsedAITuning = false, bool isUsedAITuningRun = false)
        {
            // Each command calls one private Execute method. ShowAlarmAndWarningDialogCommand is
            // not created here; the owner must assign it, otherwise the null-conditional call in
            // ServoOffEvent skips the alarm dialog.
            this.MotorCcwRotateCommand = new DelegateCommand(this.ExecuteMotorCcwRotateCommand);
            this.MotorCwRotateCommand = new DelegateCommand(this.ExecuteMotorCwRotateCommand);
            this.MotorStopCommand = new DelegateCommand(this.ExecuteMotorStopCommand);
            this.PositionResetCommand = new DelegateCommand(this.ExecutePositionResetCommand);
            // IsUsedAutoTuning decides whether moving-range RAM writes happen on servo off and
            // whether Closing writes the over-speed level back; IsUsedAITuning makes Shown attach
            // the AI moving-range handler and clamp the current range once.
            this.IsUsedAutoTuning = isUsedAutoTuning;
            this.IsUsedAITuning = isUsedAITuning;
            this.IsUsedAITuningRun = isUsedAITuningRun;
        }
        #endregion

        #region プロパティ
        /// <summary>
        /// 対象のデバイス
        /// </summary>
        public Motor TargetDevice
        {
            get => this.targetDevice;
            set
            {
                // 以前のデバイスが存在している場合はイベントの登録を解除
                if (this.targetDevice != null)
                {
                    this.targetDevice.ServoOffEvent -= this.ServoOffEvent;
                    this.targetDevice.ServoStateChangeEvent -= this.ServoStateChangeEvent;
                    this.targetDevice.StopRotatedHandler -= this.JogEnd;
                    this.targetDevice.PositionResetEndEvent -= this.PositionResetEndEvent;
                    this.targetDevice.WriteParamCompleted -= this.TargetDevice_WriteParamCompleted;
                    this.targetDevice.ReadParamCompleted -= this.TargetDevice_ReadParamCompleted;
                    this.targetDevice.UpdateLimitSpeedEventHandler -= this.TargetDevice_LimitSpeedUpdated;

                    // GetServoAmp and OverSpeedLevel both resolve through the targetDevice field,
                    // which still holds the old device here, so they find the old amplifier and
                    // the old parameter object whose handlers must be detached.
                    var oldAmp = this.GetServoAmp();
                    if (oldAmp != null)
                    {
                        oldAmp.WriteParamCompleted -= this.TargetDevice_WriteParamCompleted;
                        oldAmp.UpdateLinearMotorAmpTypeEventHandler -= this.UpdateLinearMotorAmpTypeEvent;
                    }

                    if (this.OverSpeedLevel != null)
                    {
                        this.OverSpeedLevel.ParameterValueChangeEventHandler -= this.OverSpeedLevelChanged;
                    }
                }

                // From this point every lookup that goes through TargetDevice, such as GetParent,
                // the display parameters and OverSpeedLevel, refers to the new device.
                this.targetDevice = value;
                if (this.targetDevice != null)
                {
                    // ConvertUnit reads the new device's LinearAmpType, so it must run after the
                    // field is replaced; it sets r/min or mm/s.
                    this.ConvertUnit();

                    // オンライン状態の取得
                    this.isPrevOnline = this.targetDevice.IsOnline;
                    // Seeding these from the new device keeps CheckOnline's first comparison from
                    // reporting a change that did not happen.
                    this.isPrevUsbBP = PanatermManager.Instance.GetParent(this.TargetDevice)?.IsUsbBP ?? false;
                    this.isExistPrevAlarm = PanatermManager.Instance.GetParent(this.TargetDevice)?.HasAlarm() ?? false;

                    // Each subscription removes the handler before adding it, so assigning the
                    // same device again, or Shown adding handlers later, does not stack a second
                    // copy that would run each refresh twice.
                    this.targetDevice.PositionResetEndEvent -= this.PositionResetEndEvent;
                    this.targetDevice.PositionResetEndEvent += this.PositionResetEndEvent;

                    this.targetDevice.WriteParamCompleted -= this.TargetDevice_WriteParamCompleted;
                    this.targetDevice.WriteParamCompleted += this.TargetDevice_WriteParamCompleted;

                    this.targetDevice.ReadParamCompleted -= this.TargetDevice_ReadParamCompleted;
                    this.targetDevice.ReadParamCompleted += this.TargetDevice_ReadParamCompleted;

                    this.targetDevice.UpdateLimitSpeedEventHandler -= this.TargetDevice_LimitSpeedUpdated;
                    this.targetDevice.UpdateLimitSpeedEventHandler += this.TargetDevice_LimitSpeedUpdated;

                    // The amplifier is the EditDevices entry whose Childs contains the motor, the
                    // same lookup GetServoAmp uses. Its write completion goes to the same handler
                    // as the device's, so writes made through either object refresh the page.
                    var amp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x != null && x.Childs.Contains(this.targetDevice));
                    if (amp != null)
                    {
                        amp.WriteParamCompleted -= this.TargetDevice_WriteParamCompleted;
                        amp.WriteParamCompleted += this.TargetDevice_WriteParamCompleted;
                        amp.UpdateLinearMotorAmpTypeEventHandler -= this.UpdateLinearMotorAmpTypeEvent;
                        amp.UpdateLinearMotorAmpTypeEventHandler += this.UpdateLinearMotorAmpTypeEvent;
                    }

                    this.targetDevice.ServoOffEvent -= this.ServoOffEvent;
                    this.targetDevice.ServoOffEvent += this.ServoOffEvent;

                    this.targetDevice.ServoStateChangeEvent -= this.ServoStateChangeEvent;
                    this.targetDevice.ServoStateChangeEvent += this.ServoStateChangeEvent;

                    this.targetDevice.StopRotatedHandler -= this.JogEnd;
                    this.targetDevice.StopRotatedHandler += this.JogEnd;

                    // OverSpeedLevel now resolves against the new device's display parameters, so
                    // the value-change handler attaches to the new parameter object.
                    if (this.OverSpeedLevel != null)
                    {
                        this.OverSpeedLevel.ParameterValueChangeEventHandler -= this.OverSpeedLevelChanged;
                        this.OverSpeedLevel.ParameterValueChangeEventHandler += this.OverSpeedLevelChanged;
                    }

                    // JogSpeedMax is raised again here because its ceiling depends on the new
                    // device's motor type and its own JogSpeedMax.
                    this.targetDevice.IsTrialRunMode = true;
                    this.OnPropertyChanged(() => this.JogSpeedMax);

                    // Clamps a jog speed carried over from the device: with LimitJogSpeed 800 and
                    // a ceiling of 500, JogSpeed becomes 500. It goes through the setter, so the
                    // warning, the error messages and UpdateLimitJogSpeedEvent are all raised.
                    if (this.JogSpeed > this.JogSpeedMax)
                    {
                        this.JogSpeed = this.JogSpeedMax;
                    }
                }
                else
                {
                    // With no device, the remembered states fall back to false so the next device
                    // starts from a known baseline.
                    this.isPrevOnline = false;
                    this.isPrevUsbBP = false;
                    this.isExistPrevAlarm = false;
                }

                // Raises every bound property at once, because most getters read through
                // TargetDevice and would otherwise keep the old device's values.
                this.UpdateProperties();

                // Seeds DriveProhibitValue from display parameter (5,4) scaled by its decimal
                // places and truncated to int. The setter compares with that same current value,
                // so nothing is written here; it only stores the field and notifies. With no
                // device the value is 0, and the setter returns before notifying.
                this.GetAssortmentNo(ProtectionFunctionType.DriveProhibit, out int assortDrive, out int noDrive);
                this.DriveProhibitValue = (int)this.GetCurrentValue(assortDrive, noDrive);
            }
        }

        /// <summary>
        /// 画面に表示する名前
        /// </summary>
        public string DisplayName
        {
            get
            {
                // These three getters look up the amplifier on every read, so the UI sees a new
                // value only when a notification is raised: UpdateProperties raises DisplayName,
                // and ServoStateChangeEvent raises DisplayState and DisplayStateText.
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return string.Empty;
                }

                return amp.DisplayName;
            }
        }

        /// <summary>
        /// 画面に表示する状態
        /// </summary>
        public DisplayStates DisplayState
        {
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return DisplayStates.Non;
                }

                return amp.DisplayState;
            }
        }

        /// <summary>
        /// 画面に表示する文字列
        /// </summary>
        public string DisplayStateText
        {
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return string.Empty;
                }

                return amp.DisplayStateText;
            }
        }

        #region OverSpeedLevelプロパティ
        /// <summary>
        /// OverSpeedLeveプロパティを取得する
        /// </summary>
        public Parameter OverSpeedLevel
        {
            get
            {
                // The pair comes from the product's trial-parameter database, or falls back to
                // (5,13). The result is the DisplayParameters entry itself, or null when there is
                // no device or no entry matches.
                this.GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out int assortment, out int no);
                return this.GetPrameter(assortment, no);
            }
        }

        /// <summary>
        /// 自動設定の過速度レベル値
        /// </summary>
        public long AutoOverSpeedLevelValue => 2 * this.JogSpeed;
        #endregion


        #region OverloadLevelプロパティ
        /// <summary>
        /// OverloadLeveプロパティを取得する
        /// </summary>
        public Parameter OverloadLevel
        {
            get
            {
                // Uses the fixed pair (5,14); unlike OverSpeedLevel, the pair does not depend on
                // the amplifier's product.
                this.GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out int assortment, out int no);
                return this.GetPrameter(assortment, no);
            }
        }
        #endregion

        #region MotorWorkingRangeプロパティ
        /// <summary>
        /// MotorWorkingRangeプロパティを取得する
        /// </summary>
        public Parameter MotorWorkingRange
        {
            get
            {
                // Uses the fixed pair (0,14) from GetAssortmentNo; null when there is no device or
                // no display entry matches.
                this.GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out int assortment, out int no);
                return this.GetPrameter(assortment, no);
            }
        }
        #endregion

        #region PositionDeviationExcessプロパティ
        /// <summary>
        /// PositionDeviationExcessプロパティを取得する
        /// </summary>
        public Parameter PositionDeviationExcess
        {
            get
            {
                // Uses the fixed pair (5,12); PreJogStart writes this entry's value to RAM only
                // when it differs from the setting parameter.
                this.GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out int assortment, out int no);
                return this.GetPrameter(assortment, no);
            }
        }
        #endregion

        #region DriveProhibitプロパティ
        /// <summary>
        /// DriveProhibitプロパティを取得する
        /// </summary>
        public Parameter DriveProhibit
        {
            get
            {
                // Uses the fixed pair (5,4), the same pair that ClearProhibitDriveSetting
                // hard-codes.
                this.GetAssortmentNo(ProtectionFunctionType.DriveProhibit, out int assortment, out int no);
                return this.GetPrameter(assortment, no);
            }
        }
        #endregion

        /// <summary>
        /// モーターの速度単位プロパティ
        /// </summary>
        public string MotorSpeedUnit
        {
            get => this.motorSpeedUnit;
            set
            {
                this.motorSpeedUnit = value;
                this.OnPropertyChanged(() => this.MotorSpeedUnit);
            }
        }

        /// <summary>
        /// Stays empty until ConvertUnit runs, which happens when a non-null device is assigned or
        /// the amplifier reports a motor type change.
        /// </summary>
        private string motorSpeedUnit = string.Empty;


        /// <summary>
        /// DriveProhibitValuePプロパティを取得する
        /// </summary>
        public int DriveProhibitValue
        {
            get => this.driveProhibitValue;
            set
            {
                // The field is stored before the null check, so with no device the value is kept
                // but no change notification is raised.
                this.driveProhibitValue = value;

                if (this.TargetDevice == null)
                {
                    return;
                }

                this.GetAssortmentNo(ProtectionFunctionType.DriveProhibit, out int assortment, out int no);
                // Writes only when the value differs from the scaled display value and is not
                // negative; a negative value is kept in the field but never written. Because
                // isWriteToAmp is false, SetValue returns before its await and updates the display
                // entry synchronously. The write to the amplifier happens only while the device is
                // online, through ClearProhibitDriveSetting.
                if ((int)this.GetCurrentValue(assortment, no) != value && value >= 0)
                {
                    this.SetValue(assortment, no, value, false);
                    if (this.TargetDevice.IsOnline)
                    {
                        this.ClearProhibitDriveSetting(value);
                    }
                }

                this.OnPropertyChanged(() => this.DriveProhibitValue);
            }
        }

        /// <summary>
        /// JogSpeed最大値プロパティを取得する
        /// </summary>
        public int JogSpeedMax
        {
            // The ceiling is 500, except for a non-rotary motor whose own JogSpeedMax is below
            // 500. A linear or DD motor with JogSpeedMax 300 gives 300; a rotary motor with 300,
            // or a linear motor with 800, gives 500.
            get
            {
                if (this.TargetDevice != null)
                {
                    if (this.TargetDevice.LinearAmpType != Motor.MotorType.Rotary &&
                        this.TargetDevice.JogSpeedMax < 500)
                    {
                        return this.TargetDevice.JogSpeedMax;
                    }
                    else
                    {
                        return 500;
                    }
                }
                else
                {
                    return 500;
                }
            }
        }

        /// <summary>
        /// JogSpeedプロパティを取得/設定する
        /// </summary>
        public int JogSpeed
        {
            // The jog speed lives on the device as LimitJogSpeed, not in this view model, and
            // reads as 0 when no device is assigned.
            get => this.TargetDevice?.LimitJogSpeed ?? 0;
            set
            {
                if (this.TargetDevice == null)
                {
                    return;
                }

                // The equal-value return keeps a binding that writes back the same number from
                // setting off the notification chain and the external UpdateLimitJogSpeedEvent.
                if (this.TargetDevice.LimitJogSpeed == value)
                {
                    return;
                }

                this.TargetDevice.LimitJogSpeed = value;
                this.OnPropertyChanged(() => this.JogSpeed);

                // 速度最大値変更が通知された際に、自動設定かつ入力値が試験機能位置制限の過速度レベルを超えた場合は普段設定を変更
                this.OnPropertyChanged(() => this.IsWarningSpeedSetting);

                // The error-message flags compare LimitJogSpeed with JogSpeedLimit, so they must
                // be re-raised after every speed change.
                this.UpdateLimitErrorMessageProperties();

                // In automatic mode the displayed level follows the speed: a jog speed of 1500
                // makes AutoOverSpeedLevelValue 3000.
                if (this.IsAutoOverSpeedLevel)
                {
                    // 自動設定の場合はモータの過速度レベルに反映するため、値を更新
                    this.OnPropertyChanged(() => this.AutoOverSpeedLevelValue);
                }

                // The external callback receives this view model as its argument, after the device
                // value and all notifications are updated.
                if (this.UpdateLimitJogSpeedEvent != null)
                {
                    this.UpdateLimitJogSpeedEvent(this);
                }
            }
        }

        /// <summary>
        /// JogSpeedTimeプロパティを取得/設定する
        /// </summary>
        public int JogSpeedTime
        {
            // The time constant lives on the device as LimitSpeedTime and reads as 0 when no
            // device is assigned.
            get => this.TargetDevice?.LimitSpeedTime ?? 0;
            set
            {
                if (this.TargetDevice == null)
                {
                    return;
                }

                if (this.TargetDevice.LimitSpeedTime == value)
                {
                    return;
                }

                this.TargetDevice.LimitSpeedTime = value;
                this.OnPropertyChanged(() => this.JogSpeedTime);

                // IsViewIncreaseSpeedTimeForLimit compares LimitSpeedTime with JogSpeedTimeLimit,
                // so the message flags are refreshed before the external callback runs.
                this.UpdateLimitErrorMessageProperties();

                if (this.UpdateLimitSpeedTimeEvent != null)
                {
                    this.UpdateLimitSpeedTimeEvent(this);
                }
            }
        }

        /// <summary>
        /// Pages start in automatic mode, so until the user switches to manual, PreJogStart writes
        /// twice the jog speed as the over-speed level.
        /// </summary>
        private bool isAutoOverSpeedLevel = true;
        /// <summary>
        /// 手動・自動切り替えフラグ
        /// </summary>
        public bool IsAutoOverSpeedLevel
        {
            get => this.isAutoOverSpeedLevel;
            set
            {
                // Returning on an unchanged value avoids raising the three notifications on a
                // redundant binding write.
                if (this.isAutoOverSpeedLevel == value)
                {
                    return;
                }

                this.isAutoOverSpeedLevel = value;

                if (value)
                {
                    // OFFからONに変更されたら、モータのパラメータに2倍された値を反映するので、現在の入力値をもとに計算した値を表示
                    this.OnPropertyChanged(() => this.AutoOverSpeedLevelValue);
                }

                this.OnPropertyChanged(() => this.IsAutoOverSpeedLevel);
                this.OnPropertyChanged(() => this.IsWarningSpeedSetting);
            }
        }

        /// <summary>
        /// 普段の警報レベルをかけあわせた速度設定の注意メッセージを表示すべきかどうか
        /// </summary>
        public bool IsWarningSpeedSetting
        {
            // Example: in manual mode with an over-speed level of 3000, a jog speed of 3000 or
            // more returns true and 2999 returns false. In automatic mode, with a level of 0, or
            // with no parameter, it is always false.
            get
            {
                var parameter = this.OverSpeedLevel;
                if (parameter == null)
                {
                    return false;
                }

                // 手動かつ過速度設定の値を超えたら表示
                return !this.IsAutoOverSpeedLevel &&
                       parameter.Value != 0 &&
                       this.JogSpeed >= parameter.Value;
            }
        }

        /// <summary>
        /// 試験機能位置制限ページの左側のGridColWidth取得/設定
        /// </summary>
        public GridLength GridColWidthLeft
        {
            get => this.gridColWidthLeft;
            set
            {
                this.gridColWidthLeft = value;
                this.OnPropertyChanged(() => this.GridColWidthLeft);
            }
        }

        #region "サーボオンスイッチ"
        /// <summary>
        /// サーボオンスイッチプロパティ
        /// </summary>
        public bool IsServoOn
        {
            // Reads the device state directly, so the value is only as current as the last
            // notification; ServoStateChangeEvent and ServoOffEvent raise it when the device
            // reports a change.
            get
            {
                if (this.TargetDevice == null)
                {
                    return false;
                }

                return this.TargetDevice.IsServoOn;
            }
            // ServoSwitch is async void and yields at its first await, so the notification below
            // is raised before the switch has run. The bound value is raised again when the device
            // fires its servo events.
            set
            {
                if (this.TargetDevice == null)
                {
                    return;
                }

                this.ServoSwitch(value);
                this.OnPropertyChanged(() => this.IsServoOn);
            }
        }
        #endregion

        /// <summary>
        /// 制限速度以降設定可能かどうかのプロパティ
        /// </summary>
        public bool IsEnableSetting
        {
            // True only for an online device not behind USB-BP, in the Step, StepPause or Error
            // state. CheckRotating raises it every 100 ms, so state changes show within one tick.
            get
            {
                if (this.TargetDevice == null)
                {
                    return false;
                }

                if (!this.TargetDevice.IsOnline)
                {
                    return false;
                }

                if (this.IsUsbBP)
                {
                    return false;
                }

                if (this.TargetDevice.State == MotorStatus.Step ||
                    this.TargetDevice.State == MotorStatus.StepPause ||
                    this.TargetDevice.State == MotorStatus.Error)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// Usb-BPのステータスを返す
        /// </summary>
        public bool IsUsbBP
        {
            // The null check uses the field, then the parent lookup goes through the property;
            // both refer to the same device.
            get
            {
                if(this.targetDevice == null)
                {
                    return false;
                }
                return PanatermManager.Instance.GetParent(this.TargetDevice)?.IsUsbBP ?? false;
            }
        }

        /// <summary>
        /// CCW側に回転可能かどうか
        /// </summary>
        public bool IsEnableCwRotate
        {
            // Guards the minus side, the direction ExecuteMotorCwRotateCommand jogs. It is always
            // blocked at or below -1073741823. In Step, RoundTrip or PositionReset it is also
            // blocked while rotating or pausing, or within 24 of MovementMin. Example: with
            // MovementMin -10000, position -9980 is at or below -9976, so it returns false.
            get
            {
                if (this.TargetDevice == null)
                {
                    return false;
                }

                if (this.TargetDevice.CurrentPosition <= -1073741823)
                {
                    return false;
                }

                if (this.TargetDevice.State == MotorStatus.Step ||
                    this.TargetDevice.State == MotorStatus.RoundTrip ||
                    this.TargetDevice.State == MotorStatus.PositionReset)
                {
                    if (this.TargetDevice.IsRotate == true)
                    {
                        return false;
                    }

                    if (this.TargetDevice.IsPausing == true)
                    {
                        return false;
                    }

                    if (this.TargetDevice.CurrentPosition <= this.TargetDevice.MovementMin + 24)
                    {
                        return false;
                    }
                }

                return true;
            }
        }

        /// <summary>
        /// CW側に回転可能かどうか
        /// </summary>
        public bool IsEnableCcwRotate
        {
            // Mirrors IsEnableCwRotate on the plus side. With MovementMax 10000, the threshold is
            // 9976, so position 9980 returns false. In other states only the fixed bound of
            // 1073741823 applies.
            get
            {
                if (this.TargetDevice == null)
                {
                    return false;
                }

                if (this.TargetDevice.CurrentPosition >= 1073741823)
                {
                    return false;
                }

                if (this.TargetDevice.State == MotorStatus.Step ||
                    this.TargetDevice.State == MotorStatus.RoundTrip ||
                    this.TargetDevice.State == MotorStatus.PositionReset)
                {
                    if (this.TargetDevice.IsRotate == true)
                    {
                        return false;
                    }

                    if (this.TargetDevice.IsPausing == true)
                    {
                        return false;
                    }

                    if (this.TargetDevice.CurrentPosition >= this.TargetDevice.MovementMax - 24)
                    {
                        return false;
                    }
                }

                return true;
            }
        }

        /// <summary>
        /// イベント登録可能かどうか
        /// </summary>
        public bool IsEnableRegistEvent
        {
            get => this.isEnableRegistEvent;
            set
            {
                this.isEnableRegistEvent = value;
                this.OnPropertyChanged(() => this.IsEnableRegistEvent);
            }
        }

        /// <summary>
        /// 動作範囲を保持するかどうかのプロパティ
        /// </summary>
        public bool IsKeepMovementRange
        {
            // Passes straight through to the device and raises no change notification, so bindings
            // see a new value only when they write it themselves or another notification re-reads
            // it.
            get
            {
                return this.TargetDevice?.IsKeepMovementRange ?? false;
            }
            set
            {
                if (this.TargetDevice == null)
                {
                    return;
                }

                this.TargetDevice.IsKeepMovementRange = value;
            }
        }

        /// <summary>
        /// 速度が上限を超えた場合のメッセージプロパティ
        /// </summary>
        public string ReduceSpeedForLimit => string.Format(
            Resources.ReduceSpeedForLimit,
            this.JogSpeedLimit);

        /// <summary>
        /// 時定数が下限を下回った場合のメッセージプロパティ
        /// </summary>
        public string IncreaseSpeedTimeForLimit => string.Format(
            Resources.IncreaseSpeedTimeForLimit,
            this.JogSpeedTimeLimit);

        /// <summary>
        /// 電子ギアの速度上限値（生値 [pulse/s]）プロパティ
        /// </summary>
        public long JogSpeedLimit
        {
            // Computed by the amplifier's electronic gear setting from the device's
            // SettingParameters, its JogSpeedMin and this page's JogSpeedMax ceiling. GetServoAmp
            // returns null when there is no device, so TargetDevice is non-null whenever this call
            // is reached.
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return 0;
                }

                return amp.ElectronicGearSetting.GetJogSpeedLimit(
                    this.TargetDevice.SettingParameters,
                    this.TargetDevice.JogSpeedMin,
                    this.JogSpeedMax);
            }
        }

        /// <summary>
        /// 「速度上限値」表示可能かどうか
        /// </summary>
        public bool IsVisibleJogSpeedLimit
        {
            // Visible only when SeriesInfo reports 32 speed-calculation bits for the amplifier's
            // product and version; any other value hides the limit.
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return false;
                }

                var bit = SeriesInfo.Instance.GetSpeedCalcBits(amp.ProductNo, amp.VersionInfo);
                return bit == 32;
            }
        }

        /// <summary>
        /// 電子ギアの速度時定数下限値プロパティ
        /// </summary>
        public long JogSpeedTimeLimit
        {
            // The lower time-constant limit depends on the current JogSpeed as well as the
            // device's time range, so it can move whenever the speed changes.
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return 0;
                }

                return amp.ElectronicGearSetting.GetSpeedTimeLimit(
                    this.TargetDevice.SettingParameters,
                    this.TargetDevice.SpeedTimeMin,
                    this.TargetDevice.SpeedTimeMax,
                    this.JogSpeed);
            }
        }

        /// <summary>
        /// 「速度時定数下限値」表示可能かどうか
        /// </summary>
        public bool IsVisibleJogSpeedTimeLimit
        {
            // Uses the same 32-bit condition as IsVisibleJogSpeedLimit, so the two limits always
            // show or hide together.
            get
            {
                var amp = this.GetServoAmp();
                if (amp == null)
                {
                    return false;
                }

                var bit = SeriesInfo.Instance.GetSpeedCalcBits(amp.ProductNo, amp.VersionInfo);
                return bit == 32;
            }
        }

        /// <summary>
        /// 「速度目標値を上限値内に設定し直してください。」表示可能かどうか
        /// </summary>
        public bool IsViewReduceSpeedForLimit
        {
            // Shown when IsVisibleSpeedErrorMessage allows it and the speed is at or above the
            // limit; equality counts, so a speed of 2000 against a limit of 2000 shows the
            // message. The getter raises ReduceSpeedForLimit itself, so the formatted limit in the
            // text is refreshed each time the flag is read while the message is visible.
            get
            {
                if (!this.IsVisibleSpeedErrorMessage())
                {
                    return false;
                }

                var ret = this.TargetDevice.LimitJogSpeed >= this.JogSpeedLimit;
                if (ret)
                {
                    OnPropertyChanged(() => this.ReduceSpeedForLimit);
                }

                return ret;
            }
        }

        /// <summary>
        /// 「速度時定数目標値を上限値内に設定し直してください。」表示可能かどうか
        /// </summary>
        public bool IsViewIncreaseSpeedTimeForLimit
        {
            // Shown when the time constant is at or below the lower limit; a limit of 50 with a
            // time constant of 50 shows it. Like the speed message, it refreshes its own formatted
            // text while visible.
            get
            {
                if (!this.IsVisibleSpeedErrorMessage())
                {
                    return false;
                }

                var ret = this.TargetDevice.LimitSpeedTime <= this.JogSpeedTimeLimit;
                if (ret)
                {
                    OnPropertyChanged(() => this.IncreaseSpeedTimeForLimit);
                }

                return ret;
            }
        }

        /// <summary>
        /// 「電子ギアをより高い値に調整してください。」表示可能かどうか
        /// </summary>
        public bool IsViewElectoricGearHigher
        {
            // Compares by exact equality: it is true when the computed speed limit has fallen to
            // the device's JogSpeedMin or the time limit has risen to its SpeedTimeMax. Unlike the
            // other two messages, it is not gated by IsVisibleSpeedErrorMessage.
            get
            {
                if (this.TargetDevice == null)
                {
                    return false;
                }

                var isOverJogSpeedTargetValue = this.TargetDevice.JogSpeedMin == this.JogSpeedLimit;
                var isOverSpeedTimeTargetValue = this.TargetDevice.SpeedTimeMax == this.JogSpeedTimeLimit;

                return isOverJogSpeedTargetValue || isOverSpeedTimeTargetValue;
            }
        }

        /// <summary>
        /// 「0へ移動」文字列プロパティ
        /// </summary>
        public string Goto0 => FontIcon.BlackRightTriangle + Resources.GoTo0;

        #region コマンド
        /// <summary>
        /// 手動でCW側に回転させるためのコマンド
        /// </summary>
        public DelegateCommand MotorCwRotateCommand
        {
            get; private set;
        }

        /// <summary>
        /// 位置偏差リセットのコマンド
        /// </summary>
        public DelegateCommand PositionResetCommand
        {
            get; private set;
        }

        /// <summary>
        /// 手動でCCW側に回転させるためのコマンド
        /// </summary>
        public DelegateCommand MotorCcwRotateCommand
        {
            get; private set;
        }

        /// <summary>
        /// 回転を止めるためのコマンド
        /// </summary>
        public DelegateCommand MotorStopCommand
        {
            get; private set;
        }

        /// <summary>
        /// 警報・警告リストダイアログ表示コマンド
        /// 引数にAlarmableModelを渡してください
        /// </summary>
        public DelegateCommand ShowAlarmAndWarningDialogCommand
        {
            // Publicly settable so the owner can supply it; ServoOffEvent executes it on the UI
            // thread with the parent amplifier as the parameter.
            get; set;
        }
        #endregion
        #endregion

        /// <summary>
        /// 試験機能での動作条件決定ページから来たかどうか
        /// </summary>
        public bool IsUsedAutoTuning { get; set; }

        /// <summary>
        /// 試験機能でのAI動作条件決定から来たかどうか
        /// </summary>
        public bool IsUsedAITuning { get; private set; }

        /// <summary>
        /// 試験機能でのAI動作条件運転から来たかどうか
        /// </summary>
        public bool IsUsedAITuningRun { get; private set; }

        /// <summary>
        /// Optional callbacks run by the JogSpeed and JogSpeedTime setters after a real change,
        /// each with this view model as the argument.
        /// </summary>
        public Action<object> UpdateLimitJogSpeedEvent { get; set; }
        public Action<object> UpdateLimitSpeedTimeEvent { get; set; }
        #region メソッド
        #region PageVmBase

        /// <summary>
        /// このページを表示したときに呼ばれるメソッド
        /// </summary>
        public override void Shown()
        {
            // Removing before adding means repeated Shown calls keep one polling handler each:
            // CheckOnline every 500 ms and CheckRotating every 100 ms.
            PollingManager.Instance.Event_Every500ms -= this.CheckOnline;
            PollingManager.Instance.Event_Every500ms += this.CheckOnline;

            PollingManager.Instance.Event_Every100ms -= this.CheckRotating;
            PollingManager.Instance.Event_Every100ms += this.CheckRotating;

            if (this.TargetDevice != null)
            {
                // Closing detaches ServoOffEvent and OverSpeedLevelChanged, so Shown attaches them
                // again; without this a page shown a second time would miss servo-off notices and
                // warning refreshes.
                this.TargetDevice.ServoOffEvent -= this.ServoOffEvent;
                this.TargetDevice.ServoOffEvent += this.ServoOffEvent;

                if (this.IsUsedAutoTuning)
                {
                    // Only pages opened from auto tuning listen for moving-range changes, because
                    // those changes are written to the amplifier's RAM by MovingRangeChangeEvent.
                    this.TargetDevice.MovingRangeChangeEventHandler -= this.MovingRangeChangeEvent;
                    this.TargetDevice.MovingRangeChangeEventHandler += this.MovingRangeChangeEvent;
                }

                if (this.IsUsedAITuning)
                {
                    this.TargetDevice.AITuningMovingRangeChangeEventHandler -= this.AITuningMovingRangeChangeEvent;
                    this.TargetDevice.AITuningMovingRangeChangeEventHandler += this.AITuningMovingRangeChangeEvent;
                    // Runs the clamp once for each end against the current range. For example,
                    // MovementMax -500 with position -200 becomes 0, while MovementMin -500 is
                    // left unchanged because it is not above zero.
                    this.AITuningMovingRangeChangeEvent(true, this.TargetDevice.MovementMax, this.TargetDevice.MovementMin, this.TargetDevice.CurrentPosition);
                    this.AITuningMovingRangeChangeEvent(false, this.TargetDevice.MovementMax, this.TargetDevice.MovementMin, this.TargetDevice.CurrentPosition);
                }

                if (this.OverSpeedLevel != null)
                {
                    this.OverSpeedLevel.ParameterValueChangeEventHandler -= this.OverSpeedLevelChanged;
                    this.OverSpeedLevel.ParameterValueChangeEventHandler += this.OverSpeedLevelChanged;
                }

                // JogEnd is not detached in Closing; the remove-then-add still keeps a single copy
                // attached.
                this.TargetDevice.StopRotatedHandler -= this.JogEnd;
                this.TargetDevice.StopRotatedHandler += this.JogEnd;
            }

            // Refreshes every bound property so the page shows current device values as soon as it
            // appears.
            this.UpdateProperties();
        }

        /// <summary>
        /// 閉じるときに呼ばれるメソッド
        /// </summary>
        /// <param name="closeReason">クローズ理由</param>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // Stops both polling handlers first, so no tick refreshes a page that is closing.
            PollingManager.Instance.Event_Every500ms -= this.CheckOnline;
            PollingManager.Instance.Event_Every100ms -= this.CheckRotating;
            // Device handlers are detached only when TargetDevice is set.
            if (this.TargetDevice != null)
            {
                this.TargetDevice.ServoOffEvent -= this.ServoOffEvent;
            }

            if (this.IsUsedAutoTuning && this.TargetDevice != null)
            {
                this.TargetDevice.MovingRangeChangeEventHandler -= this.MovingRangeChangeEvent;
            }

            if (this.IsUsedAITuning && this.TargetDevice != null)
            {
                this.TargetDevice.AITuningMovingRangeChangeEventHandler -= this.AITuningMovingRangeChangeEvent;
            }

            if (this.OverSpeedLevel != null)
            {
                this.OverSpeedLevel.ParameterValueChangeEventHandler -= this.OverSpeedLevelChanged;
            }

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            
            // The checks short-circuit in order: not opened from auto tuning, an amplifier exists,
            // it is not in offline mode, and it is not externally servo-on. Only then is the
            // over-speed level written in manual form, meaning the displayed value instead of
            // twice the jog speed. If that write fails, the method returns before CloseAction
            // runs.
            if (!this.IsUsedAutoTuning &&
                amp != null &&
                !amp.IsOfflineMode &&
                !amp.GetExternalServoOnState() &&
                !this.WriteOverSpeedLevel(false))
            {
                return false;
            }

            // 外部から登録したアクションを呼び出す
            this.CloseAction?.Invoke();

            return false;
        }
        #endregion
        #endregion

        /// <summary>
        /// サーボオン・オフ切り替えのメソッド
        /// </summary>
        /// <param name="isServoOn">サーボON・OFF状態をあらわすフラグ</param>
        public bool ServoSwitchExcute(bool isServoOn)
        {
            // オフライン状態でサーボオンしようとした場合
            if (!this.TargetDevice.IsOnline && isServoOn)
            {
                // Switching on while offline is refused outright, but switching off while offline
                // continues and lets ServoOFF and the disconnect message handle it.
                return false;
            }

            // With no parent amplifier, the alarm step is skipped.
            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);

            // アラームがある場合
            if (amp != null && amp.HasAlarm())
            {
                // アラームのクリア処理を実行
                this.ClearAlarmProcess();

                // アラームのクリア処理の実行中は応答しないと、メッセージが表示されず
                // かつ処理が終わらないため、応答させるようにする
                while (this.clearAlarmProcessResult == -1)
                {
                    // ClearAlarmProcess is async void. It shows its question dialog synchronously,
                    // resets the result to -1 (or sets 2 when declined) and returns at its first
                    // await. The rest runs as continuations on this same UI thread, so the loop
                    // sleeps 50 ms and pumps the dispatcher with DoEvents until the result becomes
                    // 0 (cleared), 1 (failed) or 2 (declined). Without the pumping the
                    // continuation could never run and the loop would not end. Any result other
                    // than 0 aborts the switch.
                    System.Threading.Thread.Sleep(50);

                    // DoEvents相当の処理
                    this.DoEvents();
                }

                // アラームの解除に失敗した場合
                if (this.clearAlarmProcessResult != 0)
                {
                    // サーボオンの処理は中止
                    return false;
                }
            }

            // フォースONの場合
            if (this.TargetDevice.IsForceOutput == true && isServoOn)
            {
                // サーボオンエラーメッセージを出す
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Error,
                    Resources.MsgErrorServoOnForOutput,
                    owner: Application.Current.MainWindow);
                // A forced-output device cannot be switched on; switching off is not affected by
                // this check.
                return false;
            }

            // 速度指令フラグ（PR7.99のbit 0）が0の場合【ユーザからの要望】
            if (amp.CheckCanExecuteNetworkServoOn() == FftServoOnOffErrorType.NetworkTypeCheckError &&
                isServoOn)
            {
                // 速度指令フラグ（PR7.99のbit 0）を1に書き込めるか試行
                var c = MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Question,
                    Resources.MsgServoOnForIsNetworkAmp,                    
                    owner: Application.Current.MainWindow);
                // Only a Yes answer followed by a failed ChangeServoOnEnable aborts. Any other
                // answer continues to the normal servo-on confirmation without changing the flag.
                if (c == MessageBoxResult.Yes)
                {
                    // 速度指令フラグ(PR7.99のbit 0)のビットを1にできなかった場合
                    if (!amp.ChangeServoOnEnable())
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "Pr7.99のbit 0を1にできませんでした。");
                        MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.Error,
                            Resources.MsgErrorWriteAllowNetworkAccess,
                            owner: Application.Current.MainWindow);

                        return false;
                    }
                }
            }

            // The default of Yes lets servo off proceed without a question. Declining servo on
            // returns true, so ServoSwitch does not treat a refusal as a failure.
            var result = MessageBoxResult.Yes;
            if (isServoOn)
            {
                // モータ「XXX」の制御電源、主電源をオンしてもよろしいですか？
                result = MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Question,
                    string.Format(Resources.MsgWarningServoOnOffOperation, this.DisplayName),
                    owner: Application.Current.MainWindow);
            }

            if (result != MessageBoxResult.Yes)
            {
                return true;
            }

            // サーボオンするかどうか
            if (isServoOn)
            {
                // The error starts as Unconnected and ServoON may update it by reference. An error
                // value not matched by the chain below leaves messageText empty for the dialog.
                Motor.ServoOnError error = Motor.ServoOnError.Unconnected;
                var isSuccessServoOn = this.TargetDevice.ServoON(ref error);
                if (!isSuccessServoOn)
                {
                    string messageText = string.Empty;
                    if (error == Motor.ServoOnError.None)
                    {
                        messageText = Resources.MsgErrorServoOn;
                    }
                    else if (error == Motor.ServoOnError.Used)
                    {
                        messageText = Resources.MsgErrorServoOnUsed;
                    }
                    else if (error == Motor.ServoOnError.NotServoReady)
                    {
                        messageText = Resources.MsgErrorServoOnNotServoReady;
                    }
                    else if (error == Motor.ServoOnError.ExternalServoOn)
                    {
                        messageText = Resources.MsgErrorAlreadyServoOn;
                    }
                    else if (error == Motor.ServoOnError.RS485Error)
                    {
                        messageText = Resources.MsgErrorServoOnRs485Error;
                    }
                    else if (error == Motor.ServoOnError.CommandError)
                    {
                        messageText = Resources.MsgErrorServoOnCommandError;
                    }
                    else if (error == Motor.ServoOnError.ModeError)
                    {
                        messageText = Resources.MsgErrorServoOnModeError;
                    }

                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        messageText,
                        owner: Application.Current.MainWindow);

                    // サーボオン失敗なので終了
                    return false;
                }

                // 自動設定ならば余裕値を反映
                if (!this.WriteOverSpeedLevel(this.IsAutoOverSpeedLevel))
                {
                    // After a successful servo on, the over-speed level for the current mode is
                    // written. If that write fails, the generic servo-on error is shown and false
                    // is returned; ServoSwitch acts on failures only when switching off, so
                    // nothing more happens.
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgErrorServoOn,
                        owner: Application.Current.MainWindow);

                    // サーボオン失敗なので終了
                    return false;
                }
            }
            else
            {
                // 試験機能での動作条件決定から来た場合
                if (this.IsUsedAutoTuning)
                {
                    // Ram書込み
                    var ampTmp = PanatermManager.Instance.GetParent(this.TargetDevice);
                    // Before servo off on an auto-tuning page, RAM parameters 2/68 and 2/69
                    // receive the distances from the current position to MovementMax and
                    // MovementMin. With max 10000, min -10000 and position 2500, they get 7500 and
                    // -12500.
                    ampTmp.WriteParameterToRAM(2
                        , 68
                        , this.TargetDevice.MovementMax - this.TargetDevice.CurrentPosition
                        , true);
                    ampTmp.WriteParameterToRAM(2
                        , 69
                        , this.TargetDevice.MovementMin - this.TargetDevice.CurrentPosition
                        , true);

                    // 制御位置カウント値を読み込む
                    long ncount;
                    bool success;
                    // The count source depends on the amplifier: ReadControlPulseCount in absolute
                    // position mode, parameter 0x22/39 on EtherCAT amplifiers, and parameter 7/13
                    // otherwise. If the read fails, the failure is logged and 2/77 is not written.
                    if (ampTmp.IsAbsPositionMode())
                    {
                        // 絶対値モードの場合
                        success = ampTmp.ReadControlPulseCount(out ncount);
                    }
                    // EtherCAT対応アンプ
                    else if (SeriesInfo.Instance.IsEtherCATTypeServoAmp(ampTmp.ProductNo))
                    {
                        success = ampTmp.ReadParameter(0x22,
                            39,
                            out ncount);
                    }
                    else
                    {
                        success = ampTmp.ReadParameter(7,
                            13,
                            out ncount);
                    }

                    if (success)
                    {
                        ampTmp.WriteParameterToRAM(2,
                            77,
                            ncount,
                            true);
                    }
                    else
                    {
                        P7Log.Print(P7LogTypes.Abnormal, "ReadParameterでエラー");
                    }
                }


                // Online status is checked after the off command, so a link lost during the
                // command still shows the disconnect message; the method returns true either way.
                this.TargetDevice.ServoOFF();
                if (!this.TargetDevice.IsOnline)
                {
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgDisconnectedServoOff,
                        owner: Application.Current.MainWindow);
                }

                // 試験機能での動作条件決定から来た場合
                if (this.IsUsedAutoTuning)
                {
                    // Auto-tuning pages attach the moving-range handler again after servo off, so
                    // later range changes keep being written to RAM.
                    this.TargetDevice.MovingRangeChangeEventHandler -= this.MovingRangeChangeEvent;
                    this.TargetDevice.MovingRangeChangeEventHandler += this.MovingRangeChangeEvent;
                }
            }

            return true;
        }
        #region パラメータ取得メソッド
        /// <summary>
        /// 現在の値を取得する
        /// </summary>
        /// <param name="assrotment">アサインメント</param>
        /// <param name="no">パラメータ番号</param>
        /// <returns>現在の値</returns>
        private double GetCurrentValue(int assrotment, int no)
        {
            // アンプが無い場合は0を返す
            if (this.TargetDevice == null)
            {
                return 0;
            }

            // Uses the first DisplayParameters entry with the pair and divides its raw value by
            // 10^DecimalPlaces. Value 1234 with 2 decimal places gives 12.34; callers cast to int,
            // which truncates that to 12.
            var parminfo = this.TargetDevice.DisplayParameters.Where(x => x.Assrotment == assrotment && x.No == no).FirstOrDefault();
            if (parminfo == null)
            {
                // パラメータが見つからない場合は0を返す
                return 0;
            }
            return (double)parminfo.Value / Math.Pow(10, parminfo.DecimalPlaces);
        }

        /// <summary>
        /// 外部アンプを考慮し、ServoAmpのプロパティのように設定をする
        /// </summary>
        /// <param name="assrotment">アサインメント</param>
        /// <param name="no">パラメータ番号</param>
        /// <param name="value">値</param>
        /// <param name="isWriteToAmp">アンプに書き込むかどうか</param>
        private async void SetValue(int assrotment, int no, double value, bool isWriteToAmp = true)
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            var param = this.TargetDevice.DisplayParameters.Where(x => x.Assrotment == assrotment && x.No == no).FirstOrDefault();
            if (param == null)
            {
                return;
            }

            // The inverse of GetCurrentValue. The cast truncates toward zero, so 12.349 with 2
            // decimal places becomes 1234.
            var writeValue = (long)(value * Math.Pow(10, param.DecimalPlaces));
            // An unchanged raw value skips both the display update and the amplifier write.
            if (writeValue == param.Value)
            {
                return;
            }

            param.Value = writeValue;

            if (!isWriteToAmp)
            {
                return;
            }

            // Because the method is async void, the caller gets no result. A failed write is
            // reported only by the dialog that WriteParameter shows.
            await this.WriteParameter(param);
        }

        /// <summary>
        /// DisplayParametersから取得する
        /// </summary>
        /// <param name="assrotment"></param>
        /// <param name="no"></param>
        /// <returns></returns>
        private Parameter GetPrameter(int assrotment, int no, bool isFromDisplayParam = true)
        {
            // アンプが無い場合はnullを返す
            if (this.TargetDevice == null)
            {
                return null;
            }

            Parameter param;
            // Chooses DisplayParameters (the default, used by every property in this class) or
            // SettingParameters; null when no entry has the pair.
            if (isFromDisplayParam)
            {
                param = this.TargetDevice.DisplayParameters
                    .Where(x => x.Assrotment == assrotment && x.No == no)
                    .FirstOrDefault();
            }
            else
            {
                param = this.TargetDevice.SettingParameters
                    .Where(x => x.Assrotment == assrotment && x.No == no)
                    .FirstOrDefault();
            }

            if (param == null)
            {
                // パラメータが見つからない場合はnullを返す
                return null;
            }
            return param;
        }

        /// <summary>
        /// スプラッシュを表示するウィンドウのViewModelを取得する
        /// </summary>
        /// <returns>モーダルなダイアログがあれば最後のダイアログ、無ければメインウィンドウのViewModel</returns>
        private WindowVmBase GetWindowVm()
        {
            var tempWindowList = new List<DialogWindowVm>();
            // Collects the windows whose DataContext is a DialogWindowVm hosting a modal
            // DialogVmBase. If there are none and the main window's DataContext is a MainWindowVm,
            // that is used. Otherwise it returns the last modal dialog found, or null when there
            // is neither.
            Application.Current.Windows.OfType<Window>().ToList().ForEach(window =>
            {
                if (window?.DataContext is DialogWindowVm dialogWindowVm &&
                    dialogWindowVm.DialogPageVm is DialogVmBase dialogVm &&
                    !dialogVm.IsModeless)
                {
                    tempWindowList.Add(dialogWindowVm);
                }
            });

            if (tempWindowList.Count == 0 &&
                Application.Current.MainWindow.DataContext is MainWindowVm mainWindowVm)
            {
                return mainWindowVm;
            }

            return tempWindowList.LastOrDefault();
        }

        /// <summary>
        /// RAMにより確実に書き込むためのメソッド
        /// </summary>
        /// <param name="param"></param>
        /// <returns></returns>
        private async Task<bool> WriteParameter(Parameter param)
        {
            // Connection polling for this amplifier is suspended for the whole write and turned
            // back on after the splash closes, whatever the result.
            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            PanatermManager.Instance.ChangeConnectionPolling(amp, false);

            // RAMの書込み
            // async修飾子を付けて await でawaitできるようにしないとShowSplashよりも
            // CloseSplash処理が先に実行されてしまい正しく書き込めない
            bool ramWriteTask()
            {
                // Pads each successful write to at least WaitClearTime: a write taking 300 ms is
                // followed by a 1700 ms sleep. A failed write returns at once with no padding.
                var startTime = DateTime.Now;

                if (!amp.WriteParameterToRAM(param.Assrotment, param.No, param.Value, false))
                {
                    return false;
                }

                var elapsedTime = DateTime.Now - startTime;

                if (elapsedTime.TotalMilliseconds < WaitClearTime)
                {
                    System.Threading.Thread.Sleep(WaitClearTime - (int)elapsedTime.TotalMilliseconds);
                }
                return true;
            };
            // The splash is shown on the UI thread before the background write and closed after
            // the await, so it stays up for the full padded duration.
            GetWindowVm()?.ShowSplash(Resources.MsgParameterWriting);
            // Task.Run keeps the RAM write and its sleep off the UI thread, so the splash can
            // render while the write runs.
            var ret = await Task.Run(ramWriteTask);
            GetWindowVm()?.CloseSplash();
            PanatermManager.Instance.ChangeConnectionPolling(amp, true);
            // The error dialog appears only after polling has been restored.
            if (!ret)
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Error,
                    Resources.MsgErrorWriteRam,
                    owner: Application.Current.MainWindow);
            }

            return ret;
        }
        #endregion
        #region イベント登録メソッド
        /// <summary>
        /// パラメータの読込み完了イベント
        /// </summary>
        private void TargetDevice_ReadParamCompleted(object sender, ParameterArgs e)
        {
            // Shared by the device's ReadParamCompleted event; it is ignored while event handling
            // is disabled or when the event carries no parameter list.
            if (!this.isEnableRegistEvent)
            {
                return;
            }

            if (e.Parameters == null)
            {
                return;
            }

            // 手動・自動時の速度上限が読込まれたら表示を更新
            this.GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out int overSpeedLevelAssrotment, out int overSpeedLevelNo);
            // Each of the five protection parameters is checked against the received list, and
            // only the ones present raise their property, so unrelated reads cause no refresh.
            if (e.Parameters.Any(x => x.Assrotment == overSpeedLevelAssrotment && x.No == overSpeedLevelNo))
            {
                this.OnPropertyChanged(() => this.OverSpeedLevel);
            }

            // **************************************************

            // 過負荷レベル設定のRead完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out int overloadLevelAssrotment, out int overloadLevelNo);
            if (e.Parameters.Any(x => x.Assrotment == overloadLevelAssrotment && x.No == overloadLevelNo))
            {
                this.OnPropertyChanged(() => this.OverloadLevel);
            }

            // **************************************************

            // 動作範囲設定のRead完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out int motorWorkingRangeAssrotment, out int motorWorkingRangeNo);
            if (e.Parameters.Any(x => x.Assrotment == motorWorkingRangeAssrotment && x.No == motorWorkingRangeNo))
            {
                this.OnPropertyChanged(() => this.MotorWorkingRange);
            }

            // **************************************************

            // 位置偏差過大設定のRead完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out int positionDeviationExcessAssrotment, out int positionDeviationExcessNo);
            if (e.Parameters.Any(x => x.Assrotment == positionDeviationExcessAssrotment && x.No == positionDeviationExcessNo))
            {
                this.OnPropertyChanged(() => this.PositionDeviationExcess);
            }

            // **************************************************

            this.GetAssortmentNo(ProtectionFunctionType.DriveProhibit, out int driveProhibitAssrotment, out int driveProhibitNo);
            if (e.Parameters.Any(x => x.Assrotment == driveProhibitAssrotment && x.No == driveProhibitNo))
            {
                // Assigned to the field, not the property, so refreshing from the amplifier does
                // not call SetValue or ClearProhibitDriveSetting and write the same value straight
                // back. The raw Value is copied without decimal scaling.
                this.driveProhibitValue = (int)(e.Parameters.Where(x => x.Assrotment == driveProhibitAssrotment && x.No == driveProhibitNo)
                     .FirstOrDefault()
                     ?.Value ?? 0);
                this.OnPropertyChanged(() => this.DriveProhibitValue);
            }

            // Electronic-gear parameters change JogSpeedLimit and JogSpeedTimeLimit, so the same
            // list is checked for them as well.
            this.UpdateParameterForElectronicGear(e.Parameters);
        }

        /// <summary>
        /// パラメータの書込み完了イベント
        /// </summary>
        private void TargetDevice_WriteParamCompleted(object sender, ParameterArgs e)
        {
            // Attached both to the device and to its parent amplifier, so writes through either
            // object refresh the same properties; it follows the same gate and null rules as the
            // read handler.
            if (!this.isEnableRegistEvent)
            {
                return;
            }

            if (e.Parameters == null)
            {
                return;
            }

            // 手動・自動時の速度上限が書込まれたら表示を更新
            this.GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out int overSpeedLevelAssrotment, out int overSpeedLevelNo);
            if (e.Parameters.Any(x => x.Assrotment == overSpeedLevelAssrotment && x.No == overSpeedLevelNo))
            {
                this.OnPropertyChanged(() => this.OverSpeedLevel);
            }

            // **************************************************

            // 過負荷レベル設定のWrite完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out int overloadLevelAssrotment, out int overloadLevelNo);
            if (e.Parameters.Any(x => x.Assrotment == overloadLevelAssrotment && x.No == overloadLevelNo))
            {
                this.OnPropertyChanged(() => this.OverloadLevel);
            }

            // **************************************************

            // 動作範囲設定のWrite完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out int motorWorkingRangeAssrotment, out int motorWorkingRangeNo);
            if (e.Parameters.Any(x => x.Assrotment == motorWorkingRangeAssrotment && x.No == motorWorkingRangeNo))
            {
                this.OnPropertyChanged(() => this.MotorWorkingRange);
            }
            // **************************************************

            // 位置偏差過大設定のWrite完了イベントの設定
            this.GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out int positionDeviationExcessAssrotment, out int positionDeviationExcessNo);
            if (e.Parameters.Any(x => x.Assrotment == positionDeviationExcessAssrotment && x.No == positionDeviationExcessNo))
            {
                this.OnPropertyChanged(() => this.PositionDeviationExcess);
            }

            // **************************************************

            this.GetAssortmentNo(ProtectionFunctionType.DriveProhibit, out int driveProhibitAssrotment, out int driveProhibitNo);
            // As in the read handler, the drive-prohibit field is updated directly to avoid a
            // write loop through the property setter.
            if (e.Parameters.Any(x => x.Assrotment == driveProhibitAssrotment && x.No == driveProhibitNo))
            {
                this.driveProhibitValue = (int)(e.Parameters.Where(x => x.Assrotment == driveProhibitAssrotment && x.No == driveProhibitNo)
                     .FirstOrDefault()
                     ?.Value ?? 0);
                this.OnPropertyChanged(() => this.DriveProhibitValue);
            }

            this.UpdateParameterForElectronicGear(e.Parameters);
        }
        #endregion

        #region JogSpeedLimit更新時
        /// <summary>
        /// JogSpeedLimitの値が更新された際に、画面表値を同期させる
        /// </summary>
        private void TargetDevice_LimitSpeedUpdated()
        {
            // 速度・時定数フィールドの入力値範囲に反映させる
            this.OnPropertyChanged(() => this.JogSpeed);
            // Both values are re-read from the device, because the device itself changed them, and
            // the derived limits and message flags are refreshed afterwards.
            this.OnPropertyChanged(() => this.JogSpeedTime);
            this.UpdateLimitValueProperties();
        }
        #endregion

        #region Ram書込み処理
        /// <summary>
        /// 位置偏差リセットを実行
        /// </summary>
        private void ExecutePositionResetCommand()
        {
            // The steps run in order: alarm and range checks, the RAM writes of the limits, and
            // then the device's reset. A failure at any step stops the rest.
            if (this.TargetDevice == null)
            {
                return;
            }

            // 確認画面で「はい」以外を選択した場合は終了
            if (!this.CheckRotateCommandExecute())
            {
                // When an alarm is present, this call starts the alarm-clear dialog and returns
                // false, so the user has to press reset again after clearing.
                return;
            }

            // 制限設定のRAM書き込みを行う
            if (!this.PreJogStart())
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Error,
                    Resources.MsgErrorWriteRam,
                    owner: Application.Current.MainWindow);
                return;
            }

            // チェックが「はい」の場合、位置偏差リセット処理開始
            this.TargetDevice.PositionResetForLimitSetting();
        }

        /// <summary>
        /// 位置偏差リセット完了処理
        /// </summary>
        private void PositionResetEndEvent()
        {
            // とりあえずJogが終わったと同じように処理
            this.JogEnd(null, null);
        }

        /// <summary>
        /// 手動でCW側に回転させる
        /// </summary>
        private void ExecuteMotorCwRotateCommand()
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            // 制限設定のRAM書き込みを行う
            if (!this.PreJogStart())
            {
                // Unlike position reset, the jog commands skip CheckRotateCommandExecute and go
                // straight to the limit RAM writes.
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Error,
                    Resources.MsgErrorWriteRam,
                    owner: Application.Current.MainWindow);
                return;
            }

            // The Minus direction matches the lower-bound checks in IsEnableCwRotate. The flag is
            // set after the jog request so that a following stop command is accepted.
            this.TargetDevice.JogForLimitSetting(Types.Enums.MotorRotateDirection.Minus, false);
            this.isStartRotateMotor = true;
        }

        /// <summary>
        /// 手動でCCW側に回転させる
        /// </summary>
        private void ExecuteMotorCcwRotateCommand()
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            // 制限設定のRAM書き込みを行う
            if (!this.PreJogStart())
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Error,
                    Resources.MsgErrorWriteRam,
                    owner: Application.Current.MainWindow);
                return;
            }

            // The Plus direction matches the upper-bound checks in IsEnableCcwRotate.
            this.TargetDevice.JogForLimitSetting(Types.Enums.MotorRotateDirection.Plus, false);
            this.isStartRotateMotor = true;
        }

        /// <summary>
        /// 回転を止める
        /// </summary>
        private void ExecuteMotorStopCommand()
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            // A stop without a jog started from this page is ignored, so it cannot interrupt
            // motion this page did not start.
            if (!this.isStartRotateMotor)
            {
                return;
            }

            // In the Step state no stop is sent, but the flag is still cleared, so another stop
            // press does nothing until a new jog starts.
            if (this.TargetDevice.State != MotorStatus.Step)
            {
                TargetDevice.Stop();
            }
            this.isStartRotateMotor = false;
        }

        /// <summary>
        /// Returns true only when there is a device with no alarm. In Step or RoundTrip it also
        /// needs a non-zero Movement and MovementMax above MovementMin; with max 100 and min 100
        /// the range error is shown.
        /// </summary>
        private bool CheckRotateCommandExecute()
        {
            if (this.TargetDevice == null)
            {
                return false;
            }

            // Asking to clear the alarm always ends the current command; clearing does not resume
            // it.
            if (PanatermManager.Instance.GetParent(this.TargetDevice)?.HasAlarm() == true)
            {
                // 警報があった場合はクリアするか聞く
                this.ClearAlarmProcess();
                return false;
            }

            if (this.TargetDevice.State == MotorStatus.Step ||
                this.TargetDevice.State == MotorStatus.RoundTrip)
            {
                // 作業距離が0の場合はエラー
                if (this.TargetDevice.Movement == 0)
                {
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgErrorMovementSettingZero,
                        owner: Application.Current.MainWindow);
                    return false;
                }

                // 動作範囲の最大が最小以下なら終了
                if (this.TargetDevice.MovementMax <= this.TargetDevice.MovementMin)
                {
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgErrorMovementRangeSetting,
                        owner: Application.Current.MainWindow);
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Task.Run moves only the wait to a pool thread; Dispatcher.Invoke runs ServoSwitchExcute
        /// back on the UI thread, where its dialogs and DoEvents pumping can work. The IsServoOn
        /// setter has already returned by then.
        /// </summary>
        private async void ServoSwitch(bool isServoOn)
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            if (!await Task.Run(() => Application.Current.Dispatcher.Invoke(()=> this.ServoSwitchExcute(isServoOn))))
            {
                // A failed servo on gets no follow-up here; only a failed servo off triggers the
                // command to every amplifier.
                if (!isServoOn)
                {
                    // サーボオフ失敗時はアンプごとに強制的にOFFを送信
                    ServoController.ServoOffExecuteAll();
                }
            }
        }

        /// <summary>
        /// アラームクリアの処理
        /// </summary>
        private async void ClearAlarmProcess()
        {
            // Async void: the question dialog and the reset of clearAlarmProcessResult happen
            // synchronously, before the first await. ServoSwitchExcute relies on this when it
            // starts polling the result.
            if (this.TargetDevice == null)
            {
                return;
            }

            // 問続けるかどうかを聞くダイアログ処理
            var msgres = MessageDialog.ShowDialog(
                MessageDialog.MessageTypes.Question,
                Resources.MsgContactUserForClearingAlarm,
                owner: Application.Current.MainWindow);

            // The alarm numbers are captured before clearing, so the follow-up message after a
            // successful clear refers to the alarm that was present.
            var AlarmMain = PanatermManager.Instance.GetParent(this.TargetDevice)?.AlarmNoMain ?? 0;
            var AlarmSub  = PanatermManager.Instance.GetParent(this.TargetDevice)?.AlarmNoSub ?? 0;

            var canClear = false;
            bool clearResult = false;
            this.clearAlarmProcessResult = -1;

            if (msgres == MessageBoxResult.Yes)
            {
                clearResult = PanatermManager.Instance.GetParent(this.TargetDevice)
                        .ClearAlarm();

                if (clearResult)
                {
                    GetWindowVm()?.ShowSplash(Resources.MsgClearingAlarm);

                    // startTime and elapsedTime are taken back to back, so the sleep lasts close
                    // to the full WaitClearTime. Afterwards, the alarm counts as cleared only when
                    // HasAlarm returns true and leaves testAlarm false.
                    await Task.Run(() =>
                    {
                        var startTime = DateTime.Now;

                        var elapsedTime = DateTime.Now - startTime;

                        if (elapsedTime.TotalMilliseconds < WaitClearTime)
                        {
                            System.Threading.Thread.Sleep(WaitClearTime - (int)elapsedTime.TotalMilliseconds);
                        }

                        var testAlarm = false;
                        if (PanatermManager.Instance.GetParent(this.TargetDevice)?.HasAlarm(ref testAlarm) == true &&
                            !testAlarm)
                        {
                            canClear = true;
                        }
                    });

                    GetWindowVm()?.CloseSplash();
                }

                // The result codes read by ServoSwitchExcute are 0 for success, 1 when the clear
                // command or the check fails, and 2 when the user declines.
                if (canClear && clearResult)
                {
                    this.clearAlarmProcessResult = 0;
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgAlarmClearSuccess,
                        owner: Application.Current.MainWindow);
                    // Only main alarm 38 with sub number 1 adds the MsgDrivingProhibitedOperation
                    // message after the success dialog.
                    if (AlarmMain == 38 && AlarmSub == 1)
                    {
                        MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.Error,
                            Resources.MsgDrivingProhibitedOperation,
                            owner: Application.Current.MainWindow);
                    }
                }
                else
                {
                    this.clearAlarmProcessResult = 1;
                    MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgFailedClearAlarm,
                        owner: Application.Current.MainWindow);
                }
            }
            else
            {
                this.clearAlarmProcessResult = 2;
            }
        }

        /// <summary>
        /// 駆動禁止の設定を消す
        /// </summary>
        /// <param name="writeValue">書込む値</param>
        private async void ClearProhibitDriveSetting(int writeValue)
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            // Uses the same pair that GetAssortmentNo gives for DriveProhibit, but written as
            // fixed values.
            const int assortment = 5;
            const int no = 4;

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            // The display entry gets the raw value before the write starts, so the page shows the
            // new value while the splash is up.
            this.TargetDevice.DisplayParameters.Where(x => x.Assrotment == assortment && x.No == no)
                .FirstOrDefault()
                .Value = writeValue;

            var result = Types.Enums.ParameterWriteResult.Ok;
            bool isNeedReboot = false;
            bool isRebootSuccess = false;
            var rebootErrorType = RebootErrorType.Success;

            GetWindowVm()?.ShowSplash(Resources.MsgClearProhibitDriveSetting);
            // On a pool thread: the value is written to RAM and ROM. On Ok, either a manual reboot
            // is flagged when the device cannot apply it by Config reboot, or a Config reboot is
            // sent. The whole step is then padded to WaitReadWriteTime; 1200 ms of work is
            // followed by an 1800 ms sleep.
            await Task.Run(() =>
            {
                var startTime = DateTime.Now;
                result = amp.WriteParameterToRAMAndROMSingle(assortment
                                                                 , no
                                                                 , writeValue);
                if (result == Types.Enums.ParameterWriteResult.Ok)
                {
                    // Configリブート：有効なもの（RAM書き込みで設定すると、configリブートが必要なもの）の場合はConfigリブートする
                    // 無効なもの（RAM書き込みで設定しても、Reset-Classリブートが必要なもの）の場合はNeed Reset-Classダイアログを表示
                    if (!this.TargetDevice.CanUpdateParameterByConfig())
                    {
                        isNeedReboot = true;
                    }
                    else
                    {
                        // 有効なパラメータ設定されているためにConfigRebootコマンドを送信
                        isRebootSuccess = amp.Reboot(this.TargetDevice, out rebootErrorType, A6Command.RebootMode.Config);
                        if (!isRebootSuccess)
                        {
                            P7Log.Print(P7LogTypes.Abnormal, "アンプのRebootでエラー");
                        }
                    }

                }

                var elapsedTime = DateTime.Now - startTime;
                if (elapsedTime.TotalMilliseconds < WaitReadWriteTime)
                {
                    System.Threading.Thread.Sleep(WaitReadWriteTime - (int)elapsedTime.TotalMilliseconds);
                }
            });

            GetWindowVm()?.CloseSplash();

            // Results are reported only after the splash closes: a needed manual reboot, a failed
            // Config reboot with the amplifier's name, a RAM failure, or an EEPROM failure. Other
            // write results show no dialog.
            if (result == Types.Enums.ParameterWriteResult.Ok)
            {
                if (isNeedReboot)
                {
                    // 再起動を促すダイアログを表示する
                    MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.Error,
                            Resources.MsgPromptNeedManualReboot,
                            owner: Application.Current.MainWindow);
                }
                else if (!isRebootSuccess)
                {
                    this.ShowConfigOrSoftResetErrorMessageForSingleAmp(rebootErrorType,
                                                                       new System.Collections.Generic.List<string>() { amp.DisplayName });
                }
            }
            // Ram書込み失敗
            else if (result == Types.Enums.ParameterWriteResult.ErrWriteRAM_All)
            {
                MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgErrorWriteRam,
                        owner: Application.Current.MainWindow);
            }
            // 書込み失敗
            else if (result == Types.Enums.ParameterWriteResult.ErrWriteEEPROM_All)
            {
                MessageDialog.ShowDialog(
                        MessageDialog.MessageTypes.Error,
                        Resources.MsgErrorWriteEepromAll,
                        owner: Application.Current.MainWindow);
            }
        }
        #endregion

        #region UI更新
        /// <summary>
        /// オンラインかどうか定期的に確認し、オンライン状態が変わったら、UIを更新する
        /// </summary>
        private void CheckOnline(object sender, PollingEventArgs e)
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            // オンラインかどうか定期的に確認し、オンライン状態が変わったら、UIを更新する
            var isOnlineChanged = !this.isPrevOnline.Equals(this.TargetDevice.IsOnline);
            this.isPrevOnline = this.TargetDevice.IsOnline;
            if (isOnlineChanged)
            {
                OnPropertyChanged(() => this.TargetDevice);
            }

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            // Without a parent amplifier, the USB-BP state is not tracked and isPrevUsbBP keeps
            // its last value.
            if (amp == null)
            {
                return;
            }
            var isUsbBPChanged = !this.isPrevUsbBP.Equals(amp.IsUsbBP);
            this.isPrevUsbBP = amp.IsUsbBP;
            if (isUsbBPChanged)
            {
                OnPropertyChanged(() => this.IsUsbBP);
            }
        }

        /// <summary>
        /// 回転中かどうか定期的に確認し、回転状態が変わったら、UIを更新する
        /// </summary>
        private void CheckRotating(object sender, PollingEventArgs e)
        {
            // Raised on every 100 ms tick without checking for changes, because the enable flags
            // depend on position and motion state, which have no events here.
            OnPropertyChanged(() => this.IsEnableCcwRotate);
            OnPropertyChanged(() => this.IsEnableCwRotate);
            OnPropertyChanged(() => this.IsEnableSetting);
        }

        private void ServoStateChangeEvent(object sender, bool isServoOn)
        {
            // Raises the servo flag and the amplifier-derived display state together, because a
            // servo transition changes both.
            this.OnPropertyChanged(nameof(this.IsServoOn));
            this.OnPropertyChanged(nameof(this.DisplayState));
            this.OnPropertyChanged(nameof(this.DisplayStateText));
        }

        /// <summary>
        /// サーボOFFのイベント
        /// </summary>
        /// <param name="isServoOn">サーボオン</param>
        private void ServoOffEvent(object sender, bool isServoOn, bool showsMessage)
        {
            // Gated by the same flag as the parameter handlers, so disabling event handling also
            // suppresses the disconnect and alarm dialogs.
            if (this.isEnableRegistEvent == false)
            {
                return;
            }

            this.OnPropertyChanged(() => this.IsServoOn);

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "amp is null");
                return;
            }

            if (showsMessage)
            {
                // Dispatcher.Invoke runs the dialog on the UI thread whichever thread raised the
                // event, and it blocks that thread until the dialog closes.
                Application.Current.Dispatcher.Invoke(() =>
                    MessageDialog.ShowDialog(
                                MessageDialog.MessageTypes.Error,
                                Resources.MsgDisconnectedServoOff,
                                owner: Application.Current.MainWindow));
            }

            // When an alarm is present, the alarm list command receives the amplifier; nothing
            // happens if the command is not assigned.
            if (amp.HasAlarm())
            {
                Application.Current.Dispatcher.Invoke(() =>
                    this.ShowAlarmAndWarningDialogCommand?.Execute(amp));
            }
        }

        /// <summary>
        /// DoEvents相当のメソッド
        /// </summary>
        private void DoEvents()
        {
            // Pushes a nested dispatcher frame. A Background-priority callback sets Continue to
            // false, so the frame first processes all pending work of higher priority, such as
            // input, rendering and awaited continuations, and then exits.
            var frame = new DispatcherFrame();
            var exitFrameCallback = new DispatcherOperationCallback(
                obj =>
                {
                    ((DispatcherFrame)obj).Continue = false;
                    return null;
                });

            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, exitFrameCallback, frame);
            Dispatcher.PushFrame(frame);
        }
        #endregion

        #region Jog実行前の処理

        /// <summary>
        /// 事前準備 
        /// </summary>
        private bool PreJogStart()
        {
            // オーバーロードレベル書込み
            var overloadLevel = this.OverloadLevel;
            // The writes run in a fixed order: overload, over-speed, working range and position
            // deviation. The first failure stops the sequence. A missing parameter is skipped
            // rather than treated as a failure, and each value comes from the display entry and is
            // written only if it differs from the setting parameter.
            if (overloadLevel != null)
            {
                this.GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out int assrotOverLoad, out int noOverload);
                if (!this.WriteParameterAtDiff(assrotOverLoad, noOverload, overloadLevel.Value, isNeedUpdateDysplayParam: true))
                {
                    return false;
                }
            }

            // OverSpeedLevel書込み
            if (!this.WriteOverSpeedLevel(this.IsAutoOverSpeedLevel))
            {
                return false;
            }

            // 動作範囲書込み
            var motorWorkingRange = this.MotorWorkingRange;
            if (motorWorkingRange != null)
            {
                this.GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out int assrotMotor, out int noMotor);
                if (!this.WriteParameterAtDiff(assrotMotor, noMotor, motorWorkingRange.Value, isNeedUpdateDysplayParam: true))
                {
                    return false;
                }
            }

            // 位置偏差過大書込み
            var positionDeviationExcess = this.PositionDeviationExcess;
            if (positionDeviationExcess != null)
            {
                this.GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out int assrotPosition, out int noPosition);
                if (!this.WriteParameterAtDiff(assrotPosition, noPosition, positionDeviationExcess.Value, isNeedUpdateDysplayParam: true))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// WriteOverSpeedLevelメソッド
        /// </summary>
        /// <returns>true:成功, false:失敗</returns>
        private bool WriteOverSpeedLevel(bool isAutoOverSpeedLevel)
        {
            var amp = PanatermManager.Instance.GetParent(this.targetDevice);
            this.GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out int assrot, out int no);
            // Fails when there is no amplifier or when reading the over-speed parameter from it
            // fails; in that case nothing is written.
            if (amp == null || !amp.ReadParameter(assrot, no, out long overSpeedLevelParamVal))
            {
                return false;
            }

            var overSpeedLevel = this.OverSpeedLevel;
            if (overSpeedLevel != null)
            {
                // Automatic mode writes twice the jog speed, so 1500 gives 3000; manual mode
                // writes the displayed level. If the parameter is missing, the method returns true
                // without writing.
                long overSpeedLevelValue = 
                    isAutoOverSpeedLevel ? this.AutoOverSpeedLevelValue : overSpeedLevel.Value;
                // A display-parameter update is requested only in manual mode; in automatic mode
                // the doubled value goes to RAM alone.
                if (!this.WriteParameterAtDiff(assrot, no, overSpeedLevelValue, !isAutoOverSpeedLevel))
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Jog終了処理 
        /// </summary>
        private void JogEnd(object sender, ParameterArgs e)
        {
            // Only automatic mode writes a doubled level, so only that mode needs restoring.
            // PositionResetEndEvent calls this with null arguments, which are not used.
            if (!this.IsAutoOverSpeedLevel)
            {
                return;
            }

            this.GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out int assrot, out int no);
            
            // 手動/自動切り替え設定時
            var param = this.TargetDevice.SettingParameters.FirstOrDefault(p => p.Assrotment == assrot && p.No == no);
            if (param == null)
            {
                return;
            }

            // Writes the displayed over-speed level back to RAM, replacing the doubled value
            // PreJogStart wrote, without updating display parameters.
            var amp = PanatermManager.Instance.GetParent(this.targetDevice);
            // 自動設定選択時 JOG指令完了時に過速度レベルの値を戻す
            amp.WriteParameterToRAM(param, this.OverSpeedLevel.Value, false);
        }
        #endregion

        #region Utils
        /// <summary>
        /// 値が異なる場合のみ書込む
        /// </summary>
        private bool WriteParameterAtDiff(
            int assortment,
            int no,
            long value,
            bool isNeedUpdateDysplayParam = false)
        {
            // Compares with SettingParameters, not with the display entry. A missing entry is a
            // failure. An equal value succeeds without a write; a setting of 3000 with a request
            // of 3000 sends nothing.
            var param = this.TargetDevice.SettingParameters.FirstOrDefault(p => p.Assrotment == assortment && p.No == no);
            if (param == null)
            {
                return false;
            }

            if (param.Value == value)
            {
                return true;
            }

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            // Succeeds only when an amplifier exists and its RAM write returns true.
            return amp?.WriteParameterToRAM(param, value, isNeedUpdateDysplayParam) == true;
        }

        /// <summary>
        /// 過速度設定
        /// </summary>
        private void OverSpeedLevelChanged(Parameter param)
        {
            // 確認を促すラベルを制御
            this.OnPropertyChanged(() => this.IsWarningSpeedSetting);
        }

        /// <summary>
        /// アサインメントナンバーを取得
        /// </summary>
        private void GetAssortmentNo(ProtectionFunctionType type, out int assortment, out int no)
        {
            // 初期化
            assortment = 0;
            // The outputs start as 0/0 and stay so when the type is not in the table or its lookup
            // returns null; the over-speed entry returns null when there is no amplifier.
            no = 0;

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);

            // The table is rebuilt on every call. Only the over-speed entry depends on the
            // amplifier: it looks up the product's trial-parameter entry of type OverSpeedLevel
            // and splits its ParameterId into assortment and number, or falls back to (5,13).
            var dic = new Dictionary<ProtectionFunctionType, Func<ServoAmp, Tuple<int, int>>>
            {
                { ProtectionFunctionType.PositionDeviationExcess, _ => Tuple.Create(5, 12) },
                { ProtectionFunctionType.OverloadLevel, _ => Tuple.Create(5, 14) },
                { ProtectionFunctionType.MotorWorkingRange, _ => Tuple.Create(0, 14) },
                { ProtectionFunctionType.DriveProhibit, _ => Tuple.Create(5, 4) },
                { ProtectionFunctionType.OverSpeedLevel, ampArg =>
                    {
                        if (ampArg == null)
                        {
                            return null;
                        }

                        var info = PanatermManager.Instance.GetTrialParameterDB(ampArg.ProductNo)
                            ?.Find(p => p.Type == TrialParameterType.OverSpeedLevel);
                        return info == null
                            ? Tuple.Create(5, 13)
                            : Tuple.Create(
                                Parameter.GetAnssrotment(info.ParameterId),
                                Parameter.GetNo(info.ParameterId));
                    }
                },
            };

            if (!dic.TryGetValue(type, out var getTuple))
            {
                return;
            }

            // The amplifier, which may be null, is passed to the selected function; every entry
            // except OverSpeedLevel ignores it.
            var ret = getTuple(amp);
            if (ret == null)
            {
                return;
            }

            assortment = ret.Item1;
            no = ret.Item2;
        }

        /// <summary>
        /// 回転型か直動軸か
        /// </summary>
        private void ConvertUnit()
        {
            // Rotary and DD motors use r/min and others use mm/s, although JogSpeedMax groups DD
            // with the non-rotary motors for its ceiling.
            if (this.TargetDevice.LinearAmpType == Motor.MotorType.Rotary ||
                this.TargetDevice.LinearAmpType == Motor.MotorType.DD)
            {
                this.MotorSpeedUnit = @"r/min";
            }
            else
            {
                this.MotorSpeedUnit = @"mm/s";
            }
        }

        /// <summary>
        /// モータの種類が変更された場合に、内部変数を更新する
        /// </summary>
        /// <param name="sender"></param>
        private void UpdateLinearMotorAmpTypeEvent(object sender)
        {
            // 速度単位は表示更新する
            this.ConvertUnit();
        }

        /// <summary>
        /// 動作範囲が変更された際に、動作範囲と制御位置カウント値をRAMに書込む
        /// </summary>
        private void MovingRangeChangeEvent(int max, int min, int current)
        {
            // Does the same range writes as the servo-off path, but the count always comes from
            // ReadControlPulseCount and is written whatever that read returns. None of the write
            // results are checked.
            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            if (amp == null)
            {
                return;
            }

            amp.WriteParameterToRAM
                (2, 68, max - current, true);
            amp.WriteParameterToRAM
                (2, 69, min - current, true);

            long tmp;
            amp.ReadControlPulseCount(out tmp);
            amp.WriteParameterToRAM
                (2, 77, tmp, true);
        }


        #region AI動作条件決定

        /// <summary>
        /// 動作範囲最大最小値の状態変更イベント
        /// </summary>
        private void AITuningMovingRangeChangeEvent(bool isMax, int max, int min, int currentPosition)
        {
            // Moves only the bound that lies on the wrong side of zero toward zero, and only when
            // the position allows it. With max -500 and position -100, MovementMax becomes 0; with
            // position 50 it is left as is. The same rule applies to min with the signs reversed.
            if (isMax)
            {
                if (max < 0)
                {
                    if (currentPosition <= 0)
                    {
                        this.TargetDevice.MovementMax = 0;
                    }
                }
            }
            else // 最小値
            {
                if (min > 0)
                {
                    if (currentPosition >= 0)
                    {
                        this.TargetDevice.MovementMin = 0;
                    }
                }
            }
        }
        #endregion


        /// <summary>
        /// Runs after every read or write completion and refreshes the limits only when the list
        /// holds parameters that the electronic gear setting reports as related.
        /// </summary>
        private void UpdateParameterForElectronicGear(System.Collections.Generic.List<Parameter> parameters)
        {
            if (this.TargetDevice == null)
            {
                return;
            }

            if (parameters == null ||
                parameters.Count == 0)
            {
                return;
            }

            var amp = PanatermManager.Instance.GetParent(this.TargetDevice);
            if (amp == null)
            {
                return;
            }

            // The lookup result counts only when at least one entry has a non-null value; an empty
            // or all-null result leaves the limits as they are.
            var dic = amp.ElectronicGearSetting.GetRelatedParameters(parameters);
            if (dic == null ||
                !dic.Any(x => x.Value != null))
            {
                return;
            }

            this.UpdateLimitValueProperties();
        }

        /// <summary>
        /// 画面に表示する制限値に関連したプロパティを再取得する
        /// </summary>
        private void UpdateLimitValueProperties()
        {
            // Raises the computed limits and their visibility flags, then the message flags, which
            // depend on those limits.
            this.OnPropertyChanged(() => this.JogSpeedLimit);
            this.OnPropertyChanged(() => this.JogSpeedTimeLimit);
            this.OnPropertyChanged(() => this.IsVisibleJogSpeedLimit);
            this.OnPropertyChanged(() => this.IsVisibleJogSpeedTimeLimit);

            this.UpdateLimitErrorMessageProperties();
        }

        /// <summary>
        /// 制限値を超えている場合に表示するメッセージに関連するプロパティを再取得する
        /// </summary>
        private void UpdateLimitErrorMessageProperties()
        {
            // The IsView getters raise their formatted message text themselves when they return
            // true, so that text needs no separate notification here.
            this.OnPropertyChanged(() => this.IsViewReduceSpeedForLimit);
            this.OnPropertyChanged(() => this.IsViewIncreaseSpeedTimeForLimit);
            this.OnPropertyChanged(() => this.IsViewElectoricGearHigher);
        }

        /// <summary>
        /// 画面表示に関与するプロパティを更新する
        /// </summary>
        private void UpdateProperties()
        {
            // Raises every bound property of the page in one pass; used after device assignment
            // and on Shown.
            this.OnPropertyChanged(() => this.TargetDevice);
            this.OnPropertyChanged(() => this.IsServoOn);
            this.OnPropertyChanged(() => this.OverSpeedLevel);
            this.OnPropertyChanged(() => this.OverloadLevel);
            this.OnPropertyChanged(() => this.MotorWorkingRange);
            this.OnPropertyChanged(() => this.PositionDeviationExcess);
            this.OnPropertyChanged(() => this.IsEnableCwRotate);
            this.OnPropertyChanged(() => this.IsEnableCcwRotate);
            this.OnPropertyChanged(() => this.IsEnableSetting);
            this.OnPropertyChanged(() => this.IsUsbBP);
            this.OnPropertyChanged(() => this.DriveProhibitValue);
            this.OnPropertyChanged(() => this.JogSpeed);
            this.OnPropertyChanged(() => this.JogSpeedTime);
            this.OnPropertyChanged(() => this.AutoOverSpeedLevelValue);
            this.OnPropertyChanged(() => this.IsWarningSpeedSetting);
            this.OnPropertyChanged(() => this.DisplayName);

            this.UpdateLimitValueProperties();
        }

        /// <summary>
        /// アンプを取得する
        /// </summary>
        private ServoAmp GetServoAmp()
        {
            // 何もデバイスが無い場合はnullを返す
            if (this.TargetDevice == null)
            {
                // A missing device yields no amplifier, which in turn hides the display values and
                // limits that depend on it.
                return null;
            }

            // アンプを探す
            var amp = PanatermManager.Instance.EditDevices.Where(x =>
                        x != null &&
                        x.Childs.Contains(this.TargetDevice))
                        .FirstOrDefault();

            // Finds the amplifier by EditDevices membership, while most other members use
            // PanatermManager.GetParent; the two lookups are used side by side in the TargetDevice
            // setter.
            return amp;
        }

        /// <summary>
        /// JogSpeedLimitとJogSpeedTimeLimitの表示条件を返します。
        /// </summary>
        /// <returns>true:表示する, false:表示しない</returns>
        private bool IsVisibleSpeedErrorMessage()
        {
            // 何もデバイスが無い場合は表示しない
            var amp = this.GetServoAmp();
            if (amp == null)
            {
                return false;
            }

            // 秒換算ビットが0x40の場合は表示しない
            var niths_bit = SeriesInfo.Instance.GetSpeedCalcBits(amp.ProductNo, amp.VersionInfo);
            // Only a bit count of 64 hides the speed messages. IsVisibleJogSpeedLimit shows the
            // limits only at 32, so a product reporting another count, for example 16, can show a
            // message while its limit value stays hidden.
            if (niths_bit == 64)
            {
                return false;
            }

            return true;
        }
        #endregion
    }
}
