Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColortorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColortorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataActual() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataActual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDatacommandedSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDatacommandedSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataTorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFDataTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinecommanded() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinecommanded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLineposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLineposition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RefLinespeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RefLinespeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinetorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFLinetorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Sampling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_slidePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_slidePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerLevel() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerLevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerMode() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_TriggerMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerposition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerslope() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Triggerslope", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_UnitSampling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_A() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_A", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_B() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_B", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Delay", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Filter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Measuringcount", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Offsettime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Offsettime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_RateTime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_RateTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Singletrigger() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Singletrigger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_slidePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_slidePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggercondition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggercondition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_TriggerLevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerobject", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerposition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER5_Triggerslope", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_DataPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHSTATUS_REFDataPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHVERSION_Ver() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHVERSION_Ver", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_SaveJunctureModel_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_SaveJunctureModel_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_SaveJunctureModel_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property defFileLanguage() As String
            Get
                Return ResourceManager.GetString("defFileLanguage", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_environment() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_environment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_exit() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_exit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_FFTExit() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_FFTExit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_FFTVer() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_FFTVer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_PTMExit() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_PTMExit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property define_define_DLL_Check_PTMVer() As String
            Get
                Return ResourceManager.GetString("define_define_DLL_Check_PTMVer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DisableShow() As String
            Get
                Return ResourceManager.GetString("DisableShow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DrvResetUSB() As String
            Get
                Return ResourceManager.GetString("DrvResetUSB", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DrvResetWifi() As String
            Get
                Return ResourceManager.GetString("DrvResetWifi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EnableShow() As String
            Get
                Return ResourceManager.GetString("EnableShow", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property EncordName() As String
            Get
                Return ResourceManager.GetString("EncordName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtSignalInStatus() As String
            Get
                Return ResourceManager.GetString("ExtSignalInStatus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ExtSignalOutStatus() As String
            Get
                Return ResourceManager.GetString("ExtSignalOutStatus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FailedReadFile() As String
            Get
                Return ResourceManager.GetString("FailedReadFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_csv() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_csv", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_def() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_def", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_fcc() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_fcc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_fcd() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_fcd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_fcp() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_fcp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_fit() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_fit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_idt() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_idt", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_mon() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_mon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_ncp() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_ncp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_obj() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_obj", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_prm() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_prm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_prs() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_prs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_prw() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_prw", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_wgc() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_wgc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_wgd() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_wgd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Fil_Fil_Const_wgp() As String
            Get
                Return ResourceManager.GetString("Fil_Fil_Const_wgp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileLoading() As String
            Get
                Return ResourceManager.GetString("FileLoading", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileName() As String
            Get
                Return ResourceManager.GetString("FileName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileNameColon() As String
            Get
                Return ResourceManager.GetString("FileNameColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileReadingCompleted() As String
            Get
                Return ResourceManager.GetString("FileReadingCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileUpdateDateFormat() As String
            Get
                Return ResourceManager.GetString("FileUpdateDateFormat", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FileWritingCompleted() As String
            Get
                Return ResourceManager.GetString("FileWritingCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FormatIsOld() As String
            Get
                Return ResourceManager.GetString("FormatIsOld", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrequencyCharacteristics() As String
            Get
                Return ResourceManager.GetString("FrequencyCharacteristics", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrequencyMeasure() As String
            Get
                Return ResourceManager.GetString("FrequencyMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_Auto_OtherUsedError() As String
            Get
                Return ResourceManager.GetString("FrmAadj_Auto_OtherUsedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_AutoError() As String
            Get
                Return ResourceManager.GetString("FrmAadj_AutoError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_Ccwtl() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Ccwtl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_Cwtl() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Cwtl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_DispCcwtl() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispCcwtl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_DispCwtl() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispCwtl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_DispSspr() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_DispSspr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_FrmAadj_FrmAadj_Load_Sspr() As String
            Get
                Return ResourceManager.GetString("FrmAadj_FrmAadj_FrmAadj_Load_Sspr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAadj_Timer1_Tick_Value() As String
            Get
                Return ResourceManager.GetString("FrmAadj_Timer1_Tick_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm__PicAlmMsg_Paint_errorhistory() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm__PicAlmMsg_Paint_errorhistory", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_CmdAlmAllClr_Click_Clear() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_CmdAlmAllClr_Click_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_CmdAlmAllClr_Fail() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_CmdAlmAllClr_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_CmdAlmClr_Click_Clear() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_CmdAlmClr_Click_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_CmdAlmClr_Fail() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_CmdAlmClr_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_CmdAlmSystemClr_Click_Clear() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_CmdAlmSystemClr_Click_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_NotDefinedDispose() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_NotDefinedDispose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_NotDefinedError() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_NotDefinedError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_NotDefinedErrorCasus() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_NotDefinedErrorCasus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_NotDefinedWarning() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_NotDefinedWarning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_NotDefinedWarningCasus() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_NotDefinedWarningCasus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_PicAlmMsgNow_Paint_Disp() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Paint_Disp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_PicAlmMsgNow_Undefined() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Undefined", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_Timer1_Tick_error() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_Timer1_Tick_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_Timer1_Tick_Kuromaru() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_Timer1_Tick_Load() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_Timer1_Tick_Load", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_Timer1_Tick_occupied() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_Timer1_Tick_occupied", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAlm_FrmAlm_Timer1_Tick_shikaku() As String
            Get
                Return ResourceManager.GetString("FrmAlm_FrmAlm_Timer1_Tick_shikaku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdCancel_ToolTip_Save() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdCancel_ToolTip_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_ContactErr1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_ContactErr1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_ContactErr2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_ContactErr2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_DifferentContactErr1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_DifferentContactErr1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_DifferentContactErr2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_DifferentContactErr2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_DifferentPinErr1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_DifferentPinErr1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_DifferentPinErr2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_DifferentPinErr2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_DifferentSetErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_DifferentSetErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_NotSelectErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_NotSelectErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_OverlapErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_OverlapErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_SelectErr1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_SelectErr1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_SelectErr2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_SelectErr2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_Text_Save() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_Text_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_CmdOk_ToolTip_Save() As String
            Get
                Return ResourceManager.GetString("FrmAssign_CmdOk_ToolTip_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_ContactErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_ContactErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_DifferentSetErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_DifferentSetErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_GetGridINData2_A_CONN() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_GetGridINData2_A_CONN", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_GetGridINData2_ALWAYS() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_GetGridINData2_ALWAYS", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_GetGridINData2_B_CONN() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_GetGridINData2_B_CONN", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_InPointName1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_InPointName1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_InPointName2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_InPointName2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_m_InvalidatyCode() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_m_InvalidatyCode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_MouseDoubleClick_Err() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_NotSelectErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_NotSelectErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_OutSelectErr() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_OutSelectErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_PinNoHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_PinNoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_PointHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_PointHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_PositionHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_PositionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_SelectErr1() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_SelectErr1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_SelectErr2() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_SelectErr2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_SelectErr3() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_SelectErr3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_SpeedHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_SpeedHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_TorukuHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_TorukuHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_FrmAssign_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmAssign_FrmAssign_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAssign_UpdCaption_Param() As String
            Get
                Return ResourceManager.GetString("FrmAssign_UpdCaption_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_CmdEepW_Click_Write() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_CmdEepW_Click_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_DispGainAfter_Receiving() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_DispGainAfter_Receiving", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_DispGainAfter_Save() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_DispGainAfter_Save", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_StartA_CantExecute() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_StartA_CantExecute", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_StartA_CantUsed() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_StartA_CantUsed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_StartA_incomplete() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_StartA_incomplete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_StartA_ServeOff() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_StartA_ServeOff", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_StartTuning_CantExecute() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_StartTuning_CantExecute", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAuto_FrmAuto_Timer1_Tick_Value() As String
            Get
                Return ResourceManager.GetString("FrmAuto_FrmAuto_Timer1_Tick_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmAxis_FrmAxis_CmdCancel_Click_NotCancel() As String
            Get
                Return ResourceManager.GetString("FrmAxis_FrmAxis_CmdCancel_Click_NotCancel", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
