/*
 * Holds the settings for one frequency-characteristic measurement and turns them into input limits
 * and summary text. A constructor picks the measurement-mode table, control frequency, data count
 * and sampling-rate list from the A6 flag, the maker-mode flag and the amplifier product number.
 * The copy constructor rebuilds the sampling-rate tables before copying each setting across. The
 * selected mode label is looked up in MeasurementModes to give the integer MeasurementMode, which
 * drives the amplitude bounds, the Need checks, OutputSignalCount and the branch
 * GetMeasurementParameterStr takes. Sampling-rate labels key both frequency-limit dictionaries, so
 * SelectedSamplingRate must be one of the SamplingRates entries before any frequency limit is
 * read.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using SampleProject.Model.Device;
using static SampleProject.Model.Device.Motor;
using SampleProject.Model.Logs;
using SampleProject.Model.Managers;
using SampleProject.Properties;
using SampleProject.Types.Enums;
using SampleProject.Utility;

namespace SampleProject.Model.FrequencyCharacteristic
{
    /// <summary>
    /// 周波数特性パラメータ
    /// </summary>
    public class FrequencyParameter
    {
        /*
        * [Common Properties]
        * AmpProductNo
        * ControlFrequency
        *
        * [data]
        * MeasurementModes
        * SelectedMeasurementModeItem
        * DisplayMeasurementMode
        * MeasurementMode
        * SelectedSamplingRate
        * SamplingRate
        * SamplingRates
        * Offset
        * Rotation
        * ControlMode
        * TestSignalSelectedItem
        * TestSinal
        * Amplitude
        * StartFrequency
        * EndFrequency
        * MotorMoveMin
        * MotorMoveMax
        *
        * ManualControlMode
        * ManualSelectTestSignal
        * ManualInputSignal
        * ManualOutputSignal1
        * ManualOutputSignal2
        * DataNo
        *
        * [Param Const]
        * DataNum
        *
        * [Maximum / Minimum]
        * AmplitudeOffsetMax
        * AmplitudeMaximum
        * AmplitudeMinimum
        * OffsetMaximum
        * OffsetMinimum
        * InputSignal1AmplitudeMax
        * InputSignal1AmplitudeMin
        * InputSignal1OffsetMax
        * InputSignal1OffsetMin
        * InputSignal2AmplitudeMax
        * InputSignal2AmplitudeMin
        * InputSignal2OffsetMax
        * InputSignal2OffsetMin
        * InputSignal2AmplitudeCommandSetValue
        * InputSignal2OffsetCommandSetValue
        * MotorMoveRangeMin
        * MotorMoveRangeMax
        * EndFrequencyMax
        * EndFrequencyMin
        * StartFrequencyMax
        * StartFrequencyMin
        *
        * [Dictionary]
        * ControlModeDisplayNames
        * SelectTestSignalDisplayNames
        * InputSignalDisplayNames
        * OutputSignalDisplayNames
        * TestSignals
        * TestSignalSelectedItem
        *
        * [List and Dictionary]
        * SamplingRates
        * SelectedSamplingRate
        * StartFrequencyLimits
        * EndFrequencyLimits
        * StartFrequencyLimit
        * EndFrequencyLimit
        *
        * [InputSignal Value]
        * InputSignal1AmplitudeValue
        * InputSignal1OffsetValue
        * InputSignal2AmplitudeValue
        * InputSignal2OffsetValue
        *
        * [Constructor and Initializer]
        * this(ampProductNo, isA6)
        * this(source)
        * InitSamplingRates(isA6)
        * UpdateSamplingRates(isA6)
        *
        * [Method(Other)]
        * GetMeasurementParameterStr
        * NeedInputSignal1
        * NeedInputSignal2
        * NeedInputSignal2Offset
        * WriteAmpProductNo

        */

        /// <summary>
        /// Default Value
        /// </summary>
        public const int InputSignal1AmplitudeDefaultValue = 50;
        public const int InputSignal1OffsetDefaultValue = 0;
        /// <summary>
        /// The amplitude defaults seed InputSignal1AmplitudeValue and InputSignal2AmplitudeValue
        /// further down; the int 1 becomes 1.0 when stored in the double property.
        /// </summary>
        public const int InputSignal2AmplitudeDefaultValue = 1;
        public const int InputSignal2OffsetDefaultValue = 0;

        /// <summary>
        /// Start/End Default Value
        /// </summary>
        public const int InputStartDefaultValue = 0;
        /// <summary>
        /// Applied to StartFrequency and EndFrequency by the non-A6 constructor branch; the A6
        /// branch leaves both at 0.
        /// </summary>
        public const int InputEndDefaultValue = 100;

        /// <summary>
        /// Dictionary For UI Conversion
        /// </summary>
        public static readonly Dictionary<FftControlMode, string> ControlModeDisplayNames = new Dictionary<FftControlMode, string>
        {
            {FftControlMode.PositionSemiClosed, Resources.PositionControlSemiClosed},
            {FftControlMode.PositionFullClosed, Resources.PositionControlFullClosed },
            {FftControlMode.Speed, Resources.ControlModeSpeed },
            {FftControlMode.Torque, Resources.ControlModeTorque },
            {FftControlMode.DisplacementSemiClosed, Resources.DisplacementControlSemiClosed},
            {FftControlMode.DisplacementFullClosed, Resources.DisplacementControlFullClosed },
            {FftControlMode.PressureSemiClosed, Resources.PressureControlSemiClosed },
            {FftControlMode.PressureFullClosed, Resources.PressureControlFullClosed },
        };

        /// <summary>
        /// Enum-to-label tables read by the manual branch of GetA7MeasurementParameterStr; a value
        /// absent from a table makes that lookup throw KeyNotFoundException, so a new enum member
        /// needs an entry here.
        /// </summary>
        public static readonly Dictionary<FftSelectTestSignals, string> SelectTestSignalDisplayNames = new Dictionary<FftSelectTestSignals, string>
        {
            {FftSelectTestSignals.PositionCommandSpeed, Resources.PositionCommandSpeed },
            {FftSelectTestSignals.SpeedControlCommand, Resources.SpeedControlCommand },
            {FftSelectTestSignals.PreFilterDisturbanceTorque, Resources.PreFilterDisturbanceTorque },
            {FftSelectTestSignals.PostFilterDisturbanceTorque, Resources.PostFilterDisturbanceTorque },
            {FftSelectTestSignals.AnalogInputCommand, Resources.AnalogInputCommand },
        };

        public static readonly Dictionary<FftInputSignals, string> InputSignalDisplayNames = new Dictionary<FftInputSignals, string>
        {
            {FftInputSignals.PositionCommandSpeed, Resources.PositionCommandSpeed },
            {FftInputSignals.EncoderPositionDeviation, Resources.EncoderPositionDeviation },
            {FftInputSignals.FullCloseDeviation, Resources.FullCloseDeviation },
            {FftInputSignals.SpeedControlCommand, Resources.SpeedControlCommand },
            {FftInputSignals.SpeedDeviation, Resources.SpeedDeviation },
            {FftInputSignals.PreFilterDisturbanceTorque, Resources.PreFilterDisturbanceTorque },
            {FftInputSignals.PostFilterDisturbanceTorque, Resources.PostFilterDisturbanceTorque },
            {FftInputSignals.TorqueCommand, Resources.TorqueCommand },
            {FftInputSignals.AnalogInputCommand, Resources.AnalogInputCommand },
            {FftInputSignals.AnalogInputCommandDeviation, Resources.AnalogInputCommandDeviation },
        };

        /// <summary>
        /// Same labels as OutputSignalsDictionaryA7FFTExtend but mapped in the opposite direction;
        /// DisplayMeasurementMode uses that reverse table, and the parameter summary uses this one.
        /// </summary>
        public static readonly Dictionary<FftOutputSignals, string> OutputSignalDisplayNames = new Dictionary<FftOutputSignals, string>
        {
            {FftOutputSignals.None, Resources.MonitorSignalUnselectedLabel },
            {FftOutputSignals.MotorSpeed, Resources.MotorSpeed },
            {FftOutputSignals.ExtScaleSpeed, Resources.ExternalScaleSpeed },
            {FftOutputSignals.TorqueCommand, Resources.TorqueCommandPostFilterDisturbanceTorque },
            {FftOutputSignals.AnalogInput, Resources.AnalogInput },
        };

        /*
         * measurementModes一覧はA7マジックナンバー互換用
         */
        private static readonly Dictionary<string, int> MeasurementModesDictionaryA6 = new Dictionary<string, int>
        {
            {Resources.FftModeSpeedCloseLoop, 0},
            {Resources.FftModeTorqueSpeedNormal, 1},
            {Resources.FftModeTorqueSpeedVertical, 2},
            {Resources.FftModePositionLoop, 7}
        };
        /// <summary>
        /// Same four label/value pairs as the A6 table; the A6 constructor path copies its table,
        /// while the A7 path takes the table returned by CreateMeasurementModesDictionaryA7.
        /// </summary>
        private static readonly Dictionary<string, int> MeasurementModesDictionaryA7 = new Dictionary<string, int>
        {
            {Resources.FftModeSpeedCloseLoop, 0},
            {Resources.FftModeTorqueSpeedNormal, 1},
            {Resources.FftModeTorqueSpeedVertical, 2},
            {Resources.FftModePositionLoop, 7}
        };
        /// <summary>
        /// Adds the maker-only torque-speed position closed-loop mode, with value 9, to the A7 set.
        /// </summary>
        private static readonly Dictionary<string, int> MeasurementModesDictionaryA7Maker = new Dictionary<string, int>
        {
            {Resources.FftModeSpeedCloseLoop, 0},
            {Resources.FftModeTorqueSpeedNormal, 1},
            {Resources.FftModeTorqueSpeedVertical, 2},
            {Resources.FftModePositionLoop, 7},
            {Resources.FftModeTorqueSpeedPosClosedLoop, 9},
        };
        /// <summary>
        /// Adds the manual mode label, with value 11, to the A7 set for FFT-extended amplifiers.
        /// </summary>
        private static readonly Dictionary<string, int> MeasurementModesDictionaryA7FFTExtend = new Dictionary<string, int>
        {
            {Resources.FftModeSpeedCloseLoop, 0},
            {Resources.FftModeTorqueSpeedNormal, 1},
            {Resources.FftModeTorqueSpeedVertical, 2},
            {Resources.FftModePositionLoop, 7},
            {Resources.FftModeManual, 11},
        };
        /// <summary>
        /// Combines the maker and FFT-extend additions, giving six entries.
        /// </summary>
        private static readonly Dictionary<string, int> MeasurementModesDictionaryA7MakerFFTExtend = new Dictionary<string, int>
        {
            {Resources.FftModeSpeedCloseLoop, 0},
            {Resources.FftModeTorqueSpeedNormal, 1},
            {Resources.FftModeTorqueSpeedVertical, 2},
            {Resources.FftModePositionLoop, 7},
            {Resources.FftModeManual, 11},
            {Resources.FftModeTorqueSpeedPosClosedLoop, 9},
        };

        /*
         * OutputSignalsDictionary
         */
        private static readonly Dictionary<string, FftOutputSignals> OutputSignalsDictionaryA7FFTExtend =
            new Dictionary<string, FftOutputSignals>
        {
            { Resources.MonitorSignalUnselectedLabel, FftOutputSignals.None },
            { Resources.MotorSpeed, FftOutputSignals.MotorSpeed },
            { Resources.ExternalScaleSpeed, FftOutputSignals.ExtScaleSpeed },
            { Resources.TorqueCommandPostFilterDisturbanceTorque, FftOutputSignals.TorqueCommand },
            { Resources.AnalogInput, FftOutputSignals.AnalogInput }
        };

        /// <summary>
        /// 測定モードの辞書
        /// </summary>
        private static readonly Dictionary<Tuple<bool, bool>, Dictionary<string, int>> MeasurementModesDictionary =
            !Settings.Default.IsForceFFTExtend
              ? new Dictionary<Tuple<bool, bool>, Dictionary<string, int>>
                {
                    {Tuple.Create(false, false), MeasurementModesDictionaryA7},
                    {Tuple.Create(false, true ), MeasurementModesDictionaryA7FFTExtend},
                    {Tuple.Create(true , false), MeasurementModesDictionaryA7Maker},
                    {Tuple.Create(true , true ), MeasurementModesDictionaryA7MakerFFTExtend},
                }
              : new Dictionary<Tuple<bool, bool>, Dictionary<string, int>>
                {
                    {Tuple.Create(false, false), MeasurementModesDictionaryA7FFTExtend},
                    {Tuple.Create(false, true), MeasurementModesDictionaryA7FFTExtend},
                    {Tuple.Create(true, false), MeasurementModesDictionaryA7MakerFFTExtend},
                    {Tuple.Create(true, true), MeasurementModesDictionaryA7MakerFFTExtend},
                };

        #region Measurement Param
        /// <summary>
        /// 入力信号1.指令振幅の上限値
        /// </summary>
        public int InputSignal1AmplitudeMax => 3000;
        /// <summary>
        /// 入力信号1.指令振幅の下限値
        /// </summary>
        public int InputSignal1AmplitudeMin
        {
            get
            {
                // Switches on the raw int, so an unknown mode (MeasurementMode -1) falls to
                // default and allows 0; only SpeedCloseLoop raises the lower bound to 1.
                switch (MeasurementMode)
                {
                    case (int)FftMeasureMode.SpeedCloseLoop:
                        return 1;
                    case (int)FftMeasureMode.TorqueSpeedPosClosedLoop: // for Maker
                    default:
                        return 0;
                }
            }
        }
        /// <summary>
        /// 入力信号1.指令オフセットの現在値
        /// </summary>
        public int InputSignal1OffsetValue { get; set; }
        /// <summary>
        /// 入力信号1.指令オフセットの上限値
        /// </summary>
        public int InputSignal1OffsetMax => 3000;
        /// <summary>
        /// 入力信号1.指令オフセットの下限値
        /// </summary>
        public int InputSignal1OffsetMin => -3000;
        /// <summary>
        /// 入力信号2.指令の上限値
        /// </summary>
        public double InputSignal2AmplitudeMax => 100.0;
        /// <summary>
        /// 入力信号2.指令の下限値
        /// </summary>
        public double InputSignal2AmplitudeMin
        {
            get
            {
                // TorqueSpeedNormal, TorqueSpeedVertical and PositionLoop need at least 1.0; every
                // other mode, including -1 for an unknown label, allows 0.0.
                switch (MeasurementMode)
                {
                    case (int)FftMeasureMode.TorqueSpeedNormal:
                    case (int)FftMeasureMode.TorqueSpeedVertical:
                    case (int)FftMeasureMode.PositionLoop:
                        return 1.0;
                    case (int)FftMeasureMode.TorqueSpeedPosClosedLoop: // for Maker
                    default:
                        return 0.0;
                }
            }
        }
        /// <summary>
        /// 入力信号2.指令オフセットの現在値
        /// </summary>
        public double InputSignal2OffsetValue { get; set; }
        /// <summary>
        /// 入力信号2.指令オフセットの上限値
        /// </summary>
        public double InputSignal2OffsetMax => 100.0;
        /// <summary>
        /// 入力信号2.指令オフセットの下限値
        /// </summary>
        public double InputSignal2OffsetMin => -100.0;
        /// <summary>
        /// 入力信号2.指令の現在値(1=0.1[%])
        /// </summary>
        public int InputSignal2AmplitudeCommandSetValue {
            get
            {
                // Converts percent into 0.1 % units, truncating toward zero: 12.5 gives 125, and
                // 0.05 gives 0.5, stored as 0.
                return (int)(InputSignal2AmplitudeValue * 10);
            }
            set
            {
                // Divides by 10.0 so the result keeps its fraction: 125 becomes 12.5. A round trip
                // through this property drops anything finer than 0.1.
                InputSignal2AmplitudeValue = value / 10.0;
            }
        }
        /// <summary>
        /// 入力信号2.オフセットの現在値(1=0.1[%])
        /// </summary>
        public int InputSignal2OffsetCommandSetValue
        {
            get
            {
                // Truncation also goes toward zero for negative values: -7.25 gives -72.5, stored
                // as -72, not -73.
                return (int)(InputSignal2OffsetValue * 10);
            }
            set
            {
                // Inverse of the getter: -72 becomes -7.2.
                InputSignal2OffsetValue = value / 10.0;
            }
        }
        /// <summary>
        /// 移動範囲下限値
        /// </summary>
        public int MotorMoveRangeMin => int.MinValue;
        /// <summary>
        /// 移動範囲上限値
        /// </summary>
        public int MotorMoveRangeMax => int.MaxValue;
        /// <summary>
        /// 終了周波数最大値
        /// </summary>
        public int EndFrequencyMax => EndFrequencyLimits[SelectedSamplingRate];
        /// <summary>
        /// 終了周波数最小値
        /// </summary>
        public int EndFrequencyMin => StartFrequencyLimits[SelectedSamplingRate] + 1;
        /// <summary>
        /// 開始周波数最大値
        /// </summary>
        public int StartFrequencyMax => EndFrequencyLimits[SelectedSamplingRate] - 1;
        /// <summary>
        /// 開始周波数最小値
        /// </summary>
        public int StartFrequencyMin => StartFrequencyLimits[SelectedSamplingRate];
        #endregion

        /// <summary>
        /// サンプリングレートのリスト
        /// </summary>
        public List<string> SamplingRates { get; set; } = new List<string>();
        /// <summary>
        /// サンプリングレートの開始周波数の対応の辞書
        /// </summary>
        public Dictionary<string, int> StartFrequencyLimits { get; set; } = new Dictionary<string, int>();
        /// <summary>
        /// サンプリングレートの終了周波数の対応の辞書
        /// </summary>
        public virtual Dictionary<string, int> EndFrequencyLimits { get; set; } = new Dictionary<string, int>();
        /// <summary>
        /// 指令振幅
        /// </summary>
        public int Amplitude { get; set; } = 50;

        /// <summary>
        /// Maps each test-signal label to the value TestSinal returns. The second entry (1) is the
        /// one for which the summary also lists the start and end frequency.
        /// </summary>
        public Dictionary<string, int> TestSignals { get; } = new Dictionary<string, int>()
        {
            {Resources.WhiteNoise      , 0},
            {Resources.MultiSign       , 1},
        };

        /// <summary>
        /// 出力信号の最大数
        /// </summary>
        public int OutputSignalCount
        {
            get
            {
                // Outside manual mode a single output signal is assumed, whatever
                // ManualOutputSignal1 and ManualOutputSignal2 hold.
                if (MeasurementMode != (int)FftMeasureMode.Manual)
                {
                    return 1;
                }

                // Counts the manual output slots not set to None: MotorSpeed plus None gives 1,
                // and two selections give 2.
                var count = 0;
                if (ManualOutputSignal1 != FftOutputSignals.None)
                {
                    count++;
                }

                if (ManualOutputSignal2 != FftOutputSignals.None)
                {
                    count++;
                }

                // Both slots at None still reports 1, so this property never returns 0.
                if(count > 0)
                {
                    return count;
                }

                return 1;
            }
        }
        /// <summary>
        /// Manual-mode output selections start at None, which OutputSignalCount and
        /// DisplayMeasurementMode treat as an unused slot.
        /// </summary>
        public FftOutputSignals ManualOutputSignal1 { get; set; } = FftOutputSignals.None;
        public FftOutputSignals ManualOutputSignal2 { get; set; } = FftOutputSignals.None;

        /// <summary>
        /// These initializers run before either constructor body, so both constructors start from
        /// 50 and 1.0; the copy constructor then overwrites them with the source's values.
        /// </summary>
        public int InputSignal1AmplitudeValue { get; set; } = InputSignal1AmplitudeDefaultValue;
        public double InputSignal2AmplitudeValue { get; set; } = InputSignal2AmplitudeDefaultValue;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        /// <param name="ampProductNo">アンプ型番</param>
        /// <param name="isA6">A6か</param>
        public FrequencyParameter(string ampProductNo, bool isA6 = false)
        {
            // Must be set first, because InitSamplingRates reads it through SelectSamplingRates to
            // detect the C7 family.
            AmpProductNo = ampProductNo;

            // The A6 branch leaves TestSignalSelectedItem null, so TestSinal yields 0. It also
            // leaves the start and end frequency, ControlMode and the motor move range at their
            // default of 0.
            if(isA6)
            {
                // Copied, so SetTorqueSpeedAuto's Add on this instance's table leaves the static
                // A6 table unchanged.
                MeasurementModes = new Dictionary<string, int>(MeasurementModesDictionaryA6);
                ControlFrequency = 16000;
                DataNum = 4096;
                // The mode table must be assigned before this point, because First throws on an
                // empty dictionary.
                SelectedMeasurementModeItem = MeasurementModes.Keys.First();
                // Builds the sampling-rate lists with index 0 selected, so SelectedSamplingRate is
                // the first rate afterwards.
                InitSamplingRates(isA6);
            }
            else
            {
                // The table is chosen from maker mode and FFT-extend support; see
                // CreateMeasurementModesDictionaryA7.
                MeasurementModes = CreateMeasurementModesDictionaryA7();
                ControlFrequency = 32000;
                DataNum = 8096;
                SelectedMeasurementModeItem = MeasurementModes.Keys.First();
                InitSamplingRates(isA6);
                // Selects the first test-signal label, so TestSinal starts at that entry's value.
                TestSignalSelectedItem = TestSignals.FirstOrDefault().Key;
                ControlMode = 0;
                StartFrequency = InputStartDefaultValue;
                EndFrequency = InputEndDefaultValue;
                MotorMoveMin = 0;
                MotorMoveMax = 0;
            }
        }

        /// <summary>
        /// コピーコンストラクタ
        /// </summary>
        /// <param name="source">オブジェクト</param>
        public FrequencyParameter(FrequencyParameter source)
        {
            // Copied first because both the A6 check and UpdateSamplingRates read the product
            // number from this instance.
            this.AmpProductNo                = source.AmpProductNo;
            // A6 is derived here from the product number instead of being copied, since the class
            // stores no A6 flag.
            bool isA6                   = Model.Device.SeriesInfo.Instance.IsA6(AmpProductNo);
            // A new dictionary, so adding a mode to the copy does not change the source's table.
            this.MeasurementModes            = new Dictionary<string, int> (source.MeasurementModes);
            // Rebuilds the rates for this product number and the current maker mode.
            // SelectedSamplingRate is still null here, so index 0 is selected; the source's label
            // assigned below then replaces it. If that label is not in the rebuilt list, the
            // frequency-limit lookups throw KeyNotFoundException.
            UpdateSamplingRates(isA6);
            // ControlFrequency has no setter, so it can only be assigned inside a constructor like
            // this one.
            this.ControlFrequency            = source.ControlFrequency;
            this.DataNum                     = source.DataNum;
            this.SelectedMeasurementModeItem = source.SelectedMeasurementModeItem;
            this.SelectedSamplingRate        = source.SelectedSamplingRate;
            this.SamplingRate                = source.SamplingRate;
            this.Amplitude                   = source.Amplitude;
            this.Offset                      = source.Offset;
            this.Rotation                    = source.Rotation;
            this.ControlMode                 = source.ControlMode;
            this.TestSignalSelectedItem      = source.TestSignalSelectedItem;
            this.InputSignal1AmplitudeValue  = source.InputSignal1AmplitudeValue;
            this.InputSignal1OffsetValue     = source.InputSignal1OffsetValue;
            this.InputSignal2AmplitudeValue  = source.InputSignal2AmplitudeValue;
            this.InputSignal2OffsetValue     = source.InputSignal2OffsetValue;
            this.StartFrequency              = source.StartFrequency;
            this.EndFrequency                = source.EndFrequency;
            this.MotorMoveMin                = source.MotorMoveMin;
            this.MotorMoveMax                = source.MotorMoveMax;
            // Manual-mode choices are copied as well, so DisplayMeasurementMode and the summary
            // text match the source.
            this.ManualControlMode           = source.ManualControlMode;
            this.ManualSelectTestSignal      = source.ManualSelectTestSignal;
            this.ManualInputSignal           = source.ManualInputSignal;
            this.ManualOutputSignal1         = source.ManualOutputSignal1;
            this.ManualOutputSignal2         = source.ManualOutputSignal2;
        }

        /// <summary>
        /// アンプ型番
        /// </summary>
        public string AmpProductNo { get; private set; }
        /// <summary>
        /// 制御周波数
        /// </summary>
        public int ControlFrequency { get; }
        /// <summary>
        /// データ数
        /// </summary>
        public int DataNum { get; set; }
        /// <summary>
        /// 測定モードの一覧
        /// </summary>
        public Dictionary<string, int> MeasurementModes { get; private set; }
        /// <summary>
        /// 選択中の測定モード
        /// </summary>
        public string SelectedMeasurementModeItem { get; set; }
        /// <summary>
        /// 表示用の測定モード
        /// </summary>
        public string DisplayMeasurementMode
        {
            get
            {
                // Non-manual modes show the label unchanged. Equals throws NullReferenceException
                // if no mode is selected.
                if (!SelectedMeasurementModeItem.Equals(Resources.FftModeManual))
                {
                    return SelectedMeasurementModeItem;
                }

                // With no manual output selected, the bare manual label is shown.
                var isNoneSignal1 = ManualOutputSignal1 == FftOutputSignals.None;
                var isNoneSignal2 = ManualOutputSignal2 == FftOutputSignals.None;
                if (isNoneSignal1 & isNoneSignal2)
                {
                    return SelectedMeasurementModeItem;
                }

                // Reverse lookups from enum value to label; a value missing from the table yields
                // a null name.
                var signal1Name = OutputSignalsDictionaryA7FFTExtend.FirstOrDefault(x => x.Value == ManualOutputSignal1).Key;
                var signal2Name = OutputSignalsDictionaryA7FFTExtend.FirstOrDefault(x => x.Value == ManualOutputSignal2).Key;
                // With two outputs set, DataNo chooses which one names this view: 0 shows signal
                // 1, and any other value shows signal 2, giving the manual label followed by that
                // name in parentheses.
                if (!isNoneSignal1 && !isNoneSignal2)
                {
                    return SelectedMeasurementModeItem + "(" + (DataNo == 0 ? signal1Name : signal2Name) + ")";
                }

                // Exactly one output is set at this point, so the one that is not None gets named.
                return SelectedMeasurementModeItem + "(" + (isNoneSignal2 ? signal1Name : signal2Name) + ")";
            }
        }
        /// <summary>
        /// 測定モードの値
        /// </summary>
        public int MeasurementMode
        {
            get
            {
                // Unlisted or stale labels map to -1 instead of throwing. The int comparisons in
                // this class treat -1 as an ordinary non-matching mode, and the Need methods see
                // it as 255 after their byte cast.
                if (MeasurementModes.ContainsKey(SelectedMeasurementModeItem))
                {
                    return MeasurementModes[SelectedMeasurementModeItem];
                }

                return -1;
            }
        }
        /// <summary>
        /// 開始周波数の限界値
        /// </summary>
        public int StartFrequencyLimit => StartFrequencyLimits[SelectedSamplingRate];
        /// <summary>
        /// 終了周波数の限界値
        /// </summary>
        public int EndFrequencyLimit => EndFrequencyLimits[SelectedSamplingRate];
        /// <summary>
        /// 選択中のサンプリングレート
        /// </summary>
        public string SelectedSamplingRate { get; set; }
        /// <summary>
        /// サンプリングレート
        /// </summary>
        public int SamplingRate { get; set; }
        /// <summary>
        /// 振幅オフセットの上限値
        /// </summary>
        public int AmplitudeOffsetMax => 5000;
        /// <summary>
        /// 振幅の上限値
        /// </summary>
        public int AmplitudeMaximum
        {
            get
            {
                // Only speed closed-loop allows up to 10000, shown with a speed unit in the A6
                // summary. Every other mode, including -1, is capped at 100, matching the percent
                // amplitude those modes show.
                if (MeasurementMode != (int)FftMeasureMode.SpeedCloseLoop)
                {
                    return 100;
                }

                return 10000;
            }
        }
        /// <summary>
        /// 振幅の下限値
        /// </summary>
        public int AmplitudeMinimum => 1;
        /// <summary>
        /// オフセット
        /// </summary>
        public int Offset { get; set; }
        /// <summary>
        /// オフセットの上限値
        /// </summary>
        public int OffsetMaximum => 10000;
        /// <summary>
        /// オフセットの下限値
        /// </summary>
        public int OffsetMinimum => -10000;
        /// <summary>
        /// 回転
        /// </summary>
        public int Rotation { get; set; }
        /// <summary>
        /// 制御モード
        /// </summary>
        public int ControlMode { get; set; }
        /// <summary>
        /// 選択中のテスト信号
        /// </summary>
        public string TestSignalSelectedItem { get; set; }
        /// <summary>
        /// Manual-mode selections; each one is also a key into a display-name table when the manual
        /// summary is built.
        /// </summary>
        public FftControlMode ManualControlMode { get; set; }
        public FftInputSignals ManualInputSignal { get; set; }
        public FftSelectTestSignals ManualSelectTestSignal { get; set; }
        /// <summary>
        /// Chooses which of two manual outputs DisplayMeasurementMode names: 0 for signal 1, any
        /// other value for signal 2.
        /// </summary>
        public int DataNo { get; set; }
        /// <summary>
        /// テスト信号の値
        /// </summary>
        public int TestSinal
        {
            get
            {
                // A null selection, as the A6 constructor leaves it, gives 0; a non-null label
                // missing from TestSignals throws KeyNotFoundException.
                if (TestSignalSelectedItem != null)
                {
                    return TestSignals[TestSignalSelectedItem];
                }

                return 0;
            }
        }
        /// <summary>
        /// 開始周波数
        /// </summary>
        public int StartFrequency { get; set; }
        /// <summary>
        /// 終了周波数
        /// </summary>
        public int EndFrequency { get; set; }
        /// <summary>
        /// 移動範囲下限
        /// </summary>
        public int MotorMoveMin { get; set; }
        /// <summary>
        /// 移動範囲上限
        /// </summary>
        public int MotorMoveMax { get; set; }

        /// <summary>
        /// 表示用のループの種類を取得
        /// </summary>
        /// <param name="data">周波数特性データ</param>
        /// <returns>表示用の文字列</returns>
        public ObservableCollection<string> GetMeasurementParameterStr(FrequencyData data)
        {
            _ = data.IsManualOutputSignal1;
            var ampProductId = data.AmpProductId;
            var motorProductId = data.MotorProductId;
            // Motor type matters only for linear amplifiers; otherwise Basic is assumed, which
            // gives the [r/min] unit.
            var motorType = SeriesInfo.Instance.IsLinearAmp(ampProductId) ? MotorProductIdConverter.GetMotorTypeValue(motorProductId) : MotorType.Basic;

            // The A6 decision uses this object's AmpProductNo, while the motor product ids come
            // from the data passed in.
            if (SeriesInfo.Instance.IsA6(AmpProductNo))
            {
                /* A6マジックナンバー互換対象 */
                return GetA6MeasurementParameterStr(motorType);
            }

            /* A7マジックナンバー対象 */
            return GetA7MeasurementParameterStr(motorType);
        }

        /// <summary>
        /// 入力信号1.指令
        /// </summary>
        /// <returns>必要かどうか</returns>
        public bool NeedInputSignal1()
        {
            // MeasurementMode is narrowed to byte before the enum cast, so -1 from an unknown
            // label becomes 255. Speed closed-loop, torque-speed position closed-loop and manual
            // need input signal 1; the remaining modes fall through to false.
            switch ((FftMeasureMode) (byte) MeasurementMode)
            {
                case FftMeasureMode.SpeedCloseLoop:
                case FftMeasureMode.TorqueSpeedPosClosedLoop:
                case FftMeasureMode.Manual: // for Maker
                    return true;
                case FftMeasureMode.TorqueSpeedNormal:
                case FftMeasureMode.TorqueSpeedVertical:
                case FftMeasureMode.PositionLoop:
                case FftMeasureMode.TorqueSpeedAuto: // for Maker
                default:
                    return false;
            }
        }

        /// <summary>
        /// 入力信号2.指令
        /// </summary>
        /// <returns>必要かどうか</returns>
        public bool NeedInputSignal2()
        {
            // Torque-speed normal and vertical, position loop, torque-speed position closed-loop
            // and manual need input signal 2. Torque-speed position closed-loop and manual are the
            // modes for which both Need checks return true.
            switch ((FftMeasureMode) (byte) MeasurementMode)
            {
                case FftMeasureMode.TorqueSpeedNormal:
                case FftMeasureMode.TorqueSpeedVertical:
                case FftMeasureMode.PositionLoop:
                case FftMeasureMode.TorqueSpeedPosClosedLoop: // for Maker
                case FftMeasureMode.Manual: // for Maker
                    return true;
                case FftMeasureMode.SpeedCloseLoop:
                default:
                    return false;
            }
        }

        /// <summary>
        /// 入力信号2.オフセット
        /// </summary>
        /// <returns>必要かどうか</returns>
        public bool NeedInputSignal2Offset()
        {
            // for Maker
            if ((FftMeasureMode)(byte)MeasurementMode != FftMeasureMode.Manual)
            {
                // Outside manual mode, no signal 2 offset is requested.
                return false;
            }

            // Only the two disturbance-torque test signals take a signal 2 offset, which matches
            // the manual summary printing InputSignal2OffsetValue for just these two.
            return ManualSelectTestSignal == FftSelectTestSignals.PostFilterDisturbanceTorque ||
                   ManualSelectTestSignal == FftSelectTestSignals.PreFilterDisturbanceTorque;
        }

        /// <summary>
        /// 使用可能なサンプリングレートのリストを作る
        /// </summary>
        /// <param name="isA6">A6かどうか</param>
        public void InitSamplingRates(bool isA6)
        {
            // Always selects index 0 and discards any previous selection; UpdateSamplingRates
            // keeps it instead.
            var selectIndex = 0;

            // Clearing first matters: SetSamplingRates uses Dictionary.Add, which throws on a key
            // that is already present.
            SamplingRates.Clear();
            StartFrequencyLimits.Clear();
            EndFrequencyLimits.Clear();

            var frequencies = SelectSamplingRates();
            SetSamplingRates(frequencies, isA6, selectIndex);
        }

        /// <summary>
        /// 使用可能なサンプリングレートのリストを更新する
        /// </summary>
        /// <param name="isA6">A6かどうか</param>
        public void UpdateSamplingRates(bool isA6)
        {
            var selectIndex = 0;

            if (SelectedSamplingRate != null)
            {
                // Keeps the position rather than the label, so the same index is reselected even
                // if its rate changed; for example '0:5000Hz' becomes '0:8000Hz' once maker mode
                // is on. A label not in the list gives -1, and SetSamplingRates then throws
                // ArgumentOutOfRangeException.
                selectIndex = SamplingRates.IndexOf(SelectedSamplingRate);
            }

            SamplingRates.Clear();
            StartFrequencyLimits.Clear();
            EndFrequencyLimits.Clear();

            var frequencies = SelectSamplingRates();
            SetSamplingRates(frequencies, isA6, selectIndex);
        }

        /// <summary>
        /// アンプ型番書き込み
        /// </summary>
        /// <param name="ampProductNo">
        /// アンプ型番
        /// </param>
        public void WriteAmpProductNo(string ampProductNo)
        {
            // Changes only the product number; sampling-rate and mode tables built from the old
            // number remain until InitSamplingRates, UpdateSamplingRates or
            // UpdateMeasurementModesDictionaryA7 is called.
            this.AmpProductNo = ampProductNo;
        }

        /// <summary>
        /// メーカー用 トルク-速度指定（自動移動）
        /// </summary>
        public void SetTorqueSpeedAuto()
        {
            // Add throws ArgumentException if the automatic label is already in the table, so this
            // can succeed only once per mode table. The new entry is then selected, which changes
            // MeasurementMode.
            MeasurementModes.Add(Resources.FftModeTorqueSpeedAutomatic, 10);
            SelectedMeasurementModeItem = Resources.FftModeTorqueSpeedAutomatic;
        }

        public void UpdateMeasurementModesDictionaryA7(bool isControlModeContents)
        {
            // Unlike the constructor path, FFT-extend here also requires isControlModeContents.
            // The & evaluates both sides, and the resulting pair picks one of the four tables.
            var isMaker = PanatermManager.Instance.IsMakerMode;
            var isFFTExtend = (SeriesInfo.Instance.IsFFTExtend(AmpProductNo) || Settings.Default.IsForceFFTExtend) &
                              isControlModeContents;

            // Tuple equality is by value, so a freshly created key finds its entry. If
            // IsForceFFTExtend was set when the static table was built, every key maps to an
            // FFT-extend table.
            var key = Tuple.Create<bool, bool>(isMaker, isFFTExtend);
            if (!MeasurementModesDictionary.TryGetValue(key, out var measurementModes))
            {
                MeasurementModes = MeasurementModesDictionaryA7;
            }

            MeasurementModes = measurementModes;
        }

        #region Method of InitSamplingRates

        /// <summary>
        /// A7マジックナンバー互換用 (Maker用を担う)
        /// </summary>
        /// <returns>>MeasurementModesDictionaryA7マジックナンバー互換用</returns>
        private Dictionary<string, int> CreateMeasurementModesDictionaryA7()
        {
            // Maker mode and FFT-extend support are read at call time, but the four candidate
            // tables were fixed when the class was first initialized, from IsForceFFTExtend at
            // that moment.
            var isMaker = PanatermManager.Instance.IsMakerMode;
            var isFFTExtend = SeriesInfo.Instance.IsFFTExtend(AmpProductNo) || Settings.Default.IsForceFFTExtend;

            var key = Tuple.Create<bool, bool>(isMaker, isFFTExtend);
            if (!MeasurementModesDictionary.TryGetValue(key, out var measurementModes))
            {
                // A missing key is recorded through P7Log, and the plain A7 table is returned as
                // the fallback.
                P7Log.Print(P7LogTypes.Compulsion, $"measurementModes is None key:{key.Item1},{key.Item2}", 1);
                return MeasurementModesDictionaryA7;
            }

            return measurementModes;
        }

        /// <summary>
        /// サンプリングレートを決定
        /// C7系統が4000Hzからなので特別処理
        /// メーカーモードなら8000Hzを一番上にする
        /// </summary>
        /// <returns>サンプリングレートのリスト</returns>
        private int[] SelectSamplingRates()
        {
            // A null product number is treated as non-C7.
            var isC7 = (AmpProductNo != null) ? SeriesInfo.Instance.IsFamilyC7(AmpProductNo) : false;
            if (isC7)
            {
                return new int[] { 4000, 2000, 1333, 1000, 800, 666, 571, 500 };
            }

            // A new array is made on each call, so replacing the first rate for maker mode does
            // not carry over to the next call.
            var frequencies = new int[] { 5000, 4000, 2666, 2000, 1600, 1333, 1142, 1000 };
            if (PanatermManager.Instance.IsMakerMode == true)
            {
                // Maker mode changes only the top rate, from 5000 to 8000; the other seven rates
                // stay as they are.
                frequencies[0] = 8000;
            }

            return frequencies;
        }

        /// <summary>
        /// サンプリングレートと周波数をセットする
        /// </summary>
        /// <param name="frequencies">サンプリングレートのリスト</param>
        /// <param name="isA6">A6かどうか</param>
        /// <param name="setIndex">セットするインデックス</param>
        private void SetSamplingRates(int[] frequencies, bool isA6, int setIndex)
        {
            // Builds parallel entries: one label in SamplingRates and, under that same label, a
            // start limit of 0 and an end limit equal to the rate.
            for (int i = 0; i < frequencies.Length; i++)
            {
                int lowerFrequency = 0;
                int upperFrequency = frequencies[i];
                if (isA6)
                {
                    // A6 labels are the bare index, '0' to '7', with no frequency text.
                    SamplingRates.Add(i.ToString());
                    StartFrequencyLimits.Add(i.ToString(), lowerFrequency);
                    EndFrequencyLimits.Add(i.ToString(), upperFrequency);
                }
                else
                {
                    // The label is the index plus the rate; for example i = 2 with 2666 gives
                    // '2:2666Hz'. With '0:5000Hz' selected, StartFrequencyMin is 0,
                    // StartFrequencyMax 4999, EndFrequencyMin 1 and EndFrequencyMax 5000.
                    var samplingRate = String.Format("{0}:{1}Hz", i, $"{upperFrequency}");
                    SamplingRates.Add(samplingRate);
                    StartFrequencyLimits.Add(samplingRate, lowerFrequency);
                    EndFrequencyLimits.Add(samplingRate, upperFrequency);
                }
            }

            // setIndex must lie within the rebuilt list, which is 0 to 7 for the eight rates built
            // here.
            SelectedSamplingRate = SamplingRates[setIndex];
        }

        #endregion Method of InitSamplingRates

        #region Method of GetMeasurementParameterStr

        /// <summary>
        /// The A6 summary lists the mode label and sampling-rate label, then either amplitude and
        /// offset in a speed unit for speed closed-loop, or amplitude alone in percent for other
        /// modes.
        /// </summary>
        private ObservableCollection<string> GetA6MeasurementParameterStr(MotorType motorType)
        {
            var resultList = new ObservableCollection<string>();
            var measureMode = (FftMeasureMode) (byte)MeasurementMode;
            var unit = string.Empty;
            // Basic and DD motors report speed in r/min, and every other motor type in mm/s.
            if (motorType == MotorType.Basic || motorType == MotorType.DD)
            {
                unit = "[r/min]";
            }
            else
            {
                unit = "[mm/s]";
            }

            // Uses the raw mode label; the A6 summary does not add manual output names.
            resultList.Add(Resources.MeasurementMode + ":" + SelectedMeasurementModeItem);
            resultList.Add(Resources.SamplingRate + ":" + SelectedSamplingRate);
            if (measureMode == FftMeasureMode.SpeedCloseLoop)
            {
                resultList.Add($"{Resources.Amplitude}{unit}:{Amplitude}");
                resultList.Add($"{Resources.Offset}{unit}:{Offset}");
            }
            else
            {
                resultList.Add($"{Resources.Amplitude}[%]:{Amplitude}");
            }

            return resultList;
        }

        /// <summary>
        /// The A7 summary lists the mode label and sampling-rate label, then mode-specific input
        /// values. The local helper adds test-signal lines in maker mode, and in manual mode
        /// whatever the maker flag.
        /// </summary>
        private ObservableCollection<string> GetA7MeasurementParameterStr(MotorType motorType)
        {
            var resultList = new ObservableCollection<string>();

            var measureMode = (FftMeasureMode) (byte) MeasurementMode;
            var unit = string.Empty;
            if (motorType == MotorType.Basic || motorType == MotorType.DD)
            {
                unit = "[r/min]";
            }
            else
            {
                unit = "[mm/s]";
            }

            // DisplayMeasurementMode appends the chosen output name when the mode is manual.
            resultList.Add(Resources.MeasurementMode + ":" + DisplayMeasurementMode);
            resultList.Add(Resources.SamplingRate + ":" + SelectedSamplingRate);
            switch (measureMode)
            {
                case FftMeasureMode.SpeedCloseLoop:
                    resultList.Add($"{Resources.InputSignal1Amplitude}{unit}:{InputSignal1AmplitudeValue}");
                    resultList.Add($"{Resources.InputSignal1Offset}{unit}:{InputSignal1OffsetValue}");
                    if (PanatermManager.Instance.IsMakerMode)
                    {
                        resultListAddTestSignalParam();
                    }
                    break;
                case FftMeasureMode.TorqueSpeedNormal:
                case FftMeasureMode.TorqueSpeedVertical:
                case FftMeasureMode.PositionLoop:
                    resultList.Add($"{Resources.InputSignal2Amplitude}[%]:{InputSignal2AmplitudeValue}");
                    if (PanatermManager.Instance.IsMakerMode)
                    {
                        resultListAddTestSignalParam();
                    }
                    break;
                case FftMeasureMode.TorqueSpeedPosClosedLoop: // for Maker
                    resultList.Add($"{Resources.InputSignal1Amplitude}{unit}:{InputSignal1AmplitudeValue}");
                    resultList.Add($"{Resources.InputSignal1Offset}{unit}:{InputSignal1OffsetValue}");
                    resultList.Add($"{Resources.InputSignal2Amplitude}[%]:{InputSignal2AmplitudeValue}");
                    if (PanatermManager.Instance.IsMakerMode)
                    {
                        resultListAddTestSignalParam();
                    }
                    break;
                // Automatic torque-speed shows only the motor move range, in pulses, with no
                // test-signal lines.
                case FftMeasureMode.TorqueSpeedAuto:  // for Maker
                    resultList.Add($"{Resources.MoveRangeLowerLimit}[pulse]:{MotorMoveMin}");
                    resultList.Add($"{Resources.MoveRangeUpperLimit}[pulse]:{MotorMoveMax}");
                    break;
                case FftMeasureMode.Manual: // for Maker
                    // Test-signal values not listed here add no amplitude or offset lines, but the
                    // remaining manual lines still follow.
                    switch (ManualSelectTestSignal)
                        {
                        case FftSelectTestSignals.AnalogInputCommand:
                            // The analog input command is shown in 0.375 mV units instead of the
                            // motor speed unit.
                            resultList.Add($"{Resources.InputSignal1Amplitude}" + $"[0.375mv]:{InputSignal1AmplitudeValue}");
                            resultList.Add($"{String.Format(Resources.InputSignalOffset, 1)}" + $"[0.375mv]:{InputSignal1OffsetValue}");
                            break;
                        case FftSelectTestSignals.PositionCommandSpeed:
                        case FftSelectTestSignals.SpeedControlCommand:
                            resultList.Add($"{Resources.InputSignal1Amplitude}{unit}:{InputSignal1AmplitudeValue}");
                            resultList.Add($"{String.Format(Resources.InputSignalOffset, 1)}" + $"{unit}:{InputSignal1OffsetValue}");
                            break;
                        case FftSelectTestSignals.PreFilterDisturbanceTorque:
                        case FftSelectTestSignals.PostFilterDisturbanceTorque:
                            resultList.Add($"{Resources.InputSignal2Amplitude}[%]:{InputSignal2AmplitudeValue}");
                            resultList.Add($"{String.Format(Resources.InputSignalOffset, 2)}" + $"[%]:{InputSignal2OffsetValue}");
                            break;
                        }
                    // Manual mode lists the test signal whether or not maker mode is on.
                    resultListAddTestSignalParam();
                    // Each of these lookups throws KeyNotFoundException if the selected enum value
                    // has no display entry.
                    resultList.Add(Resources.FftControllMode + ":" + ControlModeDisplayNames[ManualControlMode]);
                    resultList.Add(Resources.SelectTestSignal + ":" + SelectTestSignalDisplayNames[ManualSelectTestSignal]);
                    resultList.Add(Resources.InputSignal + ":" + InputSignalDisplayNames[ManualInputSignal]);
                    // Both output slots are always printed, so an unused slot shows the unselected
                    // label.
                    resultList.Add(Resources.OutputSignal + ":" + OutputSignalDisplayNames[ManualOutputSignal1] +
                        ", " + OutputSignalDisplayNames[ManualOutputSignal2]);

                    break;
                default:
                    break;
            }

            // A local function that captures resultList. TestSinal 1 (the second TestSignals
            // entry) adds the start and end frequency lines, while 0 adds only the test-signal
            // label.
            void resultListAddTestSignalParam()
            {
                resultList.Add(Resources.TestSignal + ":" + TestSignalSelectedItem);
                if (TestSinal == 1)
                {
                    resultList.Add($"{Resources.StartingFrequency}[Hz]:{StartFrequency}");
                    resultList.Add($"{Resources.EndingFrequency}[Hz]:{EndFrequency}");
                }
            }


            return resultList;
        }

        #endregion Method of GetMeasurementParameterStr
    }
}
