/*
 * View model for a two-axis gantry's homing page. Its per-axis properties read and write servo
 * amplifier objects, with Values[0] for Axis1 and Values[1] for Axis2. It also passes the
 * minimum-torque search settings through to GantryManager.Instance.MinTorqueSearchItems.
 * StartCommand runs MoveOriginStart, which checks connection, run mode and the inter-axis position
 * error. It then, on a background task, runs magnetic pole estimation on both axes, homes them
 * through HomeAxis or HomeAxes, runs the adjustment page's minimum-torque scan, and homes Axis2
 * again at the best point. StopCommand sets the shared abortReq flag, which WaitMoveDone and the
 * sequence poll. OnRunning is set true before the sequence and false after it, which gates both
 * commands.
 */
using Gantry.Common;
using static Gantry.Types.Enums;
using Gantry.Model;
using Gantry.Properties;
using Gantry.Utilities;
using Minas6Tools;
using System.Threading.Tasks;
using System.Windows;
using SolveRex;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using System;
using System.Windows.Threading;
using Object = Gantry.Model.Object;


namespace Gantry.ViewModel.Pages
{
    public class HomingOperationPageVm : PageVMBase
    {
        #region フィールド

        /// <summary>
        /// Homing method code sent for Axis2 after the torque scan in MoveOriginStart. The
        /// constructor also looks up its display label. It must appear in
        /// HomingMethods.Config.ParameterSelectionItemsValue, or the constructor's indexing fails.
        /// </summary>
        private static readonly int AxisHomingMethodCurrentPositionIsHome = 37;      //入力パラメータ16進数 対象オブジェクトの現在位置を0として原点復帰（実験用に考案手法） 

        // CommAmpからの取得情報も含めると多すぎるので自分でもつ
        private bool abortReq = false;
        /// <summary>
        /// Backing field for OnRunning; assign through the property so commands and listeners are
        /// refreshed.
        /// </summary>
        private bool onRunning = false;

        /// <summary>
        /// Backing fields for Axis1/Axis2, which raise change notification on set. The homing
        /// sequence itself reads the axes through GantryManager.Instance instead.
        /// </summary>
        private Minas6Tools.Common.Device axis1;
        private Minas6Tools.Common.Device axis2;
        /// <summary>
        /// Adjustment page used for the minimum-torque scan, its Speed and AccelarationTime values,
        /// its abort reset and its OnAdjustment status.
        /// </summary>
        private AdjustmentPageVm adjustmentPage;
        #endregion

        #region イベント
        /// <summary>
        /// Handlers show the dialog and store the user's answer in args.Result, which callers read
        /// right after raising the event.
        /// </summary>
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;
        /// <summary>
        /// Raised from the OnRunning setter with null arguments whenever the running state is
        /// assigned.
        /// </summary>
        public event EventHandler<EventArgs> UpdateHomingOperationStateEvent;
        /// <summary>
        /// Raised by MoveOriginStart when both axes are connected but either is not in run mode;
        /// the sequence then stops before any motion.
        /// </summary>
        public event EventHandler GantryErrorCloseEvent;
        /// <summary>
        /// Raised before and after each wait on an Axis1 homing move so the view can refresh its
        /// at-home display.
        /// </summary>
        public event EventHandler UpdateAtHomeAxis1Event;
        /// <summary>
        /// Axis2 counterpart of UpdateAtHomeAxis1Event, raised around Axis2 homing moves in
        /// HomeAxes and MoveOriginStart.
        /// </summary>
        public event EventHandler UpdateAtHomeAxis2Event;
        #endregion


        /// <summary>
        /// Looks up the amplifier objects by numeric key, wires the commands and resolves the label
        /// for the fixed Axis2 method. The ObjectsDic keys must all exist, or the indexer lookups
        /// fail during construction.
        /// </summary>
        public HomingOperationPageVm(AdjustmentPageVm adjustmentPageVm)
        {
            TargetPosition = GantryManager.Instance.Objects.ObjectsDic[6322688];
            ProfileVelocity = GantryManager.Instance.Objects.ObjectsDic[6324480];
            ProfileAcceleration = GantryManager.Instance.Objects.ObjectsDic[6324992];
            TorqueActualValue = GantryManager.Instance.Objects.ObjectsDic[6321920];

            // Each of these objects holds one value per axis: index 0 is Axis1, index 1 is Axis2.
            HomingMethods = GantryManager.Instance.Objects.ObjectsDic[6330368];
            TorqueLimit = GantryManager.Instance.Objects.ObjectsDic[5459968];
            RecogTime = GantryManager.Instance.Objects.ObjectsDic[5460224];
            HomingDetectionVelocity = GantryManager.Instance.Objects.ObjectsDic[5460480];
            HighSpeed = GantryManager.Instance.Objects.ObjectsDic[6330625];
            LowSpeed = GantryManager.Instance.Objects.ObjectsDic[6330626];
            Acceleration = GantryManager.Instance.Objects.ObjectsDic[6330880];
            Offset = GantryManager.Instance.Objects.ObjectsDic[6323200];

            // コマンド初期化
            StartCommand = new DelegateCommand(StartCommandExec, CanStartCommandExec);
            // CanExecute for both commands is re-queried from the OnRunning setter and from
            // ParameterChanged.
            StopCommand = new DelegateCommand(StopCommandExec, CanStopCommandExec);

            //軸2原点復帰方法を特別手法に変更
            ObjectsConfig config = HomingMethods.Config;
            // The value and label lists run in parallel, so the value's position picks its label.
            // For example, if the constant were third in ParameterSelectionItemsValue, the third
            // ParameterSelectionItems entry is used. A missing value gives index -1 and the list
            // indexer throws.
            Axis2HomingMethod = config.ParameterSelectionItems[
                config.ParameterSelectionItemsValue.IndexOf(AxisHomingMethodCurrentPositionIsHome)];

            adjustmentPage = adjustmentPageVm;
        }

        #region プロパティ

        /// <summary>
        /// 実行ボタンコマンド
        /// </summary>
        public DelegateCommand StartCommand { get; private set; }
        /// <summary>
        /// 中断ボタンコマンド
        /// </summary>
        public DelegateCommand StopCommand { get; private set; }

        /// <summary>
        /// 軸1速度情報
        /// </summary>
        public Minas6Tools.Common.Device Axis1 { get => axis1; set { axis1 = value; OnPropertyChanged(() => Axis1); } }
        /// <summary>
        /// 軸2速度情報
        /// </summary>
        public Minas6Tools.Common.Device Axis2 { get => axis2; set { axis2 = value; OnPropertyChanged(() => Axis2); } }

        /// <summary>
        /// プロファイル速度
        /// </summary>
        public Object ProfileVelocity { get; set; }
        /// <summary>
        /// プロファイル加速度
        /// </summary>
        public Object ProfileAcceleration { get; set; }
        /// <summary>
        /// 目標位置
        /// </summary>
        public Object TargetPosition { get; set; }
        /// <summary>
        /// トルク実効値
        /// </summary>
        public Object TorqueActualValue { get; set; }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 暖機運転時の回数変更幅
        /// </summary>
        public int WarmUpDelta
        {
            // Stored only in MinTorqueSearchItems, so the adjustment page's scan sees whatever is
            // entered here.
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpDelta; }
            set
            {
                GantryManager.Instance.MinTorqueSearchItems.WarmUpDelta = value;
                OnPropertyChanged(() => WarmUpDelta);
            }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 暖機運転時の速度 (r/min)
        /// </summary>
        public long WarmUpSpeed
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpSpeed; }
            set
            {
                GantryManager.Instance.MinTorqueSearchItems.WarmUpSpeed = value;
                OnPropertyChanged(() => WarmUpSpeed);
            }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 暖機運転時の加減速時間 (ms)
        /// </summary>
        public long WarmUpAccelarationTime
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpAccelarationTime; }
            set
            {
                GantryManager.Instance.MinTorqueSearchItems.WarmUpAccelarationTime = value;
                OnPropertyChanged(() => WarmUpAccelarationTime);
            }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 暖機運転時の行き来を行う回数
        /// </summary>
        public int WarmUpCount
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpCount; }
            set
            {
                GantryManager.Instance.MinTorqueSearchItems.WarmUpCount = value;
                OnPropertyChanged(() => WarmUpCount);
            }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 暖機運転を行わないトルク閾値
        /// </summary>
        public int WarmUpSkipTorque
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpSkipTorque; }
            set
            {
                GantryManager.Instance.MinTorqueSearchItems.WarmUpSkipTorque = value;
                OnPropertyChanged(() => WarmUpSkipTorque);
            }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 最小トルク探索最大偏差量
        /// </summary>
        public int MaxDelta
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.MaxDelta; }
            set { GantryManager.Instance.MinTorqueSearchItems.MaxDelta = value; OnPropertyChanged(() => MaxDelta); }
        }

        /// <summary>
        /// Read-only bound for MaxDelta; it is refreshed only through RaiseAllPropertyChanged.
        /// </summary>
        public int MaxDeltaMin
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.MaxDeltaMin; }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 最小トルク探索刻み幅
        /// </summary>
        public int SearchStep
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.SearchStep; }
            set { GantryManager.Instance.MinTorqueSearchItems.SearchStep = value; OnPropertyChanged(() => SearchStep); }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 軸間トルク差リミット
        /// </summary>
        public int InterAxisTorqueDiffLimit
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.InterAxisTorqueDiffLimit; }
            set { GantryManager.Instance.MinTorqueSearchItems.InterAxisTorqueDiffLimit = value; OnPropertyChanged(() => InterAxisTorqueDiffLimit); }
        }

        /// <summary>
        /// 最小トルク探索パラメータ設定項目 軸間指令位置誤差リミット
        /// </summary>
        public int InterAxisCmdPosErrorLimit
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.InterAxisCmdPosErrorLimit; }
            set { GantryManager.Instance.MinTorqueSearchItems.InterAxisCmdPosErrorLimit = value; OnPropertyChanged(() => InterAxisCmdPosErrorLimit); }
        }

        /// <summary>
        /// 調整方法選択 index
        /// </summary>
        public int SelectedMethodIndex
        {
            // 0 homes Axis1 alone via HomeAxis; any other value homes both axes via HomeAxes. The
            // value 1 also triggers the confirmation dialog in MoveOriginStart.
            get { return GantryManager.Instance.MinTorqueSearchItems.SelectedMethodIndex; }
            set { GantryManager.Instance.MinTorqueSearchItems.SelectedMethodIndex = value; OnPropertyChanged(() => SelectedMethodIndex); }
        }

        /// <summary>
        /// Axis1原点復帰方式コンボボックス選択状態
        /// </summary>
        public int HomingMethodsValue
        {
            // Turns the stored method code into a combo box index. FindIndex gives -1 when the
            // code is not in the selection list.
            get { return HomingMethods.Config.ParameterSelectionItemsValue.FindIndex(x => x == HomingMethods.Values[0]); }
            set
            {
                // Index equal to the current one returns early with no notification; otherwise the
                // index is turned back into a code. For example, index 2 stores
                // ParameterSelectionItemsValue[2] into Values[0].
                if (value == HomingMethodsValue)
                    return;
                else
                    HomingMethods.Values[0] = HomingMethods.Config.ParameterSelectionItemsValue[value];
                OnPropertyChanged(() => HomingMethodsValue);
            }
        }

        /// <summary>
        /// Axis2原点復帰方式コンボボックス選択状態
        /// </summary>
        public int HomingMethodsValue_Axis2
        {
            // Same mapping as HomingMethodsValue, but against Values[1].
            get { return HomingMethods.Config.ParameterSelectionItemsValue.FindIndex(x => x == HomingMethods.Values[1]); }
            set
            {
                if (value == HomingMethodsValue_Axis2)
                    return;
                else
                    HomingMethods.Values[1] = HomingMethods.Config.ParameterSelectionItemsValue[value];
                OnPropertyChanged(() => HomingMethodsValue_Axis2);
            }
        }

        /// <summary>
        /// 原点復帰方式
        /// </summary>
        public Object HomingMethods { get; set; }

        /// <summary>
        /// Axis1トルクリミット値
        /// </summary>
        public double TorqueLimitValue
        {
            // The object stores the limit in tenths. A stored 1500 shows as 150.0, and entering
            // 123.45 stores (int)1234.5 = 1234, truncated rather than rounded.
            get { return TorqueLimit.Values[0] / 10.0; }
            set
            {
                var val = (int)(value * 10.0);
                if (val == TorqueLimit.Values[0])
                    return;
                else
                    TorqueLimit.Values[0] = val;
                OnPropertyChanged(() => TorqueLimitValue);
            }
        }

        /// <summary>
        /// Axis2トルクリミット値
        /// </summary>
        public double TorqueLimitValue_Axis2
        {
            // Axis2 version of the tenths conversion, using Values[1].
            get { return TorqueLimit.Values[1] / 10.0; }
            set
            {
                var val = (int)(value * 10.0);
                if (val == TorqueLimit.Values[1])
                    return;
                else
                    TorqueLimit.Values[1] = val;
                OnPropertyChanged(() => TorqueLimitValue_Axis2);
            }
        }

        /// <summary>
        /// [Axis1]トルクリミット
        /// </summary>
        public Object TorqueLimit { get; set; }

        /// <summary>
        /// トルクリミット最大値
        /// </summary>
        public double TorqueLimitMaximum { get { return TorqueLimit.Config.NumericMax / 10.0; } }

        /// <summary>
        /// トルクリミット最小値
        /// </summary>
        public double TorqueLimitMinimum { get { return TorqueLimit.Config.NumericMin / 10.0; } }

        /// <summary>
        /// Axis1原点復帰完了認識時間
        /// </summary>
        public int RecogTimeValue
        {
            // Passed as ushort to SetMoveOriginParams, so values outside 0..65535 wrap when sent.
            get { return RecogTime.Values[0]; }
            set
            {
                if (value == RecogTime.Values[0])
                    return;
                else
                    RecogTime.Values[0] = value;
                OnPropertyChanged(() => RecogTimeValue);
            }
        }

        /// <summary>
        /// Axis2原点復帰完了認識時間
        /// </summary>
        public int RecogTimeValue_Axis2
        {
            get { return RecogTime.Values[1]; }
            set
            {
                if (value == RecogTime.Values[1])
                    return;
                else
                    RecogTime.Values[1] = value;
                OnPropertyChanged(() => RecogTimeValue_Axis2);
            }
        }

        /// <summary>
        /// 原点復帰完了認識時間
        /// </summary>
        public Object RecogTime { get; set; }

        /// <summary>
        /// Axis1原点検出速度（iNV单位⇔画面上 rpm）
        /// </summary>
        public long HomingDetectionVelocityValue
        {
            // The cast to uint reads the stored int as unsigned, so a stored -1 shows as
            // 4294967295. The setter casts back with (int), so values above int.MaxValue wrap to
            // negatives.
            get { return (uint)HomingDetectionVelocity.Values[0]; }
            set
            {
                if (value == HomingDetectionVelocity.Values[0])
                    return;
                else
                    HomingDetectionVelocity.Values[0] = (int)value;
            }
        }

        /// <summary>
        /// Axis2原点検出速度（iNV单位⇔画面上 rpm）
        /// </summary>
        public long HomingDetectionVelocityValue_Axis2
        {
            get { return (uint)HomingDetectionVelocity.Values[1]; }
            set
            {
                if (value == HomingDetectionVelocity.Values[1])
                    return;
                else
                    HomingDetectionVelocity.Values[1] = (int)value;
            }
        }

        /// <summary>
        /// 原点検出速度
        /// </summary>
        public Object HomingDetectionVelocity { get; }

        /// <summary>
        /// Axis1高速
        /// </summary>
        public long HighSpeedValue
        {
            // Same unsigned view as HomingDetectionVelocityValue; it is sent as uint in
            // SetMoveOriginParams.
            get { return (uint)HighSpeed.Values[0]; }
            set
            {
                if (value == HighSpeed.Values[0])
                    return;
                else
                    HighSpeed.Values[0] = (int)value;
                OnPropertyChanged(() => HighSpeedValue);
            }
        }

        /// <summary>
        /// Axis2高速
        /// </summary>
        public long HighSpeedValue_Axis2
        {
            get { return (uint)HighSpeed.Values[1]; }
            set
            {
                if (value == HighSpeed.Values[1])
                    return;
                else
                    HighSpeed.Values[1] = (int)value;
                OnPropertyChanged(() => HighSpeedValue_Axis2);
            }
        }

        /// <summary>
        /// 高速
        /// </summary>
        public Object HighSpeed { get; set; }

        /// <summary>
        ///  Axis1低速
        /// </summary>
        public long LowSpeedValue
        {
            // Unsigned view of Values[0], sent as the low-speed argument of SetMoveOriginParams.
            get { return (uint)LowSpeed.Values[0]; }
            set
            {
                if (value == LowSpeed.Values[0])
                    return;
                else
                    LowSpeed.Values[0] = (int)value;
                OnPropertyChanged(() => LowSpeedValue);
            }
        }

        /// <summary>
        /// Axis2低速
        /// </summary>
        public long LowSpeedValue_Axis2
        {
            get { return (uint)LowSpeed.Values[1]; }
            set
            {
                if (value == LowSpeed.Values[1])
                    return;
                else
                    LowSpeed.Values[1] = (int)value;
                OnPropertyChanged(() => LowSpeedValue_Axis2);
            }
        }

        /// <summary>
        /// 低速
        /// </summary>
        public Object LowSpeed { get; set; }

        /// <summary>
        ///  Axis1加減速
        /// </summary>
        public long AccelerationValue
        {
            // Unsigned view of Values[0], sent as uint for acceleration when homing.
            get { return (uint)Acceleration.Values[0]; }
            set
            {
                if (value == Acceleration.Values[0])
                    return;
                else
                    Acceleration.Values[0] = (int)value;
                OnPropertyChanged(() => AccelerationValue);
            }
        }

        /// <summary>
        /// Axis2加減速
        /// </summary>
        public long AccelerationValue_Axis2
        {
            get { return (uint)Acceleration.Values[1]; }
            set
            {
                if (value == Acceleration.Values[1])
                    return;
                else
                    Acceleration.Values[1] = (int)value;
                OnPropertyChanged(() => AccelerationValue_Axis2);
            }
        }

        /// <summary>
        /// 加減速
        /// </summary>
        public Object Acceleration { get; set; }

        /// <summary>
        /// Axis1原点オフセット
        /// </summary>
        public int OffsetValue
        {
            // Offset stays a signed int and is passed through to SetMoveOriginParams without a
            // cast.
            get { return Offset.Values[0]; }
            set
            {
                if (value == Offset.Values[0])
                    return;
                else
                    Offset.Values[0] = value;
                OnPropertyChanged(() => OffsetValue);
            }
        }

        /// <summary>
        /// Axis2原点オフセット
        /// </summary>
        public int OffsetValue_Axis2
        {
            get { return Offset.Values[1]; }
            set
            {
                if (value == Offset.Values[1])
                    return;
                else
                    Offset.Values[1] = value;
                OnPropertyChanged(() => OffsetValue_Axis2);
            }
        }

        /// <summary>
        /// オフセット
        /// </summary>
        public Object Offset { get; set; }


        /// <summary>
        /// 接続状態[Axis1]
        /// </summary>
        public bool IsConnectedAxis1 => GantryManager.Instance.Axis1.IsConnected;

        /// <summary>
        /// 接続状態[Axis2]
        /// </summary>
        public bool IsConnectedAxis2 => GantryManager.Instance.Axis2.IsConnected;

        /// <summary>
        /// 処理の実行中かどうか
        /// </summary>
        public bool OnRunning
        {
            // Read by both CanExecute checks and by MoveOriginStart's re-entry guard.
            get => onRunning;
            set
            {
                // Every assignment notifies, re-queries both commands and raises
                // UpdateHomingOperationStateEvent, even if the value did not change.
                onRunning = value;
                OnPropertyChanged(() => OnRunning);
                StartCommand.RaiseCanExecuteChanged();
                StopCommand.RaiseCanExecuteChanged();
                UpdateHomingOperationStateEvent?.Invoke(this, null);
            }
        }

        public string Axis2HomingMethod { get; }

        #endregion

        /// <summary>
        /// パラメータ切り替えイベント
        /// </summary>
        public override void ParameterChanged() {
            // Refreshes every binding, then re-queries the commands on the UI thread, since
            // connection and alarm state feed CanStartCommandExec.
            RaiseAllPropertyChanged();
            Application.Current.Dispatcher.Invoke(new Action(() =>
            {
                StartCommand.RaiseCanExecuteChanged();
                StopCommand.RaiseCanExecuteChanged();
            }));
        }

        #region メソッド
        /// <summary>
        /// Raises ShowMessageDialogEvent and returns the Result the handler filled in. It calls
        /// directly when already on the dispatcher thread or when no dispatcher exists. Otherwise
        /// it marshals synchronously with Dispatcher.Invoke, so the answer is ready on return.
        /// </summary>
        private MessageBoxResult ShowMessageDialog(string message,
            MessageDialog.MessageTypes type = MessageDialog.MessageTypes.OnlyOK)
        {
            var args = new ShowMessageArgs()
            {
                Message = message,
                Type = type,
            };
            // CheckAccess is true only on the dispatcher's own thread, which avoids a nested
            // Invoke there.
            if (Application.Current?.Dispatcher == null || Application.Current.Dispatcher.CheckAccess())
                ShowMessageDialogEvent?.Invoke(this, args);
            else
                Application.Current.Dispatcher.Invoke(new Action(() => { ShowMessageDialogEvent?.Invoke(this, args); }));
            return args.Result;
        }

        /// <summary>
        /// 実行ボタンコマンド発行
        /// </summary>
        private void StartCommandExec()
        {
            // MoveOriginStart is async void, so the command returns at its first await and
            // failures are reported through dialogs rather than to the caller.
            MoveOriginStart();
        }

        /// <summary>
        /// 実行ボタンコマンド可否判定
        /// </summary>
        /// <returns>可否判定</returns>
        private bool CanStartCommandExec()
        {
            // 接続状態確認
            if (!GantryManager.Instance.Axis1.IsConnected
                || !GantryManager.Instance.Axis2.IsConnected)
                return false;

            // アラーム状態確認
            if (GantryManager.Instance.Axis1.AlarmState == AlarmStateTypes.Alarm
                || GantryManager.Instance.Axis2.AlarmState == AlarmStateTypes.Alarm)
                return false;

            // Start is allowed only when both axes are connected, neither is in alarm, and no
            // sequence is running.
            return !OnRunning;
        }

        /// <summary>
        /// 中断ボタンコマンド発行
        /// </summary>
        private void StopCommandExec()
        {
            MoveStop();
        }

        /// <summary>
        /// 中断ボタンコマンド可否判定
        /// </summary>
        /// <returns>可否判定</returns>
        private bool CanStopCommandExec()
        {
            // Stop is enabled only while a sequence is running.
            return OnRunning;
        }

        /// <summary>
        /// 中断処理
        /// </summary>
        private async void MoveStop()
        {
            // Sets abortReq and stops the adjustment scan off the UI thread. The running sequence
            // sees the flag in WaitMoveDone, in HomeAxis and after the torque scan.
            await Task.Run(() =>
            {
                abortReq = true;
                adjustmentPage.AdjustmentStop();
            });
        }

        /// <summary>
        /// 原点復帰の開始処理
        /// </summary>
        private async void MoveOriginStart()
        {
            // The run-mode check applies only when both axes are connected; a disconnected axis
            // falls through to the later connection check and its failure dialog.
            if (GantryManager.Instance.Axis1.IsConnected
            && GantryManager.Instance.Axis2.IsConnected)
            {
                if (!GantryManager.Instance.Axis1.IsRunMode
                || !GantryManager.Instance.Axis2.IsRunMode)
                {
                    GantryErrorCloseEvent(this, null);
                    return;
                }
            }

            // 調整方法選択がAxesの場合、確認メッセージを表示
            if (SelectedMethodIndex == 1)
            {
                // The dialog is raised synchronously on the UI thread, and only a Result of No
                // cancels the start.
                var args = new ShowMessageArgs { Type = MessageDialog.MessageTypes.OKCancel, Message = Resources.MsgCommandDelayConfirm };
                Application.Current.Dispatcher.Invoke(() => { ShowMessageDialogEvent?.Invoke(this, args); });
                if (args.Result == MessageBoxResult.No)
                    return;
            }

            // 操作時の総合チェック
            if (OnRunning)
            {
                // Guards against a second start while the async sequence is still running.
                ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                {
                    Type = MessageDialog.MessageTypes.OnlyOK,
                    Message = Resources.MsgErrorFailedHomingOperation
                });
                return;
            }

            // 接続状態確認
            if (!GantryManager.Instance.Axis1.IsConnected
                || !GantryManager.Instance.Axis2.IsConnected)
            {
                ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                {
                    Type = MessageDialog.MessageTypes.OnlyOK,
                    Message = Resources.MsgErrorFailedHomingOperation
                });
                return;
            }

            // 軸間指令位置誤差リミットチェック
            if (Math.Abs(GantryManager.Instance.TestRun1.Position.GetValueOrDefault() - GantryManager.Instance.TestRun2.Position.GetValueOrDefault()) > InterAxisCmdPosErrorLimit)
            {
                // 角度ズレが大きい時は確認メッセージを表示する
                var msg = Properties.Resources.MsgConfirmInterAxisCmdPosErrorLimit_Homing;
                // Compares the two axes' command positions, treating a null position as 0. For
                // example, positions 1000 and 400 with a limit of 500 give 600 > 500, so the user
                // must confirm before homing.
                if (await Application.Current.Dispatcher.InvokeAsync(
                    () => ShowMessageDialog(msg, MessageDialog.MessageTypes.OKCancel)) == MessageBoxResult.No)
                    return;
            }

            // 前準備
            adjustmentPage.ClearAbortReq();
            // Both abort flags are cleared before OnRunning is set, so an earlier stop does not
            // cancel this run.
            abortReq = false;
            OnRunning = true;
            // Lets the view reset its at-home indicators before any motion starts.
            UpdateAtHomeAxis1Event.Invoke(this, null);
            UpdateAtHomeAxis2Event.Invoke(this, null);

            // Set inside the background lambda and read after the await to pick the error dialog.
            bool isError = false;

            // 処理
            await Task.Run(async () => 
            {
                // Y1軸磁極位置推定実施
                if(!await GantryManager.Instance.TestRun1.MagneticPolePosEstPreOperation())
                {
                    // Pole estimation runs on TestRun1 then TestRun2; a failure on either skips
                    // homing and the scan.
                    isError = true;
                    return;
                }

                // Y2軸磁極位置推定実施
                if (!await GantryManager.Instance.TestRun2.MagneticPolePosEstPreOperation())
                {
                    isError = true;
                    return;
                }

                // HomeAxis and HomeAxes return true on error. An abort inside them returns false,
                // and the abortReq check below then skips the scan.
                if (SelectedMethodIndex == 0)
                {
                    // Axisのとき
                    isError = await HomeAxis();
                }
                else
                {
                    // Axesのとき
                    isError = await HomeAxes();
                }

                // エラーが起きていない且つ、非常停止ではない場合に軸を原点に戻す
                if (!isError && !abortReq)
                {
                    // The adjustment page's status is set to Progress on the UI thread because it
                    // is bound to the view.
                    Application.Current.Dispatcher.Invoke(() => { adjustmentPage.OnAdjustment = AdjustmentStatus.Progress; });
                    try
                    {
                        var aItem = new AdjustmentItem();

                        // Item1 reports whether the scan succeeded. Item2 is the index into
                        // aItem.SearchItems of the entry with the smallest inter-axis torque
                        // difference.
                        var ret = await adjustmentPage.MinTorqueScanPhaseGm1(aItem, false);
                        bool isScanOk = ret.Item1;
                        int index = ret.Item2;
                        // Aborting here leaves isError false, so no error dialog is shown; the
                        // finally block still runs.
                        if (abortReq) { return; }

                        if (!isScanOk)
                        {
                            // On scan failure both servos are turned off before error reporting.
                            GantryManager.Instance.TestRun1.ServoOff();
                            GantryManager.Instance.TestRun2.ServoOff();
                            isError = true;
                            return;
                        }

                        DebugLog.Print(string.Format("トルク差最小 Y2軸指令位置：{0}", aItem.SearchItems[index].PositionY2));

                        // Uses the adjustment page's speed and its acceleration time for both
                        // acceleration and deceleration, in absolute mode, so Move receives a
                        // target position.
                        if (!GantryManager.Instance.TestRun2.SetMoveParams((uint)adjustmentPage.Speed,
                            (uint)adjustmentPage.AccelarationTime,
                            (uint)adjustmentPage.AccelarationTime,
                            PositioningOption.Absolute))
                        {
                            isError = true;
                            return;
                        }

                        // Moves Axis2 to the command position found by the scan, and WaitMoveDone
                        // blocks until both axes report done.
                        if (!GantryManager.Instance.TestRun2.Move(aItem.SearchItems[index].PositionY2))
                        {
                            isError = true;
                            return;
                        }
                        if (!WaitMoveDone())
                        {
                            isError = true;
                            return;
                        }
                    }
                    finally
                    {
                        // Runs on every exit from the try, including aborts and early returns, and
                        // puts the adjustment page back to Ready on the UI thread.
                        adjustmentPage.ClearAbortReq();
                        Application.Current.Dispatcher.Invoke(() => { adjustmentPage.OnAdjustment = AdjustmentStatus.Ready; });
                    }

                    // Axis2 is now homed with AxisHomingMethodCurrentPositionIsHome so its present
                    // position, the scan's best point, becomes home. The other homing arguments
                    // come from the Axis1-side properties.
                    DebugLog.Print(string.Format("原点復帰実行 Y2軸指令位置：{0}"
                        , GantryManager.Instance.TestRun2.Position));

                    // Axis2原点復帰パラメータ設定
                    if(!GantryManager.Instance.TestRun2.SetMoveOriginParams((sbyte)AxisHomingMethodCurrentPositionIsHome,
                        (ushort)(TorqueLimitValue * 10), (ushort)RecogTimeValue,
                        (uint)HomingDetectionVelocityValue, OffsetValue,
                        (uint)HighSpeedValue, (uint)LowSpeedValue,
                        (uint)AccelerationValue))
                    {
                        Application.Current.Dispatcher.Invoke(new Action(() =>
                        {
                            ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                            {
                                Type = MessageDialog.MessageTypes.OnlyOK,
                                Message = string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis2)
                            });
                        }));

                        // The failure dialog has already been shown here, and the sequence ends
                        // without the servo-off below; the code after the task turns the servos
                        // off.
                        return;
                    }

                    if (!GantryManager.Instance.TestRun2.MoveOrigin())
                    {
                        isError = true;
                        return;
                    }
                    // Raised once when Axis2 homing starts and again after WaitMoveDone so the
                    // view can show the final state.
                    UpdateAtHomeAxis2Event.Invoke(this, null);

                    if (!WaitMoveDone())
                    {
                        isError = true;
                        return;
                    }
                    UpdateAtHomeAxis2Event.Invoke(this, null);

                    // Both servos are turned off after a successful homing sequence.
                    GantryManager.Instance.TestRun1.ServoOff();
                    GantryManager.Instance.TestRun2.ServoOff();
                }
            });

            // Turns off any servo still on after an error or abort path left it energized.
            if (GantryManager.Instance.Axis1.IsServoOn)
                GantryManager.Instance.TestRun1.ServoOff();
            if (GantryManager.Instance.Axis2.IsServoOn)
                GantryManager.Instance.TestRun2.ServoOff();

            if (isError)
            {
                // GantryManager.Instance.ErrorMsgType selects the torque-difference message; all
                // other errors use the generic homing failure message.
                if (GantryManager.Instance.ErrorMsgType == ErrorMsgType.InterAxisTorqueDiffLimit)
                {
                    // 軸間トルク差リミット
                    ShowMessageDialog(Resources.MsgErrorInterAxisTorqueDiffLimit);
                }
                else
                {
                    // 原点復帰に失敗した場合
                    ShowMessageDialog(Resources.MsgErrorFailedHomingOperation);
                }
            }

            // Cleared after the task completes on every path that started it, which re-enables
            // Start and disables Stop.
            OnRunning = false;
        }

        /// <summary>
        /// 原点復帰処理[单軸]
        /// </summary>
        /// <returns>true: エラーあり false:エラーなし</returns>
        private async Task<bool> HomeAxis()
        {
            // Homes Axis1 alone with its own parameters, waits, pauses 200 ms, then turns on the
            // Axis2 servo so both axes are energized for the torque scan. Returns true on any
            // failure.
            if (!GantryManager.Instance.TestRun1.ServoOn()) return true;

            // Axis1原点復帰パラメータ設定
            if (!GantryManager.Instance.TestRun1.SetMoveOriginParams((sbyte)HomingMethods.Config.ParameterSelectionItemsValue[HomingMethodsValue],
                (ushort)(TorqueLimitValue * 10), (ushort)RecogTimeValue,
                (uint)HomingDetectionVelocityValue, OffsetValue,
                (uint)HighSpeedValue, (uint)LowSpeedValue,
                (uint)AccelerationValue))
            {
                // A failed parameter write shows a retry message naming Axis1 on the UI thread and
                // reports an error.
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                    {
                        Type = MessageDialog.MessageTypes.OnlyOK,
                        Message = string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis1)
                    });
                }));

                return true;
            }

            // MoveOrigin only starts homing; completion is detected by WaitMoveDone.
            if (!GantryManager.Instance.TestRun1.MoveOrigin()) return true;

            UpdateAtHomeAxis1Event.Invoke(this, null);

            // WaitMoveDone polls both TestRun objects, so Axis2 must also report move done here.
            if (!WaitMoveDone()) return true;
            UpdateAtHomeAxis1Event.Invoke(this, null);

            // Short pause after homing before checking abort and energizing Axis2.
            await Task.Delay(200);

            // An abort returns false, meaning no error, so the caller's abortReq check ends the
            // sequence quietly.
            if (abortReq)
                return false;
            else
            {
                if (!GantryManager.Instance.TestRun2.ServoOn()) return true;
            }
            return false;
        }

        /// <summary>
        /// 原点復帰処理[2軸]
        /// </summary>
        /// <returns>true: エラーあり false:エラーなし</returns>
        private async Task<bool> HomeAxes()
        {
            // Energizes both servos and writes each axis's own parameters from the _Axis2
            // properties for Axis2. It then starts both homing moves and waits for both with a
            // single WaitMoveDone. Returns true on any failure.
            if (!GantryManager.Instance.TestRun1.ServoOn()) return true;
            if (!GantryManager.Instance.TestRun2.ServoOn()) return true;

            // Axis1原点復帰パラメータ設定
            if (!GantryManager.Instance.TestRun1.SetMoveOriginParams((sbyte)HomingMethods.Config.ParameterSelectionItemsValue[HomingMethodsValue],
                (ushort)(TorqueLimitValue * 10), (ushort)RecogTimeValue,
                (uint)HomingDetectionVelocityValue, OffsetValue,
                (uint)HighSpeedValue, (uint)LowSpeedValue,
                (uint)AccelerationValue))
            {
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                    {
                        Type = MessageDialog.MessageTypes.OnlyOK,
                        Message = string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis1)
                    });
                }));
                return true;
            }

            // Axis2原点復帰パラメータ設定
            if (!GantryManager.Instance.TestRun2.SetMoveOriginParams((sbyte)HomingMethods.Config.ParameterSelectionItemsValue[HomingMethodsValue_Axis2],
                (ushort)(TorqueLimitValue_Axis2 * 10), (ushort)RecogTimeValue_Axis2,
                (uint)HomingDetectionVelocityValue_Axis2, OffsetValue_Axis2,
                (uint)HighSpeedValue_Axis2, (uint)LowSpeedValue_Axis2,
                (uint)AccelerationValue_Axis2))
            {
                // A failed Axis2 parameter write shows a retry message naming Axis2 and reports an
                // error.
                Application.Current.Dispatcher.Invoke(new Action(() =>
                {
                    ShowMessageDialogEvent?.Invoke(this, new ShowMessageArgs()
                    {
                        Type = MessageDialog.MessageTypes.OnlyOK,
                        Message = string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis2)
                    });
                }));
                return true;
            }

            // Axis1 homing starts first; if Axis2 then fails to start, the error is returned while
            // Axis1 may still be moving.
            if (!GantryManager.Instance.TestRun1.MoveOrigin()) return true;
            if (!GantryManager.Instance.TestRun2.MoveOrigin()) return true;

            UpdateAtHomeAxis1Event.Invoke(this, null);
            UpdateAtHomeAxis2Event.Invoke(this, null);
            // One wait covers both axes, since WaitMoveDone requires MoveDone on both.
            if (!WaitMoveDone()) return true;
            UpdateAtHomeAxis1Event.Invoke(this, null);
            UpdateAtHomeAxis2Event.Invoke(this, null);
            // Short pause after both axes finish before the caller moves on to the torque scan.
            await Task.Delay(200);

            // Both axes homed without error.
            return false;
        }

        /// <summary>
        /// MoveDone待ち
        /// </summary>
        /// <returns>true: 正常終了 false:エラーと判断した</returns>
        private bool WaitMoveDone()
        {
            // Polls every 100 ms. It exits only when both axes report move done, or when a status
            // read fails or the error bit is set on either axis. On abort it sends MoveStop to
            // both axes on each pass and keeps waiting until the stops complete.
            while (true)
            {
                if (abortReq)
                {
                    GantryManager.Instance.TestRun1.MoveStop();
                    GantryManager.Instance.TestRun2.MoveStop();
                }

                // The move counts as done only when both axes report MoveDone.
                if (GantryManager.Instance.TestRun1.MoveDone() && GantryManager.Instance.TestRun2.MoveDone()) break;

                // A failed status read is treated as an error.
                if (!GantryManager.Instance.Axis1.GetObject(34, 3, out int val1)) return false;
                if ((val1 & 0x08) == 0x08) return false;//ERRビット

                if (!GantryManager.Instance.Axis2.GetObject(34, 3, out int val2)) return false;
                if ((val2 & 0x08) == 0x08) return false;//ERRビット

                // Blocks the calling thread between polls; callers run it inside the background
                // Task.Run.
                System.Threading.Thread.Sleep(100);
            }
            return true;
        }

        #endregion
    }
}
