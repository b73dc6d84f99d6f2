/*
 * Backs the second wizard page of the motor auto-setup: it binds amplifier parameters and the
 * step-2 linear auto-setup settings held by the shared ServoAmp, runs the command-current-response
 * tuning on a worker thread, and then offers an EEPROM write. The constructor needs
 * MotorAutoSetupManager.Instance.ServoAmp to be set already, because every parameter lookup and
 * event subscription goes through it. Amplifier and parameter events mostly raise property-change
 * notifications so the view re-reads state from the amplifier. The selection-change handler
 * instead copies values back through the bound flags. Stopping only sets a flag on the amplifier,
 * which ExecuteTuning clears once the run returns.
 */
using SolveRex;
using MotorAutoSetup.Common;
using MotorAutoSetup.Model;
using MotorAutoSetup.Properties;
using System;
using System.Linq.Expressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
namespace MotorAutoSetup.ViewModel.Pages
{
    public class MotorAutoSetupStep2PageVm : MotorAutoSetupStepPageBase
    {
        /// <summary>
        /// Minimum time in milliseconds a tuning run on the worker thread takes; faster runs are
        /// padded with Thread.Sleep up to this value.
        /// </summary>
        private const int WaitReadWriteTime = 500;

        /// <summary>
        /// 外観.中間枠(グラフ～パラメータ～各種ボタン間)
        /// </summary>
        public GridLength GridPrevMargin { get; } = new GridLength(8.0);

        /// <summary>
        /// 外観.初期値(ラベル間)のグリッド余白
        /// </summary>
        public GridLength GridLabelMargin { get; } = new GridLength(2.0, GridUnitType.Star);

        /// <summary>
        /// 外観.初期値(コントロール間)のグリッド余白
        /// </summary>
        public GridLength GridControlMargin { get; } = new GridLength(3.0, GridUnitType.Star);

        /// <summary>
        /// 状態.指令電流応答が選択されているか
        /// </summary>
        public bool IsCheckedCommandCurrentResponse { get; set; } = true;

        /// <summary>
        /// 外観.初期値(行間の下余白)のグリッド余白
        /// </summary>
        public GridLength GridAfterMargin { get; } = new GridLength(50.0);
        /// <summary>
        /// Shared amplifier taken once from the manager in the constructor; parameters, tuning
        /// state, stop flag and events on this page all go through it.
        /// </summary>
        private ServoAmp amp;

        public MotorAutoSetupStep2PageVm() : base()
        {           
            // Must be assigned before anything else here, since each GetParameter call and event
            // subscription below dereferences this field.
            this.amp = MotorAutoSetupManager.Instance.ServoAmp;
            // コマンドの設定
            this.ShowCommandCurrentResponseCommand = new DelegateCommand(ShowCommandCurrentResponseCommandExecute);
            this.ShowFrequencyCharacteristicCommand = new DelegateCommand(ShowFrequencyCharacteristicCommandExecute);
            this.StartTuningCommand = new DelegateCommand(StartTuningCommandExecute);
            this.StopTuningCommand = new DelegateCommand(StopTuningCommandExecute);

            // パラメータの設定
            this.MotorTypeParametersConfig = this.amp.Parameters.GetParameter(9, 0);
            this.MotorInductanceParamConfig = this.amp.Parameters.GetParameter(9, 8);
            this.MotorResistanceParamConfig = this.amp.Parameters.GetParameter(9, 9);
            this.CurrentResponseAutoTuningParamConfig = this.amp.Parameters.GetParameter(9, 12);
            this.CurrentProportionalGainParamConfig = this.amp.Parameters.GetParameter(9, 13);
            this.CurrentIntegrativeGainParamConfig = this.amp.Parameters.GetParameter(9, 14);
            this.VoltageFeedforwardGerivativeGainParamConfig = this.amp.Parameters.GetParameter(9, 48);
            this.VoltageFeedforwardGainParamConfig = this.amp.Parameters.GetParameter(9, 49);
            // The first argument is the parameter group and the second its number, so
            // GetParameter(9, 0) is Pr-9.00; these last three come from groups 0 and 6 rather than
            // 9.
            this.FirstThrustLimitParamConfig = this.amp.Parameters.GetParameter(0, 13);
            this.OverSpeedLevelSetupParamConfig = this.amp.Parameters.GetParameter(9, 10);
            this.SecondOverSpeedLevelSetupParamConfig = this.amp.Parameters.GetParameter(6, 15);
            // Step-2 settings object; StopPulseConfig, AdjTwoPhaseLockValidfalg and
            // MechanicalEndCollisionAdjFlag read and write it directly.
            this.LinearAutoSetupParameter = this.amp.LinearAutoSetupParameterStep2;

            // Created before any IsOverlay assignment, because the IsOverlay setter forwards the
            // value to this graph view model.
            this.Step2GraphPageVm = new Step2GraphPageVm(true);

            // Removing the handler before adding it keeps a single subscription of this instance's
            // handler on the parameter object, even if this code runs against an object it already
            // subscribed to.
            this.MotorTypeParametersConfig.ParameterValueChangeEventHandler -= UpdatedMotorTypeParametersConfig_Pr9_00;
            this.MotorTypeParametersConfig.ParameterValueChangeEventHandler += UpdatedMotorTypeParametersConfig_Pr9_00;

            this.LinearAutoSetupParameter.LinearAutoSetupParameterChangeEventHandler -= UpdatedLinearAutoSetupParameter;
            this.LinearAutoSetupParameter.LinearAutoSetupParameterChangeEventHandler += UpdatedLinearAutoSetupParameter;
            this.LinearAutoSetupParameter.LinearAutoSetupParameterSelectChangeEventHandler -= UpdatedSelectLinearAutoSetupParameter;
            this.LinearAutoSetupParameter.LinearAutoSetupParameterSelectChangeEventHandler += UpdatedSelectLinearAutoSetupParameter;

            // These properties are plain auto-properties that never notify on assignment, so
            // bindings are told explicitly that the objects are now set.
            this.OnPropertyChanged(() => this.MotorInductanceParamConfig);
            this.OnPropertyChanged(() => this.MotorResistanceParamConfig);
            this.OnPropertyChanged(() => this.CurrentResponseAutoTuningParamConfig);
            this.OnPropertyChanged(() => this.CurrentProportionalGainParamConfig);
            this.OnPropertyChanged(() => this.CurrentIntegrativeGainParamConfig);
            this.OnPropertyChanged(() => this.VoltageFeedforwardGerivativeGainParamConfig);
            this.OnPropertyChanged(() => this.VoltageFeedforwardGainParamConfig);
            this.OnPropertyChanged(() => this.Step2GraphPageVm);
            this.OnPropertyChanged(() => this.FirstThrustLimitParamConfig);
            this.OnPropertyChanged(() => this.OverSpeedLevelSetupParamConfig);
            this.OnPropertyChanged(() => this.SecondOverSpeedLevelSetupParamConfig);

            // Amplifier events are wired last, after every property they notify about resolves to
            // a real object.
            this.amp.ReceiveAutoTuningEventHandler -= ReceiveAutoTuningEvent;
            this.amp.ReceiveAutoTuningEventHandler += ReceiveAutoTuningEvent;
            this.amp.ReceiveMeasuringEventHandler -= ReceiveMeasuringEvent;
            this.amp.ReceiveMeasuringEventHandler += ReceiveMeasuringEvent;
        }

        /// <summary>
        /// コマンド：指令電流応答ページへの移動
        /// </summary>
        public DelegateCommand ShowCommandCurrentResponseCommand { get; private set; }

        /// <summary>
        /// コマンド：周波数特性ページへの移動
        /// </summary>
        public DelegateCommand ShowFrequencyCharacteristicCommand { get; private set; }

        /// <summary>
        /// コマンド：チューニング開始
        /// </summary>
        public DelegateCommand StartTuningCommand { get; private set; }

        /// <summary>
        /// コマンド：チューニング停止
        /// </summary>
        public DelegateCommand StopTuningCommand { get; private set; }

        /// <summary>
        /// フラグ：小数点以下表示チェックの表示有無
        /// </summary>
        public bool IsDecimalVisible => MotorAutoSetupManager.Instance.IsDecimalVisible;

        /// <summary>
        /// フラグ：小数点以下表示のチェックの有無
        /// </summary>
        public bool IsDecimalCheck
        {
            // The value lives in the manager singleton, so it is shared with other pages; the
            // setter writes there but notifies only this page.
            get => MotorAutoSetupManager.Instance.IsDecimal;
            set
            {
                MotorAutoSetupManager.Instance.IsDecimal = value;
                this.OnPropertyChanged(() => this.IsDecimalCheck);
            }
        }

        public ParametersConfig MotorTypeParametersConfig { get; set; }
        public ParametersConfig MotorInductanceParamConfig { get; set; }
        public ParametersConfig MotorResistanceParamConfig { get; set; }
        public ParametersConfig CurrentResponseAutoTuningParamConfig { get; set; }
        public ParametersConfig CurrentProportionalGainParamConfig { get; set; }
        public ParametersConfig CurrentIntegrativeGainParamConfig { get; set; }
        public ParametersConfig VoltageFeedforwardGerivativeGainParamConfig { get; set; }
        public ParametersConfig VoltageFeedforwardGainParamConfig { get; set; }
        public ParametersConfig FirstThrustLimitParamConfig { get; set; }
        public ParametersConfig OverSpeedLevelSetupParamConfig { get; set; }
        public ParametersConfig SecondOverSpeedLevelSetupParamConfig { get; set; }
        public LinearAutoSetupParameter LinearAutoSetupParameter { get; set; }
        public TuningMethodType TuningMethod { get; set; }

        /// <summary>
        /// 状態.周波数特性が選択されているか
        /// </summary>
        public bool IsCheckedFrequencyCharacteristic { get; set; }
        
        /// <summary>
        /// Passed through from the setup parameter with no notification of its own; the Pr-9.00
        /// change handler refreshes it.
        /// </summary>
        public string ThrustCommandChangeTimeName => this.LinearAutoSetupParameter.ChangeThrustCommandChangeTimeName;

        /// <summary>
        /// 停止パルス出力モード
        /// </summary>
        public LinearAutoSetupParameter.StopPulSelects StopPulseConfig
        {
            // The setter notifies both LinearAutoSetupParameter and this property, so bindings on
            // either path see the new stop-pulse mode.
            get => this.LinearAutoSetupParameter.StopPulseSelect;
            set
            {
                this.LinearAutoSetupParameter.StopPulseSelect = value;
                this.OnPropertyChanged(() => this.LinearAutoSetupParameter);
                this.OnPropertyChanged(() => this.StopPulseConfig);
            }
        }

        /// <summary>
        /// 二相ロック調整の有無フラグ
        /// </summary>
        public bool AdjTwoPhaseLockValidfalg
        {
            // Like StopPulseConfig, the value is stored in LinearAutoSetupParameter and both paths
            // are notified on set.
            get => this.LinearAutoSetupParameter.TwoPhaseLockFlag;
            set
            {
                this.LinearAutoSetupParameter.TwoPhaseLockFlag = value;
                this.OnPropertyChanged(() => this.LinearAutoSetupParameter);
                this.OnPropertyChanged(() => this.AdjTwoPhaseLockValidfalg);
            }
        }

        /// <summary>
        /// 機械エンド衝突調整の有無フラグ
        /// </summary>
        public bool MechanicalEndCollisionAdjFlag
        {
            // Same pattern: stored in LinearAutoSetupParameter, with both binding paths notified.
            get => this.LinearAutoSetupParameter.MechanicalEndState;
            set
            {
                this.LinearAutoSetupParameter.MechanicalEndState = value;
                this.OnPropertyChanged(() => this.LinearAutoSetupParameter);
                this.OnPropertyChanged(() => this.MechanicalEndCollisionAdjFlag);
            }
        }

        /// <summary>
        /// 二相ロック調整の表示
        /// </summary>
        public bool AdjTwoPhaseLockDisplayState
        {
            get
            {
                // Hidden when Pr-9.00 displays 3 and shown for any other value; in the same case
                // StartTuningCommandExecute forces the two-phase lock flag off.
                if (this.MotorTypeParametersConfig.DisplayValue == 3L)
                {
                    return false;
                }
                return true;
            }
        }

        private bool isOverlay = false;
        /// <summary>
        /// Setting the overlay also mirrors it onto the waveform area of Step2GraphPageVm, so both
        /// parts of the page are covered together.
        /// </summary>
        public override bool IsOverlay
        {
            get => this.isOverlay;
            set
            {
                this.isOverlay = value;
                this.OnPropertyChanged(() => this.IsOverlay);
                // 波形表示エリアのオーバーレイ表示
                this.Step2GraphPageVm.IsOverlay = value;
            }
        }

        private string overlayText;
        public override string OverlayText
        {
            get { return this.overlayText; }
            set
            {
                this.overlayText = value;
                this.OnPropertyChanged(() => this.OverlayText);
            }
        }

        /// <summary>
        /// 現在電流偏差過大閾値
        /// </summary>
        public string CurrentDifferenceExceedOvershoot
        {
            // Fills the resource message with the setup parameter's threshold;
            // UpdatedLinearAutoSetupParameter raises its notification whenever that parameter
            // changes.
            get => string.Format(Resources.MsgActualCurrentError, this.LinearAutoSetupParameter.DetectQvoltageOvershootThreshold);
        }

        /// <summary>
        /// Read live from the amplifier; ReceiveAutoTuningEvent raises the notification, as this
        /// property cannot notify by itself.
        /// </summary>
        public bool IsTuning => this.amp.IsStep2Tuning;

        /// <summary>
        /// Read live from the amplifier; ReceiveMeasuringEvent raises its notification.
        /// </summary>
        public bool IsMeasuring => this.amp.IsMeasuring;

        public enum TuningMethodType
        {
            ManualTuning,
            AutoTuning
        };
        
        private TuningMethodType trigger;

        /// <summary>
        /// Unlike TuningMethod, this property raises a change notification when set.
        /// </summary>
        public TuningMethodType Trigger { get => trigger; set { trigger = value; this.OnPropertyChanged(() => this.Trigger); } }

        public Step2GraphPageVm Step2GraphPageVm { get; set; }

        // ページが表示された際に呼ばれる
        public override void Shown()
        {
           // IsDecimalVisible reads manager state and has no notification of its own, so it is
           // refreshed each time the page is displayed.
           this.OnPropertyChanged(() => this.IsDecimalVisible);
        }

        /// <summary>
        /// The two view selections are kept mutually exclusive; both are notified because they are
        /// auto-properties without notification.
        /// </summary>
        private void ShowCommandCurrentResponseCommandExecute()
        {
            this.IsCheckedCommandCurrentResponse = true;
            this.IsCheckedFrequencyCharacteristic = false;
            this.OnPropertyChanged(() => this.IsCheckedCommandCurrentResponse);
            this.OnPropertyChanged(() => this.IsCheckedFrequencyCharacteristic);
        }

        private void ShowFrequencyCharacteristicCommandExecute()
        {
            this.IsCheckedCommandCurrentResponse = false;
            this.IsCheckedFrequencyCharacteristic = true;
            this.OnPropertyChanged(() => this.IsCheckedCommandCurrentResponse);
            this.OnPropertyChanged(() => this.IsCheckedFrequencyCharacteristic);
        }

        private void ReceiveAutoTuningEvent(object sender, ServoAmp.TuningStatus tuningStatus)
        {
            this.OnPropertyChanged(() => this.IsTuning);
        }

        private void ReceiveMeasuringEvent(object sender, ServoAmp.MeasuringStatus measuringStatus)
        {
            this.OnPropertyChanged(() => this.IsMeasuring);
        }

        /// <summary>
        /// Flow: precondition check, stop-pulse normalisation, confirmation, overlay on, tuning on
        /// a worker thread, overlay off, then either an error dialog or the EEPROM prompt. The UI
        /// thread stays free during the run, and execution resumes on it after the await.
        /// </summary>
        private async void StartTuningCommandExecute()
        {
            bool result = false;
            // An empty string means tuning may start; any other text is shown as an error and the
            // command ends with nothing changed.
            string msg = this.amp.TuningStartFailedMsg();
            if (msg != string.Empty)
            {
                MotorAutoSetupManager.Instance.GetPageVm()?.ShowMessageDialog(msg, SolveRex.MessageDialog.MessageTypes.Error);
                return;
            }

            // Normalises the mode: Auto stays Auto and any other value is written back as Fixed.
            if (StopPulseConfig == LinearAutoSetupParameter.StopPulSelects.Auto)
            {
                this.LinearAutoSetupParameter.StopPulseSelect = LinearAutoSetupParameter.StopPulSelects.Auto;
            }
            else
            {
                this.LinearAutoSetupParameter.StopPulseSelect = LinearAutoSetupParameter.StopPulSelects.Fixed;
            }

            // チューニングの実施確認
            if ((this.amp.Parameters.GetParameter(9, 0).DisplayValue == 3L) || !this.AdjTwoPhaseLockValidfalg)
            {
                // The VCM caution replaces the linear motor caution when Pr-9.00 displays 3 or
                // two-phase lock adjustment is off; in both branches the %TUNING% placeholder is
                // then replaced with the tune wording.
                msg = Resources.MsgChangeParameterCaution + "\n" + Resources.MsgVCMOperationCaution + "\n" + Resources.MsgMotorNoLoadCaution + "\n" + Resources.MsgCheckParameterChange + "\n" + Resources.MsgLinearAutoSetupStart;
                msg = msg.Replace("%TUNING%", Resources.MsgTune);
            }
            else
            {
                msg = Resources.MsgChangeParameterCaution + "\n" + Resources.MsgLinearMotorOperationCaution + "\n" + Resources.MsgMotorNoLoadCaution + "\n" + Resources.MsgCheckParameterChange + "\n" + Resources.MsgLinearAutoSetupStart;
                msg = msg.Replace("%TUNING%", Resources.MsgTune); 
            }
            // Any answer other than Yes returns before the overlay is shown, so no parameter or
            // state has changed.
            var confirmResult = SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Conf, msg, Application.Current.MainWindow);
            if (confirmResult != MessageBoxResult.Yes)
            {
                return;
            }

            // Pr-9.00の値による、二相ロック調整無効チェック
            if (MotorTypeParametersConfig.DisplayValue == 3L)
            {
                // Applied only after confirmation; the property setter also notifies the view that
                // the flag was cleared.
                AdjTwoPhaseLockValidfalg = false;
            }

            // オーバーレイ表示
            MotorAutoSetupManager.Instance.ShowOverlay(true, Resources.MsgTuning);

            // チューニング実行
            await Task.Run(() =>
            {
                // 開始時刻の取得
                var dtStart = DateTime.Now;

                // Runs on a thread-pool thread; result and msg are captured variables read on the
                // UI thread after the await.
                result = this.ExecuteTuning(out msg);

                // 処理速度が速すぎて管理テーブルへのアクセスでエラーになるため、最低待ち時間を確保する
                var timeSpanRw = DateTime.Now - dtStart;
                if ( timeSpanRw.TotalMilliseconds < WaitReadWriteTime)
                {
                    // Example: a run finishing in 120 ms sleeps 500 - 120 = 380 ms more, while a
                    // run of 600 ms does not sleep.
                    Thread.Sleep(WaitReadWriteTime - (int)timeSpanRw.TotalMilliseconds);
                }

            });

            // オーバーレイ非表示
            MotorAutoSetupManager.Instance.ShowOverlay(false, Resources.MsgTuning);

            // The overlay is already hidden on both paths; a failure with an empty message returns
            // without any dialog.
            if (!result)
            {
                if (msg != string.Empty)
                {
                    SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Error, msg, Application.Current.MainWindow);
                }
                return;
            }

            // チューニング実行後の処理
            this.ExecuteTuningAfter();
        }

        /// <summary>
        /// The electrical-angle pulse base is computed before the current-response run that follows
        /// it. The stop flag is reset after the run so the next start does not see a stale stop
        /// request.
        /// </summary>
        private bool ExecuteTuning(out string msg)
        {
            this.amp.CalcElectricalAnglePulseBase();
            var result = this.amp.CommandCurrentResponse(out msg);
            this.amp.IsStep2StopTuningClick = false;

            return result;
        }

        private void ExecuteTuningAfter()
        {
            // EEPROM is written only when the user answers Yes; otherwise the tuned values stay
            // unwritten by this method.
            var confirmResult = SolveRex.MessageDialog.ShowDialog(SolveRex.MessageDialog.MessageTypes.Conf, Resources.MsgMeasuringSuccessCheckEEPROMWriting, Application.Current.MainWindow);
            if (confirmResult != MessageBoxResult.Yes)
            {
                return;
            }

            MotorAutoSetupManager.Instance.WriteEEPROMCommandExec();
        }

        private void StopTuningCommandExecute()
        {
            // Only raises the stop request on the amplifier and does not wait for the running
            // tuning to end.
            this.amp.IsStep2StopTuningClick = true;
        }

        private void UpdatedLinearAutoSetupParameter(LinearAutoSetupParameter param)
        {
            // Only the threshold message depends on these values here, so it is the single
            // property refreshed.
            this.OnPropertyChanged(() => this.CurrentDifferenceExceedOvershoot);
        }

        private void UpdatedSelectLinearAutoSetupParameter()
        {
            // Values are copied back through the wrapper setters so each one raises notifications;
            // they read from amp.LinearAutoSetupParameterStep2, the object assigned to
            // LinearAutoSetupParameter in the constructor.
            this.MechanicalEndCollisionAdjFlag = this.amp.LinearAutoSetupParameterStep2.MechanicalEndState;
            this.StopPulseConfig = this.amp.LinearAutoSetupParameterStep2.StopPulseSelect;
            this.AdjTwoPhaseLockValidfalg = this.amp.LinearAutoSetupParameterStep2.TwoPhaseLockFlag;
        }

        /// <summary>
        /// Pr-9.00(モータ種別)の値変化通知
        /// </summary>
        private void UpdatedMotorTypeParametersConfig_Pr9_00(ParametersConfig param)
        {
            // Pr-9.00 drives the two-phase lock visibility and the thrust command change time
            // name, so their bindings are refreshed when it changes.
            this.OnPropertyChanged(() => this.AdjTwoPhaseLockValidfalg);
            this.OnPropertyChanged(() => this.AdjTwoPhaseLockDisplayState);
            this.OnPropertyChanged(nameof(this.ThrustCommandChangeTimeName));
        }
    }
}
