Option Strict On
Option Explicit On


Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Display() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Display", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Error() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Error_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Error_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Filter() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Filter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Hifn3() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Hifn3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Item() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Item", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Max() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Max", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Max_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Max_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Min() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Min", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Min_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Min_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_ms() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_ms", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Obsrv() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Obsrv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_ObsrvRef() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_ObsrvRef", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_ObsrvRef_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_ObsrvRef_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Ref() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Ref", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Setting() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Setting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Singletrigger() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Singletrigger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Slope() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Slope", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_SubCondition() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_SubCondition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Time() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Time", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_triggerCondition() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_triggerCondition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_triggerDataAverage() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_triggerDataAverage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_triggerLevel() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_triggerLevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_triggerObject() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_triggerObject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_triggerPlace() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_triggerPlace", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Unit() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Unit_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Unit_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Value() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Value_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Value_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_ChannelNumOver() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_ChannelNumOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_DegitalShingouOver() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_DegitalShingouOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_ShingouNo() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_ShingouNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_ShingouSize() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_ShingouSize", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_ShingouSizeOver() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_ShingouSizeOver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_SokuteiKouho() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKouho", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_ChkBaud_Port() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_ChkBaud_Port", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_Exec_CantCommunication() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_Exec_CantCommunication_Usb() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication_Usb", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_Exec_CantCommunication_Wifi() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication_Wifi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_Exec_connect() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_Exec_connect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHanTei_FrmHanTei_Exec_Test() As String
            Get
                Return ResourceManager.GetString("FrmHanTei_FrmHanTei_Exec_Test", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmHantei_FrmHantei_LblPort_Unit() As String
            Get
                Return ResourceManager.GetString("FrmHantei_FrmHantei_LblPort_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran_FrmIchiran_FrmIchiran_Load_No() As String
            Get
                Return ResourceManager.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran_FrmIchiran_FrmIchiran_Load_Param() As String
            Get
                Return ResourceManager.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran_FrmIchiran_FrmIchiran_Load_Param16List() As String
            Get
                Return ResourceManager.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Param16List", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran_FrmIchiran_FrmIchiran_Load_Value() As String
            Get
                Return ResourceManager.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran32_FrmIchiran32_FrmIchiran32_Load_Param() As String
            Get
                Return ResourceManager.GetString("FrmIchiran32_FrmIchiran32_FrmIchiran32_Load_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmIchiran32_FrmIchiran32_FrmIchiran32_Load_Param32List() As String
            Get
                Return ResourceManager.GetString("FrmIchiran32_FrmIchiran32_FrmIchiran32_Load_Param32List", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfCopy_FrmLzfCopy_CopyFile_end() As String
            Get
                Return ResourceManager.GetString("FrmLzfCopy_FrmLzfCopy_CopyFile_end", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfCopy_FrmLzfCopy_CopyFile_File() As String
            Get
                Return ResourceManager.GetString("FrmLzfCopy_FrmLzfCopy_CopyFile_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfCopy_FrmLzfCopy_Execute_ReadFail() As String
            Get
                Return ResourceManager.GetString("FrmLzfCopy_FrmLzfCopy_Execute_ReadFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_AppData() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_AppData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_def() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_def", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_idt() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_idt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_img() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_img", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_ini() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_ini", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_MyDocu() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_MyDocu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_prm() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_prm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_wgd() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_CmdExec_Click_wgd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_Execute_Inst() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_Execute_Inst", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfDataInst_FrmLzfDataInst_Execute_Path() As String
            Get
                Return ResourceManager.GetString("FrmLzfDataInst_FrmLzfDataInst_Execute_Path", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfOverWrite_FrmLzfOverWrite_Execute_data() As String
            Get
                Return ResourceManager.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_data", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfOverWrite_FrmLzfOverWrite_Execute_File() As String
            Get
                Return ResourceManager.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmLzfOverWrite_FrmLzfOverWrite_Execute_Size() As String
            Get
                Return ResourceManager.GetString("FrmLzfOverWrite_FrmLzfOverWrite_Execute_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMenu_FrmMenu_Load_Moni() As String
            Get
                Return ResourceManager.GetString("FrmMenu_FrmMenu_Load_Moni", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMenu_FrmMenu_Load_Param() As String
            Get
                Return ResourceManager.GetString("FrmMenu_FrmMenu_Load_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMenu_FrmMenu_Load_Pos1() As String
            Get
                Return ResourceManager.GetString("FrmMenu_FrmMenu_Load_Pos1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMenu_FrmMenu_Load_Pos2() As String
            Get
                Return ResourceManager.GetString("FrmMenu_FrmMenu_Load_Pos2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmModel_FrmModel_CmdOk_Click_SelectModel() As String
            Get
                Return ResourceManager.GetString("FrmModel_FrmModel_CmdOk_Click_SelectModel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmModel_FrmModel_CmdOk_Click_SetModel() As String
            Get
                Return ResourceManager.GetString("FrmModel_FrmModel_CmdOk_Click_SetModel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmModel_FrmModel_FrmModel_Load_Select() As String
            Get
                Return ResourceManager.GetString("FrmModel_FrmModel_FrmModel_Load_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_CmdBatClr_Click_Clear() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_CmdBatClr_Click_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_CmdBatClr_Click_Q() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_CmdBatClr_Click_Q", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_CmdClr_Click_Clear() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_CmdClr_Click_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_ABS() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_ABS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_FullClose() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_FullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_IO1() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_IO1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_IO2() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_IO2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_Load() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_Load", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Const_PLS() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Const_PLS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_FrmMoni_Load_DispABS() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispABS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_FrmMoni_Load_DispFull() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispFull", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_FrmMoni_Load_DispIO() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispIO", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_FrmMoni_Load_DispLoad() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispLoad", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_FrmMoni_Load_DispPulse() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispPulse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Timer1_Tick_moni() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Timer1_Tick_moni", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMoni_FrmMoni_Timer1_Tick_occupied() As String
            Get
                Return ResourceManager.GetString("FrmMoni_FrmMoni_Timer1_Tick_occupied", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AI_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AI_PinNameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AI_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AI_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AI_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AI_PinSignHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AI_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AI_UnitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AI_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AI_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AllFileNG() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AllFileNG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_Amp() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_Amp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AO_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AO_PinNameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AO_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AO_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_AO_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_AO_PinSignHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CmdMode_AmpReset() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CmdMode_AmpReset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CmdMode_Output() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CmdMode_Output", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CmdZphaseShift_ChkWriteMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_ChkWriteMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CmdZphaseShift_NextIndicationMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_NextIndicationMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CmdZphaseShift_RcvErrorMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CmdZphaseShift_RcvErrorMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CN8State0108_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CN8State0108_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CN8State0108_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CN8State0108_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_CreateFileError() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_CreateFileError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DI_ConnectorHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DI_ConnectorHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DI_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DI_PinNameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DI_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DI_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DI_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DI_PinSignHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_ConnectorHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_ConnectorHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_CountHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_CountHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_PinNameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_PinSignHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_UnitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_DO_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_DO_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_dvgPinData_PinSetError_Msg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_dvgPinData_PinSetError_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ETC_CountHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ETC_CountHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ETC_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ETC_UnitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ETC_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ETC_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_EtcTemperature_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_EtcTemperature_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_EtcTemperature_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_EtcTemperature_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_EtcVoltage_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_EtcVoltage_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_EtcVoltage_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_EtcVoltage_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_ExtMonitorData() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_ExtMonitorData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_FileKindNG() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_FileKindNG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_FileSeriesNG() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_FileSeriesNG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HeaderName() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HeaderName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HeaderName0() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HeaderName0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HeaderName1() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HeaderName1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HeaderName2() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HeaderName2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HeaderName3() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HeaderName3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow1_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow1_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow1_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow1_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow2_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow2_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow2_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow2_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow3_Name() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow3_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HighLow3_Unit() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HighLow3_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HomeOffset_ExclusionError_Msg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HomeOffset_ExclusionError_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_HomeOffset_NextIndicationMsg() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_HomeOffset_NextIndicationMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LI_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LI_PinNameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LI_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LI_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LI_PinSignHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LI_PinSignHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmMonitor_FrmMonitor_LO_PinNameHeader() As String
            Get
                Return ResourceManager.GetString("FrmMonitor_FrmMonitor_LO_PinNameHeader", resourceCulture)
            End Get
        End Property

    End Class
End Namespace
