Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdCancel_Click_OKClick() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdCancel_Click_OKClick", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdCancel_Click_Selecting() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdCancel_Click_Selecting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdCancel_Click_Selection() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdCancel_Click_Selection", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdOk_Click_ChangeAxis() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdOk_Click_ChangeAxis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdOk_Click_changeID() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdOk_Click_changeID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdOk_Click_DefaultRead() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdOk_Click_DefaultRead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdOk_Click_NotCommunication() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdOk_Click_NotCommunication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdOk_Click_ReadPresetParameter() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdOk_Click_ReadPresetParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_Set232Axis_ChangeID() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_Set232Axis_ChangeID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_Set232Axis_NotCommunication() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_Set232Axis_NotCommunication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_BasicFile() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_BasicFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_CantConne() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_CantConne", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_ID() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_ID", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_Model() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_Model", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_Noparameter() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_Noparameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_Nopositioing() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_Nopositioing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_parameter() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_parameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_positioning() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_positioning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_presetfile() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_presetfile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_Reading() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_Reading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_Search() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_Search", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_SetModel_SettingModel() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_SetModel_SettingModel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBatteryRefresh_FrmBatteryRefresh_Finish_Msg() As String
            Get
                Return ResourceManager.GetString("FrmBatteryRefresh_FrmBatteryRefresh_Finish_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBatteryRefresh_FrmBatteryRefresh_SendCommandChk() As String
            Get
                Return ResourceManager.GetString("FrmBatteryRefresh_FrmBatteryRefresh_SendCommandChk", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBatteryRefresh_FrmBatteryRefresh_SendCommandErr() As String
            Get
                Return ResourceManager.GetString("FrmBatteryRefresh_FrmBatteryRefresh_SendCommandErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockCParaIN_FrmBlockCParaIN_ArgumentHeader() As String
            Get
                Return ResourceManager.GetString("FrmBlockCParaIN_FrmBlockCParaIN_ArgumentHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockCSetIN_FrmBlockCSetIN_BitHeader() As String
            Get
                Return ResourceManager.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockCSetIN_FrmBlockCSetIN_NameHeader() As String
            Get
                Return ResourceManager.GetString("FrmBlockCSetIN_FrmBlockCSetIN_NameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockEditor_FrmBlockEditor_NotDefinedError() As String
            Get
                Return ResourceManager.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockEditor_FrmBlockEditor_NotDefinedSetting() As String
            Get
                Return ResourceManager.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedSetting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockEditor_FrmBlockEditor_NotSet() As String
            Get
                Return ResourceManager.GetString("FrmBlockEditor_FrmBlockEditor_NotSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockEditor_FrmBlockEditor_UnusualCommandError() As String
            Get
                Return ResourceManager.GetString("FrmBlockEditor_FrmBlockEditor_UnusualCommandError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockEditor_FrmBlockEditor_UnusualError() As String
            Get
                Return ResourceManager.GetString("FrmBlockEditor_FrmBlockEditor_UnusualError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockIN_Block_Text() As String
            Get
                Return ResourceManager.GetString("FrmBlockIN_Block_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockIN_Proglamable_Text() As String
            Get
                Return ResourceManager.GetString("FrmBlockIN_Proglamable_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmBlockMonitor_FrmBlockMonitor_ReceveBlockNoErr() As String
            Get
                Return ResourceManager.GetString("FrmBlockMonitor_FrmBlockMonitor_ReceveBlockNoErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmConnectMode_FrmConnectMode_IP_Check() As String
            Get
                Return ResourceManager.GetString("FrmConnectMode_FrmConnectMode_IP_Check", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_DeteriorationDiagnosisHeader() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_DeteriorationDiagnosisHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_grbInertiaText() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_grbInertiaText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_grbSettingText() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_grbSettingText", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_grbTorqueText_Thrust() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_grbTorqueText_Thrust", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_grbTorqueText_Torque() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_grbTorqueText_Torque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_rbtnDisabled() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_rbtnDisabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_rbtnEnabled() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_rbtnEnabled", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_RcvDiagnosis_Failure_Msg() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_RcvDiagnosis_Failure_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Failure_Msg() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Failure_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Msg() As String
            Get
                Return ResourceManager.GetString("FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPS() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPSU() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_CompWriteEEPSU", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPS() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPSU() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_InWriteEEPSU", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_WriteEEP() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_Exec_checkRange() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_Exec_checkRange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_Exec_checkRange32() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_Exec_checkRange32", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmEEP_FrmEEP_Exec_NoChange() As String
            Get
                Return ResourceManager.GetString("FrmEEP_FrmEEP_Exec_NoChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_BtnYomiKomi_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_BtnYomiKomi_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_dip() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_dip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_peak() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ChkPeak_CheckStateChanged_peak", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_GGD_XTitle() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_GGD_XTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_GGD_Ytitle1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_GGD_Ytitle1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_GGD_Ytitle2() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_GGD_Ytitle2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_HanKyou() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_HanKyou", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_Kyou() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_Kyou", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblAmp_Unit_0() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblAmp_Unit_0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblAmp_Unit_1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblAmp_Unit_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblCovFrq_Unit() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblCovFrq_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblFce_OFF() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblFce_OFF", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblFce_ON() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblFce_ON", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblFrq_Unit() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblFrq_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblGin_Unit() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblGin_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblOff_Unit_0() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblOff_Unit_0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblOff_Unit_1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblOff_Unit_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LblPas_Unit() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LblPas_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LogData_InputFFT() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LogData_InputFFT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LogData_OutputFFT() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LogData_OutputFFT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_LogData_WaveData() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_LogData_WaveData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHenSyuComment_Click_Comment() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHenSyuComment_Click_save() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonCnd_Click_Comment() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonCnd_Click_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonCnd_Click_Save() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonCnd_Click_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonPrm_Click_Comment() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonPrm_Click_Save() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuHoZonPrm_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuInSatu_Click_Print() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuInSatu_Click_Print", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuYomiKomiCnd_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuYomiKomiCnd_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuYomiKomiDat_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuYomiKomiDat_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuYomiKomiIdt_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuYomiKomiIdt_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_MnuYomiKomiPrm_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_MnuYomiKomiPrm_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_No() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_PGD_XTitle() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_PGD_XTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_PGD_Ytitle1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_PGD_Ytitle1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_PGD_Ytitle2() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_PGD_Ytitle2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ReadBuf() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ReadBuf", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ReadData_different() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ReadData_different", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ReadData_FailRead() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ReadData_FailRead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ReadData_FailSampling() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ReadData_FailSampling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_ReadData_Read() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_ReadData_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_Amplitude() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_Amplitude", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_Frequency() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_Frequency", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_FullCloseOFF() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseOFF", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_FullCloseON() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseON", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_Offset() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_Offset_1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_SampleRate() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_RefreshGrid_SampleRate_1() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_WriteData_FailWrite() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_WriteData_FailWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFT_FrmFFT_WriteData_save() As String
            Get
                Return ResourceManager.GetString("FrmFFT_FrmFFT_WriteData_save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_CmdZiKkou_Click_Request() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_CmdZiKkou_Click_Request", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_CmdZiKkou_Click_Start() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_CmdZiKkou_Click_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_MakeKaiseki_Send() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_MakeKaiseki_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_TimDatPol_Tick_KUROKaiseki() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_KUROKaiseki", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_TimDatPol_Tick_request() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_request", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_TimDatPol_Tick_SIROKaiseki() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_SIROKaiseki", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFFTGain_FrmFFTGain_TimDatPol_Tick_Start() As String
            Get
                Return ResourceManager.GetString("FrmFFTGain_FrmFFTGain_TimDatPol_Tick_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepBack_Caution() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepBack_Caution", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepBack_STEP3() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepBack_STEP3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_End() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_End", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_Step2_SkipMsg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_Step2_SkipMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_Step3_SkipMsg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_Step3_SkipMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_Step4_EndMsg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_Step4_EndMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_Stop() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_BtnStepNext_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_BtnStepNext_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Chart1_AxisX_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Chart1_AxisX_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Chart1_Point_Tooltip() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Chart1_Point_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Chart1_Range_Tooltip() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Chart1_Range_Tooltip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Chart2_AxisX_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Chart2_AxisX_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Close_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Close_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdFitGain_Reset_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdFitGain_Reset_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdFitGain_Restart_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdFitGain_Restart_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdFitGain_Start() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdFitGain_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdFitGain_Stop() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdFitGain_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetry_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetry_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetry_Start() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetry_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetry_Stop() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetry_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetry_Unavailable_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetry_Unavailable_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetryAll_End() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetryAll_End", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetryAll_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetryAll_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetryAll_Start() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetryAll_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_CmdRetryAll_Stop() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_CmdRetryAll_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_dgvFitGainMap_DOWN() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_dgvFitGainMap_DOWN", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
