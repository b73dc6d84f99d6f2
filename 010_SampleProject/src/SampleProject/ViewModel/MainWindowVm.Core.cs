/*
 * Holds the main window's state: the active function and sub-function, the parameter tab, the amps
 * and motors in the device tree, and whether the project has unsaved changes. Commands built in
 * the constructor route ribbon, tab and context-menu actions into Execute methods. Each page
 * switch here goes through ShowFunctionPage: it asks the current page to close, navigates, calls
 * Shown, and only then lets the caller commit FunctionType and SubFunctionType; on failure the
 * caller re-sets the old values so the selection reverts. Amp events are marshalled to the UI
 * dispatcher before notifying. A ProjectFile snapshot taken after loading or saving is compared
 * with a freshly built one to detect unsaved changes.
 */
namespace SampleProject.ViewModel
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Text;
    using System.Threading.Tasks;
    using System.Windows;
    using SolveRex;
    using SolveRex.ViewModel;
    using SampleProject.Model;
    using SampleProject.Model.DeviceInformation;
    using SampleProject.Model.Device;
    using SampleProject.Model.Logs;
    using SampleProject.Model.Managers;
    using SampleProject.Model.ParameterSettings;
    using SampleProject.Model.ProjectFile;
    using SampleProject.Properties;
    using SampleProject.Types.Enums;
    using SampleProject.UserControls.Pt7DeviceTree;
    using SampleProject.ViewModel.A6Tuning;
    using SampleProject.ViewModel.A7PostAutoTuning;
    using SampleProject.ViewModel.Alarm;
    using SampleProject.ViewModel.AmpConnect;
    using SampleProject.ViewModel.FrequencyCharacteristic;
    using SampleProject.ViewModel.Monitor;
    using SampleProject.ViewModel.Pages;
    using SampleProject.ViewModel.SafetySettings;
    using SampleProject.ViewModel.SettingCommon;

    /// <summary>
    /// MainWindowVM(状態・コマンド・機能ページの切替え)
    /// </summary>
    public partial class MainWindowVm : WindowVmBase
    {
        #region 定数
        /// <summary>アンプへのアクセス後の待ち時間(ms)</summary>
        private const int AccessAmpWaitTime = 500;

        /// <summary>読込スプラッシュの最短表示時間(ms)</summary>
        private const int MinShowLoadSplashTime = 1000;

        /// <summary>保存できるパスの最大長</summary>
        private const int MaxPathLength = 259;

        /// <summary>プロジェクトファイルのフィルタ</summary>
        private const string ProjectFileFilter = "Project file (*.prj7)|*.prj7";
        #endregion

        #region フィールド
        /// <summary>
        /// The confirmed device tree selection. CancelDeviceSelect restores IsSelected from this
        /// list, and DeleteDeviceTreeAndPage replaces it with an empty list rather than clearing it
        /// in place.
        /// </summary>
        private List<IDeviceTreeItem> selectedDeviceItems = new List<IDeviceTreeItem>();
        /// <summary>
        /// Raised only while CancelDeviceSelect rewrites IsSelected on every tree item, so code
        /// reacting to selection changes can tell a restore from a user click.
        /// </summary>
        private bool isResetDeviceSelection;
        private bool isSelectedA6;
        private bool isOpenTrialRunPanel;
        /// <summary>
        /// Becomes Disabled whenever SetDeviceTreeState finds any amp with servo on, and Normal
        /// otherwise.
        /// </summary>
        private DeviceTreeState deviceTreeState = DeviceTreeState.Normal;
        private FunctionTypes functionType = FunctionTypes.ParameterSetting;
        private SubFunctionTypes subFunctionType = SubFunctionTypes.UserMonitor;
        /// <summary>
        /// The last monitor sub-function that opened successfully. ExecuteSelectMonitorGroupCommand
        /// reopens it when the Monitor group is chosen again.
        /// </summary>
        private SubFunctionTypes preMonitorFunc = SubFunctionTypes.UserMonitor;
        /// <summary>
        /// The last logging sub-function that opened successfully. ExecuteShowMesurementPageCommand
        /// sets it to Measurement, and ExecuteSelectLoggingGroupCommand falls back to Measurement
        /// for any value it does not list.
        /// </summary>
        private SubFunctionTypes preLoggingFunc = SubFunctionTypes.Measurement;
        private PageTypes currentTabType = PageTypes.UserParameter;
        /// <summary>
        /// Created lazily on the first non-BlockEditor tab click and reused afterwards, so the
        /// parameter page keeps its state between function switches. It is set to null when the
        /// device tree is deleted.
        /// </summary>
        private SettingPageVm settingPageVm;
        /// <summary>
        /// While this is non-null, its FrequencyGraph.FFTServoChanged event is subscribed to
        /// FFTServoChanged. ReleaseVmInstance unsubscribes before dropping the reference.
        /// </summary>
        private LoggingFrequencyCharacteristicPageVm loggingFrequencyCharacteristicPageVm;
        private int historyIndex = -1;
        /// <summary>
        /// The path used by the plain save. It is reset to empty when the device tree is deleted
        /// and set only after a save succeeds.
        /// </summary>
        private string selectedFilePath = string.Empty;
        /// <summary>
        /// A snapshot of the project as last loaded or saved. ConfirmSaveProjectFile compares it
        /// with CreateProjectFile() to decide whether to warn about discarding changes. A null
        /// snapshot always counts as changed.
        /// </summary>
        private ProjectFile backupProjectFile;
        private bool readParameterDailogResult;
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MainWindowVm()
        {
            this.OpenFileCommand = new DelegateCommand(() => this.OpenFileCommandExcute());
            this.SaveFileCommand = new DelegateCommand(this.ExecuteSaveFileCommand, this.CanExecuteSaveFileCommand);
            this.SaveFileAsCommand = new DelegateCommand(this.ExecuteSaveFileAsCommand, this.CanExecuteSaveFileAsCommand);
            this.ContextViewPanelCommand = new DelegateCommand(this.ExecuteContextViewPanelCommand);
            this.ContextChangeNameCommand = new DelegateCommand(this.ExecuteContextChangeNameCommand);
            this.ContextBatteryRefreshCommand = new DelegateCommand(this.ExecuteContextBatteryRefreshCommand);
            this.ContextClearMultiTurnCommand = new DelegateCommand(this.ExecuteContextClearMultiTurnCommand);
            this.ConnectAmpSelectDialogCommand = new DelegateCommand(this.ExecuteConnectAmpSelectDialogCommand);
            this.ShowAlarmAndWarningDialogCommand = new DelegateCommand(this.ExecuteShowAlarmAndWarningDialogCommand);
            // The trial run panel receives this same command instance, so the alarm dialog opens
            // the same way from the panel and from the main window.
            this.TrialRunPanelVm.ShowAlarmAndWarningDialogCommand = this.ShowAlarmAndWarningDialogCommand;
            // The tab buttons pass their PageTypes as the command parameter. A null or
            // non-PageTypes parameter fails the pattern match, and the click is ignored.
            this.TabClickCommand = new DelegateCommand(parameter =>
            {
                if (parameter is PageTypes type)
                {
                    this.ExecuteTabClickCommand(type);
                }
            });
            this.SelectMonitorGroupCommand = new DelegateCommand(() => this.ExecuteSelectMonitorGroupCommand());
            this.SelectAdjustmentGroupCommand = new DelegateCommand(() => this.ExecuteSelectAdjustmentGroupCommand());
            this.SelectLoggingGroupCommand = new DelegateCommand(() => this.ExecuteSelectLoggingGroupCommand());
            this.ShowDeviceInfoPageCommand = new DelegateCommand(() => this.ExecuteShowDeviceInfoPageCommand());
            this.ShowTrialRunPageCommand = new DelegateCommand(() => this.ExecuteShowTrialRunPageCommand());
            this.ShowMonitorPageCommand = new DelegateCommand(() => this.ExecuteShowMonitorPageCommand());
            // Passed as a method group because the handler takes the command parameter.
            // ExecuteSelectMonitorGroupCommand calls it directly with null.
            this.ShowRtexMonitorPageCommand = new DelegateCommand(this.ExecuteShowRtexMonitorPageCommand);
            this.ShowMesurementPageCommand = new DelegateCommand(() => this.ExecuteShowMesurementPageCommand());
            this.ShowFrequencyCharacteristicPageCommand = new DelegateCommand(() => this.ExecuteShowFrequencyCharacteristicPageCommand());
            this.ShowDriveRecorderPageCommand = new DelegateCommand(() => this.ExecuteShowDriveRecorderPageCommand());
            this.ShowSafetyMonitorPageCommand = new DelegateCommand(() => this.ExecuteShowSafetyMonitorPageCommand());
            this.ShowSafetyMeasurementPageCommand = new DelegateCommand(() => this.ExecuteShowSafetyMeasurementPageCommand());
            this.ShowSafetyDriveRecorderPageCommand = new DelegateCommand(() => this.ExecuteShowSafetyDriveRecorderPageCommand());
            this.ShowDeteriorationDiagnosisPageCommand = new DelegateCommand(() => this.ExecuteShowDeteriorationDiagnosisPageCommand());
            this.ShowAutoAdjustmentA6PageCommand = new DelegateCommand(() => this.ExecuteShowAutoAdjustmentA6PageCommand());
            this.LogOutputOnCommand = new DelegateCommand(() => this.IsLogOutput = true);
            this.LogOutputOffCommand = new DelegateCommand(() => this.IsLogOutput = false);
        }
        #endregion

        #region コマンド
        /// <summary>Gets ファイルを開く</summary>
        public DelegateCommand OpenFileCommand { get; }

        /// <summary>Gets 上書き保存</summary>
        public DelegateCommand SaveFileCommand { get; }

        /// <summary>Gets 名前を付けて保存</summary>
        public DelegateCommand SaveFileAsCommand { get; }

        /// <summary>Gets コンテキストメニュー:パネル表示</summary>
        public DelegateCommand ContextViewPanelCommand { get; }

        /// <summary>Gets コンテキストメニュー:名前設定</summary>
        public DelegateCommand ContextChangeNameCommand { get; }

        /// <summary>Gets コンテキストメニュー:バッテリリフレッシュ</summary>
        public DelegateCommand ContextBatteryRefreshCommand { get; }

        /// <summary>Gets コンテキストメニュー:多回転クリア</summary>
        public DelegateCommand ContextClearMultiTurnCommand { get; }

        /// <summary>Gets コンテキストメニュー:接続アンプ選択</summary>
        public DelegateCommand ConnectAmpSelectDialogCommand { get; }

        /// <summary>Gets アラーム・警告ダイアログ表示</summary>
        public DelegateCommand ShowAlarmAndWarningDialogCommand { get; }

        /// <summary>Gets パラメータ設定のタブ選択(引数:PageTypes)</summary>
        public DelegateCommand TabClickCommand { get; }

        /// <summary>Gets 機能一覧:モニタ</summary>
        public DelegateCommand SelectMonitorGroupCommand { get; }

        /// <summary>Gets 機能一覧:調整</summary>
        public DelegateCommand SelectAdjustmentGroupCommand { get; }

        /// <summary>Gets 機能一覧:ロギング</summary>
        public DelegateCommand SelectLoggingGroupCommand { get; }

        /// <summary>Gets 機能一覧:機器情報</summary>
        public DelegateCommand ShowDeviceInfoPageCommand { get; }

        /// <summary>Gets 機能一覧:試運転</summary>
        public DelegateCommand ShowTrialRunPageCommand { get; }

        /// <summary>Gets 機能一覧:ドライブモニタ</summary>
        public DelegateCommand ShowMonitorPageCommand { get; }

        /// <summary>Gets 機能一覧:RTEXコマンドモニタ</summary>
        public DelegateCommand ShowRtexMonitorPageCommand { get; }

        /// <summary>Gets 機能一覧:波形測定</summary>
        public DelegateCommand ShowMesurementPageCommand { get; }

        /// <summary>Gets 機能一覧:周波数特性</summary>
        public DelegateCommand ShowFrequencyCharacteristicPageCommand { get; }

        /// <summary>Gets 機能一覧:ドライブレコーダ</summary>
        public DelegateCommand ShowDriveRecorderPageCommand { get; }

        /// <summary>Gets 機能一覧:セーフティモニタ</summary>
        public DelegateCommand ShowSafetyMonitorPageCommand { get; }

        /// <summary>Gets 機能一覧:セーフティ波形測定</summary>
        public DelegateCommand ShowSafetyMeasurementPageCommand { get; }

        /// <summary>Gets 機能一覧:セーフティドライブレコーダ</summary>
        public DelegateCommand ShowSafetyDriveRecorderPageCommand { get; }

        /// <summary>Gets 機能一覧:劣化診断</summary>
        public DelegateCommand ShowDeteriorationDiagnosisPageCommand { get; }

        /// <summary>Gets 機能一覧:自動調整(A6)</summary>
        public DelegateCommand ShowAutoAdjustmentA6PageCommand { get; }
        #endregion

        #region プロパティ
        /// <summary>
        /// Gets or sets 選択中の機能
        /// ※ページを表示できなかった時は、呼出し元が直前の値を設定し直して画面の選択を戻す
        /// </summary>
        public FunctionTypes FunctionType
        {
            get
            {
                return this.functionType;
            }

            set
            {
                // No equality check here, so assigning the current value still raises
                // PropertyChanged. Failure paths rely on this: they write the old backing value
                // back to make bound ribbon controls drop the selection the user just clicked.
                this.functionType = value;
                this.OnPropertyChanged(() => this.FunctionType);
            }
        }

        /// <summary>
        /// Gets or sets 選択中のサブ機能
        /// </summary>
        public SubFunctionTypes SubFunctionType
        {
            get
            {
                return this.subFunctionType;
            }

            set
            {
                this.subFunctionType = value;
                this.OnPropertyChanged(() => this.SubFunctionType);
            }
        }

        /// <summary>
        /// Gets or sets パラメータ設定で選択中のタブ
        /// </summary>
        public PageTypes CurrentTabType
        {
            get
            {
                return this.currentTabType;
            }

            set
            {
                this.currentTabType = value;
                this.OnPropertyChanged(() => this.CurrentTabType);
            }
        }

        /// <summary>
        /// Gets デバイスツリーの項目(アンプとそのモータ)
        /// </summary>
        public List<IDeviceTreeItem> DeviceList
        {
            get
            {
                // Built anew on each read by flattening the tree: each amp in EditDevices, then
                // its children that implement IDeviceTreeItem. With two amps of one motor each,
                // the order is [amp1, motor1, amp2, motor2]. Callers get a new list and do not see
                // later changes.
                var list = new List<IDeviceTreeItem>();
                foreach (ServoAmp amp in PanatermManager.Instance.EditDevices)
                {
                    list.Add(amp);
                    list.AddRange(amp.Childs.OfType<IDeviceTreeItem>());
                }

                return list;
            }
        }

        /// <summary>
        /// Gets 接続中のアンプがあるか
        /// </summary>
        public bool Connected => PanatermManager.Instance.EditDevices.Any(d => d.IsOnline);

        /// <summary>
        /// Gets デバイスが無い時に使える操作を有効にするか
        /// </summary>
        public bool IsEnableNoneDevice => PanatermManager.Instance.EditDevices.Count == 0;

        /// <summary>
        /// Gets オフラインモードか
        /// </summary>
        public bool IsOfflineModeEnable => PanatermManager.Instance.IsOfflineMode;

        /// <summary>
        /// Gets RTEXの機能を使えるか
        /// </summary>
        public bool IsRtexEnable => this.SelectedAmp != null && SeriesInfo.Instance.IsRTEXTypeServoAmp(this.SelectedAmp.ProductNo);

        /// <summary>
        /// Gets EtherCATの機能を使えるか
        /// </summary>
        public bool IsEtherCATEnable => this.SelectedAmp != null && SeriesInfo.Instance.IsEtherCATTypeServoAmp(this.SelectedAmp.ProductNo);

        /// <summary>
        /// Gets アナログ型の機能を使えるか
        /// </summary>
        public bool IsAnalogEnable => this.SelectedAmp != null && SeriesInfo.Instance.IsAnalogTypeServoAmp(this.SelectedAmp.ProductNo);

        /// <summary>
        /// Gets アナログ入力調整を使えるか
        /// </summary>
        public bool IsAnalogAdjustmentEnable => this.IsAnalogEnable;

        /// <summary>
        /// Gets ブロックエディタを使えるか
        /// </summary>
        public bool IsBlockEditorEnable => this.SelectedAmp != null && SeriesInfo.Instance.IsA7(this.SelectedAmp.ProductNo);

        /// <summary>
        /// Gets トラブルシューティングを使えるか
        /// </summary>
        public bool IsEnableTroubleShooting => this.SelectedAmp != null && this.SelectedAmp.IsOnline;

        /// <summary>
        /// Gets リニアモータ初期調整を使えるか
        /// </summary>
        public bool IsEnableLinearMotorInitialAdjustment => this.SelectedAmp != null && SeriesInfo.Instance.IsLinearAmp(this.SelectedAmp.ProductNo);

        /// <summary>
        /// Gets 試運転パネルを使えるか
        /// </summary>
        public bool IsEnableTrialRunPanel => this.TargetMotor != null && this.SelectedAmp != null && this.SelectedAmp.IsOnline;

        /// <summary>
        /// Gets or sets 試運転パネルを開いているか
        /// </summary>
        public bool IsOpenTrialRunPanel
        {
            get
            {
                // The stored flag is ANDed with IsEnableTrialRunPanel. The panel therefore reads
                // as closed once the motor or amp goes away or goes offline, even though the field
                // stays true and reopens the panel when it becomes usable again.
                return this.isOpenTrialRunPanel && this.IsEnableTrialRunPanel;
            }

            set
            {
                this.isOpenTrialRunPanel = value;
                this.OnPropertyChanged(() => this.IsOpenTrialRunPanel);
            }
        }

        /// <summary>
        /// Gets 試運転パネルのページ
        /// </summary>
        public TrialRun.TrialRunPageVm TrialRunPanelVm { get; } = new TrialRun.TrialRunPageVm();

        /// <summary>
        /// Gets デバイスツリーで選択しているアンプ
        /// </summary>
        private ServoAmp SelectedAmp
        {
            get
            {
                // Looks first in the confirmed selection and only then scans the whole tree. Only
                // items with children (amps) qualify, so a selected motor alone yields no amp. The
                // `as` cast returns null if the found item is not a ServoAmp.
                IDeviceTreeItem item = this.SelectedDeviceItems.FirstOrDefault(d => d.IsSelected && d.HasChildrenItem)
                    ?? this.DeviceList.FirstOrDefault(x => x.HasChildrenItem && x.IsSelected);
                return item as ServoAmp;
            }
        }
        #endregion

        #region 機能ページの切替え
        /// <summary>
        /// 機能のページを表示する
        /// </summary>
        /// <param name="pageVm">表示するページ</param>
        /// <returns>表示できた場合はtrue。今のページが閉じるのを拒んだか、表示できない場合はfalse。</returns>
        private bool ShowFunctionPage(PageVmBase pageVm)
        {
            // Re-showing the page that is already current counts as success, and Shown is not
            // called a second time.
            if (this.CurrentPageVm == pageVm)
            {
                return true;
            }

            // Closing returns true when the current page refuses to give way, for example with
            // unsaved work. In that case nothing is navigated and the caller reverts the
            // selection.
            if (this.CurrentPageVm != null && this.CurrentPageVm.Closing(CloseReason.Succession))
            {
                return false;
            }

            // The adjustment pages get ChangeAdjustmentPage as their callback. This lets the A6
            // selector and the A7 post-tuning page switch to each other through this view model.
            switch (pageVm)
            {
                case AutoAdjustmentA6SelectorPageVm a6SelectorPageVm:
                    a6SelectorPageVm.ChangePageAction = this.ChangeAdjustmentPage;
                    break;
                case A7PostAutoTuningPageVm a7PostAutoTuningPageVm:
                    a7PostAutoTuningPageVm.ChangePageAction = this.ChangeAdjustmentPage;
                    break;
            }

            this.NavigatePage(pageVm);
            // NavigatePage did not leave pageVm as the current page, so the switch is treated as
            // failed and Shown is not called.
            if (this.CurrentPageVm != pageVm)
            {
                return false;
            }

            // Shown runs only after navigation succeeded. The page reports through ShownResult,
            // and anything other than OK is a failure even though the page is already current.
            pageVm.Shown();
            if (pageVm.ShownResult != ShownResult.OK)
            {
                return false;
            }

            this.OnPropertyChanged(() => this.CurrentPageVm);
            return true;
        }

        /// <summary>
        /// パラメータ設定のタブを表示する
        /// </summary>
        /// <param name="type">タブ</param>
        private void ExecuteTabClickCommand(PageTypes type)
        {
            // The block editor is a separate page, built new on each click. It opens only for A7
            // amps, and FunctionType and CurrentTabType change only if the page was shown.
            if (type == PageTypes.BlockEditor)
            {
                if (this.IsBlockEditorEnable && this.ShowFunctionPage(new BlockEditor.BlockEditorPageVm()))
                {
                    this.FunctionType = FunctionTypes.ParameterSetting;
                    this.CurrentTabType = type;
                }

                return;
            }

            // Connected is copied once at creation. ConnectionChangedEventHandler keeps it current
            // afterwards.
            if (this.settingPageVm == null)
            {
                this.settingPageVm = new SettingPageVm { Connected = this.Connected };
            }

            // The settings page is re-shown only when it is not already current under
            // ParameterSetting. For example, switching from UserParameter to EtherCATObject while
            // the page is showing skips ShowFunctionPage and only changes the inner tab.
            if (this.FunctionType != FunctionTypes.ParameterSetting || this.CurrentPageVm != this.settingPageVm)
            {
                if (!this.ShowFunctionPage(this.settingPageVm))
                {
                    // Writes back the unchanged backing value to raise PropertyChanged, so the
                    // ribbon returns to the function that is still active.
                    this.FunctionType = this.functionType;
                    return;
                }
            }

            // Only these two tab types map to a ParameterType. Any other PageTypes still commits
            // FunctionType and CurrentTabType below without changing the settings page's inner
            // tab.
            switch (type)
            {
                case PageTypes.UserParameter:
                    this.settingPageVm.TabClickCommand.Execute(ParameterType.GENERIC);
                    break;
                case PageTypes.EtherCATObject:
                    this.settingPageVm.TabClickCommand.Execute(ParameterType.OBJECT);
                    break;
            }

            this.FunctionType = FunctionTypes.ParameterSetting;
            this.CurrentTabType = type;
        }

        /// <summary>
        /// モニタ機能を表示する(前回のサブ機能を開く)
        /// </summary>
        private void ExecuteSelectMonitorGroupCommand()
        {
            SubFunctionTypes target = this.preMonitorFunc;
            // A remembered RTEX monitor is not reopened when the selected amp is not an RTEX type,
            // for example after switching amps. The group falls back to the user monitor.
            if (target == SubFunctionTypes.RTEXMonitor && !this.IsRtexEnable)
            {
                target = SubFunctionTypes.UserMonitor;
            }

            switch (target)
            {
                case SubFunctionTypes.RTEXMonitor:
                    this.ExecuteShowRtexMonitorPageCommand(null);
                    break;
                case SubFunctionTypes.SafetyMonitor:
                    this.ExecuteShowSafetyMonitorPageCommand();
                    break;
                case SubFunctionTypes.Diagnosis:
                    this.ExecuteShowDeteriorationDiagnosisPageCommand();
                    break;
                // UserMonitor and any other unlisted value open the drive monitor.
                default:
                    this.ExecuteShowMonitorPageCommand();
                    break;
            }
        }

        /// <summary>
        /// ロギング機能を表示する(前回のサブ機能を開く)
        /// </summary>
        private void ExecuteSelectLoggingGroupCommand()
        {
            switch (this.preLoggingFunc)
            {
                case SubFunctionTypes.FrequencyCharacteristic:
                    this.ExecuteShowFrequencyCharacteristicPageCommand();
                    break;
                case SubFunctionTypes.DriveRecorder:
                    this.ExecuteShowDriveRecorderPageCommand();
                    break;
                case SubFunctionTypes.SafetyMeasurement:
                    this.ExecuteShowSafetyMeasurementPageCommand();
                    break;
                case SubFunctionTypes.SafetyDriveRecorder:
                    this.ExecuteShowSafetyDriveRecorderPageCommand();
                    break;
                default:
                    this.ExecuteShowMesurementPageCommand();
                    break;
            }
        }

        /// <summary>
        /// 調整機能を表示する(選択アンプがA6かA7かでページを選ぶ)
        /// </summary>
        private void ExecuteSelectAdjustmentGroupCommand()
        {
            ServoAmp amp = this.SelectedAmp;
            // A null selection, or an amp that SeriesInfo does not report as A6, takes the A7
            // post-tuning path. The flag is stored for bindings before the page is chosen.
            this.IsSelectedA6 = amp != null && SeriesInfo.Instance.IsA6(amp.ProductNo);
            if (this.IsSelectedA6)
            {
                this.ExecuteShowAutoAdjustmentA6PageCommand();
            }
            else
            {
                this.ChangeAdjustmentPage(SubFunctionTypes.A7PostAutoTuning);
            }
        }

        /// <summary>
        /// 調整ページからの画面遷移
        /// </summary>
        /// <param name="type">遷移先</param>
        private void ChangeAdjustmentPage(SubFunctionTypes type)
        {
            // Used as the ChangePageAction of both adjustment pages. Every type other than
            // A7PostAutoTuning leads to the A6 selector.
            if (type != SubFunctionTypes.A7PostAutoTuning)
            {
                this.ExecuteShowAutoAdjustmentA6PageCommand();
                return;
            }

            if (this.ShowFunctionPage(new A7PostAutoTuningPageVm()))
            {
                this.FunctionType = FunctionTypes.Adjustment;
                this.SubFunctionType = SubFunctionTypes.A7PostAutoTuning;
            }
            else
            {
                // Writes the current backing values back so PropertyChanged fires and the ribbon's
                // selection returns to the page that stayed open.
                this.FunctionType = this.functionType;
                this.SubFunctionType = this.subFunctionType;
            }
        }

        /// <summary>
        /// 自動調整(A6)を表示する
        /// </summary>
        private void ExecuteShowAutoAdjustmentA6PageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:自動調整開始");
            // A new selector page is created on each call. ShowFunctionPage wires its
            // ChangePageAction before navigating.
            if (this.ShowFunctionPage(new AutoAdjustmentA6SelectorPageVm()))
            {
                this.FunctionType = FunctionTypes.Adjustment;
                this.SubFunctionType = SubFunctionTypes.AutoAdjustmentA6;
            }
            else
            {
                this.FunctionType = this.functionType;
                this.SubFunctionType = this.subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:自動調整終了");
        }

        /// <summary>
        /// ドライブモニタを表示する
        /// </summary>
        private void ExecuteShowMonitorPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:モニタ開始");
            if (this.ShowFunctionPage(new MonitorPageVm()))
            {
                this.FunctionType = FunctionTypes.Monitor;
                this.SubFunctionType = SubFunctionTypes.UserMonitor;
                // Remembered only after the page was actually shown, so a failed switch does not
                // change what the Monitor group reopens.
                this.preMonitorFunc = this.SubFunctionType;
            }
            else
            {
                this.FunctionType = this.functionType;
                this.SubFunctionType = this.subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:モニタ終了");
        }

        /// <summary>
        /// 波形測定を表示する
        /// </summary>
        private void ExecuteShowMesurementPageCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:波形測定開始");
            if (this.ShowFunctionPage(new MeasurementPageVm()))
            {
                this.FunctionType = FunctionTypes.Logging;
                this.SubFunctionType = SubFunctionTypes.Measurement;
                // Remembered only on success, in the same way as the monitor page, for
                // ExecuteSelectLoggingGroupCommand.
                this.preLoggingFunc = this.SubFunctionType;
            }
            else
            {
                this.FunctionType = this.functionType;
                this.SubFunctionType = this.subFunctionType;
            }

            P7Log.Print(P7LogTypes.Normal, "機能一覧リボン:波形測定終了");
        }

        /// <summary>
        /// 表示中のページが測定中か
        /// </summary>
        private bool IsMeasuring()
        {
            // Only the drive monitor and waveform measurement pages report measuring. Every other
            // page, and a null current page, count as not measuring.
            switch (this.CurrentPageVm)
            {
                case MonitorPageVm monitorPageVm:
                    return monitorPageVm.IsMeasuring;
                case MeasurementPageVm measurementPageVm:
                    return measurementPageVm.IsMeasuring;
                default:
                    return false;
            }
        }

        /// <summary>
        /// 機能ページの保持を解放する
        /// </summary>
        private void ReleaseVmInstance()
        {
            if (this.loggingFrequencyCharacteristicPageVm != null)
            {
                // The handler is removed before the reference is dropped, so the page stops
                // calling FFTServoChanged on this view model.
                this.loggingFrequencyCharacteristicPageVm.FrequencyGraph.FFTServoChanged -= this.FFTServoChanged;
                this.loggingFrequencyCharacteristicPageVm = null;
            }
        }
        #endregion

        #region デバイスツリー
        /// <summary>
        /// デバイスツリーの選択を、確定している選択に戻す
        /// </summary>
        /// <param name="value">取り消す選択</param>
        private void CancelDeviceSelect(List<IDeviceTreeItem> value)
        {
            // The flag is cleared in finally, so an exception while restoring IsSelected cannot
            // leave selection handling suppressed.
            this.isResetDeviceSelection = true;
            try
            {
                foreach (IDeviceTreeItem item in this.DeviceList)
                {
                    // Every tree item is reset: items in the confirmed selection are reselected,
                    // and all others, including those the user just clicked, are deselected.
                    item.IsSelected = this.selectedDeviceItems.Contains(item);
                }
            }
            finally
            {
                this.isResetDeviceSelection = false;
            }

            // Notified after the flag is cleared, so bindings reread the confirmed selection.
            this.OnPropertyChanged(() => this.SelectedDeviceItems);
        }

        /// <summary>
        /// デバイスツリーの状態に関わるプロパティを通知する
        /// </summary>
        private void PropertyChangedOnDeviceTree()
        {
            this.OnPropertyChanged(() => this.DeviceList);
            this.OnPropertyChanged(() => this.Connected);
            this.OnPropertyChanged(() => this.IsEnableNoneDevice);
            this.OnPropertyChanged(() => this.IsOfflineModeEnable);
            // Everything notified here is derived from EditDevices or the manager, so it must be
            // refreshed whenever the device list or connection state changes.
            this.OnPropertyChanged(() => this.IsOpenAllMotorExpand);
        }

        /// <summary>
        /// サーボON中のアンプがあればデバイスツリーの選択を止める
        /// </summary>
        /// <param name="amp">状態の変わったアンプ</param>
        private void SetDeviceTreeState(ServoAmp amp)
        {
            // The changed amp is added to the list in case it is not in EditDevices, and nulls are
            // skipped. For example, one amp with servo on among three disables the tree, and it
            // becomes Normal again only when none are on.
            bool isServoOn = PanatermManager.Instance.EditDevices.Concat(new[] { amp }).Any(a => a != null && a.IsServoOn);
            this.DeviceTreeState = isServoOn ? DeviceTreeState.Disabled : DeviceTreeState.Normal;
        }

        /// <summary>
        /// デバイスツリーと機能ページを消す
        /// </summary>
        private void DeleteDeviceTreeAndPage()
        {
            if (this.CurrentPageVm != null)
            {
                // The return value is ignored here: removal of the devices goes ahead even if the
                // page would refuse to close.
                this.CurrentPageVm.Closing(CloseReason.RemoveDevice);
                this.UnRegisterNavigatePage();
            }

            this.DisconnectAllDevices();
            // Parameter data is keyed by each amp's DisplayName and must be removed before the
            // Clear below empties the list it is enumerated from.
            PanatermManager.Instance.EditDevices.ForEach(amp => PanatermManager.Instance.ParameterDatas.Remove(amp.DisplayName)); // 消すアンプの列
            PanatermManager.Instance.EditDevices.Clear();
            // A new empty list replaces the confirmed selection.
            this.selectedDeviceItems = new List<IDeviceTreeItem>();
            // Dropping the cached settings page makes the next tab click build a fresh one for the
            // new devices.
            this.settingPageVm = null;
            this.ReleaseVmInstance();
            this.selectedFilePath = string.Empty;
            this.PropertyChangedOnDeviceTree();
            this.OnPropertyChanged(() => this.SelectedDeviceItems);
        }

        /// <summary>
        /// 全アンプとの接続を切る
        /// </summary>
        private void DisconnectAllDevices()
        {
            // Iterates a copy of EditDevices. Event handlers are detached first, so this view
            // model does not react to the disconnections it causes.
            foreach (ServoAmp amp in PanatermManager.Instance.EditDevices.ToList())
            {
                amp.ConnectionChanged -= this.ConnectionChangedEventHandler;
                amp.ServoChenged -= this.ServoChangedEventHandler;
                if (amp.IsOnline)
                {
                    amp.DisConnected();
                }
            }
        }

        /// <summary>
        /// アンプの接続状態が変わった
        /// </summary>
        private void ConnectionChangedEventHandler(object sender, ServoAmp amp)
        {
            // Amp events can arrive on a non-UI thread, so notifications are marshalled to the
            // dispatcher. With no current Application the update is skipped.
            Application.Current?.Dispatcher.Invoke(() =>
            {
                this.PropertyChangedOnDeviceTree();
                this.OnPropertyChanged(() => this.IsEnableTrialRunPanel);
                this.OnPropertyChanged(() => this.IsEnableTroubleShooting);
                if (this.settingPageVm != null)
                {
                    // Keeps the cached settings page's connection flag in step with the device
                    // list, since it is only set once at creation.
                    this.settingPageVm.Connected = this.Connected;
                }
            });
        }

        /// <summary>
        /// アンプのサーボ状態が変わった
        /// </summary>
        private void ServoChangedEventHandler(object sender, ServoAmp amp)
        {
            Application.Current?.Dispatcher.Invoke(() =>
            {
                this.SetDeviceTreeState(amp);
                this.OnPropertyChanged(() => this.IsEnableTrialRunPanel);
            });
        }

        /// <summary>
        /// 周波数特性の測定でサーボ状態が変わった
        /// </summary>
        private void FFTServoChanged(object sender, EventArgs e)
        {
            // Raised by the frequency characteristic graph. Only the selected amp is added to the
            // EditDevices check.
            this.SetDeviceTreeState(this.SelectedAmp);
        }

        /// <summary>
        /// アラーム・警告ダイアログを表示中か
        /// </summary>
        private bool IsDisplayingAlarmAndWarningDialog()
        {
            // Checks every open window for a DialogWindowVm hosting the alarm and warning page, so
            // callers can tell whether that dialog is already up.
            return Application.Current.Windows.OfType<Window>()
                .Any(w => w.DataContext is DialogWindowVm dialogWindowVm && dialogWindowVm.DialogPageVm is AlarmAndWarningDialogVm);
        }

        /// <summary>
        /// 起動時のダイアログを表示し、選ばれた起動方法で始める
        /// </summary>
        private void ShowWakeupDialog()
        {
            var vm = new WakeupDialogVm();
            this.ShowDialogWindow(vm);

            // The dialog's result is read after ShowDialogWindow returns. Results other than
            // OpenFile and ReadDevice start with an empty project.
            switch (vm.ResultSelectedType)
            {
                case WakeupDialogVm.SelectTypes.OpenFile:
                    this.OpenFileCommandExcute();
                    break;

                case WakeupDialogVm.SelectTypes.ReadDevice:
                    var amps = new List<ServoAmp>();
                    foreach (ServoAmp device in vm.SelectedItems.Select(x => x.Device).OfType<ServoAmp>())
                    {
                        // Mock devices go through the mock connection. Real ones use ConnectModule
                        // with the product and serial numbers from the dialog. An amp that fails
                        // to connect comes back null and is skipped.
                        ServoAmp amp = device.IsMock ?
                            PanatermManager.Instance.ConnectMockModule(device.SerialNo, device.ProductNo) :
                            PanatermManager.Instance.ConnectModule(device.SerialNo, device.ProductNo, true);
                        if (amp == null)
                        {
                            continue;
                        }

                        // The returned amp may already be in EditDevices, so it is added only
                        // once.
                        if (!PanatermManager.Instance.EditDevices.Contains(amp))
                        {
                            PanatermManager.Instance.EditDevices.Add(amp);
                        }

                        PanatermManager.Instance.AddAmpParameterDatas(amp);
                        amp.Connected();
                        // Removing each handler before adding it leaves exactly one subscription,
                        // even when the same amp object comes back a second time.
                        amp.ConnectionChanged -= this.ConnectionChangedEventHandler;
                        amp.ConnectionChanged += this.ConnectionChangedEventHandler;
                        amp.ServoChenged -= this.ServoChangedEventHandler;
                        amp.ServoChenged += this.ServoChangedEventHandler;
                        amps.Add(amp);
                    }

                    // Offline mode is on only when no selected device could be connected,
                    // including when the dialog had no selections.
                    PanatermManager.Instance.IsOfflineMode = amps.Count == 0;
                    this.InitDeviceTree(amps);
                    this.SelectFirstMotorOnDeviceTree();
                    // The first motor has just been selected in the tree. Its selected items
                    // become the confirmed selection before the parameter page opens.
                    this.SelectedDeviceItems = this.DeviceList.Where(x => x.IsSelected).ToList();
                    this.ExecuteTabClickCommand(PageTypes.UserParameter);
                    // The snapshot is taken after loading and opening the first tab, so an
                    // untouched project compares equal and closing it asks nothing.
                    this.backupProjectFile = this.CreateProjectFile();
                    this.PropertyChangedOnDeviceTree();
                    break;
            }
        }
        #endregion

        #region プロジェクトファイル
        /// <summary>
        /// プロジェクトを閉じてよいか(測定中・強制出力中は閉じない)
        /// </summary>
        private bool CanCloseProject()
        {
            // Measuring is checked first, so with both conditions only the measuring message
            // appears. Each refusal shows a message and returns false.
            if (this.IsMeasuring())
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgCannotMeasuring, Application.Current.MainWindow);
                return false;
            }

            if (PanatermManager.Instance.IsExistForceOutputingDevice())
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, Resources.MsgCannotFileMenuForceOutput, Application.Current.MainWindow);
                return false;
            }

            return true;
        }

        /// <summary>
        /// 保存していない変更があれば、破棄してよいかを確認する
        /// </summary>
        /// <returns>続けてよい場合はtrue</returns>
        private bool ConfirmSaveProjectFile()
        {
            // With no devices there is nothing to lose, so the check passes without building a
            // project file.
            if (PanatermManager.Instance.EditDevices.Count == 0)
            {
                return true;
            }

            ProjectFile current = this.CreateProjectFile();
            // Compares through ProjectFile.Equals. If no snapshot exists yet, the user is always
            // asked. Only an explicit Yes lets the caller continue.
            if (this.backupProjectFile != null && current.Equals(this.backupProjectFile))
            {
                return true;
            }

            return MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgDiscardChanges, Application.Current.MainWindow) == MessageBoxResult.Yes;
        }

        /// <summary>
        /// 今の編集内容からプロジェクトファイルを作る
        /// </summary>
        private ProjectFile CreateProjectFile()
        {
            // お気に入りのIDを、アンプのパラメータの FavoriteInfo にする(開くときは Id を読み戻す。アンプに無い ID は Id だけ)
            Func<List<int>, List<FavoriteInfo>> favorites = ids => ids.Select(id => PanatermManager.Instance.EditDevices.SelectMany(a => a.Parameters).FirstOrDefault(p => p.Id == id) ?? new Parameter { Id = id })
                .Select(p => new FavoriteInfo(p.Id, p.Name, p.RebootAttribute, p.FromBit, p.Unit, p.InputType, p.Message)).ToList();
            // Settings-page options fall back to false while the settings page has not been
            // created yet.
            var projectFile = new ProjectFile
            {
                MakerMode = PanatermManager.Instance.IsMakerMode,
                WaveGraphicParameters = PanatermManager.Instance.WaveGraphicParameters,
                DeviceData = new List<ProjectFileDeviceInfo>(),
                IsA6CompatibleMode = this.settingPageVm?.IsA6CompatibleMode ?? false,
                FavoriteUserParameterIds = favorites(PanatermManager.Instance.FavoriteUserParameterIds),
                FavoriteSystemParameterIds = favorites(PanatermManager.Instance.FavoriteSystemParameterIds),
                FavoriteObjectIds = favorites(PanatermManager.Instance.FavoriteObjectIds),
                UserParamEnableOutOfRange = this.settingPageVm?.UserParamEnableOutOfRange ?? false,
                SystemParamEnableOutOfRange = this.settingPageVm?.SystemParamEnableOutOfRange ?? false,
            };

            // Each amp becomes one entry holding its tree state and identity. Its motors become
            // Children entries.
            foreach (ServoAmp amp in PanatermManager.Instance.EditDevices)
            {
                var deviceInfo = new ProjectFileDeviceInfo
                {
                    SequenceNo = amp.SequenceNo,
                    SeriesName = amp.SeriesName,
                    NickName = amp.NickName,
                    ProductNo = amp.ProductNo,
                    SerialNo = amp.SerialNo,
                    IsExpanded = amp.IsExpanded,
                    IsSelected = amp.IsSelected,
                    ConnectionType = amp.ConnectionType,
                    ProtocolType = amp.ProtocolType,
                    AmpVersionInfo = new ServoAmpVersionInfo(),
                    Children = new List<ProjectFileDeviceInfo>(),
                    AlarmAndWarnings = new List<Model.Alarm.AlarmAndWarningsInfo.AlarmInfo>(), // アラーム履歴は保存しない（空の一覧なら UpdateByProjectFile は復元を飛ばす。null では開けない）
                };

                foreach (Motor motor in amp.Childs)
                {
                    deviceInfo.Children.Add(new ProjectFileDeviceInfo
                    {
                        NickName = motor.NickName,
                        ProductNo = motor.ProductNo,
                        SerialNo = motor.SerialNo,
                        IsSelected = motor.IsSelected,
                        Parameters = amp.Parameters.Select(p => new ParameterSetting { Id = p.Id, Value = p.Value }).ToList(),
                    });
                }

                projectFile.DeviceData.Add(deviceInfo);
            }

            return projectFile;
        }

        /// <summary>
        /// プロジェクトファイルに保存する
        /// </summary>
        /// <param name="filePath">保存先</param>
        private void SaveProjectFile(string filePath)
        {
            // Favorites on the settings page are committed to the manager first, so the favorite
            // lists built by CreateProjectFile include the latest edits.
            this.settingPageVm?.SaveAllFavorite();
            ProjectFile projectFile = this.CreateProjectFile();
            // On failure the path and the snapshot are left unchanged, so the project still counts
            // as unsaved and the plain save keeps the old target.
            if (!projectFile.Save(filePath))
            {
                MessageDialog.ShowDialog(MessageDialog.MessageTypes.OK, string.Format(Resources.MsgErrorSaveFailureWithDetails, filePath), Application.Current.MainWindow);
                P7Log.Print(P7LogTypes.Abnormal, "プロジェクトファイル保存失敗 filePath:" + filePath, 1);
                return;
            }

            // Updated only on success. The saved ProjectFile becomes the new baseline for
            // detecting changes.
            this.selectedFilePath = filePath;
            this.backupProjectFile = projectFile;
        }

        /// <summary>
        /// お気に入りパラメータを消す
        /// </summary>
        private void ClearFavoriteParameter()
        {
            PanatermManager.Instance.FavoriteUserParameterIds.Clear();
            PanatermManager.Instance.FavoriteSystemParameterIds.Clear();
            PanatermManager.Instance.FavoriteObjectIds.Clear();
        }

        /// <summary>
        /// 対象名の一覧付きのエラーメッセージを作る(2件まで名前を並べ、残りは件数)
        /// </summary>
        /// <param name="format">メッセージ({0}に一覧)</param>
        /// <param name="names">対象名</param>
        private string CreateErrorMessageOtherAmpCount(string format, List<string> names)
        {
            var message = new StringBuilder();
            // At most two names are listed with a leading dot. For names [A, B, C, D], the message
            // lists A and B, then the "others" line with 4 - 2 = 2. An empty list gives an empty
            // {0}.
            foreach (string name in names.Take(2))
            {
                message.AppendLine(Resources.Dot + name);
            }

            if (names.Count > 2)
            {
                message.AppendLine(string.Format(Resources.MsgErrOtherAmpCount, names.Count - 2));
            }

            return string.Format(format, message);
        }
        #endregion

        #region 接続・パラメータ
        /// <summary>
        /// オフラインで編集したパラメータがあれば、アンプの値で上書きしてよいかを確認する
        /// </summary>
        /// <param name="isShowMessage">確認を出すか</param>
        /// <param name="isConnect">接続の前か</param>
        /// <param name="amp">対象アンプ</param>
        /// <returns>ユーザーが取り消した場合はtrue(処理を続けない)</returns>
        private bool CheckAndDisplayParameterOverrideMessage(bool isShowMessage, bool isConnect, ServoAmp amp)
        {
            // No prompt is shown, and the caller goes on, when there is no amp, the amp has no
            // offline edits, or the caller wants no message.
            if (amp == null || !amp.IsModified || !isShowMessage)
            {
                return false;
            }

            // When not about to connect, a prompt is needed only if the amp is online, because
            // only then will the amp's values replace the edits. For example, isConnect=false with
            // an offline amp returns false without asking.
            if (!isConnect && !amp.IsOnline)
            {
                return false;
            }

            // The result is inverted: only Yes (discard the edits) lets the caller continue. No,
            // or closing the dialog, returns true to cancel.
            return MessageDialog.ShowDialog(MessageDialog.MessageTypes.YesNo, Resources.MsgDiscardChanges, Application.Current.MainWindow) != MessageBoxResult.Yes;
        }

        /// <summary>
        /// 接続できなかったアンプの実行権を返す
        /// </summary>
        /// <param name="failedAmps">接続できなかったアンプ</param>
        /// <param name="connectedAmps">接続できたアンプ(実行権を持ち続ける)</param>
        private void ConnectFailedAmpsReleaseExecution(List<ServoAmp> failedAmps, List<ServoAmp> connectedAmps)
        {
            // Amps that appear in both lists keep their execution right. Only amps that failed and
            // never connected have theirs released.
            foreach (ServoAmp amp in failedAmps.Where(a => !connectedAmps.Contains(a)))
            {
                PanatermManager.Instance.ReleaseExecutionRight(amp);
            }
        }

        /// <summary>
        /// 機能を切り替える前に、画面で変更したパラメータをアンプへ送る
        /// </summary>
        /// <param name="nextFunction">切替え先</param>
        /// <returns>送信できた(または送るものが無い)場合はtrue</returns>
        private async Task<bool> SendDiffParameters(SubFunctionTypes nextFunction)
        {
            ServoAmp amp = this.SelectedAmp;
            // Nothing to send when there is no online amp with a motor. The switch is allowed to
            // go ahead.
            if (amp == null || !amp.IsOnline || amp.Childs.Count == 0)
            {
                return true;
            }

            P7Log.Print(P7LogTypes.Normal, $"差分パラメータ送信 開始({nextFunction})", 1);
            this.ShowSplash(Resources.MsgParameterLoading, null);
            // The writes run on a worker thread, so the UI stays responsive while the splash is
            // shown.
            bool result = await Task.Run(() =>
            {
                // Only enabled top-level parameters of the first motor are compared (ParentId <=
                // 0). The ToList snapshot fixes the set before any writes begin.
                foreach (Parameter param in amp.Childs[0].SettingParameters.Where(p => p.IsEnable && p.ParentId <= 0).ToList())
                {
                    Parameter displayParam = amp.Childs[0].DisplayParameters.FirstOrDefault(x => x.Id == param.Id);
                    // Writes the on-screen value to the amp's RAM only when it differs from the
                    // setting value. The first failed write stops the loop and makes the whole
                    // send return false. Parameters with no displayed counterpart are skipped.
                    if (displayParam != null && displayParam.Value != param.Value && !amp.WriteParameterToRAM(param, displayParam.Value))
                    {
                        return false;
                    }
                }

                return true;
            });
            // The splash is closed before the result is logged and returned, whether the send
            // succeeded or not.
            this.CloseSplash();
            P7Log.Print(P7LogTypes.Normal, $"差分パラメータ送信 終了({result})", 1);
            return result;
        }
        #endregion
    }
}
