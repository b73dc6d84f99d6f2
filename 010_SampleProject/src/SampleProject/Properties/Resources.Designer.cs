namespace SampleProject.Properties {
    public partial class Resources {
        
        public static string MsgAlarmTriggerUse1Target {
            get {
                return ResourceManager.GetString("MsgAlarmTriggerUse1Target", resourceCulture);
            }
        }
        
        public static string MsgAllAlarmClearSuccess {
            get {
                return ResourceManager.GetString("MsgAllAlarmClearSuccess", resourceCulture);
            }
        }
        
        public static string MsgAllocation {
            get {
                return ResourceManager.GetString("MsgAllocation", resourceCulture);
            }
        }
        
        public static string MsgAmpNoDriveRecorderSupport {
            get {
                return ResourceManager.GetString("MsgAmpNoDriveRecorderSupport", resourceCulture);
            }
        }
        
        public static string MsgAmpNotFind {
            get {
                return ResourceManager.GetString("MsgAmpNotFind", resourceCulture);
            }
        }
        
        public static string MsgAmpRebootAfterEeprom {
            get {
                return ResourceManager.GetString("MsgAmpRebootAfterEeprom", resourceCulture);
            }
        }
        
        public static string MsgApplying {
            get {
                return ResourceManager.GetString("MsgApplying", resourceCulture);
            }
        }
        
        public static string MsgAuthNg {
            get {
                return ResourceManager.GetString("MsgAuthNg", resourceCulture);
            }
        }
        
        public static string MsgAutoAdjustmentFailure {
            get {
                return ResourceManager.GetString("MsgAutoAdjustmentFailure", resourceCulture);
            }
        }
        
        public static string MsgAutoTuningDescription {
            get {
                return ResourceManager.GetString("MsgAutoTuningDescription", resourceCulture);
            }
        }
        
        public static string MsgBatteryAlarmAndRefresh {
            get {
                return ResourceManager.GetString("MsgBatteryAlarmAndRefresh", resourceCulture);
            }
        }
        
        public static string MsgBlockNoNotSetJumpCondition {
            get {
                return ResourceManager.GetString("MsgBlockNoNotSetJumpCondition", resourceCulture);
            }
        }
        
        public static string MsgCancelDriveProhibit {
            get {
                return ResourceManager.GetString("MsgCancelDriveProhibit", resourceCulture);
            }
        }
        
        public static string MsgCannotAddDeviceMonitor {
            get {
                return ResourceManager.GetString("MsgCannotAddDeviceMonitor", resourceCulture);
            }
        }
        
        public static string MsgCannotChangeDeviceForceOutput {
            get {
                return ResourceManager.GetString("MsgCannotChangeDeviceForceOutput", resourceCulture);
            }
        }
        
        public static string MsgCannotChangeTabForceOutput {
            get {
                return ResourceManager.GetString("MsgCannotChangeTabForceOutput", resourceCulture);
            }
        }
        
        public static string MsgCannotFileMenuForceOutput {
            get {
                return ResourceManager.GetString("MsgCannotFileMenuForceOutput", resourceCulture);
            }
        }
        
        public static string MsgCannotMeasuring {
            get {
                return ResourceManager.GetString("MsgCannotMeasuring", resourceCulture);
            }
        }
        
        public static string MsgCannotOperationForDisplayingAlarmDialog {
            get {
                return ResourceManager.GetString("MsgCannotOperationForDisplayingAlarmDialog", resourceCulture);
            }
        }
        
        public static string MsgCannotRemoveDeviceA7Tuning {
            get {
                return ResourceManager.GetString("MsgCannotRemoveDeviceA7Tuning", resourceCulture);
            }
        }
        
        public static string MsgCannotRemoveDeviceForceOutput {
            get {
                return ResourceManager.GetString("MsgCannotRemoveDeviceForceOutput", resourceCulture);
            }
        }
        
        public static string MsgCannotRemoveMeasuring {
            get {
                return ResourceManager.GetString("MsgCannotRemoveMeasuring", resourceCulture);
            }
        }
        
        public static string MsgCannotRemoveServoOn {
            get {
                return ResourceManager.GetString("MsgCannotRemoveServoOn", resourceCulture);
            }
        }
        
        public static string MsgCannotRemoveWhileA7PostAutoTuning {
            get {
                return ResourceManager.GetString("MsgCannotRemoveWhileA7PostAutoTuning", resourceCulture);
            }
        }
        
        public static string MsgCannotSetAllAlarm {
            get {
                return ResourceManager.GetString("MsgCannotSetAllAlarm", resourceCulture);
            }
        }
        
        public static string MsgCannotVisibleParameterColumn {
            get {
                return ResourceManager.GetString("MsgCannotVisibleParameterColumn", resourceCulture);
            }
        }
        
        public static string MsgCautionUserRegister {
            get {
                return ResourceManager.GetString("MsgCautionUserRegister", resourceCulture);
            }
        }
        
        public static string MsgClearingAlarm {
            get {
                return ResourceManager.GetString("MsgClearingAlarm", resourceCulture);
            }
        }
        
        public static string MsgClearingEepromAlarmLog {
            get {
                return ResourceManager.GetString("MsgClearingEepromAlarmLog", resourceCulture);
            }
        }
        
        public static string MsgClearProhibitDriveSetting {
            get {
                return ResourceManager.GetString("MsgClearProhibitDriveSetting", resourceCulture);
            }
        }
        
        public static string MsgCloseConfirm {
            get {
                return ResourceManager.GetString("MsgCloseConfirm", resourceCulture);
            }
        }
        
        public static string MsgClosingWithAlarm {
            get {
                return ResourceManager.GetString("MsgClosingWithAlarm", resourceCulture);
            }
        }
        
        public static string MsgCofirmApplyCompatibleSettingForA6 {
            get {
                return ResourceManager.GetString("MsgCofirmApplyCompatibleSettingForA6", resourceCulture);
            }
        }
        
        public static string MsgCofirmApplyEstimatedSettingForA7 {
            get {
                return ResourceManager.GetString("MsgCofirmApplyEstimatedSettingForA7", resourceCulture);
            }
        }
        
        public static string MsgComErrorAmp {
            get {
                return ResourceManager.GetString("MsgComErrorAmp", resourceCulture);
            }
        }
        
        public static string MsgComfirmWriteEeprom {
            get {
                return ResourceManager.GetString("MsgComfirmWriteEeprom", resourceCulture);
            }
        }
        
        public static string MsgConfirmAlarmClear {
            get {
                return ResourceManager.GetString("MsgConfirmAlarmClear", resourceCulture);
            }
        }
        
        public static string MsgConfirmationNoSave {
            get {
                return ResourceManager.GetString("MsgConfirmationNoSave", resourceCulture);
            }
        }
        
        public static string MsgConfirmationRestart {
            get {
                return ResourceManager.GetString("MsgConfirmationRestart", resourceCulture);
            }
        }
        
        public static string MsgConfirmCancelBatteryRefresh {
            get {
                return ResourceManager.GetString("MsgConfirmCancelBatteryRefresh", resourceCulture);
            }
        }
        
        public static string MsgConfirmCopyToAnotherSeries {
            get {
                return ResourceManager.GetString("MsgConfirmCopyToAnotherSeries", resourceCulture);
            }
        }
        
        public static string MsgConfirmDeleteAllDriveRecorderHistory {
            get {
                return ResourceManager.GetString("MsgConfirmDeleteAllDriveRecorderHistory", resourceCulture);
            }
        }
        
        public static string MsgConfirmEnableParameterLoadFluctuationSuppression {
            get {
                return ResourceManager.GetString("MsgConfirmEnableParameterLoadFluctuationSuppression", resourceCulture);
            }
        }
        
        public static string MsgConfirmEndA7TuningAndWriteEeprom {
            get {
                return ResourceManager.GetString("MsgConfirmEndA7TuningAndWriteEeprom", resourceCulture);
            }
        }
        
        public static string MsgConfirmEndForceOutput {
            get {
                return ResourceManager.GetString("MsgConfirmEndForceOutput", resourceCulture);
            }
        }
        
        public static string MsgConfirmExistUnsentParameterForInit {
            get {
                return ResourceManager.GetString("MsgConfirmExistUnsentParameterForInit", resourceCulture);
            }
        }
        
        public static string MsgConfirmForceOutput {
            get {
                return ResourceManager.GetString("MsgConfirmForceOutput", resourceCulture);
            }
        }
        
        public static string MsgConfirmForceOutputStop {
            get {
                return ResourceManager.GetString("MsgConfirmForceOutputStop", resourceCulture);
            }
        }
        
        public static string MsgConfirmLoadParameterOnOutputFile {
            get {
                return ResourceManager.GetString("MsgConfirmLoadParameterOnOutputFile", resourceCulture);
            }
        }
        
        public static string MsgConfirmNoLimitMovingRange {
            get {
                return ResourceManager.GetString("MsgConfirmNoLimitMovingRange", resourceCulture);
            }
        }
        
        public static string MsgConfirmOverWriteWavePreset {
            get {
                return ResourceManager.GetString("MsgConfirmOverWriteWavePreset", resourceCulture);
            }
        }
        
        public static string MsgConfirmReadParameters {
            get {
                return ResourceManager.GetString("MsgConfirmReadParameters", resourceCulture);
            }
        }
        
        public static string MsgConfirmRecoveryStart {
            get {
                return ResourceManager.GetString("MsgConfirmRecoveryStart", resourceCulture);
            }
        }
        
        public static string MsgConfirmRunReset {
            get {
                return ResourceManager.GetString("MsgConfirmRunReset", resourceCulture);
            }
        }
        
        public static string MsgConfirmSafety {
            get {
                return ResourceManager.GetString("MsgConfirmSafety", resourceCulture);
            }
        }
        
        public static string MsgConfirmSaveRtexLog {
            get {
                return ResourceManager.GetString("MsgConfirmSaveRtexLog", resourceCulture);
            }
        }
        
        public static string MsgConfirmSendParameters {
            get {
                return ResourceManager.GetString("MsgConfirmSendParameters", resourceCulture);
            }
        }
        
        public static string MsgConfirmSoftReset {
            get {
                return ResourceManager.GetString("MsgConfirmSoftReset", resourceCulture);
            }
        }
        
        public static string MsgConfirmUnMatchSeries {
            get {
                return ResourceManager.GetString("MsgConfirmUnMatchSeries", resourceCulture);
            }
        }
        
        public static string MsgConfirmWriteEprom {
            get {
                return ResourceManager.GetString("MsgConfirmWriteEprom", resourceCulture);
            }
        }
        
        public static string MsgConnectAmpError {
            get {
                return ResourceManager.GetString("MsgConnectAmpError", resourceCulture);
            }
        }
        
        public static string MsgConnectingDevice {
            get {
                return ResourceManager.GetString("MsgConnectingDevice", resourceCulture);
            }
        }
        
        public static string MsgConnectProductTypeError {
            get {
                return ResourceManager.GetString("MsgConnectProductTypeError", resourceCulture);
            }
        }
        
        public static string MsgContactMethod {
            get {
                return ResourceManager.GetString("MsgContactMethod", resourceCulture);
            }
        }
        
        public static string MsgContactUserForClearingAlarm {
            get {
                return ResourceManager.GetString("MsgContactUserForClearingAlarm", resourceCulture);
            }
        }
        
        public static string MsgControlCircuitMalfunction {
            get {
                return ResourceManager.GetString("MsgControlCircuitMalfunction", resourceCulture);
            }
        }
        
        public static string MsgDecelmodeNotSet {
            get {
                return ResourceManager.GetString("MsgDecelmodeNotSet", resourceCulture);
            }
        }
        
        public static string MsgDeletingPreset {
            get {
                return ResourceManager.GetString("MsgDeletingPreset", resourceCulture);
            }
        }
        
        public static string MsgDifferentModeUnificationRequest {
            get {
                return ResourceManager.GetString("MsgDifferentModeUnificationRequest", resourceCulture);
            }
        }
        
        public static string MsgDisableLoadFluctuationSuppression {
            get {
                return ResourceManager.GetString("MsgDisableLoadFluctuationSuppression", resourceCulture);
            }
        }
        
        public static string MsgDisconnectedServoOff {
            get {
                return ResourceManager.GetString("MsgDisconnectedServoOff", resourceCulture);
            }
        }
        
        public static string MsgDisconnectedServoOff2 {
            get {
                return ResourceManager.GetString("MsgDisconnectedServoOff2", resourceCulture);
            }
        }
        
        public static string MsgDriveRecorderDisableInvalidatesSettings {
            get {
                return ResourceManager.GetString("MsgDriveRecorderDisableInvalidatesSettings", resourceCulture);
            }
        }
        
        public static string MsgDrivingProhibitedOperation {
            get {
                return ResourceManager.GetString("MsgDrivingProhibitedOperation", resourceCulture);
            }
        }
        
        public static string MsgErrAddGraphData {
            get {
                return ResourceManager.GetString("MsgErrAddGraphData", resourceCulture);
            }
        }
        
        public static string MsgErrAlarmSetting {
            get {
                return ResourceManager.GetString("MsgErrAlarmSetting", resourceCulture);
            }
        }
        
        public static string MsgErrAmpA6InfoLoad {
            get {
                return ResourceManager.GetString("MsgErrAmpA6InfoLoad", resourceCulture);
            }
        }
        
        public static string MsgErrAmpA7InfoLoad {
            get {
                return ResourceManager.GetString("MsgErrAmpA7InfoLoad", resourceCulture);
            }
        }
        
        public static string MsgErrCreateSimulationWave {
            get {
                return ResourceManager.GetString("MsgErrCreateSimulationWave", resourceCulture);
            }
        }
        
        public static string MsgErrDisableModeChangeOnMeasuring {
            get {
                return ResourceManager.GetString("MsgErrDisableModeChangeOnMeasuring", resourceCulture);
            }
        }
        
        public static string MsgErrDisableModeChangeOnServoOn {
            get {
                return ResourceManager.GetString("MsgErrDisableModeChangeOnServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrDisableModeChangeWhileA7PostAutoTuning {
            get {
                return ResourceManager.GetString("MsgErrDisableModeChangeWhileA7PostAutoTuning", resourceCulture);
            }
        }
        
        public static string MsgErrExecForceOutputMode {
            get {
                return ResourceManager.GetString("MsgErrExecForceOutputMode", resourceCulture);
            }
        }
        
        public static string MsgErrFftCondition {
            get {
                return ResourceManager.GetString("MsgErrFftCondition", resourceCulture);
            }
        }
        
        public static string MsgErrFftConnectionFaild {
            get {
                return ResourceManager.GetString("MsgErrFftConnectionFaild", resourceCulture);
            }
        }
        
        public static string MsgErrFftMoveRange {
            get {
                return ResourceManager.GetString("MsgErrFftMoveRange", resourceCulture);
            }
        }
        
        public static string MsgErrFileDragAndDrop {
            get {
                return ResourceManager.GetString("MsgErrFileDragAndDrop", resourceCulture);
            }
        }
        
        public static string MsgErrForceOutputForOffline {
            get {
                return ResourceManager.GetString("MsgErrForceOutputForOffline", resourceCulture);
            }
        }
        
        public static string MsgErrForceOutputForServoOn {
            get {
                return ResourceManager.GetString("MsgErrForceOutputForServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrForceOutputStopForOffline {
            get {
                return ResourceManager.GetString("MsgErrForceOutputStopForOffline", resourceCulture);
            }
        }
        
        public static string MsgErrIoSetting {
            get {
                return ResourceManager.GetString("MsgErrIoSetting", resourceCulture);
            }
        }
        
        public static string MsgErrMustTuningParameter {
            get {
                return ResourceManager.GetString("MsgErrMustTuningParameter", resourceCulture);
            }
        }
        
        public static string MsgErrNotSelectedApplyAmp {
            get {
                return ResourceManager.GetString("MsgErrNotSelectedApplyAmp", resourceCulture);
            }
        }
        
        public static string MsgErrNotSelectedConditionApplyAmp {
            get {
                return ResourceManager.GetString("MsgErrNotSelectedConditionApplyAmp", resourceCulture);
            }
        }
        
        public static string MsgErrNotSelectedWriteTargetParameter {
            get {
                return ResourceManager.GetString("MsgErrNotSelectedWriteTargetParameter", resourceCulture);
            }
        }
        
        public static string MsgErrNotSupportExtensionFille {
            get {
                return ResourceManager.GetString("MsgErrNotSupportExtensionFille", resourceCulture);
            }
        }
        
        public static string MsgErrNotTimeStamp {
            get {
                return ResourceManager.GetString("MsgErrNotTimeStamp", resourceCulture);
            }
        }
        
        public static string MsgErrObjectOutRangeErr {
            get {
                return ResourceManager.GetString("MsgErrObjectOutRangeErr", resourceCulture);
            }
        }
        
        public static string MsgErrOnMeasurement {
            get {
                return ResourceManager.GetString("MsgErrOnMeasurement", resourceCulture);
            }
        }
        
        public static string MsgErrorAllAmpOfflineState {
            get {
                return ResourceManager.GetString("MsgErrorAllAmpOfflineState", resourceCulture);
            }
        }
        
        public static string MsgErrorAlreadyServoOn {
            get {
                return ResourceManager.GetString("MsgErrorAlreadyServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorBatteryRefreshForceCancelFailed {
            get {
                return ResourceManager.GetString("MsgErrorBatteryRefreshForceCancelFailed", resourceCulture);
            }
        }
        
        public static string MsgErrorBootAITNot2DF {
            get {
                return ResourceManager.GetString("MsgErrorBootAITNot2DF", resourceCulture);
            }
        }
        
        public static string MsgErrorBootAITNotLoadFluctDisable {
            get {
                return ResourceManager.GetString("MsgErrorBootAITNotLoadFluctDisable", resourceCulture);
            }
        }
        
        public static string MsgErrorBootAITNotOMT {
            get {
                return ResourceManager.GetString("MsgErrorBootAITNotOMT", resourceCulture);
            }
        }
        
        public static string MsgErrorBootAITNotPosCtrl {
            get {
                return ResourceManager.GetString("MsgErrorBootAITNotPosCtrl", resourceCulture);
            }
        }
        
        public static string MsgErrorBootAITNotRTAT {
            get {
                return ResourceManager.GetString("MsgErrorBootAITNotRTAT", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotBatteryRefreshPr0_01 {
            get {
                return ResourceManager.GetString("MsgErrorCannotBatteryRefreshPr0_01", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotBatteryRefreshPr0_15 {
            get {
                return ResourceManager.GetString("MsgErrorCannotBatteryRefreshPr0_15", resourceCulture);
            }
        }
        
        public static string MsgErrorCanNotChangeDeviceMeasuring {
            get {
                return ResourceManager.GetString("MsgErrorCanNotChangeDeviceMeasuring", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotConnectForGetExecutionRight {
            get {
                return ResourceManager.GetString("MsgErrorCannotConnectForGetExecutionRight", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotOpenTrialRunForZphaseServoOn {
            get {
                return ResourceManager.GetString("MsgErrorCannotOpenTrialRunForZphaseServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotOpenZSearchForServoOn {
            get {
                return ResourceManager.GetString("MsgErrorCannotOpenZSearchForServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotRead {
            get {
                return ResourceManager.GetString("MsgErrorCannotRead", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadAppSettingsFile {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadAppSettingsFile", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadAppSettingsFileForCheckExecution {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadAppSettingsFileForCheckExecution", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForAcessDeniedError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForAcessDeniedError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForAnotherByteModeFileError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForAnotherByteModeFileError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForAnotherError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForAnotherError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForProductNoError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForProductNoError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadMeasCondition {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadMeasCondition", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadMonitorData {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadMonitorData", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotSaveForFilePathTooLong {
            get {
                return ResourceManager.GetString("MsgErrorCannotSaveForFilePathTooLong", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotUseSpaceName {
            get {
                return ResourceManager.GetString("MsgErrorCannotUseSpaceName", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotUseSpecifyName {
            get {
                return ResourceManager.GetString("MsgErrorCannotUseSpecifyName", resourceCulture);
            }
        }
        
        public static string MsgErrorConnectForNotExistSeriesDb {
            get {
                return ResourceManager.GetString("MsgErrorConnectForNotExistSeriesDb", resourceCulture);
            }
        }
        
        public static string MsgErrorDeviceChangedA7GainTuning {
            get {
                return ResourceManager.GetString("MsgErrorDeviceChangedA7GainTuning", resourceCulture);
            }
        }
        
        public static string MsgErrorDisableApplyCondition {
            get {
                return ResourceManager.GetString("MsgErrorDisableApplyCondition", resourceCulture);
            }
        }
        
        public static string MsgErrorErrOccured {
            get {
                return ResourceManager.GetString("MsgErrorErrOccured", resourceCulture);
            }
        }
        
        public static string MsgErrorFactoryDefaultParameterLoading {
            get {
                return ResourceManager.GetString("MsgErrorFactoryDefaultParameterLoading", resourceCulture);
            }
        }
        
        public static string MsgErrorForceOutputDisconnected {
            get {
                return ResourceManager.GetString("MsgErrorForceOutputDisconnected", resourceCulture);
            }
        }
        
        public static string MsgErrorForceOutputForCommandError {
            get {
                return ResourceManager.GetString("MsgErrorForceOutputForCommandError", resourceCulture);
            }
        }
        
        public static string MsgErrorInvalidInitValueOrRange {
            get {
                return ResourceManager.GetString("MsgErrorInvalidInitValueOrRange", resourceCulture);
            }
        }
        
        public static string MsgErrorLicenseFileNotFound {
            get {
                return ResourceManager.GetString("MsgErrorLicenseFileNotFound", resourceCulture);
            }
        }
        
        public static string MsgErrorLoadEepromInitRegionState {
            get {
                return ResourceManager.GetString("MsgErrorLoadEepromInitRegionState", resourceCulture);
            }
        }
        
        public static string MsgErrorLoginDialogStartup {
            get {
                return ResourceManager.GetString("MsgErrorLoginDialogStartup", resourceCulture);
            }
        }
        
        public static string MsgErrorMaxPresetParameterFile {
            get {
                return ResourceManager.GetString("MsgErrorMaxPresetParameterFile", resourceCulture);
            }
        }
        
        public static string MsgErrorMotorMoving {
            get {
                return ResourceManager.GetString("MsgErrorMotorMoving", resourceCulture);
            }
        }
        
        public static string MsgErrorMoveAmountZero {
            get {
                return ResourceManager.GetString("MsgErrorMoveAmountZero", resourceCulture);
            }
        }
        
        public static string MsgErrorMovementRangeSetting {
            get {
                return ResourceManager.GetString("MsgErrorMovementRangeSetting", resourceCulture);
            }
        }
        
        public static string MsgErrorMovementSettingZero {
            get {
                return ResourceManager.GetString("MsgErrorMovementSettingZero", resourceCulture);
            }
        }
        
        public static string MsgErrorMultiError {
            get {
                return ResourceManager.GetString("MsgErrorMultiError", resourceCulture);
            }
        }
        
        public static string MsgErrorNeedWaveMeasuremetItem {
            get {
                return ResourceManager.GetString("MsgErrorNeedWaveMeasuremetItem", resourceCulture);
            }
        }
        
        public static string MsgErrorNoDifferenceParameter {
            get {
                return ResourceManager.GetString("MsgErrorNoDifferenceParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorNoReadData {
            get {
                return ResourceManager.GetString("MsgErrorNoReadData", resourceCulture);
            }
        }
        
        public static string MsgErrorNoSelectedAiTuningParameter {
            get {
                return ResourceManager.GetString("MsgErrorNoSelectedAiTuningParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorNotExistSeriesDb {
            get {
                return ResourceManager.GetString("MsgErrorNotExistSeriesDb", resourceCulture);
            }
        }
        
        public static string MsgErrorNotFoundHelpFile {
            get {
                return ResourceManager.GetString("MsgErrorNotFoundHelpFile", resourceCulture);
            }
        }
        
        public static string MsgErrorNotOpenSeriesDefineConfig {
            get {
                return ResourceManager.GetString("MsgErrorNotOpenSeriesDefineConfig", resourceCulture);
            }
        }
        
        public static string MsgErrorNumberOfConnectionsExceeded {
            get {
                return ResourceManager.GetString("MsgErrorNumberOfConnectionsExceeded", resourceCulture);
            }
        }
        
        public static string MsgErrorNumMotionConditionOverActuatingCycle {
            get {
                return ResourceManager.GetString("MsgErrorNumMotionConditionOverActuatingCycle", resourceCulture);
            }
        }
        
        public static string MsgErrorOffline {
            get {
                return ResourceManager.GetString("MsgErrorOffline", resourceCulture);
            }
        }
        
        public static string MsgErrorOMTFileDiffSeries {
            get {
                return ResourceManager.GetString("MsgErrorOMTFileDiffSeries", resourceCulture);
            }
        }
        
        public static string MsgErrorOnServoOnForFft {
            get {
                return ResourceManager.GetString("MsgErrorOnServoOnForFft", resourceCulture);
            }
        }
        
        public static string MsgErrorOverMeasurementItemCount {
            get {
                return ResourceManager.GetString("MsgErrorOverMeasurementItemCount", resourceCulture);
            }
        }
        
        public static string MsgErrorOverPresetCount {
            get {
                return ResourceManager.GetString("MsgErrorOverPresetCount", resourceCulture);
            }
        }
        
        public static string MsgErrorOverRangeStartAndEndPosition {
            get {
                return ResourceManager.GetString("MsgErrorOverRangeStartAndEndPosition", resourceCulture);
            }
        }
        
        public static string MsgErrorPinAssignDriveProhibitionInputSetting {
            get {
                return ResourceManager.GetString("MsgErrorPinAssignDriveProhibitionInputSetting", resourceCulture);
            }
        }
        
        public static string MsgErrorReadAllParameters {
            get {
                return ResourceManager.GetString("MsgErrorReadAllParameters", resourceCulture);
            }
        }
        
        public static string MsgErrorReadParameters {
            get {
                return ResourceManager.GetString("MsgErrorReadParameters", resourceCulture);
            }
        }
        
        public static string MsgErrorRtexDisable16BitSetting {
            get {
                return ResourceManager.GetString("MsgErrorRtexDisable16BitSetting", resourceCulture);
            }
        }
        
        public static string MsgErrorRtexDisableSetting {
            get {
                return ResourceManager.GetString("MsgErrorRtexDisableSetting", resourceCulture);
            }
        }
        
        public static string MsgErrorRtexDisableSetting_Linear {
            get {
                return ResourceManager.GetString("MsgErrorRtexDisableSetting_Linear", resourceCulture);
            }
        }
        
        public static string MsgErrorRTEXLog {
            get {
                return ResourceManager.GetString("MsgErrorRTEXLog", resourceCulture);
            }
        }
        
        public static string MsgErrorRtexMonitorSelectSetting {
            get {
                return ResourceManager.GetString("MsgErrorRtexMonitorSelectSetting", resourceCulture);
            }
        }
        
        public static string MsgErrorRunBatteryRefresh {
            get {
                return ResourceManager.GetString("MsgErrorRunBatteryRefresh", resourceCulture);
            }
        }
        
        public static string MsgErrorRunDisableOnServoOn {
            get {
                return ResourceManager.GetString("MsgErrorRunDisableOnServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorRunningWaveGraphic {
            get {
                return ResourceManager.GetString("MsgErrorRunningWaveGraphic", resourceCulture);
            }
        }
        
        public static string MsgErrorSaveFailureWithDetails {
            get {
                return ResourceManager.GetString("MsgErrorSaveFailureWithDetails", resourceCulture);
            }
        }
        
        public static string MsgErrorSelectOmtFile {
            get {
                return ResourceManager.GetString("MsgErrorSelectOmtFile", resourceCulture);
            }
        }
        
        public static string MsgErrorServoInputOffAndAutoServoOff {
            get {
                return ResourceManager.GetString("MsgErrorServoInputOffAndAutoServoOff", resourceCulture);
            }
        }
        
        public static string MsgErrorServoInputOnAndAutoServoOn {
            get {
                return ResourceManager.GetString("MsgErrorServoInputOnAndAutoServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOn {
            get {
                return ResourceManager.GetString("MsgErrorServoOn", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnCommandError {
            get {
                return ResourceManager.GetString("MsgErrorServoOnCommandError", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnForAlarm {
            get {
                return ResourceManager.GetString("MsgErrorServoOnForAlarm", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnForExternalInput {
            get {
                return ResourceManager.GetString("MsgErrorServoOnForExternalInput", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnForIsOffline {
            get {
                return ResourceManager.GetString("MsgErrorServoOnForIsOffline", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnForOutput {
            get {
                return ResourceManager.GetString("MsgErrorServoOnForOutput", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnModeError {
            get {
                return ResourceManager.GetString("MsgErrorServoOnModeError", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnNotServoReady {
            get {
                return ResourceManager.GetString("MsgErrorServoOnNotServoReady", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnRs485Error {
            get {
                return ResourceManager.GetString("MsgErrorServoOnRs485Error", resourceCulture);
            }
        }
        
        public static string MsgErrorServoOnUsed {
            get {
                return ResourceManager.GetString("MsgErrorServoOnUsed", resourceCulture);
            }
        }
        
        public static string MsgErrorStepMovementMax {
            get {
                return ResourceManager.GetString("MsgErrorStepMovementMax", resourceCulture);
            }
        }
        
        public static string MsgErrorStepMovementMin {
            get {
                return ResourceManager.GetString("MsgErrorStepMovementMin", resourceCulture);
            }
        }
        
        public static string MsgErrorStopMeasurementByError {
            get {
                return ResourceManager.GetString("MsgErrorStopMeasurementByError", resourceCulture);
            }
        }
        
        public static string MsgErrorTotalMotionNum {
            get {
                return ResourceManager.GetString("MsgErrorTotalMotionNum", resourceCulture);
            }
        }
        
        public static string MsgErrorUnknownObjectCode {
            get {
                return ResourceManager.GetString("MsgErrorUnknownObjectCode", resourceCulture);
            }
        }
        
        public static string MsgErrorUpperLimitOver {
            get {
                return ResourceManager.GetString("MsgErrorUpperLimitOver", resourceCulture);
            }
        }
        
        public static string MsgErrorWiterRamAndEepromPart {
            get {
                return ResourceManager.GetString("MsgErrorWiterRamAndEepromPart", resourceCulture);
            }
        }
    }
}
