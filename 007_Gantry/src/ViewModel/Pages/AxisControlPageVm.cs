/*
 * Drives one gantry axis at a time. SelectedAxisIndex chooses Axis1 or Axis2, and through
 * UpdateAxisIndex it also selects that axis's communication, test run and object values. Servo on
 * and off, absolute move and stop run through commands that depend on IsServoOn, OnRunning, and
 * the axis connection and alarm state; each change to these re-raises all four can-execute checks.
 * The move runs on a worker thread and polls for completion, while the jog page sets the shared
 * OnRunning so other commands stay blocked during a jog. Dialogs and window-side updates go out
 * through events that the window handles.
 */
using Gantry.Model;
using Gantry.Properties;
using Minas6Tools.Common;
using Minas6Tools.Drivers;
using SolveRex;
using SolveRex.ViewModel;
using System;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;

namespace Gantry.ViewModel.Pages
{
    /// <summary>
    /// 軸制御画面のVM: servo on/off of the selected axis, and its jog and absolute positioning
    /// pages, which move that axis through its TestRun.
    /// </summary>
    public class AxisControlPageVm : PageVMBase
    {
        #region フィールド
        private int selectedAxisIndex;
        /// <summary>
        /// Shared with JogPageVm, which sets OnRunning while a jog runs, so servo off and moves
        /// stay blocked then.
        /// </summary>
        private bool onRunning = false;
        private bool isServoOn = false;
        private Device selectedDevice;
        private Device selectedDeviceY2;
        #endregion

        #region イベント
        public event EventHandler<ShowMessageArgs> ShowMessageDialogEvent;
        public event EventHandler<int> SetDeviceInfoEvent;
        public event EventHandler UpdateAxisControlStateEvent;
        public event EventHandler UpdateServoStateEvent;
        public event EventHandler GantryErrorCloseEvent;
        public event EventHandler UpdateAtHomeAxis1Event;
        public event EventHandler UpdateAtHomeAxis2Event;
        #endregion

        public AxisControlPageVm()
        {
            ServoOnCommand = new DelegateCommand(ServoOnCommandExec, CanServoOnCommandExec);
            ServoOffCommand = new DelegateCommand(ServoOffCommandExec, CanServoOffCommandExec);
            MoveCommand = new DelegateCommand(MoveCommandExec, CanMoveCommandExec);
            StopCommand = new DelegateCommand(StopCommandExec, () => OnRunning);
            ShowJogPageCommand = new DelegateCommand(() => ShowPage(JogPage));
            ShowAbsolutePositioningPageCommand = new DelegateCommand(() => ShowPage(AbsolutePositioningPage));

            // The sub-pages take this instance so they can read the selected axis; the jog page is
            // the page shown first.
            JogPage = new JogPageVm(this);
            AbsolutePositioningPage = new AbsolutePositioningPageVm(this);
            CurrentPageVm = JogPage;
        }

        #region プロパティ
        public DelegateCommand ServoOnCommand { get; private set; }
        public DelegateCommand ServoOffCommand { get; private set; }
        public DelegateCommand MoveCommand { get; private set; }
        public DelegateCommand StopCommand { get; private set; }
        public DelegateCommand ShowJogPageCommand { get; private set; }
        public DelegateCommand ShowAbsolutePositioningPageCommand { get; private set; }

        public JogPageVm JogPage { get; private set; }
        public AbsolutePositioningPageVm AbsolutePositioningPage { get; private set; }

        /// <summary>
        /// 表示中のサブページ（Jog / 絶対位置決め）
        /// </summary>
        public PageVMBase CurrentPageVm { get; private set; }

        /// <summary>
        /// 操作する軸: 0 is Axis1, 1 is Axis2. The window answers SetDeviceInfoEvent with the
        /// matching device.
        /// </summary>
        public int SelectedAxisIndex
        {
            get { return selectedAxisIndex; }
            set
            {
                // The event fires first so the window can set SelectedDevice before
                // ParameterChanged re-raises every binding here and on both sub-pages.
                selectedAxisIndex = value;
                SetDeviceInfoEvent?.Invoke(this, value);
                OnPropertyChanged(() => SelectedAxisIndex);
                ParameterChanged();
            }
        }

        /// <summary>
        /// Index into each object's Values for the selected axis.
        /// </summary>
        public int UpdateAxisIndex
        {
            // Any value other than 1 maps to Axis1, e.g. -1 or 2 both give 0.
            get { return selectedAxisIndex == 1 ? 1 : 0; }
        }

        public Device SelectedDevice
        {
            get { return selectedDevice; }
            set { selectedDevice = value; OnPropertyChanged(() => SelectedDevice); }
        }

        public Device SelectedDeviceY2
        {
            get { return selectedDeviceY2; }
            set { selectedDeviceY2 = value; OnPropertyChanged(() => SelectedDeviceY2); }
        }

        /// <summary>
        /// 選択軸の通信
        /// </summary>
        public IComm Device
        {
            // Follows UpdateAxisIndex, so it changes with SelectedAxisIndex, while DeviceY2 always
            // stays Axis2.
            get { return UpdateAxisIndex == 1 ? GantryManager.Instance.Axis2 : GantryManager.Instance.Axis1; }
        }

        /// <summary>
        /// 軸2の通信
        /// </summary>
        public IComm DeviceY2
        {
            get { return GantryManager.Instance.Axis2; }
        }

        /// <summary>
        /// 選択軸のテスト運転
        /// </summary>
        public ITestRun TestRun
        {
            get { return UpdateAxisIndex == 1 ? GantryManager.Instance.TestRun2 : GantryManager.Instance.TestRun1; }
        }

        /// <summary>
        /// 選択軸の指令位置
        /// </summary>
        public int? Position
        {
            // Reads null while there is no test run.
            get { return TestRun?.Position; }
        }

        public bool IsServoOn
        {
            get { return isServoOn; }
            private set
            {
                // Each change re-evaluates the four commands, e.g. servo on disables ServoOn and
                // enables ServoOff, and also enables Move on an operable axis that is not running.
                isServoOn = value;
                OnPropertyChanged(() => IsServoOn);
                RaiseCommands();
                UpdateServoStateEvent?.Invoke(this, null);
            }
        }

        /// <summary>
        /// 運転中かどうか
        /// </summary>
        public bool OnRunning
        {
            get { return onRunning; }
            set
            {
                // While true, Move and ServoOff are disabled and Stop is enabled.
                onRunning = value;
                OnPropertyChanged(() => OnRunning);
                RaiseCommands();
                UpdateAxisControlStateEvent?.Invoke(this, null);
            }
        }
        #endregion

        #region メソッド
        /// <summary>
        /// パラメータ切り替えイベント
        /// </summary>
        public override void ParameterChanged()
        {
            RaiseAllPropertyChanged();
            JogPage.ParameterChanged();
            AbsolutePositioningPage.ParameterChanged();
        }

        /// <summary>
        /// Called by the window's connection watcher: re-raises the devices so that controls
        /// bound to their state re-evaluate whether they are enabled.
        /// </summary>
        public void RefreshControlAvailability()
        {
            OnPropertyChanged(() => Device);
            OnPropertyChanged(() => DeviceY2);
            OnPropertyChanged(() => Position);
            AbsolutePositioningPage.RefreshControlAvailability();
            // CanExecuteChanged has to reach command sources on the UI thread. When there is no
            // application dispatcher or the call is already on it, the call is direct; otherwise
            // Invoke blocks until it has run there.
            if (Application.Current?.Dispatcher == null || Application.Current.Dispatcher.CheckAccess())
                RaiseCommands();
            else
                Application.Current.Dispatcher.Invoke(new Action(RaiseCommands));
        }

        private void RaiseCommands()
        {
            ServoOnCommand.RaiseCanExecuteChanged();
            ServoOffCommand.RaiseCanExecuteChanged();
            MoveCommand.RaiseCanExecuteChanged();
            StopCommand.RaiseCanExecuteChanged();
        }

        private void ShowPage(PageVMBase page)
        {
            CurrentPageVm = page;
            OnPropertyChanged(() => CurrentPageVm);
        }

        private MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type = MessageDialog.MessageTypes.OkOnly)
        {
            // The handler fills Result; with no handler attached, the default
            // MessageBoxResult.None is returned.
            var args = new ShowMessageArgs() { Message = message, Type = type };
            ShowMessageDialogEvent?.Invoke(this, args);
            return args.Result;
        }

        /// <summary>
        /// 選択軸との通信失敗を表示する
        /// </summary>
        private void ShowCommError()
        {
            ShowMessageDialog(string.Format(Resources.MsgErrorCommAmpTryAgain, UpdateAxisIndex == 1 ? Resources.Axis2 : Resources.Axis1));
        }

        /// <summary>
        /// 選択軸が運転可能か: connected, in test-run mode and free of alarm.
        /// </summary>
        private bool IsOperable()
        {
            // Only connection and alarm state are checked here; run mode is checked when servo on
            // executes.
            return Device.IsConnected && Device.AlarmState != AlarmStateTypes.Alarm;
        }

        private bool CanServoOnCommandExec()
        {
            return IsOperable() && !IsServoOn;
        }

        private void ServoOnCommandExec()
        {
            // Outside run mode, the servo is not switched on and GantryErrorCloseEvent is raised
            // instead.
            if (!Device.IsRunMode)
            {
                GantryErrorCloseEvent?.Invoke(this, null);
                return;
            }
            // A failed ServoOn leaves IsServoOn false, so the commands keep their current state.
            if (!TestRun.ServoOn())
            {
                ShowCommError();
                return;
            }
            IsServoOn = true;
        }

        private bool CanServoOffCommandExec()
        {
            return IsServoOn && !OnRunning;
        }

        private void ServoOffCommandExec()
        {
            TestRun.ServoOff();
            IsServoOn = false;
        }

        private bool CanMoveCommandExec()
        {
            return IsOperable() && IsServoOn && !OnRunning;
        }

        /// <summary>
        /// 絶対位置決め: moves the selected axis to the absolute position of the positioning page.
        /// </summary>
        private async void MoveCommandExec()
        {
            // The page and test run are captured before the await, so an axis change during the
            // move does not redirect the worker thread.
            var page = AbsolutePositioningPage;
            var testRun = TestRun;
            OnRunning = true;
            bool ok = await Task.Run(() =>
            {
                // The long page values are cast to uint for the drive; each step ends the chain
                // with false as soon as it fails.
                if (!testRun.SetMoveParams((uint)page.SpeedValue, (uint)page.AccelerationValue, (uint)page.DecelerationValue, PositioningOption.Absolute))
                    return false;
                if (!testRun.Move(page.AbsolutePositionValue))
                    return false;
                return WaitMoveDone(testRun);
            });
            // The continuation runs back on the calling context, so OnRunning and the events are
            // raised there; position and both home states are refreshed whether or not the move
            // succeeded.
            OnRunning = false;
            OnPropertyChanged(() => Position);
            UpdateAtHomeAxis1Event?.Invoke(this, null);
            UpdateAtHomeAxis2Event?.Invoke(this, null);
            if (!ok)
            {
                ShowCommError();
            }
        }

        private void StopCommandExec()
        {
            // This only sends the stop; OnRunning is cleared by the move or jog that is waiting
            // for completion.
            TestRun.MoveStop();
        }

        /// <summary>
        /// 移動完了待ち: false when the link or run mode is lost before the move ends.
        /// </summary>
        internal bool WaitMoveDone(ITestRun testRun)
        {
            // Blocks the calling thread, polling every 10 ms; it is called here and by the jog
            // page from worker threads, not from the UI thread.
            while (!testRun.MoveDone())
            {
                if (!Device.IsConnected || !Device.IsRunMode)
                    return false;
                Thread.Sleep(10);
            }
            return true;
        }
        #endregion
    }
}
