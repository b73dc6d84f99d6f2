/*
 * Drives a servo-driver diagnosis page that shows two estimation monitors and edits their limit
 * parameters. Assigning SelectedAmp looks up the driver's first child's DisplayParameters by id,
 * binds them to the parameter properties, rewires the value-change handlers and raises change
 * notifications. Shown picks the selected driver and subscribes to a one-second poll, which
 * refreshes only the monitor chosen by Mode; Closing unsubscribes it. The read and write commands
 * run the driver's diagnosis read or write on a worker thread behind a splash screen kept up for
 * at least MinShowLoadSplashTime milliseconds. The two setting-enabled flags are derived from the
 * enable parameter and from the speed parameters, and are re-notified whenever those change.
 */
using SolveRex;
using SolveRex.ViewModel;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace SampleProject.ViewModel.DeteriorationDiagnosis
{
    using SampleProject.Model.DeteriorationDiagnosis;

    /// <summary>劣化診断のViewModel</summary>
    public class DiagnosisPageVm : PageVmBase, IDeviceConnectionChanged
    {
        /// <summary>劣化診断画面のモニタリングモード</summary>
        public enum MonitorMode
        {
            LoadCharacteristicsEstimation, // 負荷特性推定モニタ
            TorqueCommandEstimation        // トルク指令乖離モニタ
        }

        /// <summary>最低スプラッシュ表示秒数</summary>
        private const int MinShowLoadSplashTime = 500;

        private ServoAmp selectedAmp = null;              // 選択したドライバ
        private MonitorMode mode = MonitorMode.LoadCharacteristicsEstimation; // 現在のモニタリングモード
        private GridLength gridColWidthLeft = GridLength.Auto;   // 左側画面の幅

        /// <summary>負荷特性推定モニタ</summary>
        public EstimationMonitor LoadCharacteristicEstimation { get; private set; }
            = new EstimationMonitor(-1, -1);

        /// <summary>トルク指令乖離モニタ</summary>
        public EstimationMonitor TorqueCommandEstimation { get; private set; }
            = new EstimationMonitor(-1, -1);

        /// <summary>コンストラクタ</summary>
        public DiagnosisPageVm()
        {
            // コマンド
            ParameterReadCommand = new DelegateCommand(ExecuteReadCommand);
            ParameterWriteCommand = new DelegateCommand(ExecuteWriteCommand);
        }

        /// <summary>通信状態ランプの状態</summary>
        public bool IsOnline => selectedAmp?.IsOnline ?? false;

        /// <summary>左側の画面の幅</summary>
        public GridLength GridColWidthLeft
        {
            get { return this.gridColWidthLeft; }
            set
            {
                this.gridColWidthLeft = value;
                OnPropertyChanged(() => this.GridColWidthLeft);
            }
        }

        /// <summary>選択したドライバ</summary>
        public ServoAmp SelectedAmp
        {
            get { return this.selectedAmp; }
            set
            {
                this.selectedAmp = value;
                OnPropertyChanged(() => this.SelectedAmp);

                // Runs on every assignment, even when the same driver is assigned again, so each
                // call to Shown rebinds all parameter properties and re-raises their
                // notifications.
                SetParametersForDeviceChanged();
            }
        }

        /// <summary>劣化診断の有効</summary>
        public bool IsDeteriorationDiagnosEnabled
        {
            get
            {
                // pr6.97b1が劣化診断の有効にあたる
                int id = selectedAmp.DeteriorationDiagnosis.DeteriorationDiagnosisEnableParam;
                // Childs[0] is the parameter source used throughout the page, so the driver must
                // have at least one child. If no parameter has this id, param is null and the
                // lifted comparison null == 1 is false, so the getter reports disabled. The getter
                // reads selectedAmp without a null check.
                Parameter param = selectedAmp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == id);
                return param?.Value == 1;
            }
            set
            {
                int id = selectedAmp.DeteriorationDiagnosis.DeteriorationDiagnosisEnableParam;
                Parameter param = selectedAmp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == id);
                // The only skipped write is enabling a parameter that is already 1; disabling
                // always writes 0 and raises the notifications again, even if the value was
                // already 0.
                if (param == null || (param.Value == 1 && value))
                {
                    return;
                }
                param.Value = value ? 1 : 0;
                // Both setting-enabled flags read this value, so they are re-notified with it and
                // the bound controls re-evaluate.
                OnPropertyChanged(() => this.IsDeteriorationDiagnosEnabled);
                OnPropertyChanged(() => this.IsEnableLoadCharacteristicSetting);
                OnPropertyChanged(() => this.IsEnableTorqueCommandSetting);
            }
        }

        /// <summary>負荷特性設定を有効にする</summary>
        public bool IsEnableLoadCharacteristicSetting
            => SelectedAmp != null && IsDeteriorationDiagnosEnabled && (RealTimeAutoTuningEstimatedSpeed?.Value ?? 0) != 0;

        /// <summary>トルク指令設定を有効にする</summary>
        public bool IsEnableTorqueCommandSetting
        {
            get
            {
                // The null checks come before the comparison because both parameters may be absent
                // on the current driver.
                if (SelectedAmp == null || !IsDeteriorationDiagnosEnabled || SpeedSetting == null || SpeedCoincidence == null)
                {
                    return false;
                }
                // Compares the magnitude of the smoothing value with the coincidence parameter's
                // maximum. For example, a value of -30 with a Max of 50 gives 30 <= 50, so the
                // setting is enabled, while 60 would disable it.
                return Math.Abs(SpeedSetting.Value) <= SpeedCoincidence.Max;
            }
        }

        /// <summary>パラメータ（リアルタイム自動調整設定）</summary>
        public Parameter RealTimeAutoTuningSetting { get; private set; }
        /// <summary>パラメータ（リアルタイム自動調整推定速度）</summary>
        public Parameter RealTimeAutoTuningEstimatedSpeed { get; private set; }
        /// <summary>パラメータ（収束判定時間）</summary>
        public Parameter ConvergenceJudgementTime { get; private set; }
        /// <summary>パラメータ（推定慣性上限）</summary>
        public Parameter InertiaRatioMax { get; private set; }
        /// <summary>パラメータ（推定慣性下限）</summary>
        public Parameter InertiaRatioMin { get; private set; }
        /// <summary>パラメータ（推定不平衡上限）</summary>
        public Parameter EstimatedUnbalancedLoadMax { get; private set; }
        /// <summary>パラメータ（推定不平衡下限）</summary>
        public Parameter EstimatedUnbalancedLoadMin { get; private set; }
        /// <summary>パラメータ（推定動摩擦上限）</summary>
        public Parameter EstimatedDynamicFrictionMax { get; private set; }
        /// <summary>パラメータ（推定動摩擦下限）</summary>
        public Parameter EstimatedDynamicFrictionMin { get; private set; }
        /// <summary>パラメータ（推定粘性摩擦上限）</summary>
        public Parameter EstimatedViscosityFrictionMax { get; private set; }
        /// <summary>パラメータ（推定粘性摩擦下限）</summary>
        public Parameter EstimatedViscosityFrictionMin { get; private set; }

        /// <summary>パラメータ（速度指令平滑化時定数）</summary>
        public Parameter SpeedSetting { get; private set; }
        /// <summary>パラメータ（速度一致幅）</summary>
        public Parameter SpeedCoincidence { get; private set; }
        /// <summary>パラメータ（平均時間）</summary>
        public Parameter TorqueAverageTime { get; private set; }
        /// <summary>パラメータ（トルク指令乖離上限力行）</summary>
        public Parameter TorqueMax { get; private set; }
        /// <summary>パラメータ（トルク指令乖離上限回生）</summary>
        public Parameter TorqueMin { get; private set; }

        /// <summary>現在のモード</summary>
        public MonitorMode Mode
        {
            get { return this.mode; }
            set
            {
                this.mode = value;
                OnPropertyChanged(() => this.Mode);
            }
        }

        /// <summary>読込ボタン</summary>
        public DelegateCommand ParameterReadCommand { get; private set; }

        /// <summary>書込ボタン</summary>
        public DelegateCommand ParameterWriteCommand { get; private set; }

        /// <summary>画面表示時</summary>
        public override void Shown()
        {
            // 選択ドライバ初期値取得
            SelectedAmp = PanatermManager.Instance.EditDevices.FirstOrDefault(x => x != null && x.IsSelected);

            // 共通ポーリングを開始
            PollingManager.Instance.Event_Every1sec -= Polling;
            // Removing the handler before adding it keeps a repeated Shown from subscribing
            // Polling twice, which would make it run twice a second.
            PollingManager.Instance.Event_Every1sec += Polling;
        }

        /// <summary>画面を閉じるとき</summary>
        /// <remarks>例外を送出した時にも呼ばれるメソッドのため、Cancel処理は実装しない</remarks>
        /// <param name="closeReason">画面が閉じられる理由</param>
        /// <returns>キャンセルの処理結果</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            // ポーリングの停止依頼
            PollingManager.Instance.Event_Every1sec -= Polling;

            // Returning false lets the close proceed.
            return false;
        }

        /// <summary>ドライバの切替発生時</summary>
        /// <param name="devs">接続状態が変更となった、ドライバの一覧情報</param>
        public void DeviceConnectionChanged(List<ServoAmp> devs)
        {
            // Only a connection change on the driver shown here refreshes the lamp. The lamp reads
            // IsOnline, which reports false while no driver is selected.
            if (devs.Contains(SelectedAmp))
            {
                // 通信状態ランプを更新する
                OnPropertyChanged(() => IsOnline);
            }
        }

        /// <summary>パラメータ読込</summary>
        private async void ExecuteReadCommand()
        {
            // With no driver selected there is nothing to read, and no splash is shown.
            if (selectedAmp == null)
            {
                return;
            }

            // ローディング画面表示
            ShowSplash(Resources.MsgParameterLoading, null);

            // パラメータ読込み
            bool result = false;
            DateTime startDt = DateTime.Now;
            // ReadParameters runs on a worker thread so the UI thread can keep drawing the splash;
            // result is captured by the lambda and read after the await.
            await System.Threading.Tasks.Task.Run(() =>
            {
                result = selectedAmp.DeteriorationDiagnosis.ReadParameters();

                // スプラッシュ表示が高速で消えるのを防ぐため、最低表示時間を保障する
                TimeSpan ts = DateTime.Now - startDt;
                if (ts.TotalMilliseconds < MinShowLoadSplashTime)
                {
                    // Pads the elapsed time up to the minimum. For example, a read that takes
                    // 120.7 ms is truncated to 120 by the cast, so the worker sleeps 500 - 120 =
                    // 380 ms more; a read over 500 ms adds no delay.
                    System.Threading.Thread.Sleep(MinShowLoadSplashTime - (int)ts.TotalMilliseconds);
                }
            });

            // ローディング画面非表示
            CloseSplash();

            // パラメータが存在しない場合はエラー処理を行い、処理を抜ける
            if (!result)
            {
                // Shown after the splash closes so the warning is not hidden behind it; the
                // driver's DisplayName fills the message's format placeholder.
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Warning,
                    string.Format(Resources.MsgErrorReadParameters, selectedAmp.DisplayName),
                    Application.Current.MainWindow);
                // On failure the bound properties are left without fresh notifications.
                return;
            }

            // プロパティ更新
            UpdateParameterProperties();
        }

        /// <summary>パラメータ書込</summary>
        private async void ExecuteWriteCommand()
        {
            if (selectedAmp == null)
            {
                return;
            }

            // Stays Ok unless the worker replaces it, so only a non-Ok result from WriteParameters
            // leads to the warning.
            ParameterWriteResult writeResult = ParameterWriteResult.Ok;
            // ローディング画面表示
            ShowSplash(Resources.MsgParameterWriting, null);

            // パラメータ書込
            DateTime startDt = DateTime.Now;
            await System.Threading.Tasks.Task.Run(() =>
            {
                // Writes the same DisplayParameters collection the page's properties were taken
                // from, so values edited through those bound Parameter objects are the ones sent.
                writeResult = selectedAmp.DeteriorationDiagnosis.WriteParameters(selectedAmp.Childs[0].DisplayParameters);

                // スプラッシュ表示が高速で消えるのを防ぐため、最低表示時間を保障する
                TimeSpan ts = DateTime.Now - startDt;
                if (ts.TotalMilliseconds < MinShowLoadSplashTime)
                {
                    // Same minimum-display padding as in the read command, so a fast write still
                    // leaves the splash up for about 500 ms.
                    System.Threading.Thread.Sleep(MinShowLoadSplashTime - (int)ts.TotalMilliseconds);
                }
            });

            // ローディング画面非表示
            CloseSplash();

            // Any result other than Ok gets one generic warning, with no driver name, and no
            // properties are refreshed after a write.
            if (writeResult != ParameterWriteResult.Ok)
            {
                MessageDialog.ShowDialog(
                    MessageDialog.MessageTypes.Warning,
                    Resources.MsgErrorWriteParameter,
                    Application.Current.MainWindow);
            }
        }

        /// <summary>ポーリングイベント</summary>
        /// <param name="sender">イベント発生元</param>
        /// <param name="e">PollingEventArgs</param>
        private void Polling(object sender, PollingEventArgs e)
        {
            // Each tick queries only the monitor for the active mode, so the other monitor keeps
            // its last value until the mode switches back.
            if (Mode == MonitorMode.LoadCharacteristicsEstimation)
            {
                // With no driver selected, the monitor falls back to a new EstimationMonitor(-1,
                // -1), the same as the initial value, so the display shows that placeholder.
                LoadCharacteristicEstimation = SelectedAmp?.DeteriorationDiagnosis.GetLoadCharacteristicEstimationMonitor() ?? new EstimationMonitor(-1, -1);
                OnPropertyChanged(() => this.LoadCharacteristicEstimation);
            }
            else
            {
                TorqueCommandEstimation = SelectedAmp?.DeteriorationDiagnosis.GetTorqueCommandEstimationMonitor() ?? new EstimationMonitor(-1, -1);
                OnPropertyChanged(() => this.TorqueCommandEstimation);
            }
        }

        /// <summary>負荷特性の指定されたパラメータを取得する</summary>
        /// <param name="loadCharacteristic">負荷特性</param>
        private Parameter GetLoadCharacteristicParameter(DeteriorationDiagnosis.LoadCharacteristic loadCharacteristic)
            => this.SelectedAmp?.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == (int)loadCharacteristic);

        /// <summary>トルク指令の指定されたパラメータを取得する</summary>
        /// <param name="torqueCommand">トルク指令</param>
        private Parameter GetTorqueCommandParameter(DeteriorationDiagnosis.TorqueCommand torqueCommand)
            => this.SelectedAmp?.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == (int)torqueCommand);

        /// <summary>パラメータ系のプロパティを更新する</summary>
        private void UpdateParameterProperties()
        {
            // 負荷特性推定
            OnPropertyChanged(() => IsDeteriorationDiagnosEnabled);
            OnPropertyChanged(() => RealTimeAutoTuningSetting);
            OnPropertyChanged(() => RealTimeAutoTuningEstimatedSpeed);
            OnPropertyChanged(() => ConvergenceJudgementTime);
            OnPropertyChanged(() => InertiaRatioMax);
            OnPropertyChanged(() => InertiaRatioMin);
            OnPropertyChanged(() => EstimatedUnbalancedLoadMax);
            OnPropertyChanged(() => EstimatedUnbalancedLoadMin);
            OnPropertyChanged(() => EstimatedDynamicFrictionMax);
            OnPropertyChanged(() => EstimatedDynamicFrictionMin);
            OnPropertyChanged(() => EstimatedViscosityFrictionMax);
            OnPropertyChanged(() => EstimatedViscosityFrictionMin);
            // Raised after the parameter notifications because this flag depends on
            // RealTimeAutoTuningEstimatedSpeed and on the enable parameter.
            OnPropertyChanged(() => IsEnableLoadCharacteristicSetting);

            // トルク指令乖離
            OnPropertyChanged(() => SpeedSetting);
            OnPropertyChanged(() => SpeedCoincidence);
            OnPropertyChanged(() => TorqueAverageTime);
            OnPropertyChanged(() => TorqueMax);
            OnPropertyChanged(() => TorqueMin);
            // Raised last in the torque group because it depends on SpeedSetting and
            // SpeedCoincidence.
            OnPropertyChanged(() => IsEnableTorqueCommandSetting);
        }

        /// <summary>負荷特性設定の変化時</summary>
        /// <remarks>リアルタイム自動調整推定速度 が変化された際の処理</remarks>
        /// <param name="param">パラメータ</param>
        private void ChangeRealTimeAutoTuningEstimatedSpeed(Parameter param)
            => OnPropertyChanged(() => IsEnableLoadCharacteristicSetting);

        /// <summary>トルク指令乖離の変化時</summary>
        /// <remarks>速度指令平滑化時定数 が変化された際の処理</remarks>
        /// <param name="param">パラメータ</param>
        private void ChangeSpeedSettingSpeed(Parameter param)
             => OnPropertyChanged(() => IsEnableTorqueCommandSetting);

        /// <summary>ドライバ変更時にパラメータをセットする</summary>
        private void SetParametersForDeviceChanged()
        {
            // 負荷特性を設定する
            SetLoadCharacteristicParams();

            // トルク指令を設定する
            SetTorqueCommandParams();

            // プロパティを更新する
            UpdateParameterProperties();
        }

        /// <summary>負荷特性のパラメータを取得してプロパティにセットする</summary>
        private void SetLoadCharacteristicParams()
        {
            // プロパティにセットする
            var setDictionary = new Dictionary<DeteriorationDiagnosis.LoadCharacteristic, Action<Parameter>>
            {
                { DeteriorationDiagnosis.LoadCharacteristic.AutoTuningSetting, p => RealTimeAutoTuningSetting = p },
                { DeteriorationDiagnosis.LoadCharacteristic.AutoTuningSpeed, p => RealTimeAutoTuningEstimatedSpeed = p },
                { DeteriorationDiagnosis.LoadCharacteristic.JudgmentTime, p => ConvergenceJudgementTime = p },
                { DeteriorationDiagnosis.LoadCharacteristic.InertiaUpper, p => InertiaRatioMax = p },
                { DeteriorationDiagnosis.LoadCharacteristic.InertiaLower, p => InertiaRatioMin = p },
                { DeteriorationDiagnosis.LoadCharacteristic.UnbalancedUpper, p => EstimatedUnbalancedLoadMax = p },
                { DeteriorationDiagnosis.LoadCharacteristic.UnbalancedLower, p => EstimatedUnbalancedLoadMin = p },
                { DeteriorationDiagnosis.LoadCharacteristic.DynamicUpper, p => EstimatedDynamicFrictionMax = p },
                { DeteriorationDiagnosis.LoadCharacteristic.DynamicLower, p => EstimatedDynamicFrictionMin = p },
                { DeteriorationDiagnosis.LoadCharacteristic.ViscousUpper, p => EstimatedViscosityFrictionMax = p },
                { DeteriorationDiagnosis.LoadCharacteristic.ViscousLower, p => EstimatedViscosityFrictionMin = p },
            };

            // 連動するパラメータのイベントを削除する
            if (RealTimeAutoTuningEstimatedSpeed != null)
            {
                // Detaches from the previous driver's parameter before the property is reassigned;
                // otherwise that old object would keep its handler and raise this page's
                // notifications, and repeated rebinds would stack handlers.
                RealTimeAutoTuningEstimatedSpeed.ParameterValueChangeEventHandler -= ChangeRealTimeAutoTuningEstimatedSpeed;
            }

            // パラメータを取得してプロパティにセットする
            foreach (var kv in setDictionary)
            {
                // Ids not present on the current driver yield null and are skipped, and the
                // matching property is not assigned.
                var parameter = GetLoadCharacteristicParameter(kv.Key);
                if (parameter != null)
                {
                    kv.Value.Invoke(parameter);
                }
            }

            // 連動するパラメータのイベント追加
            if (RealTimeAutoTuningEstimatedSpeed != null)
            {
                // Attached to whatever parameter the property holds after the loop, so each rebind
                // leaves exactly one subscription on it.
                RealTimeAutoTuningEstimatedSpeed.ParameterValueChangeEventHandler += ChangeRealTimeAutoTuningEstimatedSpeed;
            }
        }

        /// <summary>トルク指令のパラメータを取得してプロパティにセットする</summary>
        private void SetTorqueCommandParams()
        {
            // プロパティにセットする
            var setDictionary = new Dictionary<DeteriorationDiagnosis.TorqueCommand, Action<Parameter>>
            {
                { DeteriorationDiagnosis.TorqueCommand.SpeedSetting, p => SpeedSetting = p },
                { DeteriorationDiagnosis.TorqueCommand.SpeedMatching, p => SpeedCoincidence = p },
                { DeteriorationDiagnosis.TorqueCommand.TorqueAverage, p => TorqueAverageTime = p },
                { DeteriorationDiagnosis.TorqueCommand.TorqueUpper, p => TorqueMax = p },
                { DeteriorationDiagnosis.TorqueCommand.TorqueLower, p => TorqueMin = p },
            };

            // 連動するパラメータのイベントを削除する
            if (SpeedSetting != null)
            {
                // Same detach-before-reassign step as for the estimated speed, here for the
                // smoothing parameter that drives IsEnableTorqueCommandSetting.
                SpeedSetting.ParameterValueChangeEventHandler -= ChangeSpeedSettingSpeed;
            }

            // パラメータを取得してプロパティにセットする
            foreach (var kv in setDictionary)
            {
                // Looks up each torque-command id on the current driver; nulls are skipped, so
                // only parameters that exist are assigned.
                var parameter = GetTorqueCommandParameter(kv.Key);
                if (parameter != null)
                {
                    kv.Value.Invoke(parameter);
                }
            }

            // 連動するパラメータのイベント追加
            if (SpeedSetting != null)
            {
                // Re-attaches to the current SpeedSetting so edits to its value refresh the
                // torque-setting enabled flag.
                SpeedSetting.ParameterValueChangeEventHandler += ChangeSpeedSettingSpeed;
            }
        }
    }
}
