' Runs the first stage of a servo trial run. The operator switches the servo off and on, edits jog
' and protect parameters in two grids, then jogs or steps the motor to record a maximum and a
' minimum position before moving on to FrmSelretia or skipping. UI handlers never talk to the
' drive directly: they write a request into trd_InReserveCommand. A background thread started in
' Load calls Send_Command once per Timer1 interval; it issues the drive call and hands back
' m_ReserveCommand, trd_OutErrByt and the step positions. Timer1_Tick on the UI thread turns those
' results into labels and the slider, and Timer2_Tick shows the error window and dialogs that the
' worker flagged. Protect parameter values are snapshotted in Load and written back by
' RestoreProtectParams; shutdown sets trd_EndReq, can ask for servo-off first, and waits on
' trd_Running.
#Region " Imports "
Imports System.Threading
Imports DataGridViewNumericUpDownElements
Imports System.IO
#End Region

Namespace Project1
Public Class FrmSelretiaSetting

#Region " New "
    ''' <summary>
    ''' 倍率
    ''' </summary>
    ''' <remarks></remarks>
    Const OverSpeedCoefficient As Double = 2.0#

    ''' <summary>
    ''' 初期化処理
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()

        ' InitializeComponent has to run before anything else here, because the label and font
        ' assignments below touch designer-created controls.
        Me.InitializeComponent()

        'MDI設定
        Me.MdiParent = Panaterm
        ' The form becomes an MDI child of Panaterm, and Panaterm is shown so the child has a
        ' visible container when it opens.
        Panaterm.Show()

        ' The size comes from the Form_Size enum (813 x 575), so it overrides any size set in the
        ' designer.
        Me.Width = Form_Size.Width
        Me.Height = Form_Size.Height

        ' One Font object is fetched and assigned to the heading label and all three step labels,
        ' so they share the same font instance.
        Dim font As Font
        font = AppFonts.MiddleFont(True)
        Me.Label1.Font = font
        Me.lblSTEP1.Font = font
        Me.lblSTEP2.Font = font
        Me.lblSTEP3.Font = font

    End Sub
#End Region

#Region "定数宣言＆変数宣言"
    ''' <summary>
    ''' The enum is used only as a pair of integer constants for the fixed form size.
    ''' </summary>
    Private Enum Form_Size
        Width = 813
        Height = 575
    End Enum

    ''' <summary>
    ''' These are ImageList indices for the released (0) and pressed (1) look of the four jog and
    ''' step toggle buttons; chk_CheckedChanged picks between them.
    ''' </summary>
    Private Enum CheckImage
        Up = 0
        Down = 1
    End Enum

    ''' <summary>
    ''' This is the result the worker thread reports back through m_ReserveCommand. Timer1_Tick acts
    ''' only on SrvOn and Wait. UI handlers write None to clear an old result before they queue a
    ''' new request, so that a stale SrvOn or Wait is not acted on.
    ''' </summary>
    Private Enum ReserveCommand
        None = -1
        SrvOff = 0
        SrvOn = 1
        Wait = 9
    End Enum

    ''' <summary>
    ''' The numeric order matters: several handlers test m_StatusStep &gt;= Step2 to mean that the
    ''' servo has been switched on.
    ''' </summary>
    Private Enum StatusStep
        None = 0
        Step1 = 1
        Step2 = 2
    End Enum

    ''' <summary>
    ''' This is the fine-grained UI state. Disp_Button sets it together with the matching button
    ''' states, and error paths and close paths reset it to None, which maps to StatusStep.None.
    ''' </summary>
    Private Enum StatusSenni
        None = 0        '未行選択時
        Step1_Kidou     '起動時
        Step1_SrvOff    'SrvOff時
        Step2_SrvLock   'Step2-1～5時
        Step2_JogCcw
        Step2_JogCw
        Step2_StepMax
        Step2_StepMin
    End Enum

    ''' <summary>
    ''' Set to True in Load; trd_TaskLoop leaves its loop on any pass where this is False.
    ''' </summary>
    Private LoadFlg As Boolean = False     '初期化完了フラグ
    ''' <summary>
    ''' True only while Load runs, and cleared once the worker thread has been started.
    ''' </summary>
    Private StopFlg As Boolean = False      ''Formクローズフラグ  

    ''' <summary>
    ''' There is one latch per toggle button, in the order JogCcw, JogCw, StepMax, StepMin. A second
    ''' press (for example key auto-repeat) is ignored until the matching release clears the latch.
    ''' </summary>
    Private MouseDownFlg(3) As Boolean
    ''' <summary>
    ''' Disp_Err queues an error only while this is True. ConnectError clears it, so later errors
    ''' are dropped once the connection is reported lost.
    ''' </summary>
    Private fOnline As Boolean              '切断要求ﾌﾗｸﾞ

#Region "Errフォーム情報格納変数"
    ''' <summary>
    ''' These three fields hand off an error from the worker to the UI. Disp_Err fills them on the
    ''' worker and waits. Timer2_Tick shows FrmSelretiaErr with the title and code, then clears
    ''' m_Disp_Err, which releases the wait.
    ''' </summary>
    Private m_Disp_Err As Boolean '通信エラーメッセージフラグ
    Private m_Title As String '通信エラーメッセージタイトル
    Private m_ErrByt As Short '通信エラーコード
#End Region

    ''' <summary>
    ''' This is True while a modal confirmation or message box is open. Send_Command skips its
    ''' overrun-error handling while it is set, so the same command is simply retried on the next
    ''' pass.
    ''' </summary>
    Private m_Disp_MsgBox As Boolean

    ''' <summary>
    ''' CheckStepPatternErr sets this on the worker when a jog speed is over the limit. Timer2_Tick
    ''' later shows the message and clears it.
    ''' </summary>
    Private m_Disp_ErrDialog As Boolean

    ''' <summary>
    ''' Starts True. It goes False after the first error dialog of an episode, so repeats are not
    ''' shown again. Timer2_Tick and Disp_Button also use it to enable the SRVOFF button.
    ''' </summary>
    Private PVT_NoErr As Boolean = True '前回に送信時のMIF通信エラーフラグ
#End Region


#Region " 共通変数 "
    ''' <summary>
    ''' The background worker created in Load; it runs trd_TaskLoop.
    ''' </summary>
    Private trd As System.Threading.Thread
    ''' <summary>
    ''' A copy of Timer1.Interval taken just before the thread starts. Later changes to
    ''' Timer1.Interval do not reach the worker.
    ''' </summary>
    Private trd_Interval As Integer
    ''' <summary>
    ''' The worker sets this on every failure path that drops the servo. Timer1_Tick then closes the
    ''' form and asks for servo-off before the thread ends.
    ''' </summary>
    Private trd_err_teunsetting As Boolean = False

    ''' <summary>
    ''' Set True before Start and False when trd_TaskLoop exits. The wait loops in the close helpers
    ''' poll it so they cannot spin forever once the thread is gone.
    ''' </summary>
    Private trd_Running As Boolean = False

    ''' <summary>
    ''' This is the request mailbox. The UI writes the next command and the worker reads it once per
    ''' pass; the worker also rewrites it to chain commands, for example a motion command, then
    ''' ErrGet, then SrvOn.
    ''' </summary>
    Private trd_InReserveCommand As trdReserveCommand
    Private trd_InMotorValue As Integer
    Private trd_InMotorMin As Integer
    Private trd_InMotorMax As Integer
    Private trd_InJogSpeed As Integer
    Private trd_InJogSpeedTime As Integer

    Private trd_OutMotorValue As Integer
    Private trd_OutMotorMin As Integer
    Private trd_OutMotorMax As Integer
    ''' <summary>
    ''' Send_Command writes this in its Finally block on every pass, even when an exception was
    ''' swallowed. Timer1_Tick and chk_MouseDownSub test bit 8 of it.
    ''' </summary>
    Private trd_OutErrByt As Short

#End Region

#Region " Property "
    ''' <summary>
    ''' Wraps the shared global GLB_trd_EndReq, so a stop request set anywhere that uses the global
    ''' reaches this form's worker.
    ''' </summary>
    Private Property trd_EndReq() As Boolean
        Get
            Return GLB_trd_EndReq
        End Get
        Set(ByVal value As Boolean)
            GLB_trd_EndReq = value
        End Set
    End Property
    ''' <summary>
    ''' Also backed by a global. The worker clears it after the servo-off attempt, which is what
    ''' releases the wait loops in the close helpers.
    ''' </summary>
    Private Property trd_SrvOff_BeforeTrdEnd() As Boolean
        Get
            Return GLB_trd_SrvOff_BeforeTrdEnd
        End Get
        Set(ByVal value As Boolean)
            GLB_trd_SrvOff_BeforeTrdEnd = value
        End Set
    End Property


    ''' <summary>
    ''' These are the commands the worker can run. The values do not line up with ReserveCommand
    ''' even where the names match (SrvOff is 1 here but 0 there), so the two enums must never be
    ''' cast into each other.
    ''' </summary>
    Private Enum trdReserveCommand
        None = -1
        SrvStop = 0
        SrvOff = 1
        SrvOn = 2
        JogCcw
        JogCw
        StepMax
        StepMin
        ErrGet
    End Enum
#End Region

#Region "パスワード&ユーザファイル名(共有変数)"

    Private m_UsrFileName As String = "users"
    Private Const m_UsrFileIndex As String = "Selretia"

#End Region

#Region " Form Magnification "
    ''' <summary>
    ''' grpX and grpY multiply every drawing coordinate by these factors; at 1 the drawing is done
    ''' at designer pixel size.
    ''' </summary>
    Private ScaleX As Single = 1
    Private ScaleY As Single = 1
#End Region

#Region " Slider Picture "
    ''' <summary>
    ''' An off-screen image of the slider. It is rebuilt whenever the position changes, and
    ''' PicSlider_Paint only copies it to the screen.
    ''' </summary>
    Private PicSliderBitmap As Bitmap
#End Region

    Private m_StatusSenni As StatusSenni

    ''' <summary>
    ''' Maps the fine state onto a step. StatusSenni.None, and any value not listed, gives
    ''' StatusStep.None.
    ''' </summary>
    Private ReadOnly Property m_StatusStep() As StatusStep
        Get
            m_StatusStep = StatusStep.None
            Select Case m_StatusSenni
                Case StatusSenni.Step1_Kidou, StatusSenni.Step1_SrvOff
                    m_StatusStep = StatusStep.Step1

                Case StatusSenni.Step2_JogCcw, StatusSenni.Step2_JogCw, _
                    StatusSenni.Step2_SrvLock, StatusSenni.Step2_StepMax, StatusSenni.Step2_StepMin
                    m_StatusStep = StatusStep.Step2

            End Select
        End Get
    End Property

#Region " 標準色設定（変更不可） "
    ''' <summary>
    ''' These fixed system colours mark the active step label (highlight) and the inactive ones
    ''' (control colours).
    ''' </summary>
    Private m_SelectionBackColor As Color = SystemColors.Highlight
    Private m_SelectionForeColor As Color = SystemColors.HighlightText

    Private m_BackColor As Color = SystemColors.Control
    Private m_ForeColor As Color = SystemColors.ControlText
#End Region

    ''' <summary>
    ''' These arrays mirror the grid cells by (row, column). They are filled by the CellValueChanged
    ''' handlers, so the worker thread can read the edited values without touching the grid
    ''' controls.
    ''' </summary>
    Private dvgJogSetting_Value(,) As Object
    Private dvgProtectSetting_Value(,) As Object

    ''' <summary>
    ''' The last result the worker reported to the UI thread; see ReserveCommand.
    ''' </summary>
    Private m_ReserveCommand As ReserveCommand
    ''' <summary>
    ''' The worker sets this to ask the UI thread to check chkOff after an overrun error, because
    ''' only the UI thread may touch controls. Timer1_Tick acts on it and clears it.
    ''' </summary>
    Private m_ReserveChkOff As Boolean = False
    ''' <summary>
    ''' Makes sure the saved protect values are written back at most once per servo-on period.
    ''' CmdOn_Click clears it when the servo is switched on.
    ''' </summary>
    Private m_ParamsRestored As Boolean = False

    ''' <summary>
    ''' Load fills these parallel arrays: parameter IDs and the values saved at start. They are
    ''' split into user lists and system lists so that RestoreProtectParams can use the matching
    ''' send call for each.
    ''' </summary>
    Private Paras_Tes() As Para
    Private Paras_Tes_Data() As Double
    Private Paras_Teu() As Para
    Private Paras_Teu_Data() As Double
    Private Paras_Tes_sys() As Para
    Private Paras_Tes_Data_sys() As Double
    Private Paras_Teu_sys() As Para
    Private Paras_Teu_Data_sys() As Double

#Region " JOG値 "
    ''' <summary>
    ''' Converts the displayed jog speed in grid row 0 back to drive units. Example: a cell value of
    ''' 150 with Scaling 0.1 gives 1500. The Double result is narrowed to Integer on return, so
    ''' fractions are rounded.
    ''' </summary>
    Private ReadOnly Property m_JogSpeed() As Integer
        Get
            m_JogSpeed = Nothing

            Dim i As Integer = 0 'JOG速度のID   
            Dim Scaling As Double
            Scaling = GLB_TesJogSetting(i).Scaling

            m_JogSpeed = GetTruthValue( _
                            dvgJogSetting_Value(i, 2), Scaling)
        End Get
    End Property

    ''' <summary>
    ''' The same conversion as m_JogSpeed, but it reads grid row 1 together with its own Scaling.
    ''' </summary>
    Private ReadOnly Property m_JogSpeedTime() As Integer
        Get
            m_JogSpeedTime = Nothing

            Dim i As Integer = 1 'JOG速度のID   
            Dim Scaling As Double
            Scaling = GLB_TesJogSetting(i).Scaling

            m_JogSpeedTime = GetTruthValue( _
                            dvgJogSetting_Value(i, 2), Scaling)

        End Get
    End Property

    ''' <summary>
    ''' Parses text to Integer and clamps it to plus or minus 1073741823. Examples: "2000000000"
    ''' gives 1073741823; "abc" or an empty string gives 0. The clamp keeps differences such as max
    ''' - position inside Integer range.
    ''' </summary>
    Private ReadOnly Property str_int(ByVal str As String) As Integer
        Get
            If IsNumeric(str) Then
                Dim lng As Long = CLng(str)
                If lng < -1073741823 Then
                    lng = -1073741823
                ElseIf lng > 1073741823 Then
                    lng = 1073741823
                End If
                str_int = CInt(lng)
            Else
                str_int = 0
            End If
        End Get
    End Property

#End Region
#Region " Step動作量関連 "
    ''' <summary>
    ''' Backing text for the step maximum. txtMax_TextChanged updates it only while the textbox is
    ''' enabled, and the worker reads and writes it through g_TesMax instead of touching the
    ''' TextBox.
    ''' </summary>
    Private txtMax_Text As String

    ''' <summary>
    ''' Step動作量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property g_TesMax() As Integer
        Get
            ' A non-numeric or empty value reads as 0 through str_int.
            g_TesMax = str_int(txtMax_Text)
        End Get
        Set(ByVal Value As Integer)
            txtMax_Text = Value.ToString
        End Set
    End Property
    ''' <summary>
    ''' CmdNext_Click sets this to False and CmdSkip_Click sets it to True before the next form is
    ''' opened.
    ''' </summary>
    Private m_SkipFlg As Boolean
    Public Property g_SkipFlg() As Boolean
        Get
            Return m_SkipFlg
        End Get
        Set(ByVal Value As Boolean)
            m_SkipFlg = Value
        End Set
    End Property
    Private txtMin_Text As String

    ''' <summary>
    ''' Step動作量
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property g_TesMin() As Integer
        Get
            g_TesMin = str_int(txtMin_Text)
        End Get
        Set(ByVal Value As Integer)
            txtMin_Text = Value.ToString
        End Set
    End Property
#End Region
#Region " 現在位置関連 "
    ''' <summary>
    ''' Backing text for the current position. Send_Command writes it in its Finally block and
    ''' Timer1_Tick copies it into lblMotor.
    ''' </summary>
    Private lblMotor_Text As String
    ''' <summary>
    ''' 現在位置
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property g_TesMotor() As Integer
        Get
            g_TesMotor = str_int(lblMotor_Text)
        End Get
        Set(ByVal Value As Integer)
            lblMotor_Text = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' A snapshot of whether the servo was locked, taken by SetIsSrvLock just before this form
    ''' hides for the next one.
    ''' </summary>
    Private m_IsSrvLock As Boolean
    Public ReadOnly Property g_IsSrvLock() As Boolean
        Get
            Return m_IsSrvLock
        End Get
    End Property
    ''' <summary>
    ''' Must run before Disp_Button changes m_StatusSenni. For StatusSenni.None neither case matches
    ''' and the previous value stays.
    ''' </summary>
    Private Sub SetIsSrvLock()
        Select Case m_StatusSenni
            Case StatusSenni.Step1_Kidou, _
                  StatusSenni.Step1_SrvOff
                m_IsSrvLock = False
            Case StatusSenni.Step2_JogCcw, _
                 StatusSenni.Step2_JogCw, _
                 StatusSenni.Step2_StepMax, _
                 StatusSenni.Step2_StepMin, _
                 StatusSenni.Step2_SrvLock
                m_IsSrvLock = True
        End Select
    End Sub

#End Region
#Region " 動作可能領域（最大）関連 "
    ''' <summary>
    ''' The AreaTo of the first Teu setting is used as the jog travel distance, so a jog runs until
    ''' it is stopped rather than for a fixed short step.
    ''' </summary>
    Public ReadOnly Property g_MaxMoveValue() As Integer
        Get
            Return GLB_TeuSetting(0).AreaTo
        End Get
    End Property
#End Region

#Region " サーボOFF予約 "
    ''' <summary>
    ''' Public entry that puts the form back into the start state. It queues a servo-off for the
    ''' worker, points the worker at this form (GLB_trd_InFormNo = 1) and restarts Timer1.
    ''' </summary>
    Public Sub g_SetReserveSrvOff()
        Disp_Button(StatusSenni.Step1_Kidou)
        trd_InReserveCommand = trdReserveCommand.SrvOff
        GLB_trd_InFormNo = 1
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Asks the worker to switch the servo off and then exit, and pumps messages every 100 ms until
    ''' the worker clears the flag or stops. Setting the state to None before Close makes
    ''' m_StatusStep None, so FormClosing skips its confirmation prompt.
    ''' </summary>
    Public Sub g_SetReserveSrvOffBeforeClose()
        trd_SrvOff_BeforeTrdEnd = True
        trd_EndReq = True
        Do
            Sleep(100)
            Application.DoEvents()
        Loop While (trd_SrvOff_BeforeTrdEnd And trd_Running)
        Me.m_StatusSenni = StatusSenni.None
        Me.Close()
    End Sub

    ''' <summary>
    ''' The same wait as g_SetReserveSrvOffBeforeClose but without closing. It is used from close
    ''' and timer paths that are already shutting down.
    ''' </summary>
    Private Sub SetReserveSrvOffBeforeTrdEnd()
        trd_SrvOff_BeforeTrdEnd = True
        trd_EndReq = True
        Do
            Sleep(100)
            Application.DoEvents()
        Loop While (trd_SrvOff_BeforeTrdEnd And trd_Running)
        Me.m_StatusSenni = StatusSenni.None
    End Sub

    ''' <summary>
    ''' Stops the worker without a servo-off and closes at once, without waiting for trd_Running.
    ''' </summary>
    Public Sub g_SetReserveTrdEndBeforeClose()
        trd_SrvOff_BeforeTrdEnd = False
        trd_EndReq = True
        Me.Close()
    End Sub
#End Region

    Private m_RetryCount As Integer

    ''' <summary>
    ''' SetMotorTypePara rebuilds this list, and SetMotorSpec reads the listed parameters in one
    ''' MSDA_RecvUserPara call.
    ''' </summary>
    Private ParasMotor As List(Of Para)

#Region " ソフトウェアトリミング用"

    ''' <summary>
    ''' Reads the drive's motor type, control mode, resolution and gear ratios into
    ''' GLB_SelretiaDrvVelLimit, and derives LimitVel, which CheckStepPatternErr compares against. Each
    ''' failed read ends the sub early. The remaining fields then keep the values
    ''' GLB_SelretiaDrvVelLimit.Initialize gave them in Load.
    ''' </summary>
    Private Sub SetMotorSpec()

        ' These are the outputs of MSDA_ExtStatus. bql being True or bqv being 255 is handled as
        ' "no status reply", per the comment below.
        Dim bql As Boolean = True
        Dim bqv As Integer = 0
        Dim ret3 As Boolean

        ' Whether the system parameter at (34, 55) can be read decides fUseObjEGear, which later
        ' chooses both the parameter list and the gear formula.
        If MSDA_RecvOneSysParaAtr(34S, 55S, False) Then
            GLB_SelretiaDrvVelLimit.fUseObjEGear = True
        Else
            GLB_SelretiaDrvVelLimit.fUseObjEGear = False
        End If

        ' ret3 is checked only in the branch where a status reply was received.
        ret3 = MSDA_ExtStatus(5, 1, bql, bqv)
        'FG009 3軸D軸の制御モードはサーボOFF状態だとコマンド応答なし対応
        If bql Or bqv = 255 Then
            'Status応答なし
            If PMT_ChkAtr(9S, 0S, 128S) Then
                GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal
            Else
                If Not MSDA_RecvOneGpPara(9, 0, True) Then
                    Exit Sub
                End If
                'UserパラメータID9と5003の同期処理
                If GLB_AmpType = ModAmpInfo.AmpTypeStatus.stsSingleAxis Or _
                   GLB_SelretiaDrvVelLimit.fUseObjEGear Then

                    If Not MSDA_RecvOneSysPara(16, 0) Then
                        Exit Sub
                    End If

                    ' The user-parameter motor type (9, 0) is trusted only when system parameter
                    ' (16, 0) equals 7; any other value falls back to Set_Normal.
                    If GLB_user_data(16, 0) = 7 Then
                        GLB_SelretiaDrvVelLimit.MotorType = GLB_user_data(9, 0)
                    Else
                        GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal
                    End If
                Else
                    GLB_SelretiaDrvVelLimit.MotorType = GLB_user_data(9, 0)
                End If
            End If
        Else
            'SVカード装着、音響カード装着の場合
            '5003にアクセスし、値を取得する
            If ret3 Then
                '5003から取得した値を直接代入する
                GLB_SelretiaDrvVelLimit.MotorType = bqv
            Else
                GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal
                Exit Sub
            End If
        End If

        ' CtrlMode is taken from the first byte of the receive buffer after MSDA_Status succeeds;
        ' without that reply the rest of the spec is not updated.
        If MSDA_Status() Then

            GLB_SelretiaDrvVelLimit.CtrlMode = com.rcv_buf(0)

            ' Must come after MotorType and CtrlMode are known, because both decide which
            ' parameters go into ParasMotor.
            Call SetMotorTypePara()
            If MSDA_RecvUserPara(ParasMotor.ToArray, True) Then

                If GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal Then

                    ' Normal motors use the default encoder pulses per revolution; other motor
                    ' types use user parameter (9, 1).
                    GLB_SelretiaDrvVelLimit.Resolution = CInt(GlbVer.GLB_DefEncPpr)
                Else

                    GLB_SelretiaDrvVelLimit.Resolution = GLB_user_data(9, 1)
                End If

                If GLB_SelretiaDrvVelLimit.fUseObjEGear Then
                    GLB_SelretiaDrvVelLimit.CalcEGear = GLB_SelretiaCalcEGearObj()

                ElseIf GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal Then

                    ' For a normal motor without object gears, the first non-zero numerator wins:
                    ' Resolution/(0,8), then (0,9)/(0,10), then Resolution/(0,10). Example:
                    ' (0,8)=0, (0,9)=0, Resolution 10000 and (0,10) 2500 give CalcEGear 4.
                    If GLB_user_data(0, 8) = 0 Then
                        If GLB_user_data(0, 9) = 0 Then
                            GLB_SelretiaDrvVelLimit.CalcEGear = GLB_SelretiaDrvVelLimit.Resolution / _
                                                            GLB_user_data(0, 10)
                        Else
                            GLB_SelretiaDrvVelLimit.CalcEGear = GLB_user_data(0, 9) / _
                                                            GLB_user_data(0, 10)
                        End If
                    Else
                        GLB_SelretiaDrvVelLimit.CalcEGear = GLB_SelretiaDrvVelLimit.Resolution / _
                                                        GLB_user_data(0, 8)
                    End If
                Else
                    ' Other motor types use a ratio of 1 when (0, 9) is zero, otherwise (0, 9)/(0,
                    ' 10).
                    If GLB_user_data(0, 9) = 0 Then
                        GLB_SelretiaDrvVelLimit.CalcEGear = 1
                    Else
                        GLB_SelretiaDrvVelLimit.CalcEGear = GLB_user_data(0, 9) / _
                                                        GLB_user_data(0, 10)
                    End If
                End If

                'モーション制御モード Or 単軸
                If GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal Then

                    ' The external gear is computed only for a normal motor in CtrlMode 3; a
                    ' normal motor in any other mode gets 1, and other motor types leave
                    ' CalcExtGear unassigned here.
                    If GLB_SelretiaDrvVelLimit.CtrlMode = 3 Then

                        If GLB_user_data(3, 24) = 0 Then
                            GLB_SelretiaDrvVelLimit.CalcExtGear = GLB_SelretiaDrvVelLimit.Resolution / _
                                                            GLB_user_data(3, 25)
                        Else
                            GLB_SelretiaDrvVelLimit.CalcExtGear = GLB_user_data(3, 24) / _
                                                            GLB_user_data(3, 25)
                        End If
                    Else
                        GLB_SelretiaDrvVelLimit.CalcExtGear = 1

                    End If

                End If

                '制限速度を設定する
                GLB_SelretiaDrvVelLimit.LimitVel = GLB_SelretiaGetLimitVel()

            End If
        End If

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds ParasMotor from scratch so it holds exactly the parameters SetMotorSpec reads for
    ''' this motor type and control mode. The single Para variable is refilled and added once for
    ''' each (assortment, no) pair.
    ''' </summary>
    Private Sub SetMotorTypePara()
        Dim Para As Para = Nothing

        ParasMotor = New List(Of Para)

        If GLB_SelretiaDrvVelLimit.fUseObjEGear Then

            If GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal Then
                If GLB_SelretiaDrvVelLimit.CtrlMode = 3 Then

                    Para.assortment = 3
                    Para.no = 24
                    ParasMotor.Add(Para)

                    Para.assortment = 3
                    Para.no = 25
                    ParasMotor.Add(Para)
                End If
            Else
                'モーター設定
                Para.assortment = 9 'バグの為,基準軸として取得
                Para.no = 1
                ParasMotor.Add(Para)
            End If

            '電子ギヤ関連
            Para.assortment = 34
            Para.no = 55
            ' The six group-34 gear parameters are collected in ParasEGear and also appended to
            ' ParasMotor, so the one MSDA_RecvUserPara call in SetMotorSpec fetches them.
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)

            Para.assortment = 34
            Para.no = 56
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)


            Para.assortment = 34
            Para.no = 61
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)

            Para.assortment = 34
            Para.no = 62
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)

            Para.assortment = 34
            Para.no = 64
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)

            Para.assortment = 34
            Para.no = 65
            GLB_SelretiaDrvVelLimit.ParasEGear.Add(Para)

            'プロテクトリストに追加
            ParasMotor.AddRange(GLB_SelretiaDrvVelLimit.ParasEGear)

        Else

            If GLB_SelretiaDrvVelLimit.MotorType = FG2_MoterType.Set_Normal Then
                'エンコーダ分周比設定数値
                Para.assortment = 0
                ' Without object gears, a normal motor needs the three values behind the encoder
                ' divider formula in SetMotorSpec: (0,8), (0,9) and (0,10).
                Para.no = 8
                ParasMotor.Add(Para)

                Para.assortment = 0
                Para.no = 9
                ParasMotor.Add(Para)

                Para.assortment = 0
                Para.no = 10
                ParasMotor.Add(Para)

                If GLB_SelretiaDrvVelLimit.CtrlMode = 3 Then
                    'ユーザパラメータ
                    Para.assortment = 3
                    Para.no = 24
                    ParasMotor.Add(Para)

                    Para.assortment = 3
                    Para.no = 25
                    ParasMotor.Add(Para)
                End If

            Else
                'モーター設定
                Para.assortment = 0
                ' Non-normal motors need (0,9) and (0,10) for the gear ratio, plus (9,1), which
                ' SetMotorSpec reads as Resolution.
                Para.no = 9
                ParasMotor.Add(Para)
                'モーター設定
                Para.assortment = 0
                Para.no = 10
                ParasMotor.Add(Para)
                'モーター設定
                Para.assortment = 9 'バグの為,基準軸として取得
                Para.no = 1
                ParasMotor.Add(Para)
            End If

        End If
    End Sub
#Region " Form KeyPreview "
    ''' <summary>
    ''' Esc is mapped to the SRVOFF button: checking chkOff runs chkOff_CheckedChanged, which
    ''' requests servo-off if the servo is on.
    ''' </summary>
    Private Sub FrmSelretiaSetting_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress


        Dim KeyChar As String
        KeyChar = e.KeyChar.ToString

        If KeyChar = ChrW(27) Then
            If Me.chkOff.Checked = False Then
                Me.chkOff.Checked = True
            End If
            Exit Sub
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Redraws the slider every time the form is activated, so returning from another window shows
    ''' the current position.
    ''' </summary>
    Private Sub FrmSelretiaSetting_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
        Disp_Slider(Me.PicSliderBitmap)
        Me.PicSlider.Invalidate()

    End Sub
#Region " Form Load"
    Private Sub FrmSelretiaSetting_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The Panaterm toolbar stays disabled for the whole initialisation and is turned back on
        ' after the worker has started.
        Panaterm.ToolStrip1.Enabled = False
        Me.StartPosition = FormStartPosition.Manual
        Me.Location = New Point(0, 0)

        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        Me.LoadFlg = True
        ' StopFlg stays True for the rest of Load and is cleared only after the worker thread has
        ' been started.
        StopFlg = True  '停止ﾌﾗｸﾞON
        Me.m_StatusSenni = StatusSenni.None
        Me.m_ReserveCommand = ReserveCommand.None

        ' Online until ConnectError reports otherwise; Disp_Err depends on it.
        Me.fOnline = True

        ' Resets the global drive limits before SetMotorSpec, which runs later in Shown, fills
        ' them. Until then CheckStepPatternErr compares against these initial values.
        GLB_SelretiaDrvVelLimit.Initialize()

        ' Timer2 starts polling for error and dialog requests before the worker thread exists, so
        ' nothing the worker flags is missed.
        Timer2.Enabled = True

        Me.m_Disp_Err = False
        Me.m_Disp_MsgBox = False
        Me.m_Disp_ErrDialog = False
        ' Both flags are globals, so values left by an earlier run would otherwise stop the new
        ' worker at once.
        Me.trd_EndReq = False
        Me.trd_SrvOff_BeforeTrdEnd = False

        Dim wkStrPath As String

        '=== ヘルプファイルのフルパス
        wkStrPath = "help\" & rm.GetString("defFileLanguage").ToString & "TrialRun.pdf"
        wkStrPath = UTY_AppFullPath(wkStrPath)

        If File.Exists(wkStrPath) Then
            Me.HelpProvider1.HelpNamespace = wkStrPath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If


        Dim i As Short
        ' Clears the four press latches, so no button starts out locked.
        For i = 0 To 3
            Me.MouseDownFlg(i) = False
        Next

        ' Tells the worker loop to call this form's Send_Command.
        GLB_trd_InFormNo = 1
        Timer1.Interval = GLB_TeTimer1Interval
        ''↓上記 必要だったパラメータ

        ReDim Me.Paras_Tes(UBound(GLB_TesProtectSetting))
        ReDim Me.Paras_Tes_Data(UBound(GLB_TesProtectSetting))

        ReDim Me.Paras_Tes_sys(UBound(GLB_TesProtectSetting))
        ReDim Me.Paras_Tes_Data_sys(UBound(GLB_TesProtectSetting))

        Dim pTes As New List(Of Para)
        Dim pTes_Data As New List(Of Double)
        Dim pTes_sys As New List(Of Para)
        Dim pTes_Data_sys As New List(Of Double)

        ' Snapshots every Tes protect parameter's current value from GLB_user_data. Bunrui above
        ' 15 goes to the system lists and the rest to the user lists; for example Bunrui 34 goes
        ' to Paras_Tes_sys and Bunrui 3 to Paras_Tes. RestoreProtectParams writes these saved
        ' values back later.
        For i = LBound(GLB_TesProtectSetting) To UBound(GLB_TesProtectSetting) 'カウンタ1からカウンタ回す

            Dim pTesPara As New Para

            If GLB_TesProtectSetting(i).Bunrui > 15 Then
                pTesPara.assortment = GLB_TesProtectSetting(i).Bunrui
                pTesPara.no = GLB_TesProtectSetting(i).No
                pTes_sys.Add(pTesPara)
                pTes_Data_sys.Add(GLB_user_data(GLB_TesProtectSetting(i).Bunrui, GLB_TesProtectSetting(i).No))
            Else
                pTesPara.assortment = GLB_TesProtectSetting(i).Bunrui
                pTesPara.no = GLB_TesProtectSetting(i).No
                pTes.Add(pTesPara)
                pTes_Data.Add(GLB_user_data(GLB_TesProtectSetting(i).Bunrui, GLB_TesProtectSetting(i).No))
            End If

        Next

        ' The arrays sized by ReDim above are replaced by these exact-length arrays; an empty list
        ' gives a zero-length array.
        Paras_Tes = pTes.ToArray()
        Paras_Tes_Data = pTes_Data.ToArray()
        Paras_Tes_sys = pTes_sys.ToArray()
        Paras_Tes_Data_sys = pTes_Data_sys.ToArray()

        ReDim Me.Paras_Teu(UBound(GLB_TeuProtectSetting))
        ReDim Me.Paras_Teu_Data(UBound(GLB_TeuProtectSetting))

        ReDim Me.Paras_Teu_sys(UBound(GLB_TeuProtectSetting))
        ReDim Me.Paras_Teu_Data_sys(UBound(GLB_TeuProtectSetting))

        Dim pTeu As New List(Of Para)
        Dim pTeu_Data As New List(Of Double)
        Dim pTeu_sys As New List(Of Para)
        Dim pTeu_Data_sys As New List(Of Double)

        ' The same user/system split and snapshot, done for the Teu protect settings.
        For i = LBound(GLB_TeuProtectSetting) To UBound(GLB_TeuProtectSetting)

            Dim pTeuPara As New Para

            If GLB_TeuProtectSetting(i).Bunrui > 15 Then
                pTeuPara.assortment = GLB_TeuProtectSetting(i).Bunrui
                pTeuPara.no = GLB_TeuProtectSetting(i).No
                pTeu_sys.Add(pTeuPara)
                pTeu_Data_sys.Add(GLB_user_data(GLB_TeuProtectSetting(i).Bunrui, GLB_TeuProtectSetting(i).No))
            Else
                pTeuPara.assortment = GLB_TeuProtectSetting(i).Bunrui
                pTeuPara.no = GLB_TeuProtectSetting(i).No
                pTeu.Add(pTeuPara)
                pTeu_Data.Add(GLB_user_data(GLB_TeuProtectSetting(i).Bunrui, GLB_TeuProtectSetting(i).No))
            End If
        Next

        Paras_Teu = pTeu.ToArray()
        Paras_Teu_Data = pTeu_Data.ToArray()
        Paras_Teu_sys = pTeu_sys.ToArray()
        Paras_Teu_Data_sys = pTeu_Data_sys.ToArray()

#Region "グリッド設定"
        ' Jog grid columns: 0 is the item name, 1 the range text, 2 the only editable value, 3 the
        ' unit, and 4 a hidden scaling factor.
        With Me.dvgJogSetting


            .ColumnCount = 5
            .RowCount = 0


            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight


            ' The row header width is computed even though the headers are hidden, and each column
            ' width is a fraction of the grid width.
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            .Columns(0).Name = rm.GetString("frmSelretia_FrmSelretia_ItemName").ToString   '項目
            .Columns(0).Width = CInt(.Width * 0.38)
            .Columns(0).ReadOnly = True
            .Columns(1).Name = rm.GetString("frmSelretia_FrmSelretia_Area").ToString  '領域
            .Columns(1).Width = CInt(.Width * 0.2)
            .Columns(1).ReadOnly = True
            .Columns(2).Name = rm.GetString("frmSelretia_FrmSelretia_Value").ToString   '値
            .Columns(2).Width = CInt(.Width * 0.2)
            .Columns(2).ReadOnly = False
            .Columns(3).Name = rm.GetString("frmSelretia_FrmSelretia_Unit").ToString    '単位
            .Columns(3).Width = CInt(.Width * 0.17)
            .Columns(3).ReadOnly = True

            '倍率
            .Columns(4).Name = rm.GetString("FrmTrbl_FrmTrbl_Scaling").ToString
            .Columns(4).Width = CInt(.Width * 0.1)
            .Columns(4).Visible = False

            ''ｿｰﾄ不可
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

            ''リサイズ不可
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .Columns(3).Resizable = DataGridViewTriState.False
        End With

        'プロテクト
        Call DispJogSetting()
#End Region

#Region "グリッド設定"
        ' The protect grid uses the same first five columns plus hidden columns 5 and 6, which
        ' hold each row's Bunrui and No.
        With Me.dvgProtectSetting


            .ColumnCount = 7
            .RowCount = 0


            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft


            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False

            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            .Columns(0).Name = rm.GetString("frmSelretia_FrmSelretia_ProtectItemName").ToString   '項目　ProtectItemName
            .Columns(0).Width = CInt(.Width * 0.38)
            .Columns(0).ReadOnly = True
            .Columns(1).Name = rm.GetString("frmSelretia_FrmSelretia_Area").ToString  '領域　Area
            .Columns(1).Width = CInt(.Width * 0.2)
            .Columns(1).ReadOnly = True
            .Columns(2).Name = rm.GetString("frmSelretia_FrmSelretia_Value").ToString   '値　Value
            .Columns(2).Width = CInt(.Width * 0.2)
            .Columns(2).ReadOnly = False
            .Columns(3).Name = rm.GetString("frmSelretia_FrmSelretia_Unit").ToString    '単位　Unit
            .Columns(3).Width = CInt(.Width * 0.17)
            .Columns(3).ReadOnly = True

            '倍率
            .Columns(4).Name = rm.GetString("FrmTrbl_FrmTrbl_Scaling").ToString
            .Columns(4).Width = CInt(.Width * 0.1)
            .Columns(4).Visible = False
            .Columns(5).Name = rm.GetString("frmSelretia_FrmSelretia_Bunrui").ToString
            .Columns(5).Width = CInt(.Width * 0.1)
            .Columns(5).Visible = False
            .Columns(6).Name = rm.GetString("frmSelretia_FrmSelretia_No").ToString
            .Columns(6).Width = CInt(.Width * 0.1)
            .Columns(6).Visible = False

            ''ｿｰﾄ不可
            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

            ''リサイズ不可
            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .Columns(3).Resizable = DataGridViewTriState.False

            ' Single-cell selection keeps edits to one value at a time.
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = False
        End With

        'プロテクトパラメータ
        Call DispProtectSetting()
#End Region
        ' The checkbox caption carries the name of the first protect item, which is the value the
        ' auto setting overwrites. Checking it runs ChkAutoOverSpeed_CheckedChanged, which writes
        ' twice the jog speed into that row and locks it.
        Me.ChkAutoOverSpeed.Text = rm.GetString("AutoSet") & " (" & GLB_TesProtectSetting(0).ItemName & ")"
        Me.ChkAutoOverSpeed.Checked = True

        ' Draws the first slider bitmap before the form appears, so PicSlider_Paint has an image
        ' to copy.
        Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
        Disp_Slider(Me.PicSliderBitmap)
        Me.PicSlider.Invalidate()

        'フォーカスセット
        Me.Focus()

        ' Checking chkOff inside Disp_Button can run chkOff_CheckedChanged, which calls
        ' Disp_Button(Step1_Kidou) once more. Because m_StatusStep is still None here, no
        ' servo-off request is queued from that path.
        Disp_Button(StatusSenni.Step1_Kidou)
        Timer1.Enabled = True

        ' The worker's first command is a servo-off, so the drive starts in a known state.
        trd_InReserveCommand = trdReserveCommand.SrvOff
        trd_SrvOff_BeforeTrdEnd = False
        trd_EndReq = False

        ' The thread is configured fully before Start: the interval, background status (so it
        ' cannot keep the process alive) and the highest priority.
        trd_Interval = Timer1.Interval
        trd = New System.Threading.Thread(AddressOf Me.trd_TaskLoop)
        trd.IsBackground = True
        trd.Priority = ThreadPriority.Highest

        ' Set before Start, so a wait loop that polls it cannot see False before the thread has
        ' even run.
        trd_Running = True

        ' The worker looks up resource strings with the same culture object, so messages built on
        ' the thread match the UI language.
        trd.CurrentCulture = culture
        trd.CurrentUICulture = culture

        trd.Start()

        Me.StopFlg = False
        Panaterm.ToolStrip1.Enabled = True


    End Sub

    ''' <summary>
    ''' SetMotorSpec runs on the UI thread only once the form is displayed, while the worker is
    ''' already polling with the defaults from Initialize.
    ''' </summary>
    Private Sub FrmSelretiaSetting_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        SetMotorSpec()

    End Sub

#End Region
#Region " 通信処理Thread関連 "

    ''' <summary>
    ''' Worker loop. Each pass sleeps trd_Interval (copied from Timer1.Interval). It then runs
    ''' Send_Command of this form when GLB_trd_InFormNo is 1, or of m_FrmSelretia when it is 2; any
    ''' other value only idles. trd_Running is cleared on every exit, and the wait loops in this
    ''' class poll it.
    ''' </summary>
    Private Sub trd_TaskLoop()

        ' Each pass checks for a stop request first, so no further drive command is sent once
        ' trd_EndReq is set.
        Do While True
            If trd_EndReq Then

                ' An optional servo-off before exit. Clearing the flag afterwards, even after a
                ' failure, is what lets SetReserveSrvOffBeforeTrdEnd stop waiting.
                If trd_SrvOff_BeforeTrdEnd Then
                    If Not MSD_Selretia_SrvOff(True, rm.GetString("FrmSelretia_FrmSelretia_Srvoff_Faild", culture), rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_SelretiaExclusionError", culture)) Then
                        Me.m_StatusSenni = StatusSenni.None
                    End If
                    trd_SrvOff_BeforeTrdEnd = False
                End If

                Dim connForSelretia As Boolean = False
                Dim flgFF As String = "通信エラー"

                ' When MSD_checkForSelretia fails, the loop ends without restoring the protect
                ' parameters.
                If Not MSD_checkForSelretia(connForSelretia, flgFF) Then
                    Exit Do
                End If

                '保護ﾊﾟﾗﾒｰﾀを元に戻す
                If Me.m_ParamsRestored Then Exit Do
                Me.m_ParamsRestored = True
                RestoreProtectParams()

                Exit Do
            End If

            If Not LoadFlg Then Exit Do
            ' Sleeping before dispatch spaces the commands one Timer1 interval apart.
            System.Threading.Thread.Sleep(trd_Interval)

            ' Value 1 drives this form and 2 drives the next form. FormClosing and VisibleChanged
            ' set 0, which leaves the loop idling until trd_EndReq stops it.
            Select Case GLB_trd_InFormNo
                'コマンド送信
                Case 1
                    Send_Command()

                Case 2
                    m_FrmSelretia.Send_Command()

            End Select
        Loop

        trd_Running = False

    End Sub

    ''' <summary>
    ''' ドライブアラームONにてそのを解除するために必要な処理
    ''' ALMﾘｾｯﾄ⇒SrvON
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Send_Command() As Boolean

        Dim ErrByt As Short

        Dim NowCommand As trdReserveCommand

        Dim bufJogSpeed As Integer
        Dim bufJogSpeedTime As Integer

        Dim Succeed As Boolean = True

        Dim DecAngleNow As Integer
        Dim ErrMsg As String = ""

        ' The request is read once per pass, so a UI change during the drive call takes effect on
        ' the next pass instead of mixing two commands.
        NowCommand = trd_InReserveCommand

        bufJogSpeed = trd_InJogSpeed
        bufJogSpeedTime = trd_InJogSpeedTime

        ' The zero start keeps an old error code from being published when the call does not
        ' change ErrByt.
        ErrByt = 0 'ここで最初に0を与えないと、
        'ｻｰﾎﾞｵﾝしてﾛｯｸしてもErrByt=0のままのケースあり。
        Send_Command = False

        Try


            '■32760 DrvPosMax Error(StepMode)チェック
            If CheckStepPatternErr(NowCommand, m_JogSpeed) Then
                NowCommand = trdReserveCommand.SrvOn
                trd_InReserveCommand = trdReserveCommand.SrvOn
            End If

            Select Case NowCommand
                ' Each command maps to one drive call. Succeed reports whether the call went
                ' through, and ErrByt carries the drive's error bits.
                Case trdReserveCommand.SrvOff
                    Succeed = msd_cmd.MSD_StepModeEnd(ErrByt)
                Case trdReserveCommand.SrvOn
                    Succeed = msd_cmd.MSD_StepSrvOn(ErrByt)
                Case trdReserveCommand.ErrGet
                    Succeed = msd_cmd.MSD_StepErrGet(ErrByt)
                Case trdReserveCommand.SrvStop
                    Succeed = msd_cmd.MSD_StepSrvStop(ErrByt)
                Case trdReserveCommand.JogCcw
                    ' Every motion command first pushes the edited protect values to the drive. If
                    ' that fails, the state drops to servo-off and Timer1_Tick is told to close
                    ' the form.
                    If Not Update_Paras_Tes() Then
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    End If
                    ' A jog travels the full g_MaxMoveValue distance. Releasing the button
                    ' (chk_MouseUpSub) later replaces the request with SrvOn.
                    DecAngleNow = g_MaxMoveValue
                    Succeed = msd_cmd.MSD_Ccw( _
                                    ErrByt, _
                                    DecAngleNow, _
                                    m_JogSpeed, _
                                    m_JogSpeedTime)

                Case trdReserveCommand.JogCw
                    ' The same parameter push and failure path as JogCcw.
                    If Not Update_Paras_Tes() Then
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    End If
                    DecAngleNow = g_MaxMoveValue
                    Succeed = msd_cmd.MSD_Cw( _
                                    ErrByt, _
                                    DecAngleNow, _
                                    m_JogSpeed, _
                                    m_JogSpeedTime)
                Case trdReserveCommand.StepMax
                    If Not Update_Paras_Tes() Then
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    End If
                    ' Example: a maximum of 5000 with the motor at 1200 sends a CCW move of 3800.
                    DecAngleNow = g_TesMax - g_TesMotor
                    Succeed = msd_cmd.MSD_Ccw( _
                                    ErrByt, _
                                    DecAngleNow, _
                                    m_JogSpeed, _
                                    m_JogSpeedTime)
                Case trdReserveCommand.StepMin
                    If Not Update_Paras_Tes() Then
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    End If
                    ' Example: the motor at 1200 with a minimum of -3000 sends a CW move of 4200.
                    DecAngleNow = g_TesMotor - g_TesMin
                    Succeed = msd_cmd.MSD_Cw( _
                                    ErrByt, _
                                    DecAngleNow, _
                                    m_JogSpeed, _
                                    m_JogSpeedTime)
            End Select

            ' A failed call shows a generic failure with code 128, drops the servo-off state and
            ' tells Timer1_Tick to close.
            If Not Succeed Then
                Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), 128)
                Me.m_ReserveCommand = ReserveCommand.None
                Me.m_StatusSenni = StatusSenni.None
                trd_InReserveCommand = trdReserveCommand.SrvOff
                trd_err_teunsetting = True
                Exit Try
            End If

            ' With no error bits the command chain moves on: a motion command becomes ErrGet,
            ' ErrGet and SrvStop become SrvOn, and SrvOn and SrvOff are only reported to the UI. A
            ' clean result also ends the current error episode so a later error can show a dialog
            ' again.
            If ErrByt = 0 Then
                If Not PVT_NoErr Then PVT_NoErr = True

                Select Case NowCommand

                    Case trdReserveCommand.SrvOff
                        Me.m_ReserveCommand = ReserveCommand.SrvOff
                        ' A successful servo-off writes the saved protect values back once per
                        ' servo-on period.
                        If Me.m_ParamsRestored Then Exit Select
                        Me.m_ParamsRestored = True
                        RestoreProtectParams()

                    Case trdReserveCommand.SrvOn
                        Me.m_ReserveCommand = ReserveCommand.SrvOn

                    Case trdReserveCommand.SrvStop
                        trd_InReserveCommand = trdReserveCommand.SrvOn

                    Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw, _
                         trdReserveCommand.StepMax, trdReserveCommand.StepMin
                        trd_InReserveCommand = trdReserveCommand.ErrGet
                        Me.m_ReserveCommand = ReserveCommand.Wait

                    Case trdReserveCommand.ErrGet
                        trd_InReserveCommand = trdReserveCommand.SrvOn

                End Select

            ElseIf ErrByt > 0 Then

                '32782 安全トルクOFF機能(STO)復帰処理中
                If ErrByt And 8 Then

                    '==================================================
                    'Check return code
                    '==================================================
                    If NowCommand = trdReserveCommand.SrvOn Then
                        Me.m_ReserveCommand = ReserveCommand.SrvOn
                    End If
                Else
                    '12279 (01800017h:DrvPosMax Error)
                    '以下のＥＲＲが発生した場合
                    '位置偏差オーバー フルクローズド位置偏差オーバー pn335　設定値超え:0000 0000 0000 0001 (0X0001)
                    '過速度検出:0000 0000 0000 0010 (0X0002)
                    '過負荷:0000 0000 0010 0000 (0X0020)
                    '電流指令制限中に”0X0002 過速度検出”が発生:0000 0000 0000 0100 (0X0004)
                    '電流指令制限中に”0X0004 フルクローズド位置偏差オーバー”が発生:0000 0000 0100 0000 (0X0040)
                    '↑５つのエラーが発生した場合、追加ダイアログ出力（SrvONゲタバーしているように見えるdialog出力）
                    '”IDOK"の場合、エラーダイアログ⇒Scope出力
                    '”IDCANCEL”の場合、エラーのままでダイアログは消えて通常表示に戻る（Dummy Scroll表示ロック）
                    If (ErrByt And 1) Or (ErrByt And 2) Or (ErrByt And 32) Or (ErrByt And 4) Or (ErrByt And 64) Then
                        ' While a message box is open the error is not handled yet; the same
                        ' request is sent again on the next pass.
                        If m_Disp_MsgBox Then Exit Try
                        '=== Close guard
                        If ErrBytCloseHantei(ErrByt) = True Then
                            '=== 加速中、減速中、加減速完了後、等速中にエラー検出時、
                            '=== アラーム(show the dialog)発生時のみclose guardを行う。
                            If PVT_NoErr Then
                                Disp_Err(ErrMsg, ErrByt)
                                '=== Error発生フラグをクリア
                                PVT_NoErr = False
                            End If

                            Me.m_ReserveCommand = ReserveCommand.None
                            Me.m_StatusSenni = StatusSenni.None
                            trd_InReserveCommand = trdReserveCommand.SrvOff
                            trd_err_teunsetting = True
                            Exit Try
                        End If

                        ' The global step values are zeroed, and m_ReserveCommand becomes None so
                        ' the Finally block does not copy them into the position fields.
                        GLB_StepMaxValue = 0
                        GLB_StepMinValue = 0
                        GLB_StepNowValue = 0

                        Me.m_ReserveCommand = ReserveCommand.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        ' Asks Timer1_Tick to check chkOff on the UI thread, which moves the UI
                        ' back to the servo-off state.
                        Me.m_ReserveChkOff = True

                        If Not Me.m_ParamsRestored Then
                            Me.m_ParamsRestored = True
                            RestoreProtectParams()
                        End If

                        ' Only the first error of an episode opens the error window; PVT_NoErr
                        ' stays False until a clean reply.
                        If PVT_NoErr Then
                            Disp_Err(ErrMsg, ErrByt)
                            PVT_NoErr = False
                        End If
                        Exit Try
                    ElseIf ErrByt And 16 Then
                        ' Bit 16 gets its own message; the title is passed with code 128 instead
                        ' of the raw error bits.
                        Disp_Err(rm.GetString("msd_cmd_msd_cmd_Selretia485Error", culture), 128)
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    Else
                        Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), 128)
                        Me.m_ReserveCommand = ReserveCommand.None
                        Me.m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_teunsetting = True
                        Exit Try
                    End If
                End If

            End If

            'ここまで来たらｺﾏﾝﾄﾞは成功
            If Not Succeed Then Exit Try
            ' Reached only when the drive call succeeded and no error branch left the Try early.
            Send_Command = True


        Catch ex As Exception
        Finally
            ' The Finally block also runs after Exit Try and after an exception swallowed by the
            ' empty Catch, so the UI always sees this pass's ErrByt.
            trd_OutErrByt = ErrByt

            ' While the servo holds or moves, the recorded range only widens. Example: a stored
            ' max of 3000 and a GLB_StepMaxValue of 3500 give 3500, while 2800 would leave 3000.
            ' The position is always copied.
            If Me.m_ReserveCommand = ReserveCommand.SrvOn Or _
                Me.m_ReserveCommand = ReserveCommand.Wait Then
                If Me.g_TesMax < GLB_StepMaxValue Then
                    Me.g_TesMax = GLB_StepMaxValue
                End If
                If Me.g_TesMin > GLB_StepMinValue Then 'Jog時にはどうなるか確認必要。
                    Me.g_TesMin = GLB_StepMinValue
                End If
                Me.g_TesMotor = GLB_StepNowValue
            End If

        End Try

    End Function
#End Region

    ''' <summary>
    ''' Converts the jog speed into the drive's units and compares it with
    ''' GLB_SelretiaDrvVelLimit.LimitVel; only jog and step commands are checked. (x * 2 + 1) / 2 equals
    ''' x + 0.5, so any x above LimitVel - 0.5 counts as over, including a value exactly at the
    ''' limit.
    ''' </summary>
    Private Function CheckStepPatternErr(ByVal bufCommand As trdReserveCommand, ByVal bufVel As Integer) As Boolean
        ' Commands other than jog and step return False without any calculation.
        Dim res As Boolean = False

        Dim vel As Double = 0.0

        Select Case bufCommand

            '動作量設定&動作開始時の速度オーバー検出
            Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw, _
                 trdReserveCommand.StepMax, trdReserveCommand.StepMin

                '速度制限
                Select Case GLB_SelretiaDrvVelLimit.MotorType

                    ' Linear and voice-coil motors: the speed is scaled by
                    ' 1,000,000/Resolution/CalcEGear. Example: speed 100, Resolution 1000 and
                    ' EGear 1 give 100000, and then 100000.5 after the rounding step.
                    Case FG2_MoterType.Set_Linear, FG2_MoterType.Set_VCoil
                        vel = (bufVel * 1000000.0 / GLB_SelretiaDrvVelLimit.Resolution / _
                                GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2

                    ' Direct-drive motors: speed × Resolution / 60 / CalcEGear. Example: speed 60,
                    ' Resolution 10000 and EGear 1 give 10000, then 10000.5.
                    Case FG2_MoterType.Set_DirDrv
                        vel = (CDbl(bufVel) * GLB_SelretiaDrvVelLimit.Resolution / 60 / _
                                GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2

                    Case Else
                        ' Other motors in control mode 3 or higher are also divided by
                        ' CalcExtGear, which SetMotorSpec computes.
                        If GLB_SelretiaDrvVelLimit.CtrlMode >= 3 Then
                            vel = (CDbl(bufVel) * GLB_SelretiaDrvVelLimit.Resolution / 60 / GLB_SelretiaDrvVelLimit.CalcExtGear / _
                                GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2

                        Else
                            vel = (CDbl(bufVel) * GLB_SelretiaDrvVelLimit.Resolution / 60 / _
                                    GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2
                        End If

                End Select

                If vel > GLB_SelretiaDrvVelLimit.LimitVel Then
                    res = True
                    ' Sets the flag that makes Timer2_Tick show the step-pattern message on the UI
                    ' thread.
                    Me.m_Disp_ErrDialog = True
                End If

        End Select

        CheckStepPatternErr = res
    End Function

    'ウインドウズで閉じて来た時の対処のみを行う
    Private Sub FrmSelretiaSetting_FormClosing( _
            ByVal sender As Object, _
            ByVal e As System.Windows.Forms.FormClosingEventArgs) _
            Handles Me.FormClosing

        ' Confirmation is asked only once the servo is on. Answering No cancels the close and
        ' clears the message-box flag.
        If Me.m_StatusStep >= StatusStep.Step2 Then
            Me.m_Disp_MsgBox = True

            Dim Caption As String
            Dim Message As String

            Caption = rm.GetString("FrmSelretia_FrmSelretia_Close_Kakunin").ToString
            Message = "よろしいですか？"

            If Not UTY_Sure(Caption, Message) Then
                e.Cancel = True
                Me.m_Disp_MsgBox = False
                Exit Sub
            End If
            Me.m_Disp_MsgBox = False

            ' A hidden form has already handed over to the next form, so the servo-off wait is
            ' skipped.
            If Not Me.Visible Then Exit Sub

            SetReserveSrvOffBeforeTrdEnd()
        End If

        ''PVT処理用スレッドを終了指令
        trd_EndReq = True
        ''PVT処理部動作待機(PVT処理用スレッド）
        Glb0.GLB_trd_InFormNo = 0

    End Sub

    Private Sub FrmSelretiaSetting_FormClosed( _
           ByVal sender As Object, _
           ByVal e As System.Windows.Forms.FormClosedEventArgs) _
           Handles Me.FormClosed

        'exist error
        If Not FrmSelretiaErr.InvokeRequired AndAlso FrmSelretiaErr.Visible Then
            FrmSelretiaErr.Invoke(New CommErrorDelegate(AddressOf FrmSelretiaErr.ConnectError))
        End If

    End Sub
    Private Sub FrmSelretiaSetting_VisibleChanged( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) _
            Handles Me.VisibleChanged

        ' Acts only when the form becomes hidden and the global GLB_DoThreadEnd is set; other
        ' visibility changes, such as hiding for the next form, leave the worker running.
        If Me.Visible Then Exit Sub
        If Not Glb0.GLB_DoThreadEnd Then Exit Sub

        If Me.m_StatusStep >= StatusStep.Step2 Then
            SetReserveSrvOffBeforeTrdEnd()
        End If


        trd_EndReq = True
        ''PVT処理部動作待機(PVT処理用スレッド）
        Glb0.GLB_trd_InFormNo = 0

    End Sub
#Region " Sub "
    ''' <summary>
    ''' Copies the mirrored grid values back into the global settings in drive units. Example: a
    ''' displayed 150 with Scaling 0.1 is stored as 1500. It runs on the worker through
    ''' Update_Paras_Tes, which is why it reads the mirror arrays.
    ''' </summary>
    Private Sub GetDispUsrDATA()
        Dim i As Integer
        Dim Scaling As Double

        For i = 0 To GLB_TesJogSetting.Length - 1
            Scaling = GLB_TesJogSetting(i).Scaling
            GLB_TesJogSetting(i).Value = _
                        GetTruthValue(Me.dvgJogSetting_Value(i, 2), Scaling)
        Next

        For i = 0 To GLB_TesProtectSetting.Length - 1
            Scaling = GLB_TesProtectSetting(i).Scaling
            GLB_TesProtectSetting(i).Value = _
                        GetTruthValue(Me.dvgProtectSetting_Value(i, 2), Scaling)
        Next
    End Sub
#End Region
#Region " Picture "
    ''' <summary>
    ''' Painting only copies the prepared bitmap; all drawing happens in Disp_Slider.
    ''' </summary>
    Private Sub PicSlider_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicSlider.Paint
        ''ピクチャの描画
        If Me.PicSliderBitmap Is Nothing Then Exit Sub

        eventArgs.Graphics.DrawImage(Me.PicSliderBitmap, 0, 0)
    End Sub

    ''' <summary>
    ''' Sets every button, grid and textbox state for the given UI state, then records the state and
    ''' recolours the step labels. StatusSenni.None matches no case, so the controls stay as they
    ''' are and only the state and colours change.
    ''' </summary>
    Private Sub Disp_Button(ByVal p_StatusSennni As StatusSenni)

        Select Case p_StatusSennni

            Case StatusSenni.Step1_Kidou
                Me.CmdOn.Enabled = False            'SrvON
                Me.chkOff.AutoCheck = True          '
                Me.chkOff.Enabled = PVT_NoErr       'SRVOFF
                ' Checking chkOff here can raise chkOff_CheckedChanged, which calls
                ' Disp_Button(Step1_Kidou) again; the second call makes no further change.
                Me.chkOff.Checked = True
                Me.chkJogCcw.Enabled = False        'JogCcw
                Me.chkJogCw.Enabled = False         'JogCw
                Me.chkStepMax.Enabled = False       'Step Max
                Me.chkStepMin.Enabled = False       'Step Min
                Me.chkJogCcw.Checked = False        'JogCcw
                Me.chkJogCw.Checked = False         'JogCw
                Me.chkStepMax.Checked = False       'Step Max
                Me.chkStepMin.Checked = False       'Step Min
                Me.chkJogCcw.ImageIndex = 0       'JogCcw
                Me.chkJogCw.ImageIndex = 0        'JogCw
                Me.chkStepMax.ImageIndex = 0      'Step Max
                Me.chkStepMin.ImageIndex = 0      'Step Min
                Me.CmdNext.Enabled = False          'OK(次へ)
                Me.CmdSkip.Enabled = False          'Skip(飛ばす)

                Me.dvgJogSetting.Rows(0).Cells(0).Selected = True
                Me.dvgJogSetting.ClearSelection()
                Me.dvgJogSetting.Enabled = False

                Me.dvgProtectSetting.Rows(0).Cells(0).Selected = True
                Me.dvgProtectSetting.ClearSelection()
                Me.dvgProtectSetting.Enabled = False
                Me.ChkAutoOverSpeed.Enabled = False

                Me.txtMax.Enabled = False
                Me.txtMin.Enabled = False

                ' The textboxes were disabled just above, so their TextChanged handlers ignore
                ' this reset; the g_ setters below reset the backing strings explicitly.
                Me.lblMotor.Text = 0
                Me.txtMax.Text = 0
                Me.txtMin.Text = 0

                Me.g_TesMotor = 0
                Me.g_TesMax = 0
                Me.g_TesMin = 0

            Case StatusSenni.Step1_SrvOff
                Me.CmdOn.Enabled = True         'SrvON
                Me.chkOff.AutoCheck = True       '
                Me.chkOff.Enabled = True        'SRVOFF
                Me.chkOff.Checked = False
                Me.chkJogCcw.Enabled = False        'JogCcw
                Me.chkJogCw.Enabled = False         'JogCw
                Me.chkStepMax.Enabled = False       'Step Max
                Me.chkStepMin.Enabled = False       'Step Min
                Me.chkJogCcw.Checked = False        'JogCcw
                Me.chkJogCw.Checked = False         'JogCw
                Me.chkStepMax.Checked = False       'Step Max
                Me.chkStepMin.Checked = False       'Step Min
                Me.CmdNext.Enabled = False          'OK(次へ)
                ' Skip becomes possible once the servo is off and the parameters can be edited.
                Me.CmdSkip.Enabled = True           'Skip(飛ばす)

                Me.dvgJogSetting.Enabled = True
                Me.dvgProtectSetting.Enabled = True
                Me.ChkAutoOverSpeed.Enabled = True

                Me.txtMax.Enabled = False
                Me.txtMin.Enabled = False

            Case StatusSenni.Step2_SrvLock
                Me.CmdOn.Enabled = True         'SrvON
                Me.chkOff.AutoCheck = True        'SRVOFF
                Me.chkOff.Enabled = True
                Me.chkOff.Checked = False
                Me.chkJogCcw.Enabled = True        'JogCcw
                Me.chkJogCw.Enabled = True         'JogCw
                Me.chkStepMax.Enabled = True       'Step Max
                Me.chkStepMin.Enabled = True       'Step Min
                Me.chkJogCcw.Checked = False        'JogCcw
                Me.chkJogCw.Checked = False         'JogCw
                Me.chkStepMax.Checked = False       'Step Max
                Me.chkStepMin.Checked = False       'Step Min
                Me.CmdNext.Enabled = True          'OK(次へ)
                Me.CmdSkip.Enabled = True           'Skip(飛ばす)

                Me.dvgJogSetting.Enabled = True
                Me.dvgProtectSetting.Enabled = True
                Me.ChkAutoOverSpeed.Enabled = True

                ' Max and min can be typed only while the servo holds position.
                Me.txtMax.Enabled = True
                Me.txtMin.Enabled = True

            Case StatusSenni.Step2_JogCcw, StatusSenni.Step2_JogCw, _
                StatusSenni.Step2_StepMax, StatusSenni.Step2_StepMin
                Me.CmdOn.Enabled = True         'SrvON
                Me.chkOff.AutoCheck = True         'SRVOFF
                Me.chkOff.Enabled = True
                Me.chkOff.Checked = False
                ' Only the pressed button stays enabled and checked, so the operator can release
                ' it while every other control is locked.
                Me.chkJogCcw.Enabled = IIf(p_StatusSennni = StatusSenni.Step2_JogCcw, True, False) 'JogCcw
                Me.chkJogCw.Enabled = IIf(p_StatusSennni = StatusSenni.Step2_JogCw, True, False)  'JogCw
                Me.chkStepMax.Enabled = IIf(p_StatusSennni = StatusSenni.Step2_StepMax, True, False)  'Step Max
                Me.chkStepMin.Enabled = IIf(p_StatusSennni = StatusSenni.Step2_StepMin, True, False)  'Step Min
                Me.chkJogCcw.Checked = IIf(p_StatusSennni = StatusSenni.Step2_JogCcw, True, False) 'JogCcw
                Me.chkJogCw.Checked = IIf(p_StatusSennni = StatusSenni.Step2_JogCw, True, False)  'JogCw
                Me.chkStepMax.Checked = IIf(p_StatusSennni = StatusSenni.Step2_StepMax, True, False)  'Step Max
                Me.chkStepMin.Checked = IIf(p_StatusSennni = StatusSenni.Step2_StepMin, True, False)  'Step Min
                Me.CmdNext.Enabled = False          'OK(次へ)
                Me.CmdSkip.Enabled = False          'Skip(飛ばす)

                Me.dvgJogSetting.ClearSelection()
                Me.dvgJogSetting.Enabled = False

                Me.dvgProtectSetting.ClearSelection()
                Me.dvgProtectSetting.Enabled = False

                Me.ChkAutoOverSpeed.Enabled = False

                Me.txtMax.Enabled = False
                Me.txtMin.Enabled = False
        End Select

        ' The state is recorded after the controls are set, so Step_info_ColorChange reads the new
        ' state.
        Me.m_StatusSenni = p_StatusSennni

        Step_info_ColorChange()

    End Sub

#End Region

#Region " Step Info Color Change "
    ''' <summary>
    ''' Highlights the label pair of the current step; with no step, both pairs use normal colours.
    ''' </summary>
    Private Sub Step_info_ColorChange()

        Select Case Me.m_StatusStep
            Case StatusStep.Step1
                Me.lblSTEP1.ForeColor = m_SelectionForeColor
                Me.lblSTEP1_info.ForeColor = m_SelectionForeColor
                Me.lblSTEP1.BackColor = m_SelectionBackColor
                Me.lblSTEP1_info.BackColor = m_SelectionBackColor

                Me.lblSTEP2.ForeColor = m_ForeColor
                Me.lblSTEP2_info.ForeColor = m_ForeColor
                Me.lblSTEP2.BackColor = m_BackColor
                Me.lblSTEP2_info.BackColor = m_BackColor

            Case StatusStep.Step2
                Me.lblSTEP1.ForeColor = m_ForeColor
                Me.lblSTEP1_info.ForeColor = m_ForeColor
                Me.lblSTEP1.BackColor = m_BackColor
                Me.lblSTEP1_info.BackColor = m_BackColor


                Me.lblSTEP2.ForeColor = m_SelectionForeColor
                Me.lblSTEP2_info.ForeColor = m_SelectionForeColor
                Me.lblSTEP2.BackColor = m_SelectionBackColor
                Me.lblSTEP2_info.BackColor = m_SelectionBackColor

            Case Else
                Me.lblSTEP1.ForeColor = m_ForeColor
                Me.lblSTEP1_info.ForeColor = m_ForeColor
                Me.lblSTEP1.BackColor = m_BackColor
                Me.lblSTEP1_info.BackColor = m_BackColor

                Me.lblSTEP2.ForeColor = m_ForeColor
                Me.lblSTEP2_info.ForeColor = m_ForeColor
                Me.lblSTEP2.BackColor = m_BackColor
                Me.lblSTEP2_info.BackColor = m_BackColor

        End Select

    End Sub
#End Region
#Region " Jog Grid "
    ' テスト運転Jog設定をグリッドに表示
    Private Sub DispJogSetting()

        Dim i As Integer
        Dim NumScale As String
        Dim NumUpDnUD As DataGridViewNumericUpDownCell

        Dim Scaling As Double

        Me.dvgJogSetting.ClearSelection()
        Me.dvgJogSetting.Enabled = False

        With Me.dvgJogSetting

            ' A row is created for each jog setting, and the mirror array is reallocated, which
            ' empties it.
            .RowCount = GLB_TesJogSettingCount

            ' VB upper bounds are inclusive, so the array has one spare row and column beyond the
            ' grid's cells.
            ReDim Me.dvgJogSetting_Value(.RowCount, .ColumnCount)


            For i = 0 To GLB_TesJogSettingCount - 1
                NumUpDnUD = New DataGridViewNumericUpDownCell

                ' The display format follows the scaling's decimals. Example: Scaling 0.01 gives 2
                ' places, and "#0." padded to 5 characters becomes "#0.00".
                NumScale = "#0"
                NumUpDnUD.DecimalPlaces = GetDecimalPlaces(GLB_TesJogSetting(i).Scaling)
                Scaling = GLB_TesJogSetting(i).Scaling
                If NumUpDnUD.DecimalPlaces > 0 Then
                    NumScale += "."
                    NumScale = NumScale.PadRight(NumUpDnUD.DecimalPlaces + 3, "0"c)
                End If

                NumUpDnUD.Style.Format = NumScale
                ' One spin step equals the scaling, so each click changes the drive value by one
                ' unit.
                NumUpDnUD.Increment = GLB_TesJogSetting(i).Scaling

                ' The limits are converted into display units with the same scaling as the value.
                NumUpDnUD.Minimum = GetScalingValue(GLB_TesJogSetting(i).AreaFrom, Scaling)
                NumUpDnUD.Maximum = GetScalingValue(GLB_TesJogSetting(i).AreaTo, Scaling)

                .Rows(i).Cells(0).Value = GLB_TesJogSetting(i).ItemName
                ' The range text is built as "from", a separator from resources, and "to", all in
                ' display units.
                .Rows(i).Cells(1).Value = _
                                Format(GetScalingValue(GLB_TesJogSetting(i).AreaFrom, Scaling), NumScale) & _
                                rm.GetString("frmSelretia_FrmSelretia_Nami").ToString & _
                                Format(GetScalingValue(GLB_TesJogSetting(i).AreaTo, Scaling), NumScale)
                ' Cell 2 is replaced by a numeric spin cell, which then has to be made editable
                ' again.
                .Rows(i).Cells(2) = NumUpDnUD
                If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                .Rows(i).Cells(2).ReadOnly = False

                ' Assigning Value raises CellValueChanged, and that is what fills
                ' dvgJogSetting_Value for the worker.
                .Rows(i).Cells(2).Value = GetScalingValue(GLB_TesJogSetting(i).Value, Scaling)

                .Rows(i).Cells(3).Value = GLB_TesJogSetting(i).Unit

                .Rows(i).Cells(4).Value = GLB_TesJogSetting(i).Scaling


            Next i
        End With
        Me.dvgJogSetting.Enabled = True
    End Sub
    ''' <summary>
    ''' Counts the characters after DecimalSeparator in the scaling's string form. Example: "0.25"
    ''' gives 2. A value printed without a separator, such as 1 or "1E-05", gives 0.
    ''' </summary>
    Private Function GetDecimalPlaces(ByVal Scaling As Double) As Integer
        Dim NumberOfDecimalPlaces As Integer

        If InStr(Scaling.ToString, DecimalSeparator) > 0 Then
            NumberOfDecimalPlaces = Scaling.ToString.Length - InStr(Scaling.ToString, DecimalSeparator)
        Else
            NumberOfDecimalPlaces = 0
        End If

        GetDecimalPlaces = NumberOfDecimalPlaces

    End Function

#End Region
#Region " Protect Grid "

    ' Protectパラメータをグリッドに表示
    Private Sub DispProtectSetting()

        ' Builds the protect grid the same way as DispJogSetting, adding the hidden Bunrui and No
        ' columns.
        Dim i As Integer
        Dim NumScale As String
        Dim NumUpDnUD As DataGridViewNumericUpDownCell

        Dim Scaling As Double

        Me.dvgProtectSetting.ClearSelection()
        Me.dvgProtectSetting.Enabled = False

        With Me.dvgProtectSetting

            .RowCount = GLB_TesProtectSettingCount

            ReDim Me.dvgProtectSetting_Value(.RowCount, .ColumnCount)


            For i = 0 To GLB_TesProtectSettingCount - 1

                NumUpDnUD = New DataGridViewNumericUpDownCell

                NumScale = "#0"
                NumUpDnUD.DecimalPlaces = GetDecimalPlaces(GLB_TesProtectSetting(i).Scaling)

                Scaling = GLB_TesProtectSetting(i).Scaling
                If NumUpDnUD.DecimalPlaces > 0 Then
                    NumScale += "."
                    NumScale = NumScale.PadRight(NumUpDnUD.DecimalPlaces + 3, "0"c)
                End If

                NumUpDnUD.Style.Format = NumScale
                NumUpDnUD.Increment = GLB_TesProtectSetting(i).Scaling

                NumUpDnUD.Minimum = GetScalingValue(GLB_TesProtectSetting(i).AreaFrom, Scaling)
                NumUpDnUD.Maximum = GetScalingValue(GLB_TesProtectSetting(i).AreaTo, Scaling)

                .Rows(i).Cells(0).Value = GLB_TesProtectSetting(i).ItemName
                .Rows(i).Cells(1).Value = _
                                Format(GetScalingValue(GLB_TesProtectSetting(i).AreaFrom, Scaling), NumScale) & _
                                rm.GetString("frmSelretia_FrmSelretia_Nami").ToString & _
                                Format(GetScalingValue(GLB_TesProtectSetting(i).AreaTo, Scaling), NumScale)
                .Rows(i).Cells(2) = NumUpDnUD
                If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                .Rows(i).Cells(2).ReadOnly = False

                ' As in the jog grid, this assignment fills dvgProtectSetting_Value through
                ' CellValueChanged.
                .Rows(i).Cells(2).Value = GetScalingValue(GLB_TesProtectSetting(i).Value, Scaling)

                .Rows(i).Cells(3).Value = GLB_TesProtectSetting(i).Unit

                .Rows(i).Cells(4).Value = GLB_TesProtectSetting(i).Scaling
                .Rows(i).Cells(5).Value = GLB_TesProtectSetting(i).Bunrui
                .Rows(i).Cells(6).Value = GLB_TesProtectSetting(i).No
            Next i
        End With
        Me.dvgProtectSetting.Enabled = True
    End Sub

#End Region
#Region "エラー固有処理"
    Private Function ErrBytCloseHantei(ByVal ErrByt As Byte) As Boolean

        ' Returns False for every input, so Send_Command goes on to the reset path after its
        ' close-guard block.
        ErrBytCloseHantei = False

        Return ErrBytCloseHantei

    End Function
#End Region

    Private Sub chk_MouseDown(ByVal sender As Object, _
                              ByVal e As System.Windows.Forms.MouseEventArgs) _
                    Handles chkJogCcw.MouseDown, _
                            chkJogCw.MouseDown, _
                            chkStepMax.MouseDown, _
                            chkStepMin.MouseDown

        ' Only the left button starts a move; a right-click does nothing.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        Call chk_MouseDownSub(sender)

    End Sub

    Private Sub chk_KeyDown(ByVal sender As Object, _
                           ByVal e As System.Windows.Forms.KeyEventArgs) _
                    Handles chkJogCcw.KeyDown, _
                            chkJogCw.KeyDown, _
                            chkStepMax.KeyDown, _
                            chkStepMin.KeyDown

        Dim iKeyCode As Short = e.KeyCode


        ' Only a plain Space press counts as pressing the button; any modifier or other key is
        ' ignored.
        If e.Shift Or e.Alt Or e.Control Then Exit Sub
        Select Case iKeyCode

            Case Keys.Space

            Case Else
                Exit Sub
        End Select

        Call chk_MouseDownSub(sender)

    End Sub
    Private Sub chk_MouseDownSub(ByVal sender As Object)

        ' The latch lets a press act once, so key auto-repeat or a second MouseDown does not
        ' resend the command.
        Select Case sender.Name

            Case "chkJogCcw"
                If Me.MouseDownFlg(0) Then Exit Sub
                Me.MouseDownFlg(0) = True
            Case "chkJogCw"
                If Me.MouseDownFlg(1) Then Exit Sub
                Me.MouseDownFlg(1) = True
            Case "chkStepMax"
                If Me.MouseDownFlg(2) Then Exit Sub
                Me.MouseDownFlg(2) = True
            Case "chkStepMin"
                If Me.MouseDownFlg(3) Then Exit Sub
                Me.MouseDownFlg(3) = True
        End Select

        ' No motion starts while bit 8 of the last reply is set, or unless the servo is holding in
        ' Step2_SrvLock.
        If (trd_OutErrByt And 8) Then Exit Sub
        If Me.m_StatusSenni <> StatusSenni.Step2_SrvLock Then Exit Sub

        Select Case sender.name
            Case "chkJogCcw"
                Disp_Button(StatusSenni.Step2_JogCcw)
                Me.m_ReserveCommand = ReserveCommand.None
                trd_InReserveCommand = trdReserveCommand.JogCcw
            Case "chkJogCw"
                Disp_Button(StatusSenni.Step2_JogCw)
                Me.m_ReserveCommand = ReserveCommand.None
                trd_InReserveCommand = trdReserveCommand.JogCw
            Case "chkStepMax"
                ' Stepping is refused when the distance would be zero, for example when the
                ' maximum equals the current position.
                If Me.g_TesMax - Me.g_TesMotor = 0 Then Exit Sub
                Disp_Button(StatusSenni.Step2_StepMax)
                Me.m_ReserveCommand = ReserveCommand.None
                trd_InReserveCommand = trdReserveCommand.StepMax
            Case "chkStepMin"
                ' The same zero-distance check for the minimum.
                If Me.g_TesMotor - Me.g_TesMin = 0 Then Exit Sub
                Disp_Button(StatusSenni.Step2_StepMin)
                Me.m_ReserveCommand = ReserveCommand.None
                trd_InReserveCommand = trdReserveCommand.StepMin
        End Select
    End Sub
    Private Sub chk_MouseUp(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.MouseEventArgs) _
            Handles chkJogCcw.MouseUp, _
                    chkJogCw.MouseUp, _
                    chkStepMax.MouseUp, _
                    chkStepMin.MouseUp

        ' Only a left-button release stops the move, matching chk_MouseDown.
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        Call chk_MouseUpSub(sender)

    End Sub

    Private Sub chk_KeyUp(ByVal sender As Object, _
                       ByVal e As System.Windows.Forms.KeyEventArgs) _
                Handles chkJogCcw.KeyUp, _
                        chkJogCw.KeyUp, _
                        chkStepMax.KeyUp, _
                        chkStepMin.KeyUp

        Dim iKeyCode As Short = e.KeyCode


        ' Unlike KeyDown, the release is not filtered on modifier keys, so any Space release stops
        ' the move.
        Select Case iKeyCode

            Case Keys.Space

            Case Else
                Exit Sub
        End Select

        Call chk_MouseUpSub(sender)

    End Sub
    Private Sub chk_MouseUpSub(ByVal sender As Object)

        ' Waits, while still pumping UI events, until the worker has taken the motion request and
        ' rewritten it, so the release cannot overwrite a command the drive has not yet received.
        Do While (trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                trd_InReserveCommand = trdReserveCommand.JogCw Or _
                trd_InReserveCommand = trdReserveCommand.StepMax Or _
                trd_InReserveCommand = trdReserveCommand.StepMin)
            Application.DoEvents()
        Loop

        ' Any motion or ErrGet request still pending becomes SrvOn, so the worker goes back to
        ' holding position.
        If trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                trd_InReserveCommand = trdReserveCommand.JogCw Or _
                trd_InReserveCommand = trdReserveCommand.StepMax Or _
                trd_InReserveCommand = trdReserveCommand.StepMin Or _
                trd_InReserveCommand = trdReserveCommand.ErrGet Then
            Me.m_ReserveCommand = ReserveCommand.None
            trd_InReserveCommand = trdReserveCommand.SrvOn
        End If

        ' Releasing the latch allows the next press of the same button.
        Select Case sender.Name
            Case "chkJogCcw"
                Me.MouseDownFlg(0) = False
            Case "chkJogCw"
                Me.MouseDownFlg(1) = False
            Case "chkStepMax"
                Me.MouseDownFlg(2) = False
            Case "chkStepMin"
                Me.MouseDownFlg(3) = False
        End Select

    End Sub
    Private Sub chk_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles chkJogCcw.CheckedChanged, chkJogCw.CheckedChanged, _
                    chkStepMax.CheckedChanged, chkStepMin.CheckedChanged

        With sender
            If .Name = "chkJogCcw" _
                OrElse .Name = "chkJogCw" _
                OrElse .Name = "chkStepMax" _
                OrElse .Name = "chkStepMin" Then

                ' Only the image changes here; the worker request is set by the press and release
                ' handlers.
                If sender.Checked = False Then
                    sender.ImageIndex = CheckImage.Up
                Else
                    sender.ImageIndex = CheckImage.Down
                End If

            End If
        End With
    End Sub

    Private Sub FrmSelretiaSetting_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        ' When the form loses focus while a button is held, no MouseUp arrives, so the held button
        ' is released here.
        Call DeactivateSub()
    End Sub

    Public Sub DeactivateSub()
        If Me.chkJogCcw.Checked Then
            Call chk_MouseUpSub(Me.chkJogCcw)
        ElseIf Me.chkJogCw.Checked Then
            Call chk_MouseUpSub(Me.chkJogCw)
        ElseIf Me.chkStepMax.Checked Then
            Call chk_MouseUpSub(Me.chkStepMax)
        ElseIf Me.chkStepMin.Checked Then
            Call chk_MouseUpSub(Me.chkStepMin)
        End If
    End Sub

    ''' <summary>
    ''' From servo-off, this reads the electronic gear info, requests SrvOn and clears
    ''' m_ParamsRestored so the next servo-off restores again. During a move it requests SrvStop.
    ''' Timer1_Tick also calls it when the position leaves the typed range.
    ''' </summary>
    Private Sub CmdOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOn.Click
        If Me.m_StatusSenni = StatusSenni.Step1_SrvOff Then
            GLB_SelretiaGetElectricGearInfo()
            trd_InReserveCommand = trdReserveCommand.SrvOn
            Disp_Button(StatusSenni.Step2_SrvLock)
            Me.m_ParamsRestored = False
        ElseIf Me.m_StatusSenni = StatusSenni.Step2_JogCcw Or _
               Me.m_StatusSenni = StatusSenni.Step2_JogCw Or _
               Me.m_StatusSenni = StatusSenni.Step2_StepMax Or _
               Me.m_StatusSenni = StatusSenni.Step2_StepMin Then
            trd_InReserveCommand = trdReserveCommand.SrvStop
            Disp_Button(StatusSenni.Step2_SrvLock)
        End If

        ' All latches are cleared, so no button stays stuck after a stop.
        Me.MouseDownFlg(0) = False
        Me.MouseDownFlg(1) = False
        Me.MouseDownFlg(2) = False
        Me.MouseDownFlg(3) = False

    End Sub
    ''' <summary>
    ''' Writes the saved values back into GLB_user_data and sends all four lists, noting any
    ''' failure. Both shown callers run on the worker thread, so the failure message is posted to
    ''' the UI thread with BeginInvoke.
    ''' </summary>
    Friend Sub RestoreProtectParams()
        Dim i As Short

        ' Arrays produced from an empty list have an upper bound of -1, so their loops run zero
        ' times.
        For i = LBound(Me.Paras_Tes_Data) To UBound(Me.Paras_Tes_Data)
            GLB_user_data(Me.Paras_Tes(i).assortment, Me.Paras_Tes(i).no) = Me.Paras_Tes_Data(i)
        Next i

        For i = LBound(Me.Paras_Tes_Data_sys) To UBound(Me.Paras_Tes_Data_sys)
            GLB_user_data(Me.Paras_Tes_sys(i).assortment, Me.Paras_Tes_sys(i).no) = Me.Paras_Tes_Data_sys(i)
        Next i

        For i = LBound(Me.Paras_Teu_Data) To UBound(Me.Paras_Teu_Data)
            GLB_user_data(Me.Paras_Teu(i).assortment, Me.Paras_Teu(i).no) = Me.Paras_Teu_Data(i)
        Next i

        For i = LBound(Me.Paras_Teu_Data_sys) To UBound(Me.Paras_Teu_Data_sys)
            GLB_user_data(Me.Paras_Teu_sys(i).assortment, Me.Paras_Teu_sys(i).no) = Me.Paras_Teu_Data_sys(i)
        Next i

        Dim bRet As Boolean = False

        ' An empty list is not sent at all; a failed send does not stop the remaining sends.
        If Me.Paras_Tes.Length > 0 AndAlso Not MSDA_SendUserParaForSelretia(Paras_Tes) Then
            bRet = True
        End If
        If Me.Paras_Tes_sys.Length > 0 AndAlso Not MSDA_SendSystemParaForSelretia(Paras_Tes_sys) Then
            bRet = True
        End If

        If Me.Paras_Teu.Length > 0 AndAlso Not MSDA_SendUserParaForSelretia(Paras_Teu) Then
            bRet = True
        End If
        If Me.Paras_Teu_sys.Length > 0 AndAlso Not MSDA_SendSystemParaForSelretia(Paras_Teu_sys) Then
            bRet = True
        End If

        If bRet Then
            Me.BeginInvoke(DirectCast(Sub()
                                          MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
                                      End Sub, Action))
        End If

    End Sub
    ''' <summary>
    ''' Pulls the grid values into the global settings, copies the Tes protect values into
    ''' GLB_user_data, then sends them: the user list first, and the system list only if that
    ''' worked. The Teu lists are not sent here.
    ''' </summary>
    Private Function Update_Paras_Tes() As Boolean
        Update_Paras_Tes = False

        Call GetDispUsrDATA()

        Dim i As Short

        For i = LBound(GLB_TesProtectSetting) To UBound(GLB_TesProtectSetting)
            GLB_user_data(GLB_TesProtectSetting(i).Bunrui, GLB_TesProtectSetting(i).No) = GLB_TesProtectSetting(i).Value
        Next i

        If Me.Paras_Tes.Length > 0 AndAlso Not MSDA_SendUserParaForSelretia(Paras_Tes) Then
            ' The message box opens from the worker thread and blocks it; the flag makes
            ' Send_Command leave errors alone until the box is closed.
            Me.m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
            Me.m_Disp_MsgBox = False
            Exit Function
        ElseIf Me.Paras_Tes_sys.Length > 0 AndAlso Not MSDA_SendSystemParaForSelretia(Paras_Tes_sys) Then
            Me.m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
            Me.m_Disp_MsgBox = False
            Exit Function
        End If
        Update_Paras_Tes = True

    End Function

    Private Sub chkOff_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOff.CheckedChanged

        ' Unchecked means the SRVOFF button is released: it turns red and CmdOn becomes available.
        ' Checked while the servo is on zeroes the positions, redraws the slider and queues a
        ' servo-off.
        If sender.Name <> "chkOff" Then Exit Sub
        If sender.Checked = False Then
            sender.BackColor = Color.Red
            Call Disp_Button(StatusSenni.Step1_SrvOff)
        Else
            If Me.m_StatusStep >= StatusStep.Step2 Then
                Me.txtMax.Text = 0
                Me.txtMin.Text = 0
                Me.lblMotor.Text = 0
                Me.g_TesMotor = 0
                Me.g_TesMax = 0
                Me.g_TesMin = 0

                Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
                Disp_Slider(Me.PicSliderBitmap)
                Me.PicSlider.Invalidate()

                trd_InReserveCommand = trdReserveCommand.SrvOff
            End If
            sender.BackColor = Color.DarkRed
            Call Disp_Button(StatusSenni.Step1_Kidou)
        End If
    End Sub
#Region "主回路アイコンを表示する"
    ''' <summary>
    ''' Draws a flowchart of start, three step boxes and end, joined by arrows. The box for StepNo 1
    ''' or 2 is filled blue with white text; every other box is outlined in black.
    ''' </summary>
    Public Sub Disp_Flow(ByRef pic As Object, Optional ByVal StepNo As Integer = 0)
        Dim g As Graphics
        Dim sf As StringFormat
        Dim fnt As Font

        Dim FontCol As Color

        Dim strStart As String = rm.GetString("FrmSelretia_FrmSelretia_Start").ToString
        Dim strStep1_1 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP1_1").ToString
        Dim strStep1_2 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP1_2").ToString
        Dim strStep1_3 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP1_3").ToString
        Dim strStep2_1 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP2_1").ToString
        Dim strStep2_2 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP2_2").ToString
        Dim strStep2_3 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP2_3").ToString
        Dim strStep3_1 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP3_1").ToString
        Dim strStep3_2 As String = rm.GetString("FrmSelretia_FrmSelretia_STEP3_2").ToString
        Dim strEnd As String = rm.GetString("FrmSelretia_FrmSelretia_End").ToString

        sf = New StringFormat
        Try
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Near

            ' pic is either a Bitmap or an object that exposes a Graphics property; both are
            ' accessed late-bound.
            Select Case TypeName(pic)

                Case "Bitmap"
                    g = Graphics.FromImage(pic)
                Case Else
                    g = pic.Graphics
            End Select
            Dim pn As Pen

            pn = New Pen(Color.Black)
            pn.Width = 1

            'フォントの大きさ（pixcel）
            fnt = New Font(AppFonts.MiddleFont(False).Name, 11.0#, FontStyle.Regular) '2017/06/20 FontSizeを11→11ptに変更

            'サイズを計測（西暦表示で計測する）
            g.MeasureString(strStart, fnt)

            '線郡描画    緑色)
            DrawTerminal(pic, 20, 30, 150, 80, 1)
            g.DrawString(strStart, fnt, New SolidBrush(Color.Black), 85, 48, sf)

            DrawArrow(pic, 85, 80, 110, 1)

            '線団描画    
            If StepNo = 1 Then
                ' Each step box spans y 110 to 180, 210 to 280 and 310 to 380; its text lines
                ' start 8 pixels below the top and are 20 pixels apart.
                DrawBox2(pic, 20, 110, 150, 180, Color.Blue)
                FontCol = Color.White
            Else
                DrawBox(pic, 20, 110, 150, 180, 1)
                FontCol = Color.Black
            End If
            g.DrawString(strStep1_1, fnt, New SolidBrush(FontCol), 85, 118, sf)
            g.DrawString(strStep1_2, fnt, New SolidBrush(FontCol), 85, 138, sf)
            g.DrawString(strStep1_3, fnt, New SolidBrush(FontCol), 85, 158, sf)

            DrawArrow(pic, 85, 180, 210, 1)

            If StepNo = 2 Then
                DrawBox2(pic, 20, 210, 150, 280, Color.Blue)
                FontCol = Color.White
            Else
                DrawBox(pic, 20, 210, 150, 280, 1)
                FontCol = Color.Black
            End If
            g.DrawString(strStep2_1, fnt, New SolidBrush(FontCol), 85, 218, sf)
            g.DrawString(strStep2_2, fnt, New SolidBrush(FontCol), 85, 238, sf)
            g.DrawString(strStep2_3, fnt, New SolidBrush(FontCol), 85, 258, sf)

            DrawArrow(pic, 85, 280, 310, 1)

            DrawBox(pic, 20, 310, 150, 380, 1)
            g.DrawString(strStep3_1, fnt, New SolidBrush(Color.Black), 85, 328, sf)
            g.DrawString(strStep3_2, fnt, New SolidBrush(Color.Black), 85, 348, sf)

            DrawArrow(pic, 85, 380, 410, 1)

            DrawTerminal(pic, 20, 410, 150, 460, 1)
            g.DrawString(strEnd, fnt, New SolidBrush(Color.Black), 85, 428, sf)

            fnt.Dispose()
            pn.Dispose()

        Finally
            If sf IsNot Nothing Then DirectCast(sf, IDisposable).Dispose()
        End Try

    End Sub

#End Region

#Region " 連続動作量バーを表示する 2005/02/28 "
    ''' <summary>
    ''' Draws the travel bar and a red marker for the current position. The marker is placed by
    ''' where the position lies between the min and max textbox values, with the maximum on the
    ''' left.
    ''' </summary>
    Public Sub Disp_Slider(ByRef pic As Object)
        Dim CntP As Double = 0.5
        Dim MaxP As Short
        Dim MinP As Short
        Dim CrsL As Short
        Dim CrsY As Short
        Dim CrsW As Short
        Dim CrsH As Short
        Dim g As Graphics

        ' The bar's ends are inset by a third of txtMax's width. Example: width 90 and picture
        ' width 300 give MinP 30 and MaxP 270.
        MinP = txtMax.Width / 3
        MaxP = pic.width - MinP
        CrsL = 5
        CrsY = 23
        CrsW = 30
        CrsH = 2

        Select Case TypeName(pic)
            Case "Bitmap"
                g = Graphics.FromImage(pic)
            Case Else
                g = pic.Graphics
        End Select

        Dim pn As Pen = New Pen(SystemColors.ControlText)

        pn.Width = 1

        '▼表示
        '左側仕切り線描画    
        DrawBox2(pic, MinP, CrsL, MinP + CrsH, CrsW, SystemColors.ControlText)

        '右側仕切り線描画    
        DrawBox2(pic, MaxP - CrsH, CrsL, MaxP, CrsW, SystemColors.ControlText)

        '連続動作量バー
        DrawBox2(pic, MinP + CrsH, CrsY, MaxP - CrsH, CrsY + CrsH, SystemColors.ControlText)

        '現在位置 
        Dim CrsP As Short

        ' With a non-numeric input, or max equal to min, CntP stays 0.5 and the marker sits in the
        ' middle.
        If (IsNumeric(txtMax.Text) = False) Or _
           (IsNumeric(lblMotor.Text) = False) Or _
           (IsNumeric(txtMin.Text) = False) Then

        Else
            If Val(txtMax.Text) <> Val(txtMin.Text) Then
                If Val(txtMax.Text) > Val(txtMin.Text) Then

                    ' Positions outside the range are pinned to the nearest end instead of being
                    ' drawn off the bar.
                    If Val(lblMotor.Text) < Val(txtMin.Text) Then
                        CntP = 0
                    ElseIf Val(lblMotor.Text) > Val(txtMax.Text) Then
                        CntP = 1
                    Else
                        CntP = (Val(lblMotor.Text) - Val(txtMin.Text)) / (Val(txtMax.Text) - Val(txtMin.Text))
                    End If
                Else
                    ' If max is below min the roles are swapped, so the same fraction comes out
                    ' either way round.
                    If Val(lblMotor.Text) < Val(txtMax.Text) Then
                        CntP = 0
                    ElseIf Val(lblMotor.Text) > Val(txtMin.Text) Then
                        CntP = 1
                    Else
                        CntP = (Val(lblMotor.Text) - Val(txtMax.Text)) / (Val(txtMin.Text) - Val(txtMax.Text))
                    End If
                End If
            End If
        End If

        ' Example: MinP 30, MaxP 270, min 0, max 1000 and position 250 give CntP 0.25 and 237 ×
        ' 0.75 = 177.75, stored in a Short as 178; adding 31 gives 209, and the marker spans 202
        ' to 216.
        CrsP = (MaxP - 1.5 - (MinP + 1.5)) * (1.0 - CntP)
        CrsP = CrsP + (MinP + 1)
        DrawSankaku(pic, CrsP - 7, CrsY - 10, CrsP + 7, CrsY, Color.Red)

        pn.Dispose()
        If TypeName(pic) = "Bitmap" Then g.Dispose()
    End Sub
#End Region
#Region "矢印をかく"
    ''' <summary>
    ''' Draws a vertical line from Y down to yy, plus two 4-pixel wings that meet at yy to form an
    ''' arrowhead.
    ''' </summary>
    Private Sub DrawArrow(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim pn As Pen
        Dim g As Graphics

        Select Case TypeName(Dev)
            Case "Bitmap"
                g = Graphics.FromImage(Dev)
            Case Else
                g = Dev.Graphics
        End Select

        pn = New Pen(uty.UTY_IntToColor(Col))

        g.DrawLine(pn, grpX(x), grpY(Y), grpX(x), grpY(yy))
        g.DrawLine(pn, grpX(x - 4), grpY(yy - 4), grpX(x), grpY(yy))
        g.DrawLine(pn, grpX(x + 4), grpY(yy - 4), grpX(x), grpY(yy))

    End Sub
    ''' <summary>
    ''' Fills a triangle with its base from x to xx at height Y and its tip halfway between them at
    ''' yy. The Graphics is disposed only when this method created it from a Bitmap.
    ''' </summary>
    Private Sub DrawSankaku(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Color)
        Dim g As Graphics
        Dim d(2) As PointF

        d(0) = New PointF(grpX(x), grpY(Y))
        d(1) = New PointF(grpX(xx), grpY(Y))
        d(2) = New PointF(grpX(x) + grpX(xx - x) / 2, grpY(yy))

        Select Case TypeName(Dev)
            Case "Bitmap"
                g = Graphics.FromImage(Dev)
            Case Else
                g = Dev.Graphics
        End Select

        Using br As New SolidBrush(Col)
            g.FillPolygon(br, d, Drawing2D.FillMode.Winding)
        End Using
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the rectangle between the two corner points; width and height come from the corner
    ''' differences, scaled.
    ''' </summary>
    Private Sub DrawBox2(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Color)
        Dim g As Graphics

        Select Case TypeName(Dev)
            Case "Bitmap"
                g = Graphics.FromImage(Dev)
            Case Else
                g = Dev.Graphics
        End Select

        Using br As New SolidBrush(Col)
            g.FillRectangle(br, grpX(x), grpY(Y), grpX(xx - x), grpY(yy - Y))
        End Using
        If TypeName(Dev) = "Bitmap" Then g.Dispose()

    End Sub
    ''' <summary>
    ''' Draws a rectangle outline as four separate lines between the corner points.
    ''' </summary>
    Private Sub DrawBox(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim pn As Pen
        Dim g As Graphics

        Select Case TypeName(Dev)
            Case "Bitmap"
                g = Graphics.FromImage(Dev)
            Case Else
                g = Dev.Graphics
        End Select

        pn = New Pen(uty.UTY_IntToColor(Col))

        g.DrawLine(pn, grpX(x), grpY(Y), grpX(x), grpY(yy))
        g.DrawLine(pn, grpX(xx), grpY(Y), grpX(xx), grpY(yy))
        g.DrawLine(pn, grpX(x), grpY(Y), grpX(xx), grpY(Y))
        g.DrawLine(pn, grpX(x), grpY(yy), grpX(xx), grpY(yy))

    End Sub
    ''' <summary>
    ''' Draws a terminal shape: a left half-ellipse, straight top and bottom lines, and a right
    ''' half-ellipse drawn as two 90-degree arcs.
    ''' </summary>
    Private Sub DrawTerminal(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        Dim pn As Pen
        Dim g As Graphics

        Select Case TypeName(Dev)
            Case "Bitmap"
                g = Graphics.FromImage(Dev)
            Case Else
                g = Dev.Graphics
        End Select

        pn = New Pen(uty.UTY_IntToColor(Col))

        g.DrawArc(pn, grpX(x), grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 90, 180)
        g.DrawLine(pn, grpX(x + 25), grpY(Y), grpX(xx - 30), grpY(Y))
        g.DrawLine(pn, grpX(x + 25), grpY(yy), grpX(xx - 30), grpY(yy))
        g.DrawArc(pn, (grpX(x) + grpX(xx - x) / 2), grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 0, 90)
        g.DrawArc(pn, (grpX(x) + grpX(xx - x) / 2), grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 270, 90)

    End Sub
    ''' <summary>
    ''' Every drawing coordinate goes through grpX or grpY, so changing ScaleX or ScaleY rescales
    ''' the whole figure.
    ''' </summary>
    Public Function grpX(ByVal x As Double) As Single
        Dim s As Single
        s = ScaleX * CSng(x)
        Return s
    End Function
    Public Function grpY(ByVal y As Double) As Single
        Dim s As Single
        s = ScaleY * CSng(y)
        Return s
    End Function
#End Region
    Private Sub CmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNext.Click
        ' Both limits must be numeric and not both zero. Example: max 0 and min 0 are rejected,
        ' while max 500 and min 0 pass.
        If IsNumeric(Me.txtMax.Text) = False Or IsNumeric(Me.txtMin.Text) = False Then
            Me.m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_Next_Error").ToString, _
                    MsgBoxStyle.OkOnly, _
                    rm.GetString("FrmSelretia_FrmSelretia_Next_Error_Title").ToString)
            Me.m_Disp_MsgBox = False
            Exit Sub
        End If

        If Val(Me.txtMax.Text) = 0 And Val(Me.txtMin.Text) = 0 Then
            Me.m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_Next_Error").ToString, _
                    MsgBoxStyle.OkOnly, _
                    rm.GetString("FrmSelretia_FrmSelretia_Next_Error_Title").ToString)
            Me.m_Disp_MsgBox = False
            Exit Sub
        End If

        ' The servo-lock state must be captured before Disp_Button replaces m_StatusSenni below.
        SetIsSrvLock()

        Me.Hide()

        Me.m_ReserveCommand = ReserveCommand.None
        ' Timer1 is stopped so that this hidden form's tick does not end the worker; the next form
        ' then takes over.
        Timer1.Enabled = False

        Call Disp_Button(StatusSenni.Step1_SrvOff)
        Me.m_SkipFlg = False

        m_FrmSelretia = New FrmSelretia
        m_FrmSelretia.Show()
        m_FrmSelretia.Activate()

    End Sub
    Private Sub CmdSkip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSkip.Click

        Me.m_Disp_MsgBox = True

        Dim Caption As String
        Dim Message As String

        Caption = rm.GetString("FrmSelretia_FrmSelretia_Skip_Kakunin").ToString
        Message = "よろしいですか？"

        ' Answering No closes the prompt and leaves everything as it was.
        If Not UTY_Sure(Caption, Message) Then
            Me.m_Disp_MsgBox = False

            Exit Sub
        End If
        Me.m_Disp_MsgBox = False

        ' If the form was hidden while the prompt was open, the skip is abandoned.
        If Not Me.Visible Then Exit Sub

        ' Skipping discards the recorded range, so the next form starts with a zero position, max
        ' and min.
        Me.txtMax.Text = 0
        Me.txtMin.Text = 0
        Me.lblMotor.Text = 0
        Me.g_TesMotor = 0
        Me.g_TesMax = 0
        Me.g_TesMin = 0

        Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
        Disp_Slider(Me.PicSliderBitmap)
        Me.PicSlider.Invalidate()

        Call SetIsSrvLock()

        Me.Hide()

        Me.m_ReserveCommand = ReserveCommand.None
        Timer1.Enabled = False
        Call Disp_Button(StatusSenni.Step1_SrvOff)
        Me.m_SkipFlg = True
        ' Unlike Next, Skip also sets the global skip flag.
        GLB_SelretiaSkipFlg = True

        m_FrmSelretia = New FrmSelretia
        m_FrmSelretia.Show()
        m_FrmSelretia.Activate()

    End Sub

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Close()


    End Sub

#Region " Timer1 連続動作量＆位置タイマ "

    ''' <summary>
    ''' Stops all polling and resets the state to None before closing, so FormClosing asks no
    ''' confirmation.
    ''' </summary>
    Public Sub ConnectError()
        fOnline = False
        Me.m_ReserveCommand = ReserveCommand.None
        Timer1.Enabled = False

        Me.m_StatusSenni = StatusSenni.None

        Me.Close()
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The worker asked for a close after a failure. Its state is already None, so FormClosing
        ' does not prompt, and the worker switches the servo off before it exits.
        If trd_err_teunsetting Then
            trd_err_teunsetting = False
            trd_SrvOff_BeforeTrdEnd = True
            Me.Close()
        End If

        ' Once the form is hidden, the timer stops for good and the worker is ended, after a
        ' servo-off when the servo was on.
        If Not Me.Visible Then
            Timer1.Enabled = False

            If Me.m_StatusStep >= StatusStep.Step2 Then
                SetReserveSrvOffBeforeTrdEnd()
            Else
                trd_EndReq = True
            End If

            Exit Sub
        End If

        '===イベントを受信できるようにする
        Application.DoEvents()

        ' When Panaterm.IsCloseGoing(Timer1) returns True, the worker is ended the same way, with
        ' servo-off first if needed.
        If Panaterm.IsCloseGoing(Timer1) Then
            If Me.m_StatusStep >= StatusStep.Step2 Then
                SetReserveSrvOffBeforeTrdEnd()
            Else
                trd_EndReq = True
            End If
            Exit Sub
        End If

        If ErrorClose Then
            Timer1.Enabled = False
            If Me.m_StatusStep >= StatusStep.Step2 Then
                SetReserveSrvOffBeforeTrdEnd()
            Else
                trd_EndReq = True
            End If
            Exit Sub
        End If

        Dim ErrByt As Short

        ' The worker's error byte is read once, so every test below in this tick sees the same
        ' value.
        ErrByt = trd_OutErrByt


        ' This performs the chkOff check that the worker asked for, on the UI thread.
        If Me.m_ReserveChkOff Then
            Me.m_ReserveChkOff = False
            chkOff.Checked = True
        End If


        '受信データのセット
        Select Case Me.m_ReserveCommand
            ' During a move the position label updates and the textboxes widen to the recorded
            ' range. Example: if the max text is 3000 and the position reaches 3050, CmdOn_Click
            ' sends SrvStop.
            Case ReserveCommand.Wait
                Me.lblMotor.Text = Me.g_TesMotor
                If Val(txtMax.Text) < Me.g_TesMax Then
                    Me.txtMax.Text = Me.g_TesMax
                End If

                If Val(txtMin.Text) > Me.g_TesMin Then
                    Me.txtMin.Text = Me.g_TesMin
                End If

                If Me.PicSliderBitmap IsNot Nothing Then Me.PicSliderBitmap.Dispose()
                Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
                Disp_Slider(Me.PicSliderBitmap)
                Me.PicSlider.Invalidate()

                If Val(txtMax.Text) < Val(lblMotor.Text) Then
                    CmdOn_Click(Me.CmdOn, New System.EventArgs)
                ElseIf Val(txtMin.Text) > Val(lblMotor.Text) Then
                    CmdOn_Click(Me.CmdOn, New System.EventArgs)
                End If

            Case ReserveCommand.SrvOn
                ' A new motion request from the UI is pending, so this older SrvOn result is
                ' ignored.
                If (trd_InReserveCommand = trdReserveCommand.JogCcw) Then Exit Select
                If (trd_InReserveCommand = trdReserveCommand.JogCw) Then Exit Select
                If (trd_InReserveCommand = trdReserveCommand.StepMax) Then Exit Select
                If (trd_InReserveCommand = trdReserveCommand.StepMin) Then Exit Select

                Me.lblMotor.Text = Me.g_TesMotor
                If Val(txtMax.Text) < Me.g_TesMax Then
                    Me.txtMax.Text = Me.g_TesMax
                End If

                If Val(txtMin.Text) > Me.g_TesMin Then
                    Me.txtMin.Text = Me.g_TesMin
                End If
                If Me.PicSliderBitmap IsNot Nothing Then Me.PicSliderBitmap.Dispose()
                Me.PicSliderBitmap = New System.Drawing.Bitmap(Me.PicSlider.Width, Me.PicSlider.Height)
                Disp_Slider(Me.PicSliderBitmap)
                Me.PicSlider.Invalidate()

                If Val(txtMax.Text) < Val(lblMotor.Text) Then
                    CmdOn_Click(Me.CmdOn, New System.EventArgs)
                    Exit Sub
                ElseIf Val(txtMin.Text) > Val(lblMotor.Text) Then
                    CmdOn_Click(Me.CmdOn, New System.EventArgs)
                    Exit Sub
                End If

                ' While bit 8 is set, the buttons stay in their current state.
                If (ErrByt And 8) <> 0 Then Exit Select

                ' A finished move puts the buttons back into servo-lock and clears the press
                ' latches.
                If Me.m_StatusSenni = StatusSenni.Step2_JogCcw Or _
                     Me.m_StatusSenni = StatusSenni.Step2_JogCw Or _
                     Me.m_StatusSenni = StatusSenni.Step2_StepMax Or _
                     Me.m_StatusSenni = StatusSenni.Step2_StepMin Then

                    Disp_Button(StatusSenni.Step2_SrvLock)
                    Me.MouseDownFlg(0) = False
                    Me.MouseDownFlg(1) = False
                    Me.MouseDownFlg(2) = False
                    Me.MouseDownFlg(3) = False
                    Exit Sub
                End If

                If Me.m_StatusSenni = StatusSenni.Step2_SrvLock Then
                    ' StepMax is disabled when the typed max is above GLB_StepMaxValue, and
                    ' StepMin when the typed min is below GLB_StepMinValue. Example: a typed 5000
                    ' with GLB_StepMaxValue 4000 disables StepMax.
                    Me.chkStepMax.Enabled = IIf(Val(Me.txtMax.Text) > GLB_StepMaxValue, False, True)
                    Me.chkStepMin.Enabled = IIf(Val(Me.txtMin.Text) < GLB_StepMinValue, False, True)
                End If

        End Select

    End Sub
#End Region
#Region "正常時/警報発生時の終了処理"
    ''デジタルオシロ用：画面非表示->テスト運転を終了する
    Private Sub Disp_Err(ByVal Title As String, ByVal ErrByt As Short)
        ' Blocks the caller until Timer2_Tick has shown the error or the form is hidden, checking
        ' every 100 ms. Nothing is queued once offline.
        If fOnline Then
            m_Disp_Err = True                 '通信エラーの場合
            m_Title = Title
            m_ErrByt = ErrByt
            Do
                ''通信エラー表示完了まで待機
                Sleep(100)
                Application.DoEvents()
            Loop While (m_Disp_Err And Me.Visible)
        End If
    End Sub

#End Region
#Region " Error Display "
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        ' The timer stops itself while it works, so a modal message box cannot let it run again
        ' before it finishes.
        Timer2.Enabled = False

        If m_Disp_Err Then

            FrmSelretiaErr.DspErr(m_Title, m_ErrByt)
            FrmSelretiaErr.Show()

            m_Disp_Err = False
        End If

        If Me.m_Disp_ErrDialog Then

            ' The buttons go back to servo-lock before the modal over-speed message, matching the
            ' SrvOn that the worker substituted.
            Call Disp_Button(StatusSenni.Step2_SrvLock)
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_StepPattern_ErrMsg", culture))
            Me.m_Disp_ErrDialog = False

        End If

        ' SRVOFF stays disabled for as long as an error episode is open.
        Me.chkOff.Enabled = Me.PVT_NoErr

        Timer2.Enabled = True

    End Sub

#End Region

    Private Sub ChkAutoOverSpeed_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkAutoOverSpeed.CheckedChanged

        ' Checking writes twice the displayed jog speed into protect row 0 and locks it, for
        ' example 150 becomes 300. Unchecking only unlocks it and leaves the value in place.
        If sender.Checked = True Then
            Dim Scaling As Double
            Dim ScalingValue As Double
            Scaling = GLB_TesJogSetting(0).Scaling
            ScalingValue = OverSpeedCoefficient * Me.dvgJogSetting_Value(0, 2)     '2倍値　Double value

            Me.dvgProtectSetting.Item(2, 0).Value = ScalingValue
            Me.dvgProtectSetting.Item(2, 0).ReadOnly = True

        Else
            Me.dvgProtectSetting.Item(2, 0).ReadOnly = False
        End If
    End Sub
    ''' <summary>
    ''' Converts a drive value into display units, for example 1500 × 0.1 = 150. A Scaling of 0 in
    ''' GetTruthValue gives Infinity or NaN instead of an exception.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        GetScalingValue = TruthValue * Scaling
    End Function
    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        GetTruthValue = ScalingValue / Scaling
    End Function


    Private Sub dvgJogSetting_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgJogSetting.CellValueChanged

        ' The mirror is updated on every edit, so the worker reads current values.
        Me.dvgJogSetting_Value(e.RowIndex, e.ColumnIndex) = sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value

        If e.RowIndex = 0 AndAlso e.ColumnIndex = 2 Then
            'Jog Speed
            If Me.ChkAutoOverSpeed.Checked Then
                Dim AutoValue As Integer

                Dim JogSpeed As Double
                JogSpeed = CInt(sender(2, 0).Value)


                ' AutoValue is an Integer, so the doubled value is rounded: 12.3 becomes 25.
                ' Writing the protect cell also updates its mirror through
                ' dvgProtectSetting_CellValueChanged.
                AutoValue = OverSpeedCoefficient * sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value     '2倍値　Double value
                Me.dvgProtectSetting.Item(e.ColumnIndex, e.RowIndex).Value = AutoValue
            End If
        End If
    End Sub

    Private Sub dvgProtectSetting_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgProtectSetting.CellValueChanged
        Me.dvgProtectSetting_Value(e.RowIndex, e.ColumnIndex) = sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    Private Sub txtMax_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMax.TextChanged
        ' The backing string follows the box only while it is enabled. Programmatic resets done
        ' while it is disabled rely on the g_TesMax setter.
        If Me.txtMax.Enabled = False Then Exit Sub

        txtMax_Text = Me.txtMax.Text
    End Sub

    Private Sub txtMin_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMin.TextChanged
        ' The same rule as txtMax_TextChanged, applied to the minimum.
        If Me.txtMin.Enabled = False Then Exit Sub

        txtMin_Text = Me.txtMin.Text
    End Sub


End Class
End Namespace
