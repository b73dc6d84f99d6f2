Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2ExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2ExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditorDisableError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditorDisableError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditorExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditorExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockMonitorExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockMonitorExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Cancel() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Close() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Close", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_DefFileError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_DefFileError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosis() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosisExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosisExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosisNotCompatible() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_DeteriorationDiagnosisNotCompatible", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAadj() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAadj", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAlm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAlm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForAssign", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockEditor2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForBlockMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForControlMode() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForControlMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForDeteriorationDiagnosis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFFT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForFitGain", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGadj", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGraph() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForGraph", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMotorAutoSetup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForMppeInfoCopy", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForNotControlMode() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForNotControlMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForObjectMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForPara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForProgramableMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForProgramableMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForRtexCom", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSpsr() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSpsr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSelretia() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForSelretia", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ExclusionErrorForWizard", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FFT() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FFT_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFT_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FFTExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FFTExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FitGain() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGain", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FitGainDisableError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainDisableError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FitGainExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_FitGainMotorTypeError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_FitGainMotorTypeError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Gadj() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Gadj", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_GadjExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_GadjExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Gantry() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Gantry", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Gantry_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Gantry_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_GantryExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_GantryExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Graph() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Graph", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Graph_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Graph_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_GraphExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_GraphExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Monitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Monitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Monitor_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Monitor_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MonitorExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MonitorExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetup() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupNotRequiredParameterError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MotorAutoSetupNotRequiredParameterError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopy() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopy", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopyExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopyExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopyNotCompatible() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_MppeInfoCopyNotCompatible", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_NotOpen() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_NotOpen", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ObjectMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ObjectMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ObjectMonitorExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ObjectMonitorExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Para() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Para", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Para_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Para_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ParaExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ParaExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ProgramableMonitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ProgramableMonitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ProgramableMonitorExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ProgramableMonitorExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_RtexCom() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_RtexCom", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_RtexCom_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_RtexCom_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_RtexComExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_RtexComExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Select() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Spsr() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Spsr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_SpsrExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_SpsrExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Selretia() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Selretia", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_SelretiaExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_SelretiaExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Trbl() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Trbl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_TrblExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_TrblExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_TrialRunDisableError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_TrialRunDisableError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Used() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Used", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Wizard() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Wizard", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Wizard_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Wizard_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_ZphaseSearchDisableError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_ZphaseSearchDisableError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_Panaterm_FormClosing_Exit() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_Panaterm_FormClosing_Exit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_Panaterm_Shown_Mess() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_Panaterm_Shown_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_Panaterm_Shown_Title() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_Panaterm_Shown_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_Axis() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_Befined() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_Befined", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_COM() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_COM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_COM_USB() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_COM_USB", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_COM_WIFI() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_COM_WIFI", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_Notuse() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_Notuse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_UpdCaption_Series() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_UpdCaption_Series", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Param16Bit() As String
            Get
                Return ResourceManager.GetString("Param16Bit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Param32Bit() As String
            Get
                Return ResourceManager.GetString("Param32Bit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParameterReception() As String
            Get
                Return ResourceManager.GetString("ParameterReception", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ParamGLB_ParaYBit() As String
            Get
                Return ResourceManager.GetString("ParamGLB_ParaYBit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PdfOpenErrorForNotInstall() As String
            Get
                Return ResourceManager.GetString("PdfOpenErrorForNotInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Peke() As String
            Get
                Return ResourceManager.GetString("Peke", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pentagon1() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("pentagon1", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property pentagon2() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("pentagon2", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property pentagon3() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("pentagon3", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property PinCodeWarning() As String
            Get
                Return ResourceManager.GetString("PinCodeWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_LoadDefaultPara_Nofile() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_LoadDefaultPara_Read() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_LoadDefaultPara_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_LoadDefaultPara_Reading() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_LoadDefaultPara_Reading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_16Para() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_16Para", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_AlarmName_Size() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_AlarmName_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_ErrorCD() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_ErrorCD", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_ErrorInformation() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_ErrorInformation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Group() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Group", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Hist() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Hist", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Name() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_NoData() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_NoData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Now() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Now", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_NowHappendError() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_NowHappendError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_NowHappendWarning() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_NowHappendWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Number() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_OnceAhead() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_OnceAhead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Para() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Para", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_PastErrorHistory() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_PastErrorHistory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_PowerOnTimeh() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_PowerOnTimeh", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_PrintDateColon() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_PrintDateColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_PrintFail() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_PrintFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_ProtectFunction() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_ProtectFunction", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_SerialNoColon() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_SerialNoColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Setting() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Setting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_ThreeAhead() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_ThreeAhead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_TwiceAhead() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_TwiceAhead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_Print_Unit() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_Print_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_PrintPage_AlarmList() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_PrintPage_AlarmList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_PrintPage_PramList() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_PrintPage_PramList", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_ReadParam_16posReceiv() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_ReadParam_16posReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_ReadParam_32PosReceiv() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_ReadParam_32PosReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_ReadParam_StepReceiv() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_ReadParam_StepReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT_ReadParam_TransFail() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT_ReadParam_TransFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT32_Print_32Param() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT32_Print_32Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT32_Print_Number() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT32_Print_Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_PMT32_Print_Setting() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_PMT32_Print_Setting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pmt_pmt_Print_Comment_Size() As String
            Get
                Return ResourceManager.GetString("pmt_pmt_Print_Comment_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_CngPmtVal_InWrite() As String
            Get
                Return ResourceManager.GetString("pop_pop_CngPmtVal_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_CngPmtVal_Write() As String
            Get
                Return ResourceManager.GetString("pop_pop_CngPmtVal_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_CngPmtVal32_InWrite() As String
            Get
                Return ResourceManager.GetString("pop_pop_CngPmtVal32_InWrite", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
