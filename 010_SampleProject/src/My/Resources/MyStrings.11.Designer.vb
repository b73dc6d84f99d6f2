Option Strict On
Option Explicit On

Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property ModPop_ModPop_POP_POP_ChkExtent16_ParamVal() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_POP_ChkExtent16_ParamVal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_SetStat_Def() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_SetStat_Def", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_SetStat_FromAMP() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_SetStat_FromAMP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_SetStat_FromFile() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_SetStat_FromFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_SetStat_FromInit() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_SetStat_FromInit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_SetStat_FromRTEX() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_SetStat_FromRTEX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitPrint_Param() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitPrint_Setting() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Setting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Acc() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Acc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Block() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Block", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Comment() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Dec() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Dec", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Mode() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Mode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Number() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_PosTime() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_PosTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_InitStep_Speed() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Speed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_PrintPagePrm16_16List() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_PrintPagePrm16_16List", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_PrintPagePrm32_32List() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_PrintPagePrm32_32List", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_PrintPageStp_ListStep() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_PrintPageStp_ListStep", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPopPrn_ModPopPrn_POP_PrintParam_PrintFail() As String
            Get
                Return ResourceManager.GetString("ModPopPrn_ModPopPrn_POP_PrintParam_PrintFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_485Error() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_485Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_Fail() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_NotSrvReadyError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_NotSrvReadyError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_OtherSrvOnError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_OtherSrvOnError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_OtherUsedError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_OtherUsedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_Selretia485Error() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_Selretia485Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_SelretiaCmdError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_SelretiaCmdError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_SelretiaModeError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_SelretiaModeError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_SelretiaMoveingError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_SelretiaMoveingError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msd_cmd_msd_cmd_SelretiaOtherUsedError() As String
            Get
                Return ResourceManager.GetString("msd_cmd_msd_cmd_SelretiaOtherUsedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_EEPWrite() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_EEPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_Lock_Fail() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_Lock_Mess() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_Lock_Title() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_Lock_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_CMPWrite() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_CMPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_InWrite() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvGPPara_32_ReceivPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPPara_32_ReceivPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaBE_32_ReceivPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaBE_32_ReceivPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaData_32_Axis() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaData_32_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_CMD_MSDA_CMD_MSDA_RecvPop16_StatMsg() As String
            Get
                Return ResourceManager.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPop16_StatMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_CMD_MSDA_CMD_MSDA_RecvPop32_StatMsg() As String
            Get
                Return ResourceManager.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPop32_StatMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_CMD_MSDA_CMD_MSDA_RecvPopStep_StatMsg() As String
            Get
                Return ResourceManager.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPopStep_StatMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvSystemPara_32_ReceivPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemPara_32_ReceivPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvSystemPara_Recive() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemPara_Recive", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_32_Axis() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_32_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_Axis() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_32_ReceivPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_32_ReceivPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_Recive() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserPara_Recive", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_32_Axis() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_32_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_Axis() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_Page() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_Page", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendGPPara_32_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendGPPara_32_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendPop16_SecdPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPop16_SecdPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendPop32_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPop32_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendPopParam16Ext_SendNo() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPopParam16Ext_SendNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendPopParam16Ext_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPopParam16Ext_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendPopStep_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPopStep_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_32_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_32_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_Send() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendSystemPara_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_32_SendPage() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_32_SendPage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Send() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Block() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Block", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_DataBlock() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_DataBlock", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveError() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReTry() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReTry", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Time() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_Time", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_SysWrite() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_SysWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_voltWrite() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_voltWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA_cmd_MSDA_cmd_WriteModel() As String
            Get
                Return ResourceManager.GetString("MSDA_cmd_MSDA_cmd_WriteModel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MSDA6_cmd_MSDA_cmd6_MSDA6_VerExt_Fail() As String
            Get
                Return ResourceManager.GetString("MSDA6_cmd_MSDA_cmd6_MSDA6_VerExt_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdX_cmd_msdX_cmd_CommError() As String
            Get
                Return ResourceManager.GetString("msdX_cmd_msdX_cmd_CommError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eeprom_CMPWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_CMPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eeprom_InWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eepromobj_CMPWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromobj_CMPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eepromobj_InWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromobj_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_CMPWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_CMPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_InWrite() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eepromsys_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_CMPReceiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_CMPReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_InReceiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_InReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_SysPara() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvSystemPara_SysPara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_CMPReceiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_CMPReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_InReceiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_InReceiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_Receiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_Receiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_UserPara() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_RecvUserPara_UserPara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_SendSystemPara_CMPTrans() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_SendSystemPara_CMPTrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_SendSystemPara_InTrans() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_SendSystemPara_InTrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_SendUserPara_CMPTrans() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_SendUserPara_CMPTrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_SendUserPara_InTrans() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_SendUserPara_InTrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Byte() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Byte", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Data() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Data", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Receiv() As String
            Get
                Return ResourceManager.GetString("msdZ_cmd_msdZ_cmd_MSDZ_trans_graph_Receiv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MsgBox_Title_Def() As String
            Get
                Return ResourceManager.GetString("MsgBox_Title_Def", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property No() As String
            Get
                Return ResourceManager.GetString("No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotDefinedName() As String
            Get
                Return ResourceManager.GetString("NotDefinedName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property NotSaved() As String
            Get
                Return ResourceManager.GetString("NotSaved", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Number() As String
            Get
                Return ResourceManager.GetString("Number", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectDataFailed() As String
            Get
                Return ResourceManager.GetString("ObjectDataFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectReception() As String
            Get
                Return ResourceManager.GetString("ObjectReception", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectSelectWritingCompleted() As String
            Get
                Return ResourceManager.GetString("ObjectSelectWritingCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ObjectValue() As String
            Get
                Return ResourceManager.GetString("ObjectValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property OboeGaki() As String
            Get
                Return ResourceManager.GetString("OboeGaki", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Activate_AtNetworkCom_Check() As String
            Get
                Return ResourceManager.GetString("Panaterm_Activate_AtNetworkCom_Check", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Activate_AtNetworkCom_Check_Msg() As String
            Get
                Return ResourceManager.GetString("Panaterm_Activate_AtNetworkCom_Check_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_AmpResetErrorMsg() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_AmpResetErrorMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_Cap() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_Cap", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_Msg1_Continue() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_Msg1_Continue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_Msg1_Exit() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_Msg1_Exit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_Msg2_Monitor() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_Msg2_Monitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_AmpResetMsgBox_Msg3() As String
            Get
                Return ResourceManager.GetString("Panaterm_AmpResetMsgBox_Msg3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdModel_Click() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdModel_Click", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdModel_Click_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdModel_Click_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdSeries_Click() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdSeries_Click", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdSeries_Click_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdSeries_Click_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdSetuZoku_Click() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdSetuZoku_Click", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdSetuZoku_Click_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdSetuZoku_Click_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdTushin_Click() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdTushin_Click", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_CmdTushin_Click_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_CmdTushin_Click_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_lblComStatus_NG() As String
            Get
                Return ResourceManager.GetString("Panaterm_lblComStatus_NG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_lblComStatus_OK() As String
            Get
                Return ResourceManager.GetString("Panaterm_lblComStatus_OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_lblComStatus_WAIT() As String
            Get
                Return ResourceManager.GetString("Panaterm_lblComStatus_WAIT", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_CheckTcmbSpeed_ErrorMsg() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_CheckTcmbSpeed_ErrorMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_FunctionExecuteError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_FunctionExecuteError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Aadj() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Aadj", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_AadjExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_AadjExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Alm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Alm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Alm_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Alm_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_AlmExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_AlmExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Assign() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Assign", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Assign_Confirm() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Assign_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_AssignExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_AssignExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_Auto() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_Auto", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_AutoExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_AutoExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BatteryRefresh() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BatteryRefresh", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BatteryRefreshExclusionError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BatteryRefreshExclusionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditor() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2DisableError() As String
            Get
                Return ResourceManager.GetString("Panaterm_Panaterm_MnuHyouji_Click_BlockEditor2DisableError", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
