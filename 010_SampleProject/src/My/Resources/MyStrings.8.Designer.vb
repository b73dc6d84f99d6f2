Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmObjectMonitor_NoExtraction_Error_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_NoExtraction_Error_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmObjectMonitor_Online_PhaseCheck_Msg() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_Online_PhaseCheck_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmObjectMonitor_ReadFile_Online_Mess() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_ReadFile_Online_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmObjectMonitor_ReadFile_Online_Title() As String
            Get
                Return ResourceManager.GetString("FrmObjectMonitor_ReadFile_Online_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmObjectParallelItiran_FIL_ParaCompareHeader() As String
            Get
                Return ResourceManager.GetString("FrmObjectParallelItiran_FIL_ParaCompareHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmOdsEEP_Label1_Parameter() As String
            Get
                Return ResourceManager.GetString("FrmOdsEEP_Label1_Parameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_Normal() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_Normal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_NotUse() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_NotUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_Other() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_Other", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_ReadOnly() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_ReadOnly", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_Reset() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_Reset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_DispColorGrid_System() As String
            Get
                Return ResourceManager.GetString("FrmPara_DispColorGrid_System", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_AssortmentHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_AssortmentHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_32_Change() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_32_Change", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_32_Fail() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_32_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_32_InReading() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_32_InReading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_32_InWriting() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_32_InWriting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_32_Writing() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_32_Writing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_Change() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_Change", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_Fail() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_InReading() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_InReading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_InWriting() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_InWriting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_CngPmtVal_Writing() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_CngPmtVal_Writing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_ExtractHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_ExtractHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_FrontProtectHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_FrontProtectHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_IndexNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_IndexNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_Load_CsvFile() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_Load_CsvFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MaxHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MaxHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MinHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MinHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MinMaxHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MinMaxHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuHenSyuComment_Click_Comment() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuHenSyuComment_Click_Send() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuHenSyuComment_Click_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuPrmKiTeiChi_Click_Eliminate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuPrmSelYomiDashi_Click_File() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuPrmSelYomiDashi_Click_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuPrmZyuShin_Click_Eliminate() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_Eliminate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuPrmZyuShin_Click_interrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysEepromKakiKomi_Click_Mess() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysEepromKakiKomi_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_16BitFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_Error() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_GPFailed() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_GPFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_interrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_NeedPass() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_NeedPass", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuSysPrmSouShin_Click_TransferFailed() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_TransferFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_MouseDoubleClick_Err() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_MouseDoubleClick_Err", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_NameHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_NameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_NoFile() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_NoFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_NoHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_NoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_Primal_Check_Msg() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_Primal_Check_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_PS_load_Click_interrupted() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_PS_load_Click_interrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_PS_load_Click_Read() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_PS_load_Click_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TimMsgParaNotSend_Tick_Mess() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TimMsgParaNotSend_Tick_RangeOut() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_RangeOut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TimMsgParaNotSend_Tick_Title() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Mess() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Title() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TreeCsv_NotSelect() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TreeCsv_NotSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TreeCsv_PleaseSelect() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TreeCsv_PleaseSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_TreeCsv_Select() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_TreeCsv_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_UnitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_UpdCaption_Param() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_UpdCaption_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_UpdCaption_Param_MnuEepromKakiKomi_Click_Mess() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_UpdCaption_Param_MnuEepromKakiKomi_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPara_FrmPara_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmPara_FrmPara_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FIL_ParaCompareHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FIL_ParaCompareHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_AssortmentHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_AssortmentHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_FromHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_FromHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_IndexNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_IndexNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_NameHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_NoHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_NoVariation() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_NoVariation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmParaParallelItiran_FrmParaParallelItiran_ToHeader() As String
            Get
                Return ResourceManager.GetString("FrmParaParallelItiran_FrmParaParallelItiran_ToHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPinCode_FrmPinCode_PinCode_Error() As String
            Get
                Return ResourceManager.GetString("FrmPinCode_FrmPinCode_PinCode_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPinCodeSetting_AmpPINCode_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmPinCodeSetting_AmpPINCode_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPinCodeSetting_NewPINCode_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmPinCodeSetting_NewPINCode_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPinCodeSetting_NewPINCode_Write_warning() As String
            Get
                Return ResourceManager.GetString("FrmPinCodeSetting_NewPINCode_Write_warning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPinCodeSetting_Nickname_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmPinCodeSetting_Nickname_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_DispIO1() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_DispIO1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_DispIO2() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_DispIO2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_DispLoad() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_DispLoad", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_DispTarget() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_DispTarget", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_IO1() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_IO1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_IO2() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_IO2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_Load() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_Load", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_FrmPom_Load_Target() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_FrmPom_Load_Target", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblActPos_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblActPos_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblCmdPos_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblCmdPos_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblErr_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblErr_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblFce_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblFce_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblKaisei_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblKaisei_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblLoad_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblLoad_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_LblTrq_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_LblTrq_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_speed_Unit() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_speed_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPom_FrmPom_Timer1_Tick_occupied() As String
            Get
                Return ResourceManager.GetString("FrmPom_FrmPom_Timer1_Tick_occupied", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_CmdOk_Click_Comp() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_CmdOk_Click_Comp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_CmdOk_Click_Finish() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_CmdOk_Click_Finish", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_Exec_NopChange() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_Exec_NopChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_Exec_Range() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_Exec_Range", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam16() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam16", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam32() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam32", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopEEP_FrmPopEEP_PopCheckPoint_PopStep() As String
            Get
                Return ResourceManager.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopStep", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopPrn_FrmPopPrn_CmdOk_Click_adjusted() As String
            Get
                Return ResourceManager.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_adjusted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopPrn_FrmPopPrn_CmdOk_Click_Again() As String
            Get
                Return ResourceManager.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_Again", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPopPrn_FrmPopPrn_CmdOk_Click_Print() As String
            Get
                Return ResourceManager.GetString("FrmPopPrn_FrmPopPrn_CmdOk_Click_Print", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_CmbPort_SelectedIndexChanged_Check() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_CmbPort_SelectedIndexChanged_Check", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_CmbPort_SelectedIndexChanged_PC() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_CmbPort_SelectedIndexChanged_PC", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_CmdCancel_Click_NoCancel() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_CmdCancel_Click_NoCancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_CmdCancel_Click_SelectAMP() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectAMP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_CmdCancel_Click_SelectOK() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectOK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_Ok485_commAMP() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_Ok485_commAMP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPort_FrmPort_Ok485_No485() As String
            Get
                Return ResourceManager.GetString("FrmPort_FrmPort_Ok485_No485", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AlreadyConnected() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AlreadyConnected", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AlreadyUsed() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AlreadyUsed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AmpIP() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AmpIP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AmpNo() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AmpNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AmpProductNo() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AmpProductNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AmpSerialNo() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AmpSerialNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_AmpSeriesName() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_AmpSeriesName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_GetNickNamePara_NG_Msg() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_GetNickNamePara_NG_Title() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_GetNickNamePara_NG_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_Humei() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_Humei", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_MotProductNo() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_MotProductNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_MotSerialNo() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_MotSerialNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_NickName() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_NickName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_PinCodeWarning_Wifi() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_PinCodeWarning_Wifi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_Switching_CommunicationMethod() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_Switching_CommunicationMethod", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPortCom_FrmPortCom_Unsupported() As String
            Get
                Return ResourceManager.GetString("FrmPortCom_FrmPortCom_Unsupported", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_AddFiles_Extention() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_AddFiles_Extention", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Mes() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Mes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Title() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Drive1_SelectedIndexChanged_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_ErrFile() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_ErrFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Exec_Cancel() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Exec_Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Exec_design() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Exec_design", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Exec_Dir() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Exec_Dir", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Exec_Drive() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Exec_Drive", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_Exec_FileType() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_Exec_FileType", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_ListView1_KeyPress_Trial() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_ListView1_KeyPress_Trial", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_LoadName_CantRead() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_LoadName_CantRead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_LoadName_DataGroup() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_LoadName_DataGroup", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_LoadName_definitionFile() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_LoadName_definitionFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_LoadName_Error() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_LoadName_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_LoadName_ReadOut() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_LoadName_ReadOut", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_TimInit_Tick_Select() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_TimInit_Tick_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmPrmSel_FrmPrmSel_TimSearch_Tick_Search() As String
            Get
                Return ResourceManager.GetString("FrmPrmSel_FrmPrmSel_TimSearch_Tick_Search", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmProgMonitor_FrmProgMonitor_ReceveGPMemoryErr() As String
            Get
                Return ResourceManager.GetString("FrmProgMonitor_FrmProgMonitor_ReceveGPMemoryErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRem_FrmRem_Exec_Err() As String
            Get
                Return ResourceManager.GetString("FrmRem_FrmRem_Exec_Err", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRem_FrmRem_Exec_Save() As String
            Get
                Return ResourceManager.GetString("FrmRem_FrmRem_Exec_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRem_FrmRem_TxtCmt_TextChanged_Memo() As String
            Get
                Return ResourceManager.GetString("FrmRem_FrmRem_TxtCmt_TextChanged_Memo", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
