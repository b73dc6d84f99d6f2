namespace MotorAutoSetup.Properties {
    /// <summary>
    ///   指定されたカルチャに対してローカライズされた文字列などを検索する、厳密に型指定されたリソース クラスです。
    /// </summary>
    // このクラスは StronglyTypedResourceBuilder クラスが ResGen
    // または Visual Studio のようなツールを使用して自動生成されました。
    // メンバーを追加または削除するには、.ResX ファイルを編集して、/str オプションと共に
    // ResGen を実行し直すか、または VS プロジェクトをビルドし直します。
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    public class Resources {
        
        private static global::System.Resources.ResourceManager resourceMan;
        
        private static global::System.Globalization.CultureInfo resourceCulture;
        
        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }
        
        /// <summary>
        ///   このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (resourceMan == null) {
                    resourceMan = new global::System.Resources.ResourceManager("MotorAutoSetup.Properties.Resources", typeof(Resources).Assembly);
                }
                return resourceMan;
            }
        }
        
        /// <summary>
        ///   すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        ///   現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        /// </summary>
        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        public static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }
        
        public static string UnknownParameter {
            get {
                return ResourceManager.GetString("UnknownParameter", resourceCulture);
            }
        }
        
        public static string MsgPr3_26Info {
            get {
                return ResourceManager.GetString("MsgPr3_26Info", resourceCulture);
            }
        }
        
        public static string MsgPr9_21Info {
            get {
                return ResourceManager.GetString("MsgPr9_21Info", resourceCulture);
            }
        }
        
        public static string MsgConnecting {
            get {
                return ResourceManager.GetString("MsgConnecting", resourceCulture);
            }
        }
        
        public static string MsgCheckInitOperationSetting {
            get {
                return ResourceManager.GetString("MsgCheckInitOperationSetting", resourceCulture);
            }
        }
        
        public static string MsgCheckParameterChange {
            get {
                return ResourceManager.GetString("MsgCheckParameterChange", resourceCulture);
            }
        }
        
        public static string MsgVCMOperationCaution {
            get {
                return ResourceManager.GetString("MsgVCMOperationCaution", resourceCulture);
            }
        }
        
        public static string MsgMotorNoLoadCaution {
            get {
                return ResourceManager.GetString("MsgMotorNoLoadCaution", resourceCulture);
            }
        }
        
        public static string MsgLinearMotorOperationCaution {
            get {
                return ResourceManager.GetString("MsgLinearMotorOperationCaution", resourceCulture);
            }
        }
        
        public static string MsgParameterWriteDiarogTitle {
            get {
                return ResourceManager.GetString("MsgParameterWriteDiarogTitle", resourceCulture);
            }
        }
        
        public static string MsgParameterWriting {
            get {
                return ResourceManager.GetString("MsgParameterWriting", resourceCulture);
            }
        }
        
        public static string MsgFailedCopy {
            get {
                return ResourceManager.GetString("MsgFailedCopy", resourceCulture);
            }
        }
        
        public static string MsgNeedWriteEEPROM {
            get {
                return ResourceManager.GetString("MsgNeedWriteEEPROM", resourceCulture);
            }
        }
        
        public static string MsgSuccessSendParameter {
            get {
                return ResourceManager.GetString("MsgSuccessSendParameter", resourceCulture);
            }
        }
        
        public static string MsgCheckWriteEEP {
            get {
                return ResourceManager.GetString("MsgCheckWriteEEP", resourceCulture);
            }
        }
        
        public static string MsgStopMeasurementForUserCancel {
            get {
                return ResourceManager.GetString("MsgStopMeasurementForUserCancel", resourceCulture);
            }
        }
        
        public static string MsgStopTuningForUserCancel {
            get {
                return ResourceManager.GetString("MsgStopTuningForUserCancel", resourceCulture);
            }
        }
        
        public static string MsgMeasuringSuccessCheckEEPROMWriting {
            get {
                return ResourceManager.GetString("MsgMeasuringSuccessCheckEEPROMWriting", resourceCulture);
            }
        }
        
        public static string YAxisCommandCurrent {
            get {
                return ResourceManager.GetString("YAxisCommandCurrent", resourceCulture);
            }
        }
        
        public static string YAxisRealCurrent {
            get {
                return ResourceManager.GetString("YAxisRealCurrent", resourceCulture);
            }
        }
        
        public static string DataGridRcurrentColor {
            get {
                return ResourceManager.GetString("DataGridRcurrentColor", resourceCulture);
            }
        }
        
        public static string DataGridCcurrentColor {
            get {
                return ResourceManager.GetString("DataGridCcurrentColor", resourceCulture);
            }
        }
        
        public static string TorqueCommandValue {
            get {
                return ResourceManager.GetString("TorqueCommandValue", resourceCulture);
            }
        }
        
        public static string ThrustCommandValue {
            get {
                return ResourceManager.GetString("ThrustCommandValue", resourceCulture);
            }
        }
        
        public static string TorqueCommandChangeTime {
            get {
                return ResourceManager.GetString("TorqueCommandChangeTime", resourceCulture);
            }
        }
        
        public static string ThrustCommandChangeTime {
            get {
                return ResourceManager.GetString("ThrustCommandChangeTime", resourceCulture);
            }
        }
        
        public static string MsgFileDiarogTitle {
            get {
                return ResourceManager.GetString("MsgFileDiarogTitle", resourceCulture);
            }
        }
        
        public static string MsgFileSaveDiarog {
            get {
                return ResourceManager.GetString("MsgFileSaveDiarog", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForProductNoError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForProductNoError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotReadFileForAccessDeniedError {
            get {
                return ResourceManager.GetString("MsgErrorCannotReadFileForAccessDeniedError", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotRead {
            get {
                return ResourceManager.GetString("MsgErrorCannotRead", resourceCulture);
            }
        }
        
        public static string MsgFileReadDiffSeiries {
            get {
                return ResourceManager.GetString("MsgFileReadDiffSeiries", resourceCulture);
            }
        }
        
        public static string MsgOvershootLabel {
            get {
                return ResourceManager.GetString("MsgOvershootLabel", resourceCulture);
            }
        }
        
        public static string MsgSamplingCycleLabel {
            get {
                return ResourceManager.GetString("MsgSamplingCycleLabel", resourceCulture);
            }
        }
        
        public static string MsgErrorFirstLimitOverCommandCurrent {
            get {
                return ResourceManager.GetString("MsgErrorFirstLimitOverCommandCurrent", resourceCulture);
            }
        }
        
        public static string MsgMeasurement {
            get {
                return ResourceManager.GetString("MsgMeasurement", resourceCulture);
            }
        }
        
        public static string MsgTune {
            get {
                return ResourceManager.GetString("MsgTune", resourceCulture);
            }
        }
        
        public static string MsgDlgOk {
            get {
                return ResourceManager.GetString("MsgDlgOk", resourceCulture);
            }
        }
        
        public static string MsgDlgCancel {
            get {
                return ResourceManager.GetString("MsgDlgCancel", resourceCulture);
            }
        }
        
        public static string MsgLimitExplanation {
            get {
                return ResourceManager.GetString("MsgLimitExplanation", resourceCulture);
            }
        }
        
        public static string MsgLimitError {
            get {
                return ResourceManager.GetString("MsgLimitError", resourceCulture);
            }
        }
        
        public static string MsgDlgYes {
            get {
                return ResourceManager.GetString("MsgDlgYes", resourceCulture);
            }
        }
        
        public static string MsgDlgNo {
            get {
                return ResourceManager.GetString("MsgDlgNo", resourceCulture);
            }
        }
        
        public static string MsgAmpName {
            get {
                return ResourceManager.GetString("MsgAmpName", resourceCulture);
            }
        }
        
        public static string MsgDate {
            get {
                return ResourceManager.GetString("MsgDate", resourceCulture);
            }
        }
        
        public static string MsgThrustLimit {
            get {
                return ResourceManager.GetString("MsgThrustLimit", resourceCulture);
            }
        }
        
        public static string MsgTorqueLimit {
            get {
                return ResourceManager.GetString("MsgTorqueLimit", resourceCulture);
            }
        }
        
        public static string MsgCannotCloseMeasuring {
            get {
                return ResourceManager.GetString("MsgCannotCloseMeasuring", resourceCulture);
            }
        }
        
        public static string MsgIsOverThrustLimit {
            get {
                return ResourceManager.GetString("MsgIsOverThrustLimit", resourceCulture);
            }
        }
        
        public static string MsgOverThrustLimit {
            get {
                return ResourceManager.GetString("MsgOverThrustLimit", resourceCulture);
            }
        }
        
        public static string MsgErrorOverThrustLimit {
            get {
                return ResourceManager.GetString("MsgErrorOverThrustLimit", resourceCulture);
            }
        }
        
        public static string MsgProgressTime {
            get {
                return ResourceManager.GetString("MsgProgressTime", resourceCulture);
            }
        }
        
        public static string MsgErrorSelectMotorType {
            get {
                return ResourceManager.GetString("MsgErrorSelectMotorType", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedLinearAutoSetup {
            get {
                return ResourceManager.GetString("MsgErrorFailedLinearAutoSetup", resourceCulture);
            }
        }
        
        public static string MsgErrorCannotAutoAdjustment {
            get {
                return ResourceManager.GetString("MsgErrorCannotAutoAdjustment", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedStartMeasurement {
            get {
                return ResourceManager.GetString("MsgErrorFailedStartMeasurement", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedStartTuning {
            get {
                return ResourceManager.GetString("MsgErrorFailedStartTuning", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedGetWaveGraphicData {
            get {
                return ResourceManager.GetString("MsgErrorFailedGetWaveGraphicData", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedFFTConfig {
            get {
                return ResourceManager.GetString("MsgErrorFailedFFTConfig", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedReadParameter {
            get {
                return ResourceManager.GetString("MsgErrorFailedReadParameter", resourceCulture);
            }
        }
        
        public static string MsgIsUnsendParaReadParameter {
            get {
                return ResourceManager.GetString("MsgIsUnsendParaReadParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorFailedSendParameter {
            get {
                return ResourceManager.GetString("MsgErrorFailedSendParameter", resourceCulture);
            }
        }
        
        public static string MsgNotDisplay {
            get {
                return ResourceManager.GetString("MsgNotDisplay", resourceCulture);
            }
        }
        
        public static string MsgErrorMoveValue {
            get {
                return ResourceManager.GetString("MsgErrorMoveValue", resourceCulture);
            }
        }
        
        public static string MsgErrorIsValidBlockOpeFunc {
            get {
                return ResourceManager.GetString("MsgErrorIsValidBlockOpeFunc", resourceCulture);
            }
        }
        
        public static string MsgErrNotSelectedWriteTargetParameter {
            get {
                return ResourceManager.GetString("MsgErrNotSelectedWriteTargetParameter", resourceCulture);
            }
        }
        
        public static string MsgErrNotSupportExtensionFile {
            get {
                return ResourceManager.GetString("MsgErrNotSupportExtensionFile", resourceCulture);
            }
        }
        
        public static string MsgFileSaved {
            get {
                return ResourceManager.GetString("MsgFileSaved", resourceCulture);
            }
        }
        
        public static string MsgFileSaving {
            get {
                return ResourceManager.GetString("MsgFileSaving", resourceCulture);
            }
        }
        
        public static string MsgLinearAutoSetupStart {
            get {
                return ResourceManager.GetString("MsgLinearAutoSetupStart", resourceCulture);
            }
        }
        
        public static string MsgFolderSelect {
            get {
                return ResourceManager.GetString("MsgFolderSelect", resourceCulture);
            }
        }
        
        public static string MsgIsUnsendParaUpdateParameter {
            get {
                return ResourceManager.GetString("MsgIsUnsendParaUpdateParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorUnsentParamerter {
            get {
                return ResourceManager.GetString("MsgErrorUnsentParamerter", resourceCulture);
            }
        }
        
        public static string MsgWriteCheckUnsentParameter {
            get {
                return ResourceManager.GetString("MsgWriteCheckUnsentParameter", resourceCulture);
            }
        }
        
        public static string MsgErrorThrustLimitOverPr0_13 {
            get {
                return ResourceManager.GetString("MsgErrorThrustLimitOverPr0_13", resourceCulture);
            }
        }
        
        public static string MsgErrParameterOutRangeErr {
            get {
                return ResourceManager.GetString("MsgErrParameterOutRangeErr", resourceCulture);
            }
        }
        
        public static string MsgMeasuring {
            get {
                return ResourceManager.GetString("MsgMeasuring", resourceCulture);
            }
        }
        
        public static string MsgActualCurrentError {
            get {
                return ResourceManager.GetString("MsgActualCurrentError", resourceCulture);
            }
        }
        
        public static string MsgTuning {
            get {
                return ResourceManager.GetString("MsgTuning", resourceCulture);
            }
        }
        
        public static string MsgErrorNotGainTuning {
            get {
                return ResourceManager.GetString("MsgErrorNotGainTuning", resourceCulture);
            }
        }
        
        public static string MsgCheckSaveParameter {
            get {
                return ResourceManager.GetString("MsgCheckSaveParameter", resourceCulture);
            }
        }
        
        public static string MsgNotGainTuning {
            get {
                return ResourceManager.GetString("MsgNotGainTuning", resourceCulture);
            }
        }
        
        public static string MsgFileReading {
            get {
                return ResourceManager.GetString("MsgFileReading", resourceCulture);
            }
        }
        
        public static string MsgPolePitch {
            get {
                return ResourceManager.GetString("MsgPolePitch", resourceCulture);
            }
        }
        
        public static string MsgPolePulse {
            get {
                return ResourceManager.GetString("MsgPolePulse", resourceCulture);
            }
        }
        
        public static string MsgCalcPr9_30 {
            get {
                return ResourceManager.GetString("MsgCalcPr9_30", resourceCulture);
            }
        }
        
        public static string MsgChangeSetting {
            get {
                return ResourceManager.GetString("MsgChangeSetting", resourceCulture);
            }
        }
        
        public static string AmpIsOffline {
            get {
                return ResourceManager.GetString("AmpIsOffline", resourceCulture);
            }
        }
        
        public static string MsgChangeParameterCaution {
            get {
                return ResourceManager.GetString("MsgChangeParameterCaution", resourceCulture);
            }
        }
        
        public static string MsgErrorPr9_02AndPr9_30NotZero {
            get {
                return ResourceManager.GetString("MsgErrorPr9_02AndPr9_30NotZero", resourceCulture);
            }
        }
        
        public static string MsgNeedReintroductionPowerSupply {
            get {
                return ResourceManager.GetString("MsgNeedReintroductionPowerSupply", resourceCulture);
            }
        }
        
        public static string MsgErrorTuningChangeParam {
            get {
                return ResourceManager.GetString("MsgErrorTuningChangeParam", resourceCulture);
            }
        }
        
        public static string MsgErrorTuningReceiveParamChange {
            get {
                return ResourceManager.GetString("MsgErrorTuningReceiveParamChange", resourceCulture);
            }
        }
        
        public static string MsgWritingEEPROM {
            get {
                return ResourceManager.GetString("MsgWritingEEPROM", resourceCulture);
            }
        }
        
        public static string MsgCopyWriteEEPROM {
            get {
                return ResourceManager.GetString("MsgCopyWriteEEPROM", resourceCulture);
            }
        }
        
        public static string MsgErrorTuningSendParamChange {
            get {
                return ResourceManager.GetString("MsgErrorTuningSendParamChange", resourceCulture);
            }
        }
        
        public static string MsgErrorLimitOverCommandCurrent {
            get {
                return ResourceManager.GetString("MsgErrorLimitOverCommandCurrent", resourceCulture);
            }
        }
        
        public static string MsgErrorFileSaveForPathTooLong {
            get {
                return ResourceManager.GetString("MsgErrorFileSaveForPathTooLong", resourceCulture);
            }
        }
        
        public static string MsgErrorFileSaved {
            get {
                return ResourceManager.GetString("MsgErrorFileSaved", resourceCulture);
            }
        }
        
        public static string MsgFailedFileWrite {
            get {
                return ResourceManager.GetString("MsgFailedFileWrite", resourceCulture);
            }
        }
        
        public static string ConnectFailedWriteEeprom {
            get {
                return ResourceManager.GetString("ConnectFailedWriteEeprom", resourceCulture);
            }
        }
        
        public static string FailedWriteEeprom {
            get {
                return ResourceManager.GetString("FailedWriteEeprom", resourceCulture);
            }
        }
        
        public static string MsgFileCopying {
            get {
                return ResourceManager.GetString("MsgFileCopying", resourceCulture);
            }
        }
        
        public static string motorautosetuppagePage_1Title {
            get {
                return ResourceManager.GetString("motorautosetuppagePage_1Title", resourceCulture);
            }
        }
        
        public static string motorautosetuppageToggleButton_1 {
            get {
                return ResourceManager.GetString("motorautosetuppageToggleButton_1", resourceCulture);
            }
        }
        
        public static string motorautosetuppageToggleButton_2 {
            get {
                return ResourceManager.GetString("motorautosetuppageToggleButton_2", resourceCulture);
            }
        }
        
        public static string motorautosetuppageToggleButton_3 {
            get {
                return ResourceManager.GetString("motorautosetuppageToggleButton_3", resourceCulture);
            }
        }
        
        public static string motorautosetuppageToggleButton_4 {
            get {
                return ResourceManager.GetString("motorautosetuppageToggleButton_4", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pagePage_1Title {
            get {
                return ResourceManager.GetString("motorautosetupstep1pagePage_1Title", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_1Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_14Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_14Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_17Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_17Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_18Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_18Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_19Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_19Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_22Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_22Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_24Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_24Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_25Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_25Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_27Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_27Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageTextBlock_30Text {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageTextBlock_30Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageUseDirectInput {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageUseDirectInput", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageUseSupportInput {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageUseSupportInput", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageUseMagneticPolePitch {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageUseMagneticPolePitch", resourceCulture);
            }
        }
        
        public static string motorautosetupstep1pageUsePulsePerMagneticPole {
            get {
                return ResourceManager.GetString("motorautosetupstep1pageUsePulsePerMagneticPole", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pagePage_1Title {
            get {
                return ResourceManager.GetString("motorautosetupstep2pagePage_1Title", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_1Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageExpander_1Header {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageExpander_1Header", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_9Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_9Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_13Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_13Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_14Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_14Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_15Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_15Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_16Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_16Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_17Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_17Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_19Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_19Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_20Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_20Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_21Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_21Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_22Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_22Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_23Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_23Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_24Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_24Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_25Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_25Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_26Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_26Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_28Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_28Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_29Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_29Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageTextBlock_31Text {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageTextBlock_31Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pagepulseFixed {
            get {
                return ResourceManager.GetString("motorautosetupstep2pagepulseFixed", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pagepulseAuto {
            get {
                return ResourceManager.GetString("motorautosetupstep2pagepulseAuto", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageManual {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageManual", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageAuto {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageAuto", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageButton_1 {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageButton_1", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageButton_2 {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageButton_2", resourceCulture);
            }
        }
        
        public static string motorautosetupstep2pageToggleButton_1 {
            get {
                return ResourceManager.GetString("motorautosetupstep2pageToggleButton_1", resourceCulture);
            }
        }
        
        public static string step2graphpagePage_1Title {
            get {
                return ResourceManager.GetString("step2graphpagePage_1Title", resourceCulture);
            }
        }
        
        public static string step2graphpageWaveFixset {
            get {
                return ResourceManager.GetString("step2graphpageWaveFixset", resourceCulture);
            }
        }
        
        public static string step2graphpageWaveAutoset {
            get {
                return ResourceManager.GetString("step2graphpageWaveAutoset", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_1Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_3Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_4Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_4Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_5Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_5Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_6Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_6Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_7Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_7Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_9Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_9Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_10Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_10Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_11Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_11Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_12Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_12Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_13Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_13Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_14Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_14Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_15Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_15Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_16Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_16Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_18Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_18Text", resourceCulture);
            }
        }
        
        public static string step2graphpageTextBlock_19Text {
            get {
                return ResourceManager.GetString("step2graphpageTextBlock_19Text", resourceCulture);
            }
        }
        
        public static string step2graphpageExpander_1Header {
            get {
                return ResourceManager.GetString("step2graphpageExpander_1Header", resourceCulture);
            }
        }
        
        public static string step2graphpageButton_1 {
            get {
                return ResourceManager.GetString("step2graphpageButton_1", resourceCulture);
            }
        }
        
        public static string step2graphpageButton_2 {
            get {
                return ResourceManager.GetString("step2graphpageButton_2", resourceCulture);
            }
        }
        
        public static string step2graphpageButton_3 {
            get {
                return ResourceManager.GetString("step2graphpageButton_3", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pagePage_1Title {
            get {
                return ResourceManager.GetString("motorautosetupstep3pagePage_1Title", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageTextBlock_5Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageTextBlock_5Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageRun_1Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageRun_1Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageRun_2Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageRun_2Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageRun_3Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageRun_3Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageCombo {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageCombo", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageNumeric {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageNumeric", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageTextBlock_9Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageTextBlock_9Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageTextBlock_13Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageTextBlock_13Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageTextBlock_16Text {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageTextBlock_16Text", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageExpander_1Header {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageExpander_1Header", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pagepulseFixed {
            get {
                return ResourceManager.GetString("motorautosetupstep3pagepulseFixed", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pagepulseAuto {
            get {
                return ResourceManager.GetString("motorautosetupstep3pagepulseAuto", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageManual {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageManual", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageAuto {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageAuto", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageButton_1 {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageButton_1", resourceCulture);
            }
        }
        
        public static string motorautosetupstep3pageButton_2 {
            get {
                return ResourceManager.GetString("motorautosetupstep3pageButton_2", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpagePage_1Title {
            get {
                return ResourceManager.GetString("tuningresultgraphpagePage_1Title", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageWaveFixset {
            get {
                return ResourceManager.GetString("tuningresultgraphpageWaveFixset", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageWaveAutoset {
            get {
                return ResourceManager.GetString("tuningresultgraphpageWaveAutoset", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_1Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_2Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_2Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_3Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_4Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_4Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_5Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_5Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_7Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_7Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_8Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_8Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_9Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_9Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_10Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_10Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_11Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_11Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_12Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_12Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_13Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_13Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_14Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_14Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageTextBlock_17Text {
            get {
                return ResourceManager.GetString("tuningresultgraphpageTextBlock_17Text", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageExpander_1Header {
            get {
                return ResourceManager.GetString("tuningresultgraphpageExpander_1Header", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageButton_1 {
            get {
                return ResourceManager.GetString("tuningresultgraphpageButton_1", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageButton_2 {
            get {
                return ResourceManager.GetString("tuningresultgraphpageButton_2", resourceCulture);
            }
        }
        
        public static string tuningresultgraphpageButton_3 {
            get {
                return ResourceManager.GetString("tuningresultgraphpageButton_3", resourceCulture);
            }
        }
        
        public static string motorautosetuptuningresultpagePage_1Title {
            get {
                return ResourceManager.GetString("motorautosetuptuningresultpagePage_1Title", resourceCulture);
            }
        }
        
        public static string motorautosetuptuningresultpageTextBlock_1Text {
            get {
                return ResourceManager.GetString("motorautosetuptuningresultpageTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string motorautosetuptuningresultpageTextBlock_4Text {
            get {
                return ResourceManager.GetString("motorautosetuptuningresultpageTextBlock_4Text", resourceCulture);
            }
        }
        
        public static string motorautosetuptuningresultpageButton_1 {
            get {
                return ResourceManager.GetString("motorautosetuptuningresultpageButton_1", resourceCulture);
            }
        }
        
        public static string motorautosetuptuningresultpageToggleButton_1 {
            get {
                return ResourceManager.GetString("motorautosetuptuningresultpageToggleButton_1", resourceCulture);
            }
        }
        
        public static string motorautosetupwindowWindow_1Title {
            get {
                return ResourceManager.GetString("motorautosetupwindowWindow_1Title", resourceCulture);
            }
        }
        
        public static string commonsettingpagePage_1Title {
            get {
                return ResourceManager.GetString("commonsettingpagePage_1Title", resourceCulture);
            }
        }
        
        public static string commonsettingpageButton_1 {
            get {
                return ResourceManager.GetString("commonsettingpageButton_1", resourceCulture);
            }
        }
        
        public static string commonsettingpageButton_2 {
            get {
                return ResourceManager.GetString("commonsettingpageButton_2", resourceCulture);
            }
        }
        
        public static string commonsettingpageButton_3 {
            get {
                return ResourceManager.GetString("commonsettingpageButton_3", resourceCulture);
            }
        }
        
        public static string commonsettingpageButton_4 {
            get {
                return ResourceManager.GetString("commonsettingpageButton_4", resourceCulture);
            }
        }
        
        public static string commonsettingpageButton_5 {
            get {
                return ResourceManager.GetString("commonsettingpageButton_5", resourceCulture);
            }
        }
        
        public static string copymasdatadialogTextBlock_1Text {
            get {
                return ResourceManager.GetString("copymasdatadialogTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string copymasdatadialogTextBlock_2Text {
            get {
                return ResourceManager.GetString("copymasdatadialogTextBlock_2Text", resourceCulture);
            }
        }
        
        public static string copymasdatadialogTextBlock_3Text {
            get {
                return ResourceManager.GetString("copymasdatadialogTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string copymasdatadialogTextBlock_4Text {
            get {
                return ResourceManager.GetString("copymasdatadialogTextBlock_4Text", resourceCulture);
            }
        }
        
        public static string copymasdatadialogTextBlock_5Text {
            get {
                return ResourceManager.GetString("copymasdatadialogTextBlock_5Text", resourceCulture);
            }
        }
        
        public static string copymasdatadialogCheckBox_1 {
            get {
                return ResourceManager.GetString("copymasdatadialogCheckBox_1", resourceCulture);
            }
        }
        
        public static string copymasdatadialogButton_1 {
            get {
                return ResourceManager.GetString("copymasdatadialogButton_1", resourceCulture);
            }
        }
        
        public static string copymasdatadialogButton_2 {
            get {
                return ResourceManager.GetString("copymasdatadialogButton_2", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogWindow_1Title {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogWindow_1Title", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogTextBlock_1Text {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogiEventTrigger_1EventName {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogiEventTrigger_1EventName", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogTextBlock_2Text {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogTextBlock_2Text", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogiEventTrigger_2EventName {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogiEventTrigger_2EventName", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogListBox_1DisplayMemberPath {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogListBox_1DisplayMemberPath", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogTextBlock_3Text {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogListBox_2DisplayMemberPath {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogListBox_2DisplayMemberPath", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogTextBlock_4Text {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogTextBlock_4Text", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogButton_3 {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogButton_3", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogButton_4 {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogButton_4", resourceCulture);
            }
        }
        
        public static string editmasdatacolumndialogButton_5 {
            get {
                return ResourceManager.GetString("editmasdatacolumndialogButton_5", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_1Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_2Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_2Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_3Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_5Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_5Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogSetter_6Value {
            get {
                return ResourceManager.GetString("parameterwritedialogSetter_6Value", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_7Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_7Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogRamOnly {
            get {
                return ResourceManager.GetString("parameterwritedialogRamOnly", resourceCulture);
            }
        }
        
        public static string parameterwritedialogSetter_7Value {
            get {
                return ResourceManager.GetString("parameterwritedialogSetter_7Value", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_9Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_9Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogRomOnly {
            get {
                return ResourceManager.GetString("parameterwritedialogRomOnly", resourceCulture);
            }
        }
        
        public static string parameterwritedialogTextBlock_12Text {
            get {
                return ResourceManager.GetString("parameterwritedialogTextBlock_12Text", resourceCulture);
            }
        }
        
        public static string parameterwritedialogRamAndRom {
            get {
                return ResourceManager.GetString("parameterwritedialogRamAndRom", resourceCulture);
            }
        }
        
        public static string parameterwritedialogButton_1 {
            get {
                return ResourceManager.GetString("parameterwritedialogButton_1", resourceCulture);
            }
        }
        
        public static string parameterwritedialogButton_2 {
            get {
                return ResourceManager.GetString("parameterwritedialogButton_2", resourceCulture);
            }
        }
        
        public static string savemasdatadialogTextBlock_1Text {
            get {
                return ResourceManager.GetString("savemasdatadialogTextBlock_1Text", resourceCulture);
            }
        }
        
        public static string savemasdatadialogTextBlock_2Text {
            get {
                return ResourceManager.GetString("savemasdatadialogTextBlock_2Text", resourceCulture);
            }
        }
        
        public static string savemasdatadialogTextBlock_3Text {
            get {
                return ResourceManager.GetString("savemasdatadialogTextBlock_3Text", resourceCulture);
            }
        }
        
        public static string savemasdatadialogSetter_1Value {
            get {
                return ResourceManager.GetString("savemasdatadialogSetter_1Value", resourceCulture);
            }
        }
        
        public static string savemasdatadialogCheckBox_1 {
            get {
                return ResourceManager.GetString("savemasdatadialogCheckBox_1", resourceCulture);
            }
        }
        
        public static string savemasdatadialogButton_1 {
            get {
                return ResourceManager.GetString("savemasdatadialogButton_1", resourceCulture);
            }
        }
        
        public static string savemasdatadialogButton_2 {
            get {
                return ResourceManager.GetString("savemasdatadialogButton_2", resourceCulture);
            }
        }
        
        public static string writeeepromdialogTextBlock_10Text {
            get {
                return ResourceManager.GetString("writeeepromdialogTextBlock_10Text", resourceCulture);
            }
        }
        
        public static string writeeepromdialogTextBlock_12Text {
            get {
                return ResourceManager.GetString("writeeepromdialogTextBlock_12Text", resourceCulture);
            }
        }
        
        public static string MsgCannotChangeTuningMethodVCM {
            get {
                return ResourceManager.GetString("MsgCannotChangeTuningMethodVCM", resourceCulture);
            }
        }
    }
}
