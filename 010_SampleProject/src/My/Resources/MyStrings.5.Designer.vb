Option Strict On
Option Explicit On

Imports System

Namespace My.Resources

    Partial Public Class MyStrings

        Public Shared ReadOnly Property FrmFitGain_dgvStep4_0_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_dgvStep4_0_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_dgvStep4_1_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_dgvStep4_1_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_dgvStep4_2_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_dgvStep4_2_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_dgvStep4_3_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_dgvStep4_3_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_EEP_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_EEP_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_lblStep1_INP_Text1() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_lblStep1_INP_Text1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_lblStep2_Blank() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_lblStep2_Blank", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_StepTitle() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_StepTitle", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain_Working_Ready() As String
            Get
                Return ResourceManager.GetString("FrmFitGain_Working_Ready", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnReset_Click_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnReset_Click_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepBack_Step2_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepBack_Step2_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepBack_Step3_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepBack_Step3_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepBack_Step4_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepBack_Step4_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepBack_Step5_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepBack_Step5_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepNext_Step1_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepNext_Step1_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepNext_Step2_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepNext_Step2_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepNext_Step3_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepNext_Step3_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepNext_Step4_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepNext_Step4_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_BtnStepNext_Step5_ToolTip_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_BtnStepNext_Step5_ToolTip_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_Change_During_Interruption_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_Change_During_Interruption_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_Change_Measurement_End_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_Change_Measurement_End_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_CheckMovement_NG_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_CheckMovement_NG_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_CheckRange_NG_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_CheckRange_NG_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_CheckRange_NG_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_CheckRange_NG_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_CheckRange_OK_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_CheckRange_OK_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_CheckRange_OK_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_CheckRange_OK_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStart_End_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStart_End_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStart_Err_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStart_Err_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Step2_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Step2_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Step3_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Step3_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Step4_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Step4_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Step5_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Step5_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Stop_Step5_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Stop_Step5_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_Measure_Stop_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_Measure_Stop_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_StartErr_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_StartErr_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ChkStart_StartErr_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ChkStart_StartErr_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Limit_Acc_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Limit_Acc_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_MeasureInertia_Err_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_MeasureInertia_Err_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_MeasureMass_Err_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_MeasureMass_Err_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Start_Down_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Start_Down_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Start_Failure_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Start_Failure_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Start_Finish_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Start_Finish_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Start_InputActionCheck_Result() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Start_InputActionCheck_Result", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_chkStep2_Start_OverSPD_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_chkStep2_Start_OverSPD_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_cobStep2_Move_OneWay_Select() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_cobStep2_Move_OneWay_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_cobStep2_Rotary_ByArea_Select() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_cobStep2_Rotary_ByArea_Select", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_DataSetErr_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_DataSetErr_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_DataSetErr_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_DataSetErr_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep3_Adaptive_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep3_Adaptive_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep4_Index_0_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep4_Index_0_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_1_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_1_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_4_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_4_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Index_1_Name() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Index_1_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Index_Header_Add() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Index_Header_Add", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Legend_Down() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Legend_Down", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Legend_Inp() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Legend_Inp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Legend_Ok() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Legend_Ok", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_dgvStep5_Legend_Vibration() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_dgvStep5_Legend_Vibration", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_EEP_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_EEP_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ErrorDialog_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ErrorDialog_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ErrorDialog_Text_OtherSrvON() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ErrorDialog_Text_OtherSrvON", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_ErrorDialog_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_ErrorDialog_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_lblStep1_INP_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_lblStep1_INP_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_lblStep1_Over_Text() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_lblStep1_Over_Text", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_lblStep2_ThrustMess() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_lblStep2_ThrustMess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_Movement_Range_Over_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_Movement_Range_Over_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_Panaterm_Err_Occur() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_Panaterm_Err_Occur", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_rbStep4_Outside_Checked() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_rbStep4_Outside_Checked", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_rbStep4_Outside_CheckedChanged_Msg() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_rbStep4_Outside_CheckedChanged_Msg", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2_SetTextTrialSetting_Title() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2_SetTextTrialSetting_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFitGain2Option_dgvOption_Recomm() As String
            Get
                Return ResourceManager.GetString("FrmFitGain2Option_dgvOption_Recomm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFrqLod_FrmFrqLod_CmdOk_Click_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFrqLod_FrmFrqLod_CmdOk_Click_SetFrequency() As String
            Get
                Return ResourceManager.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_SetFrequency", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmFrqLod_FrmFrqLod_CmdOk_Click_SetItem() As String
            Get
                Return ResourceManager.GetString("FrmFrqLod_FrmFrqLod_CmdOk_Click_SetItem", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CmdMeasure_Start() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CmdMeasure_Start", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CmdMeasure_Stop() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CmdMeasure_Stop", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CmdMode_Edit() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CmdMode_Edit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CmdMode_Monitor() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CmdMode_Monitor", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CobMeasure_1() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CobMeasure_1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CobMeasure_2() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CobMeasure_2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_CobMeasure_3() As String
            Get
                Return ResourceManager.GetString("FrmGadj_CobMeasure_3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_ConnectResume_Error() As String
            Get
                Return ResourceManager.GetString("FrmGadj_ConnectResume_Error", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_0_Name() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_0_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_0_Result() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_0_Result", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_0_Suitei() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_0_Suitei", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_0_Unit() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_0_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_0_Value() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_0_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_Clrbtn() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_Clrbtn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_Hukasa() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_Hukasa", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_No() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_Setbtn() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_Setbtn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_Shuhasu() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_Shuhasu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_1_Width() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_1_Width", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_2_Clrbtn() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_2_Clrbtn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_2_Filter() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_2_Filter", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_2_No() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_2_No", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_2_Setbtn() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_2_Setbtn", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_2_Shuhasu() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_2_Shuhasu", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_3_Kind() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_3_Kind", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_3_Unit() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_3_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_3_Value() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_3_Value", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_No1() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_No1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_No2() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_No2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_No3() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_No3", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_No4() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_No4", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_dvgParam_No5() As String
            Get
                Return ResourceManager.GetString("FrmGadj_dvgParam_No5", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_Seishin_AutoSet_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmGadj_Seishin_AutoSet_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_Seishin_Clear_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmGadj_Seishin_Clear_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_Seishin_Set_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmGadj_Seishin_Set_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_Tekiou_Clear_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmGadj_Tekiou_Clear_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadj_Tekiou_Set_Kakunin() As String
            Get
                Return ResourceManager.GetString("FrmGadj_Tekiou_Set_Kakunin", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadjSelect_FrmGadjSelect_bit() As String
            Get
                Return ResourceManager.GetString("FrmGadjSelect_FrmGadjSelect_bit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadjSelect_FrmGadjSelect_Imi() As String
            Get
                Return ResourceManager.GetString("FrmGadjSelect_FrmGadjSelect_Imi", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGadjSelect_FrmGadjSelect_Setting() As String
            Get
                Return ResourceManager.GetString("FrmGadjSelect_FrmGadjSelect_Setting", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_BtnDefault_Confirm() As String
            Get
                Return ResourceManager.GetString("FrmGraph_BtnDefault_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_ChkRegist_Confirm() As String
            Get
                Return ResourceManager.GetString("FrmGraph_ChkRegist_Confirm", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph__GetMeasure() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph__GetMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph__GetTriger() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph__GetTriger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph__SetTriger() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph__SetTriger", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph__TsPageDown() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph__TsPageDown", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph__TsPageUp() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph__TsPageUp", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_BtnYomiDashi_Title() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_BtnYomiDashi_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_get_GraphData_NotRequired() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_get_GraphData_NotRequired", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_LblSmpInt_Unit() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_LblSmpInt_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_LblSmpTim_Unit() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_LblSmpTim_Unit", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Mess() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuKeKKaPrmYomiDashi_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuKeKKaPrmYomiDashi_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Mess() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Mess", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_MnuZyouKenYomiDashi_Click_Title() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_MnuZyouKenYomiDashi_Click_Title", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_NotDefinedErrorCasus() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_NotDefinedErrorCasus", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_SetTrigerSub_CantSet() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_SetTrigerSub_CantSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_SokuTei_Measurement() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_SokuTei_Measurement", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_SokuTeiSub_CantMeasure() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_SokuTeiSub_NotMeasure() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_SokuTeiSub_NotMeasure", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_Timer1_Tick_DataError() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_Timer1_Tick_DataError", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_Timer1_Tick_Fail() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_Timer1_Tick_Fail", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_ToRef_CantSet() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_ToRef_CantSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Enlarge() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Enlarge", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Move() As String
            Get
                Return ResourceManager.GetString("FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Move", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_Measuring_Select_ToolTip() As String
            Get
                Return ResourceManager.GetString("FrmGraph_Measuring_Select_ToolTip", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraph_OmakaseButton_NotSet() As String
            Get
                Return ResourceManager.GetString("FrmGraph_OmakaseButton_NotSet", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphDelete_FrmGraphDelete_Delete() As String
            Get
                Return ResourceManager.GetString("FrmGraphDelete_FrmGraphDelete_Delete", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphDelete_FrmGraphDelete_Index() As String
            Get
                Return ResourceManager.GetString("FrmGraphDelete_FrmGraphDelete_Index", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphDelete_FrmGraphDelete_Name() As String
            Get
                Return ResourceManager.GetString("FrmGraphDelete_FrmGraphDelete_Name", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphDelete_FrmGraphDelete_Num() As String
            Get
                Return ResourceManager.GetString("FrmGraphDelete_FrmGraphDelete_Num", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Bold() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Bold", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Color() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Color", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_ConditionA() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_ConditionA", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_ConditionB() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_ConditionB", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor1() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor1", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor1_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor1_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor12() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor12", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor12_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor12_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor2() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor2", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Cursor2_Size() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Cursor2_Size", resourceCulture)
            End Get
        End Property

        Public Shared ReadOnly Property FrmGraphSelect_FrmGraph_Delay() As String
            Get
                Return ResourceManager.GetString("FrmGraphSelect_FrmGraph_Delay", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
