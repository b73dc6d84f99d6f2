/*
 * Holds application-wide state as one lazily created instance. This state covers found and edited
 * servo amps, the serial ports, the amps this process holds the execution right for, the log
 * switch and many named data collections shared between screens. UpdateDevices fills FoundDevices
 * from mock devices or by probing each port, and ConnectModule moves a found device into
 * EditDevices. Execution rights live in ExecutionAmps and, with this process's ID, in the saved
 * AppSettings.AmpExecutionInfos, and they are changed under executionLock. The database methods
 * read SQLite tables from a series file chosen by product number, or from a common file, and
 * return null when that file is missing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.IO;
using System.Linq;
using SampleProject.Drivers;
using SampleProject.Model.CommunicationSetting;
using SampleProject.Model.Entity.ParameterSettings;
using SampleProject.Model.Entity.Monitor;
using SampleProject.Model.Entity.Linear;
using SampleProject.Model.Entity.IOSetting;
using SampleProject.Model.Entity.CommunicationSetting;
using SampleProject.Model.Entity.Alarm;
using SampleProject.Model.AITuning;
using SampleProject.Model.Alarm;
using SampleProject.Model.Device;
using SampleProject.Model.DriveRecorder;
using SampleProject.Model.Entity;
using SampleProject.Model.Entity.AmpConnect;
using SampleProject.Model.Entity.BlockEditor;
using SampleProject.Model.Entity.DeviceInformation;
using SampleProject.Model.Entity.TroubleShooting;
using SampleProject.Model.FrequencyCharacteristic;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Linear;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Model.SafetySettings;
using SampleProject.Model.TrialRun;
using SampleProject.Model.TroubleShooting;
using SampleProject.Model.WaveGraphic;
using SampleProject.Types.Enums;

namespace SampleProject.Model.Managers
{
    /// <summary>
    /// アプリケーション全体で共有するデータ（編集中のデバイス、ポート、データベースの定義、測定データ）を保持するシングルトン
    /// </summary>
    public class PanatermManager
    {
        /// <summary>
        /// Lazy delays construction, so the once-per-second polling handler is attached only when
        /// Instance is first read.
        /// </summary>
        private static readonly Lazy<PanatermManager> instance = new Lazy<PanatermManager>(() => new PanatermManager());

        /// <summary>
        /// This lock orders execution-right changes between threads of this process only. Other
        /// processes see only what AppSettings.Save writes.
        /// </summary>
        private readonly object executionLock = new object();

        /// <summary>
        /// Every second the handler copies EditDevices with ToList before calling ConnectionPolling
        /// on each amp. Amps added or removed during those calls therefore do not change the loop.
        /// </summary>
        private PanatermManager()
        {
            // 接続処理(IFタスク): 編集中のアンプの接続状態を毎秒更新する
            PollingManager.Instance.Event_Every1sec += (sender, e) => this.EditDevices.ToList().ForEach(amp => amp.ConnectionPolling());
        }

        /// <summary>インスタンス</summary>
        public static PanatermManager Instance => instance.Value;

        #region デバイス
        /// <summary>編集中のデバイス</summary>
        public List<ServoAmp> EditDevices { get; } = new List<ServoAmp>();

        /// <summary>検索で見つかったデバイス</summary>
        public List<ServoAmp> FoundDevices { get; } = new List<ServoAmp>();

        /// <summary>実行権を取得しているアンプ</summary>
        public List<ServoAmp> ExecutionAmps { get; } = new List<ServoAmp>();

        /// <summary>ポート名ごとの通信コネクタ</summary>
        public Dictionary<string, CdcConnector> PortList { get; } = new Dictionary<string, CdcConnector>();

        /// <summary>メーカーモードか</summary>
        public bool IsMakerMode { get; set; }

        /// <summary>ログを出力するか</summary>
        public bool IsLogOutput { get; set; } = AppSettings.Instance.IsLogOutput == 1;

        /// <summary>オフラインモードか</summary>
        public bool IsOfflineMode { get; set; }

        /// <summary>アラーム・ワーニングの排他用</summary>
        public object LockAlarmAndWarnings { get; } = new object();

        /// <summary>モータオートセットアップの制御</summary>
        public MotorAutoSetupControl.MotorAutoSetupControl MotorAutoSetupControl { get; } = new MotorAutoSetupControl.MotorAutoSetupControl();

        /// <summary>デバイスの親（アンプ）を取得する</summary>
        public ServoAmp GetParent(object device)
        {
            // An amp is its own parent.
            if (device is ServoAmp amp)
            {
                return amp;
            }

            // Any other object is cast with as, so an object that is not a Motor is searched for
            // as null. The result is null when no edited amp lists the device among its Childs.
            return this.EditDevices.FirstOrDefault(d => d.Childs.Contains(device as Motor));
        }

        /// <summary>モータの親アンプの品番を取得する</summary>
        public string GetParentProductNo(object motor)
        {
            // Returns an empty string, not null, when no parent is found or its ProductNo is null.
            return this.GetParent(motor)?.ProductNo ?? string.Empty;
        }

        /// <summary>接続ポーリングを切り替える</summary>
        public void ChangeConnectionPolling(ServoAmp amp, bool isEnable)
        {
            // A null amp is ignored, so callers need no null check.
            if (amp != null)
            {
                amp.IsPolling = isEnable;
            }
        }

        /// <summary>デバイスの一覧を更新する</summary>
        public void UpdateDevices(ProtocolTypes protocolType, AppSettings appSettings)
        {
            // FoundDevices is cleared first, so a device from an earlier search that is not found
            // again drops out. EditDevices is left as it is.
            this.FoundDevices.Clear();
            if (protocolType == ProtocolTypes.Mock)
            {
                // In mock mode, each device MockManager reports is wrapped in a new amp. A device
                // that vanishes between the two lookups gives null and is skipped.
                foreach (var mock in MockManager.Instance.GetMockDevices())
                {
                    var amp = this.ConnectMockModule(mock.SerialNo, mock.ProductNo);
                    if (amp != null)
                    {
                        this.FoundDevices.Add(amp);
                    }
                }
            }
            else
            {
                // Each registered port is opened with a new serial link. Only ports that connect
                // produce an A7ServoAmp, which is filled by UpdateForOnline and tagged with the
                // port name as PIN. Ports that fail are skipped.
                foreach (var port in this.PortList)
                {
                    var com = new A7SerialCom(new AmpConnect.SerialOptions { Port = port.Key });
                    if (com.Connect())
                    {
                        var amp = new A7ServoAmp(com) { PIN = port.Key };
                        amp.UpdateForOnline();
                        this.FoundDevices.Add(amp);
                    }
                }
            }
        }

        /// <summary>シリアル番号と品番で見つかったデバイスに接続する</summary>
        public ServoAmp ConnectModule(string serialNo, string productNo, bool isAdd)
        {
            // Found devices with IsMock set are not matched here.
            var device = this.FoundDevices.FirstOrDefault(d => d.SerialNo == serialNo && d.ProductNo == productNo && !d.IsMock);
            // The device joins EditDevices only when isAdd is true and it is not already there, so
            // repeated calls add no duplicates. The match is returned either way, or null when
            // nothing matched.
            if (device != null && isAdd && !this.EditDevices.Contains(device))
            {
                this.EditDevices.Add(device);
            }

            return device;
        }

        /// <summary>モックデバイスに接続する</summary>
        public ServoAmp ConnectMockModule(string serialNo, string productNo)
        {
            // Note the argument order: GetMockDevice takes the product number first.
            var mock = MockManager.Instance.GetMockDevice(productNo, serialNo);
            if (mock == null)
            {
                return null;
            }

            var com = new MockCom(productNo, serialNo);
            // IsA6 equal to true selects A6ServoAmp. A product number without series info gives
            // null, which also falls back to A7ServoAmp.
            ServoAmp amp = SeriesInfo.Instance.GetSeriesInfo(productNo)?.IsA6 == true ? new A6ServoAmp(com) : new A7ServoAmp(com);
            amp.ProductNo = productNo;
            amp.SerialNo = serialNo;
            amp.ProtocolType = ProtocolTypes.Mock;
            // The new amp is not added to FoundDevices or EditDevices here. UpdateDevices adds it
            // to FoundDevices.
            amp.UpdateForOnline();
            return amp;
        }

        /// <summary>他のアンプを切断する</summary>
        public void DisconnectOtherAmps()
        {
            // Amps that hold the right but are not being edited are disconnected and removed.
            // ToList fixes the selection first, because removing from ExecutionAmps while the
            // Where query still enumerates it would throw. Their saved records in AppSettings stay
            // untouched.
            foreach (var amp in this.ExecutionAmps.Where(a => !this.EditDevices.Contains(a)).ToList())
            {
                amp.DisConnected();
                this.ExecutionAmps.Remove(amp);
            }
        }

        /// <summary>A6系の他のアンプを切断する</summary>
        public void DisconnectOtherAmpsForA6(List<ServoAmp> amps)
        {
            // Every amp passed in is disconnected and removed, whether or not it was in
            // ExecutionAmps. Saved records stay untouched.
            foreach (var amp in amps)
            {
                amp.DisConnected();
                this.ExecutionAmps.Remove(amp);
            }
        }

        /// <summary>実行権を取得する(他のツールが使っているアンプでは取得できない)</summary>
        public bool GetExecutionRight(ServoAmp amp)
        {
            // Checking, adding and saving happen under one lock, so two threads cannot interleave
            // their updates to the list and the settings.
            lock (this.executionLock)
            {
                // When the amp reports it is in use, nothing is changed and false is returned.
                if (amp.IsUsingGetExecutionRight())
                {
                    return false;
                }

                if (!this.ExecutionAmps.Contains(amp))
                {
                    this.ExecutionAmps.Add(amp);
                }

                AppSettings appSettings = AppSettings.Instance;
                // Any record for this serial, from any process, is replaced by one holding this
                // process's ID. For example, serial S recorded under process 100 becomes S under
                // the current process, and the settings are saved at once.
                appSettings.AmpExecutionInfos.RemoveAll(i => i.Serial == amp.SerialNo);
                appSettings.AmpExecutionInfos.Add(new AppSettings.AmpExecutionInfo(amp.SerialNo, System.Diagnostics.Process.GetCurrentProcess().Id));
                appSettings.Save();
                return true;
            }
        }

        /// <summary>実行権を解放する</summary>
        public void ReleaseExecutionRight(ServoAmp amp)
        {
            lock (this.executionLock)
            {
                // Removing an amp that is not in the list is harmless. The saved record is dropped
                // by serial, whichever process wrote it.
                this.ExecutionAmps.Remove(amp);
                this.RemoveExecutionInfos(AppSettings.Instance, i => i.Serial == amp.SerialNo);
            }
        }

        /// <summary>使っていないアンプの実行権を解放する</summary>
        public void ReleaseUnusedAmpExecution(AppSettings appSettings, List<ServoAmp> usedAmps)
        {
            lock (this.executionLock)
            {
                // In memory, only amps listed in usedAmps or EditDevices keep the right.
                this.ExecutionAmps.RemoveAll(a => !usedAmps.Contains(a) && !this.EditDevices.Contains(a));
                int pId = System.Diagnostics.Process.GetCurrentProcess().Id;
                // Only this process's records are checked. A record goes when no amp in usedAmps
                // or EditDevices has its serial. For example, with records A and B from this
                // process and C from another, and usedAmps holding A, only B is removed.
                this.RemoveExecutionInfos(appSettings, i => i.PId == pId && !usedAmps.Concat(this.EditDevices).Any(a => a.SerialNo == i.Serial));
            }
        }

        /// <summary>存在しないアンプの実行権を解放する(実行したプロセスが終わっているもの)</summary>
        public void ReleaseAmpExecutionByNonExistPId(AppSettings appSettings)
        {
            lock (this.executionLock)
            {
                // In memory, amps that are neither found nor edited lose the right.
                this.ExecutionAmps.RemoveAll(a => !this.FoundDevices.Contains(a) && !this.EditDevices.Contains(a));
                // A saved record is kept only while its process ID belongs to a running process.
                // This clears entries left by processes that have ended, whatever the amp.
                var pIds = System.Diagnostics.Process.GetProcesses().Select(p => p.Id).ToList();
                this.RemoveExecutionInfos(appSettings, i => !pIds.Contains(i.PId));
            }
        }

        /// <summary>全てのアンプの実行権を解放する(このプロセスのもの)</summary>
        public void ReleaseAllAmpExecution(AppSettings appSettings)
        {
            lock (this.executionLock)
            {
                // Every in-memory right of this process is dropped. Saved records of other
                // processes remain.
                this.ExecutionAmps.Clear();
                int pId = System.Diagnostics.Process.GetCurrentProcess().Id;
                this.RemoveExecutionInfos(appSettings, i => i.PId == pId);
            }
        }

        private void RemoveExecutionInfos(AppSettings appSettings, Predicate<AppSettings.AmpExecutionInfo> match)
        {
            // Save runs only when something was actually removed, so a release that changes
            // nothing writes no file. Null settings or a null list are skipped.
            if (appSettings?.AmpExecutionInfos != null && appSettings.AmpExecutionInfos.RemoveAll(match) > 0)
            {
                appSettings.Save();
            }
        }

        /// <summary>強制出力中のデバイスがあるか</summary>
        public bool IsExistForceOutputingDevice()
        {
            // Only online amps count, and any single child in force output is enough.
            return this.EditDevices.Any(d => d.IsOnline && d.Childs.Any(m => m.IsForceOutput));
        }
        #endregion

        #region 編集データ
        /// <summary>パラメータのデータ（名前ごと）</summary>
        public Dictionary<string, List<Parameter>> ParameterDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>ファイルから読んだパラメータのデータ</summary>
        public Dictionary<string, List<Parameter>> ParameterFileDatas { get; } = new Dictionary<string, List<Parameter>>();

        /// <summary>オンラインになったアンプのパラメータを読み、表示名の列として加える（ファイルの列と同じく名前ごと）</summary>
        public bool AddAmpParameterDatas(ServoAmp amp)
        {
            // The column keyed by DisplayName is replaced whatever ReadParameters returns. It uses
            // the first child's DisplayParameters, so the amp needs at least one child.
            bool result = amp.ReadParameters(true);
            this.ParameterDatas[amp.DisplayName] = amp.Childs[0].DisplayParameters;
            return result;
        }
        /// <summary>オブジェクトのデータ</summary>
        public Dictionary<string, ObjectData> ObjectDatas { get; } = new Dictionary<string, ObjectData>();
        /// <summary>ファイルから読んだオブジェクトのデータ</summary>
        public Dictionary<string, ObjectData> ObjectFileDatas { get; } = new Dictionary<string, ObjectData>();
        /// <summary>安全パラメータのデータ</summary>
        public Dictionary<string, List<Parameter>> SafetyParameterDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>FSoE設定のデータ</summary>
        public Dictionary<string, List<Parameter>> FsoeSettingDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>プリセットパラメータのデータ</summary>
        public Dictionary<string, List<Parameter>> PresetParameterDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>プリセットパラメータの既定データ</summary>
        public Dictionary<string, List<Parameter>> PresetParameterDefaultDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>お気に入りのプリセットパラメータ</summary>
        public Dictionary<string, List<Parameter>> PresetParameterFavariteDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>ファイルのプリセットパラメータ</summary>
        public Dictionary<string, List<Parameter>> PresetParameterFileDatas { get; } = new Dictionary<string, List<Parameter>>();
        /// <summary>ゲイン調整ページで選んだプリセット名</summary>
        public string SelectedPresetParameterNameOnGainTuningPage { get; set; } = string.Empty;
        /// <summary>お気に入りのユーザーパラメータID</summary>
        public List<int> FavoriteUserParameterIds { get; } = new List<int>();
        /// <summary>お気に入りのシステムパラメータID</summary>
        public List<int> FavoriteSystemParameterIds { get; } = new List<int>();
        /// <summary>お気に入りのオブジェクトID</summary>
        public List<int> FavoriteObjectIds { get; } = new List<int>();

        /// <summary>波形グラフの測定条件</summary>
        public List<WaveGraphicParameter> WaveGraphicParameters { get; set; } = new List<WaveGraphicParameter>();
        /// <summary>波形グラフの測定データ</summary>
        public List<WaveGraphicData> WaveGraphicDatas { get; } = new List<WaveGraphicData>();
        /// <summary>ファイルの波形グラフデータ</summary>
        public List<WaveGraphicData> WaveGraphicFileDatas { get; } = new List<WaveGraphicData>();
        /// <summary>アンプの波形グラフデータ</summary>
        public System.Collections.ObjectModel.ObservableCollection<WaveGraphicData> WaveGraphicAmpDatas { get; } = new System.Collections.ObjectModel.ObservableCollection<WaveGraphicData>();
        /// <summary>周波数特性の測定データ</summary>
        public List<FrequencyData> FFTDatas { get; } = new List<FrequencyData>();
        /// <summary>アンプの周波数特性データ</summary>
        public System.Collections.ObjectModel.ObservableCollection<FrequencyData> FFTAmpDatas { get; } = new System.Collections.ObjectModel.ObservableCollection<FrequencyData>();
        /// <summary>シミュレーションの周波数特性データ</summary>
        public List<FrequencyData> SimulationFFTDatas { get; } = new List<FrequencyData>();
        /// <summary>ドライブレコーダーの履歴</summary>
        public List<DriveRecorderHistoryInfo> DriveRecorderHistoryInfos { get; } = new List<DriveRecorderHistoryInfo>();

        /// <summary>トリガの組み合わせ（表示名）</summary>
        public List<string> TriggerCombinationList { get; } = Enum.GetNames(typeof(TriggerCombination)).ToList();
        /// <summary>トリガのフィルタ（表示名）</summary>
        public List<string> TriggerFilterList { get; } = new List<string>();
        /// <summary>サンプリング周期</summary>
        public List<SamplingCycleInfo> SamplingCycles { get; } = new List<SamplingCycleInfo>();
        /// <summary>倍率の一覧（共通DBの RateListItems、なければ空）</summary>
        public List<decimal> RateListItems => this.SelectCommon<RateListItemsEntity>()?.Select(e => new RateListItemInfo(e).Value).ToList() ?? new List<decimal>();

        /// <summary>安全機能のユーザー</summary>
        public List<UserInfo> SafetyUserInfos { get; } = new List<UserInfo>();
        /// <summary>安全機能にログイン中のユーザー</summary>
        public LoginUserInfo SafetyLoginUserInfo { get; set; } = new LoginUserInfo();

        /// <summary>安全パラメータの行を作る（filter に当たるパラメータは除く）</summary>
        public void InitSafetyParameterDataGridRows(IList rows, System.ComponentModel.PropertyChangedEventHandler parameterChanged, Func<Parameter, bool> filter)
        {
            // filter returning true excludes a parameter. The rows are built by the shared helper
            // below.
            this.InitParameterDataGridRows(this.SafetyParameterDatas, rows, parameterChanged, filter);
        }

        /// <summary>FSoE設定パラメータの行を作る（filter に当たるパラメータは除く）</summary>
        public void InitFsoeSettingParameterDataGridRows(IList rows, System.ComponentModel.PropertyChangedEventHandler parameterChanged, Func<Parameter, bool> filter)
        {
            this.InitParameterDataGridRows(this.FsoeSettingDatas, rows, parameterChanged, filter);
        }

        private void InitParameterDataGridRows(Dictionary<string, List<Parameter>> datas, IList rows, System.ComponentModel.PropertyChangedEventHandler parameterChanged, Func<Parameter, bool> filter)
        {
            // rows is emptied first, so each call rebuilds the grid from scratch.
            rows.Clear();
            // Rows come only from the first list the dictionary enumerates, while every row also
            // receives the whole dictionary. An empty dictionary leaves rows empty.
            foreach (var param in datas.Values.FirstOrDefault()?.Where(p => !filter(p)) ?? Enumerable.Empty<Parameter>())
            {
                rows.Add(new ViewModel.ParameterSettings.ParameterDataGridRowItem(param, datas, parameterChanged));
            }
        }
        #endregion

        #region データベース
        /// <summary>品番のシリーズDBから、エンティティの名前（Entity を除く）の表を読む（DBが無ければ null）</summary>
        private List<T> Select<T>(string productNo, string where = null, params object[] args)
        {
            // A null product number is looked up as an empty string.
            var dbName = SeriesInfo.Instance.GetDBName(productNo ?? string.Empty);
            var path = SeriesInfo.Instance.GetSeriesDBFilePath(dbName);
            // A missing database gives null, not an empty list. Callers can therefore tell an
            // absent file from an empty table.
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                return null;
            }

            // The table name comes from the type through TableName. The where text and its
            // arguments are passed on unchanged.
            return new SQLiteWrapper().Select<T>(path, TableName<T>(), where, args);
        }

        /// <summary>品番のシリーズDBから、エンティティの名前の表を読む（DBが無ければ null）</summary>
        public List<T> GetTableDB<T>(string productNo) => this.Select<T>(productNo);

        /// <summary>品番のシリーズDBから名前を指定して表を読む</summary>
        private List<T> SelectTable<T>(string productNo, string table)
        {
            var path = SeriesInfo.Instance.GetSeriesDBFilePath(SeriesInfo.Instance.GetDBName(productNo ?? string.Empty));
            // Works like Select, but with the table name given directly and no filter.
            return string.IsNullOrEmpty(path) || !File.Exists(path) ? null : new SQLiteWrapper().Select<T>(path, table, null);
        }

        /// <summary>モータ種別の表を読む</summary>
        private List<T> SelectByMotorType<T>(string productNo, long motorType) => this.Select<T>(productNo, "MotorType = @p0", motorType);

        /// <summary>機種によらない共通DBの表を読む</summary>
        private List<T> SelectCommon<T>()
        {
            // The common database does not depend on the product number. A missing file gives
            // null.
            var path = AppPath.CommonDBFilePath;
            return File.Exists(path) ? new SQLiteWrapper().Select<T>(path, TableName<T>(), null) : null;
        }

        /// <summary>
        /// A trailing "Entity" is cut off, so ParametersEntity reads table Parameters and
        /// BlockParamEntity reads BlockParam. A type name without the suffix is used as it is.
        /// </summary>
        private static string TableName<T>() => typeof(T).Name.EndsWith("Entity") ? typeof(T).Name.Substring(0, typeof(T).Name.Length - "Entity".Length) : typeof(T).Name;

        private static int ParseIndex(string text)
        {
            if (string.IsNullOrEmpty(text))
            {
                // An empty or null index parses as 0.
                return 0;
            }

            // Trailing h or H marks are removed, then the text is read as hexadecimal with or
            // without a 0x prefix. For example, "0x6060", "6060h" and "6060" all give 24672, and
            // "10" gives 16, not ten. Unparsable text without the prefix gives 0, while bad digits
            // after 0x make Convert throw.
            text = text.Trim().TrimEnd('h', 'H');
            return text.StartsWith("0x", StringComparison.OrdinalIgnoreCase)
                ? Convert.ToInt32(text.Substring(2), 16)
                : int.TryParse(text, System.Globalization.NumberStyles.HexNumber, null, out var value) ? value : 0;
        }

        /// <summary>パラメータ定義（入出力設定の表にあるパラメータは IsIo）</summary>
        public List<Parameter> GetParameterDB(string productNo)
        {
            // Parameter IDs that appear in the I/O settings table. A missing table gives an empty
            // set, so no parameter is marked IsIo.
            var ioIds = new HashSet<int>((this.Select<IOSettingParamsEntity>(productNo) ?? new List<IOSettingParamsEntity>()).Select(e => e.ParameterId));
            // Returns null when the database is missing. ObjectIndex and ObjectSubIndex text is
            // turned into numbers by ParseIndex.
            return this.Select<ParametersEntity>(productNo)?.Select(e => new Parameter(e.ParameterId, e.ParentId, e.FromBit, (short)e.BitLength, (byte)e.IsRtex,
                e.Name, e.ObjectCode, e.ObjectName, e.Unit, e.Min, e.Max, e.Value, (ushort)e.Attribute, e.Type, e.Message, e.Items, e.IncreaseValue,
                e.IsPosition, e.IsSpeed, e.IsTorque, e.IsFullClose, e.IsAlermAndWarning, e.IsAmpParam, e.IsFitGainRelation, e.IsEnable,
                e.IsFitGain2InitParameter, e.IsFitGain2UpdateParameter, e.IsFitGain2BackupParameter, e.IsObjectEEP, e.AnalogAdjustmentType,
                e.IsModbus, e.FrequencyCharacteristicParameterType, ParseIndex(e.ObjectIndex), ParseIndex(e.ObjectSubIndex), e.ObjectDataType, e.ObjectReadOnly, e.AITuningType)
            { IsIo = ioIds.Contains(e.ParameterId) }).ToList();
        }

        /// <summary>オブジェクト定義</summary>
        public List<EtherCATObject> GetObjects(string productNo) => this.Select<ObjectsEntity>(productNo)?.Select(e => new EtherCATObject(e)).ToList();

        /// <summary>波形グラフの測定項目（モータ種別があれば名前と単位をその種別のものにする）</summary>
        public List<WaveGraphItem> GetWaveGraphItemDB(string productNo, Motor.MotorType motorType)
        {
            // A missing database gives null. For the Basic motor type the base names and units are
            // returned unchanged.
            var items = this.Select<WaveGraphItemEntity>(productNo)?.Select(e => new WaveGraphItem(e)).ToList();
            if (items == null || motorType == Motor.MotorType.Basic)
            {
                return items;
            }

            // Each per-type row overwrites Name and Unit on the item with the same Id. Rows
            // without a matching item are ignored, and items without a row keep their base text.
            foreach (var typed in this.SelectByMotorType<MotorTypeWaveGraphItemsEntity>(productNo, (long)motorType) ?? new List<MotorTypeWaveGraphItemsEntity>())
            {
                var item = items.FirstOrDefault(x => x.Id == typed.WaveGraphItemsId);
                if (item != null)
                {
                    item.Name = typed.Name;
                    item.Unit = typed.Unit;
                }
            }

            return items;
        }

        /// <summary>波形グラフの測定項目名</summary>
        public string GetWaveGraphicMeasurementItemName(string productNo, int id, IEnumerable settingParameters, Motor.MotorType motorType)
        {
            // The name follows the motor-type override. An empty string comes back when the
            // database is missing or the ID is unknown.
            return this.GetWaveGraphItemDB(productNo, motorType)?.FirstOrDefault(x => x.Id == id)?.Name ?? string.Empty;
        }

        /// <summary>波形グラフの測定項目がデジタルか</summary>
        public bool GetWaveGraphicMeasurementItemIsDegital(string productNo, int id)
        {
            // Basic is enough here, because motor-type rows only change Name and Unit, never
            // IsDigital.
            return this.GetWaveGraphItemDB(productNo, Motor.MotorType.Basic)?.FirstOrDefault(x => x.Id == id)?.IsDigital ?? false;
        }

        /// <summary>プリセットデータ（トリガ条件つき）</summary>
        public List<PresetDataInfo> GetPresetDataInfoDB(string productNo)
        {
            var presets = this.Select<PresetDatasEntity>(productNo);
            if (presets == null || presets.Count == 0)
            {
                // Null is returned both for a missing database and for an empty preset table.
                return null;
            }

            // Every preset receives the full trigger list. A missing trigger table becomes an
            // empty list.
            var triggers = this.Select<PresetTriggerParametersEntity>(productNo) ?? new List<PresetTriggerParametersEntity>();
            return presets.Select(e => new PresetDataInfo(e, triggers)).ToList();
        }

        /// <summary>モータ種別のパラメータ</summary>
        public List<MotorTypeParameter> GetMotorTypeParameterDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeParametersEntity>(productNo, motorType)?.Select(e => new MotorTypeParameter(e.ParameterId, e.MotorType, e.Name, e.Message, e.Items, e.Unit, e.IncreaseValue)).ToList();
        /// <summary>モータ種別のアラーム</summary>
        public List<MotorTypeAlarms> GetMotorTypeAlarmsDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeAlarmsEntity>(productNo, motorType)?.Select(e => new MotorTypeAlarms(e.Id, e.AlarmId, e.MotorType, e.Name, e.Detail)).ToList();
        /// <summary>モータ種別のワーニング</summary>
        public List<MotorTypeWarnings> GetMotorTypeWarningsDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeWarningEntity>(productNo, motorType)?.Select(e => new MotorTypeWarnings(e.Id, e.WarningNo, e.MotorType, e.Name, e.Detail)).ToList();
        /// <summary>モータ種別の対処法</summary>
        public List<MotorTypeSolutions> GetMotorTypeSolutionsDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeSolutionsEntity>(productNo, motorType)?.Select(e => new MotorTypeSolutions(e.Id, e.SolutionId, e.MotorType, e.SolutionDetail)).ToList();
        /// <summary>モータ種別のRTEXコード</summary>
        public List<MotorTypeRtexCodes> GetMotorTypeRtexCodesDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeRtexCodesEntity>(productNo, motorType)?.Select(e => new MotorTypeRtexCodes(e.Id, e.RtexCodesId, e.MotorType, e.Name, e.Unit)).ToList();
        /// <summary>モータ種別の回転しない要因</summary>
        public List<MotorTypeNotRotationFactor> GetMotorTypeNotRotationFactorDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeNotRotationFactorEntity>(productNo, motorType)?.Select(e => new MotorTypeNotRotationFactor(e.Id, e.FactorId, e.MotorType, e.Name, e.Detail)).ToList();
        /// <summary>モータ種別のモニタ</summary>
        public List<MotorTypeMonitor> GetMotorTypeMonitorDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeMonitorEntity>(productNo, motorType)?.Select(e => new MotorTypeMonitor(e.Id, e.MonitorId, e.MotorType, e.Name, e.Unit)).ToList();
        /// <summary>モータ種別のエラー付加情報</summary>
        public List<MotorTypeErrorAdditionalInfomation> GetMotorTypeErrorAdditionalInfomationDB(string productNo, long motorType) =>
            this.SelectByMotorType<MotorTypeErrorAdditionalInfomationEntity>(productNo, motorType)?.Select(e => new MotorTypeErrorAdditionalInfomation(e.Id, e.ErrorAdditionalInfomationId, e.MotorType, e.Name, e.Unit)).ToList();
        /// <summary>モータ種別で変わるパラメータのID</summary>
        public List<int> GetMotorTypeParameterUpdateIdList(string productNo) =>
            this.Select<MotorTypeParametersEntity>(productNo)?.Select(x => x.ParameterId).Distinct().ToList();
        /// <summary>モータ種別で変わるエラー付加情報のID</summary>
        public List<int> GetMotorTypeErrorAdditionalInfomationUpdateIdList(string productNo) =>
            this.Select<MotorTypeErrorAdditionalInfomationEntity>(productNo)?.Select(x => x.ErrorAdditionalInfomationId).Distinct().ToList();

        /// <summary>アラーム（対処法つき）</summary>
        public List<DeviceNotificationItem> GetAlarmsFromDbByProductNo(string productNo) => this.SelectNotifications(productNo, "Alarms");

        /// <summary>ワーニング（対処法つき）</summary>
        public List<DeviceNotificationItem> GetWarningsFromDbByProductNo(string productNo) => this.SelectNotifications(productNo, "Warnings");

        private List<DeviceNotificationItem> SelectNotifications(string productNo, string table)
        {
            // Alarms and warnings share one row type and differ only by table name. A missing
            // database gives null, which is returned as it is.
            var items = this.SelectTable<DeviceNotificationItem>(productNo, table);
            var solutions = this.Select<SolutionsEntity>(productNo) ?? new List<SolutionsEntity>();
            // Each item gets a fresh list of solutions whose AlarmId matches its own. An item with
            // no match gets an empty list.
            items?.ForEach(item => item.Solutions = solutions.Where(x => x.AlarmId == item.AlarmId).Select(x => new SolutionInfo(x)).ToList());
            return items;
        }

        /// <summary>エラー付加情報</summary>
        public List<ErrorAdditionalInformationItem> GetErrorAdditionalInformationDB(string productNo) => this.Select<ErrorAdditionalInformationEntity>(productNo)?.Select(e => new ErrorAdditionalInformationItem(e)).ToList();

        /// <summary>ピン（パラメータごとにピンをまとめる）</summary>
        public List<PinParamInfo> GetPinsFromDbByProductNo(string productNo) =>
            this.Select<PinsEntity>(productNo)?.GroupBy(e => e.ParameterID)
                .Select(g => new PinParamInfo(g.Select(e => e.Pin).ToList(), g.Key, g.First().ParameterName, g.First().IsInput)).ToList();

        /// <summary>信号（モータ種別があれば名前をその種別のものにする）</summary>
        public List<PinSignalInfo> GetSignalFromDbByProductNo(string productNo, Motor.MotorType motorType)
        {
            // IsInput is set outside the constructor call. A missing database gives null.
            var signals = this.Select<SignalsEntity>(productNo)?.Select(e => new PinSignalInfo(e.SignalCode, e.SignalName, e.SettingValue_A, e.IsAOutput,
                e.IsEnablePosition, e.IsEnableSpeed, e.IsEnableTorque, e.IsX4Connection, e.LogicalSignNo) { IsInput = e.IsInput }).ToList();
            if (signals == null || motorType == Motor.MotorType.Basic)
            {
                return signals;
            }

            // Each per-type row renames every signal with the same SignalCode, since several
            // signals may share one code. Per-type rows with no matching signal change nothing.
            foreach (var typed in this.SelectByMotorType<MotorTypeSignalsEntity>(productNo, (long)motorType) ?? new List<MotorTypeSignalsEntity>())
            {
                signals.Where(x => x.SignalCode == typed.SignalCode).ToList().ForEach(x => x.SignalName = typed.SignalName);
            }

            return signals;
        }

        /// <summary>モニタのピン情報</summary>
        public List<MonitorPinInfo> GetMonitorPinInfoDB(string productNo) => this.Select<MonitorEntity>(productNo)?.Select(e => new MonitorPinInfo(e)).ToList();
        /// <summary>安全信号（信号ごとにピンをまとめる）</summary>
        public List<SafetySignal> GetSafetySignalsDB(string productNo) =>
            (this.Select<X3PinsEntity>(productNo) ?? new List<X3PinsEntity>()).GroupBy(e => e.SignalCode)
                .Select(g => { var signal = new SafetySignal(g.First().PinNo, g.Key); signal.PinNoList.AddRange(g.Skip(1).Select(e => e.PinNo)); return signal; }).ToList();
        /// <summary>エンコーダ</summary>
        public List<EncoderEntity> GetEncoderDB() => this.SelectCommon<EncoderEntity>() ?? new List<EncoderEntity>();
        /// <summary>製品情報</summary>
        public List<ViewModel.AmpConnect.AmpProductInfo> GetProductInfoDB() => (this.SelectCommon<ProductInfoEntity>() ?? new List<ProductInfoEntity>()).Select(e => new ViewModel.AmpConnect.AmpProductInfo(e)).ToList();
        /// <summary>ゲインテーブル</summary>
        public List<GainTable> GetGainTable(string productNo) => this.Select<GainTableEntity>(productNo)?.Select(e => new GainTable(e)).ToList();
        /// <summary>ブロック動作のパラメータ</summary>
        public List<BlockParamEntity> GetBlockParamsDB(string productNo) => this.Select<BlockParamEntity>(productNo);
        /// <summary>試運転のパラメータ</summary>
        public List<TrialParameter> GetTrialParameterDB(string productNo) => this.Select<TrialRunsEntity>(productNo)?.Select(e => new TrialParameter(e)).ToList();
        /// <summary>周波数の一覧（サンプリングレートの番号の列 Rate0～、Index 順）</summary>
        public IEnumerable<double> GetFrequencyDataDB(string productNo, long samplingRate) =>
            this.Select<FrequencyDataEntity>(productNo)?.OrderBy(x => x.Index)
                .Select(x => (double)(typeof(FrequencyDataEntity).GetProperty("Rate" + samplingRate)?.GetValue(x) ?? 0d)) ?? Enumerable.Empty<double>();
        /// <summary>AIチューニングのパラメータ設定</summary>
        public List<AiParameterSettings> GetAiParameterSettings(string productNo) => this.Select<AiParameterSettingsEntity>(productNo)?.Select(e => new AiParameterSettings(e)).ToList();
        /// <summary>RTEXコード</summary>
        public List<RtexCode> GetRtexCodesDB(string productNo) => this.Select<RtexCodesEntity>(productNo)?.Select(e => new RtexCode(e)).ToList();
        /// <summary>RTEX通信エラー</summary>
        public List<RtexComErrorEntity> GetRtexComErrorDB() => this.SelectCommon<RtexComErrorEntity>();
        /// <summary>寿命診断</summary>
        public List<LifeAssessmentEntity> GetLifeAssessmentDB(string productNo) => this.Select<LifeAssessmentEntity>(productNo);
        /// <summary>回転しない要因</summary>
        public List<NoRotationCauseInfo> GetNotRotationCauseInfo(string productNo) => this.Select<NoRotationCauseInfoEntity>(productNo)?.Select(e => new NoRotationCauseInfo(e)).ToList();
        /// <summary>安全チェックエラー（サブCPUのエラー情報）</summary>
        public List<SafetyCheckErrorInfo> GetSafetyCheckErrorInfo(string productNo) =>
            this.Select<SubCpuErrInfoEntity>(productNo)?.Select(e => new SafetyCheckErrorInfo { No = e.Id, Item = e.Name }).ToList();
        /// <summary>1分チューニングのエラー</summary>
        public List<OneMinuteTuningErrorsEntity> GetOneMinuteTuningErrors() => this.SelectCommon<OneMinuteTuningErrorsEntity>();
        #endregion
    }
}
