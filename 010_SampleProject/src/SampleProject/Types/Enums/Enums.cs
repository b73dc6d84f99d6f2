// Enums of the program, with the members that its files use (values in the order of their meaning where the code shows one).
namespace SampleProject.Types.Enums
{
    public enum FftOutputSignals
    {
        /// <summary>
        /// None is the first member and so takes value 0, which is also default(FftOutputSignals).
        /// A field of this type that is never set, or a new array element, therefore reads as None
        /// and not as a real signal. TorqueCommand here is 8.
        /// </summary>
        None,
        AnalogInput,
        ExtScaleSpeed,
        FrqResMonitor,
        LoadVelocity,
        MotorSpeed,
        MotorVelocity,
        PositionDeviation,
        TorqueCommand,
    }

    public enum FftSelectTestSignals
    {
        /// <summary>
        /// No member sets a value, so each takes its position counted from zero: AnalogInputCommand
        /// is 0, TorqueCommand is 11 and VelocityCommand is 14. Inserting or reordering a member
        /// shifts the integer of every member after it.
        /// </summary>
        AnalogInputCommand,
        Circle,
        Frame,
        FullPhaseWave,
        PositionCommand,
        PositionCommandSpeed,
        PostFilterDisturbanceTorque,
        PreFilterDisturbanceTorque,
        SinglePhaseWave,
        SpeedControlCommand,
        TorqueAddition,
        TorqueCommand,
        TwoPhaseAlternately,
        VelocityAddition,
        VelocityCommand,
    }

    public enum FftControlMode
    {
        DisplacementFullClosed,
        DisplacementSemiClosed,
        FullClosedLoop,
        FullClosedLoop2Dof,
        FullClosedLoopExtend,
        PositionFullClosed,
        PositionLoop,
        PositionLoop2Dof,
        PositionLoopExtend,
        PositionSemiClosed,
        PressureFullClosed,
        PressureSemiClosed,
        Speed,
        Torque,
        TorqueLoop,
        VelocityLoop,
    }

    public enum FftInputSignals
    {
        /// <summary>
        /// Several names here also occur in FftSelectTestSignals, but the values follow each type's
        /// own order. PositionCommand happens to be 4 in both types, while TorqueCommand is 14 here
        /// and 11 there. A cast through int therefore maps it to a different member, and only a
        /// match by name keeps it.
        /// </summary>
        AnalogInputCommand,
        AnalogInputCommandDeviation,
        EncoderPositionDeviation,
        FullCloseDeviation,
        PositionCommand,
        PositionCommandFullClosed,
        PositionCommandMotor,
        PositionCommandSpeed,
        PostFilterDisturbanceTorque,
        PreFilterDisturbanceTorque,
        SpeedControlCommand,
        SpeedDeviation,
        TorqueAdditionFeedback,
        TorqueAdditionInput,
        TorqueCommand,
        VelocityAdditionFeedback,
        VelocityAdditionInput,
        VelocityCommand,
        VelocityCommandFullClosed,
    }

    public enum MonitorItemType
    {
        AmpInformation,
        AnalogInput,
        EncoderScale,
        Internal,
        InternalPosition,
        LogicalInputSignal,
        LogicalOutputSignal,
        PhysicalInputSignalX1,
        PhysicalInputSignalX3,
        PhysicalInputSignalX4,
        PhysicalOutputSignalX2,
        PhysicalOutputSignalX3,
        PhysicalOutputSignalX4,
        PulseSum,
        Value,
    }

    public enum FileLoadResult
    {
        /// <summary>
        /// Success is 0 and so is the default, which means a FileLoadResult that was never assigned
        /// reads as Success.
        /// </summary>
        Success,
        AcessDeniedError,
        AnotherByteModeFileError,
        AnotherError,
        DataBlankError,
        NonProductNoError,
        NotSupportExtension,
        NotSupportVersion,
    }

    public enum CloseReason
    {
        DeviceChanged,
        ExitAppcaition,
        RemoveDevice,
        ReverseSuccessin,
        StepChange,
        Succession,
    }

    public enum ControlModeTypes
    {
        All,
        FullClose,
        FullClosePressure,
        Position,
        Speed,
        Torque,
    }

    public enum FftDataType
    {
        DataNo,
        Gain1,
        Gain2,
        Input,
        Output1,
        Phase1,
        Phase2,
        TuningFrequency,
        TuningGain,
        TuningPhase,
    }

    public enum FftErrorFactor
    {
        /// <summary>
        /// None (0) and Normal (1) are separate values, so a default FftErrorFactor is None. A test
        /// that compares only with Normal does not match a value that was never set.
        /// </summary>
        None,
        Normal,
        ConditionSettingError,
        ConnectionFaildError,
        MeasurementFaildError,
        OtherUsing,
        ServoOnError,
        TorqueSaturationError,
    }

    public enum FftMeasureMode
    {
        Manual,
        Open,
        Position,
        PositionLoop,
        ServoOff,
        ServoOn,
        Speed,
        SpeedCloseLoop,
        Speed_Loop,
        Torque,
        TorqueSpeedAuto,
        TorqueSpeedNormal,
        TorqueSpeedPosClosedLoop,
        TorqueSpeedPosicClosedLoop,
        TorqueSpeedVertical,
        VelocityClosedLoop,
    }

    public enum ParameterWriteResult
    {
        /// <summary>
        /// Ok is 0, the default value of ParameterWriteResult.
        /// </summary>
        Ok,
        ErrWriteEEPROM,
        ErrWriteEEPROM_All,
        ErrWriteRAM,
        ErrWriteRAM_All,
        ErrWriteRAM_And_EEPROM,
    }

    public enum SafetyAttribute
    {
        AmpManagement,
        LogInfoView,
        Login,
        SafetyParameterEdit,
        SafetyParameterView,
        SafetyScreenView,
        UserSettings,
    }

    public enum ProtectionFunctionType
    {
        DriveProhibit,
        MotorWorkingRange,
        OverSpeedLevel,
        OverloadLevel,
        PositionDeviationExcess,
        PositionErrorExcess,
    }

    public enum MotorRotateDirection
    {
        /// <summary>
        /// Minus is 0 and Plus is 1, so default(MotorRotateDirection) is Minus.
        /// </summary>
        Minus,
        Plus,
    }

    public enum WriteMode
    {
        /// <summary>
        /// None is 0 and is the default. The RomOnly, RamOnly and Maker_ members follow from 1 in
        /// the order shown.
        /// </summary>
        None,
        Maker_RomOnlyGeneral,
        Maker_RomOnlySystem,
        Maker_RomOnlyUser,
        Maker_RomOnlyUserAndSystem,
        RamAndRom,
        RamOnly,
        RomOnly,
    }

    public enum AiTuningAdjustRangeType
    {
        /// <summary>
        /// Each RangeTypeN has the value N, from 0 to 24, giving 25 members. Casting 25 or higher
        /// gives an unnamed value, for which Enum.IsDefined returns false.
        /// </summary>
        RangeType0,
        RangeType1,
        RangeType2,
        RangeType3,
        RangeType4,
        RangeType5,
        RangeType6,
        RangeType7,
        RangeType8,
        RangeType9,
        RangeType10,
        RangeType11,
        RangeType12,
        RangeType13,
        RangeType14,
        RangeType15,
        RangeType16,
        RangeType17,
        RangeType18,
        RangeType19,
        RangeType20,
        RangeType21,
        RangeType22,
        RangeType23,
        RangeType24,
    }

    public enum SubFunctionTypes
    {
        A7PostAutoTuning,
        A7TuningSelector,
        AIAdjustment,
        AutoAdjustmentA6,
        Diagnosis,
        DriveRecorder,
        FrequencyCharacteristic,
        GainTuning,
        ManualTuning,
        Measurement,
        RTEXMonitor,
        SafetyDriveRecorder,
        SafetyMeasurement,
        SafetyMonitor,
        UserMonitor,
    }

    /// <summary>信号の接点の制限（値はDBの値）</summary>
    public enum ContactLimitTypes
    {
        /// <summary>
        /// These values are set explicitly, so reordering the members leaves OnlyA at 1 and OnlyB
        /// at 2.
        /// </summary>
        None = 0,
        OnlyA = 1,
        OnlyB = 2,
    }

    public enum SafetyRole
    {
        Auditor,
        Developer,
        FieldOperator,
        SafetyAdmin,
        SystemAdmin,
        Worker,
    }

    public enum RebootErrorType
    {
        /// <summary>
        /// Success is 0, the default value of RebootErrorType.
        /// </summary>
        Success,
        AnotherError,
        CommandError,
        OfflineError,
        PowerOFFError,
        PowerONError,
        TimeoutError,
    }

    public enum FFTStatus
    {
        /// <summary>
        /// Init is 0 and None is 1, so default(FFTStatus) is Init and not None.
        /// </summary>
        Init,
        None,
        Canceld,
        DataSampling,
        Error,
        Finish,
        ServoOffWaiting,
        SignalGenerated,
        SignalGenerating,
        SignalImpression,
        Stop,
        Waiting,
    }

    public enum SignalLabelType
    {
        Default,
        Name,
        Symbol,
    }

    public enum AiTuningCheckType
    {
        /// <summary>
        /// Each CheckTypeN has the value N, from 0 to 18, giving 19 members.
        /// </summary>
        CheckType0,
        CheckType1,
        CheckType2,
        CheckType3,
        CheckType4,
        CheckType5,
        CheckType6,
        CheckType7,
        CheckType8,
        CheckType9,
        CheckType10,
        CheckType11,
        CheckType12,
        CheckType13,
        CheckType14,
        CheckType15,
        CheckType16,
        CheckType17,
        CheckType18,
    }

    public enum MonitorDisplayTypes
    {
        GraphDisplay,
    }

    public enum TriggerSlope
    {
        LESS_THAN,
        MORE_THAN,
        RISE,
    }

    public enum AiTuningAdjustInitialType
    {
        /// <summary>
        /// Each InitTypeN has the value N, from 0 to 15, giving 16 members.
        /// </summary>
        InitType0,
        InitType1,
        InitType2,
        InitType3,
        InitType4,
        InitType5,
        InitType6,
        InitType7,
        InitType8,
        InitType9,
        InitType10,
        InitType11,
        InitType12,
        InitType13,
        InitType14,
        InitType15,
    }

    public enum EtherCatState
    {
        /// <summary>
        /// Init is 0 and is the default value. Unknown is 1, so an unset EtherCatState reads as
        /// Init and not as Unknown.
        /// </summary>
        Init,
        Unknown,
        OP,
        OtherThanInit,
    }

    public enum ElectronicGearSettingType
    {
        B,
        N,
        S,
    }

    public enum InputTypes
    {
        BOOL,
        DOUBLE,
        ENUM,
        INT,
        STRING,
    }

    public enum WaveGraphicMode
    {
        Read,
        Write,
    }

    public enum EepromInitRegionState
    {
        Uncheck,
        Abnormal,
    }

    public enum ShownResult
    {
        OK,
        IS_SERVOON,
        NOT_ANALOG,
        NOT_ETHERCAT,
        NOT_RTEX,
    }

    public enum RebootAttribute
    {
        /// <summary>
        /// None is 0, the default value of RebootAttribute.
        /// </summary>
        None,
        Config,
        Reset,
    }

    public enum PageTypes
    {
        AnalogInputPattern,
        BlockEditor,
        CommunicationParameter,
        EtherCATObject,
        UserParameter,
    }

    public enum TriggerPosition
    {
        ONE_EIGHTH,
    }

    public enum FftApplyMode
    {
        ConfirmProgress,
        FftExec,
        FftStop,
        SetConditionAndCreate,
        StartTest,
    }

    public enum ConnectionStatus
    {
        Connected,
        Disconnected,
        Offline,
        Online,
    }

    public enum AiTuningAdjustRangeLimitationType
    {
        /// <summary>
        /// No is 0 and is the default, while NoLimit is the separate value 3.
        /// </summary>
        No,
        Normal,
        MultiRange,
        NoLimit,
        NormalPlus,
        Range,
    }

    public enum ProtocolTypes
    {
        Mock,
        Usb,
    }

    public enum WaveGraphMode
    {
        General,
        Online,
        Standard,
    }

    /// <summary>トリガの組み合わせ（値はアンプへ送る値：1 Aのみ、2 Bのみ、3・4 両方）</summary>
    public enum TriggerCombination
    {
        NONE = 0,
        /// <summary>
        /// No is an alias of NONE, and both hold 0, so the two compare equal and Enum.Parse accepts
        /// either name. Calling ToString on 0 may give either name, because .NET does not say which
        /// of two equal names it picks.
        /// </summary>
        No = NONE,
        A_TRIGGER = 1,
        B_TRIGGER = 2,
        A_TRIGGER_AND_B_TRIGGER = 3,
        A_TRIGGER_OR_B_TRIGGER = 4,
        /// <summary>
        /// These are plain values and not bit flags. A_TRIGGER | B_TRIGGER gives 3, which is
        /// A_TRIGGER_AND_B_TRIGGER, and A_B_TRIGGER stands apart at 5.
        /// </summary>
        A_B_TRIGGER = 5,
    }

}

namespace SampleProject.Types.Enums
{
    public enum ConnectionTypes
    {
        /// <summary>
        /// Usb is 0 here, but ProtocolTypes.Usb is 1 and ProtocolTypes.Mock is 0. A cast through
        /// int from ConnectionTypes.Usb therefore gives ProtocolTypes.Mock.
        /// </summary>
        Usb,
        Network,
        Mock,
    }

    public enum DeviceTreeState
    {
        Normal,
        Disabled,
    }

    /// <summary>シリアル通信の速度（値はボーレート）</summary>
    public enum Baudrates
    {
        /// <summary>
        /// Unuspported is 0 and is the default. Each other member's value is its rate, so
        /// (int)Baudrates.B115200 is 115200.
        /// </summary>
        Unuspported = 0,
        B9600 = 9600,
        B19200 = 19200,
        B38400 = 38400,
        B57600 = 57600,
        B115200 = 115200,
        B230400 = 230400,
        B460800 = 460800,
        B921600 = 921600,
    }

    /// <summary>データビット長（値はビット数）</summary>
    public enum DataBits
    {
        /// <summary>
        /// Unuspported is 0 and is the default. (int)DataBits.Seven is 7.
        /// </summary>
        Unuspported = 0,
        Seven = 7,
        Eight = 8,
    }

    public enum ParityBits
    {
        /// <summary>
        /// Unuspported is -1, so default(ParityBits) is None (0) and not Unuspported.
        /// </summary>
        Unuspported = -1,
        None = 0,
        Odd = 1,
        Even = 2,
    }

    public enum StopBits
    {
        /// <summary>
        /// No member has the value 0, so default(StopBits) has no name. Its ToString is "0" and
        /// Enum.IsDefined returns false for it.
        /// </summary>
        Unuspported = -1,
        One = 1,
        Two = 2,
    }

    /// <summary>ドライブの状態（CiA402 の状態遷移）</summary>
    public enum PDSState
    {
        /// <summary>
        /// Undefined is 0 and is the default, separate from Unknown at 1. The later states take the
        /// values 2 to 9 in the order shown.
        /// </summary>
        Undefined,
        Unknown,
        NotReadyToSwitchOn,
        SwitchOnDisabled,
        ReadyToSwitchOn,
        SwitchedOn,
        OperationEnabled,
        QuickStopActive,
        FaultReactionActive,
        Fault,
    }

    public enum TrialParameterType
    {
        OverSpeedLevel,
    }

    /// <summary>単体試験の応答の種類</summary>
    public enum UnitTestCommandResponseCase
    {
        /// <summary>
        /// Case0 is 0 and is the default.
        /// </summary>
        Case0,
        Case1,
    }

    /// <summary>ネットワーク経由のサーボオンを実行できるかの結果</summary>
    public enum FftServoOnOffErrorType
    {
        /// <summary>
        /// Success is 0, so an unset FftServoOnOffErrorType reads as Success.
        /// </summary>
        Success,
        NetworkTypeCheckError,
        AnotherError,
    }

    /// <summary>トリガの平均化</summary>
    public enum TriggerAveraging
    {
        /// <summary>
        /// Disable is 0, so an unset TriggerAveraging is Disable.
        /// </summary>
        Disable,
        Enable,
    }

    /// <summary>ドライブレコーダーの履歴の消去（0以外は消去する）</summary>
    public enum DriveRecorderHistoryClearMode
    {
        /// <summary>
        /// None is 0 and is the default, so an unset mode does not clear.
        /// </summary>
        None = 0,
        Clear = 1,
    }

    /// <summary>パラメータの表示分類（値はデータベースの分類ID）</summary>
    public enum ParameterDisplayCategory
    {
    }
}
