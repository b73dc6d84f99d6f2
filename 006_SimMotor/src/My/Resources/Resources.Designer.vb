Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources
        
        Private resourceMan As Global.System.Resources.ResourceManager
        
        Private resourceCulture As Global.System.Globalization.CultureInfo
        
        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("SimMotor.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  すべてについて、現在のスレッドの CurrentUICulture プロパティをオーバーライドします
        '''  現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend ReadOnly Property AmpNameLabel() As String
            Get
                Return ResourceManager.GetString("AmpNameLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property AmpNameLabel2() As String
            Get
                Return ResourceManager.GetString("AmpNameLabel2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFault() As String
            Get
                Return ResourceManager.GetString("CommandPatternFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFault2() As String
            Get
                Return ResourceManager.GetString("CommandPatternFault2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFault2Message() As String
            Get
                Return ResourceManager.GetString("CommandPatternFault2Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFault3() As String
            Get
                Return ResourceManager.GetString("CommandPatternFault3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFault3Message() As String
            Get
                Return ResourceManager.GetString("CommandPatternFault3Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CommandPatternFaultMessage() As String
            Get
                Return ResourceManager.GetString("CommandPatternFaultMessage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property CutoffFrequencyLabel() As String
            Get
                Return ResourceManager.GetString("CutoffFrequencyLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTDataActualGainLabel() As String
            Get
                Return ResourceManager.GetString("FFTDataActualGainLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTDataActualPhaseLabel() As String
            Get
                Return ResourceManager.GetString("FFTDataActualPhaseLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTDataGraphTitle() As String
            Get
                Return ResourceManager.GetString("FFTDataGraphTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTDataSimulationGainLabel() As String
            Get
                Return ResourceManager.GetString("FFTDataSimulationGainLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTDataSimulationPhaseLabel() As String
            Get
                Return ResourceManager.GetString("FFTDataSimulationPhaseLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTGraphXAxisName() As String
            Get
                Return ResourceManager.GetString("FFTGraphXAxisName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTGraphY2AxisName() As String
            Get
                Return ResourceManager.GetString("FFTGraphY2AxisName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FFTGraphYAxisName() As String
            Get
                Return ResourceManager.GetString("FFTGraphYAxisName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FileSelectionFault() As String
            Get
                Return ResourceManager.GetString("FileSelectionFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FileSelectionFault2() As String
            Get
                Return ResourceManager.GetString("FileSelectionFault2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FileSelectionFault2Message() As String
            Get
                Return ResourceManager.GetString("FileSelectionFault2Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property FileSelectionFaultMessage() As String
            Get
                Return ResourceManager.GetString("FileSelectionFaultMessage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GainMarginLabel() As String
            Get
                Return ResourceManager.GetString("GainMarginLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property GraphYAxisOrientation() As String
            Get
                Return ResourceManager.GetString("GraphYAxisOrientation", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property HelpFileCantOpen() As String
            Get
                Return ResourceManager.GetString("HelpFileCantOpen", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property HelpFilePath() As String
            Get
                Return ResourceManager.GetString("HelpFilePath", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property InitializeDisplayConfirm() As String
            Get
                Return ResourceManager.GetString("InitializeDisplayConfirm", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault() As String
            Get
                Return ResourceManager.GetString("LoadModelFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault2() As String
            Get
                Return ResourceManager.GetString("LoadModelFault2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault2Message() As String
            Get
                Return ResourceManager.GetString("LoadModelFault2Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault3() As String
            Get
                Return ResourceManager.GetString("LoadModelFault3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault3Message() As String
            Get
                Return ResourceManager.GetString("LoadModelFault3Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault4() As String
            Get
                Return ResourceManager.GetString("LoadModelFault4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFault4Message() As String
            Get
                Return ResourceManager.GetString("LoadModelFault4Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property LoadModelFaultMessage() As String
            Get
                Return ResourceManager.GetString("LoadModelFaultMessage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasureDateLabel() As String
            Get
                Return ResourceManager.GetString("MeasureDateLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementCutoffFreqency() As String
            Get
                Return ResourceManager.GetString("MeasurementCutoffFreqency", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementDateLabel() As String
            Get
                Return ResourceManager.GetString("MeasurementDateLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementFFTGainMargin() As String
            Get
                Return ResourceManager.GetString("MeasurementFFTGainMargin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementFFTGainMarginFault() As String
            Get
                Return ResourceManager.GetString("MeasurementFFTGainMarginFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementLoad() As String
            Get
                Return ResourceManager.GetString("MeasurementLoad", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementPeakGain() As String
            Get
                Return ResourceManager.GetString("MeasurementPeakGain", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementPhaseMargin() As String
            Get
                Return ResourceManager.GetString("MeasurementPhaseMargin", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementPhaseMarginFault() As String
            Get
                Return ResourceManager.GetString("MeasurementPhaseMarginFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementSettlingTime() As String
            Get
                Return ResourceManager.GetString("MeasurementSettlingTime", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MeasurementSettlingTimeFault() As String
            Get
                Return ResourceManager.GetString("MeasurementSettlingTimeFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorInformationFault() As String
            Get
                Return ResourceManager.GetString("MotorInformationFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorInformationFault2() As String
            Get
                Return ResourceManager.GetString("MotorInformationFault2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorInformationFault2Message() As String
            Get
                Return ResourceManager.GetString("MotorInformationFault2Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorInformationFaultMessage() As String
            Get
                Return ResourceManager.GetString("MotorInformationFaultMessage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorNameLabel() As String
            Get
                Return ResourceManager.GetString("MotorNameLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property MotorNameLabel2() As String
            Get
                Return ResourceManager.GetString("MotorNameLabel2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property OpenWaveFileDialogTitle() As String
            Get
                Return ResourceManager.GetString("OpenWaveFileDialogTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault2() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault2Message() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault2Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault3() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault3Message() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault3Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault4() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault4Message() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault4Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault5() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault5", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFault5Message() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFault5Message", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property ParameterSettingFaultMessage() As String
            Get
                Return ResourceManager.GetString("ParameterSettingFaultMessage", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PeakGainLabel() As String
            Get
                Return ResourceManager.GetString("PeakGainLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property PhaseMarginLabel() As String
            Get
                Return ResourceManager.GetString("PhaseMarginLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass0No4() As String
            Get
                Return ResourceManager.GetString("prNameClass0No4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No0() As String
            Get
                Return ResourceManager.GetString("prNameClass1No0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No1() As String
            Get
                Return ResourceManager.GetString("prNameClass1No1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No10() As String
            Get
                Return ResourceManager.GetString("prNameClass1No10", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No11() As String
            Get
                Return ResourceManager.GetString("prNameClass1No11", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No12() As String
            Get
                Return ResourceManager.GetString("prNameClass1No12", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No13() As String
            Get
                Return ResourceManager.GetString("prNameClass1No13", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No14() As String
            Get
                Return ResourceManager.GetString("prNameClass1No14", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No15() As String
            Get
                Return ResourceManager.GetString("prNameClass1No15", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No16() As String
            Get
                Return ResourceManager.GetString("prNameClass1No16", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No17() As String
            Get
                Return ResourceManager.GetString("prNameClass1No17", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No18() As String
            Get
                Return ResourceManager.GetString("prNameClass1No18", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No19() As String
            Get
                Return ResourceManager.GetString("prNameClass1No19", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No2() As String
            Get
                Return ResourceManager.GetString("prNameClass1No2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No3() As String
            Get
                Return ResourceManager.GetString("prNameClass1No3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No4() As String
            Get
                Return ResourceManager.GetString("prNameClass1No4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No5() As String
            Get
                Return ResourceManager.GetString("prNameClass1No5", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No6() As String
            Get
                Return ResourceManager.GetString("prNameClass1No6", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No7() As String
            Get
                Return ResourceManager.GetString("prNameClass1No7", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No8() As String
            Get
                Return ResourceManager.GetString("prNameClass1No8", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass1No9() As String
            Get
                Return ResourceManager.GetString("prNameClass1No9", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No1() As String
            Get
                Return ResourceManager.GetString("prNameClass2No1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No10() As String
            Get
                Return ResourceManager.GetString("prNameClass2No10", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No11() As String
            Get
                Return ResourceManager.GetString("prNameClass2No11", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No12() As String
            Get
                Return ResourceManager.GetString("prNameClass2No12", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No14() As String
            Get
                Return ResourceManager.GetString("prNameClass2No14", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No15() As String
            Get
                Return ResourceManager.GetString("prNameClass2No15", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No16() As String
            Get
                Return ResourceManager.GetString("prNameClass2No16", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No17() As String
            Get
                Return ResourceManager.GetString("prNameClass2No17", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No18() As String
            Get
                Return ResourceManager.GetString("prNameClass2No18", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No19() As String
            Get
                Return ResourceManager.GetString("prNameClass2No19", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No2() As String
            Get
                Return ResourceManager.GetString("prNameClass2No2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No20() As String
            Get
                Return ResourceManager.GetString("prNameClass2No20", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No21() As String
            Get
                Return ResourceManager.GetString("prNameClass2No21", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No22() As String
            Get
                Return ResourceManager.GetString("prNameClass2No22", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No23() As String
            Get
                Return ResourceManager.GetString("prNameClass2No23", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No3() As String
            Get
                Return ResourceManager.GetString("prNameClass2No3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No4() As String
            Get
                Return ResourceManager.GetString("prNameClass2No4", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No5() As String
            Get
                Return ResourceManager.GetString("prNameClass2No5", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No6() As String
            Get
                Return ResourceManager.GetString("prNameClass2No6", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No7() As String
            Get
                Return ResourceManager.GetString("prNameClass2No7", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No8() As String
            Get
                Return ResourceManager.GetString("prNameClass2No8", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property prNameClass2No9() As String
            Get
                Return ResourceManager.GetString("prNameClass2No9", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SamplingTimeLabel() As String
            Get
                Return ResourceManager.GetString("SamplingTimeLabel", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SimulationFFTGainMarginFault() As String
            Get
                Return ResourceManager.GetString("SimulationFFTGainMarginFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SimulationPhaseMarginFault() As String
            Get
                Return ResourceManager.GetString("SimulationPhaseMarginFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property SimulationSettlingTimeFault() As String
            Get
                Return ResourceManager.GetString("SimulationSettlingTimeFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataGraphTitle() As String
            Get
                Return ResourceManager.GetString("WaveDataGraphTitle", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameMeasureCh0() As String
            Get
                Return ResourceManager.GetString("WaveDataNameMeasureCh0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameMeasureCh1() As String
            Get
                Return ResourceManager.GetString("WaveDataNameMeasureCh1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameMeasureCh2() As String
            Get
                Return ResourceManager.GetString("WaveDataNameMeasureCh2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameMeasureCh3() As String
            Get
                Return ResourceManager.GetString("WaveDataNameMeasureCh3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameSimulationCh0() As String
            Get
                Return ResourceManager.GetString("WaveDataNameSimulationCh0", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameSimulationCh1() As String
            Get
                Return ResourceManager.GetString("WaveDataNameSimulationCh1", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameSimulationCh2() As String
            Get
                Return ResourceManager.GetString("WaveDataNameSimulationCh2", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveDataNameSimulationCh3() As String
            Get
                Return ResourceManager.GetString("WaveDataNameSimulationCh3", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveGraphFileCantOpen() As String
            Get
                Return ResourceManager.GetString("WaveGraphFileCantOpen", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveGraphFileSelectFault() As String
            Get
                Return ResourceManager.GetString("WaveGraphFileSelectFault", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveGraphXAxisName() As String
            Get
                Return ResourceManager.GetString("WaveGraphXAxisName", resourceCulture)
            End Get
        End Property
        
        Friend ReadOnly Property WaveGraphYAxisName() As String
            Get
                Return ResourceManager.GetString("WaveGraphYAxisName", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
