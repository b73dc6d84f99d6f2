namespace SampleProject.Properties {
    // The generated header of the strongly typed resource class (ResourceManager, Culture) and the keys that the
    // files use and the two designer pieces don't name. Values: Properties/Resources.resx.
    public partial class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        internal Resources() {
        }
        
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    resourceMan = new global::System.Resources.ResourceManager("SampleProject.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string A7TunineRequiredPerformanceHelpTitle {
            get {
                return ResourceManager.GetString("A7TunineRequiredPerformanceHelpTitle", resourceCulture);
            }
        }
        
        public static string A7TuningConditioningRegimenHelpTitle {
            get {
                return ResourceManager.GetString("A7TuningConditioningRegimenHelpTitle", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationAccelerationTime {
            get {
                return ResourceManager.GetString("A7TuningExplanationAccelerationTime", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationAdjustAcceleration {
            get {
                return ResourceManager.GetString("A7TuningExplanationAdjustAcceleration", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationAdjustJogSpeed {
            get {
                return ResourceManager.GetString("A7TuningExplanationAdjustJogSpeed", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationAdjustJogTime {
            get {
                return ResourceManager.GetString("A7TuningExplanationAdjustJogTime", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationAdjustTorqueLimit {
            get {
                return ResourceManager.GetString("A7TuningExplanationAdjustTorqueLimit", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationMaxSpeed {
            get {
                return ResourceManager.GetString("A7TuningExplanationMaxSpeed", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationMovement {
            get {
                return ResourceManager.GetString("A7TuningExplanationMovement", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationOscillationRestraintLevel {
            get {
                return ResourceManager.GetString("A7TuningExplanationOscillationRestraintLevel", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationPermitOverShoot {
            get {
                return ResourceManager.GetString("A7TuningExplanationPermitOverShoot", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationPositioningFinishRange {
            get {
                return ResourceManager.GetString("A7TuningExplanationPositioningFinishRange", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationPrefixAndReturnMovement {
            get {
                return ResourceManager.GetString("A7TuningExplanationPrefixAndReturnMovement", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationSettingTimeCountCondition {
            get {
                return ResourceManager.GetString("A7TuningExplanationSettingTimeCountCondition", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationStabilityMargin {
            get {
                return ResourceManager.GetString("A7TuningExplanationStabilityMargin", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationStartingPara {
            get {
                return ResourceManager.GetString("A7TuningExplanationStartingPara", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationTargetSettingTime {
            get {
                return ResourceManager.GetString("A7TuningExplanationTargetSettingTime", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationTuningPrefCommon {
            get {
                return ResourceManager.GetString("A7TuningExplanationTuningPrefCommon", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationUpperController {
            get {
                return ResourceManager.GetString("A7TuningExplanationUpperController", resourceCulture);
            }
        }
        
        public static string A7TuningExplanationWaitTime {
            get {
                return ResourceManager.GetString("A7TuningExplanationWaitTime", resourceCulture);
            }
        }
        
        public static string A7TuningOperatingCommandHelpTitle {
            get {
                return ResourceManager.GetString("A7TuningOperatingCommandHelpTitle", resourceCulture);
            }
        }
        
        public static string A7TuningProtectiveRoleHelpTitle {
            get {
                return ResourceManager.GetString("A7TuningProtectiveRoleHelpTitle", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAccelerationTime {
            get {
                return ResourceManager.GetString("A7TuningTitleAccelerationTime", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAdjustAcceleration {
            get {
                return ResourceManager.GetString("A7TuningTitleAdjustAcceleration", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAdjustJogSpeed {
            get {
                return ResourceManager.GetString("A7TuningTitleAdjustJogSpeed", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAdjustJogTime {
            get {
                return ResourceManager.GetString("A7TuningTitleAdjustJogTime", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAdjustTorqueLimit {
            get {
                return ResourceManager.GetString("A7TuningTitleAdjustTorqueLimit", resourceCulture);
            }
        }
        
        public static string A7TuningTitleAdjustmentStep {
            get {
                return ResourceManager.GetString("A7TuningTitleAdjustmentStep", resourceCulture);
            }
        }
        
        public static string A7TuningTitleMaxSpeed {
            get {
                return ResourceManager.GetString("A7TuningTitleMaxSpeed", resourceCulture);
            }
        }
        
        public static string A7TuningTitleMovement {
            get {
                return ResourceManager.GetString("A7TuningTitleMovement", resourceCulture);
            }
        }
        
        public static string A7TuningTitleOscillationRestraintLevel {
            get {
                return ResourceManager.GetString("A7TuningTitleOscillationRestraintLevel", resourceCulture);
            }
        }
        
        public static string A7TuningTitlePermitOverShoot {
            get {
                return ResourceManager.GetString("A7TuningTitlePermitOverShoot", resourceCulture);
            }
        }
        
        public static string A7TuningTitlePositioningFinishRange {
            get {
                return ResourceManager.GetString("A7TuningTitlePositioningFinishRange", resourceCulture);
            }
        }
        
        public static string A7TuningTitleSettingTimeCountCondition {
            get {
                return ResourceManager.GetString("A7TuningTitleSettingTimeCountCondition", resourceCulture);
            }
        }
        
        public static string A7TuningTitleStabilityMargin {
            get {
                return ResourceManager.GetString("A7TuningTitleStabilityMargin", resourceCulture);
            }
        }
        
        public static string A7TuningTitleStartingPara {
            get {
                return ResourceManager.GetString("A7TuningTitleStartingPara", resourceCulture);
            }
        }
        
        public static string A7TuningTitleTargetSettingTime {
            get {
                return ResourceManager.GetString("A7TuningTitleTargetSettingTime", resourceCulture);
            }
        }
        
        public static string A7TuningTitleTuningPrefCommon {
            get {
                return ResourceManager.GetString("A7TuningTitleTuningPrefCommon", resourceCulture);
            }
        }
        
        public static string A7TuningTitleUpperController {
            get {
                return ResourceManager.GetString("A7TuningTitleUpperController", resourceCulture);
            }
        }
        
        public static string A7TuningTitleWaitTime {
            get {
                return ResourceManager.GetString("A7TuningTitleWaitTime", resourceCulture);
            }
        }
        
        public static string AContact {
            get {
                return ResourceManager.GetString("AContact", resourceCulture);
            }
        }
        
        public static string Adjusting {
            get {
                return ResourceManager.GetString("Adjusting", resourceCulture);
            }
        }
        
        public static string All {
            get {
                return ResourceManager.GetString("All", resourceCulture);
            }
        }
        
        public static string AllParameters {
            get {
                return ResourceManager.GetString("AllParameters", resourceCulture);
            }
        }
        
        public static string AmpAddOffLine {
            get {
                return ResourceManager.GetString("AmpAddOffLine", resourceCulture);
            }
        }
        
        public static string AmpRead {
            get {
                return ResourceManager.GetString("AmpRead", resourceCulture);
            }
        }
        
        public static string Amplitude {
            get {
                return ResourceManager.GetString("Amplitude", resourceCulture);
            }
        }
        
        public static string AnalogInput {
            get {
                return ResourceManager.GetString("AnalogInput", resourceCulture);
            }
        }
        
        public static string AnalogInputCommand {
            get {
                return ResourceManager.GetString("AnalogInputCommand", resourceCulture);
            }
        }
        
        public static string AnalogInputCommandDeviation {
            get {
                return ResourceManager.GetString("AnalogInputCommandDeviation", resourceCulture);
            }
        }
        
        public static string AutomaticInertiaRatioSetup {
            get {
                return ResourceManager.GetString("AutomaticInertiaRatioSetup", resourceCulture);
            }
        }
        
        public static string AutomaticMassRatioSetup {
            get {
                return ResourceManager.GetString("AutomaticMassRatioSetup", resourceCulture);
            }
        }
        
        public static string Axis {
            get {
                return ResourceManager.GetString("Axis", resourceCulture);
            }
        }
        
        public static string MultiAxisMeasureSetup {
            get {
                return ResourceManager.GetString("MultiAxisMeasureSetup", resourceCulture);
            }
        }
        
        public static string AxisValue {
            get {
                return ResourceManager.GetString("AxisValue", resourceCulture);
            }
        }
        
        public static string BContact {
            get {
                return ResourceManager.GetString("BContact", resourceCulture);
            }
        }
        
        public static string BeforeAdjust {
            get {
                return ResourceManager.GetString("BeforeAdjust", resourceCulture);
            }
        }
        
        public static string Class {
            get {
                return ResourceManager.GetString("Class", resourceCulture);
            }
        }
        
        public static string ColumnAddAndDel {
            get {
                return ResourceManager.GetString("ColumnAddAndDel", resourceCulture);
            }
        }
        
        public static string Complete {
            get {
                return ResourceManager.GetString("Complete", resourceCulture);
            }
        }
        
        public static string ConditionsSave {
            get {
                return ResourceManager.GetString("ConditionsSave", resourceCulture);
            }
        }
        
        public static string ConnectedAmp {
            get {
                return ResourceManager.GetString("ConnectedAmp", resourceCulture);
            }
        }
        
        public static string ControlModeFullClose {
            get {
                return ResourceManager.GetString("ControlModeFullClose", resourceCulture);
            }
        }
        
        public static string ControlModeFullClosePressure {
            get {
                return ResourceManager.GetString("ControlModeFullClosePressure", resourceCulture);
            }
        }
        
        public static string ControlModePosition {
            get {
                return ResourceManager.GetString("ControlModePosition", resourceCulture);
            }
        }
        
        public static string ControlModeSpeed {
            get {
                return ResourceManager.GetString("ControlModeSpeed", resourceCulture);
            }
        }
        
        public static string ControlModeThrust {
            get {
                return ResourceManager.GetString("ControlModeThrust", resourceCulture);
            }
        }
        
        public static string ControlModeTorque {
            get {
                return ResourceManager.GetString("ControlModeTorque", resourceCulture);
            }
        }
        
        public static string CopyConditionToDriveRecorder {
            get {
                return ResourceManager.GetString("CopyConditionToDriveRecorder", resourceCulture);
            }
        }
        
        public static string CreateProjectFile {
            get {
                return ResourceManager.GetString("CreateProjectFile", resourceCulture);
            }
        }
        
        public static string CustomNotchName {
            get {
                return ResourceManager.GetString("CustomNotchName", resourceCulture);
            }
        }
        
        public static string Customize {
            get {
                return ResourceManager.GetString("Customize", resourceCulture);
            }
        }
        
        public static string DataAverage {
            get {
                return ResourceManager.GetString("DataAverage", resourceCulture);
            }
        }
        
        public static string DirectionCcw {
            get {
                return ResourceManager.GetString("DirectionCcw", resourceCulture);
            }
        }
        
        public static string DirectionCw {
            get {
                return ResourceManager.GetString("DirectionCw", resourceCulture);
            }
        }
        
        public static string DisabledParameter {
            get {
                return ResourceManager.GetString("DisabledParameter", resourceCulture);
            }
        }
        
        public static string DisplacementControlFullClosed {
            get {
                return ResourceManager.GetString("DisplacementControlFullClosed", resourceCulture);
            }
        }
        
        public static string DisplacementControlSemiClosed {
            get {
                return ResourceManager.GetString("DisplacementControlSemiClosed", resourceCulture);
            }
        }
        
        public static string DisplayAndFilterDiffFactoryDefaultValue {
            get {
                return ResourceManager.GetString("DisplayAndFilterDiffFactoryDefaultValue", resourceCulture);
            }
        }
        
        public static string DisplayAndFilterDiffFactoryDefaultValueOfTypicalModel {
            get {
                return ResourceManager.GetString("DisplayAndFilterDiffFactoryDefaultValueOfTypicalModel", resourceCulture);
            }
        }
        
        public static string DisplayAndFilterDiffOtherColumnParameter {
            get {
                return ResourceManager.GetString("DisplayAndFilterDiffOtherColumnParameter", resourceCulture);
            }
        }
        
        public static string DisplayDiffFactoryDefaultValue {
            get {
                return ResourceManager.GetString("DisplayDiffFactoryDefaultValue", resourceCulture);
            }
        }
        
        public static string DisplayDiffFactoryDefaultValueOfTypicalModel {
            get {
                return ResourceManager.GetString("DisplayDiffFactoryDefaultValueOfTypicalModel", resourceCulture);
            }
        }
        
        public static string DisplayDiffOtherColumnParameter {
            get {
                return ResourceManager.GetString("DisplayDiffOtherColumnParameter", resourceCulture);
            }
        }
        
        public static string Dot {
            get {
                return ResourceManager.GetString("Dot", resourceCulture);
            }
        }
        
        public static string EditDisplayRange {
            get {
                return ResourceManager.GetString("EditDisplayRange", resourceCulture);
            }
        }
        
        public static string EepromWriting {
            get {
                return ResourceManager.GetString("EepromWriting", resourceCulture);
            }
        }
        
        public static string EncoderPositionDeviation {
            get {
                return ResourceManager.GetString("EncoderPositionDeviation", resourceCulture);
            }
        }
        
        public static string EndingFrequency {
            get {
                return ResourceManager.GetString("EndingFrequency", resourceCulture);
            }
        }
        
        public static string ExternalScaleSpeed {
            get {
                return ResourceManager.GetString("ExternalScaleSpeed", resourceCulture);
            }
        }
        
        public static string FftControllMode {
            get {
                return ResourceManager.GetString("FftControllMode", resourceCulture);
            }
        }
        
        public static string FftFileSave {
            get {
                return ResourceManager.GetString("FftFileSave", resourceCulture);
            }
        }
        
        public static string FftModeManual {
            get {
                return ResourceManager.GetString("FftModeManual", resourceCulture);
            }
        }
        
        public static string FftModeNotchFilter {
            get {
                return ResourceManager.GetString("FftModeNotchFilter", resourceCulture);
            }
        }
        
        public static string FftModePositionLoop {
            get {
                return ResourceManager.GetString("FftModePositionLoop", resourceCulture);
            }
        }
        
        public static string FftModeSpeedCloseLoop {
            get {
                return ResourceManager.GetString("FftModeSpeedCloseLoop", resourceCulture);
            }
        }
        
        public static string FftModeTorqueSpeedAutomatic {
            get {
                return ResourceManager.GetString("FftModeTorqueSpeedAutomatic", resourceCulture);
            }
        }
        
        public static string FftModeTorqueSpeedNormal {
            get {
                return ResourceManager.GetString("FftModeTorqueSpeedNormal", resourceCulture);
            }
        }
        
        public static string FftModeTorqueSpeedPosClosedLoop {
            get {
                return ResourceManager.GetString("FftModeTorqueSpeedPosClosedLoop", resourceCulture);
            }
        }
        
        public static string FftModeTorqueSpeedVertical {
            get {
                return ResourceManager.GetString("FftModeTorqueSpeedVertical", resourceCulture);
            }
        }
        
        public static string Figure {
            get {
                return ResourceManager.GetString("Figure", resourceCulture);
            }
        }
        
        public static string FileFilter_mon7 {
            get {
                return ResourceManager.GetString("FileFilter_mon7", resourceCulture);
            }
        }
        
        public static string FileFilter_mon7_csv {
            get {
                return ResourceManager.GetString("FileFilter_mon7_csv", resourceCulture);
            }
        }
        
        public static string FileFilter_omt7 {
            get {
                return ResourceManager.GetString("FileFilter_omt7", resourceCulture);
            }
        }
        
        public static string FitGain {
            get {
                return ResourceManager.GetString("FitGain", resourceCulture);
            }
        }
        
        public static string ForManufacturerUse {
            get {
                return ResourceManager.GetString("ForManufacturerUse", resourceCulture);
            }
        }
        
        public static string FrictionCompensating {
            get {
                return ResourceManager.GetString("FrictionCompensating", resourceCulture);
            }
        }
        
        public static string FullCloseDeviation {
            get {
                return ResourceManager.GetString("FullCloseDeviation", resourceCulture);
            }
        }
        
        public static string GoTo0 {
            get {
                return ResourceManager.GetString("GoTo0", resourceCulture);
            }
        }
        
        public static string Graph {
            get {
                return ResourceManager.GetString("Graph", resourceCulture);
            }
        }
        
        public static string GraphAdd {
            get {
                return ResourceManager.GetString("GraphAdd", resourceCulture);
            }
        }
        
        public static string HighResponsiveness {
            get {
                return ResourceManager.GetString("HighResponsiveness", resourceCulture);
            }
        }
        
        public static string IncreaseSpeedTimeForLimit {
            get {
                return ResourceManager.GetString("IncreaseSpeedTimeForLimit", resourceCulture);
            }
        }
        
        public static string InputSignal {
            get {
                return ResourceManager.GetString("InputSignal", resourceCulture);
            }
        }
        
        public static string InputSignal1Amplitude {
            get {
                return ResourceManager.GetString("InputSignal1Amplitude", resourceCulture);
            }
        }
        
        public static string InputSignal1Offset {
            get {
                return ResourceManager.GetString("InputSignal1Offset", resourceCulture);
            }
        }
        
        public static string InputSignal2Amplitude {
            get {
                return ResourceManager.GetString("InputSignal2Amplitude", resourceCulture);
            }
        }
        
        public static string InputSignalAmplitude {
            get {
                return ResourceManager.GetString("InputSignalAmplitude", resourceCulture);
            }
        }
        
        public static string InputSignalOffset {
            get {
                return ResourceManager.GetString("InputSignalOffset", resourceCulture);
            }
        }
        
        public static string InstructedSpeedMax {
            get {
                return ResourceManager.GetString("InstructedSpeedMax", resourceCulture);
            }
        }
        
        public static string InstructedSpeedMin {
            get {
                return ResourceManager.GetString("InstructedSpeedMin", resourceCulture);
            }
        }
        
        public static string LessThan {
            get {
                return ResourceManager.GetString("LessThan", resourceCulture);
            }
        }
        
        public static string LinearMotorInitialAdjustment {
            get {
                return ResourceManager.GetString("LinearMotorInitialAdjustment", resourceCulture);
            }
        }
        
        public static string LoadCharacteristicsMeasurement {
            get {
                return ResourceManager.GetString("LoadCharacteristicsMeasurement", resourceCulture);
            }
        }
        
        public static string LoadCharacteristicsUpdate {
            get {
                return ResourceManager.GetString("LoadCharacteristicsUpdate", resourceCulture);
            }
        }
        
        public static string LoadFluctuationSupport {
            get {
                return ResourceManager.GetString("LoadFluctuationSupport", resourceCulture);
            }
        }
        
        public static string LoginUserStr {
            get {
                return ResourceManager.GetString("LoginUserStr", resourceCulture);
            }
        }
        
        public static string MeasureItem {
            get {
                return ResourceManager.GetString("MeasureItem", resourceCulture);
            }
        }
        
        public static string MeasureItemEdit {
            get {
                return ResourceManager.GetString("MeasureItemEdit", resourceCulture);
            }
        }
        
        public static string MeasurementCondition {
            get {
                return ResourceManager.GetString("MeasurementCondition", resourceCulture);
            }
        }
        
        public static string MeasurementHistory {
            get {
                return ResourceManager.GetString("MeasurementHistory", resourceCulture);
            }
        }
        
        public static string MeasurementMode {
            get {
                return ResourceManager.GetString("MeasurementMode", resourceCulture);
            }
        }
        
        public static string ModelNameUnknown {
            get {
                return ResourceManager.GetString("ModelNameUnknown", resourceCulture);
            }
        }
        
        public static string MonitorSignalLabelName {
            get {
                return ResourceManager.GetString("MonitorSignalLabelName", resourceCulture);
            }
        }
        
        public static string MonitorSignalLabelSymbol {
            get {
                return ResourceManager.GetString("MonitorSignalLabelSymbol", resourceCulture);
            }
        }
        
        public static string MonitorSignalUnselectedLabel {
            get {
                return ResourceManager.GetString("MonitorSignalUnselectedLabel", resourceCulture);
            }
        }
        
        public static string MoreThan {
            get {
                return ResourceManager.GetString("MoreThan", resourceCulture);
            }
        }
        
        public static string MotorSpeed {
            get {
                return ResourceManager.GetString("MotorSpeed", resourceCulture);
            }
        }
        
        public static string MotorSpeedMax {
            get {
                return ResourceManager.GetString("MotorSpeedMax", resourceCulture);
            }
        }
        
        public static string MotorSpeedMin {
            get {
                return ResourceManager.GetString("MotorSpeedMin", resourceCulture);
            }
        }
        
        public static string MoveRangeLowerLimit {
            get {
                return ResourceManager.GetString("MoveRangeLowerLimit", resourceCulture);
            }
        }
        
        public static string MoveRangeUpperLimit {
            get {
                return ResourceManager.GetString("MoveRangeUpperLimit", resourceCulture);
            }
        }
        
        public static string MsgA7TuningAlret {
            get {
                return ResourceManager.GetString("MsgA7TuningAlret", resourceCulture);
            }
        }
        
        public static string MsgA7TuningFauledGetFftData {
            get {
                return ResourceManager.GetString("MsgA7TuningFauledGetFftData", resourceCulture);
            }
        }
        
        public static string MsgA7TuningFauledGetWaveGraphicData {
            get {
                return ResourceManager.GetString("MsgA7TuningFauledGetWaveGraphicData", resourceCulture);
            }
        }
        
        public static string MsgA7TuningNotCloseDialog {
            get {
                return ResourceManager.GetString("MsgA7TuningNotCloseDialog", resourceCulture);
            }
        }
        
        public static string MsgA7TuningWarinigMsgElectronicGearRatio {
            get {
                return ResourceManager.GetString("MsgA7TuningWarinigMsgElectronicGearRatio", resourceCulture);
            }
        }
        
        public static string MsgAITuningAnalogSensorWarning {
            get {
                return ResourceManager.GetString("MsgAITuningAnalogSensorWarning", resourceCulture);
            }
        }
        
        public static string MsgAddErrorAnalogMaxForAxis {
            get {
                return ResourceManager.GetString("MsgAddErrorAnalogMaxForAxis", resourceCulture);
            }
        }
        
        public static string MsgAddErrorAnalogMaxForItem {
            get {
                return ResourceManager.GetString("MsgAddErrorAnalogMaxForItem", resourceCulture);
            }
        }
        
        public static string MsgAlarmClearSuccess {
            get {
                return ResourceManager.GetString("MsgAlarmClearSuccess", resourceCulture);
            }
        }
        
        public static string MsgDiscardChanges {
            get {
                return ResourceManager.GetString("MsgDiscardChanges", resourceCulture);
            }
        }
        
        public static string MsgErrOtherAmpCount {
            get {
                return ResourceManager.GetString("MsgErrOtherAmpCount", resourceCulture);
            }
        }
        
        public static string MsgErrOverMaxVisibleDeviceNum {
            get {
                return ResourceManager.GetString("MsgErrOverMaxVisibleDeviceNum", resourceCulture);
            }
        }
        
        public static string MsgErrOverTimeStampRange {
            get {
                return ResourceManager.GetString("MsgErrOverTimeStampRange", resourceCulture);
            }
        }
        
        public static string MsgErrorWiterRamAndEepromPartPlural {
            get {
                return ResourceManager.GetString("MsgErrorWiterRamAndEepromPartPlural", resourceCulture);
            }
        }
        
        public static string MsgErrorWiterRamPart {
            get {
                return ResourceManager.GetString("MsgErrorWiterRamPart", resourceCulture);
            }
        }
        
        public static string MsgErrorWiterRamPartPlural {
            get {
                return ResourceManager.GetString("MsgErrorWiterRamPartPlural", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteAllowNetworkAccess {
            get {
                return ResourceManager.GetString("MsgErrorWriteAllowNetworkAccess", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteByOffline {
            get {
                return ResourceManager.GetString("MsgErrorWriteByOffline", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEEPROM {
            get {
                return ResourceManager.GetString("MsgErrorWriteEEPROM", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEepromAll {
            get {
                return ResourceManager.GetString("MsgErrorWriteEepromAll", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEepromAllPlural {
            get {
                return ResourceManager.GetString("MsgErrorWriteEepromAllPlural", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEepromOnly {
            get {
                return ResourceManager.GetString("MsgErrorWriteEepromOnly", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEepromOnlyPlural {
            get {
                return ResourceManager.GetString("MsgErrorWriteEepromOnlyPlural", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteEepromSingle {
            get {
                return ResourceManager.GetString("MsgErrorWriteEepromSingle", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteParameter {
            get {
                return ResourceManager.GetString("MsgErrorWriteParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorWritePartDevice {
            get {
                return ResourceManager.GetString("MsgErrorWritePartDevice", resourceCulture);
            }
        }
        
        public static string MsgErrorWriteRam {
            get {
                return ResourceManager.GetString("MsgErrorWriteRam", resourceCulture);
            }
        }
        
        public static string MsgErrorWrongFileFormat {
            get {
                return ResourceManager.GetString("MsgErrorWrongFileFormat", resourceCulture);
            }
        }
        
        public static string MsgExceedsDevice {
            get {
                return ResourceManager.GetString("MsgExceedsDevice", resourceCulture);
            }
        }
        
        public static string MsgExecutingSoftResetCommand {
            get {
                return ResourceManager.GetString("MsgExecutingSoftResetCommand", resourceCulture);
            }
        }
        
        public static string MsgFailedClearAlarm {
            get {
                return ResourceManager.GetString("MsgFailedClearAlarm", resourceCulture);
            }
        }
        
        public static string MsgForceCanceledBatteryRefresh {
            get {
                return ResourceManager.GetString("MsgForceCanceledBatteryRefresh", resourceCulture);
            }
        }
        
        public static string MsgFreedomControl {
            get {
                return ResourceManager.GetString("MsgFreedomControl", resourceCulture);
            }
        }
        
        public static string MsgInfoPressConfigButtonAfterEeprom {
            get {
                return ResourceManager.GetString("MsgInfoPressConfigButtonAfterEeprom", resourceCulture);
            }
        }
        
        public static string MsgInfoPressResetButtonAfterEeprom {
            get {
                return ResourceManager.GetString("MsgInfoPressResetButtonAfterEeprom", resourceCulture);
            }
        }
        
        public static string MsgInputRegName {
            get {
                return ResourceManager.GetString("MsgInputRegName", resourceCulture);
            }
        }
        
        public static string MsgInvalid {
            get {
                return ResourceManager.GetString("MsgInvalid", resourceCulture);
            }
        }
        
        public static string MsgInvalidRangeSpecification {
            get {
                return ResourceManager.GetString("MsgInvalidRangeSpecification", resourceCulture);
            }
        }
        
        public static string MsgIsNotValidSeriesDb {
            get {
                return ResourceManager.GetString("MsgIsNotValidSeriesDb", resourceCulture);
            }
        }
        
        public static string MsgMonitorCycleOver {
            get {
                return ResourceManager.GetString("MsgMonitorCycleOver", resourceCulture);
            }
        }
        
        public static string MsgMotorAutoSetupStartConfirm {
            get {
                return ResourceManager.GetString("MsgMotorAutoSetupStartConfirm", resourceCulture);
            }
        }
        
        public static string MsgMotorTypeNotSelected {
            get {
                return ResourceManager.GetString("MsgMotorTypeNotSelected", resourceCulture);
            }
        }
        
        public static string MsgMoveRequestPlcCommand {
            get {
                return ResourceManager.GetString("MsgMoveRequestPlcCommand", resourceCulture);
            }
        }
        
        public static string MsgMsgExceedsDigitalData {
            get {
                return ResourceManager.GetString("MsgMsgExceedsDigitalData", resourceCulture);
            }
        }
        
        public static string MsgNeedConfigCommandAndServoOff {
            get {
                return ResourceManager.GetString("MsgNeedConfigCommandAndServoOff", resourceCulture);
            }
        }
        
        public static string MsgNeedConfigCommandAndServoOffPlural {
            get {
                return ResourceManager.GetString("MsgNeedConfigCommandAndServoOffPlural", resourceCulture);
            }
        }
        
        public static string MsgNeedConfigCommandPlural {
            get {
                return ResourceManager.GetString("MsgNeedConfigCommandPlural", resourceCulture);
            }
        }
        
        public static string MsgNeedReboot {
            get {
                return ResourceManager.GetString("MsgNeedReboot", resourceCulture);
            }
        }
        
        public static string MsgNeedReintroductionPowerSupply {
            get {
                return ResourceManager.GetString("MsgNeedReintroductionPowerSupply", resourceCulture);
            }
        }
        
        public static string MsgNeedReintroductionPowerSupplyPlural {
            get {
                return ResourceManager.GetString("MsgNeedReintroductionPowerSupplyPlural", resourceCulture);
            }
        }
        
        public static string MsgNeedWriteEepromPlural {
            get {
                return ResourceManager.GetString("MsgNeedWriteEepromPlural", resourceCulture);
            }
        }
        
        public static string MsgOmtResetParam {
            get {
                return ResourceManager.GetString("MsgOmtResetParam", resourceCulture);
            }
        }
        
        public static string MsgParameterCopiedAndOutOfRange {
            get {
                return ResourceManager.GetString("MsgParameterCopiedAndOutOfRange", resourceCulture);
            }
        }
        
        public static string MsgParameterCopy {
            get {
                return ResourceManager.GetString("MsgParameterCopy", resourceCulture);
            }
        }
        
        public static string MsgParameterLoading {
            get {
                return ResourceManager.GetString("MsgParameterLoading", resourceCulture);
            }
        }
        
        public static string MsgParameterPresetNotIncludedInFile {
            get {
                return ResourceManager.GetString("MsgParameterPresetNotIncludedInFile", resourceCulture);
            }
        }
        
        public static string MsgParameterWriting {
            get {
                return ResourceManager.GetString("MsgParameterWriting", resourceCulture);
            }
        }
        
        public static string MsgPinError {
            get {
                return ResourceManager.GetString("MsgPinError", resourceCulture);
            }
        }
        
        public static string MsgPinErrorAllControlModes {
            get {
                return ResourceManager.GetString("MsgPinErrorAllControlModes", resourceCulture);
            }
        }
        
        public static string MsgPinErrorExists {
            get {
                return ResourceManager.GetString("MsgPinErrorExists", resourceCulture);
            }
        }
        
        public static string MsgPinErrorExistsOnly {
            get {
                return ResourceManager.GetString("MsgPinErrorExistsOnly", resourceCulture);
            }
        }
        
        public static string MsgPinSettingOnly {
            get {
                return ResourceManager.GetString("MsgPinSettingOnly", resourceCulture);
            }
        }
        
        public static string MsgPresetParameterCopy {
            get {
                return ResourceManager.GetString("MsgPresetParameterCopy", resourceCulture);
            }
        }
        
        public static string MsgProblemWithSettings {
            get {
                return ResourceManager.GetString("MsgProblemWithSettings", resourceCulture);
            }
        }
        
        public static string MsgProjectFileReadFailure {
            get {
                return ResourceManager.GetString("MsgProjectFileReadFailure", resourceCulture);
            }
        }
        
        public static string MsgProjectFileReading {
            get {
                return ResourceManager.GetString("MsgProjectFileReading", resourceCulture);
            }
        }
        
        public static string MsgPromptBeforeMultiTurn {
            get {
                return ResourceManager.GetString("MsgPromptBeforeMultiTurn", resourceCulture);
            }
        }
        
        public static string MsgPromptNeedManualReboot {
            get {
                return ResourceManager.GetString("MsgPromptNeedManualReboot", resourceCulture);
            }
        }
        
        public static string MsgReadingFileContents {
            get {
                return ResourceManager.GetString("MsgReadingFileContents", resourceCulture);
            }
        }
        
        public static string MsgRequestServoOff {
            get {
                return ResourceManager.GetString("MsgRequestServoOff", resourceCulture);
            }
        }
        
        public static string MsgRunningConfigCommand {
            get {
                return ResourceManager.GetString("MsgRunningConfigCommand", resourceCulture);
            }
        }
        
        public static string MsgSavingToFile {
            get {
                return ResourceManager.GetString("MsgSavingToFile", resourceCulture);
            }
        }
        
        public static string MsgServoOnChangeDevice {
            get {
                return ResourceManager.GetString("MsgServoOnChangeDevice", resourceCulture);
            }
        }
        
        public static string MsgServoOnForIsNetworkAmp {
            get {
                return ResourceManager.GetString("MsgServoOnForIsNetworkAmp", resourceCulture);
            }
        }
        
        public static string MsgShownResultNotAnalog {
            get {
                return ResourceManager.GetString("MsgShownResultNotAnalog", resourceCulture);
            }
        }
        
        public static string MsgShownResultNotEtherCat {
            get {
                return ResourceManager.GetString("MsgShownResultNotEtherCat", resourceCulture);
            }
        }
        
        public static string MsgShownResultNotRtex {
            get {
                return ResourceManager.GetString("MsgShownResultNotRtex", resourceCulture);
            }
        }
        
        public static string MsgSlopeLeading {
            get {
                return ResourceManager.GetString("MsgSlopeLeading", resourceCulture);
            }
        }
        
        public static string MsgSlopeMatch {
            get {
                return ResourceManager.GetString("MsgSlopeMatch", resourceCulture);
            }
        }
        
        public static string MsgSlopeTrailing {
            get {
                return ResourceManager.GetString("MsgSlopeTrailing", resourceCulture);
            }
        }
        
        public static string MsgSlopeUnmatch {
            get {
                return ResourceManager.GetString("MsgSlopeUnmatch", resourceCulture);
            }
        }
        
        public static string MsgStopA7TuningForConnectError {
            get {
                return ResourceManager.GetString("MsgStopA7TuningForConnectError", resourceCulture);
            }
        }
        
        public static string MsgStopRequestPlcCommand {
            get {
                return ResourceManager.GetString("MsgStopRequestPlcCommand", resourceCulture);
            }
        }
        
        public static string MsgStopTuningForUserCancel {
            get {
                return ResourceManager.GetString("MsgStopTuningForUserCancel", resourceCulture);
            }
        }
        
        public static string MsgThereIsAnErrorInTheSettings {
            get {
                return ResourceManager.GetString("MsgThereIsAnErrorInTheSettings", resourceCulture);
            }
        }
        
        public static string MsgTuningFinished {
            get {
                return ResourceManager.GetString("MsgTuningFinished", resourceCulture);
            }
        }
        
        public static string MsgUnificationRequest {
            get {
                return ResourceManager.GetString("MsgUnificationRequest", resourceCulture);
            }
        }
        
        public static string MsgUnimplemented {
            get {
                return ResourceManager.GetString("MsgUnimplemented", resourceCulture);
            }
        }
        
        public static string MsgUnsavedMonitorData {
            get {
                return ResourceManager.GetString("MsgUnsavedMonitorData", resourceCulture);
            }
        }
        
        public static string MsgViewPanelError {
            get {
                return ResourceManager.GetString("MsgViewPanelError", resourceCulture);
            }
        }
        
        public static string MsgViewPanelFailureOffline {
            get {
                return ResourceManager.GetString("MsgViewPanelFailureOffline", resourceCulture);
            }
        }
        
        public static string MsgViewPanelSuccess {
            get {
                return ResourceManager.GetString("MsgViewPanelSuccess", resourceCulture);
            }
        }
        
        public static string MsgWarningAITOperationCountChange {
            get {
                return ResourceManager.GetString("MsgWarningAITOperationCountChange", resourceCulture);
            }
        }
        
        public static string MsgWarningAITParamChange {
            get {
                return ResourceManager.GetString("MsgWarningAITParamChange", resourceCulture);
            }
        }
        
        public static string MsgWarningAITWork {
            get {
                return ResourceManager.GetString("MsgWarningAITWork", resourceCulture);
            }
        }
        
        public static string MsgWarningServoOnOffOperation {
            get {
                return ResourceManager.GetString("MsgWarningServoOnOffOperation", resourceCulture);
            }
        }
        
        public static string MsgWriteParameterConfirm {
            get {
                return ResourceManager.GetString("MsgWriteParameterConfirm", resourceCulture);
            }
        }
        
        public static string MsgWriteParameterConfirmForAutoParameterUpdatePage {
            get {
                return ResourceManager.GetString("MsgWriteParameterConfirmForAutoParameterUpdatePage", resourceCulture);
            }
        }
        
        public static string MsgWritingEeprom {
            get {
                return ResourceManager.GetString("MsgWritingEeprom", resourceCulture);
            }
        }
        
        public static string MultiSign {
            get {
                return ResourceManager.GetString("MultiSign", resourceCulture);
            }
        }
        
        public static string NoNameSet {
            get {
                return ResourceManager.GetString("NoNameSet", resourceCulture);
            }
        }
        
        public static string None {
            get {
                return ResourceManager.GetString("None", resourceCulture);
            }
        }
        
        public static string NotchNameFormat {
            get {
                return ResourceManager.GetString("NotchNameFormat", resourceCulture);
            }
        }
        
        public static string Offset {
            get {
                return ResourceManager.GetString("Offset", resourceCulture);
            }
        }
        
        public static string OutputSignal {
            get {
                return ResourceManager.GetString("OutputSignal", resourceCulture);
            }
        }
        
        public static string Pausing {
            get {
                return ResourceManager.GetString("Pausing", resourceCulture);
            }
        }
        
        public static string PositionCommandSpeed {
            get {
                return ResourceManager.GetString("PositionCommandSpeed", resourceCulture);
            }
        }
        
        public static string PositionControlFullClosed {
            get {
                return ResourceManager.GetString("PositionControlFullClosed", resourceCulture);
            }
        }
        
        public static string PositionControlSemiClosed {
            get {
                return ResourceManager.GetString("PositionControlSemiClosed", resourceCulture);
            }
        }
        
        public static string Positioning {
            get {
                return ResourceManager.GetString("Positioning", resourceCulture);
            }
        }
        
        public static string PostFilterDisturbanceTorque {
            get {
                return ResourceManager.GetString("PostFilterDisturbanceTorque", resourceCulture);
            }
        }
        
        public static string PreFilterDisturbanceTorque {
            get {
                return ResourceManager.GetString("PreFilterDisturbanceTorque", resourceCulture);
            }
        }
        
        public static string PreOperational {
            get {
                return ResourceManager.GetString("PreOperational", resourceCulture);
            }
        }
        
        public static string PresetCondition {
            get {
                return ResourceManager.GetString("PresetCondition", resourceCulture);
            }
        }
        
        public static string PresetParameterFavariteDatasTitle {
            get {
                return ResourceManager.GetString("PresetParameterFavariteDatasTitle", resourceCulture);
            }
        }
        
        public static string PressureCommandUnit {
            get {
                return ResourceManager.GetString("PressureCommandUnit", resourceCulture);
            }
        }
        
        public static string PressureControlFullClosed {
            get {
                return ResourceManager.GetString("PressureControlFullClosed", resourceCulture);
            }
        }
        
        public static string PressureControlSemiClosed {
            get {
                return ResourceManager.GetString("PressureControlSemiClosed", resourceCulture);
            }
        }
        
        public static string ProcessingMachine {
            get {
                return ResourceManager.GetString("ProcessingMachine", resourceCulture);
            }
        }
        
        public static string ProjectFileSaveAsName {
            get {
                return ResourceManager.GetString("ProjectFileSaveAsName", resourceCulture);
            }
        }
        
        public static string ReduceSpeedForLimit {
            get {
                return ResourceManager.GetString("ReduceSpeedForLimit", resourceCulture);
            }
        }
        
        public static string RegParam {
            get {
                return ResourceManager.GetString("RegParam", resourceCulture);
            }
        }
        
        public static string Sampling {
            get {
                return ResourceManager.GetString("Sampling", resourceCulture);
            }
        }
        
        public static string SamplingRange {
            get {
                return ResourceManager.GetString("SamplingRange", resourceCulture);
            }
        }
        
        public static string SamplingRate {
            get {
                return ResourceManager.GetString("SamplingRate", resourceCulture);
            }
        }
        
        public static string Searching {
            get {
                return ResourceManager.GetString("Searching", resourceCulture);
            }
        }
        
        public static string Tools {
            get {
                return ResourceManager.GetString("Tools", resourceCulture);
            }
        }
        
        public static string UIResources {
            get {
                return ResourceManager.GetString("UIResources", resourceCulture);
            }
        }
        
        public static string Undefined {
            get {
                return ResourceManager.GetString("Undefined", resourceCulture);
            }
        }
        
        public static string UnknownModel {
            get {
                return ResourceManager.GetString("UnknownModel", resourceCulture);
            }
        }
        
        public static string UnsupportedAmp {
            get {
                return ResourceManager.GetString("UnsupportedAmp", resourceCulture);
            }
        }
        
        public static string UserLogin {
            get {
                return ResourceManager.GetString("UserLogin", resourceCulture);
            }
        }
        
        public static string UserRegister {
            get {
                return ResourceManager.GetString("UserRegister", resourceCulture);
            }
        }
        
        public static string UserSetting {
            get {
                return ResourceManager.GetString("UserSetting", resourceCulture);
            }
        }
        
        public static string Valid {
            get {
                return ResourceManager.GetString("Valid", resourceCulture);
            }
        }
        
        public static string VerticalAxis {
            get {
                return ResourceManager.GetString("VerticalAxis", resourceCulture);
            }
        }
        
        public static string WhiteNoise {
            get {
                return ResourceManager.GetString("WhiteNoise", resourceCulture);
            }
        }
        
        public static string WriteModeEtherCat {
            get {
                return ResourceManager.GetString("WriteModeEtherCat", resourceCulture);
            }
        }
        
        public static string WriteModeSystemParameter {
            get {
                return ResourceManager.GetString("WriteModeSystemParameter", resourceCulture);
            }
        }
        
        public static string WriteModeUserParameter {
            get {
                return ResourceManager.GetString("WriteModeUserParameter", resourceCulture);
            }
        }
        
        public static string MsgSetGearRatioForHighSpeedComm {
            get {
                return ResourceManager.GetString("MsgSetGearRatioForHighSpeedComm", resourceCulture);
            }
        }
        
        public static string MsgSetElectronicGearRatioRange {
            get {
                return ResourceManager.GetString("MsgSetElectronicGearRatioRange", resourceCulture);
            }
        }
    }
}
