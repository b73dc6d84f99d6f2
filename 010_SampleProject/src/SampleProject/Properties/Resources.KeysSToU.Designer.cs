namespace SampleProject.Properties {
    public partial class Resources {

        public static string SelectSeriesToAddItem {
            get {
                return ResourceManager.GetString("SelectSeriesToAddItem", resourceCulture);
            }
        }

        public static string SelectSeriesToRegistItem {
            get {
                return ResourceManager.GetString("SelectSeriesToRegistItem", resourceCulture);
            }
        }

        public static string SelectTestSignal {
            get {
                return ResourceManager.GetString("SelectTestSignal", resourceCulture);
            }
        }

        public static string SelectTheClassToBeCopied {
            get {
                return ResourceManager.GetString("SelectTheClassToBeCopied", resourceCulture);
            }
        }

        public static string SelectTheDataToSave {
            get {
                return ResourceManager.GetString("SelectTheDataToSave", resourceCulture);
            }
        }

        public static string SelectTheDriverToBePastedTo {
            get {
                return ResourceManager.GetString("SelectTheDriverToBePastedTo", resourceCulture);
            }
        }

        public static string SelectTheIndexNumberToBeCopied {
            get {
                return ResourceManager.GetString("SelectTheIndexNumberToBeCopied", resourceCulture);
            }
        }

        public static string SelectTheTargetClass {
            get {
                return ResourceManager.GetString("SelectTheTargetClass", resourceCulture);
            }
        }

        public static string SelectTheTargetDriver {
            get {
                return ResourceManager.GetString("SelectTheTargetDriver", resourceCulture);
            }
        }

        public static string SelectToApplyAmp {
            get {
                return ResourceManager.GetString("SelectToApplyAmp", resourceCulture);
            }
        }

        public static string SelectWaveformData {
            get {
                return ResourceManager.GetString("SelectWaveformData", resourceCulture);
            }
        }

        public static string Send {
            get {
                return ResourceManager.GetString("Send", resourceCulture);
            }
        }

        public static string SendParameters {
            get {
                return ResourceManager.GetString("SendParameters", resourceCulture);
            }
        }

        public static string SendParameterWriteToEeprom {
            get {
                return ResourceManager.GetString("SendParameterWriteToEeprom", resourceCulture);
            }
        }

        public static string SensorOutputCalibration {
            get {
                return ResourceManager.GetString("SensorOutputCalibration", resourceCulture);
            }
        }

        public static string SensorSpecifications {
            get {
                return ResourceManager.GetString("SensorSpecifications", resourceCulture);
            }
        }

        public static string SentDriverData {
            get {
                return ResourceManager.GetString("SentDriverData", resourceCulture);
            }
        }

        public static string SequenceOperationAtAlarm {
            get {
                return ResourceManager.GetString("SequenceOperationAtAlarm", resourceCulture);
            }
        }

        public static string SerialNo {
            get {
                return ResourceManager.GetString("SerialNo", resourceCulture);
            }
        }

        public static string SerialNumber {
            get {
                return ResourceManager.GetString("SerialNumber", resourceCulture);
            }
        }

        public static string Series {
            get {
                return ResourceManager.GetString("Series", resourceCulture);
            }
        }

        public static string SeriesNameUnknown {
            get {
                return ResourceManager.GetString("SeriesNameUnknown", resourceCulture);
            }
        }

        public static string ServoData {
            get {
                return ResourceManager.GetString("ServoData", resourceCulture);
            }
        }

        public static string ServoOffWarning {
            get {
                return ResourceManager.GetString("ServoOffWarning", resourceCulture);
            }
        }

        public static string ServoOn {
            get {
                return ResourceManager.GetString("ServoOn", resourceCulture);
            }
        }

        public static string ServoOnAtZeroPosition {
            get {
                return ResourceManager.GetString("ServoOnAtZeroPosition", resourceCulture);
            }
        }

        public static string SetAccelerationRange {
            get {
                return ResourceManager.GetString("SetAccelerationRange", resourceCulture);
            }
        }

        public static string SetAccelerationTime {
            get {
                return ResourceManager.GetString("SetAccelerationTime", resourceCulture);
            }
        }

        public static string SetAdjustmentItem {
            get {
                return ResourceManager.GetString("SetAdjustmentItem", resourceCulture);
            }
        }

        public static string SetAdjustmentIZerotem {
            get {
                return ResourceManager.GetString("SetAdjustmentIZerotem", resourceCulture);
            }
        }

        public static string SetAutomatically {
            get {
                return ResourceManager.GetString("SetAutomatically", resourceCulture);
            }
        }

        public static string SetElectronicGearByFraction {
            get {
                return ResourceManager.GetString("SetElectronicGearByFraction", resourceCulture);
            }
        }

        public static string SetElectronicGearByPulse {
            get {
                return ResourceManager.GetString("SetElectronicGearByPulse", resourceCulture);
            }
        }

        public static string SetMaxSpeedGreaterThanZero {
            get {
                return ResourceManager.GetString("SetMaxSpeedGreaterThanZero", resourceCulture);
            }
        }

        public static string SetMaxSpeedWithLimit {
            get {
                return ResourceManager.GetString("SetMaxSpeedWithLimit", resourceCulture);
            }
        }

        public static string SetMovementRange {
            get {
                return ResourceManager.GetString("SetMovementRange", resourceCulture);
            }
        }

        public static string SetMovementRangeWithCondition {
            get {
                return ResourceManager.GetString("SetMovementRangeWithCondition", resourceCulture);
            }
        }

        public static string SetOverSpeedLevel {
            get {
                return ResourceManager.GetString("SetOverSpeedLevel", resourceCulture);
            }
        }

        public static string SetOverSpeedLevelGreaterThanZero {
            get {
                return ResourceManager.GetString("SetOverSpeedLevelGreaterThanZero", resourceCulture);
            }
        }

        public static string SetPositioningRange {
            get {
                return ResourceManager.GetString("SetPositioningRange", resourceCulture);
            }
        }

        public static string SetTargetAdjustmentTime {
            get {
                return ResourceManager.GetString("SetTargetAdjustmentTime", resourceCulture);
            }
        }

        public static string Setting {
            get {
                return ResourceManager.GetString("Setting", resourceCulture);
            }
        }

        public static string SettingC {
            get {
                return ResourceManager.GetString("SettingC", resourceCulture);
            }
        }

        public static string SettlingEndTime {
            get {
                return ResourceManager.GetString("SettlingEndTime", resourceCulture);
            }
        }

        public static string SettlingStartTime {
            get {
                return ResourceManager.GetString("SettlingStartTime", resourceCulture);
            }
        }

        public static string SettlingTime {
            get {
                return ResourceManager.GetString("SettlingTime", resourceCulture);
            }
        }

        public static string SettlingTimeMeasurementData {
            get {
                return ResourceManager.GetString("SettlingTimeMeasurementData", resourceCulture);
            }
        }

        public static string SettlingWidth {
            get {
                return ResourceManager.GetString("SettlingWidth", resourceCulture);
            }
        }

        public static string SetupWizard {
            get {
                return ResourceManager.GetString("SetupWizard", resourceCulture);
            }
        }

        public static string Signal {
            get {
                return ResourceManager.GetString("Signal", resourceCulture);
            }
        }

        public static string SimpleMonitor {
            get {
                return ResourceManager.GetString("SimpleMonitor", resourceCulture);
            }
        }

        public static string SimpleSettings {
            get {
                return ResourceManager.GetString("SimpleSettings", resourceCulture);
            }
        }

        public static string Single {
            get {
                return ResourceManager.GetString("Single", resourceCulture);
            }
        }

        public static string SingleTrigger {
            get {
                return ResourceManager.GetString("SingleTrigger", resourceCulture);
            }
        }

        public static string Slope {
            get {
                return ResourceManager.GetString("Slope", resourceCulture);
            }
        }

        public static string Smoothing {
            get {
                return ResourceManager.GetString("Smoothing", resourceCulture);
            }
        }

        public static string SmoothingFilter {
            get {
                return ResourceManager.GetString("SmoothingFilter", resourceCulture);
            }
        }

        public static string SmoothingFilterChangeRatio {
            get {
                return ResourceManager.GetString("SmoothingFilterChangeRatio", resourceCulture);
            }
        }

        public static string SpecifyOperatingRangeDuringMeasurement {
            get {
                return ResourceManager.GetString("SpecifyOperatingRangeDuringMeasurement", resourceCulture);
            }
        }

        public static string SpecifyTheParametersToBeCopied {
            get {
                return ResourceManager.GetString("SpecifyTheParametersToBeCopied", resourceCulture);
            }
        }

        public static string SpeedAtWhichTheEmergencyStopFunctionOperates {
            get {
                return ResourceManager.GetString("SpeedAtWhichTheEmergencyStopFunctionOperates", resourceCulture);
            }
        }

        public static string SpeedControlCommand {
            get {
                return ResourceManager.GetString("SpeedControlCommand", resourceCulture);
            }
        }

        public static string SpeedDeviation {
            get {
                return ResourceManager.GetString("SpeedDeviation", resourceCulture);
            }
        }

        public static string SpeedFfFilter {
            get {
                return ResourceManager.GetString("SpeedFfFilter", resourceCulture);
            }
        }

        public static string SpeedFfGain {
            get {
                return ResourceManager.GetString("SpeedFfGain", resourceCulture);
            }
        }

        public static string SpeedFluctuationSuppressionFilterFunction {
            get {
                return ResourceManager.GetString("SpeedFluctuationSuppressionFilterFunction", resourceCulture);
            }
        }

        public static string SpeedResponseFrequency {
            get {
                return ResourceManager.GetString("SpeedResponseFrequency", resourceCulture);
            }
        }

        public static string SpeedSetting {
            get {
                return ResourceManager.GetString("SpeedSetting", resourceCulture);
            }
        }

        public static string SpeedSettingAlarmWarning {
            get {
                return ResourceManager.GetString("SpeedSettingAlarmWarning", resourceCulture);
            }
        }

        public static string SpeedZeroCross {
            get {
                return ResourceManager.GetString("SpeedZeroCross", resourceCulture);
            }
        }

        public static string SpeedZeroCrossCount {
            get {
                return ResourceManager.GetString("SpeedZeroCrossCount", resourceCulture);
            }
        }

        public static string StabilityImprovementForVariableInertia {
            get {
                return ResourceManager.GetString("StabilityImprovementForVariableInertia", resourceCulture);
            }
        }

        public static string StabilityMargin {
            get {
                return ResourceManager.GetString("StabilityMargin", resourceCulture);
            }
        }

        public static string StabilityMarginBalance {
            get {
                return ResourceManager.GetString("StabilityMarginBalance", resourceCulture);
            }
        }

        public static string StabilityMarginManual {
            get {
                return ResourceManager.GetString("StabilityMarginManual", resourceCulture);
            }
        }

        public static string StabilityMarginResponse {
            get {
                return ResourceManager.GetString("StabilityMarginResponse", resourceCulture);
            }
        }

        public static string StabilityMarginStability {
            get {
                return ResourceManager.GetString("StabilityMarginStability", resourceCulture);
            }
        }

        public static string Standard {
            get {
                return ResourceManager.GetString("Standard", resourceCulture);
            }
        }

        public static string StandardDeviation {
            get {
                return ResourceManager.GetString("StandardDeviation", resourceCulture);
            }
        }

        public static string StandardResponse {
            get {
                return ResourceManager.GetString("StandardResponse", resourceCulture);
            }
        }

        public static string Start {
            get {
                return ResourceManager.GetString("Start", resourceCulture);
            }
        }

        public static string StartFrequency {
            get {
                return ResourceManager.GetString("StartFrequency", resourceCulture);
            }
        }

        public static string StartFrom {
            get {
                return ResourceManager.GetString("StartFrom", resourceCulture);
            }
        }

        public static string StartingFrequency {
            get {
                return ResourceManager.GetString("StartingFrequency", resourceCulture);
            }
        }

        public static string StartPosition {
            get {
                return ResourceManager.GetString("StartPosition", resourceCulture);
            }
        }

        public static string Startup {
            get {
                return ResourceManager.GetString("Startup", resourceCulture);
            }
        }

        public static string StartupModeSelection {
            get {
                return ResourceManager.GetString("StartupModeSelection", resourceCulture);
            }
        }

        public static string Status {
            get {
                return ResourceManager.GetString("Status", resourceCulture);
            }
        }

        public static string Step2AdvanceOperation {
            get {
                return ResourceManager.GetString("Step2AdvanceOperation", resourceCulture);
            }
        }

        public static string Step3LoadCharacteristicMeasurement {
            get {
                return ResourceManager.GetString("Step3LoadCharacteristicMeasurement", resourceCulture);
            }
        }

        public static string Step4InProgressMessage {
            get {
                return ResourceManager.GetString("Step4InProgressMessage", resourceCulture);
            }
        }

        public static string Step4StiffnessMeasurement {
            get {
                return ResourceManager.GetString("Step4StiffnessMeasurement", resourceCulture);
            }
        }

        public static string Step5CommandResponseMeasurement {
            get {
                return ResourceManager.GetString("Step5CommandResponseMeasurement", resourceCulture);
            }
        }

        public static string Step6HomingOperation {
            get {
                return ResourceManager.GetString("Step6HomingOperation", resourceCulture);
            }
        }

        public static string StepCount {
            get {
                return ResourceManager.GetString("StepCount", resourceCulture);
            }
        }

        public static string StepOperationSetting {
            get {
                return ResourceManager.GetString("StepOperationSetting", resourceCulture);
            }
        }

        public static string StiffnessSetup {
            get {
                return ResourceManager.GetString("StiffnessSetup", resourceCulture);
            }
        }

        public static string Stop {
            get {
                return ResourceManager.GetString("Stop", resourceCulture);
            }
        }

        public static string StopJogToUpdateGraph {
            get {
                return ResourceManager.GetString("StopJogToUpdateGraph", resourceCulture);
            }
        }

        public static string StopLabel {
            get {
                return ResourceManager.GetString("StopLabel", resourceCulture);
            }
        }

        public static string SupplementaryInformation {
            get {
                return ResourceManager.GetString("SupplementaryInformation", resourceCulture);
            }
        }

        public static string SwitchAssign {
            get {
                return ResourceManager.GetString("SwitchAssign", resourceCulture);
            }
        }

        public static string SwitchingGainListItem {
            get {
                return ResourceManager.GetString("SwitchingGainListItem", resourceCulture);
            }
        }

        public static string SwitchToHexInput {
            get {
                return ResourceManager.GetString("SwitchToHexInput", resourceCulture);
            }
        }

        public static string Synchronization {
            get {
                return ResourceManager.GetString("Synchronization", resourceCulture);
            }
        }

        public static string SynchronousFrictionCompensation {
            get {
                return ResourceManager.GetString("SynchronousFrictionCompensation", resourceCulture);
            }
        }

        public static string syurui {
            get {
                return ResourceManager.GetString("syurui", resourceCulture);
            }
        }

        public static string Takt {
            get {
                return ResourceManager.GetString("Takt", resourceCulture);
            }
        }

        public static string Target {
            get {
                return ResourceManager.GetString("Target", resourceCulture);
            }
        }

        public static string TargetData {
            get {
                return ResourceManager.GetString("TargetData", resourceCulture);
            }
        }

        public static string TargetDevice {
            get {
                return ResourceManager.GetString("TargetDevice", resourceCulture);
            }
        }

        public static string TargetParameter {
            get {
                return ResourceManager.GetString("TargetParameter", resourceCulture);
            }
        }

        public static string TargetSettingTimeAdjustment {
            get {
                return ResourceManager.GetString("TargetSettingTimeAdjustment", resourceCulture);
            }
        }

        public static string TargetSettlingTime {
            get {
                return ResourceManager.GetString("TargetSettlingTime", resourceCulture);
            }
        }

        public static string TargetSpeed {
            get {
                return ResourceManager.GetString("TargetSpeed", resourceCulture);
            }
        }

        public static string TemporaryParameterChangeDuringMeasurement {
            get {
                return ResourceManager.GetString("TemporaryParameterChangeDuringMeasurement", resourceCulture);
            }
        }

        public static string TestSignal {
            get {
                return ResourceManager.GetString("TestSignal", resourceCulture);
            }
        }

        public static string ThirdPartyNotice {
            get {
                return ResourceManager.GetString("ThirdPartyNotice", resourceCulture);
            }
        }

        public static string ThrustCompensationList {
            get {
                return ResourceManager.GetString("ThrustCompensationList", resourceCulture);
            }
        }

        public static string ThrustCompensationMode {
            get {
                return ResourceManager.GetString("ThrustCompensationMode", resourceCulture);
            }
        }

        public static string ThrustInstructionMax {
            get {
                return ResourceManager.GetString("ThrustInstructionMax", resourceCulture);
            }
        }

        public static string ThrustInstructionMin {
            get {
                return ResourceManager.GetString("ThrustInstructionMin", resourceCulture);
            }
        }

        public static string ThrustOscillationDetectionWarning {
            get {
                return ResourceManager.GetString("ThrustOscillationDetectionWarning", resourceCulture);
            }
        }

        public static string ThrustSaturationErrorAlarm {
            get {
                return ResourceManager.GetString("ThrustSaturationErrorAlarm", resourceCulture);
            }
        }

        public static string Time {
            get {
                return ResourceManager.GetString("Time", resourceCulture);
            }
        }

        public static string Time_ms {
            get {
                return ResourceManager.GetString("Time_ms", resourceCulture);
            }
        }

        public static string TimeDisplayFormat {
            get {
                return ResourceManager.GetString("TimeDisplayFormat", resourceCulture);
            }
        }

        public static string TimeRemaining {
            get {
                return ResourceManager.GetString("TimeRemaining", resourceCulture);
            }
        }

        public static string Times {
            get {
                return ResourceManager.GetString("Times", resourceCulture);
            }
        }

        public static string TimeWithinCalibrationWidth {
            get {
                return ResourceManager.GetString("TimeWithinCalibrationWidth", resourceCulture);
            }
        }

        public static string TimingChart {
            get {
                return ResourceManager.GetString("TimingChart", resourceCulture);
            }
        }

        public static string TitleA7PostAutoTuningTearDownDialog {
            get {
                return ResourceManager.GetString("TitleA7PostAutoTuningTearDownDialog", resourceCulture);
            }
        }

        public static string TitleAiTuningStartupDialog {
            get {
                return ResourceManager.GetString("TitleAiTuningStartupDialog", resourceCulture);
            }
        }

        public static string TitleAuthNgMessageBox {
            get {
                return ResourceManager.GetString("TitleAuthNgMessageBox", resourceCulture);
            }
        }

        public static string TitleAutoAdjustmentA7 {
            get {
                return ResourceManager.GetString("TitleAutoAdjustmentA7", resourceCulture);
            }
        }

        public static string TitleBatteryRefresh {
            get {
                return ResourceManager.GetString("TitleBatteryRefresh", resourceCulture);
            }
        }

        public static string TitleConfigDialog {
            get {
                return ResourceManager.GetString("TitleConfigDialog", resourceCulture);
            }
        }

        public static string TitleError {
            get {
                return ResourceManager.GetString("TitleError", resourceCulture);
            }
        }

        public static string TitleManageMeasurementData {
            get {
                return ResourceManager.GetString("TitleManageMeasurementData", resourceCulture);
            }
        }

        public static string TitleMotorTypeSelect {
            get {
                return ResourceManager.GetString("TitleMotorTypeSelect", resourceCulture);
            }
        }

        public static string TitleParameterCompareDialog {
            get {
                return ResourceManager.GetString("TitleParameterCompareDialog", resourceCulture);
            }
        }

        public static string TitleParameterCompareFftDialog {
            get {
                return ResourceManager.GetString("TitleParameterCompareFftDialog", resourceCulture);
            }
        }

        public static string TitleParameterCopyDialog {
            get {
                return ResourceManager.GetString("TitleParameterCopyDialog", resourceCulture);
            }
        }

        public static string TitleParameterInitDialog {
            get {
                return ResourceManager.GetString("TitleParameterInitDialog", resourceCulture);
            }
        }

        public static string TitleParameterReadDialog {
            get {
                return ResourceManager.GetString("TitleParameterReadDialog", resourceCulture);
            }
        }

        public static string TitleParameterWriteDialog {
            get {
                return ResourceManager.GetString("TitleParameterWriteDialog", resourceCulture);
            }
        }

        public static string TitleProgrammerNumericKeypadDialog {
            get {
                return ResourceManager.GetString("TitleProgrammerNumericKeypadDialog", resourceCulture);
            }
        }

        public static string TitleSeriesDefineConfigDialog {
            get {
                return ResourceManager.GetString("TitleSeriesDefineConfigDialog", resourceCulture);
            }
        }

        public static string TitleSettingStabilizationTimeDialog {
            get {
                return ResourceManager.GetString("TitleSettingStabilizationTimeDialog", resourceCulture);
            }
        }

        public static string TitleSimulationWave {
            get {
                return ResourceManager.GetString("TitleSimulationWave", resourceCulture);
            }
        }

        public static string TitleSoftResetDialog {
            get {
                return ResourceManager.GetString("TitleSoftResetDialog", resourceCulture);
            }
        }

        public static string TitleTriggerTimeStampSettigDialog {
            get {
                return ResourceManager.GetString("TitleTriggerTimeStampSettigDialog", resourceCulture);
            }
        }

        public static string ToApplyAmpList {
            get {
                return ResourceManager.GetString("ToApplyAmpList", resourceCulture);
            }
        }

        public static string ToLimitSetting {
            get {
                return ResourceManager.GetString("ToLimitSetting", resourceCulture);
            }
        }

        public static string ToPerformTuningBasedOnThePositioningOperatio {
            get {
                return ResourceManager.GetString("ToPerformTuningBasedOnThePositioningOperatio", resourceCulture);
            }
        }

        public static string TorqueCommand {
            get {
                return ResourceManager.GetString("TorqueCommand", resourceCulture);
            }
        }

        public static string TorqueCommandAdditionalValue {
            get {
                return ResourceManager.GetString("TorqueCommandAdditionalValue", resourceCulture);
            }
        }

        public static string TorqueCommandAverage {
            get {
                return ResourceManager.GetString("TorqueCommandAverage", resourceCulture);
            }
        }

        public static string TorqueCommandEstimation {
            get {
                return ResourceManager.GetString("TorqueCommandEstimation", resourceCulture);
            }
        }

        public static string TorqueCommandEstimationSetting {
            get {
                return ResourceManager.GetString("TorqueCommandEstimationSetting", resourceCulture);
            }
        }

        public static string TorqueCommandEstimationStart {
            get {
                return ResourceManager.GetString("TorqueCommandEstimationStart", resourceCulture);
            }
        }

        public static string TorqueCommandMaximum {
            get {
                return ResourceManager.GetString("TorqueCommandMaximum", resourceCulture);
            }
        }

        public static string TorqueCommandMinimum {
            get {
                return ResourceManager.GetString("TorqueCommandMinimum", resourceCulture);
            }
        }

        public static string TorqueCommandPostFilterDisturbanceTorque {
            get {
                return ResourceManager.GetString("TorqueCommandPostFilterDisturbanceTorque", resourceCulture);
            }
        }

        public static string TorqueCompensationList {
            get {
                return ResourceManager.GetString("TorqueCompensationList", resourceCulture);
            }
        }

        public static string TorqueCompensationMode {
            get {
                return ResourceManager.GetString("TorqueCompensationMode", resourceCulture);
            }
        }

        public static string TorqueCompensationSettingSwitching {
            get {
                return ResourceManager.GetString("TorqueCompensationSettingSwitching", resourceCulture);
            }
        }

        public static string TorqueFfFilter {
            get {
                return ResourceManager.GetString("TorqueFfFilter", resourceCulture);
            }
        }

        public static string TorqueFfGain {
            get {
                return ResourceManager.GetString("TorqueFfGain", resourceCulture);
            }
        }

        public static string TorqueFilter {
            get {
                return ResourceManager.GetString("TorqueFilter", resourceCulture);
            }
        }

        public static string TorqueInstructionMax {
            get {
                return ResourceManager.GetString("TorqueInstructionMax", resourceCulture);
            }
        }

        public static string TorqueInstructionMin {
            get {
                return ResourceManager.GetString("TorqueInstructionMin", resourceCulture);
            }
        }

        public static string TorqueOscillationDetectionWarning {
            get {
                return ResourceManager.GetString("TorqueOscillationDetectionWarning", resourceCulture);
            }
        }

        public static string TorqueSaturationErrorAlarm {
            get {
                return ResourceManager.GetString("TorqueSaturationErrorAlarm", resourceCulture);
            }
        }

        public static string TotalCapacitorLife {
            get {
                return ResourceManager.GetString("TotalCapacitorLife", resourceCulture);
            }
        }

        public static string TotalFanLife {
            get {
                return ResourceManager.GetString("TotalFanLife", resourceCulture);
            }
        }

        public static string TotalPowerOnTime {
            get {
                return ResourceManager.GetString("TotalPowerOnTime", resourceCulture);
            }
        }

        public static string TotalPowerOnTimeHour {
            get {
                return ResourceManager.GetString("TotalPowerOnTimeHour", resourceCulture);
            }
        }

        public static string TotalPowerOnTimeSec {
            get {
                return ResourceManager.GetString("TotalPowerOnTimeSec", resourceCulture);
            }
        }

        public static string ToTrialRun {
            get {
                return ResourceManager.GetString("ToTrialRun", resourceCulture);
            }
        }

        public static string TrexCommandMonitor {
            get {
                return ResourceManager.GetString("TrexCommandMonitor", resourceCulture);
            }
        }

        public static string TrialCount {
            get {
                return ResourceManager.GetString("TrialCount", resourceCulture);
            }
        }

        public static string TrialNo {
            get {
                return ResourceManager.GetString("TrialNo", resourceCulture);
            }
        }

        public static string TrialRun {
            get {
                return ResourceManager.GetString("TrialRun", resourceCulture);
            }
        }

        public static string TrialRunButtonLabelForLimit {
            get {
                return ResourceManager.GetString("TrialRunButtonLabelForLimit", resourceCulture);
            }
        }

        public static string TrialRunPatternDialog {
            get {
                return ResourceManager.GetString("TrialRunPatternDialog", resourceCulture);
            }
        }

        public static string TrialRunZPhaseSearch {
            get {
                return ResourceManager.GetString("TrialRunZPhaseSearch", resourceCulture);
            }
        }

        public static string Trigger {
            get {
                return ResourceManager.GetString("Trigger", resourceCulture);
            }
        }

        public static string TriggerByAllAlarms {
            get {
                return ResourceManager.GetString("TriggerByAllAlarms", resourceCulture);
            }
        }

        public static string TriggerBySpecifiedAlarm {
            get {
                return ResourceManager.GetString("TriggerBySpecifiedAlarm", resourceCulture);
            }
        }

        public static string TriggerCondition {
            get {
                return ResourceManager.GetString("TriggerCondition", resourceCulture);
            }
        }

        public static string TriggeredSafetyDiagnosticError {
            get {
                return ResourceManager.GetString("TriggeredSafetyDiagnosticError", resourceCulture);
            }
        }

        public static string TriggerEvaluationAverage {
            get {
                return ResourceManager.GetString("TriggerEvaluationAverage", resourceCulture);
            }
        }

        public static string TriggerFilder {
            get {
                return ResourceManager.GetString("TriggerFilder", resourceCulture);
            }
        }

        public static string TriggerFive {
            get {
                return ResourceManager.GetString("TriggerFive", resourceCulture);
            }
        }

        public static string TriggerPosition {
            get {
                return ResourceManager.GetString("TriggerPosition", resourceCulture);
            }
        }

        public static string TriggerTime {
            get {
                return ResourceManager.GetString("TriggerTime", resourceCulture);
            }
        }

        public static string Troubleshooting {
            get {
                return ResourceManager.GetString("Troubleshooting", resourceCulture);
            }
        }

        public static string TroubleshootingT {
            get {
                return ResourceManager.GetString("TroubleshootingT", resourceCulture);
            }
        }

        public static string Tuning {
            get {
                return ResourceManager.GetString("Tuning", resourceCulture);
            }
        }

        public static string TuningAccelerationAndDecelerationTime {
            get {
                return ResourceManager.GetString("TuningAccelerationAndDecelerationTime", resourceCulture);
            }
        }

        public static string TuningAmountOfMovement {
            get {
                return ResourceManager.GetString("TuningAmountOfMovement", resourceCulture);
            }
        }

        public static string TuningBasedOnFrequencyCharacteristics {
            get {
                return ResourceManager.GetString("TuningBasedOnFrequencyCharacteristics", resourceCulture);
            }
        }

        public static string TuningBasedOnPastHistory {
            get {
                return ResourceManager.GetString("TuningBasedOnPastHistory", resourceCulture);
            }
        }

        public static string TuningBasedOnPositioningOperation {
            get {
                return ResourceManager.GetString("TuningBasedOnPositioningOperation", resourceCulture);
            }
        }

        public static string TuningConditions {
            get {
                return ResourceManager.GetString("TuningConditions", resourceCulture);
            }
        }

        public static string TuningFilter {
            get {
                return ResourceManager.GetString("TuningFilter", resourceCulture);
            }
        }

        public static string TuningFilterChangeRatio {
            get {
                return ResourceManager.GetString("TuningFilterChangeRatio", resourceCulture);
            }
        }

        public static string TuningFilterTimeConstant {
            get {
                return ResourceManager.GetString("TuningFilterTimeConstant", resourceCulture);
            }
        }

        public static string TuningMaxSpeed {
            get {
                return ResourceManager.GetString("TuningMaxSpeed", resourceCulture);
            }
        }

        public static string TuningMayReduceOvershootUndershoot {
            get {
                return ResourceManager.GetString("TuningMayReduceOvershootUndershoot", resourceCulture);
            }
        }

        public static string TuningNegativeDirectionTorqueCompensation {
            get {
                return ResourceManager.GetString("TuningNegativeDirectionTorqueCompensation", resourceCulture);
            }
        }

        public static string TuningOperatingRangeLowerLimit {
            get {
                return ResourceManager.GetString("TuningOperatingRangeLowerLimit", resourceCulture);
            }
        }

        public static string TuningOperatingRangeUpperLimit {
            get {
                return ResourceManager.GetString("TuningOperatingRangeUpperLimit", resourceCulture);
            }
        }

        public static string TuningPerformance {
            get {
                return ResourceManager.GetString("TuningPerformance", resourceCulture);
            }
        }

        public static string TuningPositiveDirectionTorqueCompensation {
            get {
                return ResourceManager.GetString("TuningPositiveDirectionTorqueCompensation", resourceCulture);
            }
        }

        public static string TuningRange {
            get {
                return ResourceManager.GetString("TuningRange", resourceCulture);
            }
        }

        public static string TuningResults {
            get {
                return ResourceManager.GetString("TuningResults", resourceCulture);
            }
        }

        public static string TuningSettings {
            get {
                return ResourceManager.GetString("TuningSettings", resourceCulture);
            }
        }

        public static string TuningStepWidth {
            get {
                return ResourceManager.GetString("TuningStepWidth", resourceCulture);
            }
        }

        public static string TuningTorqueCommandAdditionalValue {
            get {
                return ResourceManager.GetString("TuningTorqueCommandAdditionalValue", resourceCulture);
            }
        }

        public static string TuningTorqueLimit {
            get {
                return ResourceManager.GetString("TuningTorqueLimit", resourceCulture);
            }
        }

        public static string TuningVibrationAutomaticSuppression {
            get {
                return ResourceManager.GetString("TuningVibrationAutomaticSuppression", resourceCulture);
            }
        }

        public static string TuningViscousFrictionCompensatingGain {
            get {
                return ResourceManager.GetString("TuningViscousFrictionCompensatingGain", resourceCulture);
            }
        }

        public static string TuningWaitTime {
            get {
                return ResourceManager.GetString("TuningWaitTime", resourceCulture);
            }
        }

        public static string UnbalancedLoad {
            get {
                return ResourceManager.GetString("UnbalancedLoad", resourceCulture);
            }
        }

        public static string UnbalancedLoadCompensation {
            get {
                return ResourceManager.GetString("UnbalancedLoadCompensation", resourceCulture);
            }
        }
    }
}
