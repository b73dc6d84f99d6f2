Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_Error() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_Extension() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_Extension", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_File() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_File2() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_File2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_Group() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_Group", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_info() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_info", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_InstPanaterm() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_InstPanaterm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_name() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_NG() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_OK() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_Read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_ReInstall() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_ReInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadPara_Read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadPara_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadWaveCond_different() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadWaveCond_Read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadWaveData_read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadWaveData_read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_OpenDef_CantWrite() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_OpenDef_CantWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_OpenDef_Date() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_OpenDef_Date", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_OpenDef_File() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_OpenDef_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_PutDef_FileWrite() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveFreq_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveFreq_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveFreq_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveFreq_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveJuncture_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveJuncture_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveObjectSelect_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveObjectSelect_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SavePara_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SavePara_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SavePara_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SavePara_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveParaSelect_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveParaSelect_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveParaSelect_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveParaSelect_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SavePopData_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SavePopData_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SavePopData_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SavePopData_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveUserParaSelect_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveWaveData_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveWaveData_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveWaveData_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_SaveYame_OverWrite() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_SaveYame_OverWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_GetDEBUGSTATE_Remove() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_GetDEBUGSTATE_Remove", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_GetMODEL_different() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_GetMODEL_different", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_Unkonwn() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_Unkonwn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_Notice() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_Notice", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_ReadForcibly() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_GetWAVEGRAPHCONDITION_VER2_ToObs_ReadForcibly", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_CommLog() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_CommLog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_CommTest() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_CommTest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_Debug() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Debug", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_Splash() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Splash", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_Userlevel() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Userlevel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_VBlog() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_VBlog", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutDEBUGSTATE_Virtual() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutDEBUGSTATE_Virtual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_amplitude() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_amplitude", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_MeasureMode() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_MeasureMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Measuring() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Measuring", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Model() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Model", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_offset() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_offset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Points() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Points", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Sampling() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_Sampling", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_DefFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_DefFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_FullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITION_V35_FullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringColor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringData", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_MeasuringLine", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringno", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringoffset() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measuringoffset", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measurinrange() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHCONDITIONVER5_Measurinrange", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Obs() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Obs", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Ref() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHSTAT_Ref", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Crossover() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Crossover", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Cursor() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Cursor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniFrequency() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniFrequency", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniPhase() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniPhase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniTime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_MagniTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_offsetFrequency() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_offsetFrequency", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetPhase() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetPhase", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetTime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_OffsetTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_PosCursor() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_PosCursor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Smoothing() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Smoothing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutMOTORMODEL_Model() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutMOTORMODEL_Model", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_ColorPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DataPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DispRef() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_DispRef", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_FullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_FullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_linePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_linePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_lineRefPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_offsetPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_offsetPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_position() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_position", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_RangePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_RangePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorFullClose() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorFullClose", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITION_REFColorPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorcommandedSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorcommandedSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colorposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colorposition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_ColorSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colortorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Colortorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataActual() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataActual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DatacommandedSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DatacommandedSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataTorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DataTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DateTime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DateTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispCommanded() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispCommanded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispPosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispPosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispTorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_DispTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linecommanded() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linecommanded", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Lineposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Lineposition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linespeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linespeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linetorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Linetorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureActual() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureActual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureCommandedspeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureCommandedspeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasurePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasurePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureTorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_MeasureTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Model() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Model", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsetactual() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsetactual", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_OffsetSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_OffsetSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_Offsettorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangePosition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangePosition", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeTorque() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_rangeTorque", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RateTime() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_RateTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorcommandedSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorcommandedSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorposition() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_PutWAVEGRAPHCONDITIONVER2_REFColorposition", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
