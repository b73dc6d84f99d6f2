/*
 * Drives a safety-function monitor page. Shown builds the combo lists and demo tables once, then,
 * while the monitor type is Realtime, starts a System.Timers.Timer whose interval is the selected
 * sampling cycle; Closing stops that timer again. Each tick runs MonitorPolling, which, only while
 * IsMeasuring is true, writes random on/off states into the physical I/O rows and a random value
 * into the selected item of each graph row. IsMeasuring and lockMonitorTimer are the state shared
 * between the UI thread and the timer callback, so start, stop and polling all touch the flag
 * inside that lock. Table contents come from the static tuple lists at the end of the class; only
 * the sampling cycle choices are read from WelvarexManager.Instance.
 */
using SampleProject.Model.Common;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.ViewModel.Monitor;
using SampleProject.ViewModel.Pages;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Timers;
using SolveRex.ViewModel;
using SampleProject.Model.Device;

namespace SampleProject.ViewModel.SafetySettings
{
    /// <summary>
    /// 機能安全モニタViewModelクラス
    /// </summary>
    public class SafetyMonitorPageVm : PageVmBase
    {
        #region 定数
        /// <summary>
        /// プロットポイント数(サンプリング周期の倍率)
        /// </summary>
        public const int MaxPlotCount = 20;
        #endregion

        #region フィールド
        /// <summary>
        /// 対象となるモニタの表示時間
        /// </summary>
        private SampleProject.ViewModel.Monitor.MonitorTypes selectedMonitorType = MonitorTypes.Realtime;

        /// <summary>
        /// 選択された機能安全
        /// </summary>
        private string selectedSafetyFunction;

        /// <summary>
        /// 選択されたサンプリング周期
        /// </summary>
        private CommonComboxItem selectedSamplingCycle;

        /// <summary>
        /// 選択された信号名表示
        /// </summary>
        private SignalLabelTypeItem selectedSignalLabelType;

        /// <summary>
        /// 監視しきい値表示チェック
        /// </summary>
        private bool isCheckedDisplayMonitoringThresholds;

        /// <summary>
        /// 初期化を行ったかどうか
        /// </summary>
        private bool isInitialized = false;

        /// <summary>
        /// ページが表示中かどうか
        /// </summary>
        private bool isVisibled = false;

        /// <summary>
        /// リアルタイム値の計測を行っているかどうか
        /// </summary>
        private bool isMeasuring = false;

        /// <summary>
        /// リアルタイム測定を行っている場合の、サンプリング周期
        /// </summary>
        private Timer monitorTimer;

        /// <summary>
        /// monitorTimerプロパティ用のロック
        /// </summary>
        private object lockMonitorTimer = new object();
        #endregion

        #region プロパティ
        /// <summary>
        /// サンプリングコンボデータソース
        /// </summary>
        public List<CommonComboxItem> SamplingCycleList { get; } = new List<CommonComboxItem>();

        /// <summary>
        /// 表示コンボボックスリスト
        /// </summary>
        public List<SignalLabelTypeItem> SignalLabelTypeList { get; } = new List<SignalLabelTypeItem>();

        /// <summary>
        /// 機能安全コンボボックスリスト
        /// </summary>
        public List<string> SafetyFunctionList { get; } = new List<string>() { "SS1", "SLS", "SSM", "SBC" };

        /// <summary>
        /// 物理入出力ステータスのリスト
        /// </summary>
        public ObservableCollection<MonitorItem> SampleMonitorItemPhysicStatusList { get; } = new ObservableCollection<MonitorItem>();

        /// <summary>
        /// 機能安全モニタデータグリッド用のリスト
        /// </summary>
        public ObservableCollection<DigitalGraphItem> SampleSafetyMonitorDataGridRowItemList { get; } = new ObservableCollection<DigitalGraphItem>();
        #endregion

        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public SafetyMonitorPageVm()
        {
            ForceOutputSignalChangeCommand = new DelegateCommand(ExecuteForceOutputSignalCommand);
            ReadPresetSettingCommand = new DelegateCommand(ExecuteReadPresetSettingCommand);
            SavePresetSettingCommand = new DelegateCommand(ExecuteSavePresetSettingCommand);

            // Set through the field rather than the property, so no change notification is raised
            // during construction; the first entry is "SS1".
            selectedSafetyFunction = SafetyFunctionList[0];

            // Filled here rather than in Init, so the label choices and their first-item selection
            // exist before the page is first shown.
            InitSignalLabelTypeList();
        }

        /// <summary>
        /// デストラクタ
        /// </summary>
        ~SafetyMonitorPageVm()
        {

        }

        #endregion

        #region コマンド
        /// <summary>
        /// Written under lockMonitorTimer by the start and stop handlers and read under the same
        /// lock by MonitorPolling; every set raises a change notification, even when the value is
        /// unchanged.
        /// </summary>
        public bool IsMeasuring
        {
            get { return isMeasuring; }
            set
            {
                this.isMeasuring = value;
                OnPropertyChanged(() => IsMeasuring);
            }
        }

        /// <summary>
        /// Has no change notification. Shown and Closing read it to decide whether to start or stop
        /// measurement, and nothing in this class assigns it beyond its Realtime default.
        /// </summary>
        public MonitorTypes SelectedMonitorType
        {
            get { return selectedMonitorType; }
            set { selectedMonitorType = value; }
        }

        /// <summary>
        /// 選択済みサンプリング周期
        /// </summary>
        public CommonComboxItem SelectedSamplingCycle
        {
            get { return selectedSamplingCycle; }
            // Changing the selection does not retune a running timer; the interval is taken only
            // when ExecuteStartMonitorCommand calls UpdateMonitorTimer.
            set
            {
                selectedSamplingCycle = value;
                OnPropertyChanged(() => SelectedSamplingCycle);
            }
        }

        /// <summary>
        /// 選択された信号名表示
        /// </summary>
        public SignalLabelTypeItem SelectedSignalLabelType
        {
            get { return selectedSignalLabelType; }
            set
            {
                selectedSignalLabelType = value;
                OnPropertyChanged(() => SelectedSignalLabelType);
            }
        }

        /// <summary>
        /// 強制出力信号設定ボタンの押下可否
        /// </summary>
        public bool IsEnableForceOutputSignalChange
        {
            get { return true; }
        }

        /// <summary>
        /// 監視しきい値表示チェック
        /// </summary>
        public bool IsCheckedDisplayMonitoringThresholds
        {
            get { return isCheckedDisplayMonitoringThresholds; }
            set 
            { 
                isCheckedDisplayMonitoringThresholds = value;
                OnPropertyChanged(() => IsCheckedDisplayMonitoringThresholds);
            }
        }

        /// <summary>
        /// 選択された機能安全
        /// </summary>
        public string SelectedSafetyFunction
        {
            get { return selectedSafetyFunction; }
            set 
            { 
                selectedSafetyFunction = value;
                OnPropertyChanged(() => SelectedSafetyFunction);
            }
        }

        /// <summary>
        /// パラメータ監視データグリッド用のパラメータリスト
        /// </summary>
        public ObservableCollection<SafetyParameterDataGridRowItem> SampleSafetyParameterDataGridRowItemList
        {
            // Builds a new collection with new row objects on every read, so two reads yield
            // distinct instances and row edits are not kept between reads. Each tuple's five
            // fields go to the row constructor in order.
            get
            {
                ObservableCollection<SafetyParameterDataGridRowItem> result = new ObservableCollection<SafetyParameterDataGridRowItem>();

                foreach(Tuple<int, int, string, int, int> item in sampleDataSourceSafetyParameterList)
                {
                    SafetyParameterDataGridRowItem row = new SafetyParameterDataGridRowItem(item.Item1, item.Item2, item.Item3, item.Item4, item.Item5);
                    result.Add(row);
                }

                return result;
            }
        }

        /// <summary>
        /// 強制出力信号設定コマンド
        /// </summary>
        public DelegateCommand ForceOutputSignalChangeCommand { get; set; }

        /// <summary>
        /// 設定プリセット読込コマンド
        /// </summary>
        public DelegateCommand ReadPresetSettingCommand { get; set; }

        /// <summary>
        /// 設定プリセット保存コマンド
        /// </summary>
        public DelegateCommand SavePresetSettingCommand { get; set; }
        #endregion
        #region メソッド
        /// <summary>
        /// グラフの最大値
        /// </summary>
        private int MaxPlotValue
        {
            get
            {
                // Span of the graph is MaxPlotCount samples times the cycle value, e.g. 20 × 1000
                // = 20000 for the default cycle; with no cycle selected the result is 0.
                if (SelectedSamplingCycle == null)
                {
                    return 0;
                }
                return MaxPlotCount * SelectedSamplingCycle.Value;
            }
        }

        /// <summary>
        /// mode用のグラフの最大値
        /// </summary>
        private int MaxPlotValueForMode
        {
            get
            {
                // モード値は常に最大値
                return MaxPlotValue;
            }
        }

        /// <summary>
        /// 画面Shown時の処理
        /// </summary>
        public override void Shown()
        {
            P7Log.Print(P7LogTypes.Normal, "初期表示処理 開始", 1);

            // Init runs only on the first Shown; later Shown calls reuse the lists built then.
            if (!isInitialized)
            {
                isInitialized = true;
                Init();
            }

            // 測定対象がリアルタイムであれば、プロパティ初期値より測定を開始する
            if (SelectedMonitorType == MonitorTypes.Realtime && !isVisibled)
            {
                // The isVisibled check keeps a second Shown without an intervening Closing from
                // starting measurement again; the flag is cleared only in Closing.
                ExecuteStartMonitorCommand();
            }

            isVisibled = true;

            P7Log.Print(P7LogTypes.Normal, "初期表示処理 終了", 1);
        }

        /// <summary>
        /// 画面Closing時の処理
        /// </summary>
        /// <returns>処理が中断されたかどうか（常にfalse）</returns>
        public override bool Closing(CloseReason closeReason = CloseReason.Succession)
        {
            P7Log.Print(P7LogTypes.Normal, "終了処理 開始", 1);

            // リアルタイム測定を行っている場合は、そのタイマーを停止
            if (SelectedMonitorType == MonitorTypes.Realtime)
            {
                // The stop handler halts the timer only when IsMeasuring is set, so the
                // unconditional Stop that follows also covers a timer left running while the flag
                // was already false.
                ExecuteStopMonitorCommand();
            }
            monitorTimer?.Stop();

            // 接続を解除した時以外はタイマー破棄
            if (closeReason != CloseReason.RemoveDevice)
            {
                // For RemoveDevice the stopped timer instance is kept and reused by the next
                // UpdateMonitorTimer, which then only changes its interval; for any other reason
                // it is disposed and nulled, so a fresh timer is created later.
                monitorTimer?.Dispose();
                monitorTimer = null;
            }

            // ページ非表示状態にする
            isVisibled = false;

            P7Log.Print(P7LogTypes.Normal, "終了処理 終了", 1);
            return false;
        }
        /// <summary>
        /// リアルタイム値測定を開始するコマンドの処理
        /// </summary>
        private void ExecuteStartMonitorCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "測定開始 開始", 1);

            // モニタポーリング時の排他制御
            lock (lockMonitorTimer)
            {
                // The flag is raised before the timer starts, so the first Elapsed callback is not
                // discarded by MonitorPolling's IsMeasuring check.
                IsMeasuring = true;
            }
            // 測定開始時点の周期で監視タイマーを動作させる
            if (SelectedSamplingCycle != null)
            {
                // The cycle value becomes the interval in milliseconds, e.g. 1000 gives one tick
                // per second; System.Timers.Timer throws for a non-positive interval.
                UpdateMonitorTimer(SelectedSamplingCycle.Value);
            }
            // If no cycle is selected and no timer exists yet, monitorTimer is null and nothing
            // starts even though IsMeasuring is now true; a timer kept from an earlier run
            // restarts with its previous interval.
            monitorTimer?.Start();

            P7Log.Print(P7LogTypes.Normal, "測定開始 終了", 1);
        }

        /// <summary>
        /// リアルタイム値測定を停止するコマンドの処理
        /// </summary>
        private void ExecuteStopMonitorCommand()
        {
            P7Log.Print(P7LogTypes.Normal, "測定停止 開始", 1);

            // Clearing the flag inside the lock means a tick already waiting on the lock returns
            // without updating once it gets in.
            lock (lockMonitorTimer)
            {
                if (IsMeasuring)
                {
                    IsMeasuring = false;
                    monitorTimer?.Stop();
                }
            }

            P7Log.Print(P7LogTypes.Normal, "測定停止 終了", 1);
        }

        /// <summary>
        /// 強制出力信号ボタン押下処理
        /// </summary>
        private void ExecuteForceOutputSignalCommand()
        {
        }

        /// <summary>
        /// 設定プリセット読込ボタン押下処理
        /// </summary>
        private void ExecuteReadPresetSettingCommand()
        {
        }

        /// <summary>
        /// 設定プリセット保存ボタン押下処理
        /// </summary>
        private void ExecuteSavePresetSettingCommand()
        {
        }

        /// <summary>
        /// サンプリング周期初期化処理
        /// </summary>
        private void InitSamplingCycle()
        {
            SamplingCycleList.Clear();

            // The list is cleared first so repeated calls do not add duplicates, and the order
            // follows WelvarexManager.Instance.SamplingCycles.
            foreach (var sc in WelvarexManager.Instance.SamplingCycles)
            {
                // Value holds the cycle, which MaxPlotValue multiplies and UpdateMonitorTimer uses
                // as the interval; Label is the text shown in the combo box.
                SamplingCycleList.Add(new CommonComboxItem() { Label = sc.Name, Value = sc.Cycle });
            }
        }

        /// <summary>
        /// サンプリング周期の初期化とデフォルト値の選択
        /// </summary>
        private void UpdateSamplingCycleForDeviceChanged()
        {
            InitSamplingCycle();

            // デフォルトのサンプリング周期をセット
            SelectedSamplingCycle = SamplingCycleList.Find(x => x.Value == 1000);
        }

        /// <summary>
        /// 機能安全モニタテーブル初期化処理
        /// </summary>
        private void InitSafetyMonitorArray()
        {
            // 物理入出力ステータステーブル初期化
            CreateMonitorItemPhysicStatusList();

            // 機能安全モニタテーブル初期化
            CreateSafetyMonitorItemList();
        }

        /// <summary>
        /// 指定した時間のリアルタイム測定用タイマーインスタンスを作成・更新する
        /// </summary>
        /// <param name="interval"></param>
        private void UpdateMonitorTimer(int interval)
        {
            P7Log.Print(P7LogTypes.Normal, "リアルタイム測定のサンプリング周期変更 開始", 1);

            if (monitorTimer == null)
            {
                // A new timer has no handlers yet, so the removal does nothing here; together the
                // two lines leave exactly one MonitorPolling subscription per timer instance.
                // AutoReset keeps its default of true, so ticks repeat until Stop.
                monitorTimer = new Timer();
                //イベント二重登録防止のため抹消してから登録
                monitorTimer.Elapsed -= MonitorPolling;
                monitorTimer.Elapsed += MonitorPolling;
            }
            // Stopped before the interval change and not restarted here; the caller starts it, so
            // calling this method alone leaves the timer halted.
            monitorTimer.Stop();
            monitorTimer.Interval = interval;

            P7Log.Print(P7LogTypes.Normal, "リアルタイム測定のサンプリング周期変更 終了", 1);
        }

        /// <summary>
        /// リアルタイム値の再取得
        /// </summary>
        /// <param name="sender">イベント送信元オブジェクト</param>
        /// <param name="e">イベントデータ</param>
        private void MonitorPolling(object sender, ElapsedEventArgs e)
        {
            // Elapsed is raised on a thread-pool thread, so this lock orders each tick against
            // start and stop on the UI thread; the random update runs while the lock is held.
            lock (lockMonitorTimer)
            {
                if (!IsMeasuring)
                {
                    return;
                }
                UpdateSampleValueRandom();
            }
        }

        /// <summary>
        /// 信号名表示コンボボックス初期化処理
        /// </summary>
        private void InitSignalLabelTypeList()
        {
            // Order matters: index 0, the Name entry, becomes the default selection.
            SignalLabelTypeList.Add(new SignalLabelTypeItem() { Type = SignalLabelType.Name, Label = Resources.MonitorSignalLabelName });
            SignalLabelTypeList.Add(new SignalLabelTypeItem() { Type = SignalLabelType.Symbol, Label = Resources.MonitorSignalLabelSymbol });
            SelectedSignalLabelType = SignalLabelTypeList[0];
        }

        /// <summary>
        /// 初期化処理
        /// </summary>
        private void Init()
        {
            // The sampling cycle must be selected before InitSafetyMonitorArray runs, because the
            // graph rows are constructed with MaxPlotValueForMode, which reads
            // SelectedSamplingCycle.
            UpdateSamplingCycleForDeviceChanged();
            InitSafetyMonitorArray();
            IsCheckedDisplayMonitoringThresholds = true;
        }

        /// <summary>
        /// 物理入出力ステータステーブル作成
        /// </summary>
        private void CreateMonitorItemPhysicStatusList()
        {
            SampleMonitorItemPhysicStatusList.Clear();

            // Existing rows are cleared first; each tuple's five fields go to the five-argument
            // MonitorItem constructor in order.
            foreach (Tuple<int, string, int, string, bool> item in sampleDataSourceMonitorItemPhysicStatusList)
            {
                MonitorItem monitorItem = new MonitorItem(item.Item1, item.Item2, item.Item3, item.Item4, item.Item5);
                SampleMonitorItemPhysicStatusList.Add(monitorItem);
            }
        }

        /// <summary>
        /// 機能安全モニタテーブル作成
        /// </summary>
        private void CreateSafetyMonitorItemList()
        {
            SampleSafetyMonitorDataGridRowItemList.Clear();

            // One collection is built and handed to all three graph rows, so the rows share the
            // same MonitorItem objects.
            ObservableCollection<MonitorItem> monitorItems = new ObservableCollection<MonitorItem>();
            foreach (Tuple<int, string, int> item in sampleDataSourceSafetyMonitorItemList)
            {
                MonitorItem monitorItem = new MonitorItem(item.Item1, item.Item2, item.Item3);
                monitorItems.Add(monitorItem);
            }

            for (int index = 0; index < 3; index++)
            {
                // MaxPlotValueForMode is evaluated per row but gives the same value each time,
                // since the selected cycle does not change inside this loop.
                DigitalGraphItem graphItem = new DigitalGraphItem(monitorItems, MaxPlotValueForMode);
                SampleSafetyMonitorDataGridRowItemList.Add(graphItem);
            }

            // 初期選択は「未選択」
            foreach (DigitalGraphItem graphItem in SampleSafetyMonitorDataGridRowItemList)
            {
                // Each row starts on the item named "未選択", the entry with value 0 in the monitor
                // item source; FirstOrDefault yields null if no item has that name.
                graphItem.SelectedMonitorItem = graphItem.DigitalGraphItems.FirstOrDefault(x => x.SampleDisplayName == "未選択");
            }
        }

        /// <summary>
        /// デモ用のモニタ値をランダムに更新する
        /// </summary>
        private void UpdateSampleValueRandom()
        {
            // A new generator seeded from Environment.TickCount is created on each tick.
            Random random = new Random(Environment.TickCount);

            foreach (MonitorItem item in SampleMonitorItemPhysicStatusList)
            {
                // Next(0, 10) returns 0 to 9; results 5 to 9 map to on, so each status is on with
                // even odds.
                item.SampleOnOff = random.Next(0, 10) >= 5;
            }

            foreach (DigitalGraphItem graphItem in SampleSafetyMonitorDataGridRowItemList)
            {
                // Next(0, 100) yields 0 to 99, written to whichever item the row currently
                // selects; because rows share items, rows selecting the same item see the last
                // value written.
                graphItem.SelectedMonitorItem.SampleDisplayValue = random.Next(0, 100);
            }
        }
        #endregion


        #region 監視機能安全のデモ用データ
        /// <summary>
        /// Each entry's five fields are passed in order to the SafetyParameterDataGridRowItem
        /// constructor on every read of the parameter list property.
        /// </summary>
        private static List<Tuple<int, int, string, int, int>> sampleDataSourceSafetyParameterList = new List<Tuple<int, int, string, int, int>>()
        {
            Tuple.Create<int, int, string, int, int>(10, 311, "監視時間(t2) [10ms]", 300, 600),
            Tuple.Create<int, int, string, int, int>(10, 312, "監視速度(s1) [指令単位]", 400, 800),
            Tuple.Create<int, int, string, int, int>(10, 315, "監視位置(p1) [指令単位]", 500, 1000)
        };
        /// <summary>
        /// Three fields per entry, passed to the three-argument MonitorItem constructor; the "未選択"
        /// entry is the one every graph row selects initially.
        /// </summary>
        private static List<Tuple<int, string, int>> sampleDataSourceSafetyMonitorItemList = new List<Tuple<int, string, int>>()
        {
            Tuple.Create<int, string, int>(300, "未選択", 0),
            Tuple.Create<int, string, int>(301, "実速度[r/min]", 1),
            Tuple.Create<int, string, int>(302, "DI1(SS1開始)", 2),
            Tuple.Create<int, string, int>(303, "DO3(STO出力)", 3)
        };

        /// <summary>
        /// Five fields per entry, passed in order to the five-argument MonitorItem constructor for
        /// the physical I/O status table.
        /// </summary>
        private static List<Tuple<int, string, int, string, bool>> sampleDataSourceMonitorItemPhysicStatusList = new List<Tuple<int, string, int, string, bool>>()
        {
            Tuple.Create<int, string, int, string, bool>(311, "DI1", 5, "SS1開始", true),
            Tuple.Create<int, string, int, string, bool>(312, "DI2", 7, "XXXXX", false),
            Tuple.Create<int, string, int, string, bool>(313, "DI3", 8, "XXXXX", false),
            Tuple.Create<int, string, int, string, bool>(321, "DO1", 1, "XXXXX", false),
            Tuple.Create<int, string, int, string, bool>(322, "DO2", 25, "XXXXX", false),
            Tuple.Create<int, string, int, string, bool>(323, "DO3", 3, "STO出力", true)
        };
        #endregion

        /// <summary>
        /// A combo entry that also carries the label form; InitSignalLabelTypeList creates the two
        /// entries, and the selected one tells which form of signal label to show.
        /// </summary>
        public class SignalLabelTypeItem : CommonComboxItem
        {
            /// <summary>
            /// 信号名表示タイプ
            /// </summary>
            public SignalLabelType Type { get; set; }


        }

        /// <summary>
        /// One graph row: a list of selectable monitor items and the currently selected one,
        /// announcing selection changes both through PropertyChanged and through its own
        /// ItemChanged event.
        /// </summary>
        public class DigitalGraphItem:ViewModelBase
        {
            /// <summary>
            /// デジタルグラフのリスト
            /// </summary>
            public ObservableCollection<MonitorItem> DigitalGraphItems { get; } = new ObservableCollection<MonitorItem>();

            /// <summary>
            /// 選択されたモニタリング項目
            /// </summary>
            private MonitorItem selectedMonitorItem;

            public DigitalGraphItem(ObservableCollection<MonitorItem> digitalItems, int xMax)
            {
                // Replaces the property's initial empty collection with the caller's instance, so
                // rows built from the same collection share it.
                DigitalGraphItems = digitalItems;
            }

            public delegate void ChangedEventHandler(object sender, ParameterArgs e);

            /// <summary>
            /// Y軸選択変更時のイベントハンドラ
            /// </summary>
            public event ChangedEventHandler ItemChanged;

            /// <summary>
            /// 選択されたモニタリング項目
            /// </summary>
            public MonitorItem SelectedMonitorItem
            {
                get { return selectedMonitorItem; }
                set
                {
                    selectedMonitorItem = value;
                    OnPropertyChanged(() => SelectedMonitorItem);
                    // Raised after PropertyChanged with null event args on every set, including
                    // when the same item is set again.
                    ItemChanged?.Invoke(this, null);
                }
            }
        }

    }
}
