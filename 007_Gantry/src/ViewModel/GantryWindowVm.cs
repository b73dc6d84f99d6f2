/*
 * Acts as the view model of the gantry window. For the torque function it owns the adjustment,
 * axis-control and homing pages; for the position function it owns one page per axis. It exposes
 * live amplifier state read through GantryManager.Instance. Setting ConnectType starts background
 * loops that poll connection and axis state, reconnect lost amplifiers and push property changes;
 * every loop stops once abortReq becomes true, which the close checks and error paths set. Saving
 * goes through CreateGntFile and SaveFile, loading through CheckLoadFile then SetLoadedData, and
 * gntFileOrg is the baseline IsEdited compares against. Amplifier writes follow AmpRAMSync: edits
 * reset it to NotSync, a RAM write moves it to SyncRAM, and only then may an EEPROM write move it
 * to SyncRAM_SyncEEP.
 */
using DelegateCommand = Gantry.Common.DelegateCommand;
using Gantry.Model;
using Gantry.View.Dialogs;
using Gantry.ViewModel.Dialogs;
using Gantry.ViewModel.Pages;
using Microsoft.Win32;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Windows;
using Gantry.View;
using static Gantry.ViewModel.Dialogs.GantryFunctionSelectDialogVm;
using static Gantry.ViewModel.Dialogs.GantryStartDialogVm;
using static Gantry.Types.Enums;
using SolveRex;
using SolveRex.ViewModel;

namespace Gantry.ViewModel
{
    public class GantryWindowVm : ViewModelBase
    {
        /// <summary>
        /// Dialogs and window closing are requested through these events rather than shown here, so
        /// the view decides how to display them. ShowMessageDialog reads the pressed button back
        /// from the args object the handler fills in, so handlers must complete before returning.
        /// </summary>
        public event EventHandler<ShowMessageArgs>? ShowSplashDialogEvent;
        public event EventHandler<EventArgs>? CloseSplashDialogEvent;
        /// <summary>
        /// The bool argument is true only for the user's exit command. It is false for every error,
        /// abort or loop-end path in this class.
        /// </summary>
        public event EventHandler<bool>? CloseWindowEvent;
        public event EventHandler<ShowMessageArgs>? ShowMessageDialogEvent;
        public event EventHandler<GantryCommentDialog>? SetGantryCommentDialogOwnerEvent;
        /// <summary>
        /// Raised from MonitoringConnectState through the dispatcher when either axis is found
        /// disconnected while the adjustment page button is checked.
        /// </summary>
        public event EventHandler<EventArgs>? DetectConnectErrorForAdjustEvent;

        #region コマンド消防

        /// <summary>
        /// UpdateButtonEnabled refreshes the file and amplifier commands together. The two
        /// alarm-clear commands are refreshed only in the torque branch of the ConnectType setter.
        /// The page commands have no can-execute check.
        /// </summary>
        public DelegateCommand CommentCommand { get; private set; }

        public DelegateCommand ReadCommand { get; private set; }

        public DelegateCommand WriteCommand { get; private set; }

        public DelegateCommand WriteEEPCommand { get; private set; }

        public DelegateCommand ExitCommand { get; private set; }

        public DelegateCommand LoadCommand { get; private set; }

        public DelegateCommand SaveCommand { get; private set; }

        public DelegateCommand ShowAdjustmentPageCommand { get; private set; }

        public DelegateCommand ShowAxisControlPageCommand { get; private set; }

        public DelegateCommand ShowHomingOperationPageCommand { get; private set; }

        public DelegateCommand ShowAxis1PageCommand { get; private set; }

        public DelegateCommand ShowAxis2PageCommand { get; private set; }

        public DelegateCommand AlarmClearCommandAxis1 { get; private set; }

        public DelegateCommand AlarmClearCommandAxis2 { get; private set; }
        #endregion

        #region Property
        public string Comment { get; set; } = string.Empty;
        public bool IsCheckedAdjustment { get; set; } = true;
        public bool IsCheckedAxis1 { get; set; } = true;

        /// <summary>
        /// Visible only while the torque function is selected. The property has no setter, so
        /// SelectedFunction raises its change notice.
        /// </summary>
        public Visibility MenuMonitorAreaVisibility
        {
            get
            {
                if (this.SelectedFunction == Dialogs.GantryFunctionSelectDialogVm.FunctionTypes.Torque)
                    return Visibility.Visible;
                else
                    return Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Axis1 and Axis2 hold device identity (model, serial, product name, CPU versions). That
        /// identity is used for reconnecting, for file comparison and for the version check. An
        /// offline load replaces both with the devices stored in the file.
        /// </summary>
        private Device axis1 = new Device();
        public Device Axis1
        {
            get { return axis1; }
            set
            {
                axis1 = value;
                OnPropertyChanged(() => Axis1);
            }
        }

        private Device axis2 = new Device();
        public Device Axis2
        {
            get { return axis2; }
            set
            {
                axis2 = value;
                OnPropertyChanged(() => Axis2);
            }
        }

        /// <summary>
        /// These pass-through getters read the amplifier communication objects on every access. The
        /// monitoring loops raise their change notices so bindings re-read them.
        /// </summary>
        public bool IsConnectedAxis1   // 接続状態
        {
            get { return GantryManager.Instance.Axis1.IsConnected; }
        }
        public bool IsConnectedAxis2   // 接続状態
        {
            get { return GantryManager.Instance.Axis2.IsConnected; }
        }
        public bool IsServoOnAxis1     // サーボ状態
        {
            get { return GantryManager.Instance.Axis1.IsServoOn; }
        }
        public bool IsServoOnAxis2     // サーボ状態
        {
            get { return GantryManager.Instance.Axis2.IsServoOn; }
        }

        public AlarmStateTypes AlarmStateAxis1  // アラーム状態
        {
            get { return GantryManager.Instance.Axis1.AlarmState; }
        }

        public AlarmStateTypes AlarmStateAxis2  // アラーム状態
        {
            get { return GantryManager.Instance.Axis2.AlarmState; }
        }

        /// <summary>
        /// Last position that was read successfully, returned while reads fail. It is 0 until the
        /// first good read.
        /// </summary>
        private int previousPositionAxis1 = 0;
        /// <summary>
        /// 前回正常値
        /// </summary>
        public int PositionAxis1  // 位置情報
        {
            get
            {
                var position = GantryManager.Instance.TestRun1.Position;

                if (position == null)
                {
                    IsPositionErrorAxis1 = true;
                    OnPropertyChanged(() => IsPositionErrorAxis1);
                    return previousPositionAxis1;
                }
                else
                {
                    IsPositionErrorAxis1 = false;
                    OnPropertyChanged(() => IsPositionErrorAxis1);
                    return previousPositionAxis1 = position.Value;
                }
            }
        }

        private int previousPositionAxis2 = 0;
        /// <summary>
        /// 前回正常値
        /// </summary>
        public int PositionAxis2  // 位置情報
        {
            get
            {
                var position = GantryManager.Instance.TestRun2.Position;

                if (position == null)
                {
                    IsPositionErrorAxis2 = true;
                    OnPropertyChanged(() => IsPositionErrorAxis2);
                    return previousPositionAxis2;
                }
                else
                {
                    IsPositionErrorAxis2 = false;
                    OnPropertyChanged(() => IsPositionErrorAxis2);
                    return previousPositionAxis2 = position.Value;
                }
            }
        }

        /// <summary>
        /// Written only as a side effect of the position getters. The private setters leave no
        /// other writer.
        /// </summary>
        public bool IsPositionErrorAxis1 { get; private set; }
        public bool IsPositionErrorAxis2 { get; private set; }


        public bool IsAtHomeAxis1  // 原点出し完了状態
        {
            get { return GantryManager.Instance.Axis1.IsAtHome; }
        }

        public bool IsAtHomeAxis2  // 原点出し完了状態
        {
            get { return GantryManager.Instance.Axis2.IsAtHome; }
        }

        public bool MagneticPolePosEsAxis1  // 磁極位置推定完了状態
        {
            get { return GantryManager.Instance.Axis1.MagneticPolePosEs; }
        }

        public bool MagneticPolePosEsAxis2  // 磁極位置推定完了状態
        {
            get { return GantryManager.Instance.Axis2.MagneticPolePosEs; }
        }

        private double previousTorqueAxis1 = 0;
        /// <summary>
        /// 前回正常値
        /// </summary>
        public double TorqueAxis1  // トルク指令値
        {
            get
            {
                var torque = GantryManager.Instance.Axis1.Torque;

                if (torque == null)
                {
                    IsTorqueErrorAxis1 = true;
                    OnPropertyChanged(() => IsTorqueErrorAxis1);
                    return previousTorqueAxis1;
                }
                else
                {
                    IsTorqueErrorAxis1 = false;
                    OnPropertyChanged(() => IsTorqueErrorAxis1);
                    return previousTorqueAxis1 = torque.Value;
                }
            }
        }

        private double previousTorqueAxis2 = 0;
        /// <summary>
        /// 前回正常値
        /// </summary>
        public double TorqueAxis2  // トルク指令値
        {
            get
            {
                var torque = GantryManager.Instance.Axis2.Torque;

                if (torque == null)
                {
                    IsTorqueErrorAxis2 = true;
                    OnPropertyChanged(() => IsTorqueErrorAxis2);
                    return previousTorqueAxis2;
                }
                else
                {
                    IsTorqueErrorAxis2 = false;
                    OnPropertyChanged(() => IsTorqueErrorAxis2);
                    return previousTorqueAxis2 = torque.Value;
                }
            }
        }

        /// <summary>
        /// Like the position flags, these change only when the torque getters are read.
        /// </summary>
        public bool IsTorqueErrorAxis1 { get; private set; }
        public bool IsTorqueErrorAxis2 { get; private set; }

        /// <summary>
        /// Live polarity from the amplifier; null when it is unavailable. SaveFile and
        /// SetLoadedData treat a null axis 2 polarity as a failed read.
        /// </summary>
        public PolarityTypes? PolarityAxis1      // 方向
        {
            get { return GantryManager.Instance.Axis1.Polarity; }
        }

        /// <summary>
        /// Offline polarity is derived from the integer stored in the loaded file: 0 maps to Normal
        /// and any other value to Invert. Null, meaning no file was loaded offline, stays null.
        /// </summary>
        public PolarityTypes? PolarityAxis1Offline      // 方向
        {
            get
            {
                if (polarityAxis1Offline == null)
                    return null;

                return polarityAxis1Offline == 0 ? PolarityTypes.Normal : PolarityTypes.Invert;
            }
        }

        public PolarityTypes? PolarityAxis2      // 方向
        {
            get { return GantryManager.Instance.Axis2.Polarity; }
        }

        public PolarityTypes? PolarityAxis2Offline      // 方向
        {
            get
            {
                if (polarityAxis2Offline == null)
                    return null;

                return polarityAxis2Offline == 0 ? PolarityTypes.Normal : PolarityTypes.Invert;
            }
        }

        public int? HomeOffsetAxis1      // 原点補正値
        {
            get { return GantryManager.Instance.Axis1.HomeOffset; }
        }

        /// <summary>
        /// Offline home offset, shown as the stored number followed by a space and the command unit
        /// text. Without an offline file, a resource placeholder string is returned instead.
        /// </summary>
        public string HomeOffsetAxis1Offline
        {
            get
            {
                if (offsetAxis1Offline == null)
                    return Gantry.Properties.Resources.gantrywindowSetter_43Value;

                return offsetAxis1Offline.ToString() + " " + CommandUnit;
            }
        }

        public int? HomeOffsetAxis2      // 原点補正値
        {
            get { return GantryManager.Instance.Axis2.HomeOffset; }
        }

        public string HomeOffsetAxis2Offline
        {
            get
            {
                if (offsetAxis2Offline == null)
                    return Gantry.Properties.Resources.gantrywindowSetter_88Value;

                return offsetAxis2Offline.ToString() + " " + CommandUnit;
            }
        }


        public double? GearRatioDoubleAxis1
        {
            get { return GantryManager.Instance.Axis1.GearRatio; }
        }

        public double? GearRatioDoubleAxis2
        {
            get { return GantryManager.Instance.Axis2.GearRatio; }
        }

        /// <summary>
        /// Calls GetGearRatio on the axis before reading GearRatio, so every binding read refreshes
        /// the ratio before formatting it. A ratio below 0.001 shows the TooLittle text and one
        /// above 8000 shows TooLarge. Otherwise the ratio is rounded to four decimals with midpoint
        /// away from zero, so 10/3 displays as 3.3333.
        /// </summary>
        public string GearRatioStrAxis1    // 電子ギア比
        {
            get
            {
                GantryManager.Instance.Axis1.GetGearRatio();

                var gearRatio = GantryManager.Instance.Axis1.GearRatio;

                if (gearRatio < 0.001)
                {
                    return Gantry.Properties.Resources.TooLittle;
                }
                else if (gearRatio > 8000)
                {
                    return Gantry.Properties.Resources.TooLarge;
                }
                else
                {
                    var gearRatioString = Math.Round(gearRatio, 4, MidpointRounding.AwayFromZero);
                    return gearRatioString.ToString();
                }
            }
        }

        /// <summary>
        /// Applies the same 0.001 and 8000 limits to the ratio that SetLoadedData computed from the
        /// offline file. A null ratio means no file has been loaded offline and yields a
        /// placeholder text.
        /// </summary>
        public string GearRatioStrAxis1Offline    // 電子ギア比
        {
            get
            {
                if (gearRateAxis1Offline == null)
                    return Gantry.Properties.Resources.gantrywindowSetter_44Value;

                var gearRateAxis1 = gearRateAxis1Offline;

                if (gearRateAxis1 < 0.001)
                {
                    return Gantry.Properties.Resources.TooLittle;
                }
                else if (gearRateAxis1 > 8000)
                {
                    return Gantry.Properties.Resources.TooLarge;
                }
                else
                {
                    var gearRatioString = Math.Round((double)gearRateAxis1, 4, MidpointRounding.AwayFromZero);
                    return gearRatioString.ToString();
                }
            }
        }

        /// <summary>
        /// Axis 2 counterpart of GearRatioStrAxis1, with the same refresh call, limits and
        /// rounding.
        /// </summary>
        public string GearRatioStrAxis2    // 電子ギア比
        {
            get
            {
                GantryManager.Instance.Axis2.GetGearRatio();

                var gearRatio = GantryManager.Instance.Axis2.GearRatio;
                if (gearRatio < 0.001)
                {
                    return Gantry.Properties.Resources.TooLittle;
                }
                else if (gearRatio > 8000)
                {
                    return Gantry.Properties.Resources.TooLarge;
                }
                else
                {
                    var gearRatioString = Math.Round(gearRatio, 4, MidpointRounding.AwayFromZero);
                    return gearRatioString.ToString();
                }
            }
        }

        /// <summary>
        /// Offline axis 2 ratio formatted with the same limits and rounding as the live one.
        /// </summary>
        public string GearRatioStrAxis2Offline    // 電子ギア比
        {
            get
            {
                if (gearRateAxis2Offline == null)
                    return Gantry.Properties.Resources.gantrywindowSetter_90Value;

                var gearRateAxis2 = gearRateAxis2Offline;
                if (gearRateAxis2 < 0.001)
                {
                    return Gantry.Properties.Resources.TooLittle;
                }
                else if (gearRateAxis2 > 8000)
                {
                    return Gantry.Properties.Resources.TooLarge;
                }
                else
                {
                    var gearRatioString = Math.Round((double)gearRateAxis2, 4, MidpointRounding.AwayFromZero);
                    return gearRatioString.ToString();
                }
            }
        }

        public string AdjustmentState { get; set; }

        private bool onAdjustment = false;

        //Result画面を更新しないタイミングを判断するためのProperty（0.1秒ごとに更新した場合、処理が重くなる。）
        public bool OnAdjustment
        {
            get { return onAdjustment; }
            set
            {
                onAdjustment = value;
                OnPropertyChanged(() => onAdjustment);
            }
        }

        /// <summary>
        /// These flags mirror the page states. They are updated by the page event handlers, which
        /// raise the change notices themselves.
        /// </summary>
        public bool OnAxisControl { get; set; } = false;
        public bool OnHomingOperation { get; set; } = false;
        public bool IsServoOn { get; set; }
        public bool IsCheckedAxisControl { get; set; } = false;
        public bool IsCheckedHomingOperation { get; set; } = false;
        public bool IsCheckedAxis2 { get; set; } = false;
        public string CommandUnit { get { return Gantry.Properties.Resources.CommandUnit; } }

        /// <summary>
        /// Inter-axis limits used when a loaded file is older than version 10 and so stores no
        /// limits of its own.
        /// </summary>
        private readonly int fallbackTorqueDiffLimit = 50;
        private readonly int fallbackCmdPosErrorLimit = 50000;
        /// <summary>
        /// The page the window currently shows. Every assignment in this class is followed by an
        /// explicit CurrentPageVm change notice.
        /// </summary>
        public PageVMBase CurrentPageVm { get; set; }
        /// <summary>
        /// Created at field initialisation because, unlike the other pages, it needs no reference
        /// to this view model or to the adjustment page.
        /// </summary>
        private AxisControlPageVm axisControlPage = new AxisControlPageVm();

        private FunctionTypes selectedFunction;
        private AdjustmentPageVm adjustmentPage;
        private HomingOperationPageVm homingOperationPage;
        private LaserInterferometerPageVm axis1Page;
        private LaserInterferometerPageVm axis2Page;
        /// <summary>
        /// Baseline for IsEdited. It is set in the constructor, replaced by a copy after each load,
        /// and replaced by the saved file object after a successful save.
        /// </summary>
        private GntFile gntFileOrg;
        /// <summary>
        /// Stop flag shared by every monitoring loop. It is only ever set to true, so once it is
        /// set the running loops end, and any loop started later exits on its first check.
        /// </summary>
        private bool abortReq;
        /// <summary>
        /// Recorded from the most recent amplifier handled by ProcesseAfterConnectAmp. It selects
        /// the default message in GantryErrorClose.
        /// </summary>
        private bool interaxisCoordination;
        /// <summary>
        /// The offline fields are set only in the offline branch of SetLoadedData. They feed the
        /// *Offline display properties.
        /// </summary>
        private int? polarityAxis1Offline;
        private int? polarityAxis2Offline;
        private int? offsetAxis1Offline;
        private int? offsetAxis2Offline;
        private double? gearRateAxis1Offline;
        private double? gearRateAxis2Offline;

        private bool isOpenMonitorPanel = true;
        public bool IsOpenMonitorPanel
        {
            get { return this.isOpenMonitorPanel; }
            set
            {
                if (this.isOpenMonitorPanel != value)
                {
                    this.isOpenMonitorPanel = value;
                    OnPropertyChanged(() => IsOpenMonitorPanel);
                }
            }
        }

        private ConnectTypes connectType;
        public ConnectTypes ConnectType
        {
            get { return connectType; }
            set
            {
                // Torque function. Going Online starts the connection monitor and one state
                // monitor per axis (index 0 and 1) on the thread pool. Any value is forwarded to
                // the adjustment page, and the alarm-clear commands re-evaluate because they are
                // enabled only while online. SelectedFunction must be set before ConnectType,
                // since this branch choice reads it.
                if (this.SelectedFunction == Dialogs.GantryFunctionSelectDialogVm.FunctionTypes.Torque)
                {
                    if (value == ConnectTypes.Online)
                    {
                        Task.Run(() => MonitoringConnectState());
                        Task.Run(() => MonitoringAxisState(GantryManager.Instance.Axis1, 0));         // 監視スレッド開始
                        Task.Run(() => MonitoringAxisState(GantryManager.Instance.Axis2, 1));         // 監視スレッド開始
                    }

                    this.adjustmentPage.ConnectType = value;
                    connectType = value;
                    this.AlarmClearCommandAxis1.RaiseCanExecuteChanged();
                    this.AlarmClearCommandAxis2.RaiseCanExecuteChanged();
                }
                else if (this.SelectedFunction == Dialogs.GantryFunctionSelectDialogVm.FunctionTypes.Position)
                {
                    // Position function. Whatever value is assigned, both axes' parameters are
                    // read before the splash closes. Each .Result blocks the calling thread until
                    // its read ends, so the two reads run one after the other.
                    ShowSplashDialog(Gantry.Properties.Resources.MsgReadAmp);
                    GantryParameters? parametersAxis1 = new GantryParameters();
                    GantryParameters? parametersAxis2 = new GantryParameters();
                    int result1 = Task.Run(() => this.axis1Page.ReadParameter(out parametersAxis1)).Result;
                    int result2 = Task.Run(() => this.axis2Page.ReadParameter(out parametersAxis2)).Result;

                    // ReadParameter codes as handled here: -1 means the read failed, 1 reports a
                    // motor-type error and 2 a control-mode error. Only one message appears: read
                    // failures are checked first, then motor type, then control mode. For example,
                    // result1 = 2 with result2 = -1 reports only the axis 2 read failure.
                    if (result1 == -1)
                    {
                        if (result2 == -1)
                        {
                            this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedRead, Gantry.Properties.Resources.AxisBoth), MessageDialog.MessageTypes.Ok);
                        }
                        else
                        {
                            this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedRead, Gantry.Properties.Resources.Axis1), MessageDialog.MessageTypes.Ok);
                        }
                    }
                    else if (result2 == -1)
                    {
                        this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedRead, Gantry.Properties.Resources.Axis2), MessageDialog.MessageTypes.Ok);
                    }
                    else if (result1 == 1)
                    {
                        if (result2 == 1)
                        {
                            this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorMotorType, Gantry.Properties.Resources.AxisBoth));
                        }
                        else
                        {
                            this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorMotorType, Gantry.Properties.Resources.Axis1));
                        }
                    }
                    else if (result2 == 1)
                    {
                        this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorMotorType, Gantry.Properties.Resources.Axis2));
                    }
                    else if (result1 == 2)
                    {
                        if (result2 == 2)
                        {
                            this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorControlMode, Gantry.Properties.Resources.AxisBoth));
                        }
                        else
                        {
                            this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorControlMode, Gantry.Properties.Resources.Axis1));
                        }
                    }
                    else if (result2 == 2)
                    {
                        this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorControlMode, Gantry.Properties.Resources.Axis2));
                    }

                    // The parameters are applied and the loops are started even after a message or
                    // GantryErrorClose. GantryErrorClose has already set abortReq, so loops
                    // started then leave their while loops on the first check.
                    axis1Page.SetGantryParameters(parametersAxis1);
                    axis2Page.SetGantryParameters(parametersAxis2);
                    axis1Page.ParameterChanged();
                    axis2Page.ParameterChanged();
                    CloseSplashDialog();


                    Task.Run(() => MonitoringConnectStateBasedOnPosition());
                    Task.Run(() => MonitoringAxisState(GantryManager.Instance.Axis1, 0));         // 監視スレッド開始
                    Task.Run(() => MonitoringAxisState(GantryManager.Instance.Axis2, 1));         // 監視スレッド開始
                }

                // In Position mode the field is stored after the side effects. Code run there
                // therefore still sees the previous ConnectType.
                connectType = value;
                OnPropertyChanged(() => ConnectType);
            }
        }
        /// <summary>
        /// Torque shows the adjustment page and Position shows the axis 1 page; any other value
        /// keeps the current page. MenuMonitorAreaVisibility is derived from this value, so its
        /// notice is raised here too.
        /// </summary>
        public FunctionTypes SelectedFunction
        {
            get { return this.selectedFunction; }
            set
            {
                this.selectedFunction = value;

                if (value == FunctionTypes.Torque)
                {
                    this.CurrentPageVm = this.adjustmentPage;

                }
                else if (value == FunctionTypes.Position)
                {
                    this.CurrentPageVm = this.axis1Page;
                }

                this.OnPropertyChanged(() => CurrentPageVm);
                this.OnPropertyChanged(() => SelectedFunction);
                this.OnPropertyChanged(() => MenuMonitorAreaVisibility);
            }
        }
        #endregion

        public GantryWindow View { get; set; }


        #region メソッド
        /// <summary>
        /// The command objects are created before the pages. The adjustment page must exist before
        /// CreateGntFile runs, because the baseline snapshot reads its settings. It must also exist
        /// before the homing page, which is built on it.
        /// </summary>
        public GantryWindowVm()
        {
            ExitCommand = new DelegateCommand(ExitCommandExec, CanExitCommandExec);
            LoadCommand = new DelegateCommand(LoadCommandExec, CanLoadCommandExec);
            SaveCommand = new DelegateCommand(SaveCommandExec, CanSaveCommandExec);
            CommentCommand = new DelegateCommand(CommentCommandExec);
            ShowAdjustmentPageCommand = new DelegateCommand(ShowAdjustmentPageCommandExec);
            ShowAxisControlPageCommand = new DelegateCommand(ShowAxisControlPageCommandExec);
            ShowHomingOperationPageCommand = new DelegateCommand(ShowHomingOperationPageCommandExec);
            ShowAxis1PageCommand = new DelegateCommand(ShowAxis1PageCommandExec);
            ShowAxis2PageCommand = new DelegateCommand(ShowAxis2PageCommandExec);
            ReadCommand = new DelegateCommand(ReadCommandExec, CanReadCommandExec);
            WriteCommand = new DelegateCommand(WriteCommandExec, CanWriteCommandExec);
            WriteEEPCommand = new DelegateCommand(WriteEEPCommandExec, CanWriteEEPCommandExec);
            AlarmClearCommandAxis1 = new DelegateCommand(AlarmClearCommandAxis1Exec, CanAlarmClearCommandAxis1Exec);
            AlarmClearCommandAxis2 = new DelegateCommand(AlarmClearCommandAxis2Exec, CanAlarmClearCommandAxis2Exec);

            this.adjustmentPage = new AdjustmentPageVm(this);
            axis1Page = new LaserInterferometerPageVm(this, GantryManager.Instance.Axis1, 0);
            axis2Page = new LaserInterferometerPageVm(this, GantryManager.Instance.Axis2, 1);

            // The initial snapshot becomes the IsEdited baseline, so a window that has not been
            // touched reports no edits.
            gntFileOrg = this.CreateGntFile();

            OnPropertyChanged(() => Axis1);
            OnPropertyChanged(() => Axis2);

            this.CurrentPageVm = this.adjustmentPage;
            this.OnPropertyChanged(() => CurrentPageVm);

            OnPropertyChanged(() => IsAtHomeAxis1);
            OnPropertyChanged(() => IsAtHomeAxis2);


            #region AdjustmentPage ハンドラ設定
            // The three pages report back through events. Each handler re-reads the page state and
            // then refreshes command availability or the at-home flags.
            this.adjustmentPage.UpdateAdjustmentItemsEvent += this.UpdateAdjustmentItems;
            this.adjustmentPage.UpdateAdjustmentStateEvent += this.UpdateAdjustmentState;
            this.adjustmentPage.UpdatePositionEvent += this.UpdatePosition;
            this.adjustmentPage.UpdateTorqueEvent += this.UpdateTorque;
            this.adjustmentPage.GantryErrorCloseEvent += this.GantryErrorCloseEvent;
            this.adjustmentPage.UpdateAtHomeAxis1Event += this.UpdateAtHomeAxis1Event;
            this.adjustmentPage.UpdateAtHomeAxis2Event += this.UpdateAtHomeAxis2Event;
            #endregion

            #region AxisControlPage ハンドラ設定
            this.axisControlPage.SetDeviceInfoEvent += this.SetDeviceInfo;
            this.axisControlPage.UpdateAxisControlStateEvent += this.UpdateAxisControlState;
            this.axisControlPage.UpdateServoStateEvent += this.UpdateServoState;
            this.axisControlPage.GantryErrorCloseEvent += this.GantryErrorCloseEvent;
            this.axisControlPage.UpdateAtHomeAxis1Event += this.UpdateAtHomeAxis1Event;
            this.axisControlPage.UpdateAtHomeAxis2Event += this.UpdateAtHomeAxis2Event;
            #endregion

            #region HomingOperationPage ハンドラ設定
            this.homingOperationPage = new HomingOperationPageVm(this.adjustmentPage);
            this.homingOperationPage.UpdateHomingOperationStateEvent += this.UpdateHomingOperationState;
            this.homingOperationPage.GantryErrorCloseEvent += this.GantryErrorCloseEvent;
            this.homingOperationPage.UpdateAtHomeAxis1Event += this.UpdateAtHomeAxis1Event;
            this.homingOperationPage.UpdateAtHomeAxis2Event += this.UpdateAtHomeAxis2Event;
            #endregion
        }

        /// <summary>
        /// メッセージダイアログ表示
        /// </summary>
        /// <param name="message">メッセージ</param>
        /// <param name="type">ボタン種別</param>
        /// <returns>押されたボタン</returns>
        public MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.Ok)
        {
            // The handler is expected to show the dialog synchronously and write the pressed
            // button into args.Result. With no handler attached, the default MessageBoxResult
            // comes back; none of the callers here treat that as Yes.
            ShowMessageArgs args = new ShowMessageArgs { Message = message, Type = type };
            this.ShowMessageDialogEvent?.Invoke(this, args);
            return args.Result;
        }

        /// <summary>
        /// スプラッシュダイアログ表示
        /// </summary>
        /// <param name="message">メッセージ</param>
        public void ShowSplashDialog(string message)
        {
            ShowMessageArgs args = new ShowMessageArgs { Message = message };
            this.ShowSplashDialogEvent?.Invoke(this, args);
        }

        /// <summary>
        /// スプラッシュダイアログ消去
        /// </summary>
        public void CloseSplashDialog()
        {
            // Passes null event args; handlers get nothing beyond the sender.
            this.CloseSplashDialogEvent?.Invoke(this, null);
        }

        /// <summary>
        /// 画面アップデートイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateAdjustmentItems(object? sender, EventArgs e)
        {
            // Any edit to the adjustment rows makes the amplifier contents stale, so AmpRAMSync
            // drops to NotSync. That makes Write available again if its other conditions hold, and
            // makes WriteEEP unavailable.
            GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;
            this.UpdateButtonEnabled();
        }

        /// <summary>
        /// 状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateAdjustmentState(object? sender, EventArgs e)
        {
            // Adjustment 状態
            OnAdjustment = (adjustmentPage.OnAdjustment == Types.Enums.AdjustmentStatus.Progress || adjustmentPage.OnAdjustment == Types.Enums.AdjustmentStatus.Paused);

            // ボタンのイネーブル判定処理
            this.UpdateButtonEnabled();
        }

        /// <summary>
        /// 位置監視情報更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdatePosition(object? sender, EventArgs e)
        {
            OnPropertyChanged(() => PositionAxis1);
            OnPropertyChanged(() => PositionAxis2);
        }

        /// <summary>
        /// トルク指令情報更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateTorque(object? sender, EventArgs e)
        {
            OnPropertyChanged(() => TorqueAxis1);
            OnPropertyChanged(() => TorqueAxis2);
        }

        /// <summary>
        /// ギャントリ画面を閉じるイベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void GantryErrorCloseEvent(object? sender, EventArgs e)
        {
            // Passing null makes GantryErrorClose pick the default run-mode message.
            GantryErrorClose(null);
        }

        /// <summary>
        /// 状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateAxisControlState(object? sender, EventArgs e)
        {
            this.OnAxisControl = this.axisControlPage.OnRunning;
            this.OnPropertyChanged(() => OnAxisControl);
            this.UpdateButtonEnabled();
        }

        /// <summary>
        /// 状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateHomingOperationState(object? sender, EventArgs e)
        {
            this.OnHomingOperation = this.homingOperationPage.OnRunning;
            this.OnPropertyChanged(() => OnHomingOperation);
            this.UpdateButtonEnabled();
        }

        /// <summary>
        /// サーボ状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateServoState(object? sender, EventArgs e)
        {
            this.IsServoOn = this.axisControlPage.IsServoOn;
            this.OnPropertyChanged(() => IsServoOn);
            this.UpdateButtonEnabled();
        }

        private bool CanExitCommandExec()
        {
            // Exit, Load and Save share this guard: no adjustment running or paused, servo off on
            // the axis-control page, and no homing in progress.
            return !this.OnAdjustment && !this.axisControlPage.IsServoOn && !this.homingOperationPage.OnRunning;
        }

        private async void LoadCommandExec()
        {
            await LoadFile();
        }

        private bool CanLoadCommandExec()
        {
            return !this.OnAdjustment && !this.axisControlPage.IsServoOn && !this.homingOperationPage.OnRunning;
        }

        public async Task<bool> CallLoadFile()
        {
            return await LoadFile();
        }

        /// <summary>
        /// ファイルオープン処理
        /// </summary>
        private async Task<bool> LoadFile()
        {
            OpenFileDialog dlg = new OpenFileDialog();
            dlg.Filter = Gantry.Properties.Resources.DefaultGnt;

            if (dlg.ShowDialog() != true)
            {
                return false;
            }

            ShowSplashDialog(Gantry.Properties.Resources.MsgLoadFile);
            GntFile? gntFile = await Task.Run(() => GantryManager.Instance.LoadFile(dlg.FileName));
            CloseSplashDialog();

            if (!CheckLoadFile(gntFile))
            {
                return false;
            }

            if (!SetLoadedData(gntFile!))
            {
                return false;
            }

            GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;

            UpdateButtonEnabled();
            return true;
        }

        /// <summary>
        /// Reads DefaultGantryData.gnt from a fixed folder under the roaming application-data
        /// directory, in a subfolder named after axis 2's product. Unlike LoadFile, it skips the
        /// version, model and pause checks of CheckLoadFile and leaves AmpRAMSync as it is.
        /// </summary>
        public async Task<bool> LoadDefaultFile()
        {
            string productName = "Lorvolin Industry";
            string fileName = "PANATERM";
            string wdir = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), productName, fileName);
            string filePath = System.IO.Path.Combine(wdir, "ini", "def", this.Axis2.Product.Name, "DefaultGantryData.gnt");

            ShowSplashDialog(Gantry.Properties.Resources.MsgLoadFile);
            GntFile? gntFile = await Task.Run(() => GantryManager.Instance.LoadFile(filePath));
            CloseSplashDialog();

            if(gntFile == null)
            {
                this.ShowMessageDialog(Gantry.Properties.Resources.MsgErrorFailedLoadFile, MessageDialog.MessageTypes.Ok);
                return false;
            }

            SetLoadedData(gntFile!);
            UpdateButtonEnabled();
            return true;
        }


        /// <summary>
        /// Re-evaluates every file and amplifier command after a state change. The alarm-clear and
        /// page commands are not part of this refresh.
        /// </summary>
        public void UpdateButtonEnabled()
        {
            LoadCommand.RaiseCanExecuteChanged();
            SaveCommand.RaiseCanExecuteChanged();
            CommentCommand.RaiseCanExecuteChanged();
            ReadCommand.RaiseCanExecuteChanged();
            WriteCommand.RaiseCanExecuteChanged();
            WriteEEPCommand.RaiseCanExecuteChanged();
            ExitCommand.RaiseCanExecuteChanged();
        }

        /// <summary>
        /// 編集有無
        /// </summary>
        /// <returns>true:編集あり false:編集なし</returns>
        public bool IsEdited()
        {
            // The fresh snapshot always carries version 10, whatever version the loaded baseline
            // had.
            GntFile gntFileCurr = this.CreateGntFile();

            // Equals() をオーバーライドしてあるのでシリアライズデータで比較
            return !gntFileOrg.Equals(gntFileCurr);
        }

        /// <summary>
        /// ウィンドウを閉じる前の確認処理
        /// </summary>
        /// <returns>成否 true:成功 false:失敗</returns>
        public async Task<bool> CheckClose()
        {
            // 編集確認
            if (IsConnectedAxis2 && IsEdited())
            {
                MessageBoxResult result = ShowMessageDialog(Gantry.Properties.Resources.MsgCheckSaveChangedFile, MessageDialog.MessageTypes.YesNoCancel);
                if (result == MessageBoxResult.No)
                {
                    // 何もしない。
                }
                else if (result == MessageBoxResult.Yes)
                {
                    if (!await SaveFile())
                    {
                        // 失敗
                        return false;
                    }
                }
                else
                {
                    // 失敗
                    return false;
                }
            }

            // 電子ギアの使用抑制により直接値をRAMに書き込んでいるので、その書き込み値を再度EEPORMに書き込むかどうか問い合わせる。
            if (this.ConnectType == ConnectTypes.Online)
            {
                // The EEPROM prompt needs three things: an amplifier that is not fully synced, at
                // least one row, and every row AdjustedOK. FirstOrDefault returning null means no
                // row is in another state.
                if (GantryManager.Instance.AmpRAMSync != GantryManager.SyncState.SyncRAM_SyncEEP)
                {
                    if (this.adjustmentPage.AdjustmentItems.Count > 0)
                    {
                        if (this.adjustmentPage.AdjustmentItems.FirstOrDefault(x => x.RunState != AdjustmentItem.RunStateTypes.AdjustedOK) == null)
                        {
                            //調整が失敗したにも関わらず書き込むと、補正値と電子ギア比がクリアされてしまう…　AdjustmentItems.Count > 0の条件でここまで入ってこないが念のため。

                            MessageBoxResult result1 = ShowMessageDialog(Gantry.Properties.Resources.MsgCheckWriteEEP, MessageDialog.MessageTypes.YesNoCancel);

                            if (result1 == MessageBoxResult.No)
                            {
                                // 何もしない。
                            }
                            else if (result1 == MessageBoxResult.Yes)
                            {
                                // From NotSync, the table goes to RAM first and then to EEPROM,
                                // matching the order the Write commands enforce. From SyncRAM,
                                // only the EEPROM write runs. Either failure keeps the window
                                // open.
                                if (GantryManager.Instance.AmpRAMSync == GantryManager.SyncState.NotSync)
                                {
                                    if (!await WriteParams(GantryParameters.WriteTypes.Ram))
                                    {
                                        return false;
                                    }
                                }
                                if (!await WriteParams(GantryParameters.WriteTypes.Eep))
                                {
                                    return false;
                                }

                            }
                            else
                            {
                                return false;
                            }

                        }
                    }
                }

                //テスト連続運転の停止要求を出す。これがないと、ギャントリ画面を終了しても、テスト連続運転が継続される場合がある。　
                abortReq = true;
            }

            return true;
        }

        /// <summary>
        /// ウィンドウを閉じる前の確認処理
        /// </summary>
        /// <returns>成否 true:成功 false:失敗</returns>
        public async Task<bool> CheckGantryClose()
        {
            if (this.axis1Page.IsConversion || this.axis2Page.IsConversion)
            {
                // RAM状態取得
                GantryManager.SyncState axis1RAMState = this.axis1Page.AmpRAMSync;
                GantryManager.SyncState axis2RAMState = this.axis2Page.AmpRAMSync;

                if (axis1RAMState == GantryManager.SyncState.NotSync || axis2RAMState == GantryManager.SyncState.NotSync)
                {
                    string axis = Gantry.Properties.Resources.AxisBoth;
                    if (axis2RAMState != GantryManager.SyncState.NotSync)
                    {
                        axis = Gantry.Properties.Resources.Axis1;
                    }
                    else if (axis1RAMState != GantryManager.SyncState.NotSync)
                    {
                        axis = Gantry.Properties.Resources.Axis2;
                    }

                    MessageBoxResult result = ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgCheckSendConversion, axis), MessageDialog.MessageTypes.YesNoCancel);
                    if (result == MessageBoxResult.No)
                    {
                        // 何もしない。
                    }
                    else if (result == MessageBoxResult.Yes)
                    {
                        if (axis1RAMState == GantryManager.SyncState.NotSync)
                        {
                            if (!await this.axis1Page.WriteParameter())
                            {
                                // 失敗
                                return false;
                            }
                        }

                        if (axis2RAMState == GantryManager.SyncState.NotSync)
                        {
                            if (!await this.axis2Page.WriteParameter())
                            {
                                // 失敗
                                return false;
                            }
                        }
                    }
                    else
                    {
                        // 失敗
                        return false;
                    }
                }
            }

            //テスト連続運転の停止要求を出す。これがないと、ギャントリ画面を終了しても、テスト連続運転が継続される場合がある。　
            abortReq = true;

            return true;
        }



        /// <summary>
        /// ギャントリ画面を閉じる
        /// </summary>
        /// <param name="message">メッセージ無い場合は、運転不可</param>
        public void GantryErrorClose(string? message = null)
        {
            // メッセージ
            if (!this.interaxisCoordination)
            {
                // Without a message, the default text depends on whether the last connected
                // amplifier reported inter-axis coordination. The dialog is shown before abortReq
                // is set, so the monitoring loops keep running until the user acknowledges it.
                this.ShowMessageDialog(message ?? Gantry.Properties.Resources.MsgErrorRunMode, MessageDialog.MessageTypes.Ok);
            }
            else
            {
                this.ShowMessageDialog(message ?? Gantry.Properties.Resources.MsgErrorRunModeOnInteraxisCoordination, MessageDialog.MessageTypes.Ok);
            }
            // ギャントリ画面を閉じる
            this.abortReq = true;
            this.CloseWindowEvent?.Invoke(this, false);
        }


        /// <summary>
        /// 読み込みファイルの確認処理
        /// </summary>
        /// <param name="gntFile">読み込みファイルデータ</param>
        /// <returns></returns>
        private bool CheckLoadFile(GntFile? gntFile)
        {
            if (gntFile == null)
            {
                // 読み込みに失敗しました。
                this.ShowMessageDialog(Gantry.Properties.Resources.MsgErrorFailedLoadFile, MessageDialog.MessageTypes.Ok);
                return false;
            }
            if (gntFile.Version >= 20)
            {
                ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedOpenFile, gntFile.Version), MessageDialog.MessageTypes.Ok);
                return false;
            }

            if (this.Axis1 != null && this.Axis2 != null && gntFile.Axis1 != null && gntFile.Axis2 != null)
            {
                if (IsConnectedAxis1 && IsConnectedAxis2)
                {
                    ///電子ギアチェック
                    ulong gearRatioNumeratorAxis1File = gntFile.Axis1.ElectricGearNumerator == 0 ? 1 : gntFile.Axis1.ElectricGearNumerator;
                    ulong gearRatioDenominatorAxis1File = gntFile.Axis1.ElectricGearDenominator == 0 ? 1 : gntFile.Axis1.ElectricGearDenominator;
                    ulong gearRatioNumeratorAxis2File = gntFile.Axis2.ElectricGearNumerator == 0 ? 1 : gntFile.Axis2.ElectricGearNumerator;
                    ulong gearRatioDenominatorAxis2File = gntFile.Axis2.ElectricGearDenominator == 0 ? 1 : gntFile.Axis2.ElectricGearDenominator;
                    double ratioPreAdjAxis1File = Math.Round((double)gearRatioNumeratorAxis1File / (double)gearRatioDenominatorAxis1File, 4, MidpointRounding.AwayFromZero);
                    double ratioPreAdjAxis2File = Math.Round((double)gearRatioNumeratorAxis2File / (double)gearRatioDenominatorAxis2File, 4, MidpointRounding.AwayFromZero);

                    ulong gearRatioNumeratorAxis1 = GantryManager.Instance.Axis1.GearRatioNumerator;
                    ulong gearRatioDenominatorAxis1 = GantryManager.Instance.Axis1.GearRatioDenominator;
                    ulong gearRatioNumeratorAxis2 = GantryManager.Instance.Axis2.GearRatioNumerator;
                    ulong gearRatioDenominatorAxis2 = GantryManager.Instance.Axis2.GearRatioDenominator;
                    // The live ratios shown in the message come from GearRatio, rounded to four
                    // decimals the same way as the file ratios.
                    double ratioPreAdjAxis1 = Math.Round((double)GearRatioDoubleAxis1!, 4, MidpointRounding.AwayFromZero);
                    double ratioPreAdjAxis2 = Math.Round((double)GearRatioDoubleAxis2!, 4, MidpointRounding.AwayFromZero);

                    // A file lacking model or serial is compared by product name instead.
                    // Otherwise model and serial must match as well. In both cases the gear ratios
                    // are compared through IsErectricGearEqual on the numerator and denominator
                    // pairs, not on the rounded values.
                    if (gntFile.Axis1.Model == null || gntFile.Axis1.Serial == null || gntFile.Axis2.Model == null || gntFile.Axis2.Serial == null)
                    {
                        //Ver不正合わせのため、旧フォーマットで保存された場合、シリアルコード情報が保存されていないバグ対応。
                        if (this.Axis1.Product.Name != gntFile.Axis1.Product.Name || this.Axis2.Product.Name != gntFile.Axis2.Product.Name
                            || ElectricGearUtility.IsErectricGearEqual(gearRatioNumeratorAxis1, gearRatioDenominatorAxis1, gearRatioNumeratorAxis1File, gearRatioDenominatorAxis1File) == false
                            || ElectricGearUtility.IsErectricGearEqual(gearRatioNumeratorAxis2, gearRatioDenominatorAxis2, gearRatioNumeratorAxis2File, gearRatioDenominatorAxis2File) == false
                            )
                        {
                            string messageAxis1 = string.Format(Gantry.Properties.Resources.MsgAxisSeriesInfo, 1, this.Axis1.Product.Name, ratioPreAdjAxis1, gntFile.Axis1.Product.Name, ratioPreAdjAxis1File);
                            string messageAxis2 = string.Format(Gantry.Properties.Resources.MsgAxisSeriesInfo, 2, this.Axis2.Product.Name, ratioPreAdjAxis2, gntFile.Axis2.Product.Name, ratioPreAdjAxis2File);

                            // The load stops only when the dialog answers No. Any other answer
                            // continues with the mismatching file.
                            if (ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrDifferentModel, messageAxis1, messageAxis2), MessageDialog.MessageTypes.OkCancel) == MessageBoxResult.No)
                            {
                                return false;
                            }
                        }
                    }
                    else if (this.Axis1.Model != gntFile.Axis1.Model || this.Axis2.Model != gntFile.Axis2.Model
                        || this.Axis1.Serial != gntFile.Axis1.Serial || this.Axis2.Serial != gntFile.Axis2.Serial
                        || ElectricGearUtility.IsErectricGearEqual(gearRatioNumeratorAxis1, gearRatioDenominatorAxis1, gearRatioNumeratorAxis1File, gearRatioDenominatorAxis1File) == false
                        || ElectricGearUtility.IsErectricGearEqual(gearRatioNumeratorAxis2, gearRatioDenominatorAxis2, gearRatioNumeratorAxis2File, gearRatioDenominatorAxis2File) == false
                        )
                    {
                        string messageAxis1 = string.Format(Gantry.Properties.Resources.MsgAxisInfo, 1, this.Axis1.Model, this.Axis1.Serial, ratioPreAdjAxis1, gntFile.Axis1.Model, gntFile.Axis1.Serial, ratioPreAdjAxis1File);
                        string messageAxis2 = string.Format(Gantry.Properties.Resources.MsgAxisInfo, 2, this.Axis2.Model, this.Axis2.Serial, ratioPreAdjAxis2, gntFile.Axis2.Model, gntFile.Axis2.Serial, ratioPreAdjAxis2File);

                        if (ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrDifferentModel, messageAxis1, messageAxis2), MessageDialog.MessageTypes.OkCancel) == MessageBoxResult.No)
                        {
                            return false;
                        }
                    }
                }
            }

            // A file saved from an adjustment that was paused and resumed needs confirmation
            // before it loads.
            if (gntFile.IsPauseResumePerformed == true)
            {
                if (ShowMessageDialog(Gantry.Properties.Resources.MsgConfirmLoadPausedAdjustmentResult, MessageDialog.MessageTypes.OkCancel) == MessageBoxResult.No)
                {
                    return false;
                }
            }

            return true;
        }

        /// <summary>
        /// 読み込みデータ反映処理
        /// </summary>
        /// <param name="gntFile">読み込みファイルデータ</param>
        /// <returns></returns>
        private bool SetLoadedData(GntFile gntFile)
        {
            PolarityTypes? polarityAxis2;
            int? homeOffsetAxis2;
            ulong gearRatioNumeratorAxis1;
            ulong gearRatioDenominatorAxis1;
            ulong gearRatioNumeratorAxis2;
            ulong gearRatioDenominatorAxis2;

            if (this.ConnectType == ConnectTypes.Online)
            {
                polarityAxis2 = this.PolarityAxis2;
                homeOffsetAxis2 = this.HomeOffsetAxis2;
                gearRatioNumeratorAxis1 = GantryManager.Instance.Axis1.GearRatioNumerator;
                gearRatioDenominatorAxis1 = GantryManager.Instance.Axis1.GearRatioDenominator;
                gearRatioNumeratorAxis2 = GantryManager.Instance.Axis2.GearRatioNumerator;
                gearRatioDenominatorAxis2 = GantryManager.Instance.Axis2.GearRatioDenominator;

                if (polarityAxis2 == null || homeOffsetAxis2 == null || gearRatioNumeratorAxis2 == 0 || gearRatioDenominatorAxis2 == 0)
                {
                    ShowMessageDialog(Gantry.Properties.Resources.MsgErrorFailedReadAxis2Info, MessageDialog.MessageTypes.Ok);
                    return false;
                }
            }
            else//offline
            {
                polarityAxis2 = gntFile.Axis2.Polarity == 0 ? PolarityTypes.Normal : PolarityTypes.Invert;
                homeOffsetAxis2 = gntFile.Axis2.HomeOffset;
                gearRatioNumeratorAxis1 = gntFile.Axis1.ElectricGearNumerator == 0 ? 1 : gntFile.Axis1.ElectricGearNumerator;
                gearRatioDenominatorAxis1 = gntFile.Axis1.ElectricGearDenominator == 0 ? 1 : gntFile.Axis1.ElectricGearDenominator;
                gearRatioNumeratorAxis2 = gntFile.Axis2.ElectricGearNumerator == 0 ? 1 : gntFile.Axis2.ElectricGearNumerator;
                gearRatioDenominatorAxis2 = gntFile.Axis2.ElectricGearDenominator == 0 ? 1 : gntFile.Axis2.ElectricGearDenominator;
                this.polarityAxis1Offline = gntFile.Axis1.Polarity;
                this.polarityAxis2Offline = gntFile.Axis2.Polarity;
                this.offsetAxis1Offline = gntFile.Axis1.HomeOffset;
                this.offsetAxis2Offline = homeOffsetAxis2;
                // The ratio is stored as a double for display; for example, 10000/3 gives about
                // 3333.33 and shows as 3333.3333.
                this.gearRateAxis1Offline = (double)gearRatioNumeratorAxis1 / gearRatioDenominatorAxis1;
                this.gearRateAxis2Offline = (double)gearRatioNumeratorAxis2 / gearRatioDenominatorAxis2;
            }

            this.adjustmentPage.GantryTableDialogInputType = gntFile.GantryTableDialogInputType;
            this.adjustmentPage.GantryTableDialogStepValuePulse = gntFile.GantryTableDialogStepValue;
            this.adjustmentPage.GantryTableDialogCountValue = gntFile.GantryTableDialogCountValue;
            this.adjustmentPage.GantryTableDialogGearRatioY1Numerator = gearRatioNumeratorAxis1;
            this.adjustmentPage.GantryTableDialogGearRatioY1Denominator = gearRatioDenominatorAxis1;
            this.adjustmentPage.GantryTableDialogGearRatioY2Numerator = gearRatioNumeratorAxis2;
            this.adjustmentPage.GantryTableDialogGearRatioY2Denominator = gearRatioDenominatorAxis2;

            // SaveFile stored each AmpPosition as the pulse position minus axis 2's home offset in
            // pulses, so adding the offset back restores the first row's pulse position. For
            // example, offset pulses 200 and AmpPosition 1000 give a start of 1200. An empty table
            // gives 0.
            if (polarityAxis2 == PolarityTypes.Normal)
            {
                // ギャントリテーブルダイアログ開始軸1位置=保存ファイルの軸2調整結果位置配列[0]+保存ファイルの軸2原点オフセット
                // 軸1の原点はpoleInfoの値で計算済み。
                this.adjustmentPage.GantryTableDialogStartPositionPulse = (gntFile.AdjustmentItems.Count > 0) ? gntFile.AdjustmentItems[0].AmpPosition + ElectricGearUtility.ConvertToPulse(homeOffsetAxis2.Value, gearRatioNumeratorAxis2, gearRatioDenominatorAxis2) : 0;

                // 画面 調整値設定・調整結果画面の行を作成する。
                // ギャントリテーブルダイアログ開始軸2位置(pulse)=保存ファイルの軸2調整結果位置配列[0]
                // ギャントリテーブルダイアログ開始軸1位置(pulse)=指令開始位置を設定して行を作成
                // 行作成時に指令への変換も行う
                // ギャントリテーブルダイアログ開始軸2位置
                this.adjustmentPage.CreateAdjustmentItems();

                // 保存ファイルから調整結果データ設定
                for (int i = 0; i < gntFile.AdjustmentItems.Count; i++)
                {
                    this.adjustmentPage.AdjustmentItems[i].RunState = gntFile.AdjustmentItems[i].RunState;
                    this.adjustmentPage.AdjustmentItems[i].CorrectionPulseValue = gntFile.AdjustmentItems[i].CorrectionPulseValue;
                    this.adjustmentPage.AdjustmentItems[i].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(gntFile.AdjustmentItems[i].CorrectionPulseValue, gearRatioNumeratorAxis2, gearRatioDenominatorAxis2);
                    this.adjustmentPage.AdjustmentItems[i].CorrectionIndex = gntFile.AdjustmentItems[i].CorrectionIndex;
                    this.adjustmentPage.AdjustmentItems[i].SearchCount = gntFile.AdjustmentItems[i].SearchCount;
                    // SearchItems is copied into a new list, so the page's rows and the file's
                    // rows do not share one list object.
                    this.adjustmentPage.AdjustmentItems[i].SearchItems = new List<SearchItem>(gntFile.AdjustmentItems[i].SearchItems);
                    this.adjustmentPage.AdjustmentItems[i].MaxTorque = gntFile.AdjustmentItems[i].MaxTorque;
                    this.adjustmentPage.AdjustmentItems[i].MinTorque = gntFile.AdjustmentItems[i].MinTorque;
                }
            }
            else
            {
                // ギャントリテーブルダイアログ開始軸1位置=保存ファイルの軸2調整結果位置配列[最終カウント-1]+保存ファイルの軸2原点オフセット
                // 軸1の原点はpoleInfoの値で計算済み。
                this.adjustmentPage.GantryTableDialogStartPositionPulse = (gntFile.AdjustmentItems.Count > 0) ? ElectricGearUtility.ConvertToPulse(homeOffsetAxis2.Value, gearRatioNumeratorAxis2, gearRatioDenominatorAxis2) - gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - 1].AmpPosition : 0;

                // 画面 調整値設定・調整結果画面の行を作成する。
                // ギャントリテーブルダイアログ開始軸2位置(pulse)=保存ファイルの軸2調整結果位置配列[最終カウント-1]
                // ギャントリテーブルダイアログ開始軸1位置(pulse)=指令開始位置を設定して行を作成
                // 行作成時に指令への変換も行う
                // ギャントリテーブルダイアログ開始軸2位置
                this.adjustmentPage.CreateAdjustmentItems();

                // 保存ファイルから調整結果データ設定
                for (int i = 0; i < gntFile.AdjustmentItems.Count; i++)
                {
                    this.adjustmentPage.AdjustmentItems[i].RunState = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].RunState;
                    this.adjustmentPage.AdjustmentItems[i].CorrectionPulseValue = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].CorrectionPulseValue;
                    this.adjustmentPage.AdjustmentItems[i].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].CorrectionPulseValue, gearRatioNumeratorAxis2, gearRatioDenominatorAxis2);
                    this.adjustmentPage.AdjustmentItems[i].CorrectionIndex = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].CorrectionIndex;
                    this.adjustmentPage.AdjustmentItems[i].SearchCount = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].SearchCount;
                    this.adjustmentPage.AdjustmentItems[i].SearchItems = new List<SearchItem>(gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].SearchItems);
                    this.adjustmentPage.AdjustmentItems[i].MaxTorque = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].MaxTorque;
                    this.adjustmentPage.AdjustmentItems[i].MinTorque = gntFile.AdjustmentItems[gntFile.GantryTableDialogCountValue - i - 1].MinTorque;
                }
            }

            // 調整結果データ反映
            gntFile.AdjustmentItems = new System.Collections.ObjectModel.ObservableCollection<AdjustmentItem>(this.adjustmentPage.AdjustmentItems);
            gntFile.GantryTableDialogStartPosition = this.adjustmentPage.GantryTableDialogStartPositionPulse;
            gntFile.GantryTableDialogEndPosition = this.adjustmentPage.GantryTableDialogEndPositionPulse;


            // Offline, the file's devices replace Axis1 and Axis2, so model and product come from
            // the file. The offline display properties are then re-read.
            if (this.ConnectType != ConnectTypes.Online)
            {
                this.Axis1 = gntFile.Axis1;
                this.Axis2 = gntFile.Axis2;

                this.OnPropertyChanged(() => PolarityAxis1Offline);
                this.OnPropertyChanged(() => PolarityAxis2Offline);
                this.OnPropertyChanged(() => HomeOffsetAxis1Offline);
                this.OnPropertyChanged(() => HomeOffsetAxis2Offline);
                this.OnPropertyChanged(() => GearRatioStrAxis1Offline);
                this.OnPropertyChanged(() => GearRatioStrAxis2Offline);
            }

            // 調整値設定反映
            this.adjustmentPage.Speed = gntFile.Speed;
            this.adjustmentPage.AccelarationTime = gntFile.AccelarationTime;
            this.adjustmentPage.WarmUpDelta = gntFile.WarmUpDelta;
            this.adjustmentPage.WarmUpSpeed = gntFile.WarmUpSpeed;
            this.adjustmentPage.WarmUpAccelarationTime = gntFile.WarmUpAccelarationTime;
            this.adjustmentPage.WarmUpCount = gntFile.WarmUpCount;
            this.adjustmentPage.WarmUpSkipTorque = gntFile.WarmUpSkipTorque;
            // 次調整点までの最大移動量、N回目の移動量、サーチステップ幅、軸間トルク偏差リミット
            this.adjustmentPage.MaxDelta = gntFile.MaxDelta;
            this.adjustmentPage.SearchStep = gntFile.SearchStep;
            // The limits and the method index exist only from version 10 on; older files get 50,
            // 50000 and index 0.
            this.adjustmentPage.InterAxisTorqueDiffLimit = gntFile.Version >= 10 ? gntFile.TorqueDiffLimit : this.fallbackTorqueDiffLimit;
            this.adjustmentPage.InterAxisCmdPosErrorLimit = gntFile.Version >= 10 ? gntFile.CmdPosErrorLimit : this.fallbackCmdPosErrorLimit;
            this.adjustmentPage.IsRepeatedCorrection = gntFile.IsRepeatedCorrection;
            this.adjustmentPage.IsPauseResumePerformed = gntFile.IsPauseResumePerformed;
            this.adjustmentPage.SelectedMethodIndex = gntFile.Version >= 10 ? gntFile.SelectedMethodIndex : this.selectedMethodIndex;

            this.Comment = gntFile.Comment;

            this.adjustmentPage.StartAdjustmentCommand.RaiseCanExecuteChanged();
            this.adjustmentPage.PauseAdjustmentCommand.RaiseCanExecuteChanged();
            this.adjustmentPage.ResumeAdjustmentCommand.RaiseCanExecuteChanged();
            this.adjustmentPage.ExportCommand.RaiseCanExecuteChanged();

            this.adjustmentPage.ParameterChanged();

            // A copy becomes the baseline, so IsEdited measures changes from this load onward.
            gntFileOrg = new GntFile(gntFile);


            return true;
        }

        private void SetDeviceInfo(object? sender, int axis)
        {
            SetDeviceInfo(axis);
        }

        private void SetDeviceInfo(int axis)
        {
            // Index 1 selects axis 2 on the axis-control page and any other index selects axis 1.
            // SelectedDeviceY2 is always axis 2.
            if (axis == 1)
            {
                this.axisControlPage.SelectedDevice = Axis2;
            }
            else
            {
                this.axisControlPage.SelectedDevice = Axis1;
            }

            this.axisControlPage.SelectedDeviceY2 = Axis2;
        }

        private void ExitCommandExec()
        {
            this.CloseWindowEvent?.Invoke(this, true);
        }

        private async void SaveCommandExec()
        {
            await SaveFile();
        }

        private bool CanSaveCommandExec()
        {
            //Offline条件あり
            if (this.ConnectType != ConnectTypes.Online)
            {
                return false;
            }

            return !this.OnAdjustment && !this.axisControlPage.IsServoOn && !this.homingOperationPage.OnRunning;
        }

        /// <summary>
        /// ファイルセーブ処理
        /// </summary>
        /// <returns></returns>
        private async Task<bool> SaveFile()
        {

            if (this.SetComment() == false)
            {
                return false;
            }

            SaveFileDialog dlg = new SaveFileDialog();
            string fileName = DateTime.Now.ToString("yyyyMMddHHmmss");

            dlg.FileName = fileName;

            dlg.Filter = Gantry.Properties.Resources.DefaultGnt;

            if (dlg.ShowDialog() != true)
            {
                return false;
            }

            ShowSplashDialog(Gantry.Properties.Resources.MsgSaveFile);

            if (!await Task.Run(() =>
            {
                // ファイルデータ作成
                GntFile gntFile = CreateGntFile();

                // The live axis 2 values are read once into locals, so every row below uses the
                // same polarity and offset.
                PolarityTypes? polarityAxis2 = PolarityAxis2;
                int? homeOffsetAxis2 = HomeOffsetAxis2;
                double? gearRatioDoubleAxis2 = GearRatioDoubleAxis2;
               
                if (polarityAxis2 == null || homeOffsetAxis2 == null || gearRatioDoubleAxis2 == null)
                {
                    // 接続した状態でファイルを読み込んだ時に、どこかで接続が切れると上記の値が取得できなくなる。
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        ShowMessageDialog(Gantry.Properties.Resources.MsgErrorFailedReadAxis2Info, MessageDialog.MessageTypes.Ok);
                        CloseSplashDialog();
                    }));
                    return false;
                }

                // 極性・原点補正値・電子ギア比の保存ファイルへの退避
                gntFile.Axis1.Polarity = PolarityAxis1 == PolarityTypes.Normal ? (int)PolarityTypes.Normal : (int)PolarityTypes.Invert;
                gntFile.Axis2.Polarity = PolarityAxis2 == PolarityTypes.Normal ? (int)PolarityTypes.Normal : (int)PolarityTypes.Invert;
                gntFile.Axis1.HomeOffset = (int)HomeOffsetAxis1!;
                gntFile.Axis2.HomeOffset = (int)HomeOffsetAxis2!;
                gntFile.Axis1.ElectricGearNumerator = GantryManager.Instance.Axis1.GearRatioNumerator;
                gntFile.Axis1.ElectricGearDenominator = GantryManager.Instance.Axis1.GearRatioDenominator;
                gntFile.Axis2.ElectricGearNumerator = GantryManager.Instance.Axis2.GearRatioNumerator;
                gntFile.Axis2.ElectricGearDenominator = GantryManager.Instance.Axis2.GearRatioDenominator;

                // 軸2　アンプ位置#0＋軸1原点オフセット(原点オフセット+テーブル原点補正値)＝軸2カウント位置#0,#1,#2,..#n
                foreach (AdjustmentItem item in gntFile.AdjustmentItems)
                {
                    item.ActualPosition = ElectricGearUtility.ConvertToPulse(item.Position, gntFile.Axis2.ElectricGearNumerator, gntFile.Axis2.ElectricGearDenominator);
                    item.AmpPosition = (polarityAxis2 == PolarityTypes.Normal) ? item.ActualPosition - ElectricGearUtility.ConvertToPulse((int)homeOffsetAxis2!, gntFile.Axis2.ElectricGearNumerator, gntFile.Axis2.ElectricGearDenominator) : -(item.ActualPosition - ElectricGearUtility.ConvertToPulse((int)homeOffsetAxis2!, gntFile.Axis2.ElectricGearNumerator, gntFile.Axis2.ElectricGearDenominator));
                }

                // Inverted files hold their rows in reverse order, which SetLoadedData reads back
                // from the end.
                if (polarityAxis2 == PolarityTypes.Invert)
                {
                    // ギャントリファイルの調整結果領域を反転
                    gntFile.AdjustmentItems = new System.Collections.ObjectModel.ObservableCollection<AdjustmentItem>(gntFile.AdjustmentItems.Reverse<AdjustmentItem>());
                }

                // The baseline for IsEdited moves only when the save succeeds. A failed save closes
                // the splash and returns false, so the edit stays pending.
                if (!GantryManager.Instance.SaveFile(dlg.FileName, gntFile))
                {
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        CloseSplashDialog();
                    }));
                    return false;
                }
                this.gntFileOrg = gntFile;

                return true;
            }))
            {
                // 失敗
                return false;
            }

            // スプラッシュダイアログ消去
            CloseSplashDialog();

            // 成功
            return true;
        }

        /// <summary>
        /// ファイルデータ作成
        /// </summary>
        /// <returns></returns>
        private GntFile CreateGntFile()
        {
            // Snapshots the page settings into a file object stamped version 10. Start, end and
            // step are the pulse values, not the command-unit ones. Used both for saving and as
            // the IsEdited comparison.
            return new GntFile
            {
                Version = 10,
                AdjustmentItems = this.adjustmentPage.AdjustmentItems,
                Axis1 = Axis1,
                Axis2 = Axis2,

                Speed = this.adjustmentPage.Speed,
                AccelarationTime = this.adjustmentPage.AccelarationTime,
                WarmUpDelta = this.adjustmentPage.WarmUpDelta,
                WarmUpSpeed = this.adjustmentPage.WarmUpSpeed,
                WarmUpAccelarationTime = this.adjustmentPage.WarmUpAccelarationTime,
                WarmUpCount = this.adjustmentPage.WarmUpCount,
                WarmUpSkipTorque = this.adjustmentPage.WarmUpSkipTorque,

                // ギャントリテーブルダイアログ「開始軸1位置」「終了軸1位置」はギャントリテーブルダイアログ「開始軸2位置」から算出
                MaxDelta = this.adjustmentPage.MaxDelta,
                SearchStep = this.adjustmentPage.SearchStep,            //サーチステップ「軸2」
                TorqueDiffLimit = this.adjustmentPage.InterAxisTorqueDiffLimit,    // 軸間トルク偏差リミット, 	// ver.10以降で追加
                CmdPosErrorLimit = this.adjustmentPage.InterAxisCmdPosErrorLimit, // 軸間指令位置偏差リミット 	// ver.10以降で追加
                IsRepeatedCorrection = this.adjustmentPage.IsRepeatedCorrection,
                GantryTableDialogStartPosition = this.adjustmentPage.GantryTableDialogStartPositionPulse,    //指令単位に変換前の値で保存する。
                GantryTableDialogEndPosition = this.adjustmentPage.GantryTableDialogEndPositionPulse,      //指令単位に変換前の値で保存する。        
                GantryTableDialogInputType = this.adjustmentPage.GantryTableDialogInputType,
                GantryTableDialogStepValue = this.adjustmentPage.GantryTableDialogStepValuePulse,
                GantryTableDialogCountValue = this.adjustmentPage.GantryTableDialogCountValue,
                IsPauseResumePerformed = this.adjustmentPage.IsPauseResumePerformed,
                SelectedMethodIndex = this.adjustmentPage.SelectedMethodIndex,           // ver.10以降で追加

                Comment = this.Comment,
            };
        }

        private void CommentCommandExec()
        {
            SetComment();
        }

        /// <summary>
        /// コメント入力ダイアログ表示
        /// </summary>
        /// <returns>true:ok false:キャンセル</returns>
        private bool SetComment()
        {
            // Returns false if the dialog's DataContext is not a GantryCommentDialogVm or the user
            // does not confirm. Comment changes only on OK, so a cancelled save keeps the old
            // text.
            GantryCommentDialog dialog = new();

            //OwnerをGantryWindowに変更するイベントをここで発火させ、GantryCommentDialogのOwnerをLInkViewにセットさせる。(ここでから直接設定出来ないため)
            this.SetGantryCommentDialogOwnerEvent?.Invoke(this, dialog);

            GantryCommentDialogVm? dlgVm = dialog.DataContext as GantryCommentDialogVm;
            if (dlgVm == null)
            {
                return false;
            }

            dlgVm.Comment = this.Comment;

            dialog.ShowDialog();

            if (dlgVm.Ok == false)
            {
                return false;
            }

            this.Comment = dlgVm.Comment;
            return true;
        }

        private void ShowAdjustmentPageCommandExec()
        {
            // The three Checked flags act as a radio group for the torque function's page buttons.
            // Each command sets one flag, clears the other two and notifies all three.
            this.IsCheckedAdjustment = true;
            this.IsCheckedAxisControl = false;
            this.IsCheckedHomingOperation = false;

            OnPropertyChanged(() => IsCheckedAdjustment);
            OnPropertyChanged(() => IsCheckedAxisControl);
            OnPropertyChanged(() => IsCheckedHomingOperation);
            this.CurrentPageVm = this.adjustmentPage;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        private void ShowAxisControlPageCommandExec()
        {
            this.IsCheckedAdjustment = false;
            this.IsCheckedAxisControl = true;
            this.IsCheckedHomingOperation = false;

            OnPropertyChanged(() => IsCheckedAdjustment);
            OnPropertyChanged(() => IsCheckedAxisControl);
            OnPropertyChanged(() => IsCheckedHomingOperation);
            // The device selection is refreshed from the page's current axis before the page is
            // shown, so it reflects devices swapped in by an offline load.
            this.SetDeviceInfo(this.axisControlPage.SelectedAxisIndex);
            this.CurrentPageVm = this.axisControlPage;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        private void ShowHomingOperationPageCommandExec()
        {
            this.IsCheckedAdjustment = false;
            this.IsCheckedAxisControl = false;
            this.IsCheckedHomingOperation = true;

            OnPropertyChanged(() => IsCheckedAdjustment);
            OnPropertyChanged(() => IsCheckedAxisControl);
            OnPropertyChanged(() => IsCheckedHomingOperation);
            // The homing page receives the current devices each time it is shown, for the same
            // reason.
            this.homingOperationPage.Axis1 = Axis1;
            this.homingOperationPage.Axis2 = Axis2;
            this.CurrentPageVm = this.homingOperationPage;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        private void ShowAxis1PageCommandExec()
        {
            // Radio group for the position function's two axis pages, with the same pattern as the
            // torque page buttons.
            this.IsCheckedAxis1 = true;
            this.IsCheckedAxis2 = false;

            OnPropertyChanged(() => IsCheckedAxis1);
            OnPropertyChanged(() => IsCheckedAxis2);
            this.CurrentPageVm = this.axis1Page;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        private void ShowAxis2PageCommandExec()
        {
            this.IsCheckedAxis1 = false;
            this.IsCheckedAxis2 = true;

            OnPropertyChanged(() => IsCheckedAxis1);
            OnPropertyChanged(() => IsCheckedAxis2);
            this.CurrentPageVm = this.axis2Page;
            this.OnPropertyChanged(() => CurrentPageVm);
        }

        private async void ReadCommandExec()
        {
            // Reads both amplifiers one after the other on the thread pool. If either read fails,
            // a message names the failed axis or both, and the method returns with the table
            // unchanged.
            ShowSplashDialog(Gantry.Properties.Resources.MsgReadAmp);


            bool isReadAxis1 = false;
            bool isReadAxis2 = false;
            // 軸1読み込み
            isReadAxis1 = await Task.Run(() => GantryManager.Instance.ReadParams(GantryParameters.AxisTypes.Axis1));
            // 軸2読み込み
            isReadAxis2 = await Task.Run(() => GantryManager.Instance.ReadParams(GantryParameters.AxisTypes.Axis2));

            if (!isReadAxis1)
            {
                if (!isReadAxis2)
                {
                    this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedReadAmp, Gantry.Properties.Resources.AxisBoth), MessageDialog.MessageTypes.Ok);
                    CloseSplashDialog();
                }
                else
                {
                    this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedReadAmp, Gantry.Properties.Resources.Axis1), MessageDialog.MessageTypes.Ok);
                    CloseSplashDialog();
                }
                return;
            }
            else if (!isReadAxis2)
            {
                this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedReadAmp, Gantry.Properties.Resources.Axis2), MessageDialog.MessageTypes.Ok);
                CloseSplashDialog();
                return;
            }

            // GetGearRatio is called for axis 2 only, before both axes' numerators and
            // denominators are copied into the dialog settings.
            GantryManager.Instance.Axis2.GetGearRatio();

            // 画面通信情報取得
            adjustmentPage.GantryTableDialogGearRatioY1Numerator = GantryManager.Instance.Axis1.GearRatioNumerator;
            adjustmentPage.GantryTableDialogGearRatioY1Denominator = GantryManager.Instance.Axis1.GearRatioDenominator;

            adjustmentPage.GantryTableDialogGearRatioY2Numerator = GantryManager.Instance.Axis2.GearRatioNumerator;
            adjustmentPage.GantryTableDialogGearRatioY2Denominator = GantryManager.Instance.Axis2.GearRatioDenominator;

            // Normal polarity: the table start is the amplifier's start position plus axis 2's
            // home offset in pulses. For example, start 1000 and offset pulses 200 give 1200,
            // which is then converted to command units with axis 2's ratio.
            if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Normal)
            {
                // 軸1原点＋軸2位置配列[0]＝軸1調整結果位置配列[0]
                // ギャントリダイアログ開始位置の値を設定
                // 軸1原点 + Params2.Start = 軸1原点 + アンプ位置[0](start + Step) × (-1)

                adjustmentPage.GantryTableDialogStartPositionPulse = GantryManager.Instance.ParamsAxis2.StartPosition + ElectricGearUtility.ConvertToPulse(this.HomeOffsetAxis2, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                adjustmentPage.GantryTableDialogStartPositionCommand = ElectricGearUtility.ConvertToCommand(adjustmentPage.GantryTableDialogStartPositionPulse, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                adjustmentPage.GantryTableDialogStepValuePulse = GantryManager.Instance.ParamsAxis2.Step;
                adjustmentPage.GantryTableDialogStepValueCommand = ElectricGearUtility.ConvertToCommand(adjustmentPage.GantryTableDialogStepValuePulse, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                adjustmentPage.GantryTableDialogCountValue = GantryManager.Instance.ParamsAxis2.Count;

                // 画面 調整値設定・調整結果画面の行を作成する。
                // ギャントリテーブルダイアログ開始軸2位置(pulse)=Param2.StartPosition
                // ギャントリテーブルダイアログ開始軸1位置(pulse)=ギャントリテーブルダイアログ開始軸2位置
                // ギャントリテーブルダイアログ開始軸1位置・ギャントリテーブルダイアログ開始軸1位置
                // 行作成時に指令への変換も行う。
                // ギャントリテーブルダイアログ開始軸2位置
                this.adjustmentPage.CreateAdjustmentItems();

                // Params2から調整値設定項目とギャントリテーブルダイアログデータ設定
                for (int i = 0; i < GantryManager.Instance.ParamsAxis2.Count; i++)
                {
                    // Every row gets the same run state: GearRatioErr when axis 2's ratio is
                    // outside 0.001 to 8000, otherwise AdjustedOK. A table read from an amplifier
                    // with a ratio in range is therefore eligible for writing.
                    var gearRatio = GantryManager.Instance.Axis2.GearRatio;
                    if (gearRatio > 8000d || gearRatio < 0.001)
                        this.adjustmentPage.AdjustmentItems[i].RunState = AdjustmentItem.RunStateTypes.GearRatioErr;
                    else
                        this.adjustmentPage.AdjustmentItems[i].RunState = AdjustmentItem.RunStateTypes.AdjustedOK;

                    this.adjustmentPage.AdjustmentItems[i].CorrectionPulseValue = GantryManager.Instance.ParamsAxis2.Values[i];
                    this.adjustmentPage.AdjustmentItems[i].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(GantryManager.Instance.ParamsAxis2.Values[i], GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                }
            }
            else if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Invert)
            {
                // 軸1原点-(軸2位置配列[最終カウント-1]) ＝ 軸1調整結果位置配列[0]
                // ギャントリダイアログ開始位置の値を設定
                // 軸1原点 - LastPoint(Params2.Start+(Params2.Step*(Count-1)))
                adjustmentPage.GantryTableDialogStartPositionPulse = -(GantryManager.Instance.ParamsAxis2.StartPosition + (GantryManager.Instance.ParamsAxis2.Step * (GantryManager.Instance.ParamsAxis2.Count - 1)) - ElectricGearUtility.ConvertToPulse(this.HomeOffsetAxis2, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator));

                adjustmentPage.GantryTableDialogStartPositionCommand = ElectricGearUtility.ConvertToCommand(adjustmentPage.GantryTableDialogStartPositionPulse, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                adjustmentPage.GantryTableDialogStepValuePulse = GantryManager.Instance.ParamsAxis2.Step;
                adjustmentPage.GantryTableDialogStepValueCommand = ElectricGearUtility.ConvertToCommand(adjustmentPage.GantryTableDialogStepValuePulse, GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                adjustmentPage.GantryTableDialogCountValue = GantryManager.Instance.ParamsAxis2.Count;

                // 画面 調整値設定・調整結果画面の行を作成する。
                // ギャントリテーブルダイアログ開始軸2位置(pulse)=Param2.StartPosition
                // ギャントリテーブルダイアログ開始軸1位置(pulse)=ギャントリテーブルダイアログ開始軸2位置
                // ギャントリテーブルダイアログ開始軸1位置・ギャントリテーブルダイアログ開始軸1位置
                // 行作成時に指令への変換も行う。
                // ギャントリテーブルダイアログ開始軸2位置
                this.adjustmentPage.CreateAdjustmentItems();

                // Params2から調整値設定項目とギャントリテーブルダイアログデータ設定
                for (int i = 0; i < GantryManager.Instance.ParamsAxis2.Count; i++)
                {
                    var gearRatio = GantryManager.Instance.Axis2.GearRatio;
                    if (gearRatio > 8000d || gearRatio < 0.001)
                        this.adjustmentPage.AdjustmentItems[i].RunState = AdjustmentItem.RunStateTypes.GearRatioErr;
                    else
                        this.adjustmentPage.AdjustmentItems[i].RunState = AdjustmentItem.RunStateTypes.AdjustedOK;
                    // Value i goes to row Count - i - 1 with its command value negated; with a
                    // count of 3, value 0 lands in row 2. The run state is set by i, which covers
                    // the same set of rows.
                    this.adjustmentPage.AdjustmentItems[GantryManager.Instance.ParamsAxis2.Count - i - 1].CorrectionPulseValue = GantryManager.Instance.ParamsAxis2.Values[i];
                    this.adjustmentPage.AdjustmentItems[GantryManager.Instance.ParamsAxis2.Count - i - 1].CorrectionCommandValue = -ElectricGearUtility.ConvertToCommand(GantryManager.Instance.ParamsAxis2.Values[i], GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                }
            }

            // Reached even when polarity is null and neither branch ran. The table is marked as
            // matching the amplifier, so Write stays disabled until something is edited.
            GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.SyncRAM_SyncEEP;

            // The last point is start + step × (count - 1) in command units; for example, start
            // 100, step 50 and count 5 give 300. A step of 0 or less, a count of 0 or above 250,
            // or an end beyond int.MaxValue produces a parameter warning, but the table stays
            // loaded.
            long endPosition = (long)(adjustmentPage.GantryTableDialogStepValueCommand * (adjustmentPage.GantryTableDialogCountValue - 1)) + adjustmentPage.GantryTableDialogStartPositionCommand;
			if (adjustmentPage.GantryTableDialogStepValueCommand <= 0
               || (adjustmentPage.GantryTableDialogCountValue == 0)
               || (adjustmentPage.GantryTableDialogCountValue >= 251)
               || (endPosition > int.MaxValue) ) 
            {
                ShowMessageDialog(Gantry.Properties.Resources.MsgErrorFailedReadParameter, MessageDialog.MessageTypes.Ok);
            }


            UpdateButtonEnabled();
            // 調整結果更新
            adjustmentPage.ShowAdjustmentState(null);

            CloseSplashDialog();
        }



        private bool CanReadCommandExec()
        {
            // Reading is offered only for the torque function, with axis 2 connected, no
            // adjustment running or paused, servo off and no homing in progress.
            if (this.SelectedFunction == FunctionTypes.Position)
                return false;

            if (GantryManager.Instance.Axis2.IsConnected == false) // 接続できていない
                return false;

            if (this.OnAdjustment)// 調整中
                return false;

            if (this.axisControlPage.IsServoOn || this.homingOperationPage.OnRunning)// サーボ状態 または 原点出し実施中
                return false;

            return true;
        }

        private async Task<bool> WriteParams(GantryParameters.WriteTypes type)
        {
            // Writes axis 2 only, rebuilding its parameters from the page's table first. On
            // success AmpRAMSync records how far the table has gone: Ram gives SyncRAM and Eep
            // gives SyncRAM_SyncEEP. On failure, the message and splash closing run on the UI
            // thread and AmpRAMSync is left unchanged.
            ShowSplashDialog(Gantry.Properties.Resources.MsgWriteAmp);

            if (!await Task.Run(() =>
            {
                // Params2を、画面通信情報より作成する。
                adjustmentPage.CreateGantryParametersOnAxis2();

                //書き込みが失敗した場合、他コマンドの実行を妨げないように、シリアル通信のトランザクションが残らないようにする。Write()中に通信を遮断して終了させる。
                if (!GantryManager.Instance.WriteParams(GantryParameters.AxisTypes.Axis2, type))
                {

                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedWriteAmp, Gantry.Properties.Resources.Axis2), MessageDialog.MessageTypes.Ok);
                        CloseSplashDialog();
                    }));
                    return false;
                }

                if (type == GantryParameters.WriteTypes.Eep)
                {
                    GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.SyncRAM_SyncEEP;
                    // After an EEPROM write, the bindings re-read axis 2's at-home flag.
                    OnPropertyChanged(() => IsAtHomeAxis2);
                }
                else
                {
                    GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.SyncRAM;
                }
                return true;
            }))
            {
                // 失敗
                return false;
            }

            // スプラッシュダイアログ消去
            CloseSplashDialog();

            this.UpdateButtonEnabled();

            return true;
        }

        /// <summary>
        /// RAM書き込み
        /// </summary>
        private async void WriteCommandExec()
        {
            await WriteParams(GantryParameters.WriteTypes.Ram);
        }

        private bool CanWriteCommandExec()
        {
            // RAM writing is offered only for the torque function, with axis 2 connected, nothing
            // running, at least one row, every row AdjustedOK, and the table not yet in the
            // amplifier (NotSync).
            if (this.SelectedFunction == FunctionTypes.Position)
            {
                return false;
            }

            if (GantryManager.Instance.Axis2.IsConnected == false) // 接続できていない
                return false;

            if (this.OnAdjustment)// 調整中
                return false;

            if (this.axisControlPage.IsServoOn || this.homingOperationPage.OnRunning)// サーボ状態 または 原点出し実施中
                return false;

            if (this.adjustmentPage.AdjustmentItems.Count == 0) // 調整結果数0 DL増加対応 2024.07.12
                return false;

            if (this.adjustmentPage.AdjustmentItems.FirstOrDefault(x => x.RunState != AdjustmentItem.RunStateTypes.AdjustedOK) != null) // 調整OKじゃない
                return false;

            if (GantryManager.Instance.AmpRAMSync != GantryManager.SyncState.NotSync) // 保存中
                return false;

            return true;
        }

        /// <summary>
        /// EEP書込み
        /// </summary>
        private async void WriteEEPCommandExec()
        {
            await WriteParams(GantryParameters.WriteTypes.Eep);
        }

        private bool CanWriteEEPCommandExec()
        {
            // Through this command, the EEPROM write is enabled only in state SyncRAM, that is,
            // right after a RAM write. It does not re-check the rows, because the RAM write did.
            if (this.SelectedFunction == FunctionTypes.Position)
            {
                return false;
            }

            if (GantryManager.Instance.Axis2.IsConnected == false) // 接続できていない
                return false;


            if (this.OnAdjustment)// 調整中
                return false;

            if (this.axisControlPage.IsServoOn || this.homingOperationPage.OnRunning)// サーボ状態 または 原点出し実施中
                return false;

            if (GantryManager.Instance.AmpRAMSync != GantryManager.SyncState.SyncRAM)// RAM書込みしていない
                return false;

            return true;
        }

        private async void AlarmClearCommandAxis1Exec()
        {
            // Clears the alarm through the live amplifier object. The Device held in Axis1 is not
            // involved.
            await GantryManager.Instance.Axis1.ClearAlarm();
        }

        private bool CanAlarmClearCommandAxis1Exec()
        {
            return this.ConnectType == ConnectTypes.Online;
        }

        private async void AlarmClearCommandAxis2Exec()
        {
            await GantryManager.Instance.Axis2.ClearAlarm();
        }

        private bool CanAlarmClearCommandAxis2Exec()
        {
            return this.ConnectType == ConnectTypes.Online;
        }

        #endregion

        /// <summary>
        /// 監視用スレッド
        /// </summary>
        /// <returns></returns>
        private async Task MonitoringConnectState()
        {
            // 初回の連携状態取得を行う。その後は通信不具合の発生時に実施。
            if (GantryManager.Instance.Axis1.IsConnected)
            {
                await this.ProcesseAfterConnectAmp(GantryManager.Instance.Axis1);
                this.OnPropertyChanged(() => this.IsAtHomeAxis1);
            }
            if (GantryManager.Instance.Axis2.IsConnected)
            {
                await this.ProcesseAfterConnectAmp(GantryManager.Instance.Axis2);
                this.OnPropertyChanged(() => this.IsAtHomeAxis2);
            }

            while (!this.abortReq)
            {
                // 接続が外れていた場合
                if (!IsConnectedAxis1 || !IsConnectedAxis2)
                {
                    Search.Instance.UpdateDevices();

                    // The adjust view is notified only while its page button is checked. The
                    // dispatcher is used because this loop runs off the UI thread.
                    if (this.IsCheckedAdjustment)
                    {
                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            this.DetectConnectErrorForAdjustEvent?.Invoke(this, null);
                        }));
                    }
                }

                if (!IsConnectedAxis1)   // 接続状態再確認
                {
                    // 一覧から該当するデバイスを検索
                    if (await this.ReConnectDevice(GantryManager.Instance.Axis1, this.Axis1))
                    {
                        // 再接続時にギャントリ画面を再度読み込ませない処理
                        if (IsConnectedAxis2)
                        {
                            CheckAmpVersion();
                        }
                    }
                    OnPropertyChanged(() => IsConnectedAxis1);
                    OnPropertyChanged(() => IsAtHomeAxis1);
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        this.UpdateButtonEnabled();
                    }));
                }

                if (!IsConnectedAxis2)   // 接続状態再確認
                {
                    // 一覧から該当するデバイスを検索
                    if (await this.ReConnectDevice(GantryManager.Instance.Axis2, this.Axis2))
                    {
                        // 再接続時にギャントリ画面を再度読み込ませない処理
                        if (IsConnectedAxis1)
                        {
                            CheckAmpVersion();
                        }
                    }
                    // AmpRAMSync is reset whenever axis 2 is found down in a pass, even if it
                    // reconnected in that same pass, so the table must be written again after axis
                    // 2 drops.
                    GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;
                    OnPropertyChanged(() => IsConnectedAxis2);
                    OnPropertyChanged(() => IsAtHomeAxis2);
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        this.UpdateButtonEnabled();
                    }));
                }

                // The axis-control refresh runs on this background thread, while the homing page
                // update is marshalled to the UI thread.
                this.axisControlPage.RefreshControlAvailability();
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.homingOperationPage.ParameterChanged();
                }));
                await Task.Delay(1000);
            }

            Application.Current.Dispatcher.Invoke(new Action(() =>
            {
                this.CloseWindowEvent?.Invoke(this, false);
            }));
        }

        /// <summary>
        /// 監視用スレッド
        /// </summary>
        /// <param name="comm"></param>
        /// <param name="axisIndex"></param>
        private void MonitoringAxisState(IComm comm, int axisIndex)
        {
            while (!this.abortReq)
            {
                // 接続済みならば
                if (comm.IsConnected)
                {
                    // 監視表示を更新する。
                    OnPropertyChanged($"AlarmStateAxis{axisIndex + 1}");   // アラーム状態
                    OnPropertyChanged($"IsServoOnAxis{axisIndex + 1}");    // サーボ状態
                    OnPropertyChanged($"PolarityAxis{axisIndex + 1}");       // 極性
                    OnPropertyChanged($"MagneticPolePosEsAxis{axisIndex + 1}");       // 磁極位置推定
                    OnPropertyChanged($"HomeOffsetAxis{axisIndex + 1}");    // 原点補正値

                    // Skipping these during adjustment also skips their getters' side effects. The
                    // error flags and the GetGearRatio call run only when bindings re-read the
                    // properties.
                    if (!this.OnAdjustment)
                    {
                        OnPropertyChanged($"PositionAxis{axisIndex + 1}");           // 位置情報
                        OnPropertyChanged($"TorqueAxis{axisIndex + 1}");             // トルク指令値
                        OnPropertyChanged($"GearRatioStrAxis{axisIndex + 1}");     // 電子ギア比
                    }
                }

                // 調整開始ボタンの活性を更新する。
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.adjustmentPage.StartAdjustmentCommand.RaiseCanExecuteChanged();
                }));
                // 中断ボタンの活性を更新する。
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.adjustmentPage.PauseAdjustmentCommand.RaiseCanExecuteChanged();
                }));
                // 再開ボタンの活性を更新する。
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.adjustmentPage.ResumeAdjustmentCommand.RaiseCanExecuteChanged();
                }));

                System.Threading.Thread.Sleep(100);   // 0.1秒間隔
            }
        }

        /// <summary>
        /// Method index given to files older than version 10.
        /// </summary>
        private readonly int selectedMethodIndex = 0;

        /// <summary>
        /// ギャントリ軸再接続処理
        /// </summary>
        /// <param name="comm">軸通信</param>
        /// <param name="device">デバイス情報</param>
        /// <returns>成否</returns>
        private async Task<bool> ReConnectDevice(IComm comm, Device device)
        {
            Device? devFound = Search.Instance.Devices.FirstOrDefault(x => x.Model == device.Model && x.Serial == device.Serial);

            Device? dev = devFound;
            if (dev == null)
            {
                return false;
            }

            device.UsbNo = dev.UsbNo;
            device.CPU1Version = dev.CPU1Version;
            device.CPU1Revision = dev.CPU1Revision;
            device.CPU2Version = dev.CPU2Version;
            device.CPU2Revision = dev.CPU2Revision;

            ConnectResults result;

            if ((result = comm.Connect(device)) != ConnectResults.OK)
            {
                return false;
            }

            // 連携状態確認によるパラメータ書き込みは調整画面の場合のみ実施する。　ギャントリ性能確認再接続後に上書きしないように。
            if (this.SelectedFunction == FunctionTypes.Torque)
            {
                await ProcesseAfterConnectAmp(comm);
            }

            return true;
        }

        /// <summary>
        /// 軸通信モデルの連携状態確認
        /// </summary>
        /// <param name="comm">軸通信</param>
        /// <returns></returns>
        private async Task ProcesseAfterConnectAmp(IComm comm)
        {
            // 軸連携：単軸で使えば装置が止まるので、「その動きで問題ないか？」を確認させる
            this.interaxisCoordination = comm.IsInteraxisCoordination;

            if (comm.AlarmState == AlarmStateTypes.Alarm)
            {
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.ShowSplashDialog(Gantry.Properties.Resources.MsgInProgress);
                }));

                // 戻り値はタイムアウト以外の要因じゃないと判別できないので参考程度に
                bool ret = await comm.ClearAlarm();

                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    this.CloseSplashDialog();
                }));

                if (comm.AlarmState == AlarmStateTypes.Alarm)  // 内部で通信にかかっているので、通信が正常にできればクリアされている
                {
                    // 効かない時はメッセージを出して終了させる
                    if (!this.abortReq)
                    {
                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            GantryErrorClose(Gantry.Properties.Resources.MsgErrorCantClearAlarm);
                        }));
                    }
                }
                else if (ret == false) // アラームは解除できていて、何かしらのエラーで止まったならば
                {
                    if (!this.abortReq)
                    {
                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            GantryErrorClose();
                        }));
                    }
                }
                else if (comm.RunModeOn() == false && !this.abortReq)  // アラームは解除できていて、運転モードが移行できないならば
                {
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        GantryErrorClose();
                    }));
                }
            }
            else if (comm.RunModeOn() == false && !this.abortReq)  // アラームSet以外で、運転モードが移行できないならば
            {
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    GantryErrorClose();
                }));
            }
        }

        /// <summary>
        /// 原点出し状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateAtHomeAxis1Event(object? sender, EventArgs e)
        {
            // The at-home notice is raised only while the axis is connected. While disconnected,
            // the bindings keep their last value.
            if (GantryManager.Instance.Axis1.IsConnected)
            {
                OnPropertyChanged(() => IsAtHomeAxis1);
            }
        }

        /// <summary>
        /// 原点出し状態更新イベント
        /// </summary>
        /// <param name="sender">送信者</param>
        /// <param name="e">引数</param>
        private void UpdateAtHomeAxis2Event(object? sender, EventArgs e)
        {
            if (GantryManager.Instance.Axis2.IsConnected)
            {
                OnPropertyChanged(() => IsAtHomeAxis2);
            }
        }

        /// <summary>
        /// アンプバージョン不一致チェック
        /// </summary>
        private void CheckAmpVersion()
        {
            // Both axes must run identical CPU1 and CPU2 versions and revisions. Any difference
            // shows both sets, stops the monitoring loops and closes the window.
            if (Axis1.CPU1Version != Axis2.CPU1Version
                || Axis1.CPU1Revision != Axis2.CPU1Revision
                || Axis1.CPU2Version != Axis2.CPU2Version
                || Axis1.CPU2Revision != Axis2.CPU2Revision)
            {
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorDefferentAmpVersion,
                        Axis1.CPU1Version, Axis1.CPU1Revision, Axis1.CPU2Version, Axis1.CPU2Revision,
                        Axis2.CPU1Version, Axis2.CPU1Revision, Axis2.CPU2Version, Axis2.CPU2Revision),
                        MessageDialog.MessageTypes.Ok);

                    this.abortReq = true;
                    this.CloseWindowEvent?.Invoke(this, false);
                }));
            }
        }

        /// <summary>
        /// 再接続処理と再読み込み処理が存在する為の別メソッド化
        /// </summary>
        /// <returns></returns>
        private async Task MonitoringConnectStateBasedOnPosition()
        {
            // Position-function connection loop, run about once per second until abortReq. It
            // makes no initial alarm or run-mode pass, and ReConnectDevice skips that pass for
            // this function too. After a reconnect, the axis page instead re-reads its parameters,
            // first telling the user and discarding any conversion in progress.
            while (!this.abortReq)
            {
                // 接続が外れていた場合
                if (!IsConnectedAxis1 || !IsConnectedAxis2)
                {
                    Search.Instance.UpdateDevices();
                }

                // Y1軸再接続初期処理
                if (!IsConnectedAxis1)
                {
                    // 一覧から該当するデバイスを検索
                    if (await this.ReConnectDevice(GantryManager.Instance.Axis1, this.Axis1))
                    {
                        if (IsConnectedAxis2)
                        {
                            CheckAmpVersion();
                        }

                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            // 通信エラー発生中の読み込み作業と競合しているので、その部分だけ例外として処理させる
                            if (this.axis1Page.IsConversion)
                            {
                                this.ShowMessageDialog(Gantry.Properties.Resources.MsgInfoReconnectAmp, MessageDialog.MessageTypes.Ok);
                                this.axis1Page.ClearConvertData();
                            }
                            ShowSplashDialog(Gantry.Properties.Resources.MsgReadAmp);
                        }));

                        // Same codes as in the ConnectType setter: -1 only reports, while 1 and 2
                        // close the window. The parameters are still applied whenever
                        // ReadParameter leaves them non-null.
                        GantryParameters? parameters = new GantryParameters();
                        int result = await Task.Run(() => this.axis1Page.ReadParameter(out parameters));

                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            if (result == -1)
                            {
                                this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedRead, Gantry.Properties.Resources.Axis1), MessageDialog.MessageTypes.Ok);
                            }
                            else if (result == 1)
                            {
                                this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorMotorType, Gantry.Properties.Resources.Axis1));
                            }
                            else if (result == 2)
                            {
                                this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorControlMode, Gantry.Properties.Resources.Axis1));
                            }

                            if (parameters != null)
                            {
                                axis1Page.SetGantryParameters(parameters);
                                axis1Page.ParameterChanged();
                            }
                            CloseSplashDialog();
                        }));
                    }

                    // These run on every pass while axis 1 is down, whether or not the reconnect
                    // worked. The page's Comm and its Read and Write commands therefore track the
                    // current connection.
                    OnPropertyChanged(() => IsConnectedAxis1);
                    OnPropertyChanged(() => IsAtHomeAxis1);
                    this.axis1Page.ParameterChanged();
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        this.axis1Page.Comm = GantryManager.Instance.Axis1;
                        this.axis1Page.ReadCommand.RaiseCanExecuteChanged();
                        this.axis1Page.WriteCommand.RaiseCanExecuteChanged();
                    }));
                }

                // Y2軸再接続初期処理
                if (!IsConnectedAxis2)
                {
                    // 一覧から該当するデバイスを検索
                    if (await this.ReConnectDevice(GantryManager.Instance.Axis2, this.Axis2))
                    {
                        if (IsConnectedAxis1)
                        {
                            CheckAmpVersion();
                        }

                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            // 通信エラー発生中の読み込み作業と競合しているので、その部分だけ例外として処理させる
                            if (this.axis2Page.IsConversion)
                            {
                                this.ShowMessageDialog(Gantry.Properties.Resources.MsgInfoReconnectAmp, MessageDialog.MessageTypes.Ok);
                                this.axis2Page.ClearConvertData();
                            }
                            ShowSplashDialog(Gantry.Properties.Resources.MsgReadAmp);
                        }));

                        GantryParameters? parameters = new GantryParameters();
                        int result = await Task.Run(() => this.axis2Page.ReadParameter(out parameters));

                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            if (result == -1)
                            {
                                this.ShowMessageDialog(string.Format(Gantry.Properties.Resources.MsgErrorFailedRead, Gantry.Properties.Resources.Axis2), MessageDialog.MessageTypes.Ok);
                            }
                            else if (result == 1)
                            {
                                this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorMotorType, Gantry.Properties.Resources.Axis2));
                            }
                            else if (result == 2)
                            {
                                this.GantryErrorClose(string.Format(Gantry.Properties.Resources.MsgErrorControlMode, Gantry.Properties.Resources.Axis2));
                            }

                            if (parameters != null)
                            {
                                axis2Page.SetGantryParameters(parameters);
                                axis2Page.ParameterChanged();
                            }
                            CloseSplashDialog();
                        }));
                    }
                    // Axis 2 counterpart of the refresh above, also run on every pass while axis 2
                    // is down.
                    OnPropertyChanged(() => IsConnectedAxis2);
                    OnPropertyChanged(() => IsAtHomeAxis2);
                    this.axis2Page.ParameterChanged();
                    Application.Current.Dispatcher.Invoke(new Action(() =>
                    {
                        this.axis2Page.Comm = GantryManager.Instance.Axis2;
                        this.axis2Page.ReadCommand.RaiseCanExecuteChanged();
                        this.axis2Page.WriteCommand.RaiseCanExecuteChanged();
                    }));
                }
                await Task.Delay(1000);
            }

            // Runs once abortReq ends the loop, asking the window to close with false, as the
            // error paths do.
            Application.Current.Dispatcher.Invoke(new Action(() =>
            {
                this.CloseWindowEvent?.Invoke(this, false);
            }));
        }
    }
}
