/*
 * Runs a motor's trial run (jog and step moves) from a WPF page. It exposes the selected Motor's
 * speeds, protection parameters, servo state and button enablement as bindable properties, and
 * turns button commands into calls on that Motor. Assigning TargetDevice hooks the motor's and its
 * amplifier's events; Shown and Closing add and remove polling handlers that watch the online
 * state every 500 ms and refresh enablement every 100 ms. Before any jog, step or position reset,
 * PreJogStart writes up to four protection parameters to the amplifier's RAM. Servo on and alarm
 * clearing go through ServoSwitch, ServoSwitchExcute and ClearAlarmProcess, which share
 * clearAlarmProcessResult and wait for the user's answers through a nested dispatcher loop.
 */
#region

using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model;
using SampleProject.Model.AITuning;
using SampleProject.Model.Device;
using SampleProject.Model.ElectronicGear;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.TrialRun;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.Utility;
using SampleProject.ViewModel.Dialogs;
using SampleProject.ViewModel.Pages;

#endregion

namespace SampleProject.ViewModel.TrialRun {
    // パネルツリーのJog操作で使用するViewModel
    public class TrialRunPageVm : PageVmBase {
        #region Constants

        /// <summary>
        /// Time in milliseconds that ClearAlarmProcess sleeps on a worker thread after a successful
        /// clear request, before it checks the amplifier's alarm state again.
        /// </summary>
        private const int WaitClearTime = 2000;

        #endregion

        #region Fields

        /// <summary>
        /// Backing field of TargetDevice. Most members read the TargetDevice property instead,
        /// which returns this same field, so the two are interchangeable here.
        /// </summary>
        private Motor               targetDevice;
        /// <summary>
        /// Starts in JOG. Every mode check in this class compares against JOG only, so any other
        /// value is handled as step mode.
        /// </summary>
        private TrialRunMode        runMode           = TrialRunMode.JOG;
        /// <summary>
        /// Online state seen on the previous 500 ms poll. CheckOnline compares the new state with
        /// it to detect a drop from online to offline. The TargetDevice setter seeds it, so a
        /// device that is already offline when assigned does not trigger a return to the limit
        /// setting screen.
        /// </summary>
        private bool                isPrevOnline      = false;
        /// <summary>
        /// Records whether the parent amplifier reported an alarm when the device was assigned; it
        /// is reset to false when the device is cleared.
        /// </summary>
        private bool                isExistPrevAlarm  = false;
        private bool                isRoundTripRotation;
        private bool                isStartRotateMotor;
        private GridLength          gridColWidthLeftJog   = GridLength.Auto;
        private GridLength          gridColWidthLeftStep  = GridLength.Auto;
        private GridLength          gridColWidthLeftCommon = GridLength.Auto;
        /// <summary>
        /// Result of the last ClearAlarmProcess run: -1 while it is pending, 0 when the alarm was
        /// cleared, 1 when the clear failed and 2 when the user declined. ServoSwitchExcute polls
        /// this field until it leaves -1.
        /// </summary>
        private int                 clearAlarmProcessResult = -1;
        /// <summary>
        /// Guards writes to IsStartRotateMotor. In the two stop commands it also guards the Stop
        /// call, so the flag reset and the stop happen as one step.
        /// </summary>
        private object              lockStartRotateMotor    = new object();
        private bool                isEnableRegistEvent       = true;
        /// <summary>
        /// Filled by ConvertUnit with "r/min" or "mm/s" from the motor type; it stays empty until a
        /// device is assigned.
        /// </summary>
        private string              motorSpeedUnit = string.Empty;

        #endregion

        #region Constructor

        /// <summary>
        ///     コマンドを初期化する。
        /// </summary>
        public TrialRunPageVm() {
            // Each command is bound to a private handler below. BackToLimitSettingCommand and
            // ShowAlarmAndWarningDialogCommand are not created here: the page's owner must assign
            // them, and every call site uses ?. so that a missing assignment does nothing.
            MotorCcwRotateCommand = new DelegateCommand(ExecuteMotorCcwRotateCommand);
            MotorCwRotateCommand = new DelegateCommand(ExecuteMotorCwRotateCommand);
            MotorStopCommand = new DelegateCommand(ExecuteMotorStopCommand);
            PositionResetForJogCommand = new DelegateCommand(ExecutePositionResetForJogCommand);
            PositionResetForStepCommand = new DelegateCommand(ExecutePositionResetForStepCommand);
            MotorStepRotatePlusCommand = new DelegateCommand(MotorStepRotatePlusCommandExecute);
            MotorStepRotateMinusCommand = new DelegateCommand(MotorStepRotateMinusCommandExecute);
            MotorPauseResumeCommand = new DelegateCommand(ExecuteMotorPauseResumeCommand);
            MotorEmergencyStopCommand = new DelegateCommand(MotorEmergencyStopCommandExecute);
        }

        #endregion

        #region Method

        #region Method - Interface Method

        /// <summary>
        ///     Show this page.
        /// </summary>
        public override void Shown() {
            // Each handler is removed and then added again, so calling Shown several times never
            // subscribes twice and never fires a handler twice per tick.
            PollingManager.Instance.Event_Every500ms -= CheckOnline;
            PollingManager.Instance.Event_Every500ms += CheckOnline;
            PollingManager.Instance.Event_Every100ms -= CheckRotating;
            PollingManager.Instance.Event_Every100ms += CheckRotating;
            // The servo-off and over-speed handlers are attached only when IsHandleMotorEvent is
            // true. The parameter-change hook also needs the OverSpeedLevel parameter to exist in
            // the device's display parameters.
            if (TargetDevice != null && IsHandleMotorEvent) {
                targetDevice.ServoOffEvent -= ServoOffEvent;
                targetDevice.ServoOffEvent += ServoOffEvent;
                Parameter overSpeedLevel = OverSpeedLevel;
                if (overSpeedLevel != null) {
                    overSpeedLevel.ParameterValueChangeEventHandler -= OverSpeedLevelChanged;
                    overSpeedLevel.ParameterValueChangeEventHandler += OverSpeedLevelChanged;
                }
            }
            // Re-raises every bound property, so a page shown again picks up motor values that
            // changed while it was hidden.
            UpdateProperties();
        }

        /// <summary>
        ///     Close this page.
        /// </summary>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession) {
            // Undoes the subscriptions made in Shown. ServoStateChangeEvent and the
            // read/write-completed handlers from the TargetDevice setter stay attached.
            PollingManager.Instance.Event_Every500ms -= CheckOnline;
            PollingManager.Instance.Event_Every100ms -= CheckRotating;
            if (TargetDevice != null) {
                TargetDevice.ServoOffEvent -= ServoOffEvent;
            }
            Parameter overSpeedLevel = OverSpeedLevel;
            if (overSpeedLevel != null) {
                overSpeedLevel.ParameterValueChangeEventHandler -= OverSpeedLevelChanged;
            }

            // Delegate event.
            CloseAction?.Invoke();

            // Always returns false after running CloseAction. How the caller reads false is
            // decided in code outside this class.
            return false;
        }

        #endregion

        #endregion

        #region Properties

        /// <summary>
        ///     モーターイベント登録有無。
        /// </summary>
        public bool IsHandleMotorEvent { get; set; } = true;

        /// <summary>
        ///     モータ許可イベント。
        /// </summary>
        public event EventHandler ChangeServoStateEventHandler;

        /// <summary>
        ///     試運転対象モータ。
        /// </summary>
        public Motor TargetDevice {
            get {
                return targetDevice;
            }

            set {
                // Unsubscribing happens before the field is reassigned. OverSpeedLevel is
                // therefore still resolved against the old device, and its parameter-change
                // handler is the one removed.
                if (targetDevice != null) {
                    TargetDevice.ServoOffEvent -= ServoOffEvent;
                    targetDevice.ServoStateChangeEvent -= ServoStateChangeEvent;
                    if (OverSpeedLevel != null) {
                        OverSpeedLevel.ParameterValueChangeEventHandler -= OverSpeedLevelChanged;
                    }
                }

                targetDevice = value;

                if (targetDevice != null) {
                    // ConvertUnit reads TargetDevice.LinearAmpType, so it has to run only after
                    // the field holds the new non-null device.
                    ConvertUnit();
                    isPrevOnline = targetDevice.IsOnline;
                    isExistPrevAlarm = WelvarexManager.Instance.GetParent(TargetDevice)?.HasAlarm() ?? false;
                    targetDevice.WriteParamCompleted -= TargetDevice_WriteParamCompleted;
                    targetDevice.WriteParamCompleted += TargetDevice_WriteParamCompleted;
                    targetDevice.ReadParamCompleted -= TargetDevice_ReadParamCompleted;
                    targetDevice.ReadParamCompleted += TargetDevice_ReadParamCompleted;
                    if (OverSpeedLevel != null) {
                        OverSpeedLevel.ParameterValueChangeEventHandler -= OverSpeedLevelChanged;
                        OverSpeedLevel.ParameterValueChangeEventHandler += OverSpeedLevelChanged;
                    }
                    // Finds the amplifier that lists this motor among its children. Its
                    // write-completed event feeds the same handler as the motor's own event, and
                    // its linear-motor-type event refreshes the speed unit.
                    ServoAmp amp = WelvarexManager.Instance.EditDevices.Where(x => x != null && x.Childs.Contains(targetDevice)).FirstOrDefault();
                    if (amp != null)
                    {
                        amp.WriteParamCompleted -= TargetDevice_WriteParamCompleted;
                        amp.WriteParamCompleted += TargetDevice_WriteParamCompleted;
                        amp.UpdateLinearMotorAmpTypeEventHandler -= UpdateLinearMotorAmpTypeEvent;
                        amp.UpdateLinearMotorAmpTypeEventHandler += UpdateLinearMotorAmpTypeEvent;
                    }
                    #region ActuaTerm
                    if (IsHandleMotorEvent) {
                        TargetDevice.ServoOffEvent -= ServoOffEvent;
                        TargetDevice.ServoOffEvent += ServoOffEvent;
                        targetDevice.ServoStateChangeEvent -= ServoStateChangeEvent;
                        targetDevice.ServoStateChangeEvent += ServoStateChangeEvent;
                    }
                    #endregion
                    // Puts the motor into trial run mode whenever it is selected here. Nothing in
                    // this class sets the flag back.
                    targetDevice.IsTrialRunMode = true;

                    // Lowers stored speeds above the device maximum. For example, with JogSpeedMax
                    // 3000 and JogSpeed 5000, JogSpeed becomes 3000. The setter used here also
                    // raises the dependent warning and limit properties.
                    if (TargetDevice.JogSpeedMax < JogSpeed) {
                        JogSpeed = TargetDevice.JogSpeedMax;
                    }
                    if (TargetDevice.JogSpeedMax < StepSpeed) {
                        StepSpeed = TargetDevice.JogSpeedMax;
                    }
                }
                else {
                    isPrevOnline = false;
                    isExistPrevAlarm = false;
                }

                // Runs for both a new device and null, so bindings always show the new selection
                // or the empty defaults.
                UpdateProperties();
            }
        }

        /// <remarks>
        ///     Get amplifier name data.
        /// </remarks>
        public string DisplayName {
            get {
                // The amplifier comes from GetServoAmp, which searches the edited devices; without
                // an amplifier the name is empty.
                ServoAmp ampNode = GetServoAmp();
                if (ampNode == null) {
                    return string.Empty;
                }

                return ampNode.DisplayName;
            }
        }

        /// <remarks>
        ///     Get amplifier state data.
        /// </remarks>
        public DisplayStates DisplayState
        {
            get
            {
                ServoAmp ampNode = GetServoAmp();
                if (ampNode == null)
                {
                    // Non is the fallback used when no device is selected or no amplifier contains
                    // it.
                    return DisplayStates.Non;
                }

                return ampNode.DisplayState;
            }
        }

        /// <remarks>
        ///     Get amplifier state messages.
        /// </remarks>
        public string DisplayStateText {
            get {
                ServoAmp ampNode = GetServoAmp();
                if (ampNode == null) {
                    return string.Empty;
                }

                return ampNode.DisplayStateText;
            }
        }

        /// <summary>
        ///     動作モード。
        /// </summary>
        public TrialRunMode RunMode {
            get {
                return runMode;
            }

            set {
                // Notifies only on a real change. IsWarningSpeedSetting and the limit messages are
                // refreshed because they compare the speed and time of the current mode.
                if (runMode != value) {
                    runMode = value;
                    OnPropertyChanged(() => RunMode);
                    OnPropertyChanged(() => IsWarningSpeedSetting);
                    UpdateLimitErrorMessageProperties();
                }
            }
        }

        /// <summary>
        ///     過速度。
        /// </summary>
        public Parameter OverSpeedLevel {
            get {
                int assortment;
                int no;

                // GetAssortmentNo maps the protection type to the parameter's assortment and
                // number. GetPrameter then searches the device's display parameters and returns
                // null when there is no device or no match. The next three properties follow the
                // same pattern for their own protection types.
                GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out assortment, out no);

                return GetPrameter(assortment, no, true);
            }
        }

        /// <summary>
        ///     過負荷レベル。
        /// </summary>
        public Parameter OverloadLevel {
            get {
                int assortment;
                int no;

                GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out assortment, out no);

                return GetPrameter(assortment, no, true);
            }
        }

        /// <summary>
        ///     モータ稼働範囲。
        /// </summary>
        public Parameter MotorWorkingRange {
            get {
                int assortment;
                int no;

                GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out assortment, out no);

                return GetPrameter(assortment, no, true);
            }
        }

        /// <summary>
        ///     偏差カウンタ過大レベル。
        /// </summary>
        public Parameter PositionDeviationExcess {
            get {
                int assortment;
                int no;

                GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out assortment, out no);

                return GetPrameter(assortment, no, true);
            }
        }

        /// <summary>
        ///     Gets a value indicating whether true if the alarm has exceeded the threshold.
        /// </summary>
        public bool IsWarningSpeedSetting {
            get {
                // Compares the speed of the current mode with the over-speed level's Value.
                Parameter speedLevel = OverSpeedLevel;
                if (speedLevel == null) {
                    return false;
                }

                // For example, in JOG mode with JogSpeed 3000 and Value 3000, result is true. In
                // step mode only StepSpeed is compared.
                bool result = RunMode == TrialRunMode.JOG
                    ? JogSpeed >= speedLevel.Value
                    : StepSpeed >= speedLevel.Value;
                // A level of 0 never warns: with Value 0, any speed satisfies >= 0, so the zero
                // check is what keeps the warning off.
                return speedLevel.Value != 0 && result;
            }
        }

        /// <summary>
        /// Jog操作中の左側グリッドの列幅
        /// </summary>
        public GridLength GridColWidthLeftJog {
            get { return gridColWidthLeftJog; }
            set {
                gridColWidthLeftJog = value;
                OnPropertyChanged(() => GridColWidthLeftJog);
            }
        }

        /// <summary>
        /// 原点復帰操作中の左側グリッドの列幅
        /// </summary>
        public GridLength GridColWidthLeftStep {
            get { return gridColWidthLeftStep; }
            set {
                gridColWidthLeftStep = value;
                OnPropertyChanged(() => GridColWidthLeftStep);
            }
        }
        /*注意ダイアログを除いたタブ 
        * パラメータ設定
        * インタフェースモニタ
        */
        public GridLength GridColWidthLeftCommon
        {
            get { return gridColWidthLeftCommon; }
            set {
                gridColWidthLeftCommon = value;
                OnPropertyChanged(() => GridColWidthLeftCommon);
            }
        }
        #endregion

        #region Commands

        /// <summary>
        /// モータオン・モータオフコマンド
        /// </summary>
        public bool IsServoOn {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                // Reads the motor's own flag, so the value reflects the device even when the last
                // switch request failed or was cancelled.
                return TargetDevice.IsServoOn;
            }

            set {
                if (TargetDevice == null) {
                    return;
                }
                // ServoSwitch is async void: it returns at its first await, so the notification
                // below can run before the servo state has changed. ServoSwitch reports the later
                // outcome through ServoStateChangeEvent and ChangeServoStateEventHandler.
                ServoSwitch(value);
                OnPropertyChanged(() => IsServoOn);
            }
        }

        /// <summary>
        /// CW回転命令実行可否判断
        /// </summary>
        /// <returns>実行可否判定結果</returns>
        public bool IsEnableCwRotate {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                // The first check disables CW once the current position is at or below
                // MovementMin. This runs in every motor state, including JOG and IDLE.
                if (TargetDevice.CurrentPosition <= TargetDevice.MovementMin) {
                    // CW回転命令は非活性
                    return false;
                }

                // The extra checks apply only while a step, round trip or position reset is
                // active.
                if (TargetDevice.State == MotorStatus.Step ||
                    TargetDevice.State == MotorStatus.RoundTrip ||
                    TargetDevice.State == MotorStatus.PositionReset) {
                    // Rotating or paused disables the button.
                    if (TargetDevice.IsRotate) {
                        // CW回転命令は非活性
                        return false;
                    }
                    else if (TargetDevice.IsPausing) {
                        // CW回転命令は非活性
                        return false;
                    }

                    // Otherwise the button stays enabled only while the position is below
                    // MovementMax minus 24. For example, with MovementMax 1000, a position of 976
                    // or more disables it.
                    if (TargetDevice.CurrentPosition >= TargetDevice.MovementMax - 24) {
                        // CW回転命令は非活性
                        return false;
                    }
                }

                // CW回転命令は活性
                return true;
            }
        }

        /// <summary>
        ///     CCW回転命令実行可否判断
        /// </summary>
        /// <returns>実行可否判定結果</returns>
        public bool IsEnableCcwRotate {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                // Mirrors IsEnableCwRotate, but the first check disables CCW once the position
                // reaches MovementMax. The rules inside the step, round trip and position reset
                // states are the same as for CW, including the MovementMax minus 24 bound.
                if (TargetDevice.CurrentPosition >= TargetDevice.MovementMax) {
                    // CCW回転命令は非活性
                    return false;
                }

                if (TargetDevice.State == MotorStatus.Step ||
                    TargetDevice.State == MotorStatus.RoundTrip ||
                    TargetDevice.State == MotorStatus.PositionReset) {
                    if (TargetDevice.IsRotate) {
                        // CCW回転命令は非活性
                        return false;
                    }
                    else if (TargetDevice.IsPausing) {
                        // CCW回転命令は非活性
                        return false;
                    }

                    if (TargetDevice.CurrentPosition >= TargetDevice.MovementMax - 24) {
                        // CCW回転命令は非活性
                        return false;
                    }
                }

                // CCW回転命令は活性
                return true;
            }
        }

        /// <summary>
        /// 設定操作可能判定
        /// </summary>
        public bool IsEnableSetting {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                // Settings can be edited only while the device is online and in JOG, IDLE or
                // Error. Any other state, and offline, gives false.
                if (TargetDevice.IsOnline) {
                    switch (TargetDevice.State) {
                        case MotorStatus.JOG:
                        case MotorStatus.IDLE:
                        case MotorStatus.Error:
                            return true;
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// Round trip flag for the view. ServoSwitch and ServoOffEvent clear it whenever the servo
        /// turns off.
        /// </summary>
        public bool IsRoundTripRotation
        {
            get { return isRoundTripRotation; }
            set {
                isRoundTripRotation = value;
                OnPropertyChanged(() => IsRoundTripRotation);
            }
        }

        /// <summary>
        /// CWまたはCCW回転中の場合
        /// モーターの状態の問わず、true
        /// CW/CCWボタン、またはRoundTripボタンを
        /// 押し下げる要求を受けて、true
        /// モータが停止後、またはCW/CCWボタン、
        /// またはRoundTripボタン解除をトリガーに、falseにする
        /// </summary>
        public bool IsStartRotateMotor {
            get {
                return isStartRotateMotor;
            }

            set {
                // Raises a notification on every assignment, even when the value does not change.
                // The command handlers assign it inside the lockStartRotateMotor lock.
                isStartRotateMotor = value;
                OnPropertyChanged(() => IsStartRotateMotor);
            }
        }

        public string MotorSpeedUnit {
            get { return motorSpeedUnit; }
            set {
                motorSpeedUnit = value;
                OnPropertyChanged(() => MotorSpeedUnit);
            }
        }
        #endregion

        #region Delegate Commands

        /// <summary>
        ///     To back to the limit setting screen.
        /// </summary>
        public DelegateCommand BackToLimitSettingCommand { get; set; }

        /// <summary>
        ///     メッセージダイアログを表示するCommand(パラメータは、ServoAmp)。
        /// </summary>
        public DelegateCommand ShowAlarmAndWarningDialogCommand { get; set; }
        #endregion

        #region Property

        /// <summary>
        /// 制限しない
        /// </summary>
        public bool IsNoLimit { get; set; }
        /// <summary>
        /// Label text made of a triangle glyph followed by the localized text.
        /// </summary>
        public string Goto0
        {
            get
            {
                return FontIcon.BlackRightTriangle + Resources.GoTo0;
            }
        }

        /// <summary>
        ///     Get the speed limit.
        /// </summary>
        public long SpeedLimit {
            get {
                ServoAmp ampNode = GetServoAmp();

                if (ampNode == null) {
                    return 0;
                }

                // TargetDevice cannot be null here, because GetServoAmp returns null when there is
                // no device. The amplifier's electronic gear setting derives the limit from the
                // device's setting parameters and its jog speed range.
                return ampNode.ElectronicGearSetting.GetJogSpeedLimit(TargetDevice.SettingParameters, TargetDevice.JogSpeedMin, TargetDevice.JogSpeedMax);
            }
        }

        /// <summary>
        ///     Gets whether true or false can be displayed.
        /// </summary>
        public bool IsVisibleSpeedLimit {
            get {
                ServoAmp servoAmp = GetServoAmp();
                if (servoAmp == null) {
                    return false;
                }

                // The limit is shown only when the amplifier's series uses 32-bit speed
                // calculation. The two other IsVisible properties below repeat this test.
                return SeriesInfo.Instance.GetSpeedCalcBits(servoAmp.ProductNo, servoAmp.VersionInfo) == 32;
            }
        }

        public string ReduceSpeedForLimit {
            get {
                // The current SpeedLimit is formatted into the resource's message text.
                return string.Format(Resources.ReduceSpeedForLimit, SpeedLimit);
            }
        }

        public string IncreaseSpeedTimeForLimit {
            get {
                return string.Format(Resources.IncreaseSpeedTimeForLimit, GetSpeedTimeLimit());
            }
        }

        public bool IsViewReduceSpeedForLimit {
            get {
                // IsVisibleSpeedErrorMessage has already confirmed the device and its parent
                // amplifier, so TargetDevice is non-null below.
                if (IsVisibleSpeedErrorMessage() == false) {
                    return false;
                }

                // The speed of the current mode is compared with SpeedLimit. When it exceeds the
                // limit, the message text is re-raised so it shows the current limit.
                bool result = (RunMode == TrialRunMode.JOG ? TargetDevice.JogSpeed : TargetDevice.StepSpeed) >= SpeedLimit;
                if (result) {
                    OnPropertyChanged(() => ReduceSpeedForLimit);
                }
                return result;
            }
        }

        public bool IsViewIncreaseSpeedTimeForLimit {
            get {
                if (IsVisibleSpeedErrorMessage() == false) {
                    return false;
                }

                // The time of the current mode is compared with the limit for that mode. For
                // example, in JOG with SpeedTime 50 and JogSpeedTimeLimit 100, result is true and
                // the message is refreshed.
                bool result = (RunMode == TrialRunMode.JOG ? TargetDevice.SpeedTime : TargetDevice.StepSpeedTime) <= GetSpeedTimeLimit();
                if (result) {
                    OnPropertyChanged(() => IncreaseSpeedTimeForLimit);
                }
                return result;
            }
        }

        public bool IsViewElectoricGearHigher {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                // Shown when the jog speed minimum equals the speed limit or the speed time
                // maximum equals the time limit of the current mode. SpeedLimit and
                // GetSpeedTimeLimit each fall back to 0 when no amplifier is found.
                return TargetDevice.JogSpeedMin == SpeedLimit
                    || TargetDevice.SpeedTimeMax == GetSpeedTimeLimit();
            }
        }

        /// <summary>
        ///     Jog中の速度。
        /// </summary>
        public int JogSpeed {
            get {
                return TargetDevice?.JogSpeed ?? 0;
            }

            // Writes straight to the device. With no device, or when the value is unchanged,
            // nothing is notified. Otherwise the time limit, the warning and the limit messages
            // are refreshed, because all of them depend on this speed.
            set {
                if (TargetDevice == null) {
                    return;
                }
                if (TargetDevice.JogSpeed == value) {
                    return;
                }
                TargetDevice.JogSpeed = value;
                OnPropertyChanged(() => JogSpeed);
                OnPropertyChanged(() => JogSpeedTimeLimit);
                OnPropertyChanged(() => IsWarningSpeedSetting);
                UpdateLimitErrorMessageProperties();
            }
        }

        /// <summary>
        ///     Jog中の指示時間。
        /// </summary>
        public int JogSpeedTime {
            get {
                return TargetDevice?.SpeedTime ?? 0;
            }

            set {
                if (TargetDevice == null) {
                    return;
                }
                if (TargetDevice.SpeedTime == value) {
                    return;
                }
                // A time change cannot move the speed limit or the over-speed warning, so only the
                // time-related limit messages are refreshed.
                TargetDevice.SpeedTime = value;
                OnPropertyChanged(() => JogSpeedTime);
                UpdateLimitErrorMessageProperties();
            }
        }

        /// <summary>
        ///     Get the Jog speed time limit.
        /// </summary>
        public long JogSpeedTimeLimit {
            get {
                // Passes the current jog speed to GetSpeedTimeLimit, so this value moves with
                // JogSpeed; the JogSpeed setter raises it.
                return GetSpeedTimeLimit(JogSpeed);
            }
        }

        /// <summary>
        ///     Gets whether true or false can be displayed.
        /// </summary>
        public bool IsVisibleJogSpeedTimeLimit {
            get {
                ServoAmp servoAmp = GetServoAmp();
                if (servoAmp == null) {
                    return false;
                }

                return SeriesInfo.Instance.GetSpeedCalcBits(servoAmp.ProductNo, servoAmp.VersionInfo) == 32;
            }
        }


        /// <summary>
        /// CW回転命令（Jog）
        /// </summary>
        public DelegateCommand MotorCwRotateCommand {
            get; private set;
        }

        /// <summary>
        /// 原点復帰（Jog）
        /// </summary>
        public DelegateCommand PositionResetForJogCommand {
            get; private set;
        }

        /// <summary>
        /// CCW回転命令（Jog）
        /// </summary>
        public DelegateCommand MotorCcwRotateCommand {
            get; private set;
        }

        /// <summary>
        /// 緊急停止命令
        /// </summary>
        public DelegateCommand MotorStopCommand {
            get; private set;
        }

        /// <summary>
        /// 一時停止/再開命令
        /// </summary>
        public DelegateCommand MotorPauseResumeCommand {
            get; private set;
        }

        /// <summary>
        ///     Step運転中の速度。
        /// </summary>
        public int StepSpeed {
            get {
                return TargetDevice?.StepSpeed ?? 0;
            }

            set {
                if (TargetDevice == null) {
                    return;
                }
                if (TargetDevice.StepSpeed == value) {
                    return;
                }
                // Step counterpart of the JogSpeed setter. It refreshes StepSpeedTimeLimit instead
                // of the jog limit.
                TargetDevice.StepSpeed = value;
                OnPropertyChanged(() => StepSpeed);
                OnPropertyChanged(() => StepSpeedTimeLimit);
                OnPropertyChanged(() => IsWarningSpeedSetting);
                UpdateLimitErrorMessageProperties();
            }
        }

        /// <summary>
        ///     Step運転中の指示時間。
        /// </summary>
        public int StepSpeedTime {
            get {
                return TargetDevice?.StepSpeedTime ?? 0;
            }

            set {
                if (TargetDevice == null) {
                    return;
                }
                if (TargetDevice.StepSpeedTime == value) {
                    return;
                }
                TargetDevice.StepSpeedTime = value;
                OnPropertyChanged(() => StepSpeedTime);
                UpdateLimitErrorMessageProperties();
            }
        }

        /// <summary>
        ///     Get the Step speed time limit.
        /// </summary>
        public long StepSpeedTimeLimit {
            get {
                return GetSpeedTimeLimit(StepSpeed);
            }
        }

        /// <summary>
        ///     Gets whether true or false can be displayed.
        /// </summary>
        public bool IsVisibleStepSpeedTimeLimit {
            get {
                ServoAmp servoAmp = GetServoAmp();
                if (servoAmp == null) {
                    return false;
                }

                return SeriesInfo.Instance.GetSpeedCalcBits(servoAmp.ProductNo, servoAmp.VersionInfo) == 32;
            }
        }

        /// <summary>
        ///     連続往復運転。
        /// </summary>
        public bool IsContinuousRun {
            get {
                if (TargetDevice == null) {
                    return false;
                }

                return TargetDevice.IsContinuousRun;
            }

            set {
                // Unlike the other setters, there is no null check on TargetDevice here.
                if (TargetDevice.IsContinuousRun == value) {
                    return;
                }
                // MotorStepRotateStart reads this flag to choose between RoundTrip and Step.
                TargetDevice.IsContinuousRun = value;
                OnPropertyChanged(() => IsContinuousRun);
            }
        }

        /// <summary>
        /// CW回転命令（Step回転）
        /// </summary>
        public DelegateCommand MotorStepRotatePlusCommand {
            get;
        }

        /// <summary>
        /// CCW回転命令（Step回転）
        /// </summary>
        public DelegateCommand MotorStepRotateMinusCommand {
            get;
        }

        /// <summary>
        /// 緊急停止命令
        /// </summary>
        public DelegateCommand MotorEmergencyStopCommand {
            get;
        }

        /// <summary>
        /// 原点復帰（Step回転）
        /// </summary>
        public DelegateCommand PositionResetForStepCommand {
            get;
            private set;
        }
        #endregion

        #region AI

        /// <summary>
        ///     AI調整Step回転処理。
        /// </summary>
        /// <param name="runningPattern">AI調整Step回転パターン。</param>
        /// <remarks>指定された値でStep回転処理を行う。</remarks>
        public void MotorAiStepRotateExecute(RunningPattern runningPattern) {
            // Each of the start and stop positions must lie within MovementMin and MovementMax,
            // both ends included. For example, with a range of 0 to 1000, a stop position of 1001
            // is rejected with an error dialog.
            if (TargetDevice == null) {
                return;
            }
            if ((runningPattern.StartPosition < TargetDevice.MovementMin) ||
                (TargetDevice.MovementMax < runningPattern.StartPosition) ||
                (runningPattern.StopPosition < TargetDevice.MovementMin) ||
                (TargetDevice.MovementMax < runningPattern.StopPosition)) {
                // 範囲外
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorOverRangeStartAndEndPosition);
                return;
            }
            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = true;
            }

            // When the amplifier is in alarm, the pattern is not run: the user is offered to clear
            // the alarm, and the motion has to be started again afterwards.
            if (WelvarexManager.Instance.GetParent(TargetDevice).HasAlarm())
            {
                ClearAlarmProcess();
                return;
            }

            TargetDevice.AIStep(runningPattern);
        }

        #endregion

        #region Other

        /// <summary>
        ///     PreJogStart.
        /// </summary>
        /// <returns>True: Success. False: Failed.</returns>
        public bool PreJogStart() {
            // 過負荷レベル、過速度レベルは、異なるときの書き込み
            Parameter speedLevel = OverloadLevel;
            // Each protection value is read from the display parameters and written to RAM through
            // WriteParameterAtDiff, which looks up the matching setting parameter. A protection
            // parameter that is absent is skipped; a failed write ends the method with false.
            if (speedLevel != null) {
                int overLoadLevelAssortment;
                int overLoadLevelNo;

                GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out overLoadLevelAssortment, out overLoadLevelNo);

                if (WriteParameterAtDiff(overLoadLevelAssortment, overLoadLevelNo, speedLevel.Value, isNeedUpdateDysplayParam: true) == false) {
                    return false;
                }
            }

            Parameter speedTime = OverSpeedLevel;
            if (speedTime != null) {
                int overSpeedLevelAssortment;
                int overSpeedLevelNo;

                GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out overSpeedLevelAssortment, out overSpeedLevelNo);

                // Only the over-speed write is tried a second time before the method gives up.
                if (WriteParameterAtDiff(overSpeedLevelAssortment, overSpeedLevelNo, speedTime.Value, isNeedUpdateDysplayParam: true) == false) {
                    if (WriteParameterAtDiff(overSpeedLevelAssortment, overSpeedLevelNo, speedTime.Value, isNeedUpdateDysplayParam: true) == false) {
                        return false;
                    }
                }
            }

            #region 新規追加
            Parameter motorWorkingRange = MotorWorkingRange;
            if (motorWorkingRange != null) {
                int motorWorkingRangeAssortment;
                int motorWorkingRangeNo;

                GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out motorWorkingRangeAssortment, out motorWorkingRangeNo);

                if (WriteParameterAtDiff(motorWorkingRangeAssortment, motorWorkingRangeNo, motorWorkingRange.Value, isNeedUpdateDysplayParam: true) == false) {
                    return false;
                }
            }

            Parameter positionDeviationExcess = PositionDeviationExcess;
            if (positionDeviationExcess != null) {
                int positionDeviationExcessAssortment;
                int positionDeviationExcessNo;

                GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out positionDeviationExcessAssortment, out positionDeviationExcessNo);

                if (WriteParameterAtDiff(positionDeviationExcessAssortment, positionDeviationExcessNo, positionDeviationExcess.Value, isNeedUpdateDysplayParam: true) == false) {
                    return false;
                }
            }
            #endregion

            // Callers show the RAM write error dialog when this returns false, and start no
            // motion.
            return true;
        }
        #endregion

        #region Method

        /// <summary>
        ///     Get the Jog or Step speed time limit.
        /// </summary>
        public long GetSpeedTimeLimit(int speed) {
            // Returns 0 when there is no device or no parent amplifier. Otherwise the amplifier's
            // electronic gear setting computes the limit from the setting parameters, the speed
            // time range and the given speed.
            if (TargetDevice == null) {
                return 0;
            }

            ServoAmp ampNode = WelvarexManager.Instance.GetParent(TargetDevice);
            if (ampNode == null) {
                return 0;
            }

            return ampNode.ElectronicGearSetting.GetSpeedTimeLimit(TargetDevice.SettingParameters, TargetDevice.SpeedTimeMin, TargetDevice.SpeedTimeMax, speed);
        }

        /// <summary>
        /// Returns the first parameter whose assortment and number match, from the display list by
        /// default or from the setting list otherwise. When GetAssortmentNo fell back to 0 and 0,
        /// the search looks for that pair.
        /// </summary>
        private Parameter GetPrameter(int assrotment, int no, bool isFromDisplayParam = true) {
            if (TargetDevice == null) {
                return null;
            }
            Parameter parameter;
            if (isFromDisplayParam) {
                parameter = TargetDevice.DisplayParameters.Where(x => x.Assrotment == assrotment && x.No == no).FirstOrDefault();
            }
            else {
                parameter = TargetDevice.SettingParameters.Where(x => x.Assrotment == assrotment && x.No == no).FirstOrDefault();
            }

            if (parameter == null) {
                return null;
            }

            return parameter;
        }

        private WindowVmBase GetWindowVm() {
            List<DialogWindowVm> tempWindowList = new List<DialogWindowVm>();
            // Collects view models of the open dialog windows whose page is a non-modeless
            // DialogVmBase.
            Application.Current.Windows.OfType<Window>().ToList().ForEach(window => {
                DialogWindowVm windowVm = window?.DataContext as DialogWindowVm;
                if (windowVm != null) {
                    DialogVmBase pageVm = windowVm.DialogPageVm as DialogVmBase;
                    if (pageVm != null && pageVm.IsModeless == false) {
                        tempWindowList.Add(windowVm);
                    }
                }
            });

            WindowVmBase windowVmn;
            // With no such dialog, the main window's view model is used, if it is a MainWindowVm.
            // Otherwise the last dialog in window order is used, so the splash appears over the
            // topmost one. If neither exists the result is null, and callers use ?.
            if (tempWindowList.Count() == 0 && Application.Current.MainWindow.DataContext is MainWindowVm) {
                windowVmn = ((MainWindowVm)Application.Current.MainWindow.DataContext);
            }
            else {
                windowVmn = tempWindowList.LastOrDefault();
            }
            return windowVmn;
        }

        private void ConvertUnit() {
            // Rotary and DD motors get a rotational unit; every other motor type gets a linear
            // one.
            if (TargetDevice.LinearAmpType == Motor.MotorType.Rotary || TargetDevice.LinearAmpType == Motor.MotorType.DD) {
                MotorSpeedUnit = "r/min";
            }
            else {
                MotorSpeedUnit = "mm/s";
            }
        }

        private void UpdateLinearMotorAmpTypeEvent(object sender) {
            ConvertUnit();
        }

        private void TargetDevice_ReadParamCompleted(object sender, ParameterArgs e) {
            // The handler returns at once while this flag is false, and also when the event
            // carries no parameter list.
            if (isEnableRegistEvent == false) {
                return;
            }

            if (e.Parameters == null) {
                return;
            }

            int overSpeedLevelAssortment;
            int overSpeedLevelNo;

            GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out overSpeedLevelAssortment, out overSpeedLevelNo);

            // Each of the four protection parameters is re-raised only when the read list contains
            // its assortment and number. For example, a read that includes only the over-speed
            // pair refreshes only OverSpeedLevel.
            if (e.Parameters.Any(x => (x.Assrotment == overSpeedLevelAssortment) && (x.No == overSpeedLevelNo))) {
                OnPropertyChanged(() => OverSpeedLevel);
            }

            int overLoadLevelAssortment;
            int overLoadLevelNo;

            GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out overLoadLevelAssortment, out overLoadLevelNo);

            if (e.Parameters.Any(x => (x.Assrotment == overLoadLevelAssortment) && (x.No == overLoadLevelNo))) {
                OnPropertyChanged(() => OverloadLevel);
            }

            int motorWorkingRangeAssortment;
            int motorWorkingRangeNo;

            GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out motorWorkingRangeAssortment, out motorWorkingRangeNo);

            if (e.Parameters.Any(x => (x.Assrotment == motorWorkingRangeAssortment) && (x.No == motorWorkingRangeNo))) {
                OnPropertyChanged(() => MotorWorkingRange);
            }

            int positionDeviationExcessAssortment;
            int positionDeviationExcessNo;

            GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out positionDeviationExcessAssortment, out positionDeviationExcessNo);

            if (e.Parameters.Any(x => (x.Assrotment == positionDeviationExcessAssortment) && (x.No == positionDeviationExcessNo))) {
                OnPropertyChanged(() => PositionDeviationExcess);
            }

            // The same list is then checked for parameters that feed the electronic gear limits.
            UpdateParameterForElectronicGear(e.Parameters);
        }

        /// <summary>
        /// Same logic as the read handler. It also receives the amplifier's write-completed event,
        /// which the TargetDevice setter attaches.
        /// </summary>
        private void TargetDevice_WriteParamCompleted(object sender, ParameterArgs e) {
            if (isEnableRegistEvent == false) {
                return;
            }

            if (e.Parameters == null) {
                return;
            }

            int overSpeedLevelAssortment;
            int overSpeedLevelNo;

            GetAssortmentNo(ProtectionFunctionType.OverSpeedLevel, out overSpeedLevelAssortment, out overSpeedLevelNo);

            if (e.Parameters.Any(x => (x.Assrotment == overSpeedLevelAssortment) && (x.No == overSpeedLevelNo))) {
                OnPropertyChanged(() => OverSpeedLevel);
            }

            int overLoadLevelAssortment;
            int overLoadLevelNo;

            GetAssortmentNo(ProtectionFunctionType.OverloadLevel, out overLoadLevelAssortment, out overLoadLevelNo);

            if (e.Parameters.Any(x => (x.Assrotment == overLoadLevelAssortment) && (x.No == overLoadLevelNo))) {
                OnPropertyChanged(() => OverloadLevel);
            }

            int motorWorkingRangeAssortment;
            int motorWorkingRangeNo;

            GetAssortmentNo(ProtectionFunctionType.MotorWorkingRange, out motorWorkingRangeAssortment, out motorWorkingRangeNo);

            if (e.Parameters.Any(x => (x.Assrotment == motorWorkingRangeAssortment) && (x.No == motorWorkingRangeNo))) {
                OnPropertyChanged(() => MotorWorkingRange);
            }

            int positionDeviationExcessAssortment;
            int positionDeviationExcessNo;

            GetAssortmentNo(ProtectionFunctionType.PositionDeviationExcess, out positionDeviationExcessAssortment, out positionDeviationExcessNo);

            if (e.Parameters.Any(x => (x.Assrotment == positionDeviationExcessAssortment) && (x.No == positionDeviationExcessNo))) {
                OnPropertyChanged(() => PositionDeviationExcess);
            }

            UpdateParameterForElectronicGear(e.Parameters);
        }

        /// <summary>
        /// 原点復帰処理
        /// </summary>
        private void ExecutePositionResetForJogCommand() {
            if (TargetDevice == null) {
                return;
            }

            // Position reset runs only after PreJogStart has written the protection values. Unlike
            // step moves, there is no alarm or range check first.
            if (!PreJogStart()) {
                // RAM書き込み失敗
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam);
                return;
            }

            TargetDevice.PositionResetForJog();

        }

        /// <summary>
        /// 原点復帰処理
        /// </summary>
        private void ExecutePositionResetForStepCommand() {
            if (TargetDevice == null) {
                return;
            }

            if (!PreJogStart()) {
                // RAM書き込み失敗
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam);
                return;
            }

            TargetDevice.PositionResetForStep();
        }

        /// <summary>
        /// CW回転命令処理
        /// </summary>
        private void ExecuteMotorCwRotateCommand() {
            if (TargetDevice == null) {
                return;
            }

            // When the write fails, the motor is not moved and IsStartRotateMotor stays unchanged.
            if (!PreJogStart()) {
                // RAM書き込み失敗
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam);
                return;
            }
            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = true;
            }
            // The CW command calls Jog with Minus and the CCW command calls it with Plus.
            // IsNoLimit only changes the boolean passed to Jog, false when set and true otherwise.
            if (IsNoLimit)
            {
                TargetDevice.Jog(MotorRotateDirection.Minus, false);
            }
            else
            {
                TargetDevice.Jog(MotorRotateDirection.Minus, true);
            }
        }

        /// <summary>
        /// CCW回転命令処理
        /// </summary>
        private void ExecuteMotorCcwRotateCommand() {
            if (TargetDevice == null) {
                return;
            }

            if (!PreJogStart()) {
                // RAM書き込み失敗
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam);
                return;
            }

            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = true;
            }
            if (IsNoLimit)
            {
                TargetDevice.Jog(MotorRotateDirection.Plus, false);
            }
            else
            {
                TargetDevice.Jog(MotorRotateDirection.Plus, true);
            }
        }

        /// <summary>
        /// 緊急停止命令処理
        /// </summary>
        private void ExecuteMotorStopCommand() {
            if (TargetDevice == null) {
                return;
            }

            // The flag is cleared while holding the lock. Stop is sent only when the motor is not
            // IDLE, whereas MotorEmergencyStopCommandExecute sends Stop in every state.
            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = false;
                if (TargetDevice.State != MotorStatus.IDLE)
                {
                    TargetDevice.Stop();
                }
            }
        }

        /// <summary>
        ///     一時停止/再開を実行する。
        /// </summary>
        private void ExecuteMotorPauseResumeCommand() {
            if (TargetDevice == null)
            {
                return;
            }
            // One button toggles between pause and resume, chosen by the motor's IsPausing flag.
            if (targetDevice.IsPausing) {
                ResumeResult result = targetDevice.Resume();
                if (result != ResumeResult.Success) {
                    switch (result)
                    {
                        // Only the two step range errors get a user message; any other failed
                        // result is written to the log alone.
                        case ResumeResult.ErrorStepMovementMax:
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorStepMovementMax);
                            break;
                        case ResumeResult.ErrorStepMovementMin:
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorStepMovementMin);
                            break;
                        default:
                            P7Log.Print(P7LogTypes.Abnormal, $"Resume failure r:{result}");
                            break;
                    }
                }
            }
            else {
                targetDevice.Pause();
            }
        }

        /// <summary>
        /// 回転命令操作実施可否判断処理
        /// </summary>
        /// <param name="isPositionReset">原点復帰</param>
        /// <returns>判定結果</returns>
        private bool CheckRotateCommandExecute(bool isPositionReset = false) {
            if (TargetDevice == null) {
                return false;
            }

            // When the amplifier reports an alarm, the clear dialog is started and the command is
            // refused. A null parent counts as no alarm.
            if (WelvarexManager.Instance.GetParent(TargetDevice)?.HasAlarm() ?? false) {
                ClearAlarmProcess();
                return false;
            }

            if (!isPositionReset) {
                // Jog mode and position reset skip the step checks: the step distance must not be
                // 0, and MovementMax must be greater than MovementMin.
                if (RunMode != TrialRunMode.JOG) {

                    if (TargetDevice.Movement == 0) {
                        // 移動量0エラー
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorMovementSettingZero);
                        return false;
                    }

                    if (TargetDevice.MovementMax <= TargetDevice.MovementMin) {
                        // 開始位置が終了位置より小さいエラー 
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorMovementRangeSetting);
                        return false;
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// CW回転(Step回転)
        /// </summary>
        private void MotorStepRotatePlusCommandExecute() {
            MotorStepRotateStart(MotorRotateDirection.Plus);
        }

        /// <summary>
        /// CCW回転(Step回転)
        /// </summary>
        private void MotorStepRotateMinusCommandExecute() {
            MotorStepRotateStart(MotorRotateDirection.Minus);
        }

        /// <summary>
        /// Step回転実行
        /// </summary>
        /// <param name="direction">回転方向</param>
        private void MotorStepRotateStart(MotorRotateDirection direction) {
            if (TargetDevice == null) {
                return;
            }
            // The flag is set before the checks. A failed check returns early and leaves the flag
            // set to true.
            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = true;
            }
            // The general checks run first, so an alarm or bad range settings stop the move before
            // the direction-specific check.
            if (!CheckRotateCommandExecute() || !CheckStepRotate(direction)) {
                return;
            }

            if (!PreJogStart()) {
                // RAM書き込み失敗
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam);
                return;
            }

            // A continuous run turns into a round trip starting in the given direction; otherwise
            // a single step moves the motor by Movement.
            if (TargetDevice.IsContinuousRun) {
                // 連続往復運転
                targetDevice.RoundTrip(direction);
            }
            else {
                // 片道運転
                TargetDevice.Step(direction);
            }
        }

        /// <summary>
        /// 緊急停止命令(Step回転)
        /// </summary>
        private void MotorEmergencyStopCommandExecute() {
            if (TargetDevice == null) {
                return;
            }

            lock (lockStartRotateMotor)
            {
                IsStartRotateMotor = false;
                TargetDevice.Stop();
            }
        }

        /// <summary>
        /// Step回転操作実施可否判定処理
        /// </summary>
        /// <param name="direction">回転方向</param>
        /// <returns>判定結果(false:エラーあり)</returns>
        private bool CheckStepRotate(MotorRotateDirection direction) {

            if (direction == MotorRotateDirection.Plus) {
                // A plus move has to end at or below MovementMax. For example, with
                // CurrentPosition 100, Movement 50 and MovementMax 120, 150 exceeds 120 and an
                // error is shown.
                if (TargetDevice.CurrentPosition + TargetDevice.Movement > TargetDevice.MovementMax) {
                    // CW回転移動量エラー
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorStepMovementMax);
                    return false;
                }
            }
            else {
                // A minus move has to end at or above MovementMin. For example, with position 30,
                // Movement 50 and MovementMin 0, the result -20 is rejected.
                if (TargetDevice.CurrentPosition - TargetDevice.Movement < TargetDevice.MovementMin) {
                    // CCW回転移動量エラー
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorStepMovementMin);
                    return false;
                }
            }

            return true;
        }
        #endregion

        #region Method - General

        /// <summary>
        /// モータをServoオン するタスクを実行する。
        /// <param name="isServoOn">true:サーボオンon false:サーボオフにする</param>
        /// </summary>
        private async void ServoSwitch(bool isServoOn) {
            if (TargetDevice == null)
            {
                return;
            }
            // The servo state before the switch is kept, so the steps after the await can tell
            // whether it really changed.
            bool before = IsServoOn;
            // Task.Run returns the Dispatcher.Invoke call to the UI thread, so ServoSwitchExcute
            // and its dialogs run on the UI thread. This method resumes after the await once the
            // result is back.
            var result = await Task.Run(() => Application.Current.Dispatcher.Invoke(
                () => ServoSwitchExcute(isServoOn)));
            // A failed or cancelled servo-off request falls back to turning off all servos through
            // ServoController.
            if (result == false && isServoOn == false)
            {
                ServoController.ServoOffExecuteAll();
            }
            if (IsServoOn == false) {
                IsRoundTripRotation = false;
            }
            // The page returns to the limit setting screen only on a real change from on to off.
            if (before != IsServoOn && !IsServoOn)
            {
                // 画面が裏になってもサーボオフになったら制限設定画面に戻る
                BackToLimitSettingCommand?.Execute(null);
            }

            // Listeners are told about any real change of state, whether to on or to off.
            if (before != IsServoOn)
            {
                ChangeServoStateEventHandler?.Invoke(this, null);
            }
        }

        /// <summary>
        /// モータをServoオン するタスクを実行する。
        /// <param name="isServoOn">true:サーボオンon false:サーボオフにする</param>
        /// </summary>
        public bool ServoSwitchExcute(bool isServoOn)
        {
           
            // Servo on needs the device to be online. Servo off continues even when the device is
            // offline, and the offline case is reported after ServoOFF.
            if (TargetDevice.IsOnline == false && isServoOn)
            {
                return false;
            }

            ServoAmp amp = WelvarexManager.Instance.GetParent(TargetDevice);

            // アラートがある場合、クリアしてみる
            if (amp != null && amp.HasAlarm()) {
                // ClearAlarmProcess is async void and returns while its dialog or wait is still
                // running. The loop sleeps 50 ms and pumps the dispatcher each turn, so the dialog
                // and the continuation can run until the shared result leaves -1.
                ClearAlarmProcess();
                while (clearAlarmProcessResult == -1) {
                    System.Threading.Thread.Sleep(50);
                    DoEvents();
                }
                // Any result other than 0 (failed clear or user refusal) stops the switch.
                if (clearAlarmProcessResult != 0) {
                    return false;
                }
            }

            // 他ソフトでServoOnしているかチェック
            if (TargetDevice.IsForceOutput && isServoOn) {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorAlreadyServoOn);
                return false;
            }

            // For a network amplifier, the user is asked whether to enable servo on through the
            // network. When the user answers anything other than Yes, the method does not stop and
            // goes on to the next confirmation.
            if (amp.CheckCanExecuteNetworkServoOn() == FftServoOnOffErrorType.NetworkTypeCheckError && isServoOn)
            {
                if(MessageDialog.ShowDialog(MessageDialog.MessageTypes.Question, Resources.MsgServoOnForIsNetworkAmp)==MessageBoxResult.Yes)
                {
                    if (!amp.ChangeServoOnEnable())
                    {
                        // Log text is kept as written.
                        P7Log.Print(P7LogTypes.Abnormal, "Pr7.99のbit 0を1にできませんでした。");
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteAllowNetworkAccess);
                        return false;
                    }
                }
            }

            // Starts as Yes, so servo off needs no confirmation. Only servo on asks the user
            // first.
            MessageBoxResult result = MessageBoxResult.Yes;
            // ServoOn時はに確認ダイアログ
            if (isServoOn) {
                result = MessageDialog.ShowDialog(MessageDialog.MessageTypes.Question, string.Format(Resources.MsgWarningServoOnOffOperation, DisplayName));
            }

            if (result != MessageBoxResult.Yes) {
                // Declining returns true, so ServoSwitch does not take the servo-off fallback. The
                // state is unchanged, so no navigation or change event follows.
                return true;
            }
            // ServoOn動作
            if (isServoOn) {
                // ServoON sets errorType through ref. Each known error type maps to its own
                // message; an unmatched type shows an empty message.
                Motor.ServoOnError errorType = Motor.ServoOnError.Unconnected;
                if (!TargetDevice.ServoON(ref errorType)) {
                    // ServoOn失敗
                    var display = string.Empty;
                    if (errorType == Motor.ServoOnError.Unconnected)
                    {
                        display = Resources.MsgErrorServoOn;
                    }
                    else if(errorType == Motor.ServoOnError.Used)
                    {
                        display = Resources.MsgErrorServoOnUsed;
                    }
                    else if(errorType == Motor.ServoOnError.NotServoReady)
                    {
                        display = Resources.MsgErrorServoOnNotServoReady;
                    }
                    else if (errorType == Motor.ServoOnError.ExternalServoOn)
                    {
                        display = Resources.MsgErrorAlreadyServoOn;
                    }
                    else if(errorType == Motor.ServoOnError.RS485Error)
                    {
                        display = Resources.MsgErrorServoOnRs485Error;
                    }
                    else if (errorType == Motor.ServoOnError.CommandError)
                    {
                        display = Resources.MsgErrorServoOnCommandError;
                    }
                    else if (errorType == Motor.ServoOnError.ModeError)
                    {
                        display = Resources.MsgErrorServoOnModeError;
                    }
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error,display);
                    return false;
                }
            }
            else {
                // ServoOff動作
                TargetDevice.ServoOFF();
                // After ServoOFF, an offline device gets a disconnection message, but the method
                // still returns true.
                if (TargetDevice.IsOnline == false) {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error,Resources.MsgDisconnectedServoOff);
                }
            }
           
            return true;
        }

        /// <summary>
        /// アラートのクリア処理(メッセージ表示も行う)
        /// </summary>
        private async void ClearAlarmProcess() {
            if (TargetDevice == null)
            {
                return;
            }

            // アラートがある場合、クリアするか確認
            MessageBoxResult result = MessageDialog.ShowDialog(MessageDialog.MessageTypes.Question, Resources.MsgContactUserForClearingAlarm);

            // The alarm numbers are read before clearing, because a successful clear would change
            // them. They decide below whether the follow-up message appears.
            int alarmMain = WelvarexManager.Instance.GetParent(TargetDevice)?.AlarmNoMain ?? 0;
            int alarmSub = WelvarexManager.Instance.GetParent(TargetDevice)?.AlarmNoSub ?? 0;
            bool canClear = false;
            bool clearResult = false;

            // Reset to pending only after the first dialog is closed. ServoSwitchExcute waits on
            // this value.
            clearAlarmProcessResult = -1;

            // はいを選択した場合、アラートをクリアする
            if (result == MessageBoxResult.Yes) {
                // GetParent is called without a null check here. The check in
                // CheckRotateCommandExecute and ServoSwitchExcute runs first, so the amplifier is
                // known there.
                clearResult = WelvarexManager.Instance.GetParent(TargetDevice).ClearAlarm();

                if (clearResult) {
                    // アラートが解除されたか確認
                    GetWindowVm()?.ShowSplash(Resources.MsgClearingAlarm);
                    // On a worker thread while the splash is shown: the elapsed time measured here
                    // is close to 0, so the thread sleeps for about WaitClearTime. It then reads
                    // the alarm state again, including the isForceAlarm flag, and sets canClear
                    // from that check.
                    await Task.Run(() => {
                        var currentTime = DateTime.Now;
                        TimeSpan difference = DateTime.Now - currentTime;
                        if (difference.TotalMilliseconds < WaitClearTime)
                        {
                            System.Threading.Thread.Sleep(WaitClearTime - (int)difference.TotalMilliseconds);
                        }
                        bool isForceAlarm = false;
                        if ((WelvarexManager.Instance.GetParent(TargetDevice)?.HasAlarm(ref isForceAlarm) ?? false) &&
                        isForceAlarm == false)
                        {
                            canClear = true;
                        }
                    });
                    GetWindowVm()?.CloseSplash();
                }
                // Outcome 0 needs both a successful clear request and canClear set after the wait.
                // Any other combination gives 1.
                if (canClear && clearResult) {
                    // 解除された
                    clearAlarmProcessResult = 0;
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgAlarmClearSuccess);

                    // アラームがAl-38のサブ番が1だった場合,メッセージを表示する。
                    if (alarmMain == 38 && alarmSub == 1) {
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgDrivingProhibitedOperation);
                    }
                }
                else {
                    // 解除されなかった
                    clearAlarmProcessResult = 1;
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgFailedClearAlarm);
                }
            }
            else {
                // いいえを選択した場合、サーボオンしない
                clearAlarmProcessResult = 2;
            }
        }

        /// <summary>
        /// オンライン状態を監視する
        /// </summary>
        private void CheckOnline(object sender, PollingEventArgs e) {
            if (TargetDevice == null) {
                return;
            }

            // Only a change from online to offline returns to the limit setting screen, which runs
            // on the UI thread through the dispatcher. A device that stays offline triggers it
            // once.
            if (isPrevOnline && !TargetDevice.IsOnline) {
                Application.Current.Dispatcher.Invoke(new Action(delegate
                {
                    // 画面が裏になってもオフラインになったら制限設定画面に戻る
                    BackToLimitSettingCommand?.Execute(null);
                }));
            }
            isPrevOnline = TargetDevice.IsOnline;
        }

        /// <summary>
        /// モータの回転状況を監視する。
        /// </summary>
        private void CheckRotating(object sender, PollingEventArgs e) {
            // Runs every 100 ms while the page is shown, so the button states follow position and
            // motor state without any change event from the motor.
            OnPropertyChanged(() => IsEnableCcwRotate);
            OnPropertyChanged(() => IsEnableCwRotate);
            OnPropertyChanged(() => IsEnableSetting);
        }

        /// <summary>
        ///     Servoの励磁/非励磁を伝えるイベント。
        /// </summary>
        /// <param name="sender">イベントの発行者</param>
        /// <param name="isServoOn">ONの場合true, OFFの場合false</param>
        private void ServoStateChangeEvent(object sender, bool isServoOn) {
            // String names are used here; they have to match the property names exactly for the
            // bindings to update.
            OnPropertyChanged("IsServoOn");
            OnPropertyChanged("DisplayState");
            OnPropertyChanged("DisplayStateText");
        }

        /// <summary>
        ///     ServoOFF時に発行されるイベント。
        /// </summary>
        /// <param name="sender">イベントの発行者</param>
        /// <param name="isServoOn">ONの場合true, OFFの場合false</param>
        /// <param name="showsMessage">メッセージ表示有無</param>
        private void ServoOffEvent(object sender, bool isServoOn, bool showsMessage) {
            if (isEnableRegistEvent == false) {
                return;
            }

            // The servo state is re-raised and the round trip is cleared before the amplifier
            // lookup, so both happen even when no amplifier is found.
            OnPropertyChanged(() => IsServoOn);

            IsRoundTripRotation = false;
            ServoAmp amp = WelvarexManager.Instance.GetParent(TargetDevice);
            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "amp is null");
                return;
            }
            if (showsMessage == true)
            {
                string message = string.Empty;
                // Z-phase search mode selects a different disconnection text.
                if (TargetDevice.IsZPhaseSearchMode == true)
                {
                    message = Resources.MsgDisconnectedServoOff2;
                }
                else
                {
                    message = Resources.MsgDisconnectedServoOff;
                }
                // Every UI action here goes through Dispatcher.Invoke, so the handler works
                // whichever thread raises the event. The order is: message, then return to limit
                // setting, then the alarm dialog.
                Application.Current.Dispatcher.Invoke(new Action(delegate
                {
                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, message);
                }));
            }
            
            Application.Current.Dispatcher.Invoke(new Action(delegate
            {
                // 画面が裏になってもサーボオフになったら制限設定画面に戻る
                BackToLimitSettingCommand?.Execute(null);
            }));

            // アラート発生しているか確認
            if (amp.HasAlarm()) {
                Application.Current.Dispatcher.Invoke(new Action(delegate
                {
                    ShowAlarmAndWarningDialogCommand?.Execute(amp);
                }));
            }
        }

        /// <summary>
        /// WPF でアプリケーションの UI が長時間実行されているタスクによって処理がブロックされないようにする
        /// </summary>
        private void DoEvents() {
            // Dispatcher に処理を依頼する DispatcherFrame と コールバック関数を用意する
            var frame = new DispatcherFrame();
            // The callback ends the nested frame. Because it is queued at Background priority, all
            // pending work of higher priority runs first.
            var callback = new DispatcherOperationCallback((obj) => {
                // Continue プロパティに false が設定されるとメッセージポンプが止まるのでDispatcher が詰まっているメッセージも含めて処理が行われる
                ((DispatcherFrame)obj).Continue = false;
                return null;
            });

            // background の優先度でコールバックを登録
            var dispatcher = Dispatcher.CurrentDispatcher;
            // PushFrame blocks in a nested message loop until the callback sets Continue to false.
            // Queued dialogs and async continuations get to run while the caller's loop is still
            // waiting.
            dispatcher.BeginInvoke(DispatcherPriority.Background, callback, frame);
            // Dispatcher に処理を依頼
            Dispatcher.PushFrame(frame);
        }

        private bool WriteParameterAtDiff(int assortment, int no, long value, bool isNeedUpdateDysplayParam = false) {
            // The target parameter is looked up by assortment and number in the device's setting
            // parameters. A missing parameter or a missing amplifier gives false, which
            // PreJogStart treats as a write failure.
            Parameter parameter = TargetDevice.SettingParameters.FirstOrDefault(p => p.Assrotment == assortment && p.No == no);

            if (parameter == null) {
                return false;
            }

            // The amplifier is found here through a different manager's GetParent than in the rest
            // of this class.
            ServoAmp amp = SampleProject.Model.Managers.PanatermManager.Instance.GetParent(TargetDevice);

            if (amp == null) {
                return false;
            }

            // The success of the RAM write is returned as reported by the amplifier.
            return amp.WriteParameterToRAM(parameter, value, isNeedUpdateDysplayParam);
        }

        /// <summary>
        /// Runs when the over-speed parameter changes; only the speed warning depends on it.
        /// </summary>
        private void OverSpeedLevelChanged(Parameter param) {
            OnPropertyChanged(() => IsWarningSpeedSetting);
        }
        #endregion

        #region Method - General - Enum

        /// <summary>
        /// Both outputs start at 0. They stay 0 when the type has no entry, or when the over-speed
        /// lookup has no amplifier and returns null.
        /// </summary>
        private void GetAssortmentNo(ProtectionFunctionType type, out int assortment, out int no) {
            assortment = 0;
            no = 0;

            ServoAmp amp = WelvarexManager.Instance.GetParent(TargetDevice);

            // Fixed pairs: MotorWorkingRange gives 5 and 12, PositionDeviationExcess 5 and 14,
            // PositionErrorExcess 0 and 14, OverloadLevel 5 and 4. The table is built on every
            // call.
            Dictionary<ProtectionFunctionType, Func<ServoAmp, Tuple<int, int>>> dic = new Dictionary<ProtectionFunctionType, Func<ServoAmp, Tuple<int, int>>>() {
                { ProtectionFunctionType.MotorWorkingRange, ampArg => Tuple.Create(5, 12) },
                { ProtectionFunctionType.PositionDeviationExcess, ampArg => Tuple.Create(5, 14) },
                { ProtectionFunctionType.PositionErrorExcess, ampArg => Tuple.Create(0, 14) },
                { ProtectionFunctionType.OverloadLevel, ampArg => Tuple.Create(5, 4) },
                { ProtectionFunctionType.OverSpeedLevel, ampArg => {
                    if (ampArg == null) {
                        return null;
                    }

                    // The over-speed pair depends on the amplifier's product number. It comes from
                    // the trial parameter entry of the OverSpeedLevel type, split into assortment
                    // and number, and falls back to 5 and 13 when no entry is found.
                    TrialParameter trialParameter = WelvarexManager.Instance.GetTrialParameterDB(ampArg.ProductNo)?.Find(p => p.Type == TrialParameterType.OverSpeedLevel);

                    if (trialParameter == null) {
                        return Tuple.Create(5, 13);
                    }

                    return Tuple.Create(Parameter.GetAnssrotment(trialParameter.ParameterId), Parameter.GetNo((trialParameter.ParameterId)));
                } }
            };

            Func<ServoAmp, Tuple<int, int>> func;

            if (!dic.TryGetValue(type, out func)) {
                return;
            }

            Tuple<int, int> result = func(amp);

            if (result == null) {
                return;
            }

            assortment = result.Item1;
            no = result.Item2;
        }

        /// <summary>
        /// 速度上限値を計算に必要なパラメータの値が変わったらプロパティを更新する
        /// </summary>
        private void UpdateParameterForElectronicGear(List<Parameter> parameters) {
            // Nothing is refreshed when there is no device or the changed list is null or empty.
            if (TargetDevice == null || parameters == null || parameters.Count == 0) {
                return;
            }

            ServoAmp amp = WelvarexManager.Instance.GetParent(TargetDevice);

            if (amp == null) {
                return;
            }

            Dictionary<RelatedParameterType, Parameter> dic = amp.ElectronicGearSetting.GetRelatedParameters(parameters);
            // Refreshes only when at least one changed parameter is among those the electronic
            // gear setting uses for the limits.
            if (dic == null || !(dic.Any(x => x.Value != null))) {
                return;
            }

            UpdateLimitValueProperties();
        }

        /// <summary>
        /// 関連するプロパティを更新する
        /// </summary>
        private void UpdateLimitValueProperties() {
            // Limits and their visibility are re-raised first, then the over-limit messages that
            // depend on them.
            OnPropertyChanged(() => SpeedLimit);
            OnPropertyChanged(() => JogSpeedTimeLimit);
            OnPropertyChanged(() => StepSpeedTimeLimit);
            OnPropertyChanged(() => IsVisibleSpeedLimit);
            OnPropertyChanged(() => IsVisibleJogSpeedTimeLimit);
            OnPropertyChanged(() => IsVisibleStepSpeedTimeLimit);

            UpdateLimitErrorMessageProperties();
        }

        /// <summary>
        /// 制限値をオーバーしているかのプロパティを更新する
        /// </summary>
        private void UpdateLimitErrorMessageProperties() {
            // Each of these getters compares against the limits, so they are re-raised whenever a
            // speed, a time, the mode or a limit changes.
            OnPropertyChanged(() => IsViewReduceSpeedForLimit);
            OnPropertyChanged(() => IsViewIncreaseSpeedTimeForLimit);
            OnPropertyChanged(() => IsViewElectoricGearHigher);
        }

        private long GetSpeedTimeLimit() {
            // Any mode other than JOG uses the step limit.
            if (RunMode != TrialRunMode.JOG) {
                return StepSpeedTimeLimit;
            }

            return JogSpeedTimeLimit;
        }
        #endregion

        #region Properties - General

        /// <summary>
        /// Useful for updating various properties at once
        /// </summary>
        private void UpdateProperties() {
            // Called after a device change and on Shown. It ends with UpdateLimitValueProperties,
            // so the limits and the over-limit messages are refreshed too.
            OnPropertyChanged(() => TargetDevice);
            OnPropertyChanged(() => IsServoOn);
            OnPropertyChanged(() => OverSpeedLevel);
            OnPropertyChanged(() => OverloadLevel);
            OnPropertyChanged(() => MotorWorkingRange);
            OnPropertyChanged(() => PositionDeviationExcess);
            OnPropertyChanged(() => IsEnableCwRotate);
            OnPropertyChanged(() => IsEnableCcwRotate);
            OnPropertyChanged(() => IsEnableSetting);
            OnPropertyChanged(() => IsContinuousRun);
            OnPropertyChanged(() => JogSpeed);
            OnPropertyChanged(() => JogSpeedTime);
            OnPropertyChanged(() => StepSpeed);
            OnPropertyChanged(() => StepSpeedTime);
            OnPropertyChanged(() => IsWarningSpeedSetting);
            OnPropertyChanged(() => DisplayName);
            UpdateLimitValueProperties();
        }
        #endregion


        #region Etc

        /// <summary>
        /// 対応しているアンプ情報の取得
        /// </summary>
        /// <returns>アンプ情報</returns>
        private ServoAmp GetServoAmp() {
            // Used by the display and limit properties. It returns null when no edited amplifier
            // contains the device.
            if (TargetDevice == null) {
                return null;
            }

            // Looks up the amplifier among edited devices by child membership; other members use
            // WelvarexManager.GetParent instead.
            return WelvarexManager.Instance.EditDevices.Where(x => x != null && x.Childs.Contains(TargetDevice)).FirstOrDefault();
        }

        /// <summary>
        ///     Gets whether true or false can be displayed.
        /// </summary>
        private bool IsVisibleSpeedErrorMessage() {
            if (TargetDevice == null) {
                return false;
            }

            ServoAmp servoAmp = WelvarexManager.Instance.GetParent(TargetDevice);
            if (servoAmp == null) {
                return false;
            }

            // Speed error messages are hidden for series with 64-bit speed calculation, and also
            // when there is no device or no parent amplifier. Every other bit width shows them.
            if (SeriesInfo.Instance.GetSpeedCalcBits(servoAmp.ProductNo, servoAmp.VersionInfo) == 64) {
                return false;
            }

            return true;
        }

        #endregion

        #region NestedType

        /// <summary>
        /// Byte-backed mode of the page. Code here tests only for JOG, so STEP and any future value
        /// take the step branch.
        /// </summary>
        public enum TrialRunMode : byte {
            JOG,
            STEP,
        }

        #endregion
    }
}
