Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_DetectRtexComErr_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_DetectRtexComErr_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_DetectRtexComErr_Title() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_DetectRtexComErr_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_dgvSetting_EnableHeader() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_NG() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_NG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_OK() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_dgvSetting_EnableValue_OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_Mesure_Text_ReStart() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_ReStart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_Mesure_Text_Start() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_Mesure_Text_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_ReStart() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_ReStart", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_Start() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_MnuSokuTei_Text_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_Para_Confirm() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_Para_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Average_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Average_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_RcvRtexComCycle_CmdDelay_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_CmdDelay_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Maxmum_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Maxmum_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Minimum_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_Minimum_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_RcvRtexComCycle_ResDelay_Msg() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_RcvRtexComCycle_ResDelay_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara_Title() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmRtexCom_FrmRtexCom_tpCycle_lblCycleData_Now() As String
            Get
                Return ResourceManager.GetString("FrmRtexCom_FrmRtexCom_tpCycle_lblCycleData_Now", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Close_Click_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Close_Click_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_CmdAdd_Check_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_CmdAdd_Check_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_CmdApp_Click_Comp() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_CmdApp_Click_Comp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_CmdApp_Click_DefTypeName_Max_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_CmdApp_Click_DefTypeName_Max_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_CmdApp_Click_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_CmdApp_Click_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_CmdApp_Series_NotChange() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_CmdApp_Series_NotChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Reference_Dialog_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Reference_Dialog_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Reference_Error_Folder_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Reference_Error_Folder_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Reference_Error_NoSelect_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Reference_Error_NoSelect_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Reference_Error_Series_Msg() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Reference_Error_Series_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSeries_FrmSeries_Series_Set_Title() As String
            Get
                Return ResourceManager.GetString("FrmSeries_FrmSeries_Series_Set_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdCyuuShi_Click_Exit() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdCyuuShi_Click_Exit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_AMP() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_AMP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Comm() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Comm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Exe() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Exe", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Request() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Request", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Start() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_CmdZiKkou_Click_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_KaisekiYouKyu_Error() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_KaisekiYouKyu_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_MakeSokuTei_Send() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_MakeSokuTei_Send", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiMae_Message() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiMae_Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Cancel() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ErrorCode() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ErrorCode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_Auto() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_Auto", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_SrvOn() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_ServoAlarm_SrvOn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Stop() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_SokuTeiYouKyu_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Alarm() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Alarm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Bit() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Bit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_block() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_block", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Byte() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Byte", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_DataCount() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_DataCount", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ErrorCode() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ErrorCode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROInmeasur() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROInmeasur", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROIntrans() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_KUROIntrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Ptr() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Ptr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Receipt() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Receipt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReMeasure() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_request() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_request", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_response() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_response", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReTrans() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_ReTrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROInmeasur() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROInmeasur", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROIntrans() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_SIROIntrans", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Start() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSokuTei_FrmSokuTei_TimDatPol_Tick_succeede() As String
            Get
                Return ResourceManager.GetString("FrmSokuTei_FrmSokuTei_TimDatPol_Tick_succeede", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSpsr_FrmSpsr_Close_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmSpsr_FrmSpsr_Close_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSpsr_FrmSpsr_Search_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSpsr_FrmSpsr_Search_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSpsr_FrmSpsr_SrvOff() As String
            Get
                Return ResourceManager.GetString("FrmSpsr_FrmSpsr_SrvOff", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSpsr_FrmSpsr_SrvOn() As String
            Get
                Return ResourceManager.GetString("FrmSpsr_FrmSpsr_SrvOn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSysCon_FrmSysCon_CmdSavePmt_Click_Para() As String
            Get
                Return ResourceManager.GetString("FrmSysCon_FrmSysCon_CmdSavePmt_Click_Para", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_Area() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_Area", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_Bunrui() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_Bunrui", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Close_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Close_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_End() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_End", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_ErrGet_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_ErrGet_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_ItemName() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_ItemName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_JogCcw_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_JogCcw_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_JogCw_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_JogCw_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_JogValue() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_JogValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_MaxOver() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_MaxOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_MinOver() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_MinOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_Nami() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_Nami", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Next_Error() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Next_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Next_Error_Title() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Next_Error_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_No() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_ProtectItemName() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_ProtectItemName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Reset() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Reset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Reset_Title() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Reset_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Skip_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Skip_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Srvoff_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Srvoff_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Start() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP1_1() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP1_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP1_2() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP1_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP1_3() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP1_3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP2_1() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP2_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP2_2() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP2_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP2_3() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP2_3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP3_1() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP3_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_STEP3_2() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_STEP3_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Step3_Close_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Step3_Close_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_StepMax_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_StepMax_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_StepMin_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_StepMin_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_StepPattern_ErrMsg() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_StepPattern_ErrMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_StepValue() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_StepValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Stop_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Stop_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_Unit() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_Value() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Warning() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Warning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Warning_Title() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Warning_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmSelretia_FrmSelretia_Zero_Faild() As String
            Get
                Return ResourceManager.GetString("FrmSelretia_FrmSelretia_Zero_Faild", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property frmSelretia_FrmSelretia_ZeroValue() As String
            Get
                Return ResourceManager.GetString("frmSelretia_FrmSelretia_ZeroValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Bangou() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Bangou", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_DispComErr() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispComErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_DispErrInfo() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispErrInfo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_DispLife() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispLife", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_DispTurn() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_DispTurn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_ErrInfo() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_ErrInfo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_Life() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_Life", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Load_Turn() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Load_Turn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_MnuRun() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuRun", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_MnuStop() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_MnuStop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Run() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Run", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_FrmTrbl_Stop() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_FrmTrbl_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_KanrenCtrlMode() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_KanrenCtrlMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Koumoku() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Koumoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_LowerLimit() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_LowerLimit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Naiyou() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Naiyou", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Name() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_NowErrInfo() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_NowErrInfo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_NowValue() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_NowValue", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Scaling() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Scaling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Status() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Status", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Unit() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_UpperLimit() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_UpperLimit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmTrbl_FrmTrbl_Value() As String
            Get
                Return ResourceManager.GetString("FrmTrbl_FrmTrbl_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_CsvFile() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_CsvFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_CsvNotSelect() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_CsvNotSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_CsvPleaseSelect() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_CsvPleaseSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_CsvSelect() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_CsvSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_File() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_NotSelect() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_NotSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_PleaseSelect() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_PleaseSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_Select() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmType_FrmType_CmdOk_Click_SelectChange() As String
            Get
                Return ResourceManager.GetString("FrmType_FrmType_CmdOk_Click_SelectChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_AMP() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_AMP", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
