/*
 * Drives the step that follows auto-tuning: it hands the chosen servo amp to a wave graph, a
 * frequency graph, a monitor and several parameter sub-pages, and swaps which sub-page is shown.
 * While the page is shown, a once-a-second polling handler asks the amp for a tuning result under
 * a lock. It copies the estimates into the sub-pages on the UI thread and adds one row per new
 * trial count until the requested count is reached. The run is toggled by writing mode, count and
 * span to the amp under the same lock. Shown must run first, since it picks the amp and subscribes
 * the handler. Closing can refuse to leave, or confirm, write parameters and unsubscribe.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.A7StandardTuning;
using static SampleProject.Model.A7StandardTuning.A7TuningResult;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.A7PostAutoTuning;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.WaveGraphic;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace SampleProject.ViewModel.A7PostAutoTuning
{
    public class A7PostAutoTuningPageVm : PageVmBase, IDeviceConnectionChanged, IParameterChanged
    {
        /// <summary>
        /// Serialises amp access between the polling handler's AutoTuning call and the commands
        /// that rewrite the measurement mode, count and time.
        /// </summary>
        private object lockObj = new object();
        /// <summary>
        /// Number of trials to collect; polling stops the run once a row's trial count reaches it,
        /// and a value of 0 stops it at the next successful poll. Shown resets it to 255.
        /// </summary>
        public int AutoTuningCount { get; set; } = 255;
        /// <summary>
        /// Passed to the amp as AutoTuningMeasurementTime when a run starts; Shown resets it to
        /// 1000.
        /// </summary>
        public int AutoTuningSpan { get; set; } = 1000;
        /// <summary>
        /// Holds one row per distinct nonzero trial count from polling; cleared each time a run is
        /// started.
        /// </summary>
        public ObservableCollection<TuningResultMonitors> AutoTuningMonitorDataRows { get; private set; } = new ObservableCollection<TuningResultMonitors>();
        #region Constructor
        public A7PostAutoTuningPageVm()
        {
            this.LoggingTabClickCommand = new DelegateCommand(this.ExecuteLoggingTabClickCommand);
            // The command parameter must unbox to PostAutoTuningMonitorTypes, otherwise the cast
            // throws.
            this.MonitorTabClickCommand = new DelegateCommand((sender) => { this.CurrentMonitorTabType = (PostAutoTuningMonitorTypes)sender; });
            this.FinishCommand = new DelegateCommand(this.ExecuteFinishCommand);
            this.AutoTuningCommand = new DelegateCommand(this.ExecuteAutoTuningCommand);

            // The basic page's buttons only change SelectedCategory, so they switch the frame
            // through that setter's close-then-show sequence.
            this.basicPageVm = new BasicPageVm()
            {
                ParentPageVm = this,
                OscillationCommand = new DelegateCommand(this.ExecuteOscillationCommand),
                VibrationCommand = new DelegateCommand(this.ExecuteVibrationCommand),
                LoadAdvancedSettingCommand = new DelegateCommand(this.ExecuteLoadAdvancedSettingCommand),
            };
            // No notch filter page is built here; it stays null until the NotchFilter category is
            // first chosen, which polling checks before writing to it.
            this.dampingFilterPageVm = new DampingFilterPageVm(this);
            this.loadFluctuationSuppressionPageVm = new LoadFluctuationSuppressionPageVm()
            {
                ParentPageVm = this,
                StandardCommand = new DelegateCommand(this.ExecuteStandardCommand),
            };

            this.advancedPageVm = new AdvancedPageVm(this);
            this.gainTuningA7PageVm = new GainTuningA7PageVm(this);

            // Assigned directly rather than through SelectedCategory, so no Closing or Shown is
            // called on it here.
            this.CurrentCategoryFrameVm = basicPageVm;

            // ViewModelをインスタンス化
            this.WaveGraphVm = new WaveGraphVm(WaveGraphCoreVm.WaveGraphMode.General);
            this.FrequencyGraph = new FrequencyCharacteristicGraphVm(true, false);
            this.MonitorVm = new MonitorVm();

            // Children are shown once on construction and again each time the page's own Shown
            // runs.
            this.WaveGraphVm.Shown();
            this.FrequencyGraph.Shown();
            this.MonitorVm.Shown();
        }
        #endregion

        #region Properties
        #region Command
        public DelegateCommand FinishCommand { get; private set; }
        public DelegateCommand AutoTuningCommand { get; private set; }
        public DelegateCommand LoggingTabClickCommand { get; private set; }
        public DelegateCommand MonitorTabClickCommand { get; private set; }
        #endregion

        /// <summary>
        /// Invoked by the finish command with A7TuningSelector when the amp is not an A6.
        /// </summary>
        public Action<SubFunctionTypes> ChangePageAction { get; set; }

        /// <summary>
        /// Invoked by the finish command when the amp is an A6.
        /// </summary>
        public Action PageBackAction { get; set; }

        private ServoAmp selectedAmp;
        /// <summary>
        /// Setting the amp fans it out to the basic page, wave graph, frequency graph and monitor
        /// before raising notifications and rerunning the connection handling.
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
            set
            {
                this.selectedAmp = value;
                basicPageVm.SelectedAmp = value;
                this.WaveGraphVm.SelectedSettingAmp = value;
                this.FrequencyGraph.SelectedAmp = value;
                this.MonitorVm.SelectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
                this.OnPropertyChanged(() => this.IsOnline);
                this.DeviceConnectionChanged(new List<ServoAmp>() { this.SelectedAmp }); // Enable制御を呼び出すため
            }
        }
        PostAutoTuningParameterTypes selectedCategory;
        public PostAutoTuningParameterTypes SelectedCategory
        {
            get { return this.selectedCategory; }
            set
            {
                // Re-selecting the current category does nothing, so its page is neither closed
                // nor re-shown.
                if (this.selectedCategory == value) return;
                this.selectedCategory = value;
                // 選択項目変更による値の変化を通知
                this.OnPropertyChanged(() => this.SelectedCategory);

                // A value outside the enum clears the frame and returns before the previous page
                // is closed or a new one shown.
                if (!Enum.IsDefined(typeof(PostAutoTuningParameterTypes), this.selectedCategory))
                {
                    this.CurrentCategoryFrameVm = null;
                    this.OnPropertyChanged(() => this.CurrentCategoryFrameVm);
                    return;
                }

                // NOTE: 以前のページModelをCloseParameterする
                this.CurrentCategoryFrameVm?.Closing(CloseReason.Succession);

                // A defined value with no case keeps the old page, which was just closed and is
                // then shown again.
                switch (this.selectedCategory)
                {
                    case PostAutoTuningParameterTypes.Standard:
                        this.CurrentCategoryFrameVm = this.basicPageVm;
                        break;
                    case PostAutoTuningParameterTypes.LoadCharacteristics:
                        this.CurrentCategoryFrameVm = this.loadFluctuationSuppressionPageVm;
                        break;
                    case PostAutoTuningParameterTypes.NotchFilter:
                        // A new notch page is created on each selection, so polling writes the
                        // resonance frequency to the latest instance.
                        this.notchFilterPageVm = new NotchFilterPageVm(this);
                        this.CurrentCategoryFrameVm = this.notchFilterPageVm;
                        break;
                    case PostAutoTuningParameterTypes.Vibration:
                        this.CurrentCategoryFrameVm = this.dampingFilterPageVm;
                        break;
                    case PostAutoTuningParameterTypes.Application:
                        this.CurrentCategoryFrameVm = this.advancedPageVm;
                        break;
                    case PostAutoTuningParameterTypes.ManualTuning:
                        this.CurrentCategoryFrameVm = this.gainTuningA7PageVm;
                        break;
                }

                // NOTE: 新規ページのInitializeを呼ぶ
                this.CurrentCategoryFrameVm?.Shown();
                this.OnPropertyChanged(() => this.CurrentCategoryFrameVm);
            }
        }
        /// <summary>
        /// Has no notification of its own; SelectedCategory raises it after switching.
        /// </summary>
        public PageVmBase CurrentCategoryFrameVm { get; set; }

        public bool IsOnline
        {
            // True only when an amp is selected, online and not flagged IsUsbBP; with no amp it is
            // false.
            get { return this.SelectedAmp?.IsOnline == true && this.SelectedAmp?.IsUsbBP != true; }
        }

        private PostAutoTuningLoggingTypes currentLoggingTabType;
        public PostAutoTuningLoggingTypes CurrentLoggingTabType
        {
            get { return this.currentLoggingTabType; }
            set
            {
                this.currentLoggingTabType = value;
                this.OnPropertyChanged(() => this.CurrentLoggingTabType);
                // The wave graph is displayed only on the Measurement tab, and the basic page is
                // kept on the same tab value.
                this.WaveGraphVm.IsDisplayed = value == PostAutoTuningLoggingTypes.Measurement;
                this.FrequencyGraph.UpdateProperty();
                this.basicPageVm.CurrentLoggingTabType = this.currentLoggingTabType;
            }
        }

        private PostAutoTuningMonitorTypes currentMonitorTabType;
        public PostAutoTuningMonitorTypes CurrentMonitorTabType
        {
            get { return this.currentMonitorTabType; }
            set
            {
                this.currentMonitorTabType = value;
                this.OnPropertyChanged(() => this.CurrentMonitorTabType);
            }
        }

        /// <summary>
        /// False while either the wave graph or the frequency graph is measuring.
        /// </summary>
        public bool CanExecuteFinishCommand
        {
            get
            {
                return !this.WaveGraphVm.IsMeasuring && !this.FrequencyGraph.IsFrequencyMeasuring;
            }
        }

        public WaveGraphVm WaveGraphVm { get; set; }

        public FrequencyCharacteristicGraphVm FrequencyGraph { get; set; }

        public MonitorVm MonitorVm { get; set; }

        private BasicPageVm basicPageVm;
        private NotchFilterPageVm notchFilterPageVm;
        private DampingFilterPageVm dampingFilterPageVm;
        private LoadFluctuationSuppressionPageVm loadFluctuationSuppressionPageVm;
        private AdvancedPageVm advancedPageVm;
        private GainTuningA7PageVm gainTuningA7PageVm;

        /// <summary>
        /// Flipped by the auto-tuning command, cleared by StopAutoTuning and by Shown.
        /// </summary>
        public bool IsAutoTuningRunning { get; private set; }

        /// <summary>
        /// Converted to a measurement mode as index plus one when a run starts, e.g. index 0 gives
        /// mode value 1.
        /// </summary>
        public int AutoTuningModeIndex { get; set; }
        #region LabelProperty
        public string TorqueInstructionMax
        {
            // These labels read SelectedAmp directly; linear motors get the thrust wording instead
            // of torque.
            get { return this.SelectedAmp.IsLinearMotor ? Resources.ThrustInstructionMax : Resources.TorqueInstructionMax; }
        }
        public string TorqueInstructionMin
        {
            get { return this.SelectedAmp.IsLinearMotor ? Resources.ThrustInstructionMin : Resources.TorqueInstructionMin; }
        }
        public string InstructedSpeedMax
        {
            get { return string.Format(Resources.InstructedSpeedMax, this.SelectedAmp.StrVelocityUnit); }
        }
        public string InstructedSpeedMin
        {
            get { return string.Format(Resources.InstructedSpeedMin, this.SelectedAmp.StrVelocityUnit); }
        }
        public string MotorSpeedMax
        {
            get { return string.Format(Resources.MotorSpeedMax, this.SelectedAmp.StrVelocityUnit); }
        }
        public string MotorSpeedMin
        {
            get { return string.Format(Resources.MotorSpeedMin, this.SelectedAmp.StrVelocityUnit); }
        }
        #endregion
        #endregion

        #region Override Methods

        /// <summary>
        /// Takes the first selected device from the manager's edit list as the amp, re-shows the
        /// children, resets count and span, puts the amp in STOP with those defaults, and then
        /// subscribes the polling handler.
        /// </summary>
        public override void Shown()
        {
            //ページ生成時に終了モードで初期化
            this.isFinishMode = false;
            //全軸共通で参照するが軸情報を保有する。
            this.SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();

            this.WaveGraphVm.Shown();
            this.FrequencyGraph.Shown();
            this.MonitorVm.Shown();
            this.CurrentCategoryFrameVm?.Shown();
            this.IsAutoTuningRunning = false;

            this.AutoTuningCount = 255;
            this.AutoTuningSpan = 1000;
            this.OnPropertyChanged(() => this.AutoTuningCount);
            this.OnPropertyChanged(() => this.AutoTuningSpan);

            this.SelectedAmp.AutoTuningMeasurementMode = Drivers.WELVAREX7.Enums.AutoTuningMeasurementMode.STOP;
            this.SelectedAmp.AutoTuningMeasurementNum = this.AutoTuningCount;
            this.SelectedAmp.AutoTuningMeasurementTime = this.AutoTuningSpan;


            // Removing before adding keeps a single subscription even when Shown runs more than
            // once.
            PollingManager.Instance.Event_Every1sec -= this.AutoTuningPollingEvent;
            PollingManager.Instance.Event_Every1sec += this.AutoTuningPollingEvent;
        }

        /// <summary>
        /// Set by the finish command so that a following Closing with ReverseSuccessin passes the
        /// first check; Shown and Closing clear it.
        /// </summary>
        private bool isFinishMode = false;
        /// <summary>
        /// ページを抜けるときの処理
        /// </summary>
        /// <param name="closeReason"></param>
        /// <returns>
        /// true:続行
        /// false:終了
        /// </returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // モード変更確定時の終了以外(ホーム中断、デバイス切替時の終了)は確認ダイアログ表示後に
            // 条件を満たす場合に続行
            if (closeReason == CloseReason.DeviceChanged ||
                (!isFinishMode && closeReason == CloseReason.ReverseSuccessin))
            {
                // DeviceChanged is always refused here, and ReverseSuccessin is refused unless the
                // finish command set the flag; returning true keeps the page.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeWhileA7PostAutoTuning);
                return true;
            }
            // The flag is consumed, so a later back navigation needs another finish.
            isFinishMode = false;

            // A running wave measurement blocks only ReverseSuccessin.
            if (this.WaveGraphVm.IsMeasuring && closeReason == CloseReason.ReverseSuccessin)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnMeasuring);
                return true;
            }

            // A running frequency measurement blocks every reason except application exit.
            if (this.FrequencyGraph.IsFrequencyMeasuring && closeReason != CloseReason.ExitAppcaition)
            {
                string errorMessage = closeReason == CloseReason.DeviceChanged ? Resources.MsgErrorCanNotChangeDeviceMeasuring : Resources.MsgErrDisableModeChangeOnMeasuring;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, errorMessage);
                return true;
            }

            // With the frequency tab active and FFT servo on, leaving is blocked for every reason
            // except application exit.
            if (this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.FrequencyCharacteristic &&
                this.FrequencyGraph.IsFFTServoOn && closeReason != CloseReason.ExitAppcaition)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnServoOn);
                return true;
            }

            // Cancelling the teardown dialog, or a failed RAM write, keeps the page.
            if (!this.ConfirmClose())
            {
                return true;
            }

            // Children are closed and polling is detached only after every check and the
            // confirmation pass; the monitor and category page always get Succession whatever the
            // reason.
            this.WaveGraphVm.Closing(closeReason);
            this.FrequencyGraph.Closing(closeReason);
            this.MonitorVm.Closing(CloseReason.Succession);
            this.CurrentCategoryFrameVm?.Closing(CloseReason.Succession);

            PollingManager.Instance.Event_Every1sec -= this.AutoTuningPollingEvent;
            return false;
        }
        #endregion

        #region IDeviceConnectionChanged
        /// <summary>
        /// Lists that do not contain the selected amp are ignored. If the amp is servo-on but now
        /// offline, the frequency measurement flag is dropped and, when the servo was not turned on
        /// automatically, the manual-measurement flag is cleared or, if it was not set, an error is
        /// shown. The change is then forwarded to the children and to the current page if it
        /// implements the interface.
        /// </summary>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            if (devs.Contains(this.SelectedAmp))
            {
                if (this.SelectedAmp.IsServoOn && !this.SelectedAmp.IsOnline)
                {
                    this.FrequencyGraph.IsFrequencyMeasuring = false;
                    // The else below belongs to the inner if; the whole pair runs only when the
                    // servo was not turned on automatically.
                    if (!this.FrequencyGraph.IsAutoServoOn)
                        if (this.FrequencyGraph.IsMeasuringAtManualServoOn)
                        {
                            this.FrequencyGraph.IsMeasuringAtManualServoOn = false;
                        }
                        else
                        {
                            // The dialog is raised through the dispatcher so it runs on the UI
                            // thread.
                            Application.Current.Dispatcher.Invoke(() => MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgDisconnectedServoOff2));
                        }
                }
                this.basicPageVm.DeviceConnectionChanged(devs);
                this.WaveGraphVm.DeviceConnectionChanged(devs);
                this.FrequencyGraph.DeviceConnectionChanged(devs);
                (this.CurrentCategoryFrameVm as IDeviceConnectionChanged)?.DeviceConnectionChanged(devs);
                // Losing the connection ends any auto-tuning run by writing STOP and clearing the
                // running flag.
                if (!this.SelectedAmp.IsOnline)
                    this.StopAutoTuning();

                this.UpdateIsEnableProperties();
            }
        }
        #endregion IDeviceConnectionChanged

        #region IParameterChanged
        public void ParameterValueChanged()
        {
            // The null-conditional call skips the update if the frequency graph is not set.
            this.FrequencyGraph?.UpdateChoicesOnParameters();
        }
        #endregion IParameterChanged

        #region Public Function
        /// <summary>
        /// Added devices are passed only to the wave graph and the monitor.
        /// </summary>
        public void UpdateOnAddDevice(List<ServoAmp> dmDevList)
        {
            // DMCの更新は波形機能及びモニタ内でのみ行うため残りの機能は実装しない。
            this.WaveGraphVm.UpdateOnAddDevice(dmDevList);
            this.MonitorVm.UpdateOnAddDevice(dmDevList);
        }

        public void UpdateOnDeleteDevice(ServoAmp deleteDevice, bool isNeedRenumberAxis)
        {
            // DMCの更新は波形機能及びモニタ内でのみ行うため残りの機能は実装しない。
            this.WaveGraphVm.UpdateOnDeleteDevice(deleteDevice, isNeedRenumberAxis);
            this.FrequencyGraph.UpdateOnDeleteDevice(deleteDevice, isNeedRenumberAxis);
            // The monitor's amp is cleared only when it is the deleted device.
            if (this.MonitorVm.SelectedAmp == deleteDevice) this.MonitorVm.SelectedAmp = null;
        }
        #endregion

        #region Private Function
        /// <summary>
        /// デバイス接続時の有効化制御
        /// </summary>
        private void UpdateIsEnableProperties()
        {
            // Enable state in the view is driven by IsOnline alone, so only that is raised.
            this.OnPropertyChanged(() => this.IsOnline);
        }
        #endregion

        #region Command
        /// <summary>
        /// The flag is set before navigating so the resulting close is not refused for
        /// ReverseSuccessin.
        /// </summary>
        private void ExecuteFinishCommand()
        {
            this.isFinishMode = true;
            //A6だった場合、該当ページ迄戻す。
            if (SelectedAmp.IsA6)
            {
                this.PageBackAction?.Invoke();
                return;
            }
            // A7だった場合、微調整種類選択画面遷移
            else
            {
                this.ChangePageAction?.Invoke(SubFunctionTypes.A7TuningSelector);
            }
        }

        /// <summary>
        /// Clicking the active tab reassigns the same value, rerunning the setter's updates, and
        /// returns without closing any dialogs. Switching to Measurement is refused while FFT servo
        /// is on. Otherwise the compare and stabilisation dialogs are closed before the tab
        /// changes.
        /// </summary>
        private void ExecuteLoggingTabClickCommand(object sender)
        {
            switch ((PostAutoTuningLoggingTypes)sender)
            {
                case PostAutoTuningLoggingTypes.Measurement: //波形グラフモード切替
                    if (this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.Measurement)
                    {
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        return;
                    }
                    //サーボオン中はフレーム遷移を抑制
                    if (this.FrequencyGraph.IsFFTServoOn)
                    {
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnServoOn);
                        return;
                    }
                    break;
                case PostAutoTuningLoggingTypes.FrequencyCharacteristic:
                    if (this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.FrequencyCharacteristic)
                    {
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        return;
                    }
                    break;
            }

            // Open comparison and stabilisation dialogs are closed before the new tab takes
            // effect.
            this.FrequencyGraph.CloseParameterCompareDialog();
            this.WaveGraphVm.CloseSettingStabilizationTimeDialog();
            this.WaveGraphVm.CloseParameterCompareDialog();
            this.CurrentLoggingTabType = (PostAutoTuningLoggingTypes)sender;
            this.OnPropertyChanged(() => this.CurrentLoggingTabType);
        }

        private void ExecuteStandardCommand()
        {
            this.SelectedCategory = PostAutoTuningParameterTypes.Standard;
        }
        /// <summary>
        /// The oscillation button opens the notch filter category, the vibration button the damping
        /// filter one.
        /// </summary>
        private void ExecuteOscillationCommand()
        {
            this.SelectedCategory = PostAutoTuningParameterTypes.NotchFilter;
        }
        private void ExecuteVibrationCommand()
        {
            this.SelectedCategory = PostAutoTuningParameterTypes.Vibration;
        }
        private void ExecuteLoadAdvancedSettingCommand()
        {
            this.SelectedCategory = PostAutoTuningParameterTypes.LoadCharacteristics;
        }


        /// <summary>
        /// 微調整用のポーリング
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void AutoTuningPollingEvent(object sender, EventArgs e)
        {
            // With no amp the tick is logged and skipped; an offline amp is skipped silently.
            if (this.SelectedAmp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "対象アンプがNULL");
                return;
            }
            if (!this.SelectedAmp.IsOnline)
            {
                return;
            }

            bool result = false;
            TuningResultMonitors monitor;

            // Holding the lock keeps a command from changing mode, count or time during the
            // AutoTuning call.
            lock (this.lockObj)
            {
                result = this.SelectedAmp.AutoTuning(out monitor);
            }
            //自動調整コマンド発行時にwarning発生したら
            //更新を停止する
            if (!result)
            {
                P7Log.Print(P7LogTypes.Abnormal, "微調整ポーリングで標準調整コマンド失敗");
                return;
            }
            // A count of 0 stops the run before any row is recorded.
            if(this.AutoTuningCount == 0)
            {
                this.StopAutoTuning();
                return;
            }

            // Dispatcher.Invoke runs the updates on the UI thread and blocks this handler until
            // they finish.
            Application.Current.Dispatcher.Invoke(() =>
            {
                //今から更新する値が一つ前に更新した値と同じだったら
                //リストに登録しない
                this.loadFluctuationSuppressionPageVm.EstimateInertiaRatio = monitor.InertiaRatio;
                this.loadFluctuationSuppressionPageVm.EstimateTorqueCommandAddValue = monitor.DisplayUnbalancedLoad;
                this.loadFluctuationSuppressionPageVm.EstimatePlusTorqueCompensation = monitor.DisplayDynamicFrictionTorque;
                // The minus compensation is the negated dynamic friction torque, e.g. 3.5 gives
                // -3.5.
                this.loadFluctuationSuppressionPageVm.EstimateMinusTorqueCompensation = -monitor.DisplayDynamicFrictionTorque;
                this.loadFluctuationSuppressionPageVm.EstimateViscousFriction = monitor.DisplayViscousFrictionTorque;
                if (this.notchFilterPageVm != null)
                {
                    this.notchFilterPageVm.Frequency = monitor.ResonanceFrequency;
                }
                // The estimates above are copied on every successful poll, even when no row is
                // added.
                this.dampingFilterPageVm.Frequency = monitor.VibrationFrequency;

                // An empty list gives 0. If the last row has trial 4 and the monitor reports 4,
                // nothing is added; a report of 5 is added, and with a count of 5 that reaches the
                // target and stops the run.
                int pastTrialCount = this.AutoTuningMonitorDataRows.LastOrDefault()?.TrialCount ?? 0;
                if (monitor.TrialCount != 0 && pastTrialCount != monitor.TrialCount)
                {
                    this.AutoTuningMonitorDataRows.Add(monitor);
                    if (monitor.TrialCount >= this.AutoTuningCount)
                    {
                        this.StopAutoTuning();
                    }
                }
            });
        }
        /// <summary>
        /// Toggles the running flag. On start it writes mode (index plus one), count and span to
        /// the amp under the lock and then clears old rows; on stop it writes STOP.
        /// </summary>
        private void ExecuteAutoTuningCommand()
        {
            this.IsAutoTuningRunning = !this.IsAutoTuningRunning;
            this.OnPropertyChanged(() => this.IsAutoTuningRunning);
            if (this.IsAutoTuningRunning == true)
            {
                //実行中に変化したらdisposeではまる
                var mode = (Drivers.WELVAREX7.Enums.AutoTuningMeasurementMode)(this.AutoTuningModeIndex + 1);
                lock (this.lockObj)
                {
                    this.SelectedAmp.AutoTuningMeasurementMode = mode;
                    this.SelectedAmp.AutoTuningMeasurementNum = this.AutoTuningCount;
                    this.SelectedAmp.AutoTuningMeasurementTime = this.AutoTuningSpan;
                }
                this.AutoTuningMonitorDataRows.Clear();
            }
            else
            {
                lock (this.lockObj)
                {
                    this.SelectedAmp.AutoTuningMeasurementMode = Drivers.WELVAREX7.Enums.AutoTuningMeasurementMode.STOP;
                }
            }

        }

        /// <summary>
        /// Shared by polling and connection handling: writes STOP under the lock, then clears the
        /// running flag and notifies.
        /// </summary>
        private void StopAutoTuning()
        {
            lock (this.lockObj)
            {
                this.SelectedAmp.AutoTuningMeasurementMode = Drivers.WELVAREX7.Enums.AutoTuningMeasurementMode.STOP;
            }
            this.IsAutoTuningRunning = false;
            this.OnPropertyChanged(() => this.IsAutoTuningRunning);
        }

        /// <summary>
        /// ページを閉じるときの確認フロー
        /// </summary>
        /// <returns></returns>
        private bool ConfirmClose()
        {
            // Shows the teardown dialog; cancel returns false.
            A7PostAutoTuningTearDownDialogVm vm = new A7PostAutoTuningTearDownDialogVm(this.SelectedAmp.IsLinearMotor);
            this.ShowDialogWindow(vm);

            // The dialog starts ResultValue as false, so this cast is valid whether or not OK was
            // pressed.
            if (!(bool)vm.ResultValue)
            {
                return false;
            }

            bool result = true;
            if (!vm.IsHoldInertiaMode)
            {
                // Unless the inertia setting is held, this RAM write runs; its result gates the
                // next write.
                result = this.SelectedAmp.WriteParameterToRAM(0, 2, 0);
            }
            // The notch write runs only when not held and the previous write, if any, succeeded.
            if (!vm.IsHoldNotchMode & result)
            {
                result = this.SelectedAmp.WriteParameterToRAM(2, 0, 0);
            }
            // The main window owns the dialogs that follow.
            Window d = Application.Current.MainWindow;
            if (!result)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrorWriteRam, d);
                return false;
            }

            // Answering No skips the EEPROM write but still lets the page close.
            var answer = (MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgComfirmWriteEeprom, d));
            if (answer == MessageBoxResult.Yes)
            {
                // Maker mode writes the full parameter scope, otherwise only the user scope.
                var ewvm = new ParameterSettings.WriteEepromDialogVm(this.SelectedAmp, WelvarexManager.Instance.IsMakerMode ? ParameterSettings.ParameterWriteDialogVm.ParameterScope.All : ParameterSettings.ParameterWriteDialogVm.ParameterScope.User);
                var mainWindowVm = d.DataContext as WindowVmBase;
                mainWindowVm?.ShowDialogWindow(ewvm);
            }
            return true;
        }
        #endregion
    }
}
