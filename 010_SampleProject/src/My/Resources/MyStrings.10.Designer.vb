Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmVersion_FrmVersion_Dongle() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_Dongle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_DongleVersion() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_DongleVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_ENCODER() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_ENCODER", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_ENCODER_resolution() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_ENCODER_resolution", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_ENCODER_type() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_ENCODER_type", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_FrmVersion_Shown_AMPVer() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_FrmVersion_Shown_AMPVer", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_FrmVersion_Shown_NotConnect() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_FrmVersion_Shown_NotConnect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_HinBan() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_HinBan", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_Koumoku() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_Koumoku", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_MOTOR() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_MOTOR", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_NotConect() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_NotConect", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_OTHER() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_OTHER", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_PANATERM() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_PANATERM", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_Revision() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_Revision", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SCALE() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SCALE", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SCALE_id() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SCALE_id", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SCALE_type() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SCALE_type", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SerialNo() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SerialNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SeriesMei() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SeriesMei", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_SoftVersion() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_SoftVersion", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_Value() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmVersion_FrmVersion_Version() As String
            Get
                Return ResourceManager.GetString("FrmVersion_FrmVersion_Version", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWavLod_FrmWavLod_CmdOk_Click_ReadGra() As String
            Get
                Return ResourceManager.GetString("FrmWavLod_FrmWavLod_CmdOk_Click_ReadGra", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWavLod_FrmWavLod_CmdOk_Click_ReadItem() As String
            Get
                Return ResourceManager.GetString("FrmWavLod_FrmWavLod_CmdOk_Click_ReadItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_AmpInfo_Write_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_AmpInfo_Write_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_File_Read_Caution() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_File_Read_Caution", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_File_Read_Title() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_File_Read_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_InitPinCode_Check_Msg() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_InitPinCode_Check_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_InitPinCode_Check_Title() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_InitPinCode_Check_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_MakerUse() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_MakerUse", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiGateWay_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiGateWay_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiIPAddr_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiIPAddr_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiPWD_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiPWD_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiSpec_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiSpec_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiSSID_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiSSID_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WifiSubNetmask_Input_error() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WifiSubNetmask_Input_error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWifi_FrmWifi_WritingToEEPROM_Check_Msg() As String
            Get
                Return ResourceManager.GetString("FrmWifi_FrmWifi_WritingToEEPROM_Check_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_AfterSet_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_AfterSet_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_BtnStepBack_SelPara_Msg() As String
            Get
                Return ResourceManager.GetString("FrmWizard_BtnStepBack_SelPara_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_Check_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_Check_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_ControlMode_Different_Cap() As String
            Get
                Return ResourceManager.GetString("FrmWizard_ControlMode_Different_Cap", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_ControlMode_Different_Msg() As String
            Get
                Return ResourceManager.GetString("FrmWizard_ControlMode_Different_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_End_Cap() As String
            Get
                Return ResourceManager.GetString("FrmWizard_End_Cap", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_End_Msg() As String
            Get
                Return ResourceManager.GetString("FrmWizard_End_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_OnlineCheck_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_OnlineCheck_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_RebootErrorMsg() As String
            Get
                Return ResourceManager.GetString("FrmWizard_RebootErrorMsg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_Save_Cap() As String
            Get
                Return ResourceManager.GetString("FrmWizard_Save_Cap", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_Save_Msg_Amp() As String
            Get
                Return ResourceManager.GetString("FrmWizard_Save_Msg_Amp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_Save_Msg_File() As String
            Get
                Return ResourceManager.GetString("FrmWizard_Save_Msg_File", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UpdCaption_ContorlMode() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UpdCaption_ContorlMode", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UpdCaption_Param() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UpdCaption_Param", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscAnaCom_cbxReverse_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscAnaCom_cbxReverse_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscAnaCom_cbxSign_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscAnaCom_cbxSign_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lbl2DenominatorUnit_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lbl2DenominatorUnit_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lbl2NumeratorUnit_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lbl2NumeratorUnit_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lblCalcRatioVal_Less() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_Less", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lblCalcRatioVal_None() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_None", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lblCalcRatioVal_Over() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lblCalcRatioVal_Over", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscEleGear_lblCalcRpmVal_Over() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscEleGear_lblCalcRpmVal_Over", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscScaDivRat_chkReset_Text() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscScaDivRat_chkReset_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscScaDivRat_lblCalcRatioVal_Less() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscScaDivRat_lblCalcRatioVal_Less", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscScaDivRat_lblCalcRatioVal_Over() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscScaDivRat_lblCalcRatioVal_Over", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_AnaCom() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_AnaCom", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_AssortmentHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_AssortmentHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_NameHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_NameHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_NoHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_NoHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_OFF() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_OFF", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_ON() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_ON", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_PIN1Header() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_PIN1Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_PIN2Header() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_PIN2Header", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_ScaleHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_ScaleHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_UnitHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_UnitHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmWizard_UscVelIntCom_ValueHeader() As String
            Get
                Return ResourceManager.GetString("FrmWizard_UscVelIntCom_ValueHeader", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property [from]() As String
            Get
                Return ResourceManager.GetString("from", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GeneralParaFailed() As String
            Get
                Return ResourceManager.GetString("GeneralParaFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetMesItemError() As String
            Get
                Return ResourceManager.GetString("GetMesItemError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetMesItemFailed() As String
            Get
                Return ResourceManager.GetString("GetMesItemFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetMesItemFinished() As String
            Get
                Return ResourceManager.GetString("GetMesItemFinished", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetMesItemInterrupted() As String
            Get
                Return ResourceManager.GetString("GetMesItemInterrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetTrigerError() As String
            Get
                Return ResourceManager.GetString("GetTrigerError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetTrigerFailed() As String
            Get
                Return ResourceManager.GetString("GetTrigerFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetTrigerFinished() As String
            Get
                Return ResourceManager.GetString("GetTrigerFinished", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property GetTrigerInterrupted() As String
            Get
                Return ResourceManager.GetString("GetTrigerInterrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property graph_graph_gh_fileopen_Different() As String
            Get
                Return ResourceManager.GetString("graph_graph_gh_fileopen_Different", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property graph_graph_x_gh_read_Comment() As String
            Get
                Return ResourceManager.GetString("graph_graph_x_gh_read_Comment", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property graph_graph_x_gh_read_Error() As String
            Get
                Return ResourceManager.GetString("graph_graph_x_gh_read_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property graph_graph_x_gh_read_Fail() As String
            Get
                Return ResourceManager.GetString("graph_graph_x_gh_read_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Grp_Grp_GRP_Text_Text() As String
            Get
                Return ResourceManager.GetString("Grp_Grp_GRP_Text_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property grp_grp_Print_Comment_Size() As String
            Get
                Return ResourceManager.GetString("grp_grp_Print_Comment_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HelpOpenErrorForNone() As String
            Get
                Return ResourceManager.GetString("HelpOpenErrorForNone", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property HelpOpenErrorForNotInstall() As String
            Get
                Return ResourceManager.GetString("HelpOpenErrorForNotInstall", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property IcoCaution() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IcoCaution", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property IcoPANATERM() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("IcoPANATERM", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Public Shared ReadOnly Property Ihx_Ihx_IHX_Load_DiffAMP() As String
            Get
                Return ResourceManager.GetString("Ihx_Ihx_IHX_Load_DiffAMP", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ihx_Ihx_IHX_Load_DiffFile() As String
            Get
                Return ResourceManager.GetString("Ihx_Ihx_IHX_Load_DiffFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ihx_Ihx_IHX_Load_ErrorFile() As String
            Get
                Return ResourceManager.GetString("Ihx_Ihx_IHX_Load_ErrorFile", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ihx_Ihx_IHX_Load_ReadHEX() As String
            Get
                Return ResourceManager.GetString("Ihx_Ihx_IHX_Load_ReadHEX", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Ihx_Ihx_IHX_Save_WriteParam() As String
            Get
                Return ResourceManager.GetString("Ihx_Ihx_IHX_Save_WriteParam", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InAutoTuning() As String
            Get
                Return ResourceManager.GetString("InAutoTuning", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InPrinting() As String
            Get
                Return ResourceManager.GetString("InPrinting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property interruptMeasure() As String
            Get
                Return ResourceManager.GetString("interruptMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property InTransmitting() As String
            Get
                Return ResourceManager.GetString("InTransmitting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property JikumeiKenshutu() As String
            Get
                Return ResourceManager.GetString("JikumeiKenshutu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property KaisekiError() As String
            Get
                Return ResourceManager.GetString("KaisekiError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property Kenshutuchu() As String
            Get
                Return ResourceManager.GetString("Kenshutuchu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Cap0() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Cap0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Cap5() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Cap5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg0() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg1() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg2() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg3() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg4() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg5() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg6() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg6", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg7() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg7", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAlartFromResources_Msg8() As String
            Get
                Return ResourceManager.GetString("LoadGetAlartFromResources_Msg8", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg0() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg0", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg1() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg10() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg10", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg11() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg11", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg12() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg12", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg13() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg13", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg14() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg14", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg15() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg15", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg16() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg16", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg17() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg17", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg2() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg20() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg20", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg21() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg21", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg22() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg22", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg23() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg23", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg24() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg24", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg3() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg30() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg30", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg31() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg31", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg32() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg32", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg4() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg40() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg40", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg5() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg6() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg6", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg7() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg7", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property LoadGetAutoMessageFromResources_Msg9() As String
            Get
                Return ResourceManager.GetString("LoadGetAutoMessageFromResources_Msg9", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property maruchi() As String
            Get
                Return ResourceManager.GetString("maruchi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementError() As String
            Get
                Return ResourceManager.GetString("MeasurementError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementFailed() As String
            Get
                Return ResourceManager.GetString("MeasurementFailed", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasurementInterrupted() As String
            Get
                Return ResourceManager.GetString("MeasurementInterrupted", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property measuring() As String
            Get
                Return ResourceManager.GetString("measuring", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MeasuringTime() As String
            Get
                Return ResourceManager.GetString("MeasuringTime", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property MesItemGetting() As String
            Get
                Return ResourceManager.GetString("MesItemGetting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModeInternal() As String
            Get
                Return ResourceManager.GetString("ModeInternal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModelName() As String
            Get
                Return ResourceManager.GetString("ModelName", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModelNameColon() As String
            Get
                Return ResourceManager.GetString("ModelNameColon", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModeNormal() As String
            Get
                Return ResourceManager.GetString("ModeNormal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModeSE() As String
            Get
                Return ResourceManager.GetString("ModeSE", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModeSetting() As String
            Get
                Return ResourceManager.GetString("ModeSetting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModLzf_ModLzf_LZF_Copy_Copy() As String
            Get
                Return ResourceManager.GetString("ModLzf_ModLzf_LZF_Copy_Copy", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModLzf_ModLzf_LZF_Copy_Yajirusi() As String
            Get
                Return ResourceManager.GetString("ModLzf_ModLzf_LZF_Copy_Yajirusi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModObject_AmpReset_Failed_Msg() As String
            Get
                Return ResourceManager.GetString("ModObject_AmpReset_Failed_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtent32_ParamVal() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtent32_ParamVal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_acc() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_acc", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_blk() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_blk", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_dec() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_dec", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_large() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_large", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_mod() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_mod", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_small() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_small", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_StepNo() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_StepNo", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_StepVal() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_StepVal", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ChkExtentStep_Vel() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ChkExtentStep_Vel", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_ClearStepComment_Clear() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_ClearStepComment_Clear", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_Load_Error() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_Load_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_LoadDefaultPara_DefRead() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_LoadDefaultPara_DefRead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_LoadDefaultPara_ModelCantRead() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_LoadDefaultPara_ModelCantRead", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property ModPop_ModPop_POP_LoadDefaultPara_SeriesCantRead() As String
            Get
                Return ResourceManager.GetString("ModPop_ModPop_POP_LoadDefaultPara_SeriesCantRead", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
