/*
 * Models one servo amplifier as a device-tree node: it keeps the communication driver, online and
 * connection state, identity strings, alarm and warning counts, and the state of monitor, waveform
 * and FFT measurements. Most setters store the value and raise a property-changed notification,
 * and some also notify a computed property that reads them, such as DisplayName and DisplayState.
 * Switching IsOnline calls Connected() or sets ConnectionState to Offline, then raises
 * ConnectionChanged. The static mask table maps the 6041h status word to a PDSState by taking the
 * first row whose masked bits equal its value.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Media;
using SampleProject.Drivers;
using SampleProject.Model.Alarm;
using SampleProject.Model.DeviceInformation;
using SampleProject.Model.DeviceInformation.EncoderInfo;
using SampleProject.Model.DeviceInformation.FirmwareVersionInfo;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.Monitor;
using SampleProject.Model.TroubleShooting;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;
using SampleProject.UserControls.Pt7DeviceTree;
using SampleProject.ViewModel.IOSetting;
using SampleProject.ViewModel.Monitor;
using Parameter = SampleProject.Model.ParameterSettings.Parameter;

namespace SampleProject.Model.Device
{
    /// <summary>
    /// サーボアンプの本体部分（IDevice：通信、モータ、オンライン状態、デバイスツリーの表示項目）
    /// </summary>
    public partial class ServoAmp : IDevice
    {
        /// <summary>
        /// ステータスワード（6041h）のマスク、マスクした値、状態（CiA402 の状態の表し方。先に一致したものを採る）
        /// </summary>
        private static readonly List<(long Mask, long Value, PDSState State)> servoAmpStateMasks = new List<(long, long, PDSState)>
        {
            (0x004F, 0x0000, PDSState.NotReadyToSwitchOn),
            (0x004F, 0x0040, PDSState.SwitchOnDisabled),
            (0x006F, 0x0021, PDSState.ReadyToSwitchOn),
            (0x006F, 0x0023, PDSState.SwitchedOn),
            (0x006F, 0x0027, PDSState.OperationEnabled),
            (0x006F, 0x0007, PDSState.QuickStopActive),
            (0x004F, 0x000F, PDSState.FaultReactionActive),
            (0x004F, 0x0008, PDSState.Fault),
        };

        /// <summary>ユーザーパラメータの最後の番号</summary>
        protected const int USERPARAMFINALNUMBER = Parameter.UserParameterFinalAssortment;

        #region フィールド
        private string productNo = string.Empty;
        private string serialNo = string.Empty;
        private string nickName = string.Empty;
        private int multiTurn;
        private string timeStampTypeStr = string.Empty;
        private bool isUsbBP;
        private bool isServoOn;
        private bool isExternalServoOn;
        private bool isFFTServoOn;
        private bool isOnline;
        private bool isOfflineMode;
        private bool isSelected;
        /// <summary>
        /// Tree nodes start expanded; the user or view can collapse them through IsExpanded.
        /// </summary>
        private bool isExpanded = true;
        /// <summary>
        /// Starts enabled so the node can be chosen in the tree until something sets IsEnabled to
        /// false.
        /// </summary>
        private bool isEnabled = true;
        private bool isParentSelected;
        private int alarmCount;
        private int warningCount;
        private int sequenceNo;
        private PDSState pdsState;
        private EtherCatState etherCatState;
        private bool isSuccessLoadedFactoryDefaultUserParameters;
        private DeviceTreeState deviceTreeViewState;
        /// <summary>
        /// Only the Connected() call and the IsOnline setter in this file move this away from
        /// Disconnected.
        /// </summary>
        private ConnectionStatus connectionState = ConnectionStatus.Disconnected;
        private ConnectionTypes connectionType;
        private Visibility visibility = Visibility.Visible;
        private WaveMeasurementStatus waveMeasurementStatus = WaveMeasurementStatus.Non;
        private FFTStatus fftStatus = FFTStatus.None;
        private int fftProgress;
        /// <summary>
        /// Lock objects are readonly, so every lock taken on them uses the same instance for the
        /// life of the amplifier.
        /// </summary>
        private readonly object pollingLock = new object();
        private readonly object fftPollinglock = new object();
        /// <summary>
        /// Read from the manager singleton once, at construction; if that manager property later
        /// points elsewhere, this field still holds the earlier reference.
        /// </summary>
        private readonly MotorAutoSetupControl.MotorAutoSetupControl motorAutoSetupControl = Managers.PanatermManager.Instance.MotorAutoSetupControl;
        /// <summary>
        /// The list reference is readonly, so its contents can be cleared or added to but the list
        /// itself cannot be swapped.
        /// </summary>
        private readonly List<(int Id, long Value)> modifiedList = new List<(int Id, long Value)>();
        #endregion

        /// <summary>
        /// 通信ドライバを指定してサーボアンプを作成する
        /// </summary>
        public ServoAmp(ICom com)
        {
            // The driver may be null, which makes the amplifier start offline.
            this.Comm = com;
            // Writes the field, not IsOnline, so Connected() is not called, no notification is
            // raised and ConnectionChanged does not fire; ConnectionState keeps its initial
            // Disconnected value.
            this.isOnline = com != null;
            // The method group GetCom is passed rather than the current Comm value, so these
            // helpers call back into this amplifier whenever they need a driver.
            this.CanGetExecutionRight = new AmpConnect.CanGetExecutionRight.AmpCanGetExecutionRight(this.GetCom);
            this.AmpInfo = new AmpInfo(this.GetCom); // 機種別のもの（A7AmpInfo）は派生のコンストラクタが置き換える
        }

        #region 型定義
        /// <summary>接続状態変化のイベント</summary>
        public event ConnectionChangedEvent ConnectionChanged;
        /// <summary>サーボ状態変化のイベント</summary>
        public event ServoChengedEvent ServoChenged;
        /// <summary>リニアモータのアンプ種別更新イベント</summary>
        public event UpdateLinearMotorAmpTypeEvent UpdateLinearMotorAmpTypeEventHandler;
        /// <summary>ピン割付更新イベント</summary>
        public event UpdatePinAssignEventHandler UpdatePinAssignEvent;
        /// <summary>パラメータ書込み完了イベント</summary>
        public event ParamEventHandler WriteParamCompleted;
        /// <summary>FFT取得イベント</summary>
        public ReceiveFFTEvent ReceiveFFTEventHandler;
        /// <summary>波形グラフ取得イベント</summary>
        public ReceiveWaveGraphicEvent ReceiveWaveGraphicEventHander;
        /// <summary>ドライブレコーダー取得イベント</summary>
        public ReceiveDriveRecorderEvent ReceiveDriveRecorderEventHander;
        #endregion

        #region IDevice
        /// <summary>通信ドライバ</summary>
        public ICom Comm { get; set; }

        /// <summary>オンライン状態</summary>
        public bool IsOnline
        {
            get { return this.isOnline; }
            set
            {
                // Assigning the current value again does nothing, so handlers and Connected() run
                // only on a real change.
                if (this.isOnline != value)
                {
                    this.isOnline = value;
                    // Going online hands the state change to the virtual Connected(); going
                    // offline sets Offline directly without calling Remove or DisConnected.
                    if (value) this.Connected();
                    else this.ConnectionState = ConnectionStatus.Offline;
                    // ConnectionState is updated before these notifications, so listeners already
                    // see the new connection state.
                    OnPropertyChanged(() => this.IsOnline);
                    // This amplifier is passed as both the sender and the amp argument.
                    this.ConnectionChanged?.Invoke(this, this);
                }
            }
        }

        /// <summary>品番</summary>
        public string ProductNo
        {
            get { return this.productNo; }
            // Notifies on every assignment, even when the value is unchanged.
            set { this.productNo = value; OnPropertyChanged(() => this.ProductNo); }
        }

        /// <summary>シリアル番号</summary>
        public string SerialNo
        {
            get { return this.serialNo; }
            set { this.serialNo = value; OnPropertyChanged(() => this.SerialNo); }
        }

        /// <summary>ニックネーム</summary>
        public string NickName
        {
            get { return this.nickName; }
            set
            {
                // DisplayName and DisplayPIN both use the nickname; for example PIN "2", ProductNo
                // "M1" and NickName "left" give DisplayName "2:M1 left" and DisplayPIN "2(left)".
                this.nickName = value;
                OnPropertyChanged(() => this.NickName);
                // DisplayName is computed, so it has to be notified here for bound views to
                // refresh.
                OnPropertyChanged(() => this.DisplayName);
            }
        }

        /// <summary>接続状態</summary>
        public ConnectionStatus ConnectionState
        {
            get { return this.connectionState; }
            // Set by Connected() and by the IsOnline setter; assigning it directly does not change
            // IsOnline.
            set { this.connectionState = value; OnPropertyChanged(() => this.ConnectionState); }
        }

        /// <summary>接続しているモータ</summary>
        public List<Motor> Childs { get; set; } = new List<Motor>();

        List<IDevice> IDevice.Childs
        {
            // Builds a new list on each call, so adding to or removing from the returned list does
            // not change Childs.
            get { return this.Childs.Cast<IDevice>().ToList(); }
            // Keeps only Motor items and drops any other IDevice; a null list becomes an empty
            // list, so Childs is never set to null here.
            set { this.Childs = value?.OfType<Motor>().ToList() ?? new List<Motor>(); }
        }

        bool IDevice.UpdateForOffline(string productNo, string serialNo, string nickName)
        {
            // Forwards to the class's own UpdateForOffline and returns its result.
            return this.UpdateForOffline(productNo, serialNo, nickName);
        }

        /// <summary>接続された</summary>
        public virtual bool Connected()
        {
            // The base version only marks the state as connected and always reports success;
            // derived amplifiers can override it to do more.
            this.ConnectionState = ConnectionStatus.Connected;
            return true;
        }

        /// <summary>削除された</summary>
        public virtual bool Remove()
        {
            // Removal is treated as a disconnect, and its result is passed back unchanged.
            return this.DisConnected();
        }
        #endregion

        #region 機種・状態
        /// <summary>A6系のアンプか</summary>
        public bool IsA6 { get; protected set; }

        /// <summary>モック通信のアンプか</summary>
        public bool IsMock => this.Comm is MockCom;

        /// <summary>再生用のダミーアンプか</summary>
        public bool IsReplayDummy { get; set; }

        /// <summary>オフラインモードか</summary>
        public bool IsOfflineMode
        {
            get { return this.isOfflineMode; }
            // Notifies on each assignment, including assignments of the same value.
            set { this.isOfflineMode = value; OnPropertyChanged(() => this.IsOfflineMode); }
        }

        /// <summary>通信プロトコル</summary>
        public ProtocolTypes ProtocolType { get; set; }

        /// <summary>ネットワーク上の局番（PIN）</summary>
        public string PIN { get; set; } = string.Empty;

        /// <summary>他のアプリケーションが使っていて選べないアンプか</summary>
        public bool IsCompetition { get; set; }

        /// <summary>表示用のPIN</summary>
        public string DisplayPIN => string.IsNullOrEmpty(this.NickName) ? this.PIN : $"{this.PIN}({this.NickName})";

        /// <summary>モータの最大数</summary>
        public virtual int MaxMotorCount => 1;

        /// <summary>EEPROM初期化領域の状態</summary>
        public EepromInitRegionState EepromInitRegionState { get; set; } = EepromInitRegionState.Uncheck;

        /// <summary>ポーリング中か</summary>
        public bool IsPolling { get; set; } = true;

        /// <summary>実行権取得のメッセージを表示したか</summary>
        public bool IsViewedEnableGetExecutionRightMsg { get; set; }

        /// <summary>固有パラメータを読込済みか</summary>
        public bool IsAlreadyReadInherentParameters { get; set; }

        /// <summary>アンプの情報</summary>
        public AmpInfo AmpInfo { get; set; }

        /// <summary>ファームウェアのバージョン情報</summary>
        public IFirmwareVersionInfo VersionInfo { get; set; }

        /// <summary>エンコーダの情報</summary>
        public IEncoderInfo EncoderInfo { get; set; }

        /// <summary>トラブルシューティング情報</summary>
        public TroubleShootingInfo TroubleShootingInfo { get; set; } = new TroubleShootingInfo();

        /// <summary>アラーム・ワーニング</summary>
        public AlarmAndWarningsInfo AlarmAndWarnings { get; set; } = new AlarmAndWarningsInfo();

        /// <summary>アンプのパラメータ</summary>
        public List<Parameter> Parameters { get; set; } = new List<Parameter>();

        /// <summary>入力ピンの設定項目</summary>
        public ObservableCollection<PinSettingItem2> InputPinSettingItems { get; } = new ObservableCollection<PinSettingItem2>();

        /// <summary>出力ピンの設定項目</summary>
        public ObservableCollection<PinSettingItem2> OutputPinSettingItems { get; } = new ObservableCollection<PinSettingItem2>();
        #endregion

        #region 測定
        /// <summary>モニタの測定データ</summary>
        public MonitorMeasuredData MonitorMeasuredData { get; set; } = new MonitorMeasuredData();

        /// <summary>物理入出力のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemPhysicStatus { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>パルス積算のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemPulse { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>内部状態のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemInternal { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>論理出力のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicOutStatus { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>論理入力のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicInStatus { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>エンコーダ情報のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemEncorderInfo { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>アナログ入力のモニタ項目</summary>
        public ObservableCollection<MonitorItem> MonitorItemAnalogInput { get; set; } = new ObservableCollection<MonitorItem>();
        /// <summary>グラフに表示するデジタル項目</summary>
        public List<MonitorItem> SelectedDigitalGraphItems { get; set; } = new List<MonitorItem>();

        /// <summary>波形グラフの測定条件</summary>
        public WaveGraphicParameter WaveGraphicParameter { get; set; } = new WaveGraphicParameter();
        /// <summary>波形グラフの測定データ</summary>
        public List<WaveGraphicData> WaveGraphicDataList { get; set; } = new List<WaveGraphicData>();
        /// <summary>波形グラフの測定項目</summary>
        public List<WaveGraphItem> WaveGraphItems { get; set; } = new List<WaveGraphItem>();

        /// <summary>波形測定の状態</summary>
        public WaveMeasurementStatus WaveMeasurementStatus
        {
            get { return this.waveMeasurementStatus; }
            // WaveMeasurementStatusText is built from this value and gives an empty string for
            // Non.
            set { this.waveMeasurementStatus = value; OnPropertyChanged(() => this.WaveMeasurementStatus); }
        }

        /// <summary>波形測定の状態の表示文字列</summary>
        public string WaveMeasurementStatusText => this.WaveMeasurementStatus == WaveMeasurementStatus.Non ? string.Empty : this.WaveMeasurementStatus.ToString();

        /// <summary>波形測定の対象か</summary>
        public bool IsWaveGraphMeasurementTarget { get; set; }
        /// <summary>測定対象か</summary>
        public bool IsMeasuringTarget { get; set; }
        /// <summary>測定中か</summary>
        public bool IsMeasuring { get; set; }
        /// <summary>AIチューニングからの測定中か</summary>
        public bool IsMeasuringFromAITuning { get; set; }
        /// <summary>A7チューニングからの測定中か</summary>
        public bool IsMeasuringFromA7Tuning { get; set; }
        /// <summary>測定が完了したか</summary>
        public bool IsMeasurementCompleted { get; set; }
        /// <summary>シングルトリガか</summary>
        public bool IsSingleTrigger { get; set; }

        /// <summary>周波数特性の測定条件</summary>
        public FrequencyParameter FrequencyParameter { get; set; }
        /// <summary>周波数特性の測定データ</summary>
        public List<FrequencyData> FrequencyDataList { get; set; } = new List<FrequencyData>();

        /// <summary>FFTの状態</summary>
        public FFTStatus FFTStatus
        {
            get { return this.fftStatus; }
            // The FFT status is set here and by the FFT checks that report progress.
            set { this.fftStatus = value; OnPropertyChanged(() => this.FFTStatus); }
        }

        /// <summary>FFTの進捗</summary>
        public int FFTProgress
        {
            get { return this.fftProgress; }
            // Progress is stored as given, with no range check.
            set { this.fftProgress = value; OnPropertyChanged(() => this.FFTProgress); }
        }

        /// <summary>FFTで自動サーボオンするか</summary>
        public bool IsFFTAutoServoOn { get; set; }

        /// <summary>オートチューニングの測定回数</summary>
        public int AutoTuningMeasurementNum { get; set; }
        /// <summary>オートチューニングの測定時間</summary>
        public int AutoTuningMeasurementTime { get; set; }
        /// <summary>発振検出レベル</summary>
        public int OscillationDetectionLevel { get; set; }
        #endregion

        #region IDeviceTreeItem
        /// <summary>ツリー項目の種別</summary>
        public DeviceTreeItemTypes DeviceTreeItemTypes => DeviceTreeItemTypes.Parent;

        /// <summary>表示順</summary>
        public int SequenceNo
        {
            get { return this.sequenceNo; }
            // Sets the node's position among its sibling amplifiers in the tree.
            set { this.sequenceNo = value; OnPropertyChanged(() => this.SequenceNo); }
        }

        /// <summary>シリーズ名</summary>
        public string SeriesName => SeriesInfo.Instance.GetSeriesInfo(this.ProductNo)?.SeriesName ?? string.Empty;

        /// <summary>省略シリーズ名</summary>
        public string OmissionSeriesName => this.SeriesName;

        /// <summary>表示名</summary>
        public string DisplayName => string.IsNullOrEmpty(this.NickName) ? this.DisplayNameWithoutNickName : $"{this.DisplayNameWithoutNickName} {this.NickName}";

        /// <summary>ニックネームを除いた表示名</summary>
        public string DisplayNameWithoutNickName => string.IsNullOrEmpty(this.PIN) ? this.ProductNo : $"{this.PIN}:{this.ProductNo}";

        string IDeviceTreeItem.ProductNo
        {
            // Routes through the public property, so tree writes raise the same notification as
            // direct writes.
            get { return this.ProductNo; }
            set { this.ProductNo = value; }
        }

        /// <summary>展開状態</summary>
        public bool IsExpanded
        {
            get { return this.isExpanded; }
            // Bound two-way by the tree view, so the user's expand and collapse is kept here.
            set { this.isExpanded = value; OnPropertyChanged(() => this.IsExpanded); }
        }

        /// <summary>選択状態</summary>
        public bool IsSelected
        {
            get { return this.isSelected; }
            // Every assignment notifies, so a view can select this node in code.
            set { this.isSelected = value; OnPropertyChanged(() => this.IsSelected); }
        }

        /// <summary>表示状態</summary>
        public Visibility Visibility
        {
            get { return this.visibility; }
            // Collapsed or Hidden takes the node out of the tree view without removing it from
            // Childs.
            set { this.visibility = value; OnPropertyChanged(() => this.Visibility); }
        }

        /// <summary>アイコン</summary>
        public virtual ImageSource Icon => null;

        /// <summary>有効状態</summary>
        public bool IsEnabled
        {
            get { return this.isEnabled; }
            // A disabled node stays visible but cannot be used in the tree.
            set { this.isEnabled = value; OnPropertyChanged(() => this.IsEnabled); }
        }

        /// <summary>子項目（モータ）</summary>
        public IEnumerable<IDeviceTreeItem> Children => this.Childs.OfType<IDeviceTreeItem>();

        /// <summary>接続種別</summary>
        public ConnectionTypes ConnectionType
        {
            get { return this.connectionType; }
            // Notifies on each assignment.
            set { this.connectionType = value; OnPropertyChanged(() => this.ConnectionType); }
        }

        /// <summary>子項目があるか</summary>
        public bool HasChildrenItem => this.Childs.Count > 0;

        /// <summary>親が選択されているか</summary>
        public bool IsParentSelected
        {
            get { return this.isParentSelected; }
            // Lets the node show that its parent is selected without being selected itself.
            set { this.isParentSelected = value; OnPropertyChanged(() => this.IsParentSelected); }
        }

        /// <summary>アラーム数</summary>
        public int AlarmCount
        {
            get { return this.alarmCount; }
            // DisplayState depends on AlarmCount, so it is notified here as well.
            set { this.alarmCount = value; OnPropertyChanged(() => this.AlarmCount); OnPropertyChanged(() => this.DisplayState); }
        }

        /// <summary>ワーニング数</summary>
        public int WarningCount
        {
            get { return this.warningCount; }
            // DisplayState also depends on WarningCount, so it is notified together with it.
            set { this.warningCount = value; OnPropertyChanged(() => this.WarningCount); OnPropertyChanged(() => this.DisplayState); }
        }

        /// <summary>表示状態</summary>
        public DisplayStates DisplayState
        {
            get
            {
                // The first matching check wins, so offline hides alarms and warnings; for
                // example, an offline amp with AlarmCount 3 still shows Off.
                if (!this.IsOnline) return DisplayStates.Off;
                // Alarms take precedence over warnings: AlarmCount 1 with WarningCount 5 gives
                // Error.
                if (this.AlarmCount > 0) return DisplayStates.Error;
                // Reached only when online with no alarms, so WarningCount 2 gives Warrning
                // whatever the servo state is.
                if (this.WarningCount > 0) return DisplayStates.Warrning;
                // IsServoOn decides the state only when the amp is online and has no alarms or
                // warnings.
                return this.IsServoOn ? DisplayStates.ServoOn : DisplayStates.ServoOff;
            }
        }

        /// <summary>表示状態の文字列</summary>
        public string DisplayStateText => this.DisplayState.ToString();

        /// <summary>エンコーダID</summary>
        public int EncoderId { get; set; }

        /// <summary>エンコーダ種別</summary>
        public EncoderType EncoderType { get; set; }

        /// <summary>1回転データ</summary>
        public int SingleTurn { get; set; }
        #endregion
    }
}
