/*
 * Runs the monitor page in two modes: live monitoring of the edit devices, and replay of recorded
 * files through the replay amp list. Both modes set a seek position, through SliderValue or
 * FileCurrentPos. The seek position moves the shared time axis (AdjustGraphXaxis, then
 * SetXaxisRange), redraws the analog and digital waveforms from the selected amp (SeekGraph), and
 * refills each amp's monitor items for the table view (UpdateGridOnSeekPositionValue). Samples
 * come from each amp's in-memory state window, or from the temporary file through MonFileIO when
 * they fall outside it. State changes that affect which commands are enabled are pushed to the
 * view through RaiseStateChanged.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Timers;
using System.Windows;
using OxyPlot;
using OxyPlot.Axes;
using OxyPlot.Series;
using SampleProject.Model.Common;
using SampleProject.Model.Device;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Pages;
using SampleProject.ViewModel.Common;
using SolveRex.ViewModel;

namespace SampleProject.ViewModel.Monitor
{
    /// <summary>
    /// モニタページのVM(フィールド・プロパティ・コンストラクタ・グラフ処理)
    /// </summary>
    public partial class MonitorPageVm : PageVmBase, IDisposable
    {
        #region Const
        /// <summary>警告の二要素NO</summary>
        private readonly int WarningCommand2FVarNo = 21;

        /// <summary>グラフに表示するサンプル数</summary>
        private const int MaxPlotCount = 100;

        /// <summary>メモリ上に保持するサンプル数(それ以前は一時ファイルから読む)</summary>
        private const int OnMemoryDataMax = MaxPlotCount;

        /// <summary>mon5ファイルの拡張子</summary>
        private const string MoniterFileExtensionMon5 = ".mon5";

        /// <summary>日時の表示形式</summary>
        private const string DateDisplayFormat = "yyyy/MM/dd HH:mm:ss";
        #endregion

        #region Field
        private readonly object lockMonitorTimer = new object();
        /// <summary>
        /// SeekGraph holds this lock for the whole redraw, so two seeks cannot clear and refill the
        /// series at the same time.
        /// </summary>
        private readonly object lockSeek = new object();
        private readonly object lockFilePlayTimer = new object();
        private readonly object forceOuputWindowLock = new object();

        /// <summary>測定を自動停止するサンプル数</summary>
        private int samplingMaxCount = 864000;

        /// <summary>
        /// This is the backing field for the amp whose data the graphs and item lists show. In live
        /// mode it comes from the edit devices, and in replay mode from the replay list.
        /// </summary>
        private ServoAmp selectedAmp;
        /// <summary>
        /// This field keeps the replay-mode selection, so switching back to replay restores that
        /// amp instead of the live one.
        /// </summary>
        private ServoAmp selectedReplayAmp;
        private MonitorTypes selectedMonitorType = MonitorTypes.Monitoring;
        private CommonComboxItem selectedSamplingCycle;
        private SignalLabelTypeItem selectedSignalLabelType;
        private MonitorDisplayTypes selectedMonitorDisplayType = MonitorDisplayTypes.GraphDisplay;
        private MonitorPinInfo selectedGraphDisplayItem;
        private bool isPulseOffsetMode;
        private bool isMeasuring;
        private bool needsSaveConfirm;
        private bool isInitialized;
        private bool isVisibled;
        private bool isSliderDrag;
        private bool disposed;
        private double sliderValue;
        private double sliderMaximum;
        private double sliderMinimum;
        private int fileCurrentPos;
        /// <summary>
        /// This is the last sample index of the replayed file.
        /// </summary>
        private int fileSampleMax;
        /// <summary>
        /// This is the time per replayed sample. FilePlayingDate adds it in milliseconds for each
        /// sample of position, and the default is 1000.
        /// </summary>
        private int fileMonitorInterval = 1000;
        /// <summary>
        /// This multiplier is shown next to Rewind and FastFoward in FilePlayStatusText.
        /// </summary>
        private int playSpeed = 1;
        private FilePlayStatus filePlayStatus = FilePlayStatus.Stop;
        /// <summary>
        /// This field holds the status that was active when Pause was entered. It is set only on
        /// the transition into Pause.
        /// </summary>
        private FilePlayStatus playStatusBeforePause = FilePlayStatus.Stop;
        private DateTime measurementDate = DateTime.Now;
        /// <summary>
        /// This is the start time of the replayed recording. FilePlayingDate offsets it by the
        /// current position.
        /// </summary>
        private DateTime fileRecordDate = DateTime.Now;
        private string selectedFilePath = string.Empty;
        private Timer monitorTimer;
        private Timer filePlayTimer;
        private ForceOutputDialogVm forceOutputDialogVm;
        /// <summary>
        /// This is the single analog line of StatusModel. SeekGraph refills it from the item chosen
        /// in SelectedGraphDisplayItem.
        /// </summary>
        private readonly LineSeries statusSeries = new LineSeries();
        private readonly ObservableCollection<DeviceVisibleInfo> monitorDeviceVisibleInfos = new ObservableCollection<DeviceVisibleInfo>();
        private readonly ObservableCollection<DeviceVisibleInfo> fileDeviceVisibleInfos = new ObservableCollection<DeviceVisibleInfo>();
        #endregion

        #region Constructor
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public MonitorPageVm()
        {
            this.StartMonitorCommand = new DelegateCommand(() => this.ExecuteStartMonitorCommand());
            this.StopMonitorCommand = new DelegateCommand(() => this.ExecuteStopMonitorCommand());
            this.ForceOutputSignalChangeCommand = new DelegateCommand(() => this.ExecuteForceOutputSignalCommand());
            this.MultiTurnClearCommand = new DelegateCommand(() => this.ExecuteMultiTurnClearCommand());
            this.SaveFileCommand = new DelegateCommand(() => this.ExecuteSaveFileCommand());
            this.LoadFileCommand = new DelegateCommand(() => this.ExecuteLoadFileCommand());
            this.StartFilePlayCommand = new DelegateCommand(() => this.ExecuteStartFilePlayCommand());
            this.StopFilePlayCommand = new DelegateCommand(() => this.ExecuteStopFilePlayCommand());
            this.PauseFilePlayCommand = new DelegateCommand(() => this.ExecutePauseFilePlayCommand());
            this.RewindFileCommand = new DelegateCommand(() => this.ExecuteRewindFileCommand());
            this.FastFowardFileCommand = new DelegateCommand(() => this.ExecuteFastFowardFileCommand());

            // 波形(時間軸・値軸)
            this.StatusModel.Axes.Add(new LinearAxis
            {
                Position = AxisPosition.Bottom,
                Minimum = 0.0,
                Maximum = MaxPlotCount * 1000,
                AbsoluteMinimum = 0.0,
                MajorGridlineStyle = LineStyle.Dot,
                MinorGridlineStyle = LineStyle.Dot,
                IsZoomEnabled = false,
                StringFormat = "0",
            });
            // Axes[0] is the bottom time axis added just above, and this left axis becomes
            // Axes[1]. Later code finds them by position (AxisChanged, time range, Title,
            // StringFormat), so the order of these two Add calls must stay.
            this.StatusModel.Axes.Add(new LinearAxis
            {
                Position = AxisPosition.Left,
                MajorGridlineStyle = LineStyle.Dot,
                MinorGridlineStyle = LineStyle.Dot,
                IsZoomEnabled = false,
            });
            this.statusSeries.Color = OxyColors.RoyalBlue;
            this.StatusModel.Series.Add(this.statusSeries);
            // This handler is attached to the time axis. SetXaxisRange detaches it while it sets
            // the range itself.
            this.StatusModel.Axes[0].AxisChanged += this.AxisDragged;

            this.InitSignalLabelTypeList();
        }
        #endregion

        #region Action
        /// <summary>
        /// Gets or sets 表形式モニタの列を作り直す(Viewが設定する)
        /// </summary>
        public Action InitDataGridColumnsAction { get; set; }

        /// <summary>
        /// Gets or sets アンプの列の表示・非表示を切り替える(Viewが設定する)
        /// </summary>
        public Action<ServoAmp, Visibility> ChangeDataGridColumnsVisibilityAction { get; set; }
        #endregion

        #region Property
        /// <summary>
        /// Gets 表形式モニタの列となるアンプ(列の並び順)
        /// </summary>
        public List<ServoAmp> TargetAmps
        {
            get
            {
                // A new list is built on each get, so callers get a snapshot. Its order is the
                // order of the table columns.
                return (this.SelectedMonitorType == MonitorTypes.Monitoring) ? PanatermManager.Instance.EditDevices.ToList() : this.ReplayDummyDeviceList.ToList();
            }
        }

        /// <summary>
        /// Gets ファイル再生用のアンプ
        /// </summary>
        public ObservableCollection<ServoAmp> ReplayDummyDeviceList { get; } = new ObservableCollection<ServoAmp>();

        /// <summary>
        /// Gets or sets モニタの種類(リアルタイム/ファイル再生)
        /// </summary>
        public MonitorTypes SelectedMonitorType
        {
            get
            {
                return this.selectedMonitorType;
            }

            set
            {
                // Setting the same mode returns at once, so the running measurement or playback is
                // not stopped and the grid is not rebuilt.
                if (this.selectedMonitorType == value)
                {
                    return;
                }

                // 切り替え前のモードの動作を止める
                if (this.selectedMonitorType == MonitorTypes.Monitoring)
                {
                    // The stop call runs while selectedMonitorType still holds the old mode,
                    // because the field is assigned only after this if/else.
                    this.ExecuteStopMonitorCommand();
                }
                else
                {
                    this.ExecuteStopFilePlayCommand();
                }

                this.selectedMonitorType = value;
                this.OnPropertyChanged(() => this.SelectedMonitorType);
                this.OnPropertyChanged(() => this.MultiDeviceVisibleInfos);
                // TargetAmps depends on the mode, so the column source is announced again here.
                this.OnPropertyChanged(() => this.TargetAmps);

                if (value == MonitorTypes.Monitoring)
                {
                    // The first edit device flagged IsSelected becomes the selected amp. If none
                    // is flagged, the selection is null.
                    this.SelectedAmp = PanatermManager.Instance.EditDevices.Where(x => x.IsSelected).FirstOrDefault();
                }
                else
                {
                    this.SelectedAmp = this.selectedReplayAmp;
                }

                // This runs after the mode and amp are set, so the rebuilt grid uses the new
                // TargetAmps.
                this.InitMultiGridView();

                // 非表示のアンプの列を非表示にする
                foreach (DeviceVisibleInfo info in this.MultiDeviceVisibleInfos.Where(x => !x.IsMonitorDisplayItem))
                {
                    // Columns are first rebuilt visible, then the amps not marked as monitor
                    // display items are collapsed one by one. The action may be unset, in which
                    // case nothing happens.
                    this.ChangeDataGridColumnsVisibilityAction?.Invoke(info.Amp, Visibility.Collapsed);
                }

                // Changing the mode changes CanFileSeek, force output and multi-turn clear, so
                // their enabled states are refreshed.
                this.RaiseStateChanged();
            }
        }

        /// <summary>
        /// Gets or sets 測定中か
        /// </summary>
        public bool IsMeasuring
        {
            get
            {
                return this.isMeasuring;
            }

            set
            {
                // There is no equality check, so every set raises the notifications and refreshes
                // the dependent enabled states.
                this.isMeasuring = value;
                this.OnPropertyChanged(() => this.IsMeasuring);
                this.RaiseStateChanged();
            }
        }

        /// <summary>
        /// Gets or sets 保存していない測定データがあるか
        /// </summary>
        public bool NeedsSaveConfirm
        {
            get
            {
                return this.needsSaveConfirm;
            }

            set
            {
                this.needsSaveConfirm = value;
                this.OnPropertyChanged(() => this.NeedsSaveConfirm);
            }
        }

        /// <summary>
        /// Gets 測定を開始できるか
        /// </summary>
        public bool CanStart
        {
            get
            {
                // Starting requires that no measurement is running and that at least one amp is
                // not offline.
                return !this.IsMeasuring && !this.IsAllOfflineState;
            }
        }

        /// <summary>
        /// Gets 全アンプがオフラインか(ファイル再生のみ可能)
        /// </summary>
        public bool IsOfflineMode
        {
            get
            {
                return this.IsAllOfflineState;
            }
        }

        /// <summary>
        /// Gets 出力信号強制出力が可能か
        /// </summary>
        public bool IsEnableForceOutputSignalChange
        {
            get
            {
                // Force output needs live mode and an online selected amp. Unlike multi-turn
                // clear, it is allowed while measuring.
                return this.SelectedMonitorType == MonitorTypes.Monitoring && this.SelectedAmp != null && this.SelectedAmp.IsOnline;
            }
        }

        /// <summary>
        /// Gets 多回転クリアが可能か
        /// </summary>
        public bool IsEnableMultiTurnClear
        {
            get
            {
                // Multi-turn clear has the same conditions as force output and is also blocked
                // during a measurement.
                return this.SelectedMonitorType == MonitorTypes.Monitoring && this.SelectedAmp != null && this.SelectedAmp.IsOnline && !this.IsMeasuring;
            }
        }

        /// <summary>
        /// Gets or sets サンプリング周期一覧
        /// </summary>
        public ObservableCollection<CommonComboxItem> SamplingCycleList { get; } = new ObservableCollection<CommonComboxItem>();

        /// <summary>
        /// Gets or sets 選択中のサンプリング周期
        /// </summary>
        public CommonComboxItem SelectedSamplingCycle
        {
            get
            {
                return this.selectedSamplingCycle;
            }

            set
            {
                this.selectedSamplingCycle = value;
                this.OnPropertyChanged(() => this.SelectedSamplingCycle);
            }
        }

        /// <summary>
        /// Gets 信号名の表示種類一覧
        /// </summary>
        public ObservableCollection<SignalLabelTypeItem> SignalLabelTypeList { get; } = new ObservableCollection<SignalLabelTypeItem>();

        /// <summary>
        /// Gets or sets 選択中の信号名の表示種類
        /// </summary>
        public SignalLabelTypeItem SelectedSignalLabelType
        {
            get
            {
                return this.selectedSignalLabelType;
            }

            set
            {
                this.selectedSignalLabelType = value;
                this.OnPropertyChanged(() => this.SelectedSignalLabelType);
                // A null selection is stored and announced, but the grid labels are left as they
                // were.
                if (value != null)
                {
                    this.UpdateGridSignalLabelType(value.Type);
                }
            }
        }

        /// <summary>
        /// Gets or sets 入出力信号の表示種類
        /// </summary>
        public MonitorDisplayTypes SelectedMonitorDisplayType
        {
            get
            {
                return this.selectedMonitorDisplayType;
            }

            set
            {
                this.selectedMonitorDisplayType = value;
                this.OnPropertyChanged(() => this.SelectedMonitorDisplayType);
                // The display type is applied to both live and replay devices whatever the current
                // mode, so switching modes later needs no reapplying.
                foreach (ServoAmp amp in PanatermManager.Instance.EditDevices.Concat(this.ReplayDummyDeviceList))
                {
                    this.UpdateMinitorTypeList(amp, value);
                }
            }
        }

        /// <summary>
        /// Gets or sets PULSE値をオフセットするか
        /// </summary>
        public bool IsPulseOffsetMode
        {
            get
            {
                return this.isPulseOffsetMode;
            }

            set
            {
                this.isPulseOffsetMode = value;
                this.OnPropertyChanged(() => this.IsPulseOffsetMode);
                // The pulse reset runs on every set, even when the value does not change.
                this.PulseReset(true);
            }
        }

        /// <summary>
        /// Gets アナロググラフに表示できる項目
        /// </summary>
        public ObservableCollection<MonitorPinInfo> GraphDisplayItems { get; } = new ObservableCollection<MonitorPinInfo>();

        /// <summary>
        /// Gets or sets アナロググラフに表示する項目
        /// </summary>
        public MonitorPinInfo SelectedGraphDisplayItem
        {
            get
            {
                return this.selectedGraphDisplayItem;
            }

            set
            {
                this.selectedGraphDisplayItem = value;
                this.OnPropertyChanged(() => this.SelectedGraphDisplayItem);
                this.ChangeAnalogGraphDataTarget();
            }
        }

        /// <summary>
        /// Gets デジタル波形の表示項目
        /// </summary>
        public ObservableCollection<DigitalGraphItem> SelectedDigitalGraphItems { get; } = new ObservableCollection<DigitalGraphItem>();

        /// <summary>
        /// Gets アナログ波形
        /// </summary>
        public PlotModel StatusModel { get; } = new PlotModelForPreventException();

        /// <summary>
        /// Gets or sets スライダー位置(表示範囲の右端の時間)
        /// </summary>
        public double SliderValue
        {
            get
            {
                return this.sliderValue;
            }

            set
            {
                // The equality guard stops a redundant redraw when the view writes back the same
                // value.
                if (this.sliderValue == value)
                {
                    return;
                }

                this.sliderValue = value;
                this.OnPropertyChanged(() => this.SliderValue);

                // In replay mode the value is only stored. Replay seeking goes through
                // FileCurrentPos instead.
                if (this.SelectedMonitorType != MonitorTypes.Monitoring)
                {
                    return;
                }

                this.AdjustGraphXaxis(value);
                this.SeekGraph();
                // Amps with a zero sampling cycle are skipped, because the cycle is used as a
                // divisor below. The sequence is copied with ToList before the loop.
                foreach (ServoAmp amp in PanatermManager.Instance.EditDevices.Where(d => d.IsMeasuringTarget && d.MonitorMeasuredData.SamplingCycle != 0).ToList())
                {
                    // The slider time is turned into a zero-based sample index. With a value of
                    // 5000 and a cycle of 1000, 5000/1000 - 1 = 4, the fifth sample. Values below
                    // one cycle give -1, which the callee ignores.
                    this.UpdateGridOnSeekPositionValue(amp, (int)(value / amp.MonitorMeasuredData.SamplingCycle) - 1);
                }
            }
        }

        /// <summary>
        /// Gets or sets スライダー最大値
        /// </summary>
        public double SliderMaximum
        {
            get
            {
                return this.sliderMaximum;
            }

            set
            {
                this.sliderMaximum = value;
                this.OnPropertyChanged(() => this.SliderMaximum);
                this.OnPropertyChanged(() => this.IsEnabledSliderDrag);
            }
        }

        /// <summary>
        /// Gets or sets スライダー最小値
        /// </summary>
        public double SliderMinimum
        {
            get
            {
                return this.sliderMinimum;
            }

            set
            {
                this.sliderMinimum = value;
                this.OnPropertyChanged(() => this.SliderMinimum);
                this.OnPropertyChanged(() => this.IsEnabledSliderDrag);
            }
        }

        /// <summary>
        /// Gets スライダー(表示範囲)を動かせるか
        /// </summary>
        public bool IsEnabledSliderDrag
        {
            get
            {
                // Dragging is allowed only when not measuring and when the slider span is wider
                // than MaxPlotValue, so there is more data than one view shows.
                return !this.IsMeasuring && this.SliderMaximum - this.SliderMinimum > this.MaxPlotValue;
            }
        }

        /// <summary>
        /// Gets 測定開始日時
        /// </summary>
        public string MonitoringDate
        {
            get
            {
                return this.measurementDate.ToString(DateDisplayFormat);
            }
        }

        /// <summary>
        /// Gets or sets ファイル再生状態
        /// </summary>
        public FilePlayStatus FilePlayStatus
        {
            get
            {
                return this.filePlayStatus;
            }

            set
            {
                // Only the first change into Pause records the previous status. Setting Pause
                // again keeps the original status instead of overwriting it with Pause.
                if (value == FilePlayStatus.Pause && this.filePlayStatus != FilePlayStatus.Pause)
                {
                    this.playStatusBeforePause = this.filePlayStatus;
                }

                this.filePlayStatus = value;
                this.OnPropertyChanged(() => this.FilePlayStatus);
                this.RaiseStateChanged();
            }
        }

        /// <summary>
        /// Gets ファイル再生状態の表示文字列
        /// </summary>
        public string FilePlayStatusText
        {
            get
            {
                if (this.FilePlayStatus == FilePlayStatus.Rewind || this.FilePlayStatus == FilePlayStatus.FastFoward)
                {
                    // For example, fast forward at speed 2 is shown as "FastFoward x2".
                    return $"{this.FilePlayStatus} x{this.playSpeed}";
                }

                return this.FilePlayStatus.ToString();
            }
        }

        /// <summary>
        /// Gets ファイル再生中にシークできるか
        /// </summary>
        public bool CanFileSeek
        {
            get
            {
                // Seeking needs a loaded file (at least one replay amp) and a player that is
                // stopped in Ready or Pause.
                return this.ReplayDummyDeviceList.Count > 0 &&
                    (this.FilePlayStatus == FilePlayStatus.Ready || this.FilePlayStatus == FilePlayStatus.Pause);
            }
        }

        /// <summary>
        /// Gets or sets 再生ファイルのサンプリング周期
        /// </summary>
        public int FileMonitorInterval
        {
            get
            {
                return this.fileMonitorInterval;
            }

            set
            {
                this.fileMonitorInterval = value;
                this.OnPropertyChanged(() => this.FileMonitorInterval);
            }
        }

        /// <summary>
        /// Gets or sets 再生ファイルの最終サンプル位置
        /// </summary>
        public int FileSampleMax
        {
            get
            {
                return this.fileSampleMax;
            }

            set
            {
                this.fileSampleMax = value;
                this.OnPropertyChanged(() => this.FileSampleMax);
            }
        }

        /// <summary>
        /// Gets or sets 再生位置(サンプル番号)
        /// </summary>
        public int FileCurrentPos
        {
            get
            {
                return this.fileCurrentPos;
            }

            set
            {
                this.fileCurrentPos = value;
                this.OnPropertyChanged(() => this.FileCurrentPos);

                // Each replay amp's items are refilled for the new sample index before the graph
                // moves. The list is copied with ToList for the loop.
                foreach (ServoAmp amp in this.ReplayDummyDeviceList.ToList())
                {
                    this.UpdateGridOnSeekPositionValue(amp, value);
                }

                // The axis is set before SeekGraph, so the redrawn points land in the new window.
                this.AdjustGraphXaxis(this.SeekPosition);
                this.SeekGraph();
                this.OnPropertyChanged(() => this.FilePlayingDate);
            }
        }

        /// <summary>
        /// Gets 再生位置の記録日時
        /// </summary>
        public string FilePlayingDate
        {
            get
            {
                // The position is cast to double before multiplying, so a large position times the
                // interval cannot overflow int. Position 30 at interval 1000 gives the record date
                // plus 30 seconds.
                return this.fileRecordDate.AddMilliseconds((double)this.fileCurrentPos * this.FileMonitorInterval).ToString(DateDisplayFormat);
            }
        }

        /// <summary>
        /// Gets 内部情報表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemInternal => this.SelectedAmp?.MonitorItemInternal ?? new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets PULSE値表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPulse => this.SelectedAmp?.MonitorItemPulse ?? new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets エンコーダ情報表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemEncorderInfo => this.SelectedAmp?.MonitorItemEncorderInfo ?? new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets アナログ入力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemAnalogInput => this.SelectedAmp?.MonitorItemAnalogInput ?? new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets 物理入出力表示のリスト
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemPhysicStatus => this.SelectedAmp?.MonitorItemPhysicStatus ?? new ObservableCollection<MonitorItem>();

        /// <summary>
        /// Gets 論理入力表示のリスト(現在の制御モードで有効なもの)
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicInStatus
        {
            get
            {
                // A new filtered collection is built on each get. Edits to it do not reach the
                // amp's own list, and a null amp gives an empty collection.
                ServoAmp amp = this.selectedAmp;
                if (amp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }

                ControlModeTypes mode = this.GetCurrentControlMode(amp);
                // Only items that IsValid accepts for the amp's current control mode are kept, so
                // the visible rows change with the mode.
                return new ObservableCollection<MonitorItem>(amp.MonitorItemLogicInStatus.Where(item => item.IsValid(mode)));
            }
        }

        /// <summary>
        /// Gets 論理出力表示のリスト(現在の制御モードで有効なもの)
        /// </summary>
        public ObservableCollection<MonitorItem> MonitorItemLogicOutStatus
        {
            get
            {
                ServoAmp amp = this.selectedAmp;
                if (amp == null)
                {
                    return new ObservableCollection<MonitorItem>();
                }

                ControlModeTypes mode = this.GetCurrentControlMode(amp);
                // The output list is filtered by the same control mode rule as the input list
                // above.
                return new ObservableCollection<MonitorItem>(amp.MonitorItemLogicOutStatus.Where(item => item.IsValid(mode)));
            }
        }

        /// <summary>
        /// Gets 選択アンプにアナログ入力項目があるか
        /// </summary>
        public bool ExistsMonitorItemAnalogInput => this.MonitorItemAnalogInput.Count > 0;

        /// <summary>
        /// Gets 表形式モニタにアナログ入力の行があるか
        /// </summary>
        public bool ExistsMultiMonitorItemAnalogInput => this.MonitorDataGridRowItemsAnalogInputInfo.Count > 0;

        /// <summary>Gets 表形式モニタ 内部情報</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsInternal { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ PULSE総和</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsPulseTotal { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ エンコーダ情報</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsEncoderInfo { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ アナログ入力</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsAnalogInputInfo { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ 物理入出力</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsPhysical { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ 論理入力</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsLogicalIn { get; } = new ObservableCollection<MonitorDataGridRowItem>();

        /// <summary>Gets 表形式モニタ 論理出力</summary>
        public ObservableCollection<MonitorDataGridRowItem> MonitorDataGridRowItemsLogicalOut { get; } = new ObservableCollection<MonitorDataGridRowItem>();
        #endregion

        #region Graph
        /// <summary>
        /// 測定開始時にグラフを初期化する
        /// </summary>
        /// <param name="samplingCycle">サンプリング周期</param>
        private void UpdateGraph(int samplingCycle)
        {
            // The analog line and every digital line are emptied before a new measurement, so no
            // points from an earlier run remain.
            this.statusSeries.Points.Clear();
            foreach (DigitalGraphItem item in this.SelectedDigitalGraphItems)
            {
                item.LineSeries.Points.Clear();
            }

            // The first window covers MaxPlotCount samples. With a cycle of 500 the range is 0 to
            // 50000.
            this.SetXaxisRange(0, MaxPlotCount * samplingCycle);
            this.SeekGraph();
        }

        /// <summary>
        /// シーク位置が表示範囲の右端になるよう時間軸を合わせる
        /// </summary>
        /// <param name="seekPosition">シーク位置(時間)</param>
        private void AdjustGraphXaxis(double seekPosition)
        {
            double width = this.MaxPlotValueForMode;
            // The left edge is held at zero until the seek passes one window width. With a width
            // of 100000, a seek of 30000 shows 0–100000, and a seek of 250000 shows 150000–250000.
            double maximum = Math.Max(seekPosition, width);
            this.SetXaxisRange(maximum - width, maximum);
        }

        /// <summary>
        /// 全波形の時間軸の範囲を設定する
        /// </summary>
        private void SetXaxisRange(double minimum, double maximum)
        {
            // The analog model and every digital timing chart share the same time range, so all
            // waveforms stay aligned. Models without axes are skipped.
            var models = new List<PlotModel> { this.StatusModel };
            models.AddRange(this.SelectedDigitalGraphItems.Select(x => x.TimingChartModel));
            foreach (PlotModel model in models.Where(m => m.Axes.Count > 0))
            {
                // Handlers are detached so the reset below is not taken for a user drag.
                model.Axes[0].AxisChanged -= this.AxisDragged;
                model.Axes[0].Minimum = minimum;
                model.Axes[0].Maximum = maximum;
                // Reset drops any zoom or pan on the axis, so the new Minimum and Maximum take
                // effect. The handler is reattached only after the reset.
                model.Axes[0].Reset();
                model.Axes[0].AxisChanged += this.AxisDragged;
            }
        }

        /// <summary>
        /// 表示アンプのデータから波形を描き直す
        /// </summary>
        private void SeekGraph()
        {
            // The amp is read once, so the whole redraw uses the same amp even if the selection
            // changes meanwhile.
            ServoAmp amp = this.SelectedAmp;

            // The plot models' SyncRoot keeps the points from changing while a view renders them.
            lock (this.lockSeek)
            lock (this.StatusModel.SyncRoot)
            {
                // The lock order is lockSeek, then StatusModel.SyncRoot, then each chart's
                // SyncRoot.
                this.statusSeries.Points.Clear();
                MonitorItem target = this.GetAnalogGraphTarget(amp);
                if (target != null)
                {
                    // The display values are copied with ToList before AddRange. A missing target
                    // leaves the analog line empty.
                    this.statusSeries.Points.AddRange(target.DisplayValues.ToList());
                }

                foreach (DigitalGraphItem item in this.SelectedDigitalGraphItems.ToList())
                {
                    lock (item.TimingChartModel.SyncRoot)
                    {
                        item.LineSeries.Points.Clear();
                        // Dummy items and digital rows with no selection are left as an empty
                        // line.
                        if (item.SelectedMonitorItem != null && !item.SelectedMonitorItem.IsDummy)
                        {
                            item.LineSeries.Points.AddRange(item.SelectedMonitorItem.CommandValues.ToList());
                        }
                    }

                    // Each chart is invalidated after its own SyncRoot is released.
                    item.TimingChartModel.InvalidatePlot(true);
                }

                // アラーム・オフライン期間の表示
                foreach (var annotation in this.StatusModel.Annotations.Where(a => a.Tag is string).ToList())
                {
                    // Only annotations tagged with a string are removed and rebuilt below.
                    // Annotations without such a tag stay.
                    this.StatusModel.Annotations.Remove(annotation);
                }

                this.UpdateGraphAmpState(this.StatusModel, false);
                this.UpdateGraphAmpState(this.StatusModel, true);
                this.UpdateGraphAnnotation();
            }

            // The invalidation runs after both locks are released.
            this.StatusModel.InvalidatePlot(true);
        }

        /// <summary>
        /// アナロググラフに表示する項目を変更する
        /// </summary>
        private void ChangeAnalogGraphDataTarget()
        {
            MonitorItem target = this.GetAnalogGraphTarget(this.SelectedAmp);
            // The value axis title follows the target's unit and is cleared when there is no
            // target.
            this.StatusModel.Axes[1].Title = target?.Unit;
            this.SetMonitorGraphStringFormat(target);
            this.SeekGraph();
        }

        /// <summary>
        /// 選択中の表示項目にあたる、アンプのモニタ項目
        /// </summary>
        private MonitorItem GetAnalogGraphTarget(ServoAmp amp)
        {
            MonitorPinInfo info = this.SelectedGraphDisplayItem;
            if (amp == null || info == null)
            {
                return null;
            }

            // The item is searched in the internal and logic-output lists and must match both Id
            // and Command2FVarNo. The result is null when nothing matches.
            return amp.MonitorItemInternal.Concat(amp.MonitorItemLogicOutStatus)
                .FirstOrDefault(x => x.Id == info.Id && x.Command2FVarNo == info.Command2FVarNo);
        }

        /// <summary>
        /// 値軸の表示形式を項目の小数桁に合わせる
        /// </summary>
        /// <param name="item">表示形式の基準とする項目(nullなら整数)</param>
        private void SetMonitorGraphStringFormat(MonitorItem item)
        {
            int places = item?.ScalingDecimalPlaces ?? 0;
            // Two decimal places give "0.00". No item, or zero places, gives "0".
            this.StatusModel.Axes[1].StringFormat = places > 0 ? "0." + new string('0', places) : "0";
            this.StatusModel.InvalidatePlot(false);
        }

        /// <summary>
        /// デジタル波形の表示項目が変わった
        /// </summary>
        private void UpdateIoGraph(object sender, ParameterArgs e)
        {
            // This is an event handler. Any change to a digital display item triggers a full
            // redraw.
            this.SeekGraph();
        }

        /// <summary>
        /// 状態の変化で可否の変わるプロパティを通知する
        /// </summary>
        private void RaiseStateChanged()
        {
            // These properties are all computed from mode, measuring state, play status or
            // selection, so they are re-announced together after any of those changes.
            this.OnPropertyChanged(() => this.CanStart);
            this.OnPropertyChanged(() => this.CanFileSeek);
            this.OnPropertyChanged(() => this.IsEnabledSliderDrag);
            this.OnPropertyChanged(() => this.FilePlayStatusText);
            this.OnPropertyChanged(() => this.IsEnableForceOutputSignalChange);
            this.OnPropertyChanged(() => this.IsEnableMultiTurnClear);
        }
        #endregion

        #region Grid
        /// <summary>
        /// 指定サンプルの値を表形式モニタに表示する
        /// メモリに無いサンプルは一時ファイルから読む
        /// </summary>
        /// <param name="amp">アンプ</param>
        /// <param name="index">サンプル番号</param>
        private void UpdateGridOnSeekPositionValue(ServoAmp amp, int index)
        {
            // A null amp, a zero cycle or a negative index, such as -1 from the slider math,
            // leaves the items as they were.
            if (amp == null || amp.MonitorMeasuredData.SamplingCycle == 0 || index < 0)
            {
                return;
            }

            MonitorMeasuredData data = amp.MonitorMeasuredData;
            // The index is made relative to the in-memory window. With StateStartIndex 400, index
            // 450 gives offset 50 and is read from the list. Index 350 gives -50 and is read from
            // the file.
            int offset = index - data.StateStartIndex;
            MonitorAmpState state = (offset >= 0 && offset < data.MonitorAmpStateList.Count) ?
                data.MonitorAmpStateList[offset] : MonFileIO.GetAmpStateFromFile(amp, index);
            // A missing sample leaves the items showing their previous values.
            if (state?.State == null)
            {
                return;
            }

            foreach (MonitorItem item in amp.MonitorItemInternal.Concat(amp.MonitorItemPulse).Concat(amp.MonitorItemEncorderInfo).Concat(amp.MonitorItemAnalogInput))
            {
                if (item.Type == MonitorItemType.AnalogInput)
                {
                    // Analog input items also take the sample's control mode before their value is
                    // set.
                    item.CurrentControlMode = (ControlModeTypes)(byte)state.State.ControlMode;
                }

                // Internal, pulse, encoder and analog input items all read their value from the
                // main state by their Command2FVarNo.
                item.CommandValue = this.GetValueFromState(state.State, item.Command2FVarNo, out _);
            }

            foreach (MonitorItem item in amp.MonitorItemPhysicStatus)
            {
                if (item.Type == MonitorItemType.PhysicalInputSignalX3 || item.Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    // X3 physical signals are read as a bit from the main state and stored as 1 or
                    // 0. Other physical signals need the extended signal state.
                    item.CommandValue = state.State.X3PhysicalSignals[item.Command2FX3PhysicalSignalBit] ? 1 : 0;
                }
                else if (state.SignalState != null)
                {
                    item.CurrentControlMode = (ControlModeTypes)(byte)state.State.ControlMode;
                    item.CommandValue = this.GetValueFromExtendedSignalState(item, state.SignalState, out _);
                }
            }

            // Logic input and output values come only from the extended signal state. Without it
            // they keep their previous values.
            if (state.SignalState != null)
            {
                foreach (MonitorItem item in amp.MonitorItemLogicInStatus.Concat(amp.MonitorItemLogicOutStatus))
                {
                    item.CommandValue = this.GetValueFromExtendedSignalState(item, state.SignalState, out _);
                }
            }
        }

        /// <summary>
        /// 再生開始位置の値を表に出し、それより先の波形データを消す
        /// 再生位置が進むたびに一時ファイルから読み足す
        /// </summary>
        /// <param name="itemList">モニタ項目</param>
        /// <param name="seekPos">再生開始位置(時間)</param>
        /// <param name="interval">サンプリング周期</param>
        /// <param name="status">再生状態</param>
        private void SetStartDataToGridAndRemoveFutureGraphData(ObservableCollection<MonitorItem> itemList, int seekPos, int interval, FilePlayStatus status)
        {
            foreach (MonitorItem item in itemList)
            {
                // Points after the start position are dropped; the player adds them back.
                DataPoint[] past = item.CommandValues.Where(p => p.X <= seekPos).ToArray();
                // Display values are cut at the same time limit as the command values.
                DataPoint[] pastDisplay = item.DisplayValues.Where(p => p.X <= seekPos).ToArray();
                item.CommandValues.Clear();
                item.DisplayValues.Clear();
                foreach (DataPoint point in past)
                {
                    item.CommandValues.Add(point);
                }

                foreach (DataPoint point in pastDisplay)
                {
                    item.DisplayValues.Add(point);
                }

                // Only while playing is the current value set, from the last kept point's Y value
                // truncated to int.
                if (past.Length > 0 && status == FilePlayStatus.Play)
                {
                    item.CommandValue = (int)past.Last().Y;
                }
            }
        }

        /// <summary>
        /// 再生位置までの波形を一時ファイルから作り直し、PULSEのオフセットを更新する
        /// </summary>
        /// <param name="position">基準とするサンプル番号</param>
        /// <param name="isPulseOffsetMode">オフセットするか</param>
        private void UpdatePulseOffsetForReplayFile(int position, bool isPulseOffsetMode)
        {
            foreach (ServoAmp dev in this.ReplayDummyDeviceList.ToList())
            {
                int interval = dev.MonitorMeasuredData.SamplingCycle;
                // The window ends at the position, capped at the last recorded sample, and holds
                // up to MaxPlotCount samples. Position 250 with 1000 samples gives 151–250.
                // Position 2000 gives 900–999. Position 30 gives 0–30.
                int last = Math.Min(position, dev.MonitorMeasuredData.RealAmpStateDataCount - 1);
                int first = Math.Max(0, last - MaxPlotCount + 1);

                foreach (MonitorItem item in this.AllItems(dev))
                {
                    // Every item's points are cleared so the window is rebuilt only from the file.
                    item.CommandValues.Clear();
                    item.DisplayValues.Clear();
                }

                dev.MonitorMeasuredData.MonitorAmpStateList.Clear();
                // The in-memory state list is refilled from first, so
                // UpdateGridOnSeekPositionValue can find samples in this window by offset.
                dev.MonitorMeasuredData.StateStartIndex = first;
                MonitorAmpState lastState = null;
                for (int index = first; index <= last; index++)
                {
                    MonitorAmpState state = MonFileIO.GetAmpStateFromFile(dev, index);
                    // Samples that cannot be read from the file are skipped and add no points.
                    if (state?.State == null)
                    {
                        continue;
                    }

                    int time = state.Time;
                    this.SetResultFromAmpState(time, dev.MonitorItemInternal, state.State);
                    this.SetResultFromAmpState(time, dev.MonitorItemPulse, state.State);
                    this.SetResultFromAmpState(time, dev.MonitorItemEncorderInfo, state.State);
                    this.SetResultFromAmpState(time, dev.MonitorItemAnalogInput, state.State);
                    if (state.SignalState != null)
                    {
                        ControlModeTypes mode = (ControlModeTypes)(byte)state.State.ControlMode;
                        // The control mode of each sample is passed with the extended state, so
                        // the signal items for that sample are handled in that mode.
                        this.SetResultFromExtendedSignalState(time, dev.MonitorItemPhysicStatus, state.SignalState, mode);
                        this.SetResultFromExtendedSignalState(time, dev.MonitorItemLogicInStatus, state.SignalState, mode);
                        this.SetResultFromExtendedSignalState(time, dev.MonitorItemLogicOutStatus, state.SignalState, mode);
                    }

                    dev.MonitorMeasuredData.MonitorAmpStateList.Add(state);
                    lastState = state;
                }

                // Offsets are taken from the sample at the given position.
                dev.MonitorMeasuredData.OffsetValues.Clear();
                // Offsets come from the last sample read, which is the one at the position when it
                // was readable. With offset mode off, or no sample read, the offsets stay empty.
                if (isPulseOffsetMode && lastState != null)
                {
                    this.SetPulseOffset(dev, lastState.Time, lastState.State);
                }

                foreach (MonitorItem item in dev.MonitorItemPulse)
                {
                    item.IsPulseOffsetMode = isPulseOffsetMode;
                    // Items with no entry in OffsetValues get an offset of 0.
                    item.OffsetValue = dev.MonitorMeasuredData.OffsetValues.ContainsKey(item.Id) ? dev.MonitorMeasuredData.OffsetValues[item.Id] : 0;
                }
            }
        }

        /// <summary>
        /// アンプの全モニタ項目
        /// </summary>
        private IEnumerable<MonitorItem> AllItems(ServoAmp dev)
        {
            // The seven item lists of the amp are joined in a fixed order. The result is lazy, so
            // it reflects the lists at the time it is enumerated.
            return dev.MonitorItemInternal.Concat(dev.MonitorItemPulse).Concat(dev.MonitorItemEncorderInfo).Concat(dev.MonitorItemAnalogInput)
                .Concat(dev.MonitorItemPhysicStatus).Concat(dev.MonitorItemLogicInStatus).Concat(dev.MonitorItemLogicOutStatus);
        }
        #endregion
    }
}
