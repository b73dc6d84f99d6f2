/*
 * Manages a load fluctuation suppression screen. It holds three sub-page view models (load
 * characteristics, notch filter and damping filter) and makes one of them current according to
 * SelectedCategory; a waveform graph, a frequency characteristic graph and a monitor are shared
 * across all three. Setting SelectedAmp passes the amplifier to the basic page, the graphs and the
 * monitor, then runs the connection-change handling for it. Shown picks the selected edit device
 * and subscribes a once-per-second handler that calls AutoTuning under a lock and copies the
 * resonance and vibration frequencies into the notch and damping pages on the UI thread. Closing
 * can refuse while a measurement or servo-on is in progress; otherwise it closes the children and
 * unsubscribes the handler.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.A7StandardTuning;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.ViewModel.A7PostAutoTuning;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.WaveGraphic;
using SampleProject.Types.Enums;

namespace SampleProject.ViewModel.LoadFluctuationSuppression
{
    /// <summary>
    /// 負荷変動抑制のベースページ
    /// </summary>
    public class LoadFluctuationSuppressionBasePageVm : PageVmBase, IDeviceConnectionChanged
    {
        #region Define
        /// <summary>
        /// LoadCharacteristics is 0, so the default value of selectedCategory already matches the
        /// basic page that the constructor makes current. Selecting it first is therefore a no-op
        /// because of the equality guard in the setter.
        /// </summary>
        public enum LoadFluctuationSuppressionParameterTypes
        {
            LoadCharacteristics = 0,
            NotchFilter,
            Vibration,
        }
        #endregion

        #region Field

        private PostAutoTuningLoggingTypes currentLoggingTabType;

        private ServoAmp selectedAmp;

        /// <summary>
        /// Serializes the AutoTuning calls made from the polling handler, so two overlapping ticks
        /// cannot issue the command to the amplifier at the same time.
        /// </summary>
        private readonly object lockObj = new object();

        private LoadFluctuationSuppressionParameterTypes selectedCategory;

        /// <summary>
        /// Created once in the constructor and reused every time LoadCharacteristics is selected;
        /// it also receives SelectedAmp and CurrentLoggingTabType directly.
        /// </summary>
        private LoadFluctuationSuppressionPageVm basicPageVm;

        /// <summary>
        /// Replaced with a new instance each time NotchFilter is selected; the polling handler
        /// null-checks this field before writing the resonance frequency.
        /// </summary>
        private NotchFilterPageVm notchFilterPageVm;

        /// <summary>
        /// Created once and reused for Vibration; the polling handler writes the vibration
        /// frequency to it without a null check, relying on the constructor having set it.
        /// </summary>
        private DampingFilterPageVm dampingFilterPageVm;

        #endregion

        #region Constructor

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public LoadFluctuationSuppressionBasePageVm()
        {
            this.basicPageVm = new LoadFluctuationSuppressionPageVm(this);
            this.notchFilterPageVm = new NotchFilterPageVm(this);
            this.dampingFilterPageVm = new DampingFilterPageVm(this);
            // Bound to the logging tabs; the command parameter is the tab's
            // PostAutoTuningLoggingTypes value.
            this.LoggingTabClickCommand = new DelegateCommand(this.ExecuteLoggingTabClickCommand);
            this.FinishCommand = new DelegateCommand(this.ExecuteFinishCommand);
            this.WaveGraphVm = new WaveGraphVm(WaveGraphCoreVm.WaveGraphMode.General);
            // The sweep values are bound to the graph here.
            this.FrequencyGraph = new FrequencyCharacteristicGraphVm(isBindingSweepValues: true, isLoadFluctuationSuppression: false);
            this.MonitorVm = new MonitorVm();

            // 表示切り替え
            this.WaveGraphVm.Shown();
            // The graphs and monitor are also shown again from Shown(), so both paths must
            // tolerate repeated Shown calls.
            this.FrequencyGraph.Shown();
            this.MonitorVm.Shown();

            // Set without a property notification, since bindings have not attached yet during
            // construction.
            this.CurrentCategoryFrameVm = this.basicPageVm;
        }

        #endregion

        #region Public Property

        /// <summary>
        /// 完了ボタン押下コマンド
        /// </summary>
        public DelegateCommand FinishCommand { get; private set; }

        /// <summary>
        /// ロギングタブ押下時コマンド
        /// </summary>
        public DelegateCommand LoggingTabClickCommand { get; private set; }

        /// <summary>
        /// ページ変更アクション
        /// </summary>
        public Action<SubFunctionTypes> ChangePageAction { get; set; }

        /// <summary>
        /// 左側のサブメニュー切り替え後の画面VM
        /// </summary>
        public PageVmBase CurrentCategoryFrameVm { get; set; }

        /// <summary>
        /// 波形グラフ
        /// </summary>
        public WaveGraphVm WaveGraphVm { get; set; }

        /// <summary>
        /// 周波数特性グラフ
        /// </summary>
        public FrequencyCharacteristicGraphVm FrequencyGraph { get; set; }

        /// <summary>
        /// デジアナモニタ
        /// </summary>
        public MonitorVm MonitorVm { get; set; }

        /// <summary>
        /// 選択アンププロパティ
        /// </summary>
        public ServoAmp SelectedAmp
        {
            get
            {
                return this.selectedAmp;
            }

            set
            {
                // The field is assigned first, so the DeviceConnectionChanged call below reads the
                // new amplifier through the property.
                this.selectedAmp = value;
                this.basicPageVm.SelectedAmp = value;
                this.WaveGraphVm.SelectedSettingAmp = value;
                this.FrequencyGraph.SelectedAmp = value;
                this.MonitorVm.SelectedAmp = value;
                this.OnPropertyChanged(() => this.SelectedAmp);
                // IsOnline is derived from SelectedAmp, so it is re-raised here. It is true only
                // when the amplifier is non-null, online and not a USB BP connection.
                this.OnPropertyChanged(() => this.IsOnline);
                // The amplifier is passed in a one-element list so it passes the Contains check in
                // DeviceConnectionChanged. A null amplifier makes that method return immediately.
                this.DeviceConnectionChanged(new List<ServoAmp> { this.SelectedAmp });
            }
        }

        /// <summary>
        /// オフライン判定
        /// </summary>
        public bool IsOnline => (this.SelectedAmp is { IsOnline: true }) && !(this.SelectedAmp?.IsUsbBP ?? false);

        /// <summary>
        /// 選択カテゴリ
        /// </summary>
        public LoadFluctuationSuppressionParameterTypes SelectedCategory
        {
            get
            {
                return this.selectedCategory;
            }

            set
            {
                // Assigning the same category returns here, so the current frame is not closed and
                // shown again.
                if (this.selectedCategory == value)
                {
                    return;
                }

                this.selectedCategory = value;
                this.OnPropertyChanged(() => this.SelectedCategory);

                // Integer values cast to the enum that match no member clear the frame and return
                // before the previous frame is closed.
                if (!Enum.IsDefined(typeof(LoadFluctuationSuppressionParameterTypes), this.selectedCategory))
                {
                    this.CurrentCategoryFrameVm = null;
                    this.OnPropertyChanged(() => this.CurrentCategoryFrameVm);
                    return;
                }

                // 直前の画面を閉じる
                this.CurrentCategoryFrameVm?.Closing(Types.Enums.CloseReason.Succession);

                // 画面を切り替える
                switch (this.SelectedCategory)
                {
                    case LoadFluctuationSuppressionParameterTypes.LoadCharacteristics:
                        {
                            // The existing basic page instance is reused, so its state survives
                            // category switches.
                            this.CurrentCategoryFrameVm = this.basicPageVm;
                            break;
                        }

                    case LoadFluctuationSuppressionParameterTypes.NotchFilter:
                        {
                            // A fresh notch page is built on every selection, so none of its
                            // previous state is carried over.
                            this.notchFilterPageVm = new NotchFilterPageVm(this);
                            this.CurrentCategoryFrameVm = this.notchFilterPageVm;
                            break;
                        }

                    case LoadFluctuationSuppressionParameterTypes.Vibration:
                        {
                            this.CurrentCategoryFrameVm = this.dampingFilterPageVm;
                            break;
                        }
                }

                // The new frame is shown only after the previous one received Closing; the
                // notification then lets the view bind to it.
                this.CurrentCategoryFrameVm?.Shown();
                this.OnPropertyChanged(() => this.CurrentCategoryFrameVm);
            }
        }

        /// <summary>
        /// カレントロギングタブ種別
        /// </summary>
        public PostAutoTuningLoggingTypes CurrentLoggingTabType
        {
            get
            {
                return this.currentLoggingTabType;
            }

            set
            {
                this.currentLoggingTabType = value;
                this.OnPropertyChanged(() => this.CurrentLoggingTabType);

                // 波形
                this.WaveGraphVm.IsDisplayed = value == PostAutoTuningLoggingTypes.Measurement;

                // Refreshes the frequency graph so it can react to the tab change, which also
                // covers a switch to or from the FrequencyCharacteristic tab.
                this.FrequencyGraph.UpdateProperty();

                // The basic page keeps its own copy of the tab type, so every assignment,
                // including one that repeats the same value, must go through this setter.
                this.basicPageVm.CurrentTabType = this.currentLoggingTabType;
            }
        }

        #endregion

        #region Public Method

        /// <summary>
        /// 初めて開いたときに呼ばれる
        /// </summary>
        public override void Shown()
        {
            // 今選択しているデバイスを対象にする
            this.SelectedAmp = WelvarexManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();

            // The current frame is shown after the amplifier is assigned, so it sees the new
            // selection.
            this.WaveGraphVm.Shown();
            this.FrequencyGraph.Shown();
            this.MonitorVm.Shown();
            this.CurrentCategoryFrameVm?.Shown();

            // Removing the handler before adding it leaves exactly one subscription, even when
            // Shown runs more than once.
            PollingManager.Instance.Event_Every1sec -= this.AutoTuningPollingEvent;
            PollingManager.Instance.Event_Every1sec += this.AutoTuningPollingEvent;
        }

        /// <summary>
        /// 閉じる時に呼ばれる（キャンセルされる可能性があるので共通処理は書かない）
        /// </summary>
        /// <param name="closeReason">クローズ理由</param>
        /// <returns>キャンセルするかどうか</returns>
        public override bool Closing(Types.Enums.CloseReason closeReason = Types.Enums.CloseReason.Succession)
        {
            // 波形測定中は不可
            if (this.WaveGraphVm.IsMeasuring && (closeReason == Types.Enums.CloseReason.Succession))
            {
                // Returning true cancels the close. A running waveform measurement blocks only a
                // Succession close; other reasons continue to the next checks.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnMeasuring);
                return true;
            }

            // 周波数測定中
            if (this.FrequencyGraph.IsFrequencyMeasuring && (closeReason != Types.Enums.CloseReason.ExitAppcaition))
            {
                // A device change and a mode change get different messages. Any reason other than
                // application exit is blocked while frequency measurement runs.
                var message = closeReason == Types.Enums.CloseReason.DeviceChanged
                    ? Resources.MsgErrorCanNotChangeDeviceMeasuring
                    : Resources.MsgErrDisableModeChangeOnMeasuring;
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, message);
                return true;
            }

            // サーボオン中
            if ((this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.FrequencyCharacteristic) && this.FrequencyGraph.IsFFTServoOn
                && (closeReason != Types.Enums.CloseReason.ExitAppcaition))
            {
                // Blocked only while the frequency characteristic tab is active with FFT servo on.
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnServoOn);
                return true;
            }

            // 周波数特性グラフ含め終了処理
            this.FrequencyGraph.Closing(closeReason);

            // 波形グラフ含め終了処理
            this.WaveGraphVm.Closing(closeReason);

            // デジアナ含め終了処理
            this.MonitorVm.Closing(Types.Enums.CloseReason.Succession);

            // 直前の画面を閉じる
            this.CurrentCategoryFrameVm?.Closing(Types.Enums.CloseReason.Succession);

            // Unsubscribed only after all refusal checks have passed, so a cancelled close keeps
            // polling active.
            PollingManager.Instance.Event_Every1sec -= this.AutoTuningPollingEvent;

            // False lets the close proceed.
            return false;
        }

        /// <summary>
        /// デバイス追加後の処理
        /// </summary>
        /// <param name="dmDevList">デバイスリスト</param>
        public void UpdateOnAddDevice(List<ServoAmp> dmDevList)
        {
            this.WaveGraphVm.UpdateOnAddDevice(dmDevList);
        }

        /// <summary>
        /// デバイス削除完了後処理
        /// </summary>
        /// <param name="deleteDevice">
        /// 削除を実行したデバイス
        /// </param>
        /// <param name="isNeedRenumberAxis">
        /// 軸再採番不要フラグ
        ///   削除が完了かつ接続台数だけに変更があった時に
        ///   当フラグがtrueで本メソッドがコールされる</param>
        public void UpdateOnDeleteDevice(ServoAmp deleteDevice, bool isNeedRenumberAxis)
        {
            this.WaveGraphVm.UpdateOnDeleteDevice(deleteDevice, isNeedRenumberAxis);
        }

        /// <summary>
        /// デバイス接続変更時の処理
        /// </summary>
        /// <param name="devs">変更があったデバイス</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Ignores notifications that do not include the selected amplifier; Contains uses the
            // list's equality comparison.
            if (this.SelectedAmp == null || !devs.Contains(this.SelectedAmp))
            {
                return;
            }

            // A servo that is on while the amplifier reports offline is treated as a disconnection
            // during servo-on.
            if (this.SelectedAmp.IsServoOn && !this.SelectedAmp.IsOnline)
            {
                // Clears the measuring flag, so Closing no longer refuses because of frequency
                // measurement.
                this.FrequencyGraph.IsFrequencyMeasuring = false;

                if (this.FrequencyGraph.IsAutoServoOn == false)
                {
                    // When the manual servo-on measurement flag is set, it is cleared without
                    // showing a dialog.
                    if (this.FrequencyGraph.IsMeasuringAtManualServoOn)
                    {
                        this.FrequencyGraph.IsMeasuringAtManualServoOn = false;
                    }
                    else
                    {
                        // Dispatcher.Invoke runs the dialog synchronously on the UI thread and
                        // blocks the caller until the delegate returns.
                        Application.Current.Dispatcher.Invoke(() =>
                        {
                            MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgDisconnectedServoOff2);
                        });
                    }
                }
            }

            // Forwarding happens whether or not the disconnection branch above ran.
            this.basicPageVm.DeviceConnectionChanged(devs);
            this.WaveGraphVm.DeviceConnectionChanged(devs);
            this.FrequencyGraph.DeviceConnectionChanged(devs);

            // The current frame is notified only if it implements the interface; frames that do
            // not are skipped.
            if (this.CurrentCategoryFrameVm is IDeviceConnectionChanged device)
            {
                device.DeviceConnectionChanged(devs);
            }

            this.UpdateIsEnableProperties();
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// 微調整ポーリングイベント
        /// </summary>
        /// <param name="sender">sender</param>
        /// <param name="e">イベント引数</param>
        private void AutoTuningPollingEvent(object sender, EventArgs e)
        {
            // Handles a null amplifier or a non-A7 type; it is logged as abnormal on every tick
            // for as long as that selection remains.
            if (this.SelectedAmp is not A7ServoAmp selectedAmpA7)
            {
                P7Log.Print(P7LogTypes.Abnormal, "対象アンプがNULL");
                return;
            }

            // オフライン時は何もしない
            if (!selectedAmpA7.IsOnline)
            {
                // An offline amplifier is skipped silently, without logging.
                return;
            }

            bool isSucceeded;
            A7TuningResult.TuningResultMonitors monitor;

            lock (this.lockObj)
            {
                // The out value is used below only when this call reports success.
                isSucceeded = selectedAmpA7.AutoTuning(out monitor);
            }

            if (!isSucceeded)
            {
                P7Log.Print(P7LogTypes.Abnormal, "微調整ポーリングで標準調整コマンド失敗");
                return;
            }

            // Page properties are set on the UI thread, because the polling event may be raised
            // elsewhere; Invoke waits for completion.
            Application.Current.Dispatcher.Invoke(() =>
            {
                if (this.notchFilterPageVm != null)
                {
                    this.notchFilterPageVm.Frequency = monitor.ResonanceFrequency;
                }

                this.dampingFilterPageVm.Frequency = monitor.VibrationFrequency;
            });
        }

        /// <summary>
        /// 使用可否判定更新
        /// </summary>
        private void UpdateIsEnableProperties()
        {
            // Only IsOnline is refreshed, since it is the only availability property this class
            // exposes.
            this.OnPropertyChanged(() => this.IsOnline);
        }

        /// <summary>
        /// 完了ボタン押下処理
        /// </summary>
        private void ExecuteFinishCommand()
        {
            // Navigates to the A7 tuning selector; nothing happens if no action has been assigned.
            this.ChangePageAction?.Invoke(SubFunctionTypes.A7TuningSelector);
        }

        /// <summary>
        /// ロギングタブ押下時コマンド
        /// </summary>
        /// <param name="sender">押下されたロギングタブ種別</param>
        private void ExecuteLoggingTabClickCommand(object sender)
        {
            // The sender must be a boxed value of this enum; any other type makes the cast throw.
            switch ((PostAutoTuningLoggingTypes)sender)
            {
                case PostAutoTuningLoggingTypes.Measurement:
                    // Clicking the tab that is already active reassigns the current value. This
                    // re-raises the notification and reruns the setter's side effects, which
                    // resynchronizes the tab UI without changing the tab.
                    if (this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.Measurement)
                    {
                        // 微調整設定ならなにもしない
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        return;
                    }

                    // Switching to Measurement is refused while FFT servo is on. The current tab
                    // is reasserted first so the tab control snaps back, and then the error is
                    // shown.
                    if (this.FrequencyGraph.IsFFTServoOn)
                    {
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Error, Resources.MsgErrDisableModeChangeOnServoOn);
                        return;
                    }

                    // Values other than these two members fall straight through to the tab change
                    // below.
                    break;
                case PostAutoTuningLoggingTypes.FrequencyCharacteristic:
                    if (this.CurrentLoggingTabType == PostAutoTuningLoggingTypes.FrequencyCharacteristic)
                    {
                        // 周波数特性設定ならなにもしない
                        this.CurrentLoggingTabType = this.currentLoggingTabType;
                        return;
                    }

                    break;
            }

            // ここまで来たらタブを変更できる
            // 周波数特性比較ダイアログを強制クローズする
            this.FrequencyGraph.CloseParameterCompareDialog();

            // 整定時間設定ダイアログを強制クローズする。
            this.WaveGraphVm.CloseSettingStabilizationTimeDialog();

            // 波形比較ダイアログを閉じる。
            this.WaveGraphVm.CloseParameterCompareDialog();

            // The setter applies the waveform visibility, the frequency graph refresh and the
            // basic page tab type.
            this.CurrentLoggingTabType = (PostAutoTuningLoggingTypes)sender;
            this.OnPropertyChanged(() => this.CurrentLoggingTabType);
        }
        #endregion
    }
}
