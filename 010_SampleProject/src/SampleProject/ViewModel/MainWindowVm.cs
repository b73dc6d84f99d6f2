/*
 * Keeps the main window's device selection and application shutdown consistent with the state of
 * the servo amplifiers and the page on screen. Each new device-tree selection passes through the
 * SelectedDeviceItems setter. That setter either stores the selection and raises change notices
 * for the properties that depend on it, or calls CancelDeviceSelect and leaves the stored list as
 * it was. Window closing runs a fixed sequence of confirmations, saves and releases before it
 * disconnects the devices and ends logging. Log output switching and the handlers that move to
 * pages from device-tree notices share the same page commands and singleton managers.
 */
namespace SampleProject.ViewModel
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Linq;
    using System.Text;
    using System.Windows;
    using BlockEditor2.ViewModel;
    using ConetCommon;
    using SolveRex;
    using SolveRex.ViewModel;
    using MotorAutoSetup.ViewModel;
    using SampleProject.Model;
    using SampleProject.Model.Alarm;
    using SampleProject.Model.Device;
    using SampleProject.Model.Logs;
    using SampleProject.Model.Managers;
    using SampleProject.Properties;
    using SampleProject.Types.Enums;
    using SampleProject.UserControls.Pt7DeviceTree;
    using SampleProject.ViewModel.FrequencyCharacteristic;
    using SampleProject.ViewModel.Monitor;
    using SampleProject.ViewModel.SettingCommon;
    using SampleProject.ViewModel.TroubleShooting;

    public partial class MainWindowVm : WindowVmBase
    {
        #region プロパティ

        /// <summary>
        /// サーボアンプ一覧で選択したモータを取得・設定
        /// </summary>
        public List<IDeviceTreeItem> SelectedDeviceItems
        {
            get
            {
                // Returns the list last stored by the setter; a selection that the setter rejects
                // never reaches this field.
                return this.selectedDeviceItems;
            }

            // Works as a gate: each branch below either stores value in selectedDeviceItems or
            // returns without storing it, mostly after CancelDeviceSelect(value).
            set
            {
                // While the reset flag is set, every assignment is ignored and the stored list
                // stays unchanged.
                if (this.isResetDeviceSelection)
                {
                    // デバイスツリー上にチェックを入れているサーボアンプなくて派生製品種別の変更が必要な時はselectedDeviceItems更新をスキップして「自動調整タブ⇒サーボアンプ選択⇒派生製品種別変更禁止」の例外発生を回避する。
                    return;
                }

                // With no devices shown, the stored list becomes a new empty list and no change
                // notices are raised.
                if (this.DeviceList.Count == 0)
                {
                    // サーボアンプが表示されていなければ処理終了
                    this.selectedDeviceItems = new List<IDeviceTreeItem>();
                    return;
                }

                //「サーボON⇒選択対象追加」はできない
                if (this.DeviceList.Any(x => x is Motor && ((Motor)x).IsServoOn))
                {
                    // 選択対象が以前の選択対象のサブセットかどうかをチェック（追加・削除は関係なく選択対象が以前から増減しているならサブセットにならない）
                    var isNotSubset = this.selectedDeviceItems.Count != value.Count;
                    // isNotSubset is already true when the item counts differ, for example 3 items
                    // before and 2 after, and the deeper comparison is skipped; it only runs when
                    // the counts are equal.
                    if (!isNotSubset)
                    {
                        // Only ServoAmp entries are compared; if the number of amplifiers differs,
                        // the selection counts as changed.
                        List<IDeviceTreeItem> beforeAmpList = this.selectedDeviceItems.Where(x => x is ServoAmp).ToList();
                        List<IDeviceTreeItem> afterAmpList = value.Where(x => x is ServoAmp).ToList();

                        isNotSubset = beforeAmpList.Count != afterAmpList.Count;
                        if (!isNotSubset)
                        {
                            // アンプ数が一緒の場合は、中のモーター数も確認する
                            for (var i = 0; i < beforeAmpList.Count; i++)
                            {
                                // Amplifiers are matched by PIN rather than by reference, so a new
                                // list holding the same amplifier under a new object still
                                // matches; a PIN with no match marks a change.
                                var afterAmp = afterAmpList.Where(x => ((ServoAmp)x).PIN == ((ServoAmp)beforeAmpList[i]).PIN).FirstOrDefault();
                                if (afterAmp == null)
                                {
                                    isNotSubset = true;
                                    break;
                                }

                                // Two amplifiers that both have no children count as equal, and
                                // the loop moves on to the next amplifier.
                                if (beforeAmpList[i].Children == null && afterAmp.Children == null)
                                {
                                    continue;
                                }

                                // The Count() comparison is reached only when both child lists are
                                // non-null, because the first two tests and the both-null case
                                // above have already handled every null combination.
                                if ((beforeAmpList[i].Children != null && afterAmp.Children == null) ||
                                    (beforeAmpList[i].Children == null && afterAmp.Children != null) ||
                                    (beforeAmpList[i].Children.Count() != afterAmp.Children.Count()))
                                {
                                    isNotSubset = true;
                                    break;
                                }

                                // Each earlier motor must have a motor with the same SerialNo
                                // under the matching new amplifier; break leaves only this inner
                                // loop, but isNotSubset is never set back to false afterwards.
                                foreach (var t in beforeAmpList[i].Children)
                                {
                                    var beforeMotor = t as Motor;
                                    if (!afterAmp.Children.Any(x => ((Motor)x).SerialNo == beforeMotor.SerialNo))
                                    {
                                        isNotSubset = true;
                                        break;
                                    }
                                }
                            }
                        }
                    }

                    // サブセットと認められないなら（入力値が以前の選択対象の集合に含まれないなら）、
                    // 「サーボON⇒選択対象追加」=【不正】
                    this.CancelDeviceSelect(value);
                    // The selection is cancelled while any motor is servo-on, even when nothing
                    // changed, and these notices make the view read the stored values again.
                    this.OnPropertyChanged(() => this.SelectedDeviceItems);
                    this.OnPropertyChanged(() => this.TargetMotor);
                    this.OnPropertyChanged(() => this.IsEnableTrialRunPanel);

                    // The servo-on message appears only when the requested set differs from the
                    // stored one; an unchanged set is restored without a dialog.
                    if (isNotSubset)
                    {
                        // サーボオン状態のサーボパックを選択するかデバイスツリー上にチェックを入れているサーボパックなくて派生製品種別が変更されたらメッセージ表示
                        MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgServoOnChangeDevice, Application.Current.MainWindow);
                    }

                    // Servo-on handling ends here, so none of the page checks below run while any
                    // motor is servo-on.
                    return;
                }

                // Stays OK unless a branch below calls Shown on the current page and copies its
                // ShownResult.
                ShownResult result = ShownResult.OK;

                // Selected amplifiers are checked items that have children; two or more cause a
                // cancel.
                IEnumerable<IDeviceTreeItem> selectedAmpItem = this.DeviceList.Where(x => x.HasChildrenItem && x.IsSelected == true);
                if (selectedAmpItem.Count() > 1)
                {
                    // 複数台のサーボアンプを選択 = 【不正】
                    this.CancelDeviceSelect(value);
                    return;
                }
                else if (selectedAmpItem.Count() == 0)
                {
                    // With no amplifier selected, the method returns without cancelling, without
                    // storing and without raising notices.
                    return;
                }

                // Branches below set this flag instead of returning, and it is checked together
                // with result at the end.
                var isRejected = false;

                // 自動調整画面で対象モータが、A6対象⇔A7対象を跨ぐような選択
                if (this.FunctionType == FunctionTypes.Adjustment && selectedAmpItem.Any())
                {
                    // Handles a selection that moves between an A6 and an A7 amplifier, detected
                    // by comparing the product number's series with the current IsSelectedA6 flag.
                    ServoAmp selectedAmp = selectedAmpItem.First() as ServoAmp;
                    if (selectedAmp != null)
                    {
                        if (SeriesInfo.Instance.IsA6(selectedAmp.ProductNo) != this.IsSelectedA6)
                        {
                            // Keeps the current sub-function so the code can tell afterwards
                            // whether ExecuteSelectAdjustmentGroupCommand switched pages.
                            SubFunctionTypes beforeSubFunctionType = this.SubFunctionType;
                            switch (beforeSubFunctionType)
                            {
                                // オートゲインチューニングは強制で終了させる
                                case SubFunctionTypes.GainTuning:
                                    // A true result from Closing is handled as a refusal here and
                                    // in every branch below, and the selection is cancelled.
                                    if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                                    {
                                        this.CancelDeviceSelect(value);
                                        return;
                                    }

                                    break;

                                // マニュアルチューニングA7では、A6／A7を跨ぐデバイス選択を不可とする
                                case SubFunctionTypes.ManualTuning:
                                    // Manual tuning always refuses a selection that crosses the
                                    // A6/A7 series and shows a message.
                                    this.CancelDeviceSelect(value);
                                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, Resources.MsgErrorDeviceChangedA7GainTuning, Application.Current.MainWindow);
                                    return;
                            }

                            // サブ機能を切り替えることで画面遷移を継続させる
                            this.ExecuteSelectAdjustmentGroupCommand();
                            // If the group command moved to another sub-function, the selection is
                            // stored with only two notices and without calling Shown; otherwise it
                            // is cancelled and IsSelectedA6 is inverted.
                            if (this.SubFunctionType != beforeSubFunctionType)
                            {
                                this.selectedDeviceItems = value;
                                this.OnPropertyChanged(() => this.SelectedDeviceItems);
                                this.OnPropertyChanged(() => this.TargetMotor);
                                return;
                            }

                            this.CancelDeviceSelect(value);
                            this.IsSelectedA6 = !this.IsSelectedA6;
                            return;
                        }
                    }
                }

                // ユーザーパラメータ表示中にEtherCATタブもしくはLimit機能切り替えタブもしくは外部入力パターンタブが表示されいるとき。
                if (this.FunctionType == FunctionTypes.UserParameterSetting && value.Count > 0 &&
                    ((this.CurrentTabType == PageTypes.EtherCATObject && !this.IsEtherCATEnable) ||
                     (this.CurrentTabType == PageTypes.BlockEditor && !this.IsBlockEditorEnable) ||
                     (this.CurrentTabType == PageTypes.AnalogInputPattern && !this.IsAnalogAdjustmentEnable)))
                {
                    // コンボボックスとコマンドだと何故か違う玩具が選択されイベントが発生するので、直接ExecuteTabClickCommandを呼びます。
                    this.ExecuteTabClickCommand(PageTypes.UserParameter);
                    // The selection is rejected if the tab switch did not leave the page on
                    // UserParameter.
                    isRejected = this.CurrentTabType != PageTypes.UserParameter;
                }
                else if (this.FunctionType == FunctionTypes.Monitor && this.SubFunctionType == SubFunctionTypes.RTEXMonitor && !this.IsRtexEnable)
                {
                    // 現在表示中のタブが「条件測定グラフ」で、RTEX機能設定が無効の場合、
                    // 監視タブに遷移する
                    this.ExecuteSelectMonitorGroupCommand();
                    // The selection is rejected if the page is still on the RTEX monitor after the
                    // group command.
                    isRejected = this.SubFunctionType == SubFunctionTypes.RTEXMonitor;
                }
                else if (this.FunctionType == FunctionTypes.Logging && this.CurrentPageVm != null)
                {
                    // Logging measurement closes the current page, then shows it again for the new
                    // device and takes its ShownResult.
                    if (this.SubFunctionType == SubFunctionTypes.Measurement)
                    {
                        // ロギング計測
                        if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                        {
                            this.CancelDeviceSelect(value);
                            return;
                        }

                        this.CurrentPageVm.Shown();
                        result = this.CurrentPageVm.ShownResult;
                    }
                    else if (this.SubFunctionType == SubFunctionTypes.FrequencyCharacteristic && this.CurrentPageVm != null)
                    {
                        // ロギング周波数特性
                        // 変更されたのがAMP以下の場合は処理を行っていいるかを判断
                        ServoAmp selectedAmp = selectedAmpItem.Where(a => a is ServoAmp).FirstOrDefault() as ServoAmp;

                        // 選択されているサーボアンプを示すモータと比較
                        if (!value.Contains(this.loggingFrequencyCharacteristicPageVm.SelectedAmp))
                        {
                            // Runs only when the new selection does not contain the amplifier held
                            // by the frequency page; the close and parameter checks run only if
                            // that amplifier is still in the device list, but Shown runs in both
                            // cases.
                            if (this.DeviceList.Contains(this.loggingFrequencyCharacteristicPageVm.SelectedAmp))
                            {
                                if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                                {
                                    this.CancelDeviceSelect(value);
                                    return;
                                }

                                // デバイス選択を変更したのでパラメータは正規化するためすべて再取得
                                if (this.CheckAndDisplayParameterOverrideMessage(true, false, selectedAmp))
                                {
                                    // A true result from the parameter override check cancels the
                                    // selection before the page is shown again.
                                    this.CancelDeviceSelect(value);
                                    return;
                                }
                            }

                            this.CurrentPageVm.Shown();
                            result = this.CurrentPageVm.ShownResult;
                        }
                    }
                }
                else if (this.FunctionType == FunctionTypes.Monitor)
                {
                    // 監視画面
                    if (this.SubFunctionType == SubFunctionTypes.UserMonitor)
                    {
                        // The user monitor page does not go through Closing or Shown; SetDevice
                        // receives the first child item, which is null when only an amplifier is
                        // selected, and a false return rejects the selection.
                        if (this.CurrentPageVm is MonitorPageVm)
                        {
                            // 親に対して選択を検知したら無視する
                            IDeviceTreeItem device = value.Where(x => x.DeviceTreeItemTypes == DeviceTreeItemTypes.Child).FirstOrDefault();
                            isRejected = !((MonitorPageVm)this.CurrentPageVm).SetDevice(device);
                        }
                    }
                    else if (this.CurrentPageVm != null)
                    {
                        // Other monitor pages follow the same close-then-show steps as the generic
                        // case.
                        if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                        {
                            isRejected = true;
                        }
                        else
                        {
                            this.CurrentPageVm.Shown();
                            result = this.CurrentPageVm.ShownResult;
                        }
                    }
                }
                else if (this.FunctionType == FunctionTypes.Adjustment)
                {
                    // 調整画面
                    ServoAmp selectedAmp = selectedAmpItem.Where(a => a is ServoAmp).FirstOrDefault() as ServoAmp;

                    // With no current page, the adjustment branch does nothing and the selection
                    // is stored with result still OK.
                    if (this.CurrentPageVm != null)
                    {
                        if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                        {
                            isRejected = true;
                        }
                        else
                        {
                            if (this.CheckAndDisplayParameterOverrideMessage(true, false, selectedAmp))
                            {
                                isRejected = true;
                            }
                            else
                            {
                                // In offline mode, gain tuning and AI adjustment switch to the A6
                                // auto-adjustment page instead of showing the current page again.
                                if (this.IsOfflineModeEnable &&
                                    (this.SubFunctionType == SubFunctionTypes.GainTuning ||
                                     this.SubFunctionType == SubFunctionTypes.AIAdjustment))
                                {
                                    ExecuteShowAutoAdjustmentA6PageCommand();
                                    // The selection is rejected if the page switch did not reach
                                    // AutoAdjustmentA6.
                                    isRejected = this.SubFunctionType != SubFunctionTypes.AutoAdjustmentA6;
                                }
                                else
                                {
                                    this.CurrentPageVm.Shown();
                                    result = this.CurrentPageVm.ShownResult;
                                }
                            }
                        }
                    }
                }
                else if (this.CurrentTabType == PageTypes.CommunicationParameter &&
                    !this.IsRtexEnable)
                {
                    // 通信関連パラメータ表示中にRTEX機能無効されたとき、ユーザーパラメータページに戻す
                    // コンボボックスとコマンドだと何故か違う玩具が選択されイベントが発生するので、直接ExecuteTabClickCommandを呼びます。
                    this.ExecuteTabClickCommand(PageTypes.UserParameter);
                    // The selection is rejected if the switch back to the user parameter tab did
                    // not happen.
                    isRejected = this.CurrentTabType != PageTypes.UserParameter;
                }
                else if (this.CurrentPageVm != null)
                {
                    // 基本、画面公開時の通信等の動作をするものは
                    // 「this.CurrentPageVm.Shown()」処理内で行う。
                    if (this.CurrentPageVm.Closing(CloseReason.DeviceChanged))
                    {
                        isRejected = true;
                    }
                    else
                    {
                        // The generic path takes the page's ShownResult, so a page that cannot
                        // talk to the new device can reject the selection through the check below.
                        this.CurrentPageVm.Shown();
                        result = this.CurrentPageVm.ShownResult;
                    }
                }

                // 通信不可
                if (result != ShownResult.OK)
                {
                    // A result without a case below keeps string.Empty, and the dialog is still
                    // shown.
                    string message = string.Empty;

                    switch (result)
                    {
                        case ShownResult.NOT_ETHERCAT:
                            message = Resources.MsgShownResultNotEtherCat;
                            break;
                        case ShownResult.NOT_RTEX:
                            message = Resources.MsgShownResultNotRtex;
                            break;
                        case ShownResult.NOT_ANALOG:
                            message = Resources.MsgShownResultNotAnalog;
                            break;
                        case ShownResult.IS_SERVOON:
                            message = Resources.MsgErrorServoOnForExternalInput;
                            break;
                        default:
                            break;
                    }

                    MessageDialog.ShowDialog(MessageDialog.MessageTypes.Information, message, Application.Current.MainWindow);
                }

                // A non-OK result and a rejection from a branch both end in the same cancel, so
                // the dialog above, when shown, comes before the selection is cancelled.
                if (result != ShownResult.OK || isRejected)
                {
                    // 通信不可、もしくは画面切り替えができない場合は、サーボアンプ（HTTP）選択を取り消し
                    this.CancelDeviceSelect(value);
                    return;
                }

                // Storing the selection and then raising these notices makes bindings re-read
                // TargetMotor and the feature flags that depend on the selected device.
                this.selectedDeviceItems = value;
                this.OnPropertyChanged(() => this.SelectedDeviceItems);
                this.OnPropertyChanged(() => this.TargetMotor);

                // 試運転パネル表示判定
                this.OnPropertyChanged(() => this.IsEnableTrialRunPanel);

                // ボタン・タブ表示切り替え
                this.OnPropertyChanged(() => this.IsRtexEnable);
                this.OnPropertyChanged(() => this.IsEtherCATEnable);
                this.OnPropertyChanged(() => this.IsAnalogEnable);
                this.OnPropertyChanged(() => this.IsOfflineModeEnable);
                this.OnPropertyChanged(() => this.IsAnalogAdjustmentEnable);

                // ソフトウェアリセット
                this.OnPropertyChanged(() => this.IsEnableTroubleShooting);

                // リニアモータ初期化調整
                this.OnPropertyChanged(() => this.IsEnableLinearMotorInitialAdjustment);

                // BlockEditor,ファンクションブロックエディタボタン
                this.OnPropertyChanged(() => this.IsBlockEditorEnable);
            }
        }

        // サーボアンプあるいはモータのどちらかしか選択育はできない前提
        public Motor TargetMotor
        {
            // Uses the first stored item whose IsSelected is true. An amplifier gives its first
            // motor in Childs, a motor gives itself, and any other item type gives null through
            // the as casts.
            get
            {
                Motor motor = null;
                var targetModel = this.SelectedDeviceItems.Where(d => d.IsSelected == true).FirstOrDefault();
                if (targetModel == null)
                {
                    return null;
                }

                var target = targetModel as ServoAmp;
                if (target == null)
                {
                    motor = targetModel as Motor;
                }
                else
                {
                    // Relies on the selected amplifier having at least one motor in Childs.
                    motor = target.Childs[0];
                }

                return motor;
            }
        }

        /// <summary>
        /// Makerメニューの表示状態をVisibilityで取得
        /// </summary>
        public System.Windows.Visibility IsMaker
        {
            get
            {
                // The Maker menu is Visible only in maker mode and Collapsed otherwise.
                if (!SampleProject.Model.Managers.PanatermManager.Instance.IsMakerMode)
                {
                    //Makerメニューはデフォルト非表示
                    return System.Windows.Visibility.Collapsed;
                }

                return System.Windows.Visibility.Visible;
            }
        }

        public bool IsSelectedA6
        {
            get
            {
                // Compared in the SelectedDeviceItems setter with the series of the selected
                // amplifier to detect a move between A6 and A7.
                return this.isSelectedA6;
            }

            set
            {
                this.isSelectedA6 = value;
                this.OnPropertyChanged(() => this.IsSelectedA6);
            }
        }
        #endregion

        /// <summary>
        /// ログ出力状態を取得・設定
        /// </summary>
        public bool IsLogOutput
        {
            // Has no backing field; it reads and writes the flag held by WelvarexManager.
            get => WelvarexManager.Instance.IsLogOutput;
            set    // ログ出力の状態が、現在のものと異なる場合のみ、実処理
            {
                // Assigning the current value does nothing, so logging is not restarted and the
                // settings are not saved again.
                if (value == WelvarexManager.Instance.IsLogOutput)
                {
                    return;
                }

                // Order: the manager flag, then the change notice, then starting or ending the log
                // with the current log settings and path, then saving.
                WelvarexManager.Instance.IsLogOutput = value;

                this.OnPropertyChanged(() => this.IsLogOutput);

                // ログ出力状態の変更
                if (WelvarexManager.Instance.IsLogOutput)
                {
                    P7Log.StartLog(P7LogSettings.Instance.LogLevel, P7LogSettings.Instance.LogTypeSettings, AppPath.Instance.LogPath);
                }
                else
                {
                    P7Log.EndLog();
                }

                // アプリケーション設定ファイル保存(ログ出力とMON出力用)
                AppSettings appsetting = AppSettings.Instance;
                // The setting is stored as an integer, 1 for on and 0 for off.
                appsetting.IsLogOutput = value == true ? 1 : 0;
                appsetting.Save();
            }
        }

        /// <summary>
        /// ログ出力がオンのときのコマンド
        /// </summary>
        public DelegateCommand LogOutputOnCommand { get; set; }

        /// <summary>
        /// ログ出力がオフのときのコマンド
        /// </summary>
        public DelegateCommand LogOutputOffCommand { get; set; }

        /// <summary>
        /// デバイスツリーの状態
        /// </summary>
        public DeviceTreeState DeviceTreeState
        {
            get => this.deviceTreeState;
            set
            {
                // Stores the tree state and notifies the view; there is no check for an unchanged
                // value.
                this.deviceTreeState = value;
                OnPropertyChanged(() => this.DeviceTreeState);
            }
        }

        /// <summary>
        /// 展開されているサーボアンプがあるかどうかを確認し、戻り値でbool形で返却する。
        /// </summary>
        public bool IsOpenAllMotorExpand
        {
            get
            {
                // Computed on each read, so OnPropertyChangedMotorExpand must be called whenever
                // an amplifier is expanded or collapsed for the view to update.
                return WelvarexManager.Instance.EditDevices.Any(d => d.IsExpanded);
            }
        }

        /// <summary>
        /// MessageDialogを表示する
        /// </summary>
        /// <param name="message">表示するメッセージ文字列</param>
        /// <param name="type">MessageTypesの列挙型</param>
        /// <param name="culutureId">Messageboxの言語</param>
        /// <returns>MessageBoxResult</returns>
        public virtual MessageBoxResult ShowMessageDialog(string message, MessageDialog.MessageTypes type, int culutureId = 0)
        {
            // Passes default button and icon values and an empty string, then activates the main
            // window again after the dialog closes.
            MessageBoxResult result = MessageDialog.ShowDialog(type, message, Application.Current.MainWindow, default(MessageDialog.DefaultButton), string.Empty, default(MessageDialog.MessageBoxIcon), culutureId);
            Application.Current.MainWindow.Activate();
            return result;
        }

        /// <summary>
        /// モータ展開通知
        /// </summary>
        public void OnPropertyChangedMotorExpand()
        {
            // Tells the view to read IsOpenAllMotorExpand again.
            this.OnPropertyChanged(() => this.IsOpenAllMotorExpand);
        }

        /// <summary>
        /// View側の動作設定が必要なデータを初期化する場合には初期化処理後にこのメソッドを呼び出す。
        /// </summary>
        /// <remarks>
        /// View側での設定はMainWindow::InitializeComponent();前に設定が終わっていないと機能しない場合がある為、
        /// モデル側など他の画面を開きたい場合などではコントロール生成が完了した後にパネルを開く様にする。
        /// </remarks>
        public override void Shown()
        {
            // ウェイクアップダイアログの表示
            this.ShowWakeupDialog();
        }

        /// <summary>
        /// 画面を閉じる際の処理。
        /// </summary>
        /// <param name="e">キャンセルイベント引数</param>
        public override void Closing(CancelEventArgs e)
        {
            // プロジェクトファイルを閉じる
            if (!this.CanCloseProject())
            {
                // If the project cannot be closed, the window close is cancelled before any
                // confirmation is shown.
                e.Cancel = true;
                return;
            }

            // アラーム・警告が発生しているかどうかを調べるフラグ
            StringBuilder sb = new StringBuilder();
            // Collects one line for each device with a non-zero alarm or warning count,
            // Resources.Dot followed by DisplayPIN, and inserts them into the confirmation text.
            bool alarm = false;
            foreach (var m in WelvarexManager.Instance.EditDevices)
            {
                if (m.AlarmCount != 0 || m.WarningCount != 0)
                {
                    sb.AppendLine(Resources.Dot + m.DisplayPIN);
                    alarm = true;
                }
            }

            MessageBoxResult messageBoxResult;

            if (alarm)
            {
                // アラーム・警告ありの場合
                messageBoxResult = MessageDialog.ShowDialog(
                                    SolveRex.MessageDialog.MessageTypes.YesNo,
                                    string.Format(Resources.MsgClosingWithAlarm, sb),
                                    Application.Current.MainWindow);
            }
            else
            {
                // アラーム・警告なしの場合
                messageBoxResult = MessageDialog.ShowDialog(
                                    SolveRex.MessageDialog.MessageTypes.YesNo,
                                    Resources.MsgCloseConfirm,
                                                         Application.Current.MainWindow);                
            }

            // Answering No cancels the close and leaves everything connected.
            if (messageBoxResult == MessageBoxResult.No)
            {
                e.Cancel = true;
                return;
            }

            //  サーボパラメータの保存
            bool paramChanged = false;
            // The write prompt appears if at least one device is connected and has modified
            // parameters.
            foreach (var amp in WelvarexManager.Instance.EditDevices)
            {
                if (amp.ConnectionState == ConnectionStatus.Connected && amp.IsModified)
                {
                    paramChanged = true;
                }
            }

            // The prompt needs the settings page and its write command to exist; answering No
            // continues closing without writing.
            if (paramChanged && this.settingPageVm != null && null != this.settingPageVm.ParameterWriteCommand)
            {
                var saveResult = MessageDialog.ShowDialog(
                            SolveRex.MessageDialog.MessageTypes.YesNo,
                            Resources.MsgWriteParameterConfirm,
                            Application.Current.MainWindow);

                if (saveResult == MessageBoxResult.Yes)
                {
                    this.settingPageVm?.ParameterWriteCommand.Execute(null);
                }
            }

            // プロジェクトファイルの保存
            if (!this.ConfirmSaveProjectFile())
            {
                // This is the last point where the close can be cancelled; every step after it
                // runs regardless of result.
                e.Cancel = true;
                return;
            }

            // アプリケーション設定ファイル読込
            AppSettings appsetting = AppSettings.Instance;
            // A settings read failure only shows a message, and closing continues; amplifiers are
            // released only when loading succeeds and AmpExecutionInfos is not null.
            if (!appsetting.Load())
            {
                MessageDialog.ShowDialog(
                            MessageDialog.MessageTypes.Information,
                            Resources.MsgErrorCannotReadAppSettingsFile,
                            Application.Current.MainWindow);
            }
            else
            {
                // リリースデバイスがあったらリリース処理を行ってから終了する。
                if (appsetting.AmpExecutionInfos != null)
                {
                    WelvarexManager.Instance.ReleaseAllAmpExecution(appsetting);
                }
            }

            // The page's Closing result is ignored here, because the application is exiting.
            if (this.CurrentPageVm != null)
            {
                // 各種ページの閉じるタイミングのイベントを可能な場合
                this.CurrentPageVm.Closing(CloseReason.ExitAppcaition);
            }

            // HTTP
            this.DisconnectAllDevices();
            // Devices are disconnected first, then the mock process is stopped, and logging ends
            // last so that the final line is written.
            MockManager.Instance.ExitMockProcess();

            P7Log.Print(P7LogTypes.Normal, "WELVAREXを終了します。", 1);

            P7Log.EndLog();
        }

        /// <summary>
        /// デバイスツリー表示パラメータ通知を実行する。
        /// </summary>
        /// <param name="sender">センダー</param>
        /// <param name="e">イベント引数</param>
        private void CallScrollRelatedParameter(object sender, EventArgs e)
        {
            // Acts only on SolutionParameterEventArgs; it moves to the user parameter tab of the
            // setting function if needed, then shows the parameter named by the id.
            if (e is SolutionParameterEventArgs args)
            {
                // 関連パラメータある場合に設定画面移動
                if (this.FunctionType != FunctionTypes.UserParameterSetting || this.CurrentTabType != PageTypes.UserParameter)
                {
                    this.ExecuteTabClickCommand(PageTypes.UserParameter);
                }

                this.settingPageVm.ShowSolutionParameter(args.SolutionParameterId);

                P7Log.Print(P7LogTypes.Normal, "デバイスツリー:アラーム通知(設定画面該当パラメータを表示)", 1);
            }
        }

        /// <summary>
        /// ドライブレコーダーヘの遷移。
        /// </summary>
        /// <param name="sender">センダー</param>
        /// <param name="e">イベント引数</param>
        private void CallMoveDriveRecorder(object sender, EventArgs e)
        {
            if (e is DriveRecorderEventArgs args)
            {
                // The index from the notice is stored in historyIndex before the drive recorder
                // page command runs.
                this.historyIndex = args.Index;
                this.ExecuteShowDriveRecorderPageCommand();

                P7Log.Print(P7LogTypes.Normal, "デバイスツリー:アラーム通知(ドラレコ画面遷移)", 1);
            }
        }

        /// <summary>
        /// 劣化診断画面ヘの遷移。
        /// </summary>
        /// <param name="sender">センダー</param>
        /// <param name="e">イベント引数</param>
        private void CallMoveDeteriorationDiagnosis(object sender, EventArgs e)
        {
            // Does not inspect the event arguments; any notice moves to the deterioration
            // diagnosis page and is logged.
            this.ExecuteShowDeteriorationDiagnosisPageCommand();

            P7Log.Print(P7LogTypes.Normal, "デバイスツリー:アラーム通知(劣化診断画面遷移)", 1);
        }
    }
}
