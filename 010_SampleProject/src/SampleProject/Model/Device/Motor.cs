/*
 * Models one motor under an amplifier as a tree device, holding connection flags, identity text,
 * encoder and position data, and three parameter lists: setting, display and EEPROM.
 * SettingParameters is the source list. CopySettingToDisplay rebuilds display entries from it, and
 * project-file and offline loading go through it. Disconnecting turns IsServoOn off and stops the
 * trial-run timer through StopTrialRunCycle. IsServoOn raises ServoStateChangeEvent only when its
 * value actually changes.
 */
namespace SampleProject.Model.Device
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using SampleProject.Drivers;
    using static SampleProject.Drivers.WELVAREX7.Enums;
    using SampleProject.UserControls.Pt7DeviceTree;
    using Parameter = SampleProject.Model.ParameterSettings.Parameter;

    /// <summary>
    /// アンプに接続したモータのモデル（A6Motor/A7Motor の基底）
    /// </summary>
    public partial class Motor : IDevice
    {
        /// <summary>モータ種別</summary>
        public enum MotorType
        {
            /// <summary>
            /// Several names share one value: Rotary, Common and NORMAL equal Basic (0), Linear
            /// equals Liner (1) and Unspecified equals Unknown (0xFF). ToString of such a value may
            /// give any of its names, so compare values rather than names.
            /// </summary>
            Basic = 0,
            Rotary = Basic,
            Common = Basic,
            NORMAL = Basic,
            Liner = 1,
            Linear = Liner,
            DD = 2,
            None = 0xFE,
            Unknown = 0xFF,
            Unspecified = Unknown,
        }

        /// <summary>サーボオンできない理由</summary>
        public enum ServoOnError
        {
            None,
            Unconnected,
            CommandError,
            ExternalServoOn,
            ModeError,
            NotServoReady,
            RS,
            /// <summary>
            /// Same value as RS.
            /// </summary>
            RS485Error = RS,
            Used,
        }

        private bool isServoOn;

        /// <summary>
        /// 通信ドライバとアンプのパラメータを指定してモータを作成する
        /// </summary>
        public Motor(ICom com, List<Parameter> parameters)
        {
            this.Comm = com;
            // A null list becomes an empty one, so the Any and RemoveAll calls on
            // SettingParameters work; the setter can still assign null later.
            this.SettingParameters = parameters ?? new List<Parameter>();
            this.IsOnline = com != null;
        }

        /// <summary>サーボ状態変化のイベント</summary>
        public event Action<object, bool> ServoStateChangeEvent;

        /// <summary>サーボオフのイベント</summary>
        public Action<object, bool, bool> ServoOffEvent;

        /// <summary>通信ドライバ</summary>
        public ICom Comm { get; set; }

        /// <summary>オンライン状態</summary>
        public bool IsOnline { get; set; }

        /// <summary>品番</summary>
        public string ProductNo { get; set; } = string.Empty;

        /// <summary>シリアル番号</summary>
        public string SerialNo { get; set; } = string.Empty;

        /// <summary>ニックネーム</summary>
        public string NickName { get; set; } = string.Empty;

        /// <summary>接続状態</summary>
        public Types.Enums.ConnectionStatus ConnectionState { get; set; }

        /// <summary>子（モータには無い）</summary>
        public List<IDevice> Childs { get; set; } = new List<IDevice>();

        /// <summary>シリーズ名</summary>
        public string SeriesName { get; set; } = string.Empty;

        /// <summary>アンプ内の並び順</summary>
        public int SequenceNo { get; set; }

        /// <summary>軸番号</summary>
        public byte AxisNo { get; set; }

        /// <summary>モータ種別</summary>
        public MotorType Type { get; set; } = MotorType.Basic;

        /// <summary>リニアモータのアンプ種別</summary>
        public MotorType LinearAmpType { get; set; } = MotorType.Basic;

        /// <summary>選択状態</summary>
        public bool IsSelected { get; set; }

        /// <summary>エンコーダID</summary>
        public int EncoderId { get; set; }

        /// <summary>エンコーダ種別</summary>
        public EncoderType EncoderType { get; set; }

        /// <summary>1回転データ</summary>
        public int SingleTurn { get; set; }

        /// <summary>多回転データ</summary>
        public int MultiTurn { get; set; }

        /// <summary>1回転あたりのパルス数</summary>
        public double PulsePerRotate { get; set; }

        /// <summary>現在位置</summary>
        public int CurrentPosition { get; set; }

        /// <summary>前回の現在位置</summary>
        public int CurrentPositionBefore { get; set; }

        /// <summary>次に送るステップコマンド</summary>
        public ComStepMode NextStepCommand { get; set; } = ComStepMode.SERVO_OFF;

        /// <summary>強制出力中か</summary>
        public virtual bool IsForceOutput => false;

        /// <summary>サーボオン状態</summary>
        public bool IsServoOn
        {
            get { return this.isServoOn; }
            set
            {
                // The comparison means setting the same value twice raises ServoStateChangeEvent
                // once; the handler runs on the setter's thread.
                if (this.isServoOn != value)
                {
                    this.isServoOn = value;
                    this.ServoStateChangeEvent?.Invoke(this, value);
                }
            }
        }

        /// <summary>設定中のパラメータ</summary>
        public List<Parameter> SettingParameters { get; set; }

        /// <summary>表示中のパラメータ</summary>
        public List<Parameter> DisplayParameters { get; set; } = new List<Parameter>();

        /// <summary>EEPROMのパラメータ</summary>
        public List<Parameter> ROMParameters { get; set; } = new List<Parameter>();

        /// <summary>パラメータ読込みが完了したか</summary>
        public bool IsReadParamCompleted { get; private set; }

        /// <summary>オンラインにする</summary>
        public bool UpdateForOnline()
        {
            // Comm is not probed; online only means a driver object is present.
            this.IsOnline = this.Comm != null;
            return this.IsOnline;
        }

        /// <summary>オフラインにする</summary>
        public bool UpdateForOffline(string productNo, string serialNo, string nickName)
        {
            this.ProductNo = productNo;
            this.SerialNo = serialNo;
            this.NickName = nickName;
            this.IsOnline = false;
            return true;
        }

        /// <summary>オフラインにする（モータ種別の名前があればその種別にし、isLoadParameter なら設定を表示用に写す）</summary>
        public bool UpdateForOffline(string productNo, string serialNo, string nickName, ProjectFile.ServoAmpVersionInfo versionInfo, string motorType, bool isLoadParameter)
        {
            // Enum.TryParse also accepts alias names and numbers, so "Linear" and "1" both give
            // Liner. A null, empty or unparsable name keeps the current LinearAmpType.
            if (!string.IsNullOrEmpty(motorType) && Enum.TryParse(motorType, out MotorType type))
            {
                this.LinearAmpType = type;
            }

            if (isLoadParameter)
            {
                // Rebuilds the whole display list before the identity text is updated.
                this.CopySettingToDisplay();
            }

            return this.UpdateForOffline(productNo, serialNo, nickName);
        }

        /// <summary>
        /// リニアアンプのモータ種別パラメータ（Pr9.00）の値で種別を合わせる（0 はリニア、他はその値の種別）。
        /// 呼び出し元（ServoAmp.UpdateLinearAmpMotorType）が同じパラメータを読んだあとに呼ぶ。
        /// </summary>
        public void ChangeLinearProperty(long value)
        {
            // Example: 0 gives Liner and 2 gives DD. The value is cast to byte first, so 256
            // becomes 0, which is Basic.
            this.LinearAmpType = value == 0 ? MotorType.Liner : (MotorType)(byte)value;
        }

        /// <summary>接続された</summary>
        public bool Connected()
        {
            this.IsOnline = true;
            return true;
        }

        /// <summary>切断された</summary>
        public bool DisConnected()
        {
            this.IsOnline = false;
            // IsServoOn goes false, raising ServoStateChangeEvent if it was on, but State is not
            // reset; only the timer stops.
            this.IsServoOn = false;
            this.StopTrialRunCycle();
            return true;
        }

        /// <summary>削除された</summary>
        public bool Remove()
        {
            // Removal is handled exactly like a disconnect.
            return this.DisConnected();
        }

        /// <summary>パラメータ読込みの完了を記録する</summary>
        public void SetReadParamCompleted()
        {
            this.IsReadParamCompleted = true;
            // The handler runs on the caller's thread, unlike the trial-run events that go through
            // Raise.
            this.ReadParamCompleted?.Invoke(this, new ParameterArgs { Parameters = this.SettingParameters });
        }

        /// <summary>設定中のパラメータを表示用に写す（IDを指定したときはそのパラメータだけ）</summary>
        public void CopySettingToDisplay(List<int> readDone = null)
        {
            if (readDone == null)
            {
                // Without ids, DisplayParameters becomes a new list of new Parameter objects, so
                // anyone holding the old list keeps the old contents.
                this.DisplayParameters = this.SettingParameters.Select(p => new Parameter(p, false, false)).ToList();
                return;
            }

            // With ids, each matching setting replaces its display entry in place or is appended.
            // Ids with no matching setting are ignored, and an empty readDone changes nothing.
            foreach (var setting in this.SettingParameters.Where(p => readDone.Contains(p.Id)))
            {
                var index = this.DisplayParameters.FindIndex(p => p.Id == setting.Id);
                if (index >= 0)
                {
                    this.DisplayParameters[index] = new Parameter(setting, false, false);
                }
                else
                {
                    this.DisplayParameters.Add(new Parameter(setting, false, false));
                }
            }
        }

        /// <summary>コンフィグで変わるパラメータがあり、表示を更新できるか</summary>
        public bool CanUpdateParameterByConfig()
        {
            return this.SettingParameters.Any(p => p.RebootAttribute == Types.Enums.RebootAttribute.Config);
        }

        /// <summary>コンフィグ属性のパラメータを取り除く</summary>
        public void RemoveConfigAttributeParameters()
        {
            // Only SettingParameters is pruned; DisplayParameters and ROMParameters keep their
            // Config entries.
            this.SettingParameters.RemoveAll(p => p.RebootAttribute == Types.Enums.RebootAttribute.Config);
        }

        /// <summary>指定したパラメータを取り除く</summary>
        public void DeleteParameters(IEnumerable<Parameter> parameters)
        {
            var targets = parameters.ToList();
            // Matched by Id, so any entry with the same Id is removed whatever the object;
            // ROMParameters is not touched.
            this.SettingParameters.RemoveAll(p => targets.Any(t => t.Id == p.Id));
            this.DisplayParameters.RemoveAll(p => targets.Any(t => t.Id == p.Id));
        }

        /// <summary>アンプの定義にないパラメータを足す</summary>
        public void AddInherentParameters(List<Parameter> undefParameters)
        {
            foreach (var list in new[] { this.SettingParameters, this.DisplayParameters, this.ROMParameters })
            {
                // Each list is checked separately by Id, so a parameter is added only to the lists
                // that lack it. Every list is then re-sorted by Sorter, so new entries do not stay
                // at the end.
                list.AddRange(undefParameters.Where(u => list.All(p => p.Id != u.Id)).Select(u => new Parameter(u, false, false) { AddUndefParam = true }));
                list.Sort((p1, p2) => p1.Sorter.CompareTo(p2.Sorter));
            }
        }

        /// <summary>プロジェクトファイルのモータ情報で更新する</summary>
        public bool UpdateByProjectFile(ProjectFile.ProjectFileDeviceInfo deviceInfo)
        {
            if (deviceInfo == null)
            {
                return false;
            }

            this.ProductNo = deviceInfo.ProductNo;
            this.SerialNo = deviceInfo.SerialNo;
            this.NickName = deviceInfo.NickName;
            // A null parameter list counts as empty, and settings whose Id is not in
            // SettingParameters are ignored.
            foreach (var setting in deviceInfo.Parameters ?? new List<DeviceInformation.ParameterSetting>())
            {
                var parameter = this.SettingParameters.FirstOrDefault(p => p.Id == setting.Id);
                if (parameter != null)
                {
                    parameter.Value = setting.Value;
                }
            }

            // The display list is rebuilt from all settings, not only from the ones just loaded.
            this.CopySettingToDisplay();
            return true;
        }

        /// <summary>サーボオフのステップコマンドを送る</summary>
        public bool SendServoOFFCommand()
        {
            // Sent directly with a new ComStep, outside trialRunLock and the timer, and State is
            // left unchanged.
            var command = new Drivers.PANATERM7.A6Command.ComStep(this.AxisNo) { Mode = ComStepMode.SERVO_OFF };
            // A null Comm gives false, with no event raised and IsServoOn unchanged.
            var result = this.Comm?.SendCommand(command) == true;
            if (result)
            {
                this.IsServoOn = false;
                this.ServoOffEvent?.Invoke(this, false, false);
            }

            return result;
        }
    }
}
