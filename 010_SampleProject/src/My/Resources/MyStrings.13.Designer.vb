Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property pop_pop_CngPmtVal32_Write() As String
            Get
                Return ResourceManager.GetString("pop_pop_CngPmtVal32_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_16posParam() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_16posParam", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_32posParam() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_32posParam", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_Disp16posParam() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_Disp16posParam", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_Disp32posParam() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_Disp32posParam", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_DispStep() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_DispStep", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_FrmPop_Load_Step() As String
            Get
                Return ResourceManager.GetString("pop_pop_FrmPop_Load_Step", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuEepromKakiKomi_Click_Mess() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuEepromKakiKomi_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuEepromKakiKomi_Click_Title() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuEepromKakiKomi_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuHenSyuComment_Click_Mess() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuHenSyuComment_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuHenSyuComment_Click_Title() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuHenSyuComment_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuInSatu_Click_Title() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuInSatu_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmHoZon_Click_CMPWrite() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmHoZon_Click_CMPWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmHoZon_Click_InWrite() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmHoZon_Click_InWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmKiTeiChi_Click_Read() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmKiTeiChi_Click_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmSouShin_Click_16Pos() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmSouShin_Click_16Pos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmSouShin_Click_32Pos() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmSouShin_Click_32Pos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmSouShin_Click_SendFail() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmSouShin_Click_SendFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmSouShin_Click_Step() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmSouShin_Click_Step", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmYomiDashi_Click_PosStepData() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmYomiDashi_Click_PosStepData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmZyuShin_Click_RCV16Pos() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmZyuShin_Click_RCV16Pos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmZyuShin_Click_RCV32Pos() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmZyuShin_Click_RCV32Pos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmZyuShin_Click_RCVStep() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmZyuShin_Click_RCVStep", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_MnuPrmZyuShin_Click_TransFail() As String
            Get
                Return ResourceManager.GetString("pop_pop_MnuPrmZyuShin_Click_TransFail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_RecvPagePmt32_RCV32Pos() As String
            Get
                Return ResourceManager.GetString("pop_pop_RecvPagePmt32_RCV32Pos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_RecvPageStp_StepPara() As String
            Get
                Return ResourceManager.GetString("pop_pop_RecvPageStp_StepPara", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_SendOneStp_CMPChange() As String
            Get
                Return ResourceManager.GetString("pop_pop_SendOneStp_CMPChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_SendOneStp_FailChange() As String
            Get
                Return ResourceManager.GetString("pop_pop_SendOneStp_FailChange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_SendOneStp_InReading() As String
            Get
                Return ResourceManager.GetString("pop_pop_SendOneStp_InReading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_SendOneStp_InWriting() As String
            Get
                Return ResourceManager.GetString("pop_pop_SendOneStp_InWriting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_SendOneStp_Write() As String
            Get
                Return ResourceManager.GetString("pop_pop_SendOneStp_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_TimMsgParaNotSend_Tick_Mess() As String
            Get
                Return ResourceManager.GetString("pop_pop_TimMsgParaNotSend_Tick_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_TimMsgParaNotSend_Tick_Title() As String
            Get
                Return ResourceManager.GetString("pop_pop_TimMsgParaNotSend_Tick_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_TimShowValidAfterBoot_Tick_Mess() As String
            Get
                Return ResourceManager.GetString("pop_pop_TimShowValidAfterBoot_Tick_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property pop_pop_TimShowValidAfterBoot_Tick_Title() As String
            Get
                Return ResourceManager.GetString("pop_pop_TimShowValidAfterBoot_Tick_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PositioningParameter() As String
            Get
                Return ResourceManager.GetString("PositioningParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PRD_PRD_PRD_PrinterReady_Print() As String
            Get
                Return ResourceManager.GetString("PRD_PRD_PRD_PrinterReady_Print", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PRD_PRD_PRD_PrinterReady_UsePrinter() As String
            Get
                Return ResourceManager.GetString("PRD_PRD_PRD_PrinterReady_UsePrinter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintAlarm() As String
            Get
                Return ResourceManager.GetString("PrintAlarm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintCompleted() As String
            Get
                Return ResourceManager.GetString("PrintCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintError() As String
            Get
                Return ResourceManager.GetString("PrintError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintOnPaper() As String
            Get
                Return ResourceManager.GetString("PrintOnPaper", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintParameter() As String
            Get
                Return ResourceManager.GetString("PrintParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property PrintWaveGraphic() As String
            Get
                Return ResourceManager.GetString("PrintWaveGraphic", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadError() As String
            Get
                Return ResourceManager.GetString("ReadError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property readIDTFile() As String
            Get
                Return ResourceManager.GetString("readIDTFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingFailed() As String
            Get
                Return ResourceManager.GetString("ReadingFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadingGraphData() As String
            Get
                Return ResourceManager.GetString("ReadingGraphData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadParameter() As String
            Get
                Return ResourceManager.GetString("ReadParameter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadWaveGraphicData() As String
            Get
                Return ResourceManager.GetString("ReadWaveGraphicData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ReadWaveGraphicFile() As String
            Get
                Return ResourceManager.GetString("ReadWaveGraphicFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RsDmy_RsDmy_LoadRcvBlk_Enter() As String
            Get
                Return ResourceManager.GetString("RsDmy_RsDmy_LoadRcvBlk_Enter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property RsDmy_RsDmy_LoadRcvBlk_Press() As String
            Get
                Return ResourceManager.GetString("RsDmy_RsDmy_LoadRcvBlk_Press", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SaveCommentWithWaveGraphic() As String
            Get
                Return ResourceManager.GetString("SaveCommentWithWaveGraphic", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendComHeartBeat_Connection_NotDefinedError() As String
            Get
                Return ResourceManager.GetString("SendComHeartBeat_Connection_NotDefinedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SendComHeartBeat_Connection_NotDefinedKeikoku() As String
            Get
                Return ResourceManager.GetString("SendComHeartBeat_Connection_NotDefinedKeikoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property series() As String
            Get
                Return ResourceManager.GetString("series", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTrigerError() As String
            Get
                Return ResourceManager.GetString("SetTrigerError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTrigerFailed() As String
            Get
                Return ResourceManager.GetString("SetTrigerFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTrigerFinished() As String
            Get
                Return ResourceManager.GetString("SetTrigerFinished", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SetTrigerInterrupted() As String
            Get
                Return ResourceManager.GetString("SetTrigerInterrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Setuzoku() As String
            Get
                Return ResourceManager.GetString("Setuzoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpActualSpeed() As String
            Get
                Return ResourceManager.GetString("SharpActualSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpBango() As String
            Get
                Return ResourceManager.GetString("SharpBango", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpBlock() As String
            Get
                Return ResourceManager.GetString("SharpBlock", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpFileEnd() As String
            Get
                Return ResourceManager.GetString("SharpFileEnd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpFreq() As String
            Get
                Return ResourceManager.GetString("SharpFreq", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpFullClose() As String
            Get
                Return ResourceManager.GetString("SharpFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpGain() As String
            Get
                Return ResourceManager.GetString("SharpGain", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpGroupMax() As String
            Get
                Return ResourceManager.GetString("SharpGroupMax", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpHensa() As String
            Get
                Return ResourceManager.GetString("SharpHensa", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpIchi() As String
            Get
                Return ResourceManager.GetString("SharpIchi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpIchiGime() As String
            Get
                Return ResourceManager.GetString("SharpIchiGime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpJitusokudo() As String
            Get
                Return ResourceManager.GetString("SharpJitusokudo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpJuncture() As String
            Get
                Return ResourceManager.GetString("SharpJuncture", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpLine() As String
            Get
                Return ResourceManager.GetString("SharpLine", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpMode() As String
            Get
                Return ResourceManager.GetString("SharpMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpNo() As String
            Get
                Return ResourceManager.GetString("SharpNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpNyuryoku() As String
            Get
                Return ResourceManager.GetString("SharpNyuryoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpPhase() As String
            Get
                Return ResourceManager.GetString("SharpPhase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpRawdata() As String
            Get
                Return ResourceManager.GetString("SharpRawdata", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpShireiSokudo() As String
            Get
                Return ResourceManager.GetString("SharpShireiSokudo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpShuturyoku() As String
            Get
                Return ResourceManager.GetString("SharpShuturyoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpSokudoSentaku() As String
            Get
                Return ResourceManager.GetString("SharpSokudoSentaku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpStepGensoku() As String
            Get
                Return ResourceManager.GetString("SharpStepGensoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property SharpTorque() As String
            Get
                Return ResourceManager.GetString("SharpTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property singuru() As String
            Get
                Return ResourceManager.GetString("singuru", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property square() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("square", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property StartAutoTuning() As String
            Get
                Return ResourceManager.GetString("StartAutoTuning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartKaiseki() As String
            Get
                Return ResourceManager.GetString("StartKaiseki", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartMeasure() As String
            Get
                Return ResourceManager.GetString("StartMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_InstallData_data() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_InstallData_data", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_InstallData_NotFinish() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_InstallData_NotFinish", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_InstallData_read() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_InstallData_read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_Main_MSG() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_Main_MSG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_Main_NextKILL() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_Main_NextKILL", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_Main_Title() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_Main_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StartUp_StartUp_Main_WrLog() As String
            Get
                Return ResourceManager.GetString("StartUp_StartUp_Main_WrLog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Step1_0() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Step1_0", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public Shared ReadOnly Property Step1_1() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Step1_1", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public Shared ReadOnly Property Step1_2() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Step1_2", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public Shared ReadOnly Property Step1_3() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Step1_3", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Public Shared ReadOnly Property StrError() As String
            Get
                Return ResourceManager.GetString("StrError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property StrTo() As String
            Get
                Return ResourceManager.GetString("StrTo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString("Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooLarge() As String
            Get
                Return ResourceManager.GetString("TooLarge", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooLargeObject() As String
            Get
                Return ResourceManager.GetString("TooLargeObject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ToolOpenErrorForNotInstall() As String
            Get
                Return ResourceManager.GetString("ToolOpenErrorForNotInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooSmall() As String
            Get
                Return ResourceManager.GetString("TooSmall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TooSmallObject() As String
            Get
                Return ResourceManager.GetString("TooSmallObject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TransferCompleted() As String
            Get
                Return ResourceManager.GetString("TransferCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrigerGetting() As String
            Get
                Return ResourceManager.GetString("TrigerGetting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TrigerSetting() As String
            Get
                Return ResourceManager.GetString("TrigerSetting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TriggerWaiting() As String
            Get
                Return ResourceManager.GetString("TriggerWaiting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TuningCompleted() As String
            Get
                Return ResourceManager.GetString("TuningCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TuningFailed() As String
            Get
                Return ResourceManager.GetString("TuningFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Tuningsucceeded() As String
            Get
                Return ResourceManager.GetString("Tuningsucceeded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Type() As String
            Get
                Return ResourceManager.GetString("Type", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property TypeAndModel() As String
            Get
                Return ResourceManager.GetString("TypeAndModel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property UpdateDate() As String
            Get
                Return ResourceManager.GetString("UpdateDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_DmpAry_noData() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_DmpAry_noData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_IsMemShort_CloseWindow() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_IsMemShort_CloseWindow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_IsMemShort_MemoryShort() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_IsMemShort_MemoryShort", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_IsMemShort_OutOfMemory() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_IsMemShort_OutOfMemory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_ResourceIsShort_MenyAPP() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_ResourceIsShort_MenyAPP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_ResourceIsShort_Shortresources() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_ResourceIsShort_Shortresources", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property uty_uty_UTY_UTY_ErrBox_error() As String
            Get
                Return ResourceManager.GetString("uty_uty_UTY_UTY_ErrBox_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WaveFormGraphic() As String
            Get
                Return ResourceManager.GetString("WaveFormGraphic", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_ActualSpeed() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_ActualSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_CommandedSpeed() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_CommandedSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Cursor1() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Cursor1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Cursor2() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Cursor2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Cursor21() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Cursor21", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_FullClose() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_FullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_InPosition() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_InPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Legend() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Legend", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_MeasuringCondition() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_MeasuringCondition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Memo() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Memo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_ModelDate() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_ModelDate", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_ObsrvWave() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_ObsrvWave", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_PositionError() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_PositionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_RefWave() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_RefWave", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Torque() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Torque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_triggerLevel() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_triggerLevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_triggerNone() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_triggerNone", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_triggerPos() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_triggerPos", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_triggerSlope() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_triggerSlope", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_triggerYes() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_triggerYes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_DrawText_Value() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_DrawText_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property wgd_wgd_Print_Comment_Size() As String
            Get
                Return ResourceManager.GetString("wgd_wgd_Print_Comment_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_WGD_AutoRange_AutoRange() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_WGD_AutoRange_AutoRange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WGD_WGD_WGD_Init_AXISTitle() As String
            Get
                Return ResourceManager.GetString("WGD_WGD_WGD_Init_AXISTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property writeIDTFile() As String
            Get
                Return ResourceManager.GetString("writeIDTFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WriteWaveGraphicData() As String
            Get
                Return ResourceManager.GetString("WriteWaveGraphicData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingEEPROM() As String
            Get
                Return ResourceManager.GetString("WritingEEPROM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingEEPROM_ErrorMsg() As String
            Get
                Return ResourceManager.GetString("WritingEEPROM_ErrorMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WritingGraphicData() As String
            Get
                Return ResourceManager.GetString("WritingGraphicData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property WrongFile() As String
            Get
                Return ResourceManager.GetString("WrongFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Yes() As String
            Get
                Return ResourceManager.GetString("Yes", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property YesToAll() As String
            Get
                Return ResourceManager.GetString("YesToAll", resourceCulture)
            End Get
        End Property
    End Class
End Namespace

Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
