/*
 * Implements the main window's device context-menu commands and function-ribbon page commands,
 * plus setup of the device tree under WelvarexManager.Instance.EditDevices. The connect command
 * runs a dialog, a retry loop and a splash screen to bring an offline-mode amp online, then
 * re-subscribes its events and refreshes bound properties. The page commands share one pattern:
 * ShowFunctionPage decides whether the page opens, and on success FunctionType/SubFunctionType are
 * set and remembered in preMonitorFunc or preLoggingFunc. On failure those properties are restored
 * from the fields functionType and subFunctionType. InitDeviceTree numbers the amps and then hands
 * over to AddDeviceTree, which numbers motors and wires their events.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using System.Windows;
using ConetCommon;
using SolveRex;
using SampleProject.Model.Device;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel.AmpConnect;
using SampleProject.ViewModel.BatteryRefresh;
using SampleProject.ViewModel.DeteriorationDiagnosis;
using SampleProject.ViewModel.DriveRecorder;
using SampleProject.ViewModel.FrequencyCharacteristic;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.SafetySettings;
using SampleProject.ViewModel.SettingCommon;
using SampleProject.UserControls;

namespace SampleProject.ViewModel
{
    /// <summary>
    /// MainWindowVM
    /// </summary>
    public partial class MainWindowVm : WindowVmBase
    {
        #region public command

        /// <summary>
        /// 接続アンプ選択ダイアログ表示する
        /// </summary>
        /// <param name="parameter">接続要求されたデバイスの情報</param>
        private async void ExecuteConnectAmpSelectDialogCommand(object parameter)
        {
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:接続アンプ選択開始");

            // While the alarm/warning dialog is open, connecting is refused before any other
            // check, so nothing is changed.
            if (IsDisplayingAlarmAndWarningDialog() == true)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Info, Properties.Resources.MsgCannotOperationForDisplayingAlarmDialog, Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Normal, "+追加終了(アラーム通知ダイアログ表示中)");
                return;
            }
            ServoAmp connectAmp = parameter as ServoAmp;
            // Only an amp that is still in offline mode can be connected here; a non-ServoAmp
            // argument or an amp already out of offline mode ends the command.
            if (connectAmp == null || connectAmp.IsOfflineMode == false)
            {
                P7Log.Print(P7LogTypes.Abnormal, "コンテキストメニュー:接続アンプ選択終了(引数の型が不一致)");
                return;
            }

            // 選択デバイスは、ドライブモニタ画面が出力中の場合は接続不可
            MonitorPageVm monitorPageVm = CurrentPageVm as MonitorPageVm;
            if (monitorPageVm != null && monitorPageVm.IsMeasuring == true)
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Info, Properties.Resources.MsgCannotMeasuring, Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:接続アンプ選択終了(モニタ画面で測定中)");
                return;
            }

            // A true result from CheckAndDisplayParameterOverrideMessage ends the command; the
            // message itself is shown inside that call.
            if (CheckAndDisplayParameterOverrideMessage(true, true, connectAmp))
            {
                return;
            }

            // 接続アンプ選択ダイアログ表示
            ConnectAmpSelectDialogVm showDlgVm = new ConnectAmpSelectDialogVm(connectAmp);
            // The dialog is modal, so DialogResult and SelectedAmp are read only after the user
            // closes it.
            ShowDialogWindow(showDlgVm);

            if (showDlgVm.DialogResult == false)
            {   // ダイアログがキャンセルされた場合は、他のアンプの接続も解除して終了する
                WelvarexManager.Instance.DisconnectOtherAmps();
                P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:接続アンプ選択終了(キャンセル)");
                return;
            }

            // SelectedAmp.Device is the physical amp whose identity is copied onto the offline amp
            // below; null means no matching amp was found.
            ServoAmp driveModule = showDlgVm.SelectedAmp.Device;
            if (driveModule == null)
            {// 接続可能なアンプを検出できなかった
                WelvarexManager.Instance.DisconnectOtherAmps();
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Info, Properties.Resources.MsgConnectProductTypeError, Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:接続アンプ選択終了(プロダクトコードが一致する接続可能なアンプを検出できなかった)");
                return;
            }

            ShowSplash(Properties.Resources.MsgConnectingDevice, null);

            // アンプに接続
            await Task.Run(() =>
            {
                // Runs off the UI thread so the splash shown above stays responsive during the
                // AccessAmpWaitTime pause.
                Thread.Sleep(AccessAmpWaitTime);
                return true;
            });

            // The offline amp takes the detected amp's product number, serial number, nickname and
            // protocol, and clearing IsOfflineMode is what lets IsOnline become true in the
            // polling loop below.
            connectAmp.UpdateForOffline(driveModule.ProductNo, driveModule.SerialNo, driveModule.NickName, false);
            connectAmp.ProtocolType = driveModule.ProtocolType;
            connectAmp.IsOfflineMode = false;

            // 接続処理はIFタスク、リトライ処理はアプリでやる
            await Task.Run(() =>
            {
                // Polls IsOnline once per second: waitCount goes 0..10 with a 1000 ms sleep each,
                // and the check with waitCount 11 gives up, so the timeout is about 11 seconds
                // plus the last check. The start time is taken so the splash can be kept up for a
                // minimum time.
                DateTime beforeTime = DateTime.Now;
                int waitCount = 0;
                while (true)
                {
                    if (connectAmp.IsOnline)
                    {
                        break;
                    }
                    else
                    {
                        if (waitCount > 10)
                        {
                            P7Log.Print(P7LogTypes.Abnormal, "制限時間内にオンラインにならなかった ProductNo:" + connectAmp.ProductNo
                                + ",Serial:" + connectAmp.SerialNo);
                            break;  // 規定回数繰り返しても接続しないならタイムアウトで終了
                        }
                        Thread.Sleep(1000);
                        waitCount++;
                    }
                }
                // Pads the wait to MinShowLoadSplashTime: if the amp was already online at the
                // first check (elapsed about 0 ms), the whole minimum is slept; if the loop
                // already took longer, nothing is added.
                TimeSpan connectTime = DateTime.Now - beforeTime;
                if (connectTime.TotalMilliseconds < MinShowLoadSplashTime)
                {
                    Thread.Sleep(MinShowLoadSplashTime - (int)connectTime.TotalMilliseconds);
                }
            });

            CloseSplash();

            // On timeout the amp is put back into offline mode before it is released and
            // disconnected, so it returns to the state it had before the command.
            if (!connectAmp.IsOnline)
            {
                connectAmp.IsOfflineMode = true;
                ConnectFailedAmpsReleaseExecution(new List<ServoAmp>() { connectAmp }, new List<ServoAmp>());
                connectAmp.DisConnected();
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.Info, Properties.Resources.MsgConnectAmpError, Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Abnormal, "コンテキストメニュー:接続アンプ選択(接続失敗)");
                return;
            }

            // Parameter data is registered for the newly connected amp, and an open user-parameter
            // page rebuilds its grid so it includes that data.
            WelvarexManager.Instance.AddAmpParameterDatas(connectAmp);
            (settingPageVm?.CurrentPageVm as ParameterSettings.UserParameterSettingPageVm)?.InitParameterDataGridItems();

            // 接続したのでアンプの接続状態に関わらずメッセージを変更する
            connectAmp.ConnectionChanged -= ConnectionChangedEventHandler;
            // Removing before adding keeps exactly one subscription when the same amp is connected
            // again; the direct calls with a null sender then apply the current connection and
            // servo state at once instead of waiting for the next event.
            connectAmp.ConnectionChanged += ConnectionChangedEventHandler;
            ConnectionChangedEventHandler(null, connectAmp);
            connectAmp.ServoChenged -= ServoChangedEventHandler;
            connectAmp.ServoChenged += ServoChangedEventHandler;
            ServoChangedEventHandler(null, connectAmp);
            // Connected, IsEnableNoneDevice and IsOfflineModeEnable depend on the connection
            // state, so the view is notified after the amp's state has changed; the settings page
            // gets its own copy of Connected.
            OnPropertyChanged(() => Connected);
            if (settingPageVm != null)
            {
                settingPageVm.Connected = Connected;
            }
            OnPropertyChanged(() => IsEnableNoneDevice);
            OnPropertyChanged(() => IsOfflineModeEnable);

            WelvarexManager.Instance.IsOfflineMode = false;
            // Closing is only called when the waveform measurement page is current, because of
            // short-circuit evaluation; Shown runs again only when Closing returns false.
            if (FunctionType == FunctionTypes.Logging && SubFunctionType == SubFunctionTypes.Measurement && CurrentPageVm.Closing(CloseReason.Succession) == false)
            {
                // 波形測定画面の場合は表示し直し
                CurrentPageVm.Shown();
            }
            if (FunctionType == FunctionTypes.DeviceInfo)
            {
                // デバイス情報画面の場合は表示し直し
                CurrentPageVm.Shown();
            }
            // Any other amps are disconnected on every exit after the dialog, both on success and
            // on the cancel and no-amp paths above.
            WelvarexManager.Instance.DisconnectOtherAmps();
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:接続アンプ選択終了");
        }

        /// <summary>
        /// バッテリリフレッシュを表示する
        /// </summary>
        /// <param name="parameter">対象のモータ</param>
        private void ExecuteContextBatteryRefreshCommand(object parameter)
        {
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:バッテリリフレッシュ開始");

            // A selected amp in EditDevices is required before anything else; if none is selected
            // the command ends before the argument is checked.
            ServoAmp amp = WelvarexManager.Instance.EditDevices.FirstOrDefault(d => d.IsSelected);

            if (amp == null)
            {
                P7Log.Print(P7LogTypes.Abnormal, "コンテキストメニュー:バッテリリフレッシュ終了");
                return;
            }

            Motor motor = parameter as Motor;
            if (motor == null)
            {
                P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:バッテリリフレッシュ終了(引数の型が不一致)");
                return;
            }
            // The dialog's amp is the motor's own parent from GetParent, not the selected amp
            // found above.
            ServoAmp servoAmp = WelvarexManager.Instance.GetParent(motor);

            BatteryRefreshDialogVm batteryRefreshDialogVm = new BatteryRefreshDialogVm()
            {
                Motor = motor,
                Amp = servoAmp,
            };

            ShowDialogWindow(batteryRefreshDialogVm);
            P7Log.Print(P7LogTypes.Normal, "コンテキストメニュー:バッテリリフレッシュ終了");
        }

        /// <summary>
        /// 原点オフセット（マルチターン）クリアのダイアログ表示を表示する
        /// </summary>
        /// <param name="sender"></param>
        private void ExecuteContextClearMultiTurnCommand(object sender)
        {
            Motor motor = sender as Motor;
            if (motor != null)
            {
                // Clearing happens only after the user answers Yes; if GetParent returns null, the
                // null-conditional gives null, which is not true, so the error message is shown
                // just as when ClearMultiTurn fails.
                if (MessageDialog.ShowDialog(MessageDialog.MessageTypes.Question, Properties.Resources.MsgPromptBeforeMultiTurn, Application.Current.MainWindow) == MessageBoxResult.Yes)
                {
                    // 原点オフセット（マルチターン）クリア
                    if (WelvarexManager.Instance.GetParent(motor)?.ClearMultiTurn() != true)
                    {
                        MessageDialogShow(Properties.Resources.MsgErrorMultiError, MessageDialog.MessageTypes.Info);
                    }
                }
            }
        }

        /// <summary>
        /// RTEXコマンドモニタ画面表示
        /// </summary>
        /// <param name="obj"></param>
        private void ExecuteShowRtexMonitorPageCommand(object obj)
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:RTEXコマンドモニタ開始");

            // RTEX command monitor belongs to the Monitor group, so on success it is remembered in
            // preMonitorFunc.
            if (ShowFunctionPage(new RTEXMonitor.RTEXMonitorPageVm()))
            {
                FunctionType = FunctionTypes.Monitor;
                SubFunctionType = SubFunctionTypes.RTEXMonitor;
                preMonitorFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:RTEXコマンドモニタ終了");
        }

        /// <summary>
        /// 周波数特性
        /// </summary>
        private async void ExecuteShowFrequencyCharacteristicPageCommand()
        {
            // Choosing the page that is already shown does not reload it; only FunctionType and
            // SubFunctionType are restored from the stored fields.
            if (FunctionType == FunctionTypes.Logging && SubFunctionType == SubFunctionTypes.FrequencyCharacteristic)
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
                return;
            }

            // Differing parameters are sent before the page opens; if sending fails, nothing is
            // logged or changed.
            if (await SendDiffParameters(SubFunctionTypes.FrequencyCharacteristic) == false)
            {   // 差分パラメータの送信に失敗
                return;
            }
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:周波数特性開始");
            // The page view model is created once and reused on later visits, so its graph state
            // survives switching pages; FFTServoChanged is subscribed only when it is created.
            if (loggingFrequencyCharacteristicPageVm == null)
            {
                loggingFrequencyCharacteristicPageVm = new LoggingFrequencyCharacteristicPageVm();
                loggingFrequencyCharacteristicPageVm.FrequencyGraph.FFTServoChanged -= FFTServoChanged;
                loggingFrequencyCharacteristicPageVm.FrequencyGraph.FFTServoChanged += FFTServoChanged;
            }

            if (ShowFunctionPage(loggingFrequencyCharacteristicPageVm))
            {
                FunctionType = FunctionTypes.Logging;
                SubFunctionType = SubFunctionTypes.FrequencyCharacteristic;
                preLoggingFunc = SubFunctionType;
            }
            else
            {
                // 波形測定画面と周波数特性画面を切り替える前に強制終了した
                ServoAmp servoAmp = DeviceList.Where(x => x.HasChildrenItem && x.IsSelected).FirstOrDefault() as ServoAmp;
                // If the selected amp (a tree item with children) has external servo on, control
                // moves to the waveform measurement page instead of restoring the previous
                // selection.
                if (servoAmp != null && servoAmp.IsExternalServoOn)
                {
                    ExecuteShowMesurementPageCommand();
                }
                else
                {
                    FunctionType = functionType;
                    SubFunctionType = subFunctionType;
                }
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:周波数特性終了");
        }

        /// <summary>
        /// ドライブレコーダの選択イベントを呼び出します
        /// </summary>
        private void ExecuteShowDriveRecorderPageCommand()
        {
            // Choosing drive recorder while it is already shown does not create a new page; it
            // switches the current page to its History tab at the stored historyIndex.
            if (FunctionType == FunctionTypes.Logging && SubFunctionType == SubFunctionTypes.DriveRecorder)
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;

                // 保存履歴へ移動
                DriveRecorderPageVm vm = CurrentPageVm as DriveRecorderPageVm;
                if (vm != null)
                {
                    vm.HistoryIndex = historyIndex;
                    vm.SelectedTabType = DriveRecorderPageVm.TabType.History;
                }
                
                return;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:ドライブレコーダー開始");

            if (ShowFunctionPage(new DriveRecorderPageVm()))
            {
                FunctionType = FunctionTypes.Logging;
                SubFunctionType = SubFunctionTypes.DriveRecorder;
                preLoggingFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }
            // 別機能から再度開いた場合は最後にいた保存履歴へ戻る際の情報を初期化
            historyIndex = -1;

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:ドライブレコーダー終了");
        }

        /// <summary>
        /// モニタ機能セーフティモニタ表示
        /// </summary>
        private void ExecuteShowSafetyMonitorPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティモニタ開始");

            // Same pattern as the other page commands: a new view model on each call, and the
            // Monitor group is remembered in preMonitorFunc on success.
            if (ShowFunctionPage(new SafetyMonitorPageVm()))
            {
                FunctionType = FunctionTypes.Monitor;
                SubFunctionType = SubFunctionTypes.SafetyMonitor;
                preMonitorFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティモニタ終了");
        }

        /// <summary>
        /// ロギング機能セーフティ波形測定表示
        /// </summary>
        private void ExecuteShowSafetyMeasurementPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティ波形測定開始");

            // Safety waveform measurement is in the Logging group, so success updates
            // preLoggingFunc rather than preMonitorFunc.
            if (ShowFunctionPage(new SafetyMeasurementPageVm()))
            {
                FunctionType = FunctionTypes.Logging;
                SubFunctionType = SubFunctionTypes.SafetyMeasurement;
                preLoggingFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティ波形測定終了");
        }

        /// <summary>
        /// ロギング機能セーフティドライブレコーダ表示
        /// </summary>
        private void ExecuteShowSafetyDriveRecorderPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティドライブレコーダ開始");

            // A fresh SafetyDriveRecorderPageVm is created on each call, and on success it is
            // remembered under the Logging group.
            if (ShowFunctionPage(new SafetyDriveRecorderPageVm()))
            {
                FunctionType = FunctionTypes.Logging;
                SubFunctionType = SubFunctionTypes.SafetyDriveRecorder;
                preLoggingFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:セーフティドライブレコーダ終了");
        }

        /// <summary>
        /// 劣化診断を表示します
        /// </summary>
        private void ExecuteShowDeteriorationDiagnosisPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:劣化診断開始");

            // Diagnosis is filed under the Monitor group, so success updates preMonitorFunc.
            if (ShowFunctionPage(new DiagnosisPageVm()))
            {
                FunctionType = FunctionTypes.Monitor;
                SubFunctionType = SubFunctionTypes.Diagnosis;
                preMonitorFunc = SubFunctionType;
            }
            else
            {
                FunctionType = functionType;
                SubFunctionType = subFunctionType;
            }
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:劣化診断終了");
        }

        #endregion

        /// <summary>
        /// デバイスツリーアイテムを初期化する
        /// </summary>
        private void InitDeviceTree(List<ServoAmp> dmDevList)
        {
            P7Log.Print(P7LogTypes.Normal, "InitDeviceTree開始");

            // A null list ends the method before numbering, so AddDeviceTree is not called and the
            // tree is left as it was.
            if (dmDevList == null)
            {
                P7Log.Print(P7LogTypes.Normal, "InitDeviceTree終了(デバイスリストにデータなし)");
                return;
            }
            //デバイスリストにあるドライバにシーケンシャル番号を振る
            int serialId = 0;
            // Amps get SequenceNo 0, 1, 2 and so on in EditDevices order; the post-increment gives
            // the first amp 0.
            foreach (ServoAmp servoAmp in WelvarexManager.Instance.EditDevices)
            {
                servoAmp.SequenceNo = serialId++;
            }
            AddDeviceTree();
            P7Log.Print(P7LogTypes.Normal, "InitDeviceTree終了");
        }

        /// <summary>デバイスツリーを更新する</summary>
        private void AddDeviceTree()
        {
            P7Log.Print(P7LogTypes.Normal, "AddDeviceTree開始");

            // Motor SequenceNo restarts at 0 for each amp: amps with 2 and 3 motors give motors
            // 0,1 and 0,1,2. Each motor also copies its amp's SeriesName.
            for (int serialId = 0; serialId < WelvarexManager.Instance.EditDevices.Count; serialId++)
            {
                WelvarexManager.Instance.EditDevices[serialId].IsExpanded = true;//ドライバツリー
                for (int motorId = 0; motorId < WelvarexManager.Instance.EditDevices[serialId].Childs.Count; motorId++)
                {

                    WelvarexManager.Instance.EditDevices[serialId].Childs[motorId].SequenceNo = motorId;

                    WelvarexManager.Instance.EditDevices[serialId].Childs[motorId].SeriesName
                        = WelvarexManager.Instance.EditDevices[serialId].SeriesName;
                    // ConnectionState is derived from IsOnline at the time of this call: Online
                    // when true, Offline otherwise.
                    WelvarexManager.Instance.EditDevices[serialId].Childs[motorId].ConnectionState =
                        WelvarexManager.Instance.EditDevices[serialId].Childs[motorId].IsOnline
                        ? ConnectionStatus.Online : ConnectionStatus.Offline;

                    ServoAmp servoAmp = WelvarexManager.Instance.EditDevices[serialId];
                    Motor motor = WelvarexManager.Instance.EditDevices[serialId].Childs[motorId];
                    // Removing the handler before adding it keeps one subscription per motor when
                    // the tree is rebuilt more than once.
                    motor.ServoStateChangeEvent -=
                        servoAmp.ServoStateChangeEventHandler;
                    motor.ServoStateChangeEvent +=
                        servoAmp.ServoStateChangeEventHandler;
                }
            }
            // The view is notified once, after every amp and motor has been updated, so the tree
            // is redrawn with the final values.
            OnPropertyChanged(() => DeviceList);

            P7Log.Print(P7LogTypes.Normal, "AddDeviceTree終了");
        }

        /// <summary>デバイスツリー先頭の子従を選択する</summary>
        private void SelectFirstMotorOnDeviceTree()
        {
            P7Log.Print(P7LogTypes.Normal, "SelectFirstMotorOnDeviceTree開始");
            // With no amps nothing is selected; otherwise the first amp must have at least one
            // child, since Childs[0] is read without a check.
            var firstDriveModule = WelvarexManager.Instance.EditDevices.FirstOrDefault();
            if (firstDriveModule != null)
            {
                firstDriveModule.IsSelected = true;
                firstDriveModule.Childs[0].IsSelected = true;
            }
            P7Log.Print(P7LogTypes.Normal, "SelectFirstMotorOnDeviceTree終了");
        }
    }
}
