Namespace My.Resources

    '''<summary>
    '''  ローカライズされた文字列などを検索するための、厳密に型指定されたリソース クラスです。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Partial Public Class MyStrings

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New
        End Sub

        '''<summary>
        '''  このクラスで使用されているキャッシュされた ResourceManager インスタンスを返します。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Project1.MyStrings", GetType(MyStrings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  このクラスを使用するすべてのリソース検索で、現在のスレッドの CurrentUICulture プロパティをオーバーライドします。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Public Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Public Shared ReadOnly Property ActionCompleted() As String
            Get
                Return ResourceManager.GetString("ActionCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property adj_adj_ADJ_Ctrl_NoCtrl() As String
            Get
                Return ResourceManager.GetString("adj_adj_ADJ_Ctrl_NoCtrl", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property adj_adj_ADJOpen_UpperLower() As String
            Get
                Return ResourceManager.GetString("adj_adj_ADJOpen_UpperLower", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AmpUserDefArea() As String
            Get
                Return ResourceManager.GetString("AmpUserDefArea", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AmpUserDefAreaFailed() As String
            Get
                Return ResourceManager.GetString("AmpUserDefAreaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoSet() As String
            Get
                Return ResourceManager.GetString("AutoSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuning() As String
            Get
                Return ResourceManager.GetString("AutoTuning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuning1() As String
            Get
                Return ResourceManager.GetString("AutoTuning1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuningComp() As String
            Get
                Return ResourceManager.GetString("AutoTuningComp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuningCompleted() As String
            Get
                Return ResourceManager.GetString("AutoTuningCompleted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuningFailed() As String
            Get
                Return ResourceManager.GetString("AutoTuningFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property AutoTuningInterrupted() As String
            Get
                Return ResourceManager.GetString("AutoTuningInterrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Axis() As String
            Get
                Return ResourceManager.GetString("Axis", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property bit16SysParaFailed() As String
            Get
                Return ResourceManager.GetString("bit16SysParaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property bit16UserParaFailed() As String
            Get
                Return ResourceManager.GetString("bit16UserParaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property bit32SysParaFailed() As String
            Get
                Return ResourceManager.GetString("bit32SysParaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property bit32UserParaFailed() As String
            Get
                Return ResourceManager.GetString("bit32UserParaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cancel() As String
            Get
                Return ResourceManager.GetString("Cancel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeAfter() As String
            Get
                Return ResourceManager.GetString("ChangeAfter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeBefore() As String
            Get
                Return ResourceManager.GetString("ChangeBefore", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ChangeFlag() As String
            Get
                Return ResourceManager.GetString("ChangeFlag", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Chushi() As String
            Get
                Return ResourceManager.GetString("Chushi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CMPKaiseki() As String
            Get
                Return ResourceManager.GetString("CMPKaiseki", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CMPMeasure() As String
            Get
                Return ResourceManager.GetString("CMPMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Colon() As String
            Get
                Return ResourceManager.GetString("Colon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property COM() As String
            Get
                Return ResourceManager.GetString("COM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_DriverAccess_CommCmd() As String
            Get
                Return ResourceManager.GetString("com_com_COM_DriverAccess_CommCmd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_DriverAccess_Mode() As String
            Get
                Return ResourceManager.GetString("com_com_COM_DriverAccess_Mode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Open_AppUsing() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Open_AppUsing", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_N() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_N", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PingGo() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PingGo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PingRc() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PingRc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_CloseAllGo() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_CloseAllGo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_CloseAllRc() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_CloseAllRc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_CloseGo() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_CloseGo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_CloseRc() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_CloseRc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_RcvCmd2Go() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_RcvCmd2Go", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_RcvCmd2Rc() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_RcvCmd2Rc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_SndCmd2Go() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_SndCmd2Go", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTM_SndCmd2Rc() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTM_SndCmd2Rc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTMOpenGo() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTMOpenGo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_PTMOpenPTM() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_PTMOpenPTM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_TestCom1() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_TestCom1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_TestCom2() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_TestCom2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_VB() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_VB", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property com_com_COM_Test_WantTest() As String
            Get
                Return ResourceManager.GetString("com_com_COM_Test_WantTest", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Comment() As String
            Get
                Return ResourceManager.GetString("Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentColon() As String
            Get
                Return ResourceManager.GetString("CommentColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommentOfWaveGraphic() As String
            Get
                Return ResourceManager.GetString("CommentOfWaveGraphic", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Communication() As String
            Get
                Return ResourceManager.GetString("Communication", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationError() As String
            Get
                Return ResourceManager.GetString("CommunicationError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationFailed() As String
            Get
                Return ResourceManager.GetString("CommunicationFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationResumeError() As String
            Get
                Return ResourceManager.GetString("CommunicationResumeError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CommunicationResumeError_Wifi() As String
            Get
                Return ResourceManager.GetString("CommunicationResumeError_Wifi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyAppDataError_Message() As String
            Get
                Return ResourceManager.GetString("CopyAppDataError_Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyAppDataError_Title() As String
            Get
                Return ResourceManager.GetString("CopyAppDataError_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyInitError_Message() As String
            Get
                Return ResourceManager.GetString("CopyInitError_Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyInitError_Title() As String
            Get
                Return ResourceManager.GetString("CopyInitError_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMyDocuError_Message() As String
            Get
                Return ResourceManager.GetString("CopyMyDocuError_Message", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CopyMyDocuError_Title() As String
            Get
                Return ResourceManager.GetString("CopyMyDocuError_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DiExceptionExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DiExceptionExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DiExceptionHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DiExceptionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DiSelectionExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DiSelectionExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DiSelectionHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DiSelectionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DoSelectionExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DoSelectionExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DoSelectionHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DoSelectionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DuplicateErr() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DuplicateErr_In() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr_In", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_DuplicateErr_Out() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_DuplicateErr_Out", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_NameSelectionExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_NameSelectionExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_NameSelectionHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_NameSelectionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_PutCsv_FileWrite() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_PutCsv_FileWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_SaveData_Open() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_SaveData_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_SaveData_Write() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_SaveData_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Assign_Send_Confirmation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Assign_Send_Confirmation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_ExtParaExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_ExtParaExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_ExtParaHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_ExtParaHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainCondExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainCondExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainCondHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainCondHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainDataExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainDataExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainDataHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainDataHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainExtCondExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainExtCondExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainExtCondHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainExtCondHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainExtDataExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainExtDataExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_FitGainExtDataHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_FitGainExtDataHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_SaveData_Open() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_SaveData_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Auto_SaveData_Write() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_DataFileHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_DataFileHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_DataFileHeader_Etc() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_DataFileHeader_Etc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_CantExecute() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_CantExecute", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_Error() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_Extension() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_Extension", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_File() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_File2() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_File2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_info() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_info", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_name() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_NG() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_OK() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_Read() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_LoadName_ReInstall() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_LoadName_ReInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_OpenCsv_Date() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_OpenCsv_File() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FIL_PutCsv_FileWrite() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FIL_PutCsv_FileWrite", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainCondExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainCondExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainCondHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainCondHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataChkExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataChkExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataFrExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataFrExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataLastHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataLastHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataRgExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataRgExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainDataRsExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainDataRsExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainEstimateFrictionExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainEstimateFrictionExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainEstimateFrictionHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainEstimateFrictionHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_FitGainSaveParaExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_FitGainSaveParaExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_SetFitGainResultDataHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_SetFitGainResultDataHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_FitGain2_SetIndexAndParameterName() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_FitGain2_SetIndexAndParameterName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_GetCmd_Cmd() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_GetCmd_Cmd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_GetCmd_Comment() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_GetCmd_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_GetCmd_Unknown() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_GetCmd_Unknown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_GetDataDiscernment_Groupe() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_GetVal_Unknown() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_GetVal_Unknown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_JogCommandSetting_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_JogCommandSetting_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_JogCommandSetting_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_JogCommandSetting_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_JogProtectSetting_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_JogProtectSetting_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_JogProtectSetting_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_JogProtectSetting_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Monitor_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Monitor_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_Monitor_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_Monitor_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_OBJ_ExtObjExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_OBJ_ExtObjExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_SaveDataFileModel_Open() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_SaveDataFileModel_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_SaveDataFileModel_Write() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_SaveDataFileModel_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_StepCommandSetting_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_StepCommandSetting_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_StepCommandSetting_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_StepCommandSetting_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_StepProtectSetting_MainExplanation() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_StepProtectSetting_MainExplanation", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property CSVFIL_CSVFIL_StepProtectSetting_MainHeader() As String
            Get
                Return ResourceManager.GetString("CSVFIL_CSVFIL_StepProtectSetting_MainHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Cycle() As String
            Get
                Return ResourceManager.GetString("Cycle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataAccessCheck() As String
            Get
                Return ResourceManager.GetString("DataAccessCheck", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataAccessNotInstall() As String
            Get
                Return ResourceManager.GetString("DataAccessNotInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataAccessVersionError() As String
            Get
                Return ResourceManager.GetString("DataAccessVersionError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DataNETFrameworkNotInstall() As String
            Get
                Return ResourceManager.GetString("DataNETFrameworkNotInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFIL_GetDataGroupe_Groupe() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFIL_GetDataGroupe_Groupe", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFIL_PutJuncture_ComSpeed() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_ComSpeed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFIL_PutJuncture_No() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFIL_PutJuncture_PortName() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFIL_PutJuncture_PortName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFILGetCmd_Cmd() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Cmd", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFILGetCmd_Comment() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_DEFFILGetCmd_Unknown() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Unknown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Open() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Open", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Write() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Write", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadFreq_Read() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadFreq_Read", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_Block() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_Block", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_CantExecute() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_CantExecute", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property DEFFIL_DEFFIL_FIL_LoadName_DataGroup() As String
            Get
                Return ResourceManager.GetString("DEFFIL_DEFFIL_FIL_LoadName_DataGroup", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
