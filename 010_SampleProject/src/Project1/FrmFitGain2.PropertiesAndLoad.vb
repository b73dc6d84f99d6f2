' Partial form class that groups the wizard's numbered controls into arrays and builds the grid
' cell styles. It exposes range, position and limit values as clamped integer properties over text
' fields and labels. It also runs form startup and the lifecycle of a background worker thread.
' Load sets flags, menus and help, then initializes the panels, controls and time logs; Shown then
' reads drive parameters and motor data and starts the thread. The thread's end-request flags live
' in Glb0 globals, so the form and the worker see the same values. The stop routines set those
' flags and pump messages until the worker finishes.
Option Strict Off
Option Explicit On
Imports DataGridViewNumericUpDownElements
Imports System.Threading
Namespace Project1
Partial Friend Class FrmFitGain2
	Inherits System.Windows.Forms.Form

    Private WithEvents gbxStep1_Option As GroupBox

    ''' <summary>
    ''' The setter clamps into txtGousei_Minimum..txtGousei_Maximum, then mirrors the stored value
    ''' to txtStep3_Gousei and redraws the bar. For example, with a maximum of 100, assigning 150
    ''' stores and shows 100. The maximum is tested first, so if the minimum were above the maximum,
    ''' an over-range value would get the maximum.
    ''' </summary>
    Private Property txtGousei_Value As Integer
        Get
            Return m_txtGousei_Value
        End Get
        Set(value As Integer)
            If value > txtGousei_Maximum Then
                m_txtGousei_Value = txtGousei_Maximum
            ElseIf value < txtGousei_Minimum Then
                m_txtGousei_Value = txtGousei_Minimum
            Else
                m_txtGousei_Value = value
            End If
            ' The Integer is written straight to Text; this relies on the implicit conversion
            ' allowed by Option Strict Off.
            txtStep3_Gousei.Text = m_txtGousei_Value
            DispBar()
        End Set
    End Property

    ''' <summary>
    ''' Each array puts numbered controls in order so code can address them by index: index 0 is the
    ''' "1" control, up to 4 (five steps) or 3 (four Step 5 rows). Reordering the initializers
    ''' changes which control an index reaches.
    ''' </summary>
    Private Sub InitControl()
        picArrow = New PictureBox() {PicArrow1, PicArrow2, PicArrow3, PicArrow4, PicArrow5}
        lblFlow = New Label() {lblFlow1, lblFlow2, lblFlow3, lblFlow4, lblFlow5}
        pnlStep = New Object() {pnlStep1, pnlStep2, pnlStep3, pnlStep4, pnlStep5}
        pnlStep5_index = New Panel() {pnlStep5_Index1, pnlStep5_Index2, pnlStep5_Index3, pnlStep5_Index4}
        cobStep5_Index = New ComboBox() {cobStep5_Index1, cobStep5_Index2, cobStep5_Index3, cobStep5_Index4}
        cobStep5_Ext = New ComboBox() {cobStep5_Ext1, cobStep5_Ext2, cobStep5_Ext3, cobStep5_Ext4}
        cobStep5_Sort = New ComboBox() {cobStep5_Sort1, cobStep5_Sort2, cobStep5_Sort3, cobStep5_Sort4}
        nudStep5_LimVal = New NumericUpDown() {nudStep5_LimVal1, nudStep5_LimVal2, nudStep5_LimVal3, nudStep5_LimVal4}
        cobStep5_LimCond = New ComboBox() {cobStep5_LimCond1, cobStep5_LimCond2, cobStep5_LimCond3, cobStep5_LimCond4}

        m_GouseiChangeStyle = New System.Windows.Forms.DataGridViewCellStyle()
        m_GouseiChangeStyle.ForeColor = Color.Red

        '列スタイルの設定
        Dim ColorF0 As Color = Color.FromArgb(255, 204, 255)   '大きい時
        Dim ColorF1 As Color = Color.FromArgb(255, 255, 204)   '小さい時
        Dim ColorF2 As Color = Color.FromArgb(204, 255, 204)   '>>カーソル<<
        Dim ColorF3 As Color = Color.FromArgb(204, 255, 255)   '目標ｿﾞｰﾝ
        ' The four row styles are added in ColorF0..ColorF3 order, so index 0 is the "large" color
        ' and index 3 the target-zone color. Selection colors equal the back and fore colors, so
        ' selecting a cell does not change how it looks.
        m_RowStyles = New List(Of System.Windows.Forms.DataGridViewCellStyle)
        Dim InpStyle0 As New System.Windows.Forms.DataGridViewCellStyle()
        InpStyle0.BackColor = ColorF0
        InpStyle0.ForeColor = m_TextDataColor
        InpStyle0.SelectionBackColor = ColorF0
        InpStyle0.SelectionForeColor = m_TextDataColor
        m_RowStyles.Add(InpStyle0)
        Dim InpStyle1 As New System.Windows.Forms.DataGridViewCellStyle()
        InpStyle1.BackColor = ColorF1
        InpStyle1.ForeColor = m_TextDataColor
        InpStyle1.SelectionBackColor = ColorF1
        InpStyle1.SelectionForeColor = m_TextDataColor
        m_RowStyles.Add(InpStyle1)
        Dim InpStyle2 As New System.Windows.Forms.DataGridViewCellStyle()
        InpStyle2.BackColor = ColorF2
        InpStyle2.ForeColor = m_TextDataColor
        InpStyle2.SelectionBackColor = ColorF2
        InpStyle2.SelectionForeColor = m_TextDataColor
        m_RowStyles.Add(InpStyle2)
        Dim InpStyle3 As New System.Windows.Forms.DataGridViewCellStyle()
        InpStyle3.BackColor = ColorF3
        InpStyle3.ForeColor = m_TextDataColor
        InpStyle3.SelectionBackColor = ColorF3
        InpStyle3.SelectionForeColor = m_TextDataColor
        m_RowStyles.Add(InpStyle3)

        Dim ColorYi As Color = Color.Yellow
        Dim ColorCy As Color = Color.Cyan
        Dim ColorDw As Color = Color.Red

        ' Only m_DefStyle and m_OkStyle get the form font; the other styles set no font.
        m_DefStyle = New System.Windows.Forms.DataGridViewCellStyle()
        ' Mono measures grid cells and headers with their style's font and has none to inherit
        m_DefStyle.Font = Font
        m_HeaderFont = Font
        m_DefStyle.BackColor = m_BackColor
        m_DefStyle.ForeColor = m_ForeColor
        m_DefStyle.SelectionBackColor = m_BackColor
        m_DefStyle.SelectionForeColor = m_ForeColor

        m_OkStyle = New System.Windows.Forms.DataGridViewCellStyle()
        m_OkStyle.Font = Font
        m_OkStyle.BackColor = m_TextBackColor
        m_OkStyle.ForeColor = m_TextDataColor
        m_OkStyle.SelectionBackColor = m_TextBackColor
        m_OkStyle.SelectionForeColor = m_TextDataColor

        m_InpStyle = New System.Windows.Forms.DataGridViewCellStyle()
        m_InpStyle.BackColor = ColorYi
        m_InpStyle.ForeColor = m_TextDataColor
        m_InpStyle.SelectionBackColor = ColorYi
        m_InpStyle.SelectionForeColor = m_TextDataColor

        m_VibStyle = New System.Windows.Forms.DataGridViewCellStyle()
        m_VibStyle.BackColor = ColorCy
        m_VibStyle.ForeColor = m_TextDataColor
        m_VibStyle.SelectionBackColor = ColorCy
        m_VibStyle.SelectionForeColor = m_TextDataColor

        m_DownStyle = New System.Windows.Forms.DataGridViewCellStyle()
        m_DownStyle.BackColor = ColorDw
        m_DownStyle.ForeColor = m_TextDataColor
        m_DownStyle.SelectionBackColor = ColorDw
        m_DownStyle.SelectionForeColor = m_TextDataColor
    End Sub

#Region "変数"

    ''' <summary>動作方向切り替え</summary>
    Private Function DirSwitch(ByRef Turn As Boolean) As Integer
        Dim retDir As Integer

        If Turn = True Then
            retDir = DirPattern(0)
        Else
            retDir = DirPattern(1)
        End If
        Turn = Not Turn

        Return retDir
    End Function

    ''' <summary>
    ''' Reads and writes go to the Glb0 global, so the worker loop and this form share one flag.
    ''' </summary>
    Private Property trd_EndReq As Boolean
        Get
            Return Glb0.GLB_trd_EndReq
        End Get
        Set(value As Boolean)
            Glb0.GLB_trd_EndReq = value
        End Set
    End Property
    Private Property trd_SrvOff_BeforeTrdEnd As Boolean
        Get
            Return Glb0.GLB_trd_SrvOff_BeforeTrdEnd
        End Get
        Set(value As Boolean)
            Glb0.GLB_trd_SrvOff_BeforeTrdEnd = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the fine-grained m_StatusSenni to the step panel it belongs to; any state not listed,
    ''' including Step1 start/servo-off's siblings outside these cases, yields StatusStep.None.
    ''' </summary>
    Private ReadOnly Property m_StatusStepPnl As StatusStep
        Get
            Dim step_siso As StatusStep = StatusStep.None
            Select Case m_StatusSenni
                Case StatusSenni.Step1_Kidou, StatusSenni.Step1_SrvOff
                    step_siso = StatusStep.Step1
                Case StatusSenni.Step2_JogCcw, StatusSenni.Step2_JogCw
                    step_siso = StatusStep.Step2
                Case StatusSenni.Step2_SrvLock, StatusSenni.Step3_StepMax, StatusSenni.Step3_StepMin, StatusSenni.Step3_Pause, StatusSenni.StepEx_Inertia
                    step_siso = StatusStep.Step3
            End Select
            Return step_siso
        End Get
    End Property

#Region "測定範囲の戻し"
    ''' <summary>
    ''' Non-numeric text returns 0. Numeric text goes through CLng, which rounds any fraction, and
    ''' is then clamped to -1073741824..1073741823. For example, "2000000000" returns 1073741823 and
    ''' "12.5" returns 12.
    ''' </summary>
    Private ReadOnly Property str_int(str As String) As Integer
        Get
            If IsNumeric(str) Then
                Dim w_int As Long = CLng(str)
                If w_int < -1073741824 Then
                    w_int = -1073741824
                ElseIf w_int > 1073741823 Then
                    w_int = 1073741823
                End If
                Return w_int
            Else
                Return 0
            End If
        End Get
    End Property

    '最大動作範囲
    Private Property g_TesMax() As Integer
        Get
            ' The value is parsed from txtMax_Text through str_int, so blank or bad text reads as
            ' 0; the setter writes the plain decimal string.
            Return str_int(txtMax_Text)
        End Get
        Set(ByVal Value As Integer)
            txtMax_Text = Value.ToString
        End Set
    End Property
    Private Property lblMax_Text() As Integer
        Get
            ' The getter reads only the Step 2 label with Val, which takes the leading number
            ' ("123abc" gives 123). The setter writes all three step labels so they stay the same.
            Return Val(lblStep2_Max.Text)
        End Get
        Set(ByVal Value As Integer)
            lblStep2_Max.Text = Value
            lblStep3_Max.Text = Value
            lblStep4_Max.Text = Value
        End Set
    End Property

    '最小動作範囲
    Private Property g_TesMin() As Integer
        Get
            Return str_int(txtMin_Text)
        End Get
        Set(ByVal Value As Integer)
            txtMin_Text = Value.ToString
        End Set
    End Property
    Private Property lblMin_Text() As Integer
        Get
            Return Val(lblStep2_Min.Text)
        End Get
        Set(ByVal Value As Integer)
            lblStep2_Min.Text = Value.ToString
            lblStep3_Min.Text = Value.ToString
            lblStep4_Min.Text = Value.ToString
        End Set
    End Property

    '測定位置
    Private Property g_TesMotor() As Integer
        Get
            ' Position is parsed from lblMotor_Text with the same clamping and 0-on-bad-text rule
            ' as the range properties.
            Return str_int(lblMotor_Text)
        End Get
        Set(ByVal Value As Integer)
            lblMotor_Text = Value.ToString
        End Set
    End Property
    Private Property lblNow_Text() As Integer
        Get
            Return Val(lblStep2_Motor.Text)
        End Get
        Set(ByVal Value As Integer)
            lblStep2_Motor.Text = Value.ToString
            lblStep3_Motor.Text = Value.ToString
            lblStep4_Motor.Text = Value.ToString
        End Set
    End Property
#End Region

    ''' <summary>測定最大指令値</summary>
    Private ReadOnly Property g_MaxMoveValue As Integer
        Get
            ' Taken from the AreaTo of the first GLB_TeuSetting entry only.
            Return Glb0.GLB_TeuSetting(0).AreaTo
        End Get
    End Property

    ''' <summary>
    ''' トレースタイマ
    ''' </summary>
    Private Sub SetTrdStart()
        ' The flags are reset before the thread starts, so the new loop does not see an end
        ' request left from an earlier stop. The thread is a background thread, so it does not
        ' keep the process alive, and it runs at highest priority.
        SelretiaTimer1.Enabled = True
        trd_InReserveCommand = trdReserveCommand.SrvOff '指令応答待ちスレッド再開
        ' do not task cancel
        trd_SrvOff_BeforeTrdEnd = False
        trd_EndReq = False
        ' The loop interval is copied from SelretiaTimer1 once at start; changing the timer interval
        ' later does not reach the running thread.
        trd_Interval = SelretiaTimer1.Interval
        trd = New Thread(AddressOf trd_TaskLoop)
        trd.IsBackground = True
        trd.Priority = Threading.ThreadPriority.Highest
        trd_Running = True
        trd.Start()
    End Sub

    Private Sub g_SetReserveSrvOffBeforeClose()
        ' reserve Task end
        SetReserveSrvOffBeforeTrdEnd()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sets both the servo-off-before-end and end-request flags. It then sleeps 100 ms and pumps
    ''' messages until the servo-off flag is cleared or trd_Running turns False. Pumping keeps the
    ''' UI responsive while this thread waits.
    ''' </summary>
    Private Sub SetReserveSrvOffBeforeTrdEnd()
        trd_SrvOff_BeforeTrdEnd = True
        trd_EndReq = True
        Do
            Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        Loop While trd_SrvOff_BeforeTrdEnd And trd_Running
        'no action
        m_StatusSenni = StatusSenni.None
    End Sub

    Private Sub g_SetReserveTrdEndBeforeClose()
        ' reserve Task end
        SetReserveTrdEnd()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same wait as SetReserveSrvOffBeforeTrdEnd, but it asks for an end without the servo-off
    ''' step. The Do...Loop While body always runs once, so there is at least one 100 ms sleep and
    ''' message pump; it repeats only while the flag is True and trd_Running is True.
    ''' </summary>
    Private Sub SetReserveTrdEnd()
        trd_SrvOff_BeforeTrdEnd = False
        trd_EndReq = True
        Do
            Sleep(100)
            System.Windows.Forms.Application.DoEvents()
        Loop While trd_SrvOff_BeforeTrdEnd And trd_Running
        'no action
        m_StatusSenni = StatusSenni.None
    End Sub

    ''' <summary>Jogスピード</summary>
    Private ReadOnly Property m_JogSpeed() As Integer
        Get
            Dim index As Integer = 0
            ' Entry 0 of GLB_TesJogSetting holds the speed scaling; GetTruthValue applies it to
            ' the grid's raw actSpeed.
            Dim Scale As Double = Glb0.GLB_TesJogSetting(index).Scaling
            Return GetTruthValue(dvgJogSetting_Value.actSpeed, Scale)
        End Get
    End Property

    ''' <summary>Jog加減速時間(msec単位）</summary>
    Private ReadOnly Property m_JogSpeedTime() As Integer
        Get
            ' Entry 1 of GLB_TesJogSetting holds the scaling for the acceleration time.
            Dim index As Integer = 1
            Dim Scale As Double = Glb0.GLB_TesJogSetting(index).Scaling
            Return GetTruthValue(dvgJogSetting_Value.accTime, Scale)
        End Get
    End Property

    ''' <summary>ファイルゲイン オートチューニングコマンドのデータが取得ができなかった場合-1を返す</summary>
    Private ReadOnly Property FGValue(kind As FG.Step1) As Integer
        Get
            ' Any exception while looking up the parameter address or its stored value, such as an
            ' index outside the arrays, returns -1 instead.
            Try
                Return GLB_user_data(Glb0.GLB_FitGain2Step1(kind).assortment, Glb0.GLB_FitGain2Step1(kind).no)
            Catch ex As Exception
                Return -1
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Minimum is set before Maximum; NumericUpDown pulls Value into each new range as it changes.
    ''' Tag is then synced to the possibly clamped Value, so Tag holds the last value the control
    ''' accepted. A failing lookup is swallowed and can leave only the minimum updated.
    ''' </summary>
    Private Sub GetLimMinAndMax(index As Integer, ByRef nud As NumericUpDown)
        Try
            nud.Minimum = Glb0.GLB_RealtimeAutoTuningCommandFormat(index).LimitFrom
            nud.Maximum = Glb0.GLB_RealtimeAutoTuningCommandFormat(index).LimitTo
            If nud.Value <> CDec(nud.Tag) Then
                nud.Tag = nud.Value
            End If
        Catch ex As Exception
            'nop.
        End Try
    End Sub

    ''' <summary>範囲内のデータに制限する</summary>
    Private Function RangeInsideParaValue(assort As Integer, no As Integer, Value As Double) As Double
        Dim Ret As Double
        If Value < GLB_ParaMenu(assort, no).min_data Then
            Ret = GLB_ParaMenu(assort, no).min_data
        ElseIf Value > GLB_ParaMenu(assort, no).max_data Then
            Ret = GLB_ParaMenu(assort, no).max_data
        Else
            Ret = Value
        End If
        Return Ret
    End Function

    ''' <summary>増減分が1以外の授受データの取り出し</summary>
    Private Function GetScale(assort As Integer, no As Integer) As Double
        Dim Ret As Double
        With GLB_ParaMenu(assort, no)
            If InStr(.IncreaseValue, GLB15.DecimalSeparator) > 0 Then
                Ret = .IncreaseValue
            ElseIf IsNumeric(.IncreaseValue) Then
                Ret = .IncreaseValue
            Else
                Ret = 1
            End If
        End With
        Return Ret
    End Function

#End Region


#Region "初期化"

    Private Sub FrmFitGain2_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        'FG_FTが呼び出された証明
        Glb0.GLB_FitGain2Call = True
        ' The toolbar stays disabled through Load and Shown and is re-enabled only at the end of
        ' FrmFitGain2_Shown.
        Panaterm.ToolStrip1.Enabled = False

        GLB15.ErrorClose = False
        LoadFlg = True
        StopFlg = True

        m_Disp_ErrDialog = False

        StartPosition = FormStartPosition.Manual
        Location = New System.Drawing.Point(0, 0)

        Icon = GLB15.rm.GetObject("IcoPANATERM")

        'ドロップダウン表示されたときのイベント
        AddHandler MnuHoZon.DropDown.Opening, AddressOf DropDown_Opening
        AddHandler MnuTenSou.DropDown.Opening, AddressOf DropDown_Opening
        AddHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click

        Dim strHelpPath As String = GLB15.rm.GetString("defFileLanguage")
        ' The help path is the help folder plus the language prefix from resources plus
        ' FitGain2.pdf; if that file is absent, F1 help is switched off for the form.
        Dim Pathstr As String = "help\" & strHelpPath & "FitGain2.pdf"
        Dim FullPath As String = uty.UTY_AppFullPath(Pathstr)

        If System.IO.File.Exists(FullPath) Then
            HelpProvider1.HelpNamespace = FullPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ' A PTM of 0 marks the form as offline; any other value marks it online.
        If PTM = 0 Then
            fOnline = False
        Else
            fOnline = True
        End If

        If AutoScrolEnable(Me.Name, Me.GetType) = True Then
            Me.AutoScroll = True
        End If

        GLB_FG_StepCondition = FG_StepCondition.None

        ' Panels are set up before InitControl builds the control and style arrays, and
        ' InitFitGain runs after both.
        IniPnlStep()
        InitControl()
        InitFitGain()           'ZENを行わない再び開く時の初期設定

        Step2TimeLog.Initialize()
        Step3TimeLog1.Initialize()
        Step3TimeLog2.Initialize()
        Step4TimeLogFric.Initialize()
        Step4TimeLog.Initialize()
        Step5TimeLog.Initialize()

        RedispFlg = False
        SelretiaTimer2.Enabled = True

        '最大動作範囲の取得開始初期化
        GetArea_Start = False
        ' The counter starts at the full command interval, while GetArea_Start is False, so area
        ' acquisition begins idle.
        GetArea_StartCount = GLB_AutoTuningCommandInterval

        MenuScreen.Dispose()
        MnuTenSou.Dispose()

    End Sub

    ''' <summary>
    ''' Runs after the form is first displayed. Parameters and motor data are read before
    ''' SetTrdStart, so the worker starts with limits already set. StopFlg is cleared only after the
    ''' thread is running.
    ''' </summary>
    Private Sub FrmFitGain2_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        InitForcedChange()

        InitParameter()
        InitSysParameter()
        'GP関連パラメータの読込
        If MSDA_RecvOneSysParaAtr(34, 55, False) Then
            GLB_FG2_UseObjEGear = True
            InitGPParameter()
        Else
            GLB_FG2_UseObjEGear = False
        End If
        SetMotorSpec()

        SetSolution()

        RealtimeRecvFlg = False     'ここでリアルタイム受信許可が来てなくても問題はない
        SetTrdStart()
        StopFlg = False
        Panaterm.ToolStrip1.Enabled = True

    End Sub
#End Region

    Private Sub SetMotorSpec()

        ' The linear and type 0 branches fill different globals from different user-data slots.
        ' Any other motor type takes neither branch and leaves the earlier values.
        If GLB_FG2_MoterType = FG2_MoterType.Set_Linear Then
            ScaleNmpP = GLB_user_data(9, 1)
            Pole_pich = GLB_user_data(9, 2)
            Pole_pulse = Math.Round(GLB_user_data(9, 30))
            If Pole_pich = 0 Then
                ' A zero pole pitch is derived from pulses times scale divided by 10^4 and
                ' rounded. For example, 1000 pulses at a scale of 50 gives 50000 / 10000 = 5.
                Pole_pich = Math.Round((Pole_pulse * ScaleNmpP) / (10 ^ 4))
            End If
            MF = GLB_user_data(16, 12)
            ' Fix truncates before CInt. For example, a velocity limit of 5000 gives 2500 for the
            ' half value and 4166 for the five-sixths value (4166.67 truncated). The maximum
            ' starts at the half value.
            Limit_Vel_Harf = CInt(Fix(GLB_user_data(9, 10) / 2))
            Limit_Vel_5div6 = CInt(Fix(GLB_user_data(9, 10) * 5 / 6))
            Limit_Vel_MAX = Limit_Vel_Harf
            Limit_Trq_Harf = CInt(Fix(GLB_user_data(16, 14) / 2))

            ' And binds tighter than Or, so Next is disabled when the scale is 0, when both pole
            ' pitch and pole pulse are 0, or when the velocity limit is 0. The pitch tested here
            ' is the possibly derived one, so a product under 5000 rounds it to 0.
            If ScaleNmpP = 0 Or Pole_pich = 0 And Pole_pulse = 0 Or CInt(GLB_user_data(9, 10)) = 0 Then
                BtnStepNext.Enabled = False
            End If
        ElseIf GLB_FG2_MoterType = 0 Then
            Pole_pair = GLB_user_data(16, m_FitGainExtractionDataDateCount)
            JT = GLB_user_data(16, 12)
            Limit_Vel_Harf = CInt(Fix(GLB_user_data(16, 13) / 2))
            Limit_Vel_5div6 = CInt(Fix(GLB_user_data(16, 13) * 5 / 6))
            Limit_Vel_MAX = Limit_Vel_Harf
            Limit_Trq_Harf = CInt(Fix(GLB_user_data(16, 14) / 2))
        End If

        If GLB_FG2_UseObjEGear Then
            Dim pa As New Glb0.Para()
            ' The list names assortment 34, numbers 55, 56, 61, 62, 64 and 65, and is received in
            ' one call. If receiving fails, Exit Sub skips the CalcEGear and LimitVel updates,
            ' which keep their earlier values.
            ParasEGear = New List(Of Glb0.Para)

            pa.assortment = 34
            pa.no = 55
            ParasEGear.Add(pa)
            pa.assortment = 34
            pa.no = 56
            ParasEGear.Add(pa)
            pa.assortment = 34
            pa.no = 61
            ParasEGear.Add(pa)
            pa.assortment = 34
            pa.no = 62
            ParasEGear.Add(pa)
            pa.assortment = 34
            pa.no = 64
            ParasEGear.Add(pa)
            pa.assortment = 34
            pa.no = 65
            ParasEGear.Add(pa)

            Dim ps As Glb0.Para() = ParasEGear.ToArray
            If Not MSDA_RecvUserPara(ps, True) Then
                Exit Sub
            End If
        End If

        ' Both values are computed last, after the motor-type values and any gear parameters have
        ' been loaded.
        CalcEGear = ElectricGear()
        LimitVel = GLB_SelretiaGetLimitVel()
    End Sub

End Class
End Namespace
