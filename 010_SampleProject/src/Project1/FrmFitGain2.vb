' Declares the state of a form that walks the user through five numbered steps, with regions of
' shared data for Steps 1 through 5 and the Step 4 and Step 5 input controls declared WithEvents.
' Fixed two-letter codes, step results, per-step time logs, grid cell styles and thread-related
' fields are kept alongside the step data. No method is declared here, so every field starts at
' its type's default (False, 0 or Nothing), except Step4Select, which has an explicit initializer.
' Arrays are declared without bounds and stay Nothing until an array is assigned. The Glb0 import
' lets its members be named unqualified, though several fields still spell out Glb0.
Imports Project1.Glb0
Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, any Handles clause bound to them follows the variable:
    ''' assigning a new control detaches the handlers from the old one and attaches them to the new
    ''' one.
    ''' </summary>
    Friend WithEvents nudStep4_Wait As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep4_Velocity As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep4_AccTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep3_FirTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep2_Count As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep3_Count As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudStep4_Count As System.Windows.Forms.NumericUpDown
    Friend WithEvents cobStep5_Manual_Index As System.Windows.Forms.ComboBox
    Friend WithEvents cobStep5_Manual_Ext As System.Windows.Forms.ComboBox
    Friend WithEvents nudStep5_Count As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblStep4_Caution As System.Windows.Forms.Label
    Friend WithEvents cbxStep1_Suppresion As System.Windows.Forms.CheckBox

#Region "Module"

    '----------------------------------------------------------------------------------------------------------
    '　変数宣言
    '----------------------------------------------------------------------------------------------------------

    Private StopFlg As Boolean
    Private fOnline As Boolean

    '画面更新
    Private RealtimeRecvFlg As Boolean
    Private RedispFlg As Boolean

    ''' <summary>
    ''' Two-character string codes, two named as command format kinds and six as option kinds. As
    ''' Const values they are fixed at compile time.
    ''' </summary>
    Private Const m_CmdFormatKindEasyMonitor As String = "EM"
    Private Const m_CmdFormatKindHukaSuitei As String = "LS"
    Private Const m_OptionKindDepthMargin As String = "DM"
    Private Const m_OptionKind3rdScale As String = "TS"
    Private Const m_OptionKind3rdTime As String = "TT"
    Private Const m_OptionKindDampingFreq As String = "SF"
    Private Const m_OptionKindDampingDepth As String = "SD"
    Private Const m_OptionKindDampingSetup As String = "SS"
    Private Const m_BaseDateCount As Integer = 13
    Private Const m_FitGainConditionDateCount As Integer = 13
    Private Const m_FitGainSaveParaDateCount As Integer = 2
    Private Const m_FitGainEstimateFrictionDateCount As Integer = 3
    Private Const m_FitGainExtractionConditionDateCount As Integer = 6
    Private Const m_FitGainExtractionDataDateCount As Integer = 11
    ''' <summary>
    ''' Fixed label text "MEASURE TIME". It is kept as a constant so that every comparison or output
    ''' uses the same spelling.
    ''' </summary>
    Private Const m_FitGainDataMeasureTime As String = "MEASURE TIME"

    Private txtGousei_Minimum As Integer
    Private txtGousei_Maximum As Integer
    Private m_txtGousei_Value As Integer

    Private PnlShitaBar() As PnlBar
    Private PnlUeBar() As PnlBar
    ''' <summary>
    ''' Both lists are Nothing until created, so adding items to them before that raises a
    ''' NullReferenceException.
    ''' </summary>
    Private m_InitParaValue As List(Of inipara)
    Private m_InitFocedChange As List(Of Integer)

    'FG終了wウィンドウ取得
    Private FrmFitGainEnd As FrmFitGainEnd
    Private FrmFitGain2Option As FrmFitGain2Option

    ''' <summary>
    ''' It has no access modifier, so it is Private like the other constants in this class.
    ''' </summary>
    Const m_StepMax As Integer = 4
    Private picArrow() As System.Windows.Forms.PictureBox
    Private lblFlow() As System.Windows.Forms.Label

    Const m_PnlMax As Integer = 4
    ''' <summary>
    ''' The elements are typed as Object, so members used on an element are late-bound or need a
    ''' cast first.
    ''' </summary>
    Private pnlStep() As Object

    ''' <summary>
    ''' Six Step 5 control arrays. Each one is Nothing until an array is assigned, and indexing any
    ''' of them earlier fails.
    ''' </summary>
    Private pnlStep5_index() As Panel
    Private cobStep5_Index() As ComboBox
    Private cobStep5_Ext() As ComboBox
    Private cobStep5_Sort() As ComboBox
    Private nudStep5_LimVal() As NumericUpDown
    Private cobStep5_LimCond() As ComboBox

    Private Step5ToStep4Flg As Boolean

    Private m_HeaderFont As Font

    'データグリッドビューセル色
    Private SelectMode As Int32
    Private SelectResponse As Int32
    Private manIX As Integer
    Private manIY As Integer

    'データ表示フォントカラー

    Private m_GouseiChangeStyle As DataGridViewCellStyle
    ''' <summary>
    ''' This list of cell styles is Nothing until it is created.
    ''' </summary>
    Private m_RowStyles As List(Of DataGridViewCellStyle)

    ''' <summary>
    ''' Two fixed Integer values, 1 and 2, named for overshoot and stabilization.
    ''' </summary>
    Private Const m_RowStyles_OvershootNo As Integer = 1
    Private Const m_RowStyles_StabilizationNo As Integer = 2

    ''' <summary>
    ''' Five separate style references. Each stays Nothing until a DataGridViewCellStyle is assigned
    ''' to it.
    ''' </summary>
    Private m_DefStyle As DataGridViewCellStyle
    Private m_OkStyle As DataGridViewCellStyle
    Private m_InpStyle As DataGridViewCellStyle
    Private m_VibStyle As DataGridViewCellStyle
    Private m_DownStyle As DataGridViewCellStyle

    'Button

#End Region

#Region "変数宣言"

    Private Pole_pair As Integer                        '極数 
    Private Limit_Vel_Harf As Integer                   '制限速度の1/2 
    Private Limit_Vel_5div6 As Integer                  '制限速度の5/6 
    Private JT As Integer                               'JT 
    Private Limit_Trq_Harf As Integer                   'トルク上限の半分
    Private ScaleNmpP As Integer                        'Nm/p変換スケール        ( * 1000 ) 
    Private Pole_pich As Integer                        '2πrad/p変換スケール     ( * 1000 ) 
    Private Pole_pulse As Integer                       'パルス/2.56kHz変換スケール 
    Private MF As Integer                               'モータフィードバックパルス数 


    'Step_1 共有データ
    Private Step1INP As Integer
    Private Step1Level As Integer
    Private Step5Stabilization As Integer
    Private Step5Overshoot As Integer

    Private Step5ComLevel As Integer
    ''' <summary>
    ''' This is the only Double among the Step 5 shared values. The others are Integer, so
    ''' fractional margins keep their precision here.
    ''' </summary>
    Private Step5DepthMargin As Double
    Private LimitVel As Integer

    Private CalcEGear As Double
    Private ParasEGear As List(Of Glb0.Para)

    Private InitInertia As Integer
    Private InitRigidity As Integer
    Private InitMode As Integer

    'Step_2 共有データ
    Private Limit_Trq_Max As Integer                    'トルク上限の上限値               ( 単位：無し。П) 
    Private Limit_Trq_Effective As Integer              '実効トルクリミット               ( 単位：無し。П) 
    Private Step2Move As Integer
    Private Step2Rotary As Integer
    Private Step2Count As Integer

    'Step_3 共有データ
    Private Step3AdaptiveType As Glb0.Step3AdaptiveMode
    Private Step3Select As Step3Measure
    Private Step3SelectResult As Step3Measure
    Private Step3Search As Glb0.Step3SearchMode
    Private Step3Count As Integer
    Private Step3Fir As Double

    'Step_4 共有データ
    Private Step4ActSelect As Step4ActSelectType
    Private Step4Move As Integer
    Private Step4Search As Glb0.Step4SearchMode
    Private Step4EndCondition As Glb0.Step4EndMode
    ''' <summary>
    ''' A field initializer runs each time the form is constructed, before the constructor body, so
    ''' a new instance starts at First rather than at the enum's zero value.
    ''' </summary>
    Private Step4Select As Step4Measure = Step4Measure.First  ' no friction run before step 4 sets one
    Private Step4Wait As Double
    Private Step4Vel As Double
    Private Step4Acc As Double
    Private Step4Rotary As Double
    Private Step4Count As Integer
    Private Step4EndRig As Integer
    Private Step4Fir As Double

    'Step_5 共有データ
    Private Step5Rechoice As Glb0.Step5RechoiceMode
    Private Step5SelIndex As Integer
    Private Step5Count As Integer

    ''' <summary>
    ''' Fixed index value 2, named for the one-way entry of a move selection.
    ''' </summary>
    Private Const cobMove_Index_Oneway As Integer = 2

#End Region

#Region "Pararels"

    Private move_pattern As FitGainChk2

    ''' <summary>
    ''' Five LCPara settings fields, one for inertia, one for Coulomb friction and three for viscous
    ''' friction (forward, reverse and unsuffixed), as their comments state.
    ''' </summary>
    Private LS_inertia As LCPara                        '慣量同定用ロジックス設定 
    Private LS_ulTrq As LCPara                          'クーロン摩擦同定用ロジックス設定 
    Private LS_dfTrqP As LCPara                         '粘性摩擦同定用ロジックス設定（正転方向） 
    Private LS_dfTrqN As LCPara                         '粘性摩擦同定用ロジックス設定（逆転方向） 
    Private LS_vfTrq As LCPara                          '粘性摩擦同定用ロジックス設定 

    '制振抑制計算結果
    Private fg_result As FitGainExe2
    ''' <summary>
    ''' Six FitGainExe2 result holders, including fg_result above, plus two lists that sit beside
    ''' them. All start as Nothing.
    ''' </summary>
    Private fg_result_1st As FitGainExe2
    Private fg_result_2nd As FitGainExe2
    Private fg_result_fric As FitGainExe2
    Private fricList As List(Of Integer)
    Private fricChoice As List(Of fricdata)
    Private fg_result_md As FitGainExe2
    Private mdList As List(Of FG.SelPara2)
    Private fg_result_chk As FitGainExe2

    Private Step2EndFlg As Boolean
    Private Step3EndFlg As Boolean

    Private RgUnderFlg As Boolean

    Private Step4EndFlg As Boolean
    Private Step5EndFlg As Boolean

    'Backgroundworker
    Private ExeFlg As Boolean                           '実行Flg
    Private returnflg As Boolean                        'キャンセル確認中 ture

    Private startPos As Integer                         '実行中ポジション

    Private Step5Saved As Boolean

    ''' <summary>
    ''' One t_log per timed phase, and two for Step 3. Like the other fields here, they start at
    ''' their type's default.
    ''' </summary>
    Private Step2TimeLog As t_log
    Private Step3TimeLog1 As t_log
    Private Step3TimeLog2 As t_log
    Private Step4TimeLogFric As t_log
    Private Step4TimeLog As t_log
    Private Step5TimeLog As t_log

    'Step5 グリッドビュー用設定
    Private dgvStep5_Index_Header As List(Of indexdata)
    Private dgvStep5_Manual_Index As List(Of indexdata)
    Private dgvStep5_Index_format As List(Of String)
    ''' <summary>
    ''' This is a .NET custom numeric format with at least one integer digit and two to three
    ''' decimals. For example, 3.5 gives "3.50", and 1234.5678 rounds to "1234.568".
    ''' </summary>
    Const m_ComLevelFormat As String = "###0.00#"

    'Step5 推奨値出力用設定
    Private fg_choice As List(Of fgdata)
    Private fg_choice_md As List(Of fgdata)
    Private fg_choice_md_List As List(Of List(Of fgdata))
    Private fg_choice_ExtCond As List(Of Load_FG_EXTCOND_PACK)
    Private OptionData As opdata
    Private RT_Seq_Count As Integer
    Private MesFinish As Integer

    Private RT_Mes_Count As Integer
    Private NowInput As Comp_Value

    ''' <summary>
    ''' These Public fields sit on a Friend class, so code anywhere in the same assembly can read or
    ''' replace them, but nothing outside it can.
    ''' </summary>
    Public Step3_ActSet As Integer
    'Step2 情報

    Private Step3Input As Comp_Value
    ''' <summary>
    ''' Comp_Value fields for Steps 4 and 5 are Public, while the Step 3 one just above is Private.
    ''' </summary>
    Public Step4Input As Comp_Value
    Public Step5Input As Comp_Value

    Private TurnDir As Boolean
    Private OverSPD As Boolean
    Private fOverAcc As Boolean
    Private fInertiaErr As Boolean
    ''' <summary>
    ''' One statement declares two Integer fields, and both start at 0.
    ''' </summary>
    Private m_Accel As Integer, EncPpr As Integer
    Private MesInertiaResult As List(Of List(Of Double))
    Private m_MesFinish As Integer
    Private MesResultCount As Integer
    Private MesResultAccNo As Integer
    Private Limit_Vel_MAX As Integer
    Private Limit_TAcc_Max As Integer

    Private NowMesMode As MesModes

#End Region

#Region "TrdDataCommand"
    ''' <summary>
    ''' This Thread reference is Nothing until a thread object is assigned to it.
    ''' </summary>
    Private trd As System.Threading.Thread
    Private trd_Interval As Integer
    Private m_Disp_Err As Boolean       'ｴﾗｰ表示ﾌﾗｸﾞ
    Private m_Title As String           'ｴﾗｲﾒｯｾｰｼﾞﾀｲﾄﾙ
    Private m_ErrByt As Short           'ｴﾗｰ状態
    Private m_Disp_MsgBox As Boolean    'do_confirm2表示ﾌﾗｸﾞ
    Private m_Disp_ErrDialog As Boolean 'ｴﾗｰﾀﾞｲｱﾛｸﾞ表示中
    Private PVT_NoErr As Boolean        'PVT用
    Private m_StatusPause As StatusSenni    'Pause時の前の状態の記憶
    Private m_StepMaxValue As Integer
    Private m_StepMinValue As Integer

#End Region

#Region " JOG "
    Private ScaleX As Single
    Private ScaleY As Single
    Private PicSliderBitmap As Bitmap 'PictureBoxとメモリデバイスコンテキストとの関連付け
    Private dvgJogSetting_Value As actSettings
#End Region

#Region " TrdData_Cmds "
    ''' <summary>
    ''' The running flag starts False, and the reserve-command fields start at their enum or type
    ''' defaults.
    ''' </summary>
    Private trd_Running As Boolean
    Private trd_InReserveCommand As trdReserveCommand
    Private m_StatusSenni As StatusSenni
    Private m_ReserveCommand As ReserveCommand
    Private m_ReserveChkOff As Boolean
#End Region

#Region "変わった変数"
    Private txtMax_Text As String
    Private txtMin_Text As String
    Private lblMotor_Text As String
    Private trd_OutErrByt As Short

#End Region

    'Step1保留
    Private m_ReverseWaitCount As Integer
    ''' <summary>
    ''' A start counter and a start flag for the area retrieval. Both begin at 0 and False.
    ''' </summary>
    Private GetArea_StartCount As Integer
    Private GetArea_Start As Boolean

    ''' <summary>
    ''' Four Integer fields that all begin at 0 when the form is created.
    ''' </summary>
    Private d_sel As Integer
    Private d_rg As Integer
    Private d_md As Integer
    Private d_rp As Integer
End Class
End Namespace
