/*
 * Drives a two-axis gantry adjustment. A table of correction points is built along the Y2 axis. At
 * each point the code moves there, runs optional back-and-forth break-in moves on both axes, then
 * steps Y2 while sampling the torque difference between the axes, and records a Y2 offset once the
 * averaged difference reaches zero or changes sign. Commands start or resume the run, and a worker
 * task calls AdjustmentProcess in a loop until adjustmentMode becomes PostCompletion or Pause;
 * each Measure* step picks the next mode. The steps share nowPoint, minTorqueData, isError and the
 * abortReq/pauseReq flags, and the polling loops check those flags. At the end the results can be
 * written to Axis2, and the per-sample data can be exported as CSV.
 */
using SolveRex;
using Gantry.Common;
using Gantry.Model;
using Gantry.Properties;
using static Gantry.Types.Enums;
using Gantry.Utilities;
using Gantry.View.Dialogs;
using Gantry.ViewModel.Dialogs;
using Minas6Tools.Drivers;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// Page view model whose OnAdjustment status (Ready, Progress, Paused) decides which commands
    /// and bindings are enabled. The long-running motion work runs on Task.Run, and UI changes go
    /// back through events or the application dispatcher.
    /// </summary>
    public class AdjustmentPageVm : PageVMBase
    {
        #region public members
        ///<summary>ダイアログのスプラッシュ表示リクエスト発生時</summary>
        public event EventHandler<ShowMessageArgs> ShowSplashDialogEvent;
        ///<summary>ダイアログのスプラッシュ非表示リクエスト発生時</summary>
        public event EventHandler<EventArgs> CloseSplashDialogEvent;
        ///<summary>ガントテーブルダイアログオーナー設定リクエスト発生時</summary>
        public event EventHandler<GantryTableDialog> SetGantryTableDialogOwnerEvent;
        ///<summary>アジャストメントのデータグリッドにスクロールポジションを設定</summary>
        public event EventHandler<AdjustmentItem> SetAdjustmentDataGridScrollPositionEvent;
        ///<summary>メッセージダイアログ表示リクエスト発生時</summary>
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;
        ///<summary>ガントテーブルダイアログのパラメータからアジャストメント項目を生成リクエスト発生時</summary>
        public event EventHandler<EventArgs> UpdateAdjustmentItemsEvent;
        ///<summary>アジャストメント状態表示領域更新リクエスト発生時</summary>
        public event EventHandler<EventArgs> UpdateAdjustmentStateEvent;
        ///<summary>以下UIイベント通知</summary>
        public event EventHandler UpdatePositionEvent;
        /// <summary>
        /// Raised through the dispatcher after each torque sample in MeasureSearchOperation, so the
        /// view can refresh its torque display.
        /// </summary>
        public event EventHandler UpdateTorqueEvent;
        /// <summary>
        /// Raised when both axes are connected but either one is not in run mode, at start or at
        /// resume. It is invoked without a null check, so a handler must be attached before an
        /// adjustment starts.
        /// </summary>
        public event EventHandler GantryErrorCloseEvent;
        /// <summary>
        /// Raised after the attempt to disable the Axis1 correction setting during start checks,
        /// whether that write succeeded or failed.
        /// </summary>
        public event EventHandler UpdateAtHomeAxis1Event;
        /// <summary>
        /// Raised through the dispatcher after the gantry parameters reach Axis2 RAM, whether or
        /// not the EEPROM write that follows succeeds.
        /// </summary>
        public event EventHandler UpdateAtHomeAxis2Event;
        ///<summary>アジャストメント項目</summary>
        public ObservableCollection<AdjustmentItem> AdjustmentItems { get; set; } = new ObservableCollection<AdjustmentItem>();
        ///<summary>ガントリテーブルダイアログ終点位置[パルス]</summary>
        public int GantryTableDialogEndPositionPulse { get; set; } = 10000;
        ///<summary>ガントリテーブルダイアログ終点位置[指令単位]</summary>
        public int GantryTableDialogEndPositionCommand { get; set; } = 10000;
        ///<summary>ガントリテーブルダイアログ入力タイプ</summary>
        public GantryTableDialogVm.InputTypes GantryTableDialogInputType { get; set; } = GantryTableDialogVm.InputTypes.Count;
        ///<summary>ガントリテーブルダイアログステップ値[パルス]</summary>
        public int GantryTableDialogStepValuePulse { get; set; } = 2147483647;
        ///<summary>ガントリテーブルダイアログステップ値[指令単位]</summary>
        public int GantryTableDialogStepValueCommand { get; set; } = 2147483647;
        ///<summary>ガントリテーブルダイアログ補正個数</summary>
        public int GantryTableDialogCountValue { get; set; } = 51;
        ///<summary>送り速度[指令単位/sec]</summary>
        public long Speed { get; set; } = 50000;
        ///<summary>加減速時間</summary>
        public long AccelarationTime { get; set; } = 1000000;
        ///<summary>アジャストメント状態表示</summary>
        public string AdjustmentState { get; set; } = string.Empty;
        ///<summary>選択しているアジャストメント項目</summary>
        public AdjustmentItem SelectedAdjustmentItem
        {
            get { return selectedAdjustmentItem; }
            // Notifies on every assignment, including the per-point selection that
            // MeasurePrepareAdjustment makes through the dispatcher, so the grid follows the point
            // being adjusted.
            set { selectedAdjustmentItem = value; OnPropertyChanged(() => SelectedAdjustmentItem); }
        }
        ///<summary>ガントリテーブルダイアログ始点位置[パルス]</summary>
        public int GantryTableDialogStartPositionPulse { get; set; }
        ///<summary>ガントリテーブルダイアログ始点位置[指令単位]</summary>
        public int GantryTableDialogStartPositionCommand { get; set; }
        ///<summary>ガントリテーブルダイアログ軸1電子ギア数[指令単位/パルス]（分子）</summary>
        public ulong GantryTableDialogGearRatioY1Numerator { get; set; }
        ///<summary>ガントリテーブルダイアログ軸1電子ギア数[指令単位/パルス]（分母）</summary>
        public ulong GantryTableDialogGearRatioY1Denominator { get; set; }
        ///<summary>ガントリテーブルダイアログ軸2電子ギア数[指令単位/パルス]（分子）</summary>
        public ulong GantryTableDialogGearRatioY2Numerator { get; set; }
        ///<summary>ガントリテーブルダイアログ軸2電子ギア数[指令単位/パルス]（分母）</summary>
        public ulong GantryTableDialogGearRatioY2Denominator { get; set; }
        ///<summary>指令速度</summary>
        public Gantry.Model.Object ProfileVelocity { get; set; }
        ///<summary>加減速度</summary>
        public Gantry.Model.Object ProfileAcceleration { get; set; }
        ///<summary>目標位置</summary>
        public Gantry.Model.Object TargetPosition { get; set; }
        ///<summary>実トルク値</summary>
        public Gantry.Model.Object TorqueActualValue { get; set; }
        #endregion

        #region Binding members
        ///<summary>Warm-up 設定 慣らし運転時の移動量</summary>
        public int WarmUpDelta
        {
            // This and the following search settings do not store their values here. They read and
            // write the shared MinTorqueSearchItems on the GantryManager singleton, so edits
            // persist beyond this view model. ParameterChanged re-raises their notifications when
            // that object changes elsewhere.
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpDelta; }
            set { GantryManager.Instance.MinTorqueSearchItems.WarmUpDelta = value; OnPropertyChanged(() => WarmUpDelta); }
        }
        ///<summary>Warm-up 設定 速度</summary>
        public long WarmUpSpeed
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpSpeed; }
            set { GantryManager.Instance.MinTorqueSearchItems.WarmUpSpeed = value; OnPropertyChanged(() => WarmUpSpeed); }
        }
        ///<summary>Warm-up 設定 加減速時間</summary>
        public long WarmUpAccelarationTime
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpAccelarationTime; }
            set { GantryManager.Instance.MinTorqueSearchItems.WarmUpAccelarationTime = value; OnPropertyChanged(() => WarmUpAccelarationTime); }
        }
        ///<summary>Warm-up 設定 繰り返し回数</summary>
        public int WarmUpCount
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpCount; }
            set { GantryManager.Instance.MinTorqueSearchItems.WarmUpCount = value; OnPropertyChanged(() => WarmUpCount); }
        }
        ///<summary>慣らし運転を行うトルク差の上限</summary>
        public int WarmUpSkipTorque
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.WarmUpSkipTorque; }
            set { GantryManager.Instance.MinTorqueSearchItems.WarmUpSkipTorque = value; OnPropertyChanged(() => WarmUpSkipTorque); }
        }
        ///<summary>1回の移動量の最大値</summary>
        public int MaxDelta
        {
            // MaxDelta caps every single warm-up move in WarmUpMove. GetAdjustmentPreventingCauses
            // also blocks a start or resume when SearchStep or WarmUpDelta exceeds it.
            get { return GantryManager.Instance.MinTorqueSearchItems.MaxDelta; }
            set { GantryManager.Instance.MinTorqueSearchItems.MaxDelta = value; OnPropertyChanged(() => MaxDelta); }
        }
        ///<summary>1回の移動量の最大値の下限</summary>
        public int MaxDeltaMin
        {
            // Read-only pass-through with no setter, so bindings can show this limit but cannot
            // change it.
            get { return GantryManager.Instance.MinTorqueSearchItems.MaxDeltaMin; }
        }
        ///<summary>探索ステップ</summary>
        public int SearchStep
        {
            get { return GantryManager.Instance.MinTorqueSearchItems.SearchStep; }
            set { GantryManager.Instance.MinTorqueSearchItems.SearchStep = value; OnPropertyChanged(() => SearchStep); }
        }
        ///<summary>軸間トルク差許容値</summary>
        public int InterAxisTorqueDiffLimit
        {
            // Compared with the absolute torque difference of each search sample. When the
            // difference is larger, the next BreakIn step ends the run with the
            // InterAxisTorqueDiffLimit error type.
            get { return GantryManager.Instance.MinTorqueSearchItems.InterAxisTorqueDiffLimit; }
            set { GantryManager.Instance.MinTorqueSearchItems.InterAxisTorqueDiffLimit = value; OnPropertyChanged(() => InterAxisTorqueDiffLimit); }
        }
        ///<summary>軸間指令位置偏差許容値</summary>
        public int InterAxisCmdPosErrorLimit
        {
            // Checked once at start against the absolute difference of the two test-run positions.
            // When the difference is larger, the user is only asked to confirm.
            get { return GantryManager.Instance.MinTorqueSearchItems.InterAxisCmdPosErrorLimit; }
            set { GantryManager.Instance.MinTorqueSearchItems.InterAxisCmdPosErrorLimit = value; OnPropertyChanged(() => InterAxisCmdPosErrorLimit); }
        }
        ///<summary>アジャストメントの実行状態</summary>
        public AdjustmentStatus OnAdjustment
        {
            get => onAdjustment;
            set
            {
                // Every status change refreshes the state display and the CanExecute state of all
                // seven commands, then re-raises the three IsEnabled bindings.
                // UpdateAdjustmentStateEvent is invoked without a null check. The commands are
                // created in the constructor, so this setter must not run before then. In this
                // class it is only assigned outside the Task.Run bodies.
                onAdjustment = value;
                OnPropertyChanged(() => OnAdjustment);
                UpdateAdjustmentStateEvent(this, null);
                CreateTableCommand.RaiseCanExecuteChanged();
                StartAdjustmentCommand.RaiseCanExecuteChanged();
                PauseAdjustmentCommand.RaiseCanExecuteChanged();
                ResumeAdjustmentCommand.RaiseCanExecuteChanged();
                ExportCommand.RaiseCanExecuteChanged();
                CancelAdjustmentCommand.RaiseCanExecuteChanged();
                ShowTorqueDetailDialogCommand.RaiseCanExecuteChanged();
                OnPropertyChanged(() => IsEnabledAdjustmentDataGrid);
                OnPropertyChanged(() => IsEnabledPauseSettingAllow);
                OnPropertyChanged(() => IsEnabledPauseSettingDeny);
            }
        }
        ///<summary>アジャストメントの結果のデータグリッドの有効・無効</summary>
        public bool IsEnabledAdjustmentDataGrid
        {
            // The result grid can be edited only while idle, so rows cannot change while the
            // worker is indexing AdjustmentItems by nowPoint.
            get { return OnAdjustment == AdjustmentStatus.Ready; }
        }
        public bool IsEnabledPauseSettingAllow
        {
            // Pause-related settings marked "Allow" stay editable while paused, while the "Deny"
            // ones are editable only when idle.
            get { return OnAdjustment == AdjustmentStatus.Ready || OnAdjustment == AdjustmentStatus.Paused; }
        }
        public bool IsEnabledPauseSettingDeny
        {
            get { return OnAdjustment == AdjustmentStatus.Ready; }
        }
        ///<summary>現在の接続状態</summary>
        public GantryStartDialogVm.ConnectTypes ConnectType
        {
            get => connectType;
            set
            {
                // Refreshes Start, Pause and Resume. Note that CanStartAdjustmentCommandExec reads
                // the window view model's ConnectType, not this property; this setter only
                // triggers the re-evaluation.
                connectType = value;
                OnPropertyChanged(() => ConnectType);
                StartAdjustmentCommand.RaiseCanExecuteChanged();
                PauseAdjustmentCommand.RaiseCanExecuteChanged();
                ResumeAdjustmentCommand.RaiseCanExecuteChanged();
            }
        }
        ///<summary>反復補正実行中かどうか</summary>
        public bool IsRepeatedCorrection { get; set; }
        ///<summary>補正値探索中にアジャストメントを一時停止/再開したかどうか</summary>
        public bool IsPauseResumePerformed { get; set; }
        ///<summary>AP動作方法</summary>
        public int SelectedMethodIndex
        {
            // Value 0 moves only Y1 to each point, switches Y2 servo on afterwards and switches Y2
            // servo off after each point. Any other value moves and servos both axes together.
            // Value 1 also asks for an extra confirmation at start.
            get { return GantryManager.Instance.MinTorqueSearchItems.SelectedMethodIndex; }
            set { GantryManager.Instance.MinTorqueSearchItems.SelectedMethodIndex = value; OnPropertyChanged(() => SelectedMethodIndex); }
        }
        #endregion

        /// <summary>
        /// Used by the worker loops to run UI updates synchronously on the application thread;
        /// Invoke blocks the worker until the delegate finishes.
        /// </summary>
        private static Dispatcher Dispatcher => Application.Current.Dispatcher;

        private GantryWindowVm gantryWindowVm;

        /// <summary>
        /// Filled only by ReadGantryParameters inside GetAdjustmentPreventingCauses when a start is
        /// checked with IsRepeatedCorrection set. MeasurePostSearchOperation later adds its Values
        /// to the measured offsets, so that check must have run during the same start.
        /// </summary>
        private GantryParameters param;

        private AdjustmentItem selectedAdjustmentItem;

        /// <summary>
        /// Set from the UI by AdjustmentStop and AdjustmentPause, and polled by CheckMoveDone,
        /// WarmUpMove, the one-second delay loops and the start of several steps. A request
        /// therefore takes effect only at the next poll, not immediately.
        /// </summary>
        private bool abortReq = false;
        private bool pauseReq = false;

        /// <summary>
        /// Y1 distance between the break-in start position and the position where a pause
        /// interrupted the warm-up. MeasureAdjustmentPause moves both axes by it so the point is
        /// left where it started. It is reset to 0 on every BreakIn entry.
        /// </summary>
        private int recoverDelta = 0;

        private AdjustmentStatus onAdjustment;

        private GantryStartDialogVm.ConnectTypes connectType;

        /// <summary>
        /// Search state for one correction point. It is replaced only when its AdjustmentCount
        /// differs from nowPoint, so resuming at the same point keeps the torque history and
        /// direction gathered so far.
        /// </summary>
        private MinTorqueScanPhase minTorqueData = new MinTorqueScanPhase();

        private AdjustmentMode adjustmentMode; //アジャストメント実施時の動作モード
        /// <summary>
        /// MeasureAdjustmentPause maps this value to nextAdjustmentMode.
        /// </summary>
        private AdjustmentMode beforeAdjustmentMode; //アジャストメント中断時にどの処理に中断ボタンが押されたか
        /// <summary>
        /// MeasureAdjustmentResume copies this value into adjustmentMode.
        /// </summary>
        private AdjustmentMode nextAdjustmentMode; //アジャストメント再開時に最初に行う処理

        /// <summary>
        /// Set by any failed step. It routes the loop to PostCompletion, which then reports failure
        /// instead of asking to write results.
        /// </summary>
        private bool isError;
        /// <summary>
        /// Set only when the error arose in BreakIn or Search. The current item is then marked
        /// AdjustedNG instead of Cancel.
        /// </summary>
        private bool isMinTorqueScanError;
        /// <summary>
        /// Index into AdjustmentItems for the point being processed. Only
        /// MeasurePostSearchOperation advances it, and it can reach Count only together with
        /// PostCompletion, so the loops never index past the end.
        /// </summary>
        private int nowPoint;

        /// <summary>
        /// Takes four entries from the shared object dictionary by fixed keys and creates every
        /// command with its CanExecute predicate. It also subscribes to the window's disconnect
        /// notification so that a paused run can be finished when a link drops.
        /// </summary>
        public AdjustmentPageVm(GantryWindowVm vm)
        {
            gantryWindowVm = vm;
            TorqueActualValue = GantryManager.Instance.Objects.ObjectsDic[6321920];
            TargetPosition = GantryManager.Instance.Objects.ObjectsDic[6322688];
            ProfileVelocity = GantryManager.Instance.Objects.ObjectsDic[6324480];
            ProfileAcceleration = GantryManager.Instance.Objects.ObjectsDic[6324992];
            CreateTableCommand = new DelegateCommand(CreateTableCommandExec, CanCreateTableCommandExec);
            StartAdjustmentCommand = new DelegateCommand(StartAdjustmentCommandExec, CanStartAdjustmentCommandExec);
            PauseAdjustmentCommand = new DelegateCommand(PauseAdjustmentCommandExec, CanPauseAdjustmentCommandExec);
            ResumeAdjustmentCommand = new DelegateCommand(ResumeAdjustmentCommandExec, CanResumeAdjustmentCommandExec);
            CancelAdjustmentCommand = new DelegateCommand(CancelAdjustmentCommandExec, CanCancelAdjustmentCommandExec);
            ExportCommand = new DelegateCommand(ExportCommandExec, CanExportCommandExec);
            ShowTorqueDetailDialogCommand = new DelegateCommand(ShowTorqueDetailDialogCommandExec, CanShowTorqueDetailDialogCommandExec);
            //切断通知受信
            vm.DetectConnectErrorForAdjustEvent += this.DetectConnectError;
        }

        #region Binding Commands
        ///<summary>ガントリテーブル作成コマンド</summary>
        public DelegateCommand CreateTableCommand { get; private set; }
        /// <summary>
        /// Seeds the dialog with the last command-unit values and shows it modally. On OK it stores
        /// the values and converts start, end and step to pulses. When online, the gear ratios are
        /// first refreshed from the amplifiers; offline, the values already held in the properties
        /// are used.
        /// </summary>
        private void CreateTableCommandExec()
        {
            var dialog = new GantryTableDialog();
            // Fired before ShowDialog so the view can set the dialog owner.
            SetGantryTableDialogOwnerEvent?.Invoke(this, dialog);
            var dialogVm = dialog.DataContext as GantryTableDialogVm;
            // If the dialog's DataContext is not the expected view model, the command does nothing
            // and the table is left unchanged.
            if (dialogVm == null) { return; }
            dialogVm.StartPosition = GantryTableDialogStartPositionCommand;
            dialogVm.EndPosition = GantryTableDialogEndPositionCommand;
            dialogVm.InputType = GantryTableDialogInputType;
            dialogVm.StepValue = GantryTableDialogStepValueCommand;
            dialogVm.CountValue = GantryTableDialogCountValue;
            //ダイアログ表示
            dialog.ShowDialog();
            //OKならば
            if (dialogVm.Ok)
            {
                if (ConnectType == GantryStartDialogVm.ConnectTypes.Online)
                {
                    GantryTableDialogGearRatioY1Numerator = GantryManager.Instance.Axis1.GearRatioNumerator;
                    GantryTableDialogGearRatioY1Denominator = GantryManager.Instance.Axis1.GearRatioDenominator;
                    GantryTableDialogGearRatioY2Numerator = GantryManager.Instance.Axis2.GearRatioNumerator;
                    GantryTableDialogGearRatioY2Denominator = GantryManager.Instance.Axis2.GearRatioDenominator;
                }
                GantryTableDialogStartPositionCommand = dialogVm.StartPosition;
                // All three conversions use the Y2 gear ratio, because the table positions
                // describe Y2 correction points.
                GantryTableDialogStartPositionPulse = ElectricGearUtility.ConvertToPulse(GantryTableDialogStartPositionCommand, GantryTableDialogGearRatioY2Numerator, GantryTableDialogGearRatioY2Denominator);
                GantryTableDialogEndPositionCommand = dialogVm.EndPosition;
                GantryTableDialogEndPositionPulse = ElectricGearUtility.ConvertToPulse(GantryTableDialogEndPositionCommand, GantryTableDialogGearRatioY2Numerator, GantryTableDialogGearRatioY2Denominator);
                GantryTableDialogInputType = dialogVm.InputType;
                GantryTableDialogStepValueCommand = dialogVm.StepValue;
                GantryTableDialogStepValuePulse = ElectricGearUtility.ConvertToPulse(GantryTableDialogStepValueCommand, GantryTableDialogGearRatioY2Numerator, GantryTableDialogGearRatioY2Denominator);
                GantryTableDialogCountValue = dialogVm.CountValue;
                // CreateAdjustmentItems recomputes the end position from start, step and count, so
                // an end value typed in the dialog is replaced by the derived one.
                CreateAdjustmentItems();
                ParameterChanged();
                ShowAdjustmentState(null);
            }
        }
        private bool CanCreateTableCommandExec()
        {
            // A new table is allowed only when idle; replacing AdjustmentItems during a run would
            // invalidate nowPoint.
            return OnAdjustment == AdjustmentStatus.Ready;
        }

        ///<summary>反復補正スタートコマンド</summary>
        public DelegateCommand StartAdjustmentCommand { get; private set; }
        private async void StartAdjustmentCommandExec()
        {
            // async void lets the command return to the UI at once while AdjustmentStart awaits
            // the whole run.
            await AdjustmentStart();
        }

        public DelegateCommand PauseAdjustmentCommand { get; private set; }
        private void PauseAdjustmentCommandExec()
        {
            // After confirmation only the request flag is set. The worker pauses at its next poll
            // and, in the one-second PostSearch wait, only if the point is not the last.
            if (ShowMessageDialog(Resources.MsgAdjustmentPause,MessageDialog.MessageTypes.Confirm) == MessageBoxResult.Yes)
            {
                AdjustmentPause();
            }
        }

        ///<summary>反復補正再開コマンド</summary>
        public DelegateCommand ResumeAdjustmentCommand { get; private set; }
        private async void ResumeAdjustmentCommandExec()
        {
            // Resume only proceeds from Paused; see AdjustmentResume.
            await AdjustmentResume();
        }

        //<summary>反復補正のアジャストメント開始可能？</summary>
        private bool CanStartAdjustmentCommandExec()
        {
            // Start needs the window to be online; the remaining start conditions are checked in
            // MeasureInitAdjustment and shown as messages.
            return gantryWindowVm.ConnectType == GantryStartDialogVm.ConnectTypes.Online;
        }
        //<summary>反復補正の一時中止可能？</summary>
        private bool CanPauseAdjustmentCommandExec()
        {
            // Pause is not gated here; AdjustmentPause itself ignores the request unless a run is
            // in Progress.
            return true;
        }
        //<summary>アジャストメント再開可能？</summary>
        private bool CanResumeAdjustmentCommandExec()
        {
            // Resume is not gated here; AdjustmentResume ignores the call unless the status is
            // Paused.
            return true;
        }

        public DelegateCommand CancelAdjustmentCommand { get; private set; }
        /// <summary>
        /// Sets abortReq after confirmation. A running worker sees the flag and finishes through
        /// PostCompletion by itself. When paused, no worker loop is running, so this handler runs
        /// the return-to-start and finishing step directly.
        /// </summary>
        private async void CancelAdjustmentCommandExec()
        {
            if (ShowMessageDialog(Resources.MsgAdjustmentCancel, MessageDialog.MessageTypes.Confirm) == MessageBoxResult.Yes)
            {
                // AdjustmentStop only sets the flag; the actual stop happens where the flag is
                // polled.
                AdjustmentStop();
                if(adjustmentMode == AdjustmentMode.Pause)
                {
                    await MeasurePostCompletionOperation();
                }
            }
        }
        private bool CanCancelAdjustmentCommandExec()
        {
            // Cancel is available in both Progress and Paused.
            return OnAdjustment != AdjustmentStatus.Ready;
        }

        //<summary>CSV出力コマンド</summary>
        public DelegateCommand ExportCommand { get; private set; }
        //<summary>ガントリテーブル詳細ダイアログ表示コマンド</summary>
        public DelegateCommand ShowTorqueDetailDialogCommand { get; private set; }
        #endregion

        #region Binding Methods


        ///<summary>パラメータの変更を反映する</summary>
        public override void ParameterChanged()
        {
            // Re-raises every binding, which picks up values changed directly on the shared
            // MinTorqueSearchItems.
            RaiseAllPropertyChanged();
        }
        #endregion

        #region Helper Method
        ///<summary> ダイアログ表示要求を出し、シチュエーションに応じたタイトル、メッセージを出力する</summary>
        public MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.Error)
        {
            // The result comes back through args.Result, which the handler fills while the event
            // is raised. With no subscriber the caller gets whatever value ShowMessageArgs starts
            // with.
            var args = new ShowMessageArgs() { Message = message, Type = type };
            ShowMessageDialogEvent?.Invoke(this, args);
            return args.Result;
        }

        ///<summary> スプラッシュ表示要求を出す</summary>
        public void ShowSplashDialog(string message)
        {
            var args = new ShowMessageArgs() { Message = message };
            ShowSplashDialogEvent?.Invoke(this, args);
        }

        ///<summary> スプラッシュ閉じる要求を出す</summary>
        public void CloseSplashDialog()
        {
            CloseSplashDialogEvent?.Invoke(this, null);
        }

        /// <summary>
        /// Only starts from Ready. It clears any earlier stop or pause request, the pause-history
        /// flag and the shared error type, so a new run does not inherit them.
        /// </summary>
        public async Task AdjustmentStart()
        {
            if (OnAdjustment == AdjustmentStatus.Ready)
            {
                //キャンセルはしていないとフラグを立てる
                abortReq = false;
                pauseReq = false;
                IsPauseResumePerformed = false;
                //エラー発生種別を初期化する
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.None;
                await AdjustmentExecute();
            }
        }

        //<summary>アジャストメント一時中止</summary>
        public void AdjustmentPause()
        {
            // Ignored unless a run is in Progress, so a pause request cannot linger into a later
            // start.
            if (OnAdjustment == AdjustmentStatus.Progress)
            {
                pauseReq = true;
            }
        }

        /// <summary>
        /// Clears the pause request before re-entering the loop. Otherwise the first flag check
        /// would pause again at once.
        /// </summary>
        public async Task AdjustmentResume()
        {
            if (OnAdjustment == AdjustmentStatus.Paused)
            {
                pauseReq = false;
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.None;
                await AdjustmentResumeExecute();
            }
        }

        public void AdjustmentStop()
        {
            // Unconditional and not cleared here. It stays set until AdjustmentStart or
            // ClearAbortReq, and MeasurePostCompletionOperation reads it to mark the current item
            // Cancel.
            abortReq = true;
        }

        //<summary>アジャストメント項目をガントリテーブルダイアログのパラメータから生成する</summary>
        public void CreateAdjustmentItems()
        {
            // Builds numbered rows starting at the start pulse and adding the step each time.
            // Example: start 0, step 1000, count 51 gives end = 1000 * 50 + 0 = 50000 and 51 rows
            // at 0, 1000, … 50000. The loop stops when count rows exist or the position passes the
            // end.
            var items = new ObservableCollection<AdjustmentItem>();
            var no = 1;
            //開始位置[パルス]
            var pos = (double)GantryTableDialogStartPositionPulse;
            // The end position is always derived from the other three values and then converted
            // back to command units for the dialog.
            GantryTableDialogEndPositionPulse = GantryTableDialogStepValuePulse * (GantryTableDialogCountValue - 1) + GantryTableDialogStartPositionPulse;
            GantryTableDialogEndPositionCommand = ElectricGearUtility.ConvertToCommand(GantryTableDialogEndPositionPulse,
                    GantryTableDialogGearRatioY2Numerator, GantryTableDialogGearRatioY2Denominator);

            // A do-while loop, so at least one row is created even when count is 1 or less.
            do
            {
                items.Add(new AdjustmentItem
                {
                    RunState = AdjustmentItem.RunStateTypes.NotAdjusted,
                    No = no,
                    AmpPosition = (int)pos,
                    Position = ElectricGearUtility.ConvertToCommand(pos, GantryTableDialogGearRatioY2Numerator, GantryTableDialogGearRatioY2Denominator),
                    CorrectionCommandValue = 0,
                    CorrectionPulseValue = 0,
                });
                no++;
                //ステップ値を加算
                pos += GantryTableDialogStepValuePulse;
            }
            while (!(pos > GantryTableDialogEndPositionPulse) && items.Count < GantryTableDialogCountValue);
            // The whole collection is replaced instead of edited, so the property notification and
            // UpdateAdjustmentItemsEvent are what make the view rebind. That event is invoked
            // without a null check.
            AdjustmentItems = items;

            OnPropertyChanged(() => AdjustmentItems);
            UpdateAdjustmentItemsEvent(this, null);

            // Start, Pause, Resume and Export depend on the table, so their enabled state is
            // re-evaluated.
            StartAdjustmentCommand.RaiseCanExecuteChanged();
            PauseAdjustmentCommand.RaiseCanExecuteChanged();
            ResumeAdjustmentCommand.RaiseCanExecuteChanged();
            ExportCommand.RaiseCanExecuteChanged();

        }

        //<summary>アジャストメントの状態表示件をセットする</summary>
        public void ShowAdjustmentState(string state)
        {
            // Called with null to clear the state text before a new table or run.
            AdjustmentState = state;
            OnPropertyChanged(() => AdjustmentState);
        }

        //<summary>最小トルク探索フェーズ</summary>
        public async Task<(bool, int)> MinTorqueScanPhaseGm1(AdjustmentItem adjustmentItem, bool isAdjustment)
        {
            // Runs only the BreakIn/Search cycle for one item, with no Prepare move and no
            // completion step. It stops at PostSearch, which succeeds, or at PostCompletion, which
            // returns (false, 0). On success the second value is the index of the chosen sample.
            // With isAdjustment false, neither the selected item nor the state text changes. Stop
            // and pause flags are not cleared here; ClearAbortReq does that.
            adjustmentMode = AdjustmentMode.BreakIn;
            InitializeVariables(isAdjustment);
            await Task.Run(async () =>
            {
                while (adjustmentMode != AdjustmentMode.PostCompletion && adjustmentMode != AdjustmentMode.PostSearch)
                {
                    await AdjustmentProcess(adjustmentItem, false);
                }
            });
            if (adjustmentMode == AdjustmentMode.PostCompletion)
            {
                return (false, 0);
            }
            // The chosen index is SearchCounter - 1. Example: a search that ends at SearchCounter
            // 4 yields index 3.
            var adjustmentCount = minTorqueData.GetCorrectionIndex();
            return (true, adjustmentCount);
        }

        //<summary>停止要求と一時停止要求をクリアする</summary>
        public void ClearAbortReq()
        {
            // Lets callers of MinTorqueScanPhaseGm1 reset requests left over from an earlier run.
            abortReq = false;
            pauseReq = false;
        }

        //<summary>軸2用のガントリパラメータを生成する</summary>
        public void CreateGantryParametersOnAxis2()
        {
            // Fills ParamsAxis2 from the table and the per-point results. For Positive polarity
            // the start is the table start minus the home offset in pulses, with values in table
            // order. For Negative polarity the start is the negated (end minus offset), and the
            // values are reversed and negated. Example: start 0, step 1000, count 3, end 2000,
            // offset 0 gives Positive start 0 with [c1, c2, c3], and Negative start -2000 with
            // [-c3, -c2, -c1]. Any other polarity leaves ParamsAxis2 untouched.
            if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Positive)
            {
                GantryManager.Instance.ParamsAxis2.StartPosition = GantryTableDialogStartPositionPulse -
                    ElectricGearUtility.ConvertToPulse(gantryWindowVm.HomeOffsetAxis2,
                    GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                GantryManager.Instance.ParamsAxis2.Step = GantryTableDialogStepValuePulse;
                GantryManager.Instance.ParamsAxis2.Count = GantryTableDialogCountValue;
                GantryManager.Instance.ParamsAxis2.Values.Clear();
                foreach (var item in AdjustmentItems)
                {
                    GantryManager.Instance.ParamsAxis2.Values.Add(item.CorrectionPulseValue);
                }
            }
            else if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Negative)
            {
                GantryManager.Instance.ParamsAxis2.StartPosition = -(GantryTableDialogEndPositionPulse -
                    ElectricGearUtility.ConvertToPulse(gantryWindowVm.HomeOffsetAxis2,
                    GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator));
                GantryManager.Instance.ParamsAxis2.Step = GantryTableDialogStepValuePulse;
                GantryManager.Instance.ParamsAxis2.Count = GantryTableDialogCountValue;
                GantryManager.Instance.ParamsAxis2.Values.Clear();
                foreach (var item in AdjustmentItems.Reverse())
                {
                    GantryManager.Instance.ParamsAxis2.Values.Add(-item.CorrectionPulseValue);
                }
            }
        }
        #endregion

        #region DetectConnectError

        //<summary>一時停止中に切断された場合はアジャストメントを終了する</summary>
        private async void DetectConnectError(object sender, EventArgs e)
        {
            // Acts only while Paused, when no worker loop is polling. A running loop notices the
            // disconnect in CheckMoveDone instead. Setting isError first makes repeated
            // notifications do nothing and makes the finish report a failure.
            if (OnAdjustment == AdjustmentStatus.Paused && !isError)
            {
                isError = true;
                await MeasurePostCompletionOperation();
            }
        }

        #endregion

        #region Export

        /// <summary>
        /// Asks for a file named after the current time and writes it on a worker task behind a
        /// splash dialog. The StreamWriter is opened in append mode, so choosing an existing file
        /// adds a new header and new rows after its old content.
        /// </summary>
        private async void ExportCommandExec()
        {
            var dlg = new Microsoft.Win32.SaveFileDialog();
            string fileName = DateTime.Now.ToString("yyyyMMddHHmmss");
            dlg.FileName = fileName;
            dlg.Filter = Resources.DefaultCsv;

            var ret = dlg.ShowDialog();

            if (ret != true)
            {
                return;
            }

            ShowSplashDialog(Resources.MsgExportFile);
            await Task.Run(() =>
            {
                // Uses the culture's list separator, so the columns follow the regional CSV
                // convention, for example "," in en-US and ";" in many cultures that use a comma
                // as the decimal mark.
                var separator = CultureInfo.CurrentCulture.TextInfo.ListSeparator;
                // Online, the ratio comes from the amplifier; offline, it is numerator over
                // denominator as stored from the last table creation. Either way it is rounded to
                // 4 decimals away from zero.
                var gearRatioY1 = ConnectType == GantryStartDialogVm.ConnectTypes.Online
                ? Math.Round(GantryManager.Instance.Axis1.GearRatio, 4, MidpointRounding.AwayFromZero)
                : Math.Round((double)GantryTableDialogGearRatioY1Numerator / GantryTableDialogGearRatioY1Denominator, 4, MidpointRounding.AwayFromZero);
                var gearRatioY2 = ConnectType == GantryStartDialogVm.ConnectTypes.Online
                    ? Math.Round(GantryManager.Instance.Axis2.GearRatio, 4, MidpointRounding.AwayFromZero)
                    : Math.Round((double)GantryTableDialogGearRatioY2Numerator / GantryTableDialogGearRatioY2Denominator, 4, MidpointRounding.AwayFromZero);
                using (var writer = new StreamWriter(dlg.FileName, true, Encoding.UTF8))
                {
                    writer.WriteLine(string.Join(
                        separator,
                        Resources.PositionY1,
                        Resources.PositionY2,
                        Resources.TorqueY1,
                        Resources.TorqueY2,
                        Resources.Torque,
                        Resources.Direction,
                        Resources.TorqueAverage,
                        Resources.WarmUpDone,
                        Resources.CorrectionValue,
                        Resources.PolarityY1,
                        Resources.PolarityY2,
                        Resources.HomeOffsetY1,
                        Resources.HomeOffsetY2,
                        Resources.GearRatioY1,
                        Resources.GearRatioY2
                    ));
                    // Writes one row per search sample of every item. The correction value appears
                    // only on the row whose index equals that item's CorrectionIndex, and polarity
                    // is written as 0 for Positive and 1 for anything else.
                    foreach (var item in AdjustmentItems)
                    {
                        foreach (var (searchItem, i) in item.SearchItems.Select((x, i) => (x, i)))
                        {
                            writer.WriteLine(string.Join(separator,
                                searchItem.PositionY1,
                                searchItem.PositionY2,
                                Gb(searchItem.TorqueY1, 1),
                                Gb(searchItem.TorqueY2, 1),
                                Gb(searchItem.Torque, 1),
                                searchItem.Direction,
                                searchItem.TorqueAverage,
                                searchItem.WarmUpDone,
                                i == item.CorrectionIndex ? $"{item.CorrectionPulseValue}" : string.Empty,
                                GantryManager.Instance.Axis1.Polarity == PolarityTypes.Positive ? 0 : 1,
                                GantryManager.Instance.Axis2.Polarity == PolarityTypes.Positive ? 0 : 1,
                                GantryManager.Instance.Axis1.HomeOffset,
                                GantryManager.Instance.Axis2.HomeOffset,
                                gearRatioY1,
                                gearRatioY2
                            ));
                        }
                    }
                }
            });
            CloseSplashDialog();
        }
        /// <summary>
        /// Rounds a nullable value to the given number of decimals and passes null through.
        /// Math.Round uses banker's rounding here, so Gb(2.25, 1) gives 2.2.
        /// </summary>
        internal static double? Gb(double? value, int digit)
        {
            if (value == null) return null;
            return Math.Round(value.Value, digit);
        }

        private bool CanExportCommandExec()
        {
            // Export needs the idle state, a table, and at least one row that has finished
            // adjustment as either OK or NG.
            if (OnAdjustment != AdjustmentStatus.Ready)
            {
                return false; //コマンド実行中ならreturn false
            }
            if (AdjustmentItems.Count == 0)
            {
                return false; //アジャストメント項目数が0の場合 => return false
            }
            if (AdjustmentItems.FirstOrDefault(x => x.RunState == AdjustmentItem.RunStateTypes.AdjustedOK || x.RunState == AdjustmentItem.RunStateTypes.AdjustedNG) == null)
            { //1つも補正済みの項目がないならば => return false 
                return false;
            }
            return true;
        }
        #endregion

        #region ShowTorqueDetailDialog

        private void ShowTorqueDetailDialogCommandExec()
        {
            // Shows the detail dialog for whatever row is selected. If the DataContext is not the
            // expected view model, nothing is shown.
            var dialog = new TorqueDetailDialog();
            var dialogVm = dialog.DataContext as TorqueDetailDialogVm;
            if (dialogVm == null) { return; }
            dialogVm.AdjustmentItem = SelectedAdjustmentItem;
            //ダイアログ表示
            dialog.ShowDialog();
        }
        private bool CanShowTorqueDetailDialogCommandExec()
        {
            // Details are available only when idle, because the worker adds to SearchItems during
            // a run.
            return OnAdjustment == AdjustmentStatus.Ready;
        }

        #endregion

        #region AdjustmentExecute

        /// <summary>
        /// If MeasureInitAdjustment returns false, no motion has happened and the status is
        /// unchanged. If it returns true, the mode is already Prepare or PostCompletion, and the
        /// worker loop runs from there. After the loop, on the caller's context, the run either
        /// finishes or pauses depending on the mode that ended it.
        /// </summary>
        private async Task AdjustmentExecute()
        {
            adjustmentMode = AdjustmentMode.Init;
            if (!await MeasureInitAdjustment())
            {
                return;
            }
            await Task.Run(async () =>
            {
                while (adjustmentMode != AdjustmentMode.PostCompletion && adjustmentMode != AdjustmentMode.Pause)
                {
                    // Indexing by nowPoint is safe because nowPoint reaches Count only together
                    // with PostCompletion, which ends the loop first.
                    var item = AdjustmentItems[nowPoint];
                    await AdjustmentProcess(item, true);
                }
            });
            if (adjustmentMode == AdjustmentMode.PostCompletion)
            {
                await MeasurePostCompletionOperation();
            }
            else
            {
                await MeasureAdjustmentPause();
            }
        }

        #endregion

        #region AdjustmentResumeExecute

        /// <summary>
        /// Same loop as AdjustmentExecute, but it starts at nextAdjustmentMode as restored by
        /// MeasureAdjustmentResume. If that check fails, the status stays Paused.
        /// </summary>
        private async Task AdjustmentResumeExecute()
        {
            //アジャストメントの一時中止を解除し、アジャストメント状態にする
            adjustmentMode = AdjustmentMode.Resume;
            if (!MeasureAdjustmentResume())
            {
                // 再開できなければ戻る
                return;
            }
            await Task.Run(async () =>
            {
                while (adjustmentMode != AdjustmentMode.PostCompletion && adjustmentMode != AdjustmentMode.Pause)
                {
                    var item = AdjustmentItems[nowPoint];
                    await AdjustmentProcess(item, true);
                }
            });
            if (adjustmentMode == AdjustmentMode.PostCompletion)
            {
                await MeasurePostCompletionOperation();
            }
            else
            {
                await MeasureAdjustmentPause();
            }
        }

        #endregion

        #region AdjustmentProcess

        /// <summary>
        /// Records the mode first so a step that returns with Pause can later be told apart from
        /// the others. Modes without a case (Init, Resume, Pause, PostCompletion) do nothing. Only
        /// errors raised in BreakIn or Search set isMinTorqueScanError, so Prepare or PostSearch
        /// failures end as Cancel.
        /// </summary>
        private async Task AdjustmentProcess(AdjustmentItem adjustmentItem, bool isAdjustment)
        {
            beforeAdjustmentMode = adjustmentMode;
            switch (adjustmentMode)
            {
                case AdjustmentMode.Prepare:
                    await MeasurePrepareAdjustment();
                    break;
                case AdjustmentMode.BreakIn:
                    await MeasureBreakIn(isAdjustment);
                    if (isError)
                    {
                        isMinTorqueScanError = true;
                    }
                    if (adjustmentMode == AdjustmentMode.PostCompletion)
                    {
                        DebugLog.Print("トルク最小探索に失敗しました。");
                    }
                    break;
                case AdjustmentMode.Search:
                    await MeasureSearchOperation(adjustmentItem);
                    if (isError)
                    {
                        isMinTorqueScanError = true;
                    }
                    if (adjustmentMode == AdjustmentMode.PostCompletion)
                    {
                        DebugLog.Print("トルク最小探索に失敗しました。");
                    }
                    break;
                case AdjustmentMode.PostSearch:
                    await MeasurePostSearchOperation();
                    break;
            }
        }

        #endregion

        #region MeasureInitAdjustment

        /// <summary>
        /// Gates checked in order, each able to stop the start: run mode, preventing causes (which
        /// also loads param), polarity or gear mismatch confirmation, method 1 confirmation,
        /// disabling the Axis1 correction setting, writing the Axis2 correction setting, comparing
        /// objects and parameters, and the command-position difference. Only after all of them does
        /// the status become Progress and the magnetic pole pre-operation run.
        /// </summary>
        private async Task<bool> MeasureInitAdjustment()
        {
            //オンライン時は切断されていたらその時点でエラー、RunMode以外はエラー
            if (GantryManager.Instance.Axis1.IsConnected && GantryManager.Instance.Axis2.IsConnected)
            {
                // Only checked when both links are up; a disconnected axis is reported through
                // GetAdjustmentPreventingCauses instead.
                if (!GantryManager.Instance.Axis1.IsRunMode || !GantryManager.Instance.Axis2.IsRunMode)
                {
                    GantryErrorCloseEvent(this, null);
                    return false; //中止する
                }
            }

            // ToArray evaluates the lazy iterator once. Enumerating it again would read Axis2's
            // gantry parameters again.
            var causes = GetAdjustmentPreventingCauses(true).ToArray();
            //もしも補正を実施できない状況が存在するなら 
            if (causes.Any())
            {
                //以下を表示させてreturn 
                ShowMessageDialog(Resources.MsgErrorCantStartAdjustment + "\n" + string.Join("\n", causes.Select(x => "・" + x)),
                    MessageDialog.MessageTypes.Error);
                return false; //中止する
            }

            //極性または電子ギアが異なる場合
            var diffPolarity = (GantryManager.Instance.Axis1.Polarity != GantryManager.Instance.Axis2.Polarity);
            // A polarity or gear-ratio mismatch between the axes is not blocking; the user only
            // has to confirm.
            var diffRatio = !ElectricGearUtility.IsErectricGearEqual(
                GantryManager.Instance.Axis1.GearRatioNumerator,
                GantryManager.Instance.Axis1.GearRatioDenominator,
                GantryManager.Instance.Axis2.GearRatioNumerator,
                GantryManager.Instance.Axis2.GearRatioDenominator);
            if (diffPolarity || diffRatio)
            {
                //改めて問い合わせる
                var list = new List<string>();
                if (diffPolarity) { list.Add(Resources.Polarity); }
                if (diffRatio) { list.Add(Resources.GearRatio); }
                var str = Resources.MsgCautionDiffPolarityOrGearRatio;
                var listStr = string.Join("\n", list);
                str = string.Format(str, listStr);
                if (ShowMessageDialog(str, MessageDialog.MessageTypes.Confirm) == MessageBoxResult.No)
                {
                    return false; //Noなら中止
                }
            }
            //AP動作方法が1の場合は確認する => Noなら中止
            if (SelectedMethodIndex == 1 && ShowMessageDialog(Resources.MsgCommandDelayConfirm, MessageDialog.MessageTypes.Confirm) == MessageBoxResult.No)
            {
                return false;
            }
            //軸1に補正値が有効になっていたら無効化を問う => Noなら中止
            if (GantryManager.Instance.Axis1.GetParameter(0x5, 0x6A, out var axis1CorrectVal) && (axis1CorrectVal & 48) != 0)
            {
                if (ShowMessageDialog(Resources.MsgConfirmDisableCorrectionValue, MessageDialog.MessageTypes.Confirm) == MessageBoxResult.No)
                {
                    return false;
                }
                var result = GantryManager.Instance.Axis1.WriteGantryAdjustmentDisable();
                if (!result || !GantryManager.Instance.Axis1.WriteGantryParametersToEEPROM())
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis1), MessageDialog.MessageTypes.Error);
                    UpdateAtHomeAxis1Event(this, null);
                    return false; //中止する
                }
                UpdateAtHomeAxis1Event(this, null);
            }
            //反復補正値を設定
            if (IsRepeatedCorrection)
            {
                // Axis2's setting at 0x5/0x6A is always written: 0x30 for repeated correction and
                // 0 otherwise, the same mask that is tested on Axis1 above.
                var correctVal = 0x30;
                if (!GantryManager.Instance.Axis2.SetParameter(0x5, 0x6A, correctVal))
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis2), MessageDialog.MessageTypes.Error);
                    return false;
                }
            }
            else
            {
                var correctVal = 0x0;
                if (!GantryManager.Instance.Axis2.SetParameter(0x5, 0x6A, correctVal))
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis2), MessageDialog.MessageTypes.Error);
                    return false;
                }
            }
            //ObjectAndParameterの取得
            var compareResult = (await Operation.TakeDifferenceInObjectsAndParametersAsync(new IComm[] { GantryManager.Instance.Axis1, GantryManager.Instance.Axis2 }, gantryWindowVm.View)).Item1;
            if (compareResult == DifferenceInObjectsAndParametersResult.Failure)
            {
                if (!GantryManager.Instance.Axis1.IsConnected)
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis1), MessageDialog.MessageTypes.Error);
                    return false; //中止
                }
                else if (!GantryManager.Instance.Axis2.IsConnected)
                {
                    ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, Resources.Axis2), MessageDialog.MessageTypes.Error);
                    return false; //中止
                }
                else
                {
                    ShowMessageDialog(Resources.MsgErrorFailedAdjustment, MessageDialog.MessageTypes.Error);
                    return false; //中止
                }
            }
            else if (compareResult == DifferenceInObjectsAndParametersResult.Interruption)
            {
                return false; //中止
            }


            //指令位置偏差条件の確認
            var diffPos = GantryManager.Instance.TestRun1.Position.GetValueOrDefault() - GantryManager.Instance.TestRun2.Position.GetValueOrDefault();
            if (Math.Abs(diffPos) > InterAxisCmdPosErrorLimit)
            {
                var msg = Resources.MsgConfirmInterAxisCmdPosErrorLimit;
                var result = ShowMessageDialog(msg, MessageDialog.MessageTypes.Confirm);
                if (result == MessageBoxResult.No)
                {
                    return false;
                }
            }

            //反復実施に移る => 状態とする
            ShowAdjustmentState(null);
            // From here on the run is in Progress. Any later failure is routed through
            // PostCompletion instead of returning false, so the axes are returned and the status
            // goes back to Ready.
            OnAdjustment = AdjustmentStatus.Progress;
            // Selects AdjustmentItems[0]; the table-exists check above guarantees that row.
            InitializeVariables();
            // Clears the results of earlier runs so grid, details and export show only this run.
            // It then runs the pre-operation on Y1 and, only if that succeeds, on Y2.
            await Task.Run(async () =>
            {
                DebugLog.Print("処理開始");
                //探索結果を初期化
                foreach (var item in AdjustmentItems)
                {
                    item.SearchItems.Clear();
                    item.RunState = AdjustmentItem.RunStateTypes.NotAdjusted;
                    item.SearchCount = 0;
                }

                //磁極位置推定用の予備動作をする
                if (!await GantryManager.Instance.TestRun1.MagneticPolePosEstPreOperation())
                {
                    DebugLog.Print("Y1軸：磁極位置推定用予備動作に失敗しました。");
                    isError = true;
                    return;
                }
                if (!await GantryManager.Instance.TestRun2.MagneticPolePosEstPreOperation())
                {
                    DebugLog.Print("Y2軸：磁極位置推定用予備動作に失敗しました。");
                    isError = true;
                    return;
                }
            });
            // A pre-operation failure still returns true, so the caller goes straight to
            // PostCompletion, which reports the failure.
            if (isError)
            {
                adjustmentMode = AdjustmentMode.PostCompletion;
            }
            else
            {
                adjustmentMode = AdjustmentMode.Prepare;
            }
            return true;
        }

        #endregion

        #region InitializeVariables

        /// <summary>
        /// Resets the error flags, the point index and the search data. AdjustmentCount is set to 0
        /// so the first BreakIn at point 0 keeps this new object. With isAdjustment false the
        /// selected row is left as it is.
        /// </summary>
        private void InitializeVariables(bool isAdjustment = true)
        {
            isError = false;
            isMinTorqueScanError = false;
            nowPoint = 0;
            minTorqueData = new MinTorqueScanPhase();
            minTorqueData.AdjustmentCount = nowPoint;
            if (isAdjustment)
            {
                SelectedAdjustmentItem = AdjustmentItems[nowPoint];
            }
        }

        #endregion

        #region MeasurePrepareAdjustment

        /// <summary>
        /// Marks the current row as Adjusting and scrolls to it before checking flags. A pause here
        /// resumes at Prepare of the same point. Both move helpers return true on failure, so their
        /// result goes straight into isError. A stop seen after the move ends the run even when the
        /// move reported no error.
        /// </summary>
        private async Task MeasurePrepareAdjustment()
        {
            //アジャストメント状態表示を「移動開始・・・」に書き換える
            //現在の行を調整中にする
            Dispatcher.Invoke(() =>
            {
                AdjustmentState = Resources.AdjustmentMove;
                OnPropertyChanged(() => AdjustmentState);
                SelectedAdjustmentItem = AdjustmentItems[nowPoint];
                SelectedAdjustmentItem.RunState = AdjustmentItem.RunStateTypes.Adjusting;
                SetAdjustmentDataGridScrollPositionEvent?.Invoke(this, SelectedAdjustmentItem);
            });
            //停止・一時停止チェック
            if (abortReq)
            {
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            if (pauseReq)
            {
                adjustmentMode = AdjustmentMode.Pause;
                return;
            }
            //補正位置へ移動
            DebugLog.Print($"{nowPoint} 回目");
            if (SelectedMethodIndex == 0)
            {
                // Method 0: only Y1 is positioned absolutely; Y2 is only switched to servo on
                // afterwards.
                isError = await MoveAxisToCorrectionPosition(nowPoint);
            }
            else
            {
                isError = await MoveAxesToCorrectionPosition(nowPoint);
            }
            //エラー または 停止要求ならば 終了
            if (isError || abortReq)
            {
                adjustmentMode = AdjustmentMode.PostCompletion;
            }
            else
            {
                adjustmentMode = AdjustmentMode.BreakIn;
            }
        }

        #endregion

        #region MeasureBreakIn

        /// <summary>
        /// Starts a search step at the current point. The torque-limit flag checked here was set by
        /// the previous Search sample, so the limit applies to the torque measured in the step
        /// before; on the first entry it is false. Warm-up runs when MustWarmUp is set, which is
        /// always true on the first entry and afterwards only when the last absolute difference was
        /// at most WarmUpSkipTorque.
        /// </summary>
        private async Task MeasureBreakIn(bool isAdjustment)
        {
            DebugLog.Print(string.Format("開始位置: トルク測定 軸1:{0} トルク測定 軸2:{1} トルク差:{2}　位置軸1 : {3} 位置軸2 : {4}"
                 , GantryManager.Instance.Axis1.Torque, GantryManager.Instance.Axis2.Torque, GantryManager.Instance.Axis1.Torque - GantryManager.Instance.Axis2.Torque,
                 GantryManager.Instance.TestRun1.Position, GantryManager.Instance.TestRun2.Position));
            recoverDelta = 0;//一時停止時の戻し量を初期化
            //補正点が変わった場合は初期化
            if (minTorqueData.AdjustmentCount != nowPoint)
            {
                // A changed point gets fresh search data; a resume at the same point keeps the
                // history.
                minTorqueData = new MinTorqueScanPhase();
                minTorqueData.AdjustmentCount = nowPoint;
            }
            if (isAdjustment)
            {
                Dispatcher.Invoke(() =>
                {
                    // The displayed search number is SearchCounter + 1, so the first search shows
                    // 1.
                    AdjustmentState = string.Format(Resources.AdjustmentSearch, minTorqueData.SearchCounter + 1);
                    OnPropertyChanged(() => AdjustmentState);
                });
            }
            DebugLog.Print($"探索: {minTorqueData.SearchCounter + 1} 回目");
            //軸間トルク差が許容値を超えた場合
            if (minTorqueData.IsOverTorqueDiffLimit)
            {
                DebugLog.Print("探索: Y1軸とY2軸のトルク差が軸間トルク差許容値を超過しました。");
                //エラー種類：軸間トルク差許容値超過
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.InterAxisTorqueDiffLimit;
                isError = true;
                //エラー発生の準備をする
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }

            // Cleared before each BreakIn and set to 1 only after every warm-up repetition
            // completes. The next search sample records it.
            minTorqueData.WarmUpDone = 0;
            //慣らし運転をする場合
            if (minTorqueData.MustWarmUp)
            {
                DebugLog.Print("探索: 慣らし運転実施");
                //パラメータを設定 => Warmupの速度など
                if (!GantryManager.Instance.TestRun1.SetMoveParams((uint)WarmUpSpeed, (uint)WarmUpAccelarationTime,
                    (uint)WarmUpAccelarationTime, PositioningOption.Relative))
                {
                    DebugLog.Print("Y1軸：パラメータの設定に失敗しました。");
                    GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                    isError = true;
                    //エラー発生の準備をする
                    adjustmentMode = AdjustmentMode.PostCompletion;
                    return;
                }
                if (!GantryManager.Instance.TestRun2.SetMoveParams((uint)WarmUpSpeed, (uint)WarmUpAccelarationTime,
                    (uint)WarmUpAccelarationTime, PositioningOption.Relative))
                {
                    DebugLog.Print("Y2軸：パラメータの設定に失敗しました。");
                    GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                    isError = true;
                    //エラー発生の準備をする
                    adjustmentMode = AdjustmentMode.PostCompletion;
                    return;
                }
                // Y1's position before warm-up, used to compute recoverDelta if a pause interrupts
                // the moves.
                var startPos = GantryManager.Instance.TestRun1.Position.GetValueOrDefault();
                // Each repetition moves both axes by -WarmUpDelta and then by +WarmUpDelta, a net
                // movement of zero. Example: WarmUpDelta 3000 with MaxDelta 1000 becomes three
                // moves of -1000 followed by three of +1000.
                for (int i = 0; i < WarmUpCount; i++)
                {
                    //往復移動
                    var failed = !await WarmUpMove(-WarmUpDelta);
                    if (!failed)
                    {
                        failed = !await WarmUpMove(WarmUpDelta);
                    }
                    if (failed)
                    {
                        //停止要求もしくは一時停止要求がなければ
                        if (!abortReq && !pauseReq)
                        {
                            GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                            isError = true;
                        }
                        //次はMeasureAdjustmentPauseへ
                        if (pauseReq)
                        {
                            // Example: starting at 5000 and paused at 3000 gives recoverDelta
                            // 2000, and the pause handler moves both axes by +2000.
                            recoverDelta = startPos - GantryManager.Instance.TestRun1.Position.GetValueOrDefault();
                            adjustmentMode = AdjustmentMode.Pause;
                        }
                        else //次はMeasurePostCompletionOperationへ
                        {
                            adjustmentMode = AdjustmentMode.PostCompletion;
                        }
                        return;
                    }
                }
                minTorqueData.WarmUpDone = 1;
                //Warm-upが終わったので次はMeasureSearchOperationへ
            }
            // Without warm-up, or after it completes, the next step is always Search.
            adjustmentMode = AdjustmentMode.Search;
        }

        #endregion

        #region MeasureSearchOperation

        /// <summary>
        /// Takes one torque sample and decides whether the search has ended. If not, it moves Y2
        /// one SearchStep in the current direction and hands back to BreakIn. A stop or pause
        /// requested before the sample leaves the counter unchanged, so a resume repeats this step
        /// at the same point.
        /// </summary>
        private async Task MeasureSearchOperation(AdjustmentItem adjustmentItem)
        {
            //停止要求があれば何もせずに終了する
            if (abortReq)
            {
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            //一時停止要求があれば何もせずに終了する
            if (pauseReq)
            {
                adjustmentMode = AdjustmentMode.Pause;
                return;
            }

            // Waits 200 ms before reading torque. A missing torque reading keeps the value from
            // the previous sample.
            await Task.Delay(200); //安定
            minTorqueData.Torque1 = GantryManager.Instance.Axis1.Torque ?? minTorqueData.Torque1;
            minTorqueData.Torque2 = GantryManager.Instance.Axis2.Torque ?? minTorqueData.Torque2;
            Dispatcher.Invoke(() =>
            {
                UpdateTorqueEvent(this, null);
            });
            var pos1 = GantryManager.Instance.TestRun1.Position.GetValueOrDefault();
            var pos2 = GantryManager.Instance.TestRun2.Position.GetValueOrDefault();
            var torqueDiff = minTorqueData.Torque1 - minTorqueData.Torque2;
            minTorqueData.TorqueDiffHistory.Add(torqueDiff);
            // From the third sample on, TorqueAverage is the mean of the last three differences,
            // rounded to 5 decimals. Example: 4, 1, -2 gives 1.0. It is stored on the row at index
            // SearchCounter - 1, which is the row before the one added below.
            if (minTorqueData.SearchCounter >= 2)
            {
                minTorqueData.TorqueAverage =
                    Math.Round(minTorqueData.TorqueDiffHistory.Skip(minTorqueData.TorqueDiffHistory.Count - 3).Average(), 5);
                adjustmentItem.SearchItems[minTorqueData.SearchCounter - 1].TorqueAverage = minTorqueData.TorqueAverage;
            }
            //軸間トルク差が許容値を超えているならtrue、超えていないならfalse
            minTorqueData.IsOverTorqueDiffLimit = (Math.Abs(torqueDiff) > InterAxisTorqueDiffLimit);
            //トルク差が慣らし運転スキップ値以下なら慣らし運転を行う
            minTorqueData.MustWarmUp = (Math.Abs(torqueDiff) <= WarmUpSkipTorque);
            // Direction rules: the first sample uses the sign of the difference, with 0 giving -1.
            // The second sample keeps that direction. From the third sample on, the sign of the
            // average is used, which can be 0.
            if (minTorqueData.SearchCounter == 0) //初回はトルク差の符号で移動方向を決める
            {
                minTorqueData.Direction = torqueDiff <= 0 ? -1 : 1;
            }
            //直近3回の平均トルク差の符号で移動方向を決める
            else if (minTorqueData.SearchCounter >= 2)
            {
                minTorqueData.Direction = Math.Sign(minTorqueData.TorqueAverage);
            }
            DebugLog.Print($"探索: トルク測定 軸1:{minTorqueData.Torque1} トルク測定 軸2:{minTorqueData.Torque2} トルク差:{torqueDiff}　位置軸1:{pos1} 位置軸2:{pos2} 平均トルク差:{minTorqueData.TorqueAverage}");

            adjustmentItem.SearchItems.Add(new SearchItem
            {
                PositionY1 = pos1,
                PositionY2 = pos2,
                TorqueY1 = minTorqueData.Torque1,
                TorqueY2 = minTorqueData.Torque2,
                Torque = torqueDiff,
                Direction = minTorqueData.Direction,
                WarmUpDone = minTorqueData.WarmUpDone,
            });
            // Ends when the average is exactly 0 (possible from the third sample) or when, from
            // the fourth sample on, the direction differs from the previous one. Example:
            // directions +1, +1, +1, then an average sign of -1 at SearchCounter 3 ends the
            // search. TorqueAverage starts at double.MinValue, so it cannot equal 0 before it is
            // computed.
            if (minTorqueData.TorqueAverage == 0 || (minTorqueData.SearchCounter >= 3 && minTorqueData.Direction != minTorqueData.PreviousDirection))
            {
                DebugLog.Print("探索終了");
                // No is 1-based, so No - 2 is the previous row. If the Y2 position of that row's
                // chosen sample is greater than the Y2 position of this row's sample at
                // SearchCounter - 1, the run fails with an error.
                if (adjustmentItem.No > 1 && minTorqueData.SearchCounter > 0 && AdjustmentItems[adjustmentItem.No - 2].SearchItems[AdjustmentItems[adjustmentItem.No - 2].CorrectionIndex].PositionY2 > adjustmentItem.SearchItems[minTorqueData.SearchCounter - 1].PositionY2)
                {
                    DebugLog.Print("1つ前の補正位置を下回りました。");
                    GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                    isError = true;
                    //エラー発生の準備をする
                    adjustmentMode = AdjustmentMode.PostCompletion;
                    return;
                }
                adjustmentMode = AdjustmentMode.PostSearch;
                return;
            }
            //Y2軸のパラメータを設定
            if (!GantryManager.Instance.TestRun2.SetMoveParams((uint)WarmUpSpeed, (uint)WarmUpAccelarationTime,
                (uint)WarmUpAccelarationTime, PositioningOption.Relative))
            {
                DebugLog.Print("Y2軸：パラメータの設定に失敗しました。");
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                isError = true;
                //エラー発生の準備をする
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            //Y2軸を移動方向に探索ステップ分移動させる
            if (!GantryManager.Instance.TestRun2.Move(SearchStep * minTorqueData.Direction))
            {
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                isError = true;
                //エラー発生の準備をする
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            //移動完了を検知
            if (!await CheckMoveDone(100))
            {
                if (!abortReq) //停止要求がなければ
                {
                    GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                    isError = true;
                }
                //エラー発生の準備をする
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            // Delta sums the signed search steps. Example: a step value of 1000 with SearchStep
            // 100 fails after 11 steps in one direction, since |1100| > 1000.
            minTorqueData.Delta += SearchStep * minTorqueData.Direction; //移動量の累計
            if (Math.Abs(minTorqueData.Delta) > GantryTableDialogStepValueCommand)
            {
                DebugLog.Print("移動量が補正間隔を超過しました。");
                GantryManager.Instance.ErrorMsgType = ErrorMsgType.Other;
                isError = true;
                adjustmentMode = AdjustmentMode.PostCompletion;
                return;
            }
            //移動方向を更新
            minTorqueData.PreviousDirection = minTorqueData.Direction;
            minTorqueData.SearchCounter++; //探索回数を更新
            adjustmentMode = AdjustmentMode.BreakIn;
        }

        #endregion

        #region MeasurePostSearchOperation

        /// <summary>
        /// Marks the row OK and computes its correction. The index is SearchCounter - 1, which is
        /// the sample before the one that ended the search, since the counter is not incremented on
        /// the final sample. The offset is the chosen sample's Y2 - Y1 position converted to pulses
        /// with the Axis2 gear ratio.
        /// </summary>
        private async Task MeasurePostSearchOperation()
        {
            Dispatcher.Invoke(() =>
            {
                SelectedAdjustmentItem.RunState = AdjustmentItem.RunStateTypes.AdjustedOK;
            });
            int minTorqueIndex0 = minTorqueData.GetCorrectionIndex();
            DebugLog.Print($"トルク最小探索に成功しました。");
            DebugLog.Print($"{nowPoint * GantryTableDialogStepValueCommand},{GantryManager.Instance.TestRun2.Position},{GantryManager.Instance.TestRun2.Position - (nowPoint * GantryTableDialogStepValueCommand)},4D58h-{nowPoint + 1:X2}h");
            var list = AdjustmentItems[nowPoint].SearchItems;
            var pulseOffsetY2 = ElectricGearUtility.ConvertToPulse(list[minTorqueIndex0].PositionY2 - list[minTorqueIndex0].PositionY1,
                GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
            // Repeated correction adds the value already stored for this point. For Negative
            // polarity the stored table is reversed and negated, matching
            // CreateGantryParametersOnAxis2. Example: count 51 and nowPoint 0 use
            // -param.Values[50].
            if (IsRepeatedCorrection)
            {
                if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Positive)
                {
                    AdjustmentItems[nowPoint].CorrectionPulseValue = (int)pulseOffsetY2 + param.Values[nowPoint];
                    AdjustmentItems[nowPoint].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(
                        AdjustmentItems[nowPoint].CorrectionPulseValue,
                        GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                }
                else
                {
                    AdjustmentItems[nowPoint].CorrectionPulseValue = (int)pulseOffsetY2 + -param.Values[param.Count - 1 - nowPoint];
                    AdjustmentItems[nowPoint].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(AdjustmentItems[nowPoint].CorrectionPulseValue,
                        GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                }
            }
            else
            {
                AdjustmentItems[nowPoint].CorrectionPulseValue = (int)pulseOffsetY2;
                AdjustmentItems[nowPoint].CorrectionCommandValue = ElectricGearUtility.ConvertToCommand(AdjustmentItems[nowPoint].CorrectionPulseValue,
                    GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
            }

            AdjustmentItems[nowPoint].CorrectionIndex = minTorqueIndex0;
            // Max and min are taken over absolute torque differences of every sample at this
            // point.
            AdjustmentItems[nowPoint].MaxTorque = list.Max(x => Math.Abs(x.Torque));
            AdjustmentItems[nowPoint].MinTorque = list.Min(x => Math.Abs(x.Torque));
            AdjustmentItems[nowPoint].SearchCount = list.Count;

            // Method 0 switches Y2 servo off after every point; MoveAxisToCorrectionPosition
            // switches it back on at the next point.
            if (SelectedMethodIndex == 0)
            {
                if (!GantryManager.Instance.TestRun2.ServoOff())
                {
                    DebugLog.Print("Y2軸：サーボオフに失敗しました。");
                    isError = true;
                    //エラー発生の準備をする
                    adjustmentMode = AdjustmentMode.PostCompletion;
                    return;
                }
            }

            //停止要求もしくは一時停止要求が入ったら、MeasurePostCompletionOperation or MeasureAdjustmentPause
            for (int delayCount = 0; delayCount < 10; delayCount++)
            {
                await Task.Delay(100);
                if (abortReq)
                {
                    adjustmentMode = AdjustmentMode.PostCompletion;
                    return;
                }
                if (pauseReq && nowPoint < AdjustmentItems.Count - 1)
                {
                    nowPoint++;
                    adjustmentMode = AdjustmentMode.Pause;
                    return;
                }
            }
            nowPoint++;
            if (nowPoint < AdjustmentItems.Count)
            {
                adjustmentMode = AdjustmentMode.Prepare;
            }
            else
            {
                adjustmentMode = AdjustmentMode.PostCompletion;
            }
        }

        #endregion

        #region MeasurePostCompletionOperation

        /// <summary>
        /// Finishes a run in every outcome. The axes return to the first row's position, any open
        /// message dialog owned by the window is closed, and the result is reported: a stop marks
        /// the current row Cancel, an error marks it NG or Cancel, and success offers to write
        /// Axis2. The move helpers' error results are not checked. Every path sets the status back
        /// to Ready.
        /// </summary>
        private async Task<bool> MeasurePostCompletionOperation()
        {
            //Y1 or Y2軸の位置決め動作  
            if (SelectedMethodIndex == 0)
            {
                await MoveAxisToStartPosition();
            }
            else
            {
                await MoveAxesToStartPosition();
            }
            //開いているメッセージダイアログを閉じる
            var me = gantryWindowVm.View.OwnedWindows.OfType<MessageDialog>().FirstOrDefault();
            me?.Close();
            // A stop takes priority over isError when deciding what to report.
            if (abortReq)
            {
                SelectedAdjustmentItem.RunState = AdjustmentItem.RunStateTypes.Cancel;
                ShowAdjustmentState(Resources.MsgErrorFailedAdjustment);
            }
            else if (isError)
            {
                if (isMinTorqueScanError)
                {
                    SelectedAdjustmentItem.RunState = AdjustmentItem.RunStateTypes.AdjustedNG;
                }
                else
                {
                    SelectedAdjustmentItem.RunState = AdjustmentItem.RunStateTypes.Cancel;
                }
                ShowAdjustmentState(Resources.MsgErrorFailedAdjustment);
                //アジャストメントが失敗するエラー発生の場合
                if (GantryManager.Instance.ErrorMsgType == ErrorMsgType.InterAxisTorqueDiffLimit)
                {
                    //軸間トルク差超過のメッセージを表示
                    ShowMessageDialog(Resources.MsgErrorInterAxisTorqueDiffLimit, MessageDialog.MessageTypes.Error);
                }
                else
                {
                    ShowMessageDialog(Resources.MsgErrorFailedAdjustment, MessageDialog.MessageTypes.Error);
                }
            }
            else
            {
                AdjustmentState = Resources.AdjustmentCompletion;
                OnPropertyChanged(() => AdjustmentState);
                DebugLog.Print("処理終了");
                string message = string.Empty;
                // After any pause or resume, the write confirmation uses the warning text instead
                // of the normal one.
                if (IsPauseResumePerformed)
                {
                    message = Resources.MsgConfirmWriteAdjustmentResultWithWarning;
                }
                else
                {
                    message = Resources.MsgConfirmWriteAdjustmentResult;
                }
                if (ShowMessageDialog(message, MessageDialog.MessageTypes.Confirm) == MessageBoxResult.Yes)
                {
                    if (!await WriteToAxis2())
                    {
                        ShowMessageDialog(string.Format(Resources.MsgErrorFailedWriteAmp, Resources.Axis2), MessageDialog.MessageTypes.Error);
                    }
                }
                else
                {
                    // Declining to write leaves AmpRAMSync as NotSync.
                    GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;
                }
            }
            OnAdjustment = AdjustmentStatus.Ready;
            gantryWindowVm.UpdateButtonEnabled();
            return true;
        }

        #endregion

        #region MeasureAdjustmentPause

        /// <summary>
        /// Chooses where a resume restarts: Prepare, BreakIn and Search restart themselves, while
        /// PostSearch maps to Prepare. It then shows the paused state and sets the status to
        /// Paused, which also re-enables the controls that are allowed while paused.
        /// </summary>
        private async Task MeasureAdjustmentPause()
        {
            IsPauseResumePerformed = true;
            switch (beforeAdjustmentMode)
            {
                case AdjustmentMode.Prepare:
                    nextAdjustmentMode = AdjustmentMode.Prepare;
                    break;
                case AdjustmentMode.BreakIn:
                    nextAdjustmentMode = AdjustmentMode.BreakIn;
                    // Only BreakIn has a partial move to undo. A pause in Prepare or Search
                    // restarts that step, and a pause after PostSearch goes on to the next point,
                    // because nowPoint has already advanced.
                    if (recoverDelta != 0)
                    {
                        GantryManager.Instance.TestRun1.Move(recoverDelta);
                        GantryManager.Instance.TestRun2.Move(recoverDelta);
                        // The result of CheckMoveDone is not checked; the pause proceeds either
                        // way.
                        await CheckMoveDone(10);
                    }
                    break;
                case AdjustmentMode.Search:
                    nextAdjustmentMode = AdjustmentMode.Search;
                    break;
                case AdjustmentMode.PostSearch:
                    nextAdjustmentMode = AdjustmentMode.Prepare;
                    break;
            }
            ShowAdjustmentState(Resources.AdjustmentPause);
            //アジャストメントの一時停止を行っている
            OnAdjustment = AdjustmentStatus.Paused;
            gantryWindowVm.UpdateButtonEnabled();
        }

        #endregion

        #region MeasureAdjustmentResume

        /// <summary>
        /// Uses the same run-mode check as the start, but GetAdjustmentPreventingCauses(false)
        /// checks only SearchStep and WarmUpDelta against MaxDelta. On failure the mode stays Pause
        /// and the status stays Paused; on success the saved next step is restored.
        /// </summary>
        private bool MeasureAdjustmentResume()
        {
            //オンライン時は切断されていたらその時点でエラー、RunMode以外はエラー
            if (GantryManager.Instance.Axis1.IsConnected && GantryManager.Instance.Axis2.IsConnected)
            {
                if (!GantryManager.Instance.Axis1.IsRunMode || !GantryManager.Instance.Axis2.IsRunMode)
                {
                    GantryErrorCloseEvent(this, null);
                    return false;
                }
            }
            var causes = GetAdjustmentPreventingCauses(false).ToArray();
            if (causes.Any())
            {
                ShowMessageDialog(Resources.MsgErrorCantStartAdjustment + "\n" + string.Join("\n", causes.Select(x => "・" + x)),
                    MessageDialog.MessageTypes.Error);
                adjustmentMode = AdjustmentMode.Pause;
                return false;
            }
            OnAdjustment = AdjustmentStatus.Progress;
            adjustmentMode = nextAdjustmentMode;
            return true;
        }

        #endregion

        #region MoveAxisToCorrectionPosition

        /// <summary>
        /// Returns true on error. It switches Y1 servo on if needed, moves Y1 absolutely to the
        /// row's command position, waits for completion, then holds one second while polling for a
        /// stop. Finally it switches Y2 servo on if it is off, with another polled second. A stop
        /// during the move wait returns false, but a stop during the hold returns true.
        /// </summary>
        private async Task<bool> MoveAxisToCorrectionPosition(int i)
        {
            if (!GantryManager.Instance.Axis1.IsServoOn)
            {
                DebugLog.Print("Y1軸：サーボオン");
                var servoOnResult = GantryManager.Instance.TestRun1.ServoOn();
                if (!servoOnResult)
                {
                    DebugLog.Print("Y1軸：サーボオンに失敗しました。");
                    return true;
                }
                //サーボオン完了確認まで待機
                await Task.Delay(100);
            }
            DebugLog.Print($"Y1軸：Move　現在位置：{GantryManager.Instance.TestRun1.Position} [指令単位], トルク：{GantryManager.Instance.Axis1.Torque} [%]");
            //パラメータを設定
            if (!GantryManager.Instance.TestRun1.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Absolute))
            {
                DebugLog.Print("Y1軸：パラメータの設定に失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun1.Move(AdjustmentItems[i].Position))
            {
                DebugLog.Print("Y1軸：絶対位置決めに失敗しました。");
                return true;
            }
            //移動完了を検知
            if (!await CheckMoveDone(100))
            {
                if (!abortReq)//停止要求がなければ
                {
                    return true;
                }
                // False here means "no error" even though the move was stopped; the caller still
                // ends the run because it also checks abortReq.
                return false;
            }
            DebugLog.Print($"Y1軸：MoveDone　現在位置：{GantryManager.Instance.TestRun1.Position} [指令単位], トルク：{GantryManager.Instance.Axis1.Torque} [%]");
            //移動完了後1秒待機
            for (int delayCount = 0; delayCount < 10; delayCount++)
            {
                await Task.Delay(100);
                if (abortReq)//停止要求が入ったら終了
                {
                    return true;
                }
            }
            //Y2軸がサーボオフならサーボオン
            if (!GantryManager.Instance.Axis2.IsServoOn)
            {
                DebugLog.Print("Y2軸：サーボオン");
                var servoOnResult = GantryManager.Instance.TestRun2.ServoOn();
                if (!servoOnResult)
                {
                    DebugLog.Print("Y2軸：サーボオンに失敗しました。");
                    return true;
                }
                //サーボオン完了確認まで待機
                for (int delayCount = 0; delayCount < 10; delayCount++)
                {
                    await Task.Delay(100);
                    if (abortReq)//停止要求が入ったら終了
                    {
                        return true;
                    }
                }
            }
            return false;
        }

        #endregion

        #region MoveAxesToCorrectionPosition

        /// <summary>
        /// Same contract as MoveAxisToCorrectionPosition, but both axes are switched on, configured
        /// and sent to the same absolute command position, and then waited on together. No Y2 servo
        /// step follows.
        /// </summary>
        private async Task<bool> MoveAxesToCorrectionPosition(int i)
        {
            if (!GantryManager.Instance.Axis1.IsServoOn)
            {
                DebugLog.Print("Y1軸：サーボオン");
                var servoOnResult = GantryManager.Instance.TestRun1.ServoOn();
                if (!servoOnResult)
                {
                    DebugLog.Print("Y1軸：サーボオンに失敗しました。");
                    return true;
                }
                //サーボオン完了確認まで待機
                await Task.Delay(100);
            }
            if (!GantryManager.Instance.Axis2.IsServoOn)
            {
                DebugLog.Print("Y2軸：サーボオン");
                var servoOnResult = GantryManager.Instance.TestRun2.ServoOn();
                if (!servoOnResult)
                {
                    DebugLog.Print("Y2軸：サーボオンに失敗しました。");
                    return true;
                }
                //サーボオン完了確認まで待機
                await Task.Delay(100);
            }
            DebugLog.Print($"Y1軸：Move　現在位置：{GantryManager.Instance.TestRun1.Position} [指令単位], トルク：{GantryManager.Instance.Axis1.Torque} [%]");
            DebugLog.Print($"Y2軸：Move　現在位置：{GantryManager.Instance.TestRun2.Position} [指令単位], トルク：{GantryManager.Instance.Axis2.Torque} [%]");
            //パラメータを設定
            if (!GantryManager.Instance.TestRun1.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Absolute))
            {
                DebugLog.Print("Y1軸：パラメータの設定に失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun2.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Absolute))
            {
                DebugLog.Print("Y2軸：パラメータの設定に失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun1.Move(AdjustmentItems[i].Position))
            {
                DebugLog.Print("Y1軸：絶対位置決めに失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun2.Move(AdjustmentItems[i].Position))
            {
                DebugLog.Print("Y2軸：絶対位置決めに失敗しました。");
                return true;
            }
            //移動完了を検知
            if (!await CheckMoveDone(100))
            {
                if (!abortReq)//停止要求がなければ
                {
                    return true;
                }
                return false;
            }
            DebugLog.Print($"Y1軸：MoveDone　現在位置：{GantryManager.Instance.TestRun1.Position} [指令単位], トルク：{GantryManager.Instance.Axis1.Torque} [%]");
            DebugLog.Print($"Y2軸：MoveDone　現在位置：{GantryManager.Instance.TestRun2.Position} [指令単位], トルク：{GantryManager.Instance.Axis2.Torque} [%]");
            //移動完了後1秒待機
            for (int delayCount = 0; delayCount < 10; delayCount++)
            {
                await Task.Delay(100);
                if (abortReq)//停止要求が入ったら終了
                {
                    return true;
                }
            }

            return false;
        }

        #endregion

        #region MoveAxisToStartPosition

        /// <summary>
        /// Returns the gantry to the first row with Y1 only. Y2 servo is switched off first, Y1
        /// makes a relative move of first position minus current position, and then Y1 servo is
        /// switched off. Example: current 30000 and first 0 give a move of -30000. It returns true
        /// when a servo or move command fails.
        /// </summary>
        private async Task<bool> MoveAxisToStartPosition()
        {
            //Y2軸をサーボオフにする
            if (GantryManager.Instance.Axis2.IsServoOn)
            {
                if (!GantryManager.Instance.TestRun2.ServoOff())
                {
                    DebugLog.Print("Y2軸：サーボオフに失敗しました。");
                    return true;
                }
            }
            //パラメータを設定
            if (!GantryManager.Instance.TestRun1.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Relative))
            {
                DebugLog.Print("Y1軸：パラメータの設定に失敗しました。");
                return true;
            }
            //最初の補正位置へ戻る
            if (!GantryManager.Instance.TestRun1.Move(AdjustmentItems[0].Position - GantryManager.Instance.TestRun1.Position.GetValueOrDefault()))
            {
                DebugLog.Print("Y1軸：開始位置への移動に失敗しました。");
                return true;
            }
            //移動完了を検知
            await CheckMoveDone(100);
            DebugLog.Print($"Y1軸: 開始位置への移動完了 現在位置:{GantryManager.Instance.TestRun1.Position}");
            //Y1軸をサーボオフとする
            if (GantryManager.Instance.Axis1.IsServoOn)
            {
                if (!GantryManager.Instance.TestRun1.ServoOff())
                {
                    DebugLog.Print("Y1軸：サーボオフに失敗しました。");
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region MoveAxesToStartPosition

        /// <summary>
        /// Two-axis version: both axes make relative moves back to the first row's position,
        /// computed from each axis's own current position, and then both servos are switched off.
        /// </summary>
        private async Task<bool> MoveAxesToStartPosition()
        {
            //パラメータを設定
            if (!GantryManager.Instance.TestRun1.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Relative))
            {
                DebugLog.Print("Y1軸：パラメータの設定に失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun2.SetMoveParams((uint)Speed, (uint)AccelarationTime,
                (uint)AccelarationTime, PositioningOption.Relative))
            {
                DebugLog.Print("Y2軸：パラメータの設定に失敗しました。");
                return true;
            }
            //最初の補正位置へ戻る
            if (!GantryManager.Instance.TestRun1.Move(AdjustmentItems[0].Position - GantryManager.Instance.TestRun1.Position.GetValueOrDefault()))
            {
                DebugLog.Print("Y1軸：開始位置への移動に失敗しました。");
                return true;
            }
            if (!GantryManager.Instance.TestRun2.Move(AdjustmentItems[0].Position - GantryManager.Instance.TestRun2.Position.GetValueOrDefault()))
            {
                DebugLog.Print("Y2軸：開始位置への移動に失敗しました。");
                return true;
            }
            //移動完了を検知
            await CheckMoveDone(100);
            DebugLog.Print($"Y1軸: 開始位置への移動完了 現在位置:{GantryManager.Instance.TestRun1.Position}");
            DebugLog.Print($"Y2軸: 開始位置への移動完了 現在位置:{GantryManager.Instance.TestRun2.Position}");
            //Y1軸をサーボオフにする
            if (GantryManager.Instance.Axis1.IsServoOn)
            {
                if (!GantryManager.Instance.TestRun1.ServoOff())
                {
                    DebugLog.Print("Y1軸：サーボオフに失敗しました。");
                    return true;
                }
            }
            //Y2軸をサーボオフにする
            if (GantryManager.Instance.Axis2.IsServoOn)
            {
                if (!GantryManager.Instance.TestRun2.ServoOff())
                {
                    DebugLog.Print("Y2軸：サーボオフに失敗しました。");
                    return true;
                }
            }
            return false;
        }

        #endregion

        #region WarmUpMove

        //<summary>
        //Warm-up Process Move
        //</summary>
        //<param name="delta">移動量[指令単位]</param>
        //<returns>true：成功, false：失敗</returns>
        private async Task<bool> WarmUpMove(int delta)
        {
            // Splits a signed move into chunks of at most MaxDelta and checks stop and pause
            // before each chunk. Example: -2500 with MaxDelta 1000 gives -1000, -1000, -500. Each
            // chunk is sent to both axes and waited on. A delta of 0 returns true without moving.
            while (delta != 0)
            {
                //停止要求が入っていたら何もしない
                if (abortReq)
                {
                    return false;
                }
                //一時停止要求が入っていたら何もしない
                if (pauseReq)
                {
                    return false;
                }
                //1回の移動量をMaxDelta以内に分割する
                int moveDelta;
                if (delta > 0)
                {
                    if (delta > MaxDelta)
                    {
                        moveDelta = MaxDelta;
                        delta -= MaxDelta;
                    }
                    else
                    {
                        moveDelta = delta;
                        delta = 0;
                    }
                }
                else if (delta < -MaxDelta)
                {
                    moveDelta = -MaxDelta;
                    delta += MaxDelta;
                }
                else
                {
                    moveDelta = delta;
                    delta = 0;
                }

                //Y1軸を移動させています（Move）
                var result1 = GantryManager.Instance.TestRun1.Move(moveDelta);
                if (!result1)
                {
                    return false;
                }
                //Y2軸を移動させています（Move）
                var result2 = GantryManager.Instance.TestRun2.Move(moveDelta);
                if (!result2)
                {
                    return false;
                }
                if (!await CheckMoveDone(10))
                {
                    return false;
                }
            }
            return true;
        }

        #endregion

        #region CheckMoveDone

        //<summary>移動完了を検知している処理</summary>
        private async Task<bool> CheckMoveDone(int delay)
        {
            // Polls until both axes report move done. It returns false on a stop request, a lost
            // link, or bit 0x08 set in either axis's PDSState. Each pass refreshes the UI position
            // synchronously, and that event is invoked without a null check. There is no timeout,
            // and a pause request does not end the wait.
            while (true)
            {
                if (abortReq)
                {
                    return false;
                }
                if (!GantryManager.Instance.Axis1.IsConnected || !GantryManager.Instance.Axis2.IsConnected)
                {
                    return false;
                }
                //UIの現在位置にVmのアジャストメント現在位置を更新
                Dispatcher.Invoke(() =>
                {
                    UpdatePositionEvent(this, null);
                });
                if (GantryManager.Instance.TestRun1.MoveDone() && GantryManager.Instance.TestRun2.MoveDone())
                {
                    break;
                }
                //アラーム発生を検知したら終了
                if ((GantryManager.Instance.Axis1.PDSState & 0x08) == 0x08)
                {
                    return false;
                }
                if ((GantryManager.Instance.Axis2.PDSState & 0x08) == 0x08)
                {
                    return false;
                }
                await Task.Delay(delay);
            }
            return true;
        }

        #endregion

        #region GetAdjustmentPreventingCauses

        //<summary>アジャストメントを実施できない理由を列挙する</summary>
        private IEnumerable<string> GetAdjustmentPreventingCauses(bool isStart = true)
        {
            // Lazy iterator, so every enumeration runs all checks again, including the Axis2
            // parameter read. Start checks cover connection, AlarmState 0 or an Error polarity on
            // either axis, homing, table existence and, for repeated correction, a table match.
            // Both start and resume check SearchStep and WarmUpDelta against MaxDelta.
            var axis1 = GantryManager.Instance.Axis1;
            var axis2 = GantryManager.Instance.Axis2;
            if (isStart)
            {
                if (!axis1.IsConnected || !axis2.IsConnected)
                {
                    yield return Resources.MsgErrorOffline;
                }
                if (axis1.AlarmState == 0 || axis2.AlarmState == 0 || axis1.Polarity == PolarityTypes.Error || axis2.Polarity == PolarityTypes.Error)
                {
                    yield return Resources.MsgErrorOccured;
                }
                if (!axis1.IsAtHome || !axis2.IsAtHome)
                {
                    yield return Resources.MsgErrorHomingIncompleted;
                }
                if (!AdjustmentItems.Any())
                {
                    yield return Resources.MsgErrorTableNotCreated;
                }
                //反復補正の場合は軸2のガントリパラメータとテーブルの一致を確認する
                else if (IsRepeatedCorrection)
                {
                    // This read fills the param field that MeasurePostSearchOperation later uses
                    // for repeated correction.
                    GantryManager.Instance.Axis2.ReadGantryParameters(out param);
                    int paramStart = 0;
                    int tableStart = 0;
                    // For Negative polarity the stored start is mirrored back before comparing.
                    // Example: table start 0, step 1000, count 51, home offset 0 are written as
                    // StartPosition -50000, and -(-50000 + 1000 * 50) = 0 matches a tableStart of
                    // 50000 - 50000 - 0 = 0.
                    if (GantryManager.Instance.Axis2.Polarity == PolarityTypes.Negative)
                    {
                        paramStart = -(param.StartPosition + (param.Step * (param.Count - 1)));
                        tableStart = (GantryTableDialogEndPositionPulse - (GantryTableDialogStepValuePulse * (GantryTableDialogCountValue - 1))) -
                            ElectricGearUtility.ConvertToPulse(gantryWindowVm.HomeOffsetAxis2,
                            GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                    }
                    else
                    {
                        paramStart = param.StartPosition;
                        tableStart = GantryTableDialogStartPositionPulse -
                            ElectricGearUtility.ConvertToPulse(gantryWindowVm.HomeOffsetAxis2,
                            GantryManager.Instance.Axis2.GearRatioNumerator, GantryManager.Instance.Axis2.GearRatioDenominator);
                    }
                    if (paramStart != tableStart
                        || param.Count != GantryTableDialogCountValue || param.Step != GantryTableDialogStepValuePulse)
                    {
                        yield return Resources.MsgErrorRepeatedCorrection;
                    }
                }
            }
            if (SearchStep > MaxDelta)
            {
                yield return Resources.MsgErrorSearchStep;
            }
            if (WarmUpDelta > MaxDelta)
            {
                yield return Resources.MsgErrorWarmUpDelta;
            }
        }
        #endregion

        #region WriteToAxis2
        /// <summary>
        /// Builds the Axis2 parameters on a worker, writes them to RAM, and then saves them to
        /// EEPROM. AmpRAMSync records how far the write got: both steps give SyncRAM_SyncEEP and
        /// true, RAM only gives SyncRAM and false, and a RAM failure gives NotSync and false. The
        /// splash dialog is closed in finally, even if the worker throws.
        /// </summary>
        private async Task<bool> WriteToAxis2()
        {
            ShowSplashDialog(Resources.MsgWriteAmp);
            try
            {
                return await Task.Run(() =>
                {
                    //軸2用ガントリパラメータを生成
                    CreateGantryParametersOnAxis2();
                    if (GantryManager.Instance.Axis2.WriteGantryParametersToRAM(GantryManager.Instance.ParamsAxis2))
                    {
                        if (GantryManager.Instance.Axis2.WriteGantryParametersToEEPROM())
                        {
                            GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.SyncRAM_SyncEEP;
                            Dispatcher.Invoke(() =>
                            {
                                UpdateAtHomeAxis2Event(this, null);
                            });
                            return true;
                        }
                        GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.SyncRAM;
                        Dispatcher.Invoke(() =>
                        {
                            UpdateAtHomeAxis2Event(this, null);
                        });
                        return false;
                    }
                    GantryManager.Instance.AmpRAMSync = GantryManager.SyncState.NotSync;
                    return false;
                });
            }
            finally
            {
                CloseSplashDialog();
            }
        }
        #endregion

        #region MinTorqueScanPhase
        /// <summary>
        /// 最小トルク探索のデータ
        /// </summary>
        private class MinTorqueScanPhase
        {
            /// <summary>
            /// Initialize sets TorqueAverage to double.MinValue, which cannot meet the exact-zero
            /// end check before three samples exist. It sets MustWarmUp to true, so the first
            /// BreakIn at a point always warms up. AdjustmentCount -1 differs from every nowPoint,
            /// so MeasureBreakIn replaces the object unless a caller sets it.
            /// </summary>
            public MinTorqueScanPhase()
            {
                Initialize();
            }
            /// <summary>
            /// Number of search steps finished at this point; it also serves as the index of the
            /// next sample row.
            /// </summary>
            public int SearchCounter { get; set; }
            /// <summary>
            /// Signed sum of Y2 search steps, compared with the table step value to keep the search
            /// within one interval.
            /// </summary>
            public int Delta { get; set; }
            /// <summary>
            /// +1 or -1 from the first sample; later it can also be 0 when the three-sample average
            /// is exactly 0.
            /// </summary>
            public int Direction { get; set; }
            public double Torque1 { get; set; }
            public double Torque2 { get; set; }
            public double TorqueAverage { get; set; }
            public int PreviousDirection { get; set; }
            /// <summary>
            /// One entry per Search sample; the last three entries feed TorqueAverage.
            /// </summary>
            public List<double> TorqueDiffHistory { get; set; }
            public bool MustWarmUp { get; set; }
            public bool IsOverTorqueDiffLimit { get; set; }
            /// <summary>
            /// 0 or 1, copied into the next SearchItem to show whether warm-up ran before that
            /// sample.
            /// </summary>
            public int WarmUpDone { get; set; }
            /// <summary>
            /// Index of the point this data belongs to; MeasureBreakIn compares it with nowPoint.
            /// </summary>
            public int AdjustmentCount { get; set; }
            public void Initialize()
            {
                SearchCounter = 0;
                Delta = 0;
                Direction = 0;
                Torque1 = 0.0;
                Torque2 = 0.0;
                TorqueAverage = double.MinValue;
                PreviousDirection = 0;
                TorqueDiffHistory = new List<double>();
                MustWarmUp = true;
                IsOverTorqueDiffLimit = false;
                WarmUpDone = 0;
                AdjustmentCount = -1;
            }

            //補正に用いる探索結果のインデックスを取得する
            public int GetCorrectionIndex()
            {
                //探索回数を取得
                int searchCount = SearchCounter;
                //インデックスは探索回数-1とする
                int searchIndex = searchCount - 1;
                // The search can only end at SearchCounter 2 or later, because an exact-zero
                // average needs three samples and a direction change needs SearchCounter 3. The
                // returned index is therefore at least 1 when called after PostSearch.
                return searchIndex;
            }
        }
        #endregion
    }
}
