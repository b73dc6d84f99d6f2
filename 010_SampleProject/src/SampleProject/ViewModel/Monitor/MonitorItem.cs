/*
 * Holds one monitored item (a pin signal, an analog input or a numeric value) for display as a
 * text label and as plot series. Incoming samples go through AddCommandValue, which updates
 * CommandValue and appends both a raw point and a scaled point to the two DataPoint series.
 * DisplayName and DisplayValue are not stored; they are recomputed on every read from Type, label
 * mode, display mode, control mode and the PanatermManager databases keyed by ProductNo and
 * MotorType. Setters of those inputs raise change notices for the derived properties, while inputs
 * without notifying setters need UpdateDisplayName to refresh the label. GetSignal reads
 * Parameters and ProductNo, so both must be set before names of X4 physical pins are read.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.IOSetting;
using SampleProject.Model.Managers;
using SampleProject.Model.Monitor;
using SampleProject.Model.ParameterSettings;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using OxyPlot;

namespace SampleProject.ViewModel.Monitor
{
    public class MonitorItem : ViewModelBase
    {
        /// <summary>
        /// Id whose value GetDisplayValue shows as two-digit hexadecimal instead of a scaled
        /// number.
        /// </summary>
        private const int SerialDriverTypeMonitorId = 22;

        /// <summary>
        /// Id whose value GetDisplayValue splits into a high and a low byte, printed as "high.low".
        /// </summary>
        private const int VersionInfoMonitorId = 23;

        private SignalLabelType useSignalNickName;

        private int pinNo;

        private int offsetValue;

        private int commandValue;

        private int onOffCount;

        private bool isPulseOffsetMode;

        private ControlModeTypes currentControlMode;

        private string signalNickName;

        /// <summary>
        /// Starts in graph mode, so X3, X4 and analog labels omit the "Pin" prefix until another
        /// display type is set.
        /// </summary>
        private MonitorDisplayTypes monitorDisplayType = MonitorDisplayTypes.GraphDisplay;

        private bool sampleOnOff;

        private int sampleDisplayValue;

        /// <summary>
        /// Raw samples in arrival order, appended only by AddCommandValue; GetDisplayValue shows
        /// "-" while this is empty.
        /// </summary>
        public ObservableCollection<DataPoint> CommandValues { get; set; } = new ObservableCollection<DataPoint>();

        /// <summary>
        /// Scaled counterpart of CommandValues with the same time stamps; for PulseSum the
        /// OffsetValue in effect when the point was added is already subtracted.
        /// </summary>
        public ObservableCollection<DataPoint> DisplayValues { get; set; } = new ObservableCollection<DataPoint>();

        public List<int> OnOffCounts { get; } = new List<int>();

        /// <summary>
        /// When false, setting CommandValue raises no DisplayValue notice, so bound text keeps its
        /// last value until another property raises it.
        /// </summary>
        public bool IsNeedDisplayValueChanged { get; set; } = true;

        public MonitorItem()
        {
        }

        /// <summary>
        /// signalNickName is written to the field directly, so no notice is raised for it; PinNo
        /// goes through its setter and raises PinNo and DisplayName.
        /// </summary>
        public MonitorItem(MonitorPinInfo source)
        {
            Id = source.Id;
            Type = source.Type;
            Name = source.Name;
            signalNickName = source.SignalNickName;
            Unit = source.Unit;
            Scaling = source.Scaling;
            PinNo = source.PinNo;
            IsEnablePosition = source.IsEnablePosition;
            IsEnableSpeed = source.IsEnableSpeed;
            IsEnableTorque = source.IsEnableTorque;
            IsInput = source.IsInput;
            Command2FVarNo = source.Command2FVarNo;
            Command2FX3PhysicalSignalBit = source.Command2FX3PhysicalSignalBit;
            Command2FLogicalSignalBit = source.Command2FLogicalSignalBit;
            Command33PhysicalSignalBit = source.Command33PhysicalSignalBit;
            Command33LogicalSignalBit = source.Command33LogicalSignalBit;
            IsEnable = source.IsEnable;
        }

        /// <summary>
        /// Builds an on/off sample row; Type stays at its default value and only the Id, Name and
        /// sample fields are filled.
        /// </summary>
        public MonitorItem(int id, string connector, int pin, string signal, bool onoff)
        {
            Id = id;
            Name = connector;
            SamplePinNo = pin;
            SampleDisplayName = signal;
            SampleOnOff = onoff;
        }

        /// <summary>
        /// Builds a value sample row with only Id, name and value set.
        /// </summary>
        public MonitorItem(int id, string name, int value)
        {
            Id = id;
            SampleDisplayName = name;
            SampleDisplayValue = value;
        }

        public int SamplePinNo { get; set; }

        public bool SampleOnOff
        {
            get
            {
                return sampleOnOff;
            }
            set
            {
                sampleOnOff = value;
                OnPropertyChanged(() => SampleOnOff);
            }
        }

        public string SampleDisplayName { get; set; }

        public int SampleDisplayValue
        {
            get
            {
                return sampleDisplayValue;
            }
            set
            {
                sampleDisplayValue = value;
                OnPropertyChanged(() => SampleDisplayValue);
            }
        }

        public int Id { get; set; }

        public MonitorItemType Type { get; set; }

        public string Name { get; set; }

        /// <summary>
        /// Analog inputs take the SignalCode of the matching signal under the current control mode;
        /// other types return the nickname copied from MonitorPinInfo. The property has no
        /// notifier, so the label refreshes through UseSignalNickName, CurrentControlMode or
        /// UpdateDisplayName.
        /// </summary>
        public string SignalNickName
        {
            get
            {
                if (Type == MonitorItemType.AnalogInput)
                {
                    return NicknameAnalogSignal();
                }
                return signalNickName;
            }
        }

        public string Unit { get; set; }

        public double Scaling { get; set; }

        /// <summary>
        /// Counts the digits after the decimal point in Scaling's text form, e.g. 0.125 gives 3 and
        /// 2 gives 0.
        /// </summary>
        public int ScalingDecimalPlaces
        {
            get
            {
                return GetScalingDecimalPlaces();
            }
        }

        /// <summary>
        /// Raises DisplayName too, because X3, X4 and analog labels include or look up the pin
        /// number.
        /// </summary>
        public int PinNo
        {
            get
            {
                return pinNo;
            }
            set
            {
                pinNo = value;
                OnPropertyChanged(() => PinNo);
                OnPropertyChanged(() => DisplayName);
            }
        }

        public bool IsEnablePosition { get; set; }

        public bool IsEnableSpeed { get; set; }

        public bool IsEnableTorque { get; set; }

        public bool IsInput { get; set; }

        public int Command2FVarNo { get; set; }

        public int Command2FX3PhysicalSignalBit { get; set; }

        public int Command2FLogicalSignalBit { get; set; }

        public int Command33PhysicalSignalBit { get; set; }

        public int Command33LogicalSignalBit { get; set; }

        public bool IsEnable { get; set; }

        public SignalLabelType UseSignalNickName
        {
            get
            {
                return useSignalNickName;
            }
            set
            {
                useSignalNickName = value;
                OnPropertyChanged(() => UseSignalNickName);
                OnPropertyChanged(() => DisplayName);
            }
        }

        public MonitorDisplayTypes MonitorDisplayType
        {
            get
            {
                return monitorDisplayType;
            }
            set
            {
                monitorDisplayType = value;
                OnPropertyChanged(() => MonitorDisplayType);
                OnPropertyChanged(() => DisplayName);
                OnPropertyChanged(() => DisplayValue);
            }
        }

        /// <summary>
        /// Computed on every read. The branch is chosen by Type, and within a branch by label mode
        /// and display mode. In graph mode the "Pin" prefix is dropped.
        /// </summary>
        public string DisplayName
        {
            get
            {
                // Numeric types show the unit in brackets, e.g. Name "Load" with Unit "%" gives
                // "Load[%]"; an empty, blank or "-" unit gives Name alone.
                if (Type == MonitorItemType.Value || (Type == MonitorItemType.PulseSum) || (Type == MonitorItemType.EncoderScale))
                {
                    if (string.IsNullOrWhiteSpace(Unit) || Unit == "-")
                    {
                        return Name;
                    }
                    return Name + "[" + Unit + "]";
                }

                if (Type == MonitorItemType.AnalogInput)
                {
                    return DisplayAnalogSignal();
                }

                if ((Type == MonitorItemType.PhysicalInputSignalX4) || (Type == MonitorItemType.PhysicalOutputSignalX4))
                {
                    return DisplayPhysicalSignal();
                }

                // X3 safety pins ignore the control mode: the default label is the stored Name,
                // and the nickname label is looked up in the safety signal table for the product.
                if (Type == MonitorItemType.PhysicalInputSignalX3 || Type == MonitorItemType.PhysicalOutputSignalX3)
                {
                    if (UseSignalNickName == SignalLabelType.Default)
                    {
                        if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                        {
                            return Name;
                        }

                        return "Pin" + PinNo + " " + Name;
                    }

                    // Takes the first safety signal whose PinNoList contains this pin; with no
                    // match the label falls back to "-".
                    var safetySignal = PanatermManager.Instance.GetSafetySignalsDB(ProductNo).Where(x => x.PinNoList.Contains(PinNo)).FirstOrDefault();
                    if (safetySignal == null)
                    {
                        if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                        {
                            return "-";
                        }

                        return "Pin" + PinNo + " -";
                    }

                    if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                    {
                        return safetySignal.SignalCode;
                    }

                    return "Pin" + PinNo + " " + safetySignal.SignalCode;
                }

                // Any type not handled above shows Name, or SignalNickName when nickname labels
                // are selected.
                if (UseSignalNickName == SignalLabelType.Default)
                {
                    return Name;
                }

                return SignalNickName;
            }
        }

        public int OffsetValue
        {
            get
            {
                return offsetValue;
            }
            set
            {
                offsetValue = value;
                OnPropertyChanged(() => OffsetValue);
                OnPropertyChanged(() => DisplayValue);
            }
        }

        /// <summary>
        /// Latest raw sample; DisplayValue formats this value on each read.
        /// </summary>
        public int CommandValue
        {
            get
            {
                return commandValue;
            }
            set
            {
                commandValue = value;
                OnPropertyChanged(() => CommandValue);
                if (IsNeedDisplayValueChanged)
                {
                    OnPropertyChanged(() => DisplayValue);
                }
            }
        }

        /// <summary>
        /// Raises notices only on an actual change, because X4 and analog labels are resolved per
        /// control mode. DisplayValue is not raised here.
        /// </summary>
        public ControlModeTypes CurrentControlMode
        {
            get
            {
                return currentControlMode;
            }
            set
            {
                if (currentControlMode != value)
                {
                    currentControlMode = value;
                    OnPropertyChanged(() => CurrentControlMode);
                    OnPropertyChanged(() => DisplayName);
                    OnPropertyChanged(() => PinAndDisplayName);
                }
            }
        }

        /// <summary>
        /// No cached text: each read runs GetDisplayValue on the latest raw sample.
        /// </summary>
        public string DisplayValue
        {
            get
            {
                return GetDisplayValue(CommandValue);
            }
        }

        public List<Parameter> Parameters { get; set; }

        public string ProductNo { get; set; }

        public MotorType MotorType { get; set; }

        public bool IsDummy { get; set; }

        public int OnOffCount
        {
            get
            {
                return onOffCount;
            }
            set
            {
                onOffCount = value;
                OnPropertyChanged(() => OnOffCount);
            }
        }

        /// <summary>
        /// The setter raises no notice; the flag affects only PulseSum text outside graph mode, so
        /// DisplayValue updates with the next sample or offset change.
        /// </summary>
        public bool IsPulseOffsetMode
        {
            get
            {
                return isPulseOffsetMode;
            }
            set
            {
                isPulseOffsetMode = value;
            }
        }

        /// <summary>
        /// When set, DisplayPhysicalSignal uses this signal instead of the database lookup in
        /// GetSignal.
        /// </summary>
        public PinSignalInfo DummyPinSignalInfo { get; set; }

        /// <summary>
        /// Combines the pin with DisplayName, e.g. pin 5 gives "Pin5 " followed by the label; a
        /// disabled item shows "-".
        /// </summary>
        public string PinAndDisplayName
        {
            get
            {
                if (!IsEnable)
                {
                    return "-";
                }

                return string.Format("Pin{0} {1}", PinNo, DisplayName);
            }
        }

        /// <summary>
        /// 指定された制御モードでの信号を取得する.
        /// </summary>
        /// <param name="controlMode">信号を取得する制御モード</param>
        /// <returns>指定した制御モードでの信号、存在しない場合はnullを返却</returns>
        public PinSignalInfo GetSignal(ControlModeTypes controlMode)
        {
            // 制御モードに合わせて使用する比較値(A or B)と有効フラグを設定する
            int controlModeIndex = 0;
            bool isEnable = false;

            // The position-family modes compare parameter byte 0, speed byte 1 and torque byte 2.
            // Any other mode leaves isEnable false, so null is returned.
            switch (controlMode)
            {
                case ControlModeTypes.Position:
                case ControlModeTypes.FullClose:
                case ControlModeTypes.FullClosePressure:
                    isEnable = IsEnablePosition;
                    controlModeIndex = 0;
                    break;
                case ControlModeTypes.Speed:
                    isEnable = IsEnableSpeed;
                    controlModeIndex = 1;
                    break;
                case ControlModeTypes.Torque:
                    controlModeIndex = 2;
                    isEnable = IsEnableTorque;
                    break;
            }

            // 対象の制御モードで無効なら信号なし
            if (isEnable == false)
            {
                return null;
            }

            // ピン情報を取得してリソースIDを取得
            var pinInfoList = PanatermManager.Instance.GetPinsFromDbByProductNo(ProductNo);
            // A null pin list yields null through the null-conditional, ending the lookup;
            // otherwise the first pin entry whose PinNoList contains this pin supplies the
            // parameter id.
            PinParamInfo pinInfo = pinInfoList?.Where(x => x.PinNoList.Contains(this.PinNo)).FirstOrDefault();
            if (pinInfo == null)
            {
                return null;
            }

            // パラメータの設定値を取得
            Parameter param = Parameters.Where(x => x.Id == pinInfo.ParamId).FirstOrDefault();
            // Parameters is searched by that id; a missing parameter means no signal can be
            // resolved.
            if (param == null)
            {
                return null;
            }

            // パラメータの設定値から各ビットの値を取得、各ビットを下位から3バイトに格納していく
            byte[] values = new byte[3];
            // Splits the parameter into its three low bytes, e.g. 0x030201 gives {0x01, 0x02,
            // 0x03}, so speed mode compares 0x02. The returned signal is the first one with the
            // same input/output direction whose ValueA or ValueB equals the selected byte.
            for (int i = 0; i < values.Length; i++)
            {
                values[i] = (byte) (param.Value >> (8 * i));
            }

            // リソースIDと比較値が対象のモードと一致するものを取得
            return PanatermManager.Instance.GetSignalFromDbByProductNo(ProductNo, MotorType)
                .Where(x => x.IsInput == IsInput &&
                           (x.ValueA == values[controlModeIndex] || x.ValueB == values[controlModeIndex])).FirstOrDefault();
        }

        /// <summary>
        /// 指定された制御モードで使用できるか確認する.
        /// </summary>
        /// <param name="controlMode">使用できるか確認する制御モード</param>
        public bool IsValid(ControlModeTypes controlMode)
        {
            // Unlike GetSignal, FullClose and any unlisted mode fall through to the position flag
            // here rather than being treated as invalid.
            switch (controlMode)
            {
                case ControlModeTypes.Torque:
                    return IsEnableTorque;
                case ControlModeTypes.Speed:
                    return IsEnableSpeed;
                case ControlModeTypes.Position:
                case ControlModeTypes.FullClosePressure:
                default:
                    return IsEnablePosition;
            }
        }

        /// <summary>
        /// CommandValue is set first so that its notices fire before the points are added. The
        /// scaled point subtracts OffsetValue only for PulseSum, e.g. value 1200, offset 200 and
        /// Scaling 0.5 give 500; other types give 1200 × 0.5 = 600.
        /// </summary>
        public void AddCommandValue(double time, int addValue)
        {
            CommandValue = addValue;
            CommandValues.Add(new DataPoint(time, addValue));
            double result;
            if (Type == MonitorItemType.PulseSum)
            {
                result = (CommandValue - OffsetValue) * Scaling;
            }
            else
            {
                result = CommandValue * Scaling;
            }
            DisplayValues.Add(new DataPoint(time, result));
        }

        /// <summary>
        /// Forces a label refresh after inputs that have no notifying setter change, such as
        /// ProductNo, MotorType, IsDummy or DummyPinSignalInfo.
        /// </summary>
        public void UpdateDisplayName()
        {
            OnPropertyChanged(() => DisplayName);
        }

        /// <summary>
        /// The emptiness check looks at the sample history, not at the argument, so any value shows
        /// "-" until the first sample has been added.
        /// </summary>
        public string GetDisplayValue(int value)
        {
            if (IsEnable == false)
            {
                return "-";
            }

            if (CommandValues.Count == 0)
            {
                return "-";
            }

            // ピン設定は2fh設定が0だと制御モードで表示する。
            if (Type == MonitorItemType.Value && Command2FVarNo == 0)
            {
                string str = string.Empty;
                switch ((ControlModeTypes)(byte)value)
                {
                    case ControlModeTypes.Position:
                        str = Resources.ControlModePosition;
                        break;
                    case ControlModeTypes.Speed:
                        str = Resources.ControlModeSpeed;
                        break;
                    case ControlModeTypes.Torque:
                        if (MotorType == MotorType.Rotary || MotorType == MotorType.DD)
                        {
                            str = Resources.ControlModeTorque;
                        }
                        else
                        {
                            str = Resources.ControlModeThrust;
                        }
                        break;
                    case ControlModeTypes.FullClose:
                        str = Resources.ControlModeFullClose;
                        break;
                    case ControlModeTypes.FullClosePressure:
                        str += Resources.ControlModeFullClosePressure;
                        break;
                    default:
                        str += FontIcon.NoData;
                        break;
                }

                return str;
            }

            // The offset is subtracted only outside graph mode with IsPulseOffsetMode set, e.g.
            // value 1200 and offset 200 at Scaling 1 give "1000" there and "1200" otherwise. Graph
            // points are already offset by AddCommandValue.
            if (Type == MonitorItemType.PulseSum)
            {
                int offset = this.OffsetValue;
                if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                {
                    // グラフ表示の場合・・・オフセット加算処理済みのため、オフセットは0（明示的に0に）
                    offset = 0;
                }
                else if (IsPulseOffsetMode == false)
                {
                    // 信号モニタ表示（絶対表示）の場合・・・オフセットは0（明示的に0に）
                    offset = 0;
                }
                return ((value - offset) * Scaling).ToString();
            }
            else if (Type == MonitorItemType.AnalogInput)
            {
                // Derives the decimal places from how many times Scaling must be multiplied by ten
                // to reach 1, e.g. Scaling 0.5 gives "F1", so a value of 3 prints "1.5".
                if (Scaling < 1)
                {
                    // 設定値の小数桁数を求める
                    int decimalPoint = 0;
                    double scaling = Scaling;
                    while (scaling < 1)
                    {
                        scaling *= 10;
                        decimalPoint++;
                    }

                    return (value * Scaling).ToString("F" + decimalPoint);
                }
                else
                {
                    return (value * Scaling).ToString();
                }
            }
            else if (Id == SerialDriverTypeMonitorId)
            {
                // e.g. a value of 10 prints "0x0A".
                return "0x" + value.ToString("X2");
            }
            else if (Id == VersionInfoMonitorId)
            {
                // e.g. 0x0203 prints "2.3"; bits above the low 16 are dropped by the masks.
                int data = value;
                int low = data & 0xFF;
                int high = data & 0xFF00;
                high = high >> 8;
                return high + "." + low;
            }

            // Every other item prints the raw value times Scaling with the default double
            // formatting.
            return (value * Scaling).ToString();
        }

        /// <summary>
        /// Dummy items always show "-". A set DummyPinSignalInfo takes precedence over the lookup
        /// for the current control mode.
        /// </summary>
        private string DisplayPhysicalSignal()
        {
            if (IsDummy)
            {
                return "-";
            }

            // A null result means the pin has no signal in this mode, which happens when the mode
            // is disabled or the pin, parameter or matching byte is not found.
            var pinSignal = DummyPinSignalInfo ?? GetSignal(CurrentControlMode);

            if (pinSignal == null)
            {
                if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                {
                    return "-";
                }
                else
                {
                    return "Pin" + PinNo + " -";
                }
            }

            // Default labels use the full SignalName and nickname labels use the shorter
            // SignalCode; outside graph mode both get the "Pin" prefix.
            if (UseSignalNickName == SignalLabelType.Default)
            {
                if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                {
                    return pinSignal.SignalName;
                }
                else
                {
                    return "Pin" + PinNo + " " + pinSignal.SignalName;
                }
            }
            else
            {
                if (MonitorDisplayType == MonitorDisplayTypes.GraphDisplay)
                {
                    return pinSignal.SignalCode;
                }
                else
                {
                    return "Pin" + PinNo + " " + pinSignal.SignalCode;
                }
            }
        }

        /// <summary>
        /// 指定された制御モードのアナログ信号を取得する.
        /// </summary>
        /// <param name="controlMode">取得する信号の制御モード</param>
        /// <param name="pinNumber">ピン番号</param>
        /// <returns>取得したピン情報、取得できなければnull</returns>
        private PinSignalInfo GetAnalogSignal(ControlModeTypes controlMode, int pinNumber)
        {
            // Matches a signal by its logical number, then by the enable flag for the requested
            // mode; FullClose and unlisted modes use the position flag.
            var checker = new Func<PinSignalInfo, bool>(info =>
            {
                if (info.LogicalSignNo != pinNumber)
                {
                    return false;
                }

                switch (controlMode)
                {
                    case ControlModeTypes.Speed:
                        return info.IsEnableSpeed;
                    case ControlModeTypes.Torque:
                        return info.IsEnableTorque;
                    case ControlModeTypes.Position:
                    case ControlModeTypes.FullClosePressure:
                    default:
                        return info.IsEnablePosition;
                }
            });

            // The first signal in the product's list that passes the checker is returned; a null
            // list gives null.
            var pinInfoList = PanatermManager.Instance.GetSignalFromDbByProductNo(ProductNo, MotorType);
            if (pinInfoList == null)
            {
                return null;
            }
            return pinInfoList.FirstOrDefault(checker);
        }

        /// <summary>
        /// Shows the full name of the analog signal for the current mode, or "-" when none matches.
        /// </summary>
        private string DisplayAnalogSignal()
        {
            if (IsDummy)
            {
                return "-";
            }

            var pinSignal = GetAnalogSignal(CurrentControlMode, PinNo);
            return pinSignal?.SignalName ?? "-";
        }

        /// <summary>
        /// Same lookup as DisplayAnalogSignal, but returns the short SignalCode used for nickname
        /// labels.
        /// </summary>
        private string NicknameAnalogSignal()
        {
            if (IsDummy)
            {
                return "-";
            }

            var pinSignal = GetAnalogSignal(CurrentControlMode, PinNo);
            return pinSignal?.SignalCode ?? "-";
        }

        /// <summary>
        /// Scalingの小数第何位まで取得するか取得します
        /// </summary>
        private int GetScalingDecimalPlaces()
        {
            // Scaling is converted with the current culture, so the '.' search relies on that
            // culture using a period as its decimal separator.
            string str = Scaling.ToString();
            int point = str.IndexOf('.');
            if (point == -1)
            {
                return 0;
            }
            else
            {
                return str.Length - point - 1;
            }
        }
    }
}
