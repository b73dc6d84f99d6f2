' Runs a servo trial-run screen where the user switches the servo on and off, jogs, steps back and
' forth and returns to zero, while two grids edit motion settings and protection parameters held
' in shared GLB_ arrays. Most handlers do not talk to the drive themselves. They place a command
' in trd_InReserveCommand, and Send_Command executes it through the MSD_ calls. Send_Command
' reports back through trd_OutErrByt, m_ReserveCommand and the position properties, which
' Timer1_Tick reads to redraw the slider, chain continuous steps and reset the buttons.
' Disp_Button keeps the buttons and grids matched to m_StatusSenni, which every handler checks
' before acting. Errors reach Timer2_Tick through flags so their dialogs open from its tick, and
' FrmSelretiaSetting takes over servo off and thread end when this form closes.
Namespace Project1
Public Class FrmSelretia

    '----- チェックボックス状態定数 -----
    Private Enum CheckImage As Integer
        Up = 0          '押ボタンがあがった状態
        Down = 1        '押ボタンがさがった状態
        Renzoku = 2     '押したままロック状態
    End Enum
    ''' <summary>
    ''' Full size applied in New and ToUpper_size. ToSmall_size switches to Form_Size_Min instead.
    ''' </summary>
    Private Enum Form_Size As Integer
        Width = 813
        Height = 575
    End Enum

    ''' <summary>
    ''' ToSmall_size shifts the grids and Label1 right by 332 and tlpSTEP down by 148, the same
    ''' numbers as this size, and ToUpper_size subtracts them again. The two calls must therefore
    ''' alternate, which CmdResize_Click ensures by flipping fResize before choosing one.
    ''' </summary>
    Private Enum Form_Size_Min As Integer
        Width = 332
        Height = 148
    End Enum

    ''' <summary>
    ''' Stays False until FrmSelretia_Load has placed the form, so FrmSelretia_LocationChanged
    ''' ignores the moves made during construction and loading and does not push them onto
    ''' FrmSelretiaSetting.
    ''' </summary>
    Private LoadFlg As Boolean = False
    Private StopFlg As Boolean
    '----- ボタン状態フラグ -----
    'マウスダウンフラグ(以下の順番)
    'ジョグCCW, ジョグCW, ステップCCW, ステップCW, 0部, 停止
    Private MouseDownFlg(5) As Boolean
    ''' <summary>
    ''' Cleared by ConnectError. While False, Disp_Err returns at once instead of blocking until
    ''' Timer2_Tick shows the error form, so a lost connection cannot leave Send_Command waiting.
    ''' </summary>
    Private fOnline As Boolean
    ''' <summary>
    ''' True while the small layout is shown. It picks ToSmall_size or ToUpper_size on the next
    ''' resize, and tells FrmSelretia_LocationChanged whether to record MiniSizeLoc or move
    ''' FrmSelretiaSetting along.
    ''' </summary>
    Private fResize As Boolean

    '----- ボタン表示状態(待機・運転中など) -----
    Private Enum StatusSenni As Integer
        ''' <summary>
        ''' Button states kept in m_StatusSenni and applied by Disp_Button. The motion members 3 to
        ''' 7 carry the same numbers as trdReserveCommand JogCcw to Zero, which lets
        ''' chk_MouseDownSub and chk_MouseDown index m_MoveValue with a StatusSenni; renumbering
        ''' either enum breaks those lookups. None means no servo state, and FormClosing then closes
        ''' without asking.
        ''' </summary>
        None = 0
        Step3_SrvOff = 1
        Step3_SrvLock = 2
        Step3_JogCcw = 3
        Step3_JogCw = 4
        Step3_StepMax = 5
        Step3_StepMin = 6
        Step3_Zero = 7
        Step3_Pause = 8
    End Enum

    '---- 予約コマンド -----
    Private Enum ReserveCommand As Integer
        ''' <summary>
        ''' Tells Timer1_Tick what follow-up to do after Send_Command. None only keeps the timer
        ''' running. Wait, set after a successful motion, refreshes the display and drives
        ''' continuous stepping. SrvOn refreshes the display and returns the buttons to SrvLock once
        ''' a motion has ended. SrvOff falls into the empty Case Else.
        ''' </summary>
        None = -1
        SrvOff = 0
        SrvOn = 1
        Wait = 9        '戻り待ちの場合
    End Enum
    Private Enum trdReserveCommand As Integer
        ''' <summary>
        ''' The next command Send_Command sends, held in trd_InReserveCommand. Values 3 to 7 double
        ''' as indexes into the nine-element m_MoveValue and m_kioku arrays, so element i holds the
        ''' distance or target for command i; None (-1) has no element there.
        ''' </summary>
        None = -1
        SrvStop = 0
        SrvOff = 1
        SrvOn = 2
        JogCcw = 3
        JogCw = 4
        StepMax = 5
        StepMin = 6
        Zero = 7
        ErrGet = 8
    End Enum

    '---- スレッドインターフェース -----
    Private trd_err_selretia As Boolean = False
    ''' <summary>
    ''' Written by the button handlers and read by Send_Command. Send_Command also rewrites it to
    ''' chain commands: a successful motion is followed by ErrGet, and ErrGet by SrvOn. Handlers
    ''' compare against it to tell whether a motion is still pending.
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
    ''' Error byte of the last Send_Command call, copied in its Finally block so every exit path
    ''' updates it. chk_MouseDownSub and Timer1_Tick read bit 8 of it as busy.
    ''' </summary>
    Private trd_OutErrByt As Short
    ''' <summary>
    ''' Set when Send_Command gets an error reply that does not close the screen. Timer1_Tick clears
    ''' it and runs CmdOff_Click, so the servo off and button reset happen from the timer rather
    ''' than from inside Send_Command.
    ''' </summary>
    Private m_ReserveChkOff As Boolean = False
    ''' <summary>
    ''' Makes CmdOff_Click in SkipMode call FrmSelretiaSetting.RestoreProtectParams only once per
    ''' servo on. CmdOn_Click sets it back to False when it reserves servo on from SrvOff.
    ''' </summary>
    Private m_ParamsRestored As Boolean = False
    '---- 起動画面の種類 -----
    Private Enum KidouMode As Integer
        ''' <summary>
        ''' Chosen in Load from FrmSelretiaSetting.g_SkipFlg. NextMode works inside the fixed range
        ''' taken from FrmSelretiaSetting, jogs to its ends and refuses steps that would leave it.
        ''' SkipMode has no range check, jogs by m_MaxMoveValue and widens the range to what the
        ''' drive reports.
        ''' </summary>
        NextMode = 0
        SkipMode = 1
    End Enum

    '----- ずらし用値 -----
    Private ScaleX As Single = 1.0F          'x方向倍率
    Private ScaleY As Single = 1.0F          'y方向倍率
    ''' <summary>
    ''' Off-screen image of the position slider. Disp_Slider draws into it whenever the position
    ''' changes, and PicSlider_Paint only copies it onto PicSlider.
    ''' </summary>
    Private PicSliderBitmap As Bitmap        'Bitmapをもつこのオブジェクト

    '----- エラー要素 -----
    Private m_Disp_Err As Boolean
    Private m_Title As String
    Private m_ErrByt As Short
    ''' <summary>
    ''' True while this form shows a message box. Send_Command then skips its handling of error bits
    ''' 1, 2, 4, 32 and 64, so no error dialog is stacked over the open one.
    ''' </summary>
    Private m_Disp_MsgBox As Boolean
    ''' <summary>
    ''' Set by CheckStepPatternErr when a motion speed is too high. Timer2_Tick then returns the
    ''' buttons to SrvLock, shows the speed-pattern message and clears it.
    ''' </summary>
    Private m_Disp_ErrDialog As Boolean

    ''' <summary>
    ''' Current button state. It is set mainly through Disp_Button, and every handler reads it to
    ''' decide whether a press or click applies.
    ''' </summary>
    Private m_StatusSenni As StatusSenni
    ''' <summary>
    ''' Motion state saved when Stop is pressed during a motion, so the next press resumes that
    ''' motion. While it is None, m_MoveValue returns full move distances; otherwise it returns the
    ''' rest of the way to the m_kioku target.
    ''' </summary>
    Private m_StatusPause As StatusSenni

    '----- DataGridView内の値を保持するGLB15.TesJogSetting(i)はString. その為が格納するObject -----
    Private dvgSetting_Value(,) As Object
    Private dvgProtectSetting_Value(,) As Object

    '---- DataGridView内の要素番号 -----
    Private Const p_ColumnIdx_Jog As Int16 = 2
    Private Const p_ColumnIdx_Step As Int16 = 3
    Private Const p_ColumnIdx_Zero As Int16 = 4
    Private Const p_RowIdx_MoveValue As Int16 = 0
    Private Const p_RowIdx_TeReverseWaitCount As Int16 = 1
    Private Const p_RowIdx_Speed As Int16 = 2
    Private Const p_RowIdx_SpeedTime As Int16 = 3

    '----- ボールねじの微小往復用要素 -----
    Private m_ReserveCommand As ReserveCommand
    ''' <summary>
    ''' Lets only the first error reply of a series open a dialog. Send_Command clears it when it
    ''' shows an error and sets it again on the next reply with error byte 0. Disp_Button in SrvOff
    ''' and every Timer2_Tick copy it into CmdOn.Enabled.
    ''' </summary>
    Private PVT_NoErr As Boolean = True
    Private m_KidouMode As KidouMode

    ''' <summary>
    ''' Target positions recorded by m_CalcKioku when a motion starts, indexed by trdReserveCommand.
    ''' After a pause, m_MoveValue measures the rest of the move against them. Example: a step of
    ''' 100 up from 250 stores 350 at StepMax, and a pause at 310 leaves 40 to go.
    ''' </summary>
    Private m_kioku(8) As Double                '運転中の記憶場所
    ''' <summary>
    ''' User and system protection parameters (Bunrui above &amp;HF counts as system), rebuilt by
    ''' Update_Paras_Teu before every motion and sent to the drive.
    ''' </summary>
    Private Paras_Teu() As Para '試運転　ユーザーパラメーター用
    Private Paras_Teu_sys() As Para  '試運転　システムパラメータ用
    ''' <summary>
    ''' Backing text for g_TeuMax. The property returns 0 whenever this text is not numeric, so
    ''' reading it before any value is set gives 0.
    ''' </summary>
    Private lblMax_Text As String
    ''' <summary>
    ''' Upper end of the travel range. Load copies it from FrmSelretiaSetting, Send_Command may
    ''' raise it in SkipMode, and CmdOff_Click zeros it in SkipMode. Timer1_Tick copies it into
    ''' lblMax only when it exceeds the label's value.
    ''' </summary>
    Public Property g_TeuMax As Integer
        Get
            If (IsNumeric(lblMax_Text) = True) Then
                Return CInt(lblMax_Text)
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            lblMax_Text = CStr(value)
        End Set
    End Property
    Private lblMin_Text As String

    ''' <summary>
    ''' Lower end of the travel range, kept as text like g_TeuMax. Send_Command may lower it in
    ''' SkipMode, and Timer1_Tick copies it into lblMin only when it falls below the label's value.
    ''' </summary>
    Public Property g_TeuMin As Integer

        Get
            If IsNumeric(lblMin_Text) = True Then
                Return CInt(lblMin_Text)
            Else
                Return 0
            End If
        End Get
        Set(value As Integer)
            lblMin_Text = CStr(value)
        End Set
    End Property
    Private lblMotor_Text As String
    ''' <summary>
    ''' Current position, taken from GLB_StepNowValue in Send_Command's Finally block whenever
    ''' m_ReserveCommand is SrvOn or Wait. It is stored as text, so setting 12.5 stores "12.5" and
    ''' reads back 12.5.
    ''' </summary>
    Public Property g_TeuMotor As Double
        Get
            If IsNumeric(lblMotor_Text) = True Then
                Return CDbl(lblMotor_Text)
            Else
                Return 0
            End If
        End Get
        Set(value As Double)
            lblMotor_Text = CStr(value)
        End Set
    End Property

    ''' <summary>
    ''' Timer1 ticks to wait before continuous stepping reverses. It is reloaded from
    ''' GLB_TeReverseWaitCount at each step start and after each successful motion reply, and
    ''' counted down in Timer1_Tick.
    ''' </summary>
    Private m_ReverseWaitCount As Int32         '逆転カウントWait
    Private m_RetryCount As Integer             'ステップ異常時の再試行カウント
    ''' <summary>
    ''' Distance of each motion, indexed by trdReserveCommand; elements not set here, such as SrvOn
    ''' or ErrGet, stay 0. In NextMode jogs run to the range end: g_TeuMax 1000 at position 250
    ''' gives JogCcw 750. Otherwise the full distance is used unless paused, when the rest of the
    ''' way to m_kioku is used. Steps use the grid step value divided by Scaling: 1.5 with Scaling
    ''' 0.01 gives 150.
    ''' </summary>
    Private ReadOnly Property m_MoveValue() As Double()
        Get
            Dim Scaling As Double = GLB_TesJogSetting(p_RowIdx_MoveValue).Scaling
            Dim bufMoveValue(8) As Double
            Dim i As Integer

            'ジョグCCW,CW
            i = CInt(trdReserveCommand.JogCcw)
            If m_KidouMode = KidouMode.NextMode Then
                ' JogCcw runs toward g_TeuMax and JogCw toward g_TeuMin, so both distances are
                ' positive while the position lies inside the range.
                bufMoveValue(i) = g_TeuMax - g_TeuMotor
            Else
                If m_StatusPause = StatusSenni.None Then
                    bufMoveValue(i) = m_MaxMoveValue
                Else
                    bufMoveValue(i) = m_kioku(i) - g_TeuMotor
                End If
            End If
            i = CInt(trdReserveCommand.JogCw)
            If m_KidouMode = KidouMode.NextMode Then
                bufMoveValue(i) = g_TeuMotor - g_TeuMin
            Else
                If m_StatusPause = StatusSenni.None Then
                    bufMoveValue(i) = m_MaxMoveValue
                Else
                    bufMoveValue(i) = g_TeuMotor - m_kioku(i)
                End If
            End If

            'ステップCW, ステップCCW
            i = CInt(trdReserveCommand.StepMax)
            ' Both step directions take the same grid value; only the sign of the remaining
            ' distance after a pause differs.
            If m_StatusPause = StatusSenni.None Then
                bufMoveValue(i) = GetTruthValue(CDbl(dvgSetting_Value(p_RowIdx_MoveValue, CInt(p_ColumnIdx_Step))), Scaling)
            Else
                bufMoveValue(i) = m_kioku(i) - g_TeuMotor
            End If
            i = CInt(trdReserveCommand.StepMin)
            If m_StatusPause = StatusSenni.None Then
                bufMoveValue(i) = GetTruthValue(CDbl(dvgSetting_Value(p_RowIdx_MoveValue, CInt(p_ColumnIdx_Step))), Scaling)
            Else
                bufMoveValue(i) = g_TeuMotor - m_kioku(i)
            End If
            i = CInt(trdReserveCommand.Zero)
            ' Zero return always moves the absolute distance to 0, so position -30 gives 30.
            ' Send_Command picks the direction from the sign of g_TeuMotor.
            If g_TeuMotor > 0.0 Then
                bufMoveValue(i) = g_TeuMotor
            Else
                bufMoveValue(i) = Math.Abs(0.0 - g_TeuMotor)
            End If
            Return bufMoveValue
        End Get
    End Property

    ''' <summary>
    ''' Records in m_kioku the targets that a paused motion later resumes toward: the current
    ''' position plus or minus the full distance. Its callers clear m_StatusPause first, so the
    ''' updates are made. Jog targets are recorded only outside NextMode, because NextMode jogs
    ''' always aim at the range ends.
    ''' </summary>
    Private Sub m_CalcKioku()
        Dim Scaling As Double = GLB_TesJogSetting(p_RowIdx_MoveValue).Scaling
        Dim bufMoveValue(8) As Integer
        Dim i As Integer
        '記憶する値
        i = CInt(trdReserveCommand.JogCcw)
        '運転中でない時 カウント更新
        If m_KidouMode <> KidouMode.NextMode AndAlso m_StatusPause = StatusSenni.None Then
            m_kioku(i) = g_TeuMotor + m_MaxMoveValue
        End If
        i = CInt(trdReserveCommand.JogCw)
        '運転中でない時 カウント更新
        If m_KidouMode <> KidouMode.NextMode AndAlso m_StatusPause = StatusSenni.None Then
            m_kioku(i) = g_TeuMotor - m_MaxMoveValue
        End If
        'ステップCW, ステップCCW
        i = CInt(trdReserveCommand.StepMax)
        '運転中でない時 カウント更新
        If m_StatusPause = StatusSenni.None Then
            m_kioku(i) = g_TeuMotor + GetTruthValue(CDbl(dvgSetting_Value(p_RowIdx_MoveValue, CInt(p_ColumnIdx_Step))), Scaling)
        End If
        i = CInt(trdReserveCommand.StepMin)
        '運転中でない時 カウント更新
        If m_StatusPause = StatusSenni.None Then
            m_kioku(i) = g_TeuMotor - GetTruthValue(CDbl(dvgSetting_Value(p_RowIdx_MoveValue, CInt(p_ColumnIdx_Step))), Scaling)
        End If

    End Sub
    ''' <summary>
    ''' Speeds in drive units, laid out as element 2 jog, 3 step and 4 zero return, each the speed
    ''' row of the grid divided by its Scaling and rounded by CInt; elements 0 and 1 are 0. A jog
    ''' speed of 30.0 with Scaling 0.1 gives 300.
    ''' </summary>
    Private ReadOnly Property m_Speed() As Int32()
        Get
            Dim i As Integer = CInt(p_RowIdx_Speed)
            Dim Scaling As Double = GLB_TeuSetting(i).Scaling
            Return New Int32() {0, 0, CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))), Scaling)), CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))), Scaling)), CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))), Scaling))}
        End Get
    End Property
    ''' <summary>
    ''' Same layout as m_Speed, read from the speed-time row.
    ''' </summary>
    Private ReadOnly Property m_SpeedTime() As Int32()
        Get
            Dim i As Integer = CInt(p_RowIdx_SpeedTime)
            Dim Scaling As Double = GLB_TeuSetting(i).Scaling
            Return New System.Int32() {0, 0, CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))), Scaling)), CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))), Scaling)), CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))), Scaling))}
        End Get
    End Property
    ''' <summary>
    ''' Reverse wait for the motion now in m_StatusSenni, read from the grid's reverse-wait row in
    ''' the jog, step or zero column and divided by Scaling. Any other state, or a non-numeric cell,
    ''' gives 0, which makes continuous stepping reverse on the next tick.
    ''' </summary>
    Private ReadOnly Property GLB_TeReverseWaitCount() As Integer
        Get
            Dim i As Integer = CInt(p_RowIdx_TeReverseWaitCount)
            Dim Scaling As Double = GLB_TeuSetting(i).Scaling
            Dim m_TeReverseWaitCount As Integer
            Select Case m_StatusSenni
                Case StatusSenni.Step3_JogCcw, StatusSenni.Step3_JogCw
                    If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))) Then
                        m_TeReverseWaitCount = CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))), Scaling))
                    End If
                Case StatusSenni.Step3_StepMax, StatusSenni.Step3_StepMin
                    If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))) Then
                        m_TeReverseWaitCount = CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))), Scaling))
                    End If
                Case StatusSenni.Step3_Zero
                    If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))) Then
                        m_TeReverseWaitCount = CInt(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))), Scaling))
                    End If
            End Select
            Return m_TeReverseWaitCount
        End Get
    End Property
    Private m_StepMaxValue As Integer
    Private m_StepMinValue As Integer
    ''' <summary>
    ''' Upper limit of the move-value row. SkipMode jogs travel this far because they have no range
    ''' end to aim at.
    ''' </summary>
    Private ReadOnly Property m_MaxMoveValue() As Integer
        Get
            Return GLB_TeuSetting(p_RowIdx_MoveValue).AreaTo
        End Get
    End Property
    ''' <summary>
    ''' Makes the form an MDI child of Panaterm, which is shown first, then sets the full size and
    ''' gives the step labels the middle font.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加してください。
        Me.MdiParent = Panaterm
        Panaterm.Show()

        Me.Width = CInt(Form_Size.Width)
        Me.Height = CInt(Form_Size.Height)
        Dim bufFont As Font = AppFonts.MiddleFont(True)
        Label1.Font = bufFont
        lblSTEP1.Font = bufFont
        lblSTEP2.Font = bufFont
        lblSTEP3.Font = bufFont

    End Sub
    ' Escキーでサーボオフ
    Private Sub FrmSelretiaSetting_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Dim e1 As EventArgs = New System.EventArgs
        Dim KeyString As String
        KeyString = e.KeyChar.ToString
        Select Case KeyString
            ' ChrW(27) is Escape. CmdOff_Click is called directly, so Escape acts like the servo
            ' off button in every state.
            Case ChrW(27)
                CmdOff_Click(CmdOff, e1)

        End Select
    End Sub
    ''' <summary>
    ''' Builds the two grids, reserves the first drive command and draws the first screen. The order
    ''' matters: DispSetting and DispProtectSetting run after the columns exist and fill the value
    ''' arrays through CellValueChanged; the range labels are set before Disp_Slider reads them; and
    ''' the Tag copies of button texts are taken before any resize can blank them.
    ''' </summary>
    Private Sub FrmSelretia_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                                    Handles MyBase.Load

        '================== 始めに実行する処理 ======================
        Me.StartPosition = FormStartPosition.Manual
        ' Set before LoadFlg, so FrmSelretia_LocationChanged does not copy this position back to
        ' FrmSelretiaSetting.
        Me.Location = FrmSelretiaSetting.Location
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        ' From here on FrmSelretia_LocationChanged moves FrmSelretiaSetting along, and Timer2
        ' starts polling the error flags.
        LoadFlg = True
        StopFlg = True
        fOnline = True
        Timer2.Enabled = True

        '----- エラー要素のクリア -----
        m_Disp_Err = False
        m_Disp_MsgBox = False
        m_Disp_ErrDialog = False
        ' ヘルプ(PDFファイル)
        Dim f As String
        ' The help file is looked up under the help folder with the resource prefix
        ' defFileLanguage before TrialRun.pdf. When it does not exist, help is switched off
        ' instead of pointing at a missing file.
        f = UTY_AppFullPath("help\" + rm.GetString("defFileLanguage").ToString() + "TrialRun.pdf")
        If (System.IO.File.Exists(f) = True) Then
            'ヘルプファイルを関連付け
            HelpProvider1.HelpNamespace = f
            'ヘルプを表示する
            HelpProvider1.SetShowHelp(Me, True)
        Else
            'ヘルプファイル未設定時
            HelpProvider1.HelpNamespace = ""
            'ヘルプを表示しない
            HelpProvider1.SetShowHelp(Me, False)
        End If

        '----- ボタン状態フラグのクリア -----
        For i As Int16 = 0 To 5
            MouseDownFlg(i) = False
        Next i

        ' Timer1 ticks pace continuous stepping, so the reverse-wait count from the grid is
        ' counted in these intervals.
        Timer1.Interval = GLB_TeTimer1Interval

        If FrmSelretiaSetting.g_SkipFlg = True Then
            m_KidouMode = KidouMode.SkipMode
        Else
            m_KidouMode = KidouMode.NextMode
        End If

        'テーブル----------------------------------------------
        With dvgSetting
            'カラム数設定
            .ColumnCount = 7    '項目, 範囲, ジョグ値, ステップ値, 0点復帰値, 単位, Scaling
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            'カラムヘッダー設定
            .Columns(0).Name = rm.GetString("frmSelretia_FrmSelretia_ItemName").ToString
            .Columns(0).Width = CInt(.Width * 0.37)
            .Columns(0).ReadOnly = True
            .Columns(1).Name = rm.GetString("frmSelretia_FrmSelretia_Area").ToString
            .Columns(1).Width = CInt(.Width * 0.05)
            .Columns(1).Visible = False
            .Columns(p_ColumnIdx_Jog).Name = rm.GetString("frmSelretia_FrmSelretia_JogValue").ToString
            .Columns(p_ColumnIdx_Jog).Width = CInt(.Width * 0.14)
            .Columns(p_ColumnIdx_Jog).ReadOnly = False
            .Columns(p_ColumnIdx_Step).Name = rm.GetString("frmSelretia_FrmSelretia_StepValue").ToString
            .Columns(p_ColumnIdx_Step).Width = CInt(.Width * 0.14)
            .Columns(p_ColumnIdx_Step).ReadOnly = False
            .Columns(p_ColumnIdx_Zero).Name = rm.GetString("frmSelretia_FrmSelretia_ZeroValue").ToString
            .Columns(p_ColumnIdx_Zero).Width = CInt(.Width * 0.14)
            .Columns(p_ColumnIdx_Zero).ReadOnly = False
            .Columns(5).Name = rm.GetString("frmSelretia_FrmSelretia_Unit").ToString
            .Columns(5).Width = CInt(.Width * 0.16)
            .Columns(5).ReadOnly = True
            .Columns(6).Name = rm.GetString("FrmTrbl_FrmTrbl_Scaling").ToString
            .Columns(6).Width = CInt(.Width * 0.05)
            .Columns(6).Visible = False

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(p_ColumnIdx_Jog).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(p_ColumnIdx_Step).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(p_ColumnIdx_Zero).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
        End With

        ' Must run after the columns are set up, because DispSetting sets RowCount and replaces
        ' cells by column index.
        DispSetting()

        '保護パラメータテーブル----------------------------------------------
        With dvgProtectSetting
            'カラム数設定
            .ColumnCount = 7    '項目, 範囲, 値, 単位, scaling, bunrui, NO
            .RowCount = 0
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = False
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            'カラムヘッダー設定
            .Columns(0).Name = rm.GetString("frmSelretia_FrmSelretia_ProtectItemName").ToString
            .Columns(0).Width = CInt(.Width * 0.37)
            .Columns(0).ReadOnly = True
            .Columns(1).Name = rm.GetString("frmSelretia_FrmSelretia_Area").ToString
            .Columns(1).Width = CInt(.Width * 0.23)
            .Columns(1).ReadOnly = True
            .Columns(2).Name = rm.GetString("frmSelretia_FrmSelretia_Value").ToString
            .Columns(2).Width = CInt(.Width * 0.19)
            .Columns(2).ReadOnly = False
            .Columns(3).Name = rm.GetString("frmSelretia_FrmSelretia_Unit").ToString
            .Columns(3).Width = CInt(.Width * 0.16)
            .Columns(3).ReadOnly = True
            .Columns(4).Name = rm.GetString("FrmTrbl_FrmTrbl_Scaling").ToString
            .Columns(4).Width = CInt(.Width * 0.1)
            .Columns(4).Visible = False
            .Columns(5).Name = rm.GetString("frmSelretia_FrmSelretia_Bunrui").ToString
            .Columns(5).Width = CInt(.Width * 0.1)
            .Columns(5).Visible = False
            .Columns(6).Name = rm.GetString("frmSelretia_FrmSelretia_No").ToString
            .Columns(6).Width = CInt(.Width * 0.1)
            .Columns(6).Visible = False

            .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable


            'ユーザーによるリサイズ禁止

            .Columns(0).Resizable = DataGridViewTriState.False
            .Columns(1).Resizable = DataGridViewTriState.False
            .Columns(2).Resizable = DataGridViewTriState.False
            .Columns(3).Resizable = DataGridViewTriState.False

        End With

        '保護パラメータ表示
        DispProtectSetting()

        ' The first command sets the servo state on entry: servo on if FrmSelretiaSetting left the
        ' servo locked, otherwise servo off. Both branches start Timer1 so its ticks react to the
        ' reply.
        If FrmSelretiaSetting.g_IsSrvLock = True Then
            'SrvON 予約
            trd_InReserveCommand = trdReserveCommand.SrvOn
            'タイマーイネーブル
            Timer1.Enabled = True
        Else
            'SrvOff 予約
            trd_InReserveCommand = trdReserveCommand.SrvOff
            'タイマーイネーブル
            Timer1.Enabled = True
        End If
        ' Both the labels and the properties are set, because Disp_Slider and Timer1_Tick read the
        ' labels while Send_Command and m_MoveValue read the properties.
        lblMax.Text = CStr(FrmSelretiaSetting.g_TesMax)
        lblMin.Text = CStr(FrmSelretiaSetting.g_TesMin)
        g_TeuMax = FrmSelretiaSetting.g_TesMax
        g_TeuMin = FrmSelretiaSetting.g_TesMin
        '----- ずらし値を準備 -----
        PicSliderBitmap = New Bitmap(PicSlider.Width, PicSlider.Height)

        'ズレを作成して表示
        Disp_Slider(PicSliderBitmap)
        '表示
        PicSlider.Invalidate()
        ' SkipMode shows the range on the form background, NextMode on white.
        If m_KidouMode = KidouMode.SkipMode Then
            lblMax.BackColor = Me.BackColor
            lblMin.BackColor = Me.BackColor
        Else
            lblMax.BackColor = Color.White
            lblMin.BackColor = Color.White
        End If
        '----- 初期表示 -----
        Me.Focus()

        ' Disp_Button also sets m_StatusSenni, so from here on FormClosing asks for confirmation.
        If FrmSelretiaSetting.g_IsSrvLock = True Then
            Disp_Button(StatusSenni.Step3_SrvLock)
        Else
            Disp_Button(StatusSenni.Step3_SrvOff)
        End If
        ' Full-size texts are kept in Tag because ToSmall_size blanks them and ToUpper_size
        ' restores them from here.
        CmdOn.Tag = CmdOn.Text
        CmdOff.Tag = CmdOff.Text
        ChkJogRenzoku.Tag = ChkJogRenzoku.Text
        ChkStepRenzoku.Tag = ChkStepRenzoku.Text
        lblJogCcw.Tag = lblJogCcw.Text
        lblJogCw.Tag = lblJogCw.Text
        lblPause.Tag = lblPause.Text
        lblZero.Tag = lblZero.Text
        lblStepMax.Tag = lblStepMax.Text
        lblStepMin.Tag = lblStepMin.Text
        fResize = False
        GLB_trd_InFormNo = 2
        StopFlg = False
    End Sub

    ''' <summary>
    ''' Any state other than None asks for confirmation, and refusing cancels the close.
    ''' m_Disp_MsgBox is raised while the dialog is open so Send_Command does not open error dialogs
    ''' behind it. Once accepted and while still visible, servo off is reserved on
    ''' FrmSelretiaSetting before this form goes.
    ''' </summary>
    Private Sub FrmSelretia_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) _
                                                                    Handles Me.FormClosing

        '----- サーボオンしている時 -----
        If (m_StatusSenni <> StatusSenni.None) Then
            '確認メッセージ

            m_Disp_MsgBox = True

            Dim MessageTitle As String
            Dim Message As String

            MessageTitle = rm.GetString("FrmSelretia_FrmSelretia_Step3_Close_Kakunin").ToString()
            Message = "よろしいですか？"
            If uty.UTY_Sure(MessageTitle, Message) = False Then
                e.Cancel = True
                m_Disp_MsgBox = False
                Exit Sub
            End If
            m_Disp_MsgBox = False
            If (Me.Visible) Then
                FrmSelretiaSetting.g_SetReserveSrvOffBeforeClose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the error form is still visible when this form has closed, its ConnectError is run
    ''' through Invoke.
    ''' </summary>
    Private Sub FrmSelretia_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
                                                                        Handles Me.FormClosed

        If FrmSelretiaErr.InvokeRequired = False Then
            If FrmSelretiaErr.Visible = True Then
                FrmSelretiaErr.Invoke(New CommErrorDelegate(AddressOf FrmSelretiaErr.ConnectError))
            End If
        End If

    End Sub

    ''' <summary>
    ''' When thread end is in progress and the form is hidden while a servo state is active, servo
    ''' off is reserved on FrmSelretiaSetting, as FormClosing does.
    ''' </summary>
    Private Sub FrmSelretia_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
                                          Handles Me.VisibleChanged
        '隠れる時はExitThread処理をする。
        If GLB_DoThreadEnd = True Then
            If (Me.Visible = False) Then
                If m_StatusSenni <> StatusSenni.None Then
                    FrmSelretiaSetting.g_SetReserveSrvOffBeforeClose()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Executes the command in trd_InReserveCommand once and returns True when the reply has no
    ''' error or only the busy bit. It chains the next command by rewriting trd_InReserveCommand,
    ''' tells Timer1_Tick the follow-up through m_ReserveCommand, and in Finally publishes the error
    ''' byte and the new position. Fatal failures reset m_StatusSenni to None, reserve SrvOff and
    ''' set trd_err_selretia so the next tick closes the form.
    ''' </summary>
    Public Function Send_Command() As Boolean
        Dim r As Boolean = True

        Dim bufErrByt As Short = CShort(0)      'エラーバイト
        Dim bufCommand As trdReserveCommand             'コマンド
        Dim MoveValue As Integer
        Dim MoveValue_Min As Integer
        Dim MoveValue_Max As Integer
        Dim Vel As Integer
        Dim VelTime As Integer
        Dim AccVel As Integer
        Dim AccVelTime As Integer
        Dim MessageTitle As String
        Dim i As Integer
        bufCommand = trd_InReserveCommand

        ' The distance is read before the command can change below. For a command without a
        ' distance, such as SrvOn or ErrGet, it is 0.
        MoveValue = CInt(m_MoveValue(bufCommand))

        '----- 連続運転対応 -----
        Select Case bufCommand
            Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw
                i = CInt(p_RowIdx_Speed)
            Case trdReserveCommand.StepMax, trdReserveCommand.StepMin
                i = CInt(p_RowIdx_SpeedTime)
            Case trdReserveCommand.Zero
                i = CInt(p_ColumnIdx_Zero)
            Case Else
                i = 0                                    'コマンドがなにもない場合
        End Select

        '速度, 時間取得
        Vel = m_Speed(i)
        VelTime = m_SpeedTime(i)
        AccVel = trd_InJogSpeed
        AccVelTime = trd_InJogSpeedTime

        MessageTitle = ""
        ' Stays False until the end of the Try is reached, so an exception caught below also
        ' yields False while Finally still runs.
        Send_Command = False

        Try

            '----- パラメータ再設定(E5(1140)エラー用) -----
            If (CheckStepPatternErr(bufCommand, Vel) = True) Then
                bufCommand = trdReserveCommand.SrvOn
                trd_InReserveCommand = trdReserveCommand.SrvOn
            End If

            '----- 通信開始 -----
            Select Case bufCommand
                Case trdReserveCommand.SrvOff
                    r = (MSD_StepModeEnd(bufErrByt) <> 0)

                Case trdReserveCommand.SrvOn
                    r = (MSD_StepSrvOn(bufErrByt) <> 0)
                    ' When the drive's step values read back as all zero while this form still
                    ' holds a non-zero range or position, bit 64 is added, so the reply goes down
                    ' the error path at the mask check below.
                    If (GLB_StepMaxValue = 0 AndAlso GLB_StepMinValue = 0 AndAlso GLB_StepNowValue = 0) And _
                        (m_StepMaxValue <> 0 OrElse m_StepMinValue <> 0 OrElse g_TeuMotor <> 0) Then
                        bufErrByt = bufErrByt Or 64S
                    End If
                Case trdReserveCommand.ErrGet
                    r = (MSD_StepErrGet(bufErrByt) <> 0)
                Case trdReserveCommand.SrvStop
                    r = (MSD_StepSrvStop(bufErrByt) <> 0)
                Case trdReserveCommand.JogCcw
                    ' Protection parameters from the grid are written before every motion. If that
                    ' fails, the state is reset, a servo off is reserved, and trd_err_selretia makes
                    ' the next Timer1 tick close the screen.
                    If Update_Paras_Teu() = False Then
                        '初期に戻そう！
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                    r = (MSD_Ccw(bufErrByt, MoveValue, Vel, VelTime) <> 0)
                Case trdReserveCommand.JogCw
                    If Update_Paras_Teu() = False Then
                        '初期に戻そう！
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                    r = (MSD_Cw(bufErrByt, MoveValue, Vel, VelTime) <> 0)
                Case trdReserveCommand.StepMax
                    If Update_Paras_Teu() = False Then
                        '初期に戻そう！
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                    r = (MSD_Ccw(bufErrByt, MoveValue, Vel, VelTime) <> 0)
                Case trdReserveCommand.StepMin
                    If Update_Paras_Teu() = False Then
                        '初期に戻そう！
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                    r = (MSD_Cw(bufErrByt, MoveValue, Vel, VelTime) <> 0)

                Case trdReserveCommand.Zero
                    If Update_Paras_Teu() = False Then
                        '初期に戻そう！
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                    ' The sign picks the direction: a positive position runs Cw toward 0, a
                    ' negative one Ccw. At exactly 0 nothing is sent and the reply counts as
                    ' success, so the usual ErrGet and Wait follow-up still happens.
                    If g_TeuMotor > 0.0 Then
                        'ゼロ点が正のとき
                        r = (MSD_Cw(bufErrByt, MoveValue, Vel, VelTime) <> 0)
                    ElseIf g_TeuMotor < 0.0 Then
                        'ゼロ点が負のとき
                        r = (MSD_Ccw(bufErrByt, MoveValue, Vel, VelTime) <> 0)

                    Else
                        '0（エラーなし）で返す(ゼロ点スルー用)
                        r = True
                        bufErrByt = CShort(0)
                    End If
            End Select
            ' The drive's step range is copied on every call so that a later SrvOn can tell
            ' whether the drive has lost it.
            m_StepMaxValue = GLB_StepMaxValue
            m_StepMinValue = GLB_StepMinValue

            '----- コマンド失敗・通信失敗 -----
            If r = False Then
                ' A failing call, as opposed to an error reply, is reported with error byte 128.
                Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), CShort(128))
                '初期に戻そう！
                m_ReserveCommand = ReserveCommand.None
                m_StatusSenni = StatusSenni.None
                trd_InReserveCommand = trdReserveCommand.SrvOff
                trd_err_selretia = True
                GoTo out_send_command     '自分でストップするのでボタン戻し無し
            End If

            If bufErrByt = 0 Then
                If PVT_NoErr = False Then PVT_NoErr = True
                Select Case bufCommand
                    Case trdReserveCommand.SrvOff
                        m_ReserveCommand = ReserveCommand.SrvOff
                    Case trdReserveCommand.SrvOn
                        ' With continuous step checked and a step in progress, m_ReserveCommand is
                        ' left as it is, so the Wait handling in Timer1_Tick can carry on with the
                        ' reverse wait and the next step.
                        If ChkStepRenzoku.Checked = True Then
                            Select Case m_StatusSenni
                                Case StatusSenni.Step3_StepMax, StatusSenni.Step3_StepMin

                                Case Else
                                    m_ReserveCommand = ReserveCommand.SrvOn
                            End Select
                        Else
                            '一回発行したら消します！
                            m_ReserveCommand = ReserveCommand.SrvOn
                        End If


                    ' A stop is followed by plain SrvOn, so the servo stays locked after a motion
                    ' is cut short.
                    Case trdReserveCommand.SrvStop
                        trd_InReserveCommand = trdReserveCommand.SrvOn

                    Case trdReserveCommand.JogCcw,
                     trdReserveCommand.JogCw,
                     trdReserveCommand.StepMax,
                     trdReserveCommand.StepMin,
                     trdReserveCommand.Zero
                        ' Every successful motion is followed by one ErrGet, and ErrGet by SrvOn,
                        ' so the drive is queried for errors after each motion before SrvOn is
                        ' issued again.
                        trd_InReserveCommand = trdReserveCommand.ErrGet

                        m_ReserveCommand = ReserveCommand.Wait

                        ' Reloaded after each motion reply as well as at the press, so every step
                        ' of a continuous run waits the full count.
                        m_ReverseWaitCount = GLB_TeReverseWaitCount
                    Case trdReserveCommand.ErrGet

                        trd_InReserveCommand = trdReserveCommand.SrvOn

                End Select

                '----- エラーあり -----
            Else
                If bufErrByt > 0 Then
                    ' Bit 8 is busy, not an error. A busy reply to SrvOn still sets SrvOn, so
                    ' Timer1_Tick keeps refreshing the display.
                    If (bufErrByt And 8) <> 0 Then
                        'ビジーはリミットオン時に発生するだけでエラーは無し
                        If bufCommand = trdReserveCommand.SrvOn Then
                            m_ReserveCommand = ReserveCommand.SrvOn
                        End If
                    ElseIf ((bufErrByt And 1) Or (bufErrByt And 2) Or (bufErrByt And 32) Or (bufErrByt And 4) Or (bufErrByt And 64)) <> 0 Then
                        If m_Disp_MsgBox = True Then GoTo out_send_command
                        ' ErrBytCloseHantei returns False for every value, so these errors take
                        ' the Else branch: the drive's step range is cleared, SrvOff is reserved
                        ' and m_ReserveChkOff makes Timer1_Tick run CmdOff_Click instead of
                        ' closing the form.
                        If ErrBytCloseHantei(CByte(bufErrByt)) = True Then
                            If PVT_NoErr = True Then
                                PVT_NoErr = False
                                Disp_Err(MessageTitle, bufErrByt)
                            End If
                            '初期に戻そう！
                            m_ReserveCommand = ReserveCommand.None
                            m_StatusSenni = StatusSenni.None
                            trd_InReserveCommand = trdReserveCommand.SrvOff
                            trd_err_selretia = True
                            GoTo out_send_command     '自分でストップするのでボタン戻し無し
                        Else
                            GLB_StepMaxValue = 0
                            GLB_StepMinValue = 0
                            GLB_StepNowValue = 0
                            m_ReserveCommand = ReserveCommand.None
                            trd_InReserveCommand = trdReserveCommand.SrvOff

                            m_ReserveChkOff = True
                            If PVT_NoErr = True Then
                                PVT_NoErr = False
                                Disp_Err(MessageTitle, bufErrByt)
                            End If
                            GoTo out_send_command     '自分でストップするのでボタン戻し無し
                        End If
                    ElseIf (bufErrByt And 16) <> 0 Then
                        Disp_Err(rm.GetString("msd_cmd_msd_cmd_Selretia485Error", culture), CShort(128))
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    Else
                        Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), CShort(128))
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_selretia = True
                        GoTo out_send_command     '自分でストップするのでボタン戻し無し
                    End If
                End If
            End If

            '----- JOG 通信終了 -----
            If (r = False) Then GoTo out_send_command
            Send_Command = True
            '----- 処理終了 -----
            Exit Function

out_send_command:   '上で表示されているエラーダイアログがでるまで処理中にしておく
            Send_Command = False

        Catch ex As Exception

        Finally
            ' Runs on every exit, including the GoTo and exception paths, so chk_MouseDownSub and
            ' Timer1_Tick always see the error byte of the last call.
            trd_OutErrByt = bufErrByt
            ' Position and range are taken over only after SrvOn or a motion (Wait). After SrvOff
            ' or a failed command they keep their previous values.
            If m_ReserveCommand = ReserveCommand.SrvOn OrElse m_ReserveCommand = ReserveCommand.Wait Then

                ' Only in SkipMode does the range widen to what the drive reports: g_TeuMax 500
                ' and GLB_StepMaxValue 620 give 620. In NextMode the range from FrmSelretiaSetting
                ' stays fixed.
                If m_KidouMode = KidouMode.SkipMode Then
                    '最大値が超えていた時
                    If g_TeuMax < GLB_StepMaxValue Then
                        g_TeuMax = GLB_StepMaxValue
                    End If
                    '最小値が超えていた時
                    If g_TeuMin > GLB_StepMinValue Then
                        g_TeuMin = GLB_StepMinValue
                    End If
                End If
                g_TeuMotor = GLB_StepNowValue

            End If
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the speed of a motion command, converted into drive terms, exceeds
    ''' GLB_SelretiaDrvVelLimit.LimitVel, and then also sets m_Disp_ErrDialog. Other commands return
    ''' False.
    ''' </summary>
    Private Function CheckStepPatternErr(ByVal bufCommand As trdReserveCommand, ByVal bufVel As Integer) As Boolean
        Dim stackbufVel As Double
        CheckStepPatternErr = False
        stackbufVel = 0.0
        Select Case bufCommand
            Case trdReserveCommand.JogCcw, trdReserveCommand.JogCw, trdReserveCommand.StepMax, trdReserveCommand.StepMin, trdReserveCommand.Zero

                ' Each branch converts the speed into drive terms and adds 0.5 through (x*2+1)/2.
                ' Linear and voice-coil types scale by 1,000,000 over Resolution, the rest by
                ' Resolution/60, and CtrlMode 3 or above also divides by CalcExtGear. Example:
                ' speed 3000, Resolution 10000 and both gears 1 give 500000.5, compared with
                ' LimitVel.
                Select Case GLB_SelretiaDrvVelLimit.MotorType
                    Case FG2_MoterType.Set_Linear, FG2_MoterType.Set_VCoil
                        stackbufVel = ((bufVel * 1000000.0) / GLB_SelretiaDrvVelLimit.Resolution / GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2
                    Case FG2_MoterType.Set_DirDrv
                        stackbufVel = ((bufVel * GLB_SelretiaDrvVelLimit.Resolution / 60) / GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2
                    Case Else
                        If GLB_SelretiaDrvVelLimit.CtrlMode >= 3 Then
                            stackbufVel = ((bufVel * GLB_SelretiaDrvVelLimit.Resolution / 60) / GLB_SelretiaDrvVelLimit.CalcExtGear / GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2
                        Else
                            stackbufVel = ((bufVel * GLB_SelretiaDrvVelLimit.Resolution / 60) / GLB_SelretiaDrvVelLimit.CalcEGear * 2 + 1) / 2
                        End If
                End Select
                If stackbufVel > GLB_SelretiaDrvVelLimit.LimitVel Then
                    CheckStepPatternErr = True
                    m_Disp_ErrDialog = True
                End If
        End Select

    End Function
    ''' <summary>
    ''' Writes the grids back into GLB_TeuSetting and GLB_TeuProtectSetting in drive units by
    ''' dividing each display value by its Scaling, so 1.50 with Scaling 0.01 becomes 150.
    ''' Non-numeric cells of dvgSetting are copied unchanged as text. Protection values are
    ''' converted with CInt and must be numeric. Update_Paras_Teu calls this before every motion.
    ''' </summary>
    Private Sub GetDispUsrDATA()

        Dim i As Int32
        Dim Scaling As Double

        For i = 0 To GLB_TeuSetting.Length - 1

            Scaling = GLB_TeuSetting(i).Scaling

            If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))) Then
                GLB_TeuSetting(i).JogValue = CStr(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog))), Scaling))
            Else
                GLB_TeuSetting(i).JogValue = CStr(dvgSetting_Value(i, CInt(p_ColumnIdx_Jog)))
            End If

            If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))) Then
                GLB_TeuSetting(i).StepValue = CStr(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Step))), Scaling))
            Else
                GLB_TeuSetting(i).StepValue = CStr(dvgSetting_Value(i, CInt(p_ColumnIdx_Step)))
            End If

            If IsNumeric(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))) Then
                GLB_TeuSetting(i).ZeroValue = CStr(GetTruthValue(CDbl(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero))), Scaling))
            Else
                GLB_TeuSetting(i).ZeroValue = CStr(dvgSetting_Value(i, CInt(p_ColumnIdx_Zero)))
            End If

        Next i

        For i = 0 To GLB_TeuProtectSetting.Length - 1

            Scaling = GLB_TeuProtectSetting(i).Scaling
            GLB_TeuProtectSetting(i).Value = CInt(GetTruthValue(CDbl(dvgProtectSetting_Value(i, 2)), Scaling))

        Next i

    End Sub

    ''' <summary>
    ''' Only copies the bitmap prepared by Disp_Slider; nothing is drawn here.
    ''' </summary>
    Private Sub PicSlider_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicSlider.Paint
        If Not PicSliderBitmap Is Nothing Then
            Dim grp As Graphics = eventArgs.Graphics
            grp.DrawImage(PicSliderBitmap, 0, 0)
        End If
    End Sub

    ''' <summary>
    ''' Sets the enabled, checked and image state of the buttons and grids for one state and then
    ''' stores that state in m_StatusSenni. The grids can be edited in every state except a running
    ''' jog or step. In SrvOff CmdOn follows PVT_NoErr, so it stays off after an error; in SrvLock
    ''' the direction images show whether continuous mode is on.
    ''' </summary>
    Private Sub Disp_Button(ByVal p_StatusSennni As StatusSenni)
        '----- 電源切->投入 -----
        Select Case p_StatusSennni
            Case StatusSenni.Step3_SrvOff   'サーボオフ
                CmdOn.Enabled = PVT_NoErr
                CmdOff.Enabled = True
                ChkJogRenzoku.Enabled = False
                ChkStepRenzoku.Enabled = False
                ChkJogRenzoku.Checked = False
                ChkStepRenzoku.Checked = False
                chkJogCcw.Enabled = False
                chkJogCw.Enabled = False
                chkStepMax.Enabled = False
                chkStepMin.Enabled = False
                chkJogCcw.Checked = False
                chkJogCw.Checked = False
                chkStepMax.Checked = False
                chkStepMin.Checked = False
                chkJogCcw.ImageIndex = CInt(CheckImage.Up)
                chkJogCw.ImageIndex = CInt(CheckImage.Up)
                chkStepMax.ImageIndex = CInt(CheckImage.Up)
                chkStepMin.ImageIndex = CInt(CheckImage.Up)
                ChkStop.Enabled = False
                ChkZero.Enabled = False
                ChkStop.ImageIndex = CInt(CheckImage.Up)
                ChkZero.ImageIndex = CInt(CheckImage.Up)
                dvgSetting.Enabled = True
                dvgProtectSetting.Enabled = True

            Case StatusSenni.Step3_SrvLock  'サーボロック
                CmdOn.Enabled = True
                CmdOff.Enabled = True
                ChkJogRenzoku.Enabled = True
                ChkStepRenzoku.Enabled = True
                chkJogCcw.Enabled = True
                chkJogCw.Enabled = True
                chkStepMax.Enabled = True
                chkStepMin.Enabled = True
                chkJogCcw.Checked = False
                chkJogCw.Checked = False
                chkStepMax.Checked = False
                chkStepMin.Checked = False
                If ChkJogRenzoku.Checked = False Then
                    chkJogCcw.ImageIndex = CInt(CheckImage.Up)
                    chkJogCw.ImageIndex = CInt(CheckImage.Up)
                Else
                    chkJogCcw.ImageIndex = CInt(CheckImage.Renzoku)
                    chkJogCw.ImageIndex = CInt(CheckImage.Renzoku)
                End If
                If ChkStepRenzoku.Checked = False Then
                    chkStepMax.ImageIndex = CInt(CheckImage.Up)
                    chkStepMin.ImageIndex = CInt(CheckImage.Up)
                Else
                    chkStepMax.ImageIndex = CInt(CheckImage.Renzoku)
                    chkStepMin.ImageIndex = CInt(CheckImage.Renzoku)
                End If


                ChkStop.Enabled = True
                ChkZero.Enabled = True
                ChkStop.ImageIndex = CInt(CheckImage.Up)
                ChkZero.ImageIndex = CInt(CheckImage.Up)
                dvgSetting.Enabled = True
                dvgProtectSetting.Enabled = True

            Case StatusSenni.Step3_JogCcw,
                StatusSenni.Step3_JogCw,
                StatusSenni.Step3_StepMax,
                StatusSenni.Step3_StepMin
                CmdOn.Enabled = True
                CmdOff.Enabled = True
                ChkJogRenzoku.Enabled = False
                ChkStepRenzoku.Enabled = False

                Dim renzokuCheck As Boolean
                ' Steps always count as continuous here, so during any step all direction buttons
                ' are released and only Stop is enabled. A jog without continuous mode leaves only
                ' its own button enabled and pressed while it is held, and Stop stays disabled.
                If ((p_StatusSennni = StatusSenni.Step3_JogCcw Or p_StatusSennni = StatusSenni.Step3_JogCw)) Then
                    renzokuCheck = ChkJogRenzoku.Checked
                Else
                    renzokuCheck = True
                End If

                If renzokuCheck = False Then
                    chkJogCcw.Enabled = CBool(IIf(p_StatusSennni = StatusSenni.Step3_JogCcw, True, False))
                    chkJogCw.Enabled = CBool(IIf(p_StatusSennni = StatusSenni.Step3_JogCw, True, False))
                    chkStepMax.Enabled = CBool(IIf(p_StatusSennni = StatusSenni.Step3_StepMax, True, False))
                    chkStepMin.Enabled = CBool(IIf(p_StatusSennni = StatusSenni.Step3_StepMin, True, False))
                    chkJogCcw.Checked = CBool(IIf(p_StatusSennni = StatusSenni.Step3_JogCcw, True, False))
                    chkJogCw.Checked = CBool(IIf(p_StatusSennni = StatusSenni.Step3_JogCw, True, False))
                    chkStepMax.Checked = CBool(IIf(p_StatusSennni = StatusSenni.Step3_StepMax, True, False))
                    chkStepMin.Checked = CBool(IIf(p_StatusSennni = StatusSenni.Step3_StepMin, True, False))
                    ChkStop.Enabled = False
                    ChkZero.Enabled = False
                    ChkStop.ImageIndex = CInt(CheckImage.Up)
                    ChkZero.ImageIndex = CInt(CheckImage.Up)
                Else
                    chkJogCcw.Enabled = False
                    chkJogCw.Enabled = False
                    chkStepMax.Enabled = False
                    chkStepMin.Enabled = False
                    chkJogCcw.Checked = False
                    chkJogCw.Checked = False
                    chkStepMax.Checked = False
                    chkStepMin.Checked = False
                    ChkStop.Enabled = True
                    ChkZero.Enabled = False
                    ChkStop.ImageIndex = CInt(CheckImage.Up)
                    ChkZero.ImageIndex = CInt(CheckImage.Up)

                End If

                dvgSetting.Rows(0).Cells(0).Selected = True
                dvgSetting.ClearSelection()
                dvgSetting.Enabled = False
                dvgProtectSetting.Rows(0).Cells(0).Selected = True
                dvgProtectSetting.ClearSelection()
                dvgProtectSetting.Enabled = False

            ' Stop is drawn pressed and stays the only enabled motion button; pressing it again
            ' resumes the paused motion through chk_MouseDownSub.
            Case StatusSenni.Step3_Pause   '一時停止
                CmdOn.Enabled = True
                CmdOff.Enabled = True
                ChkJogRenzoku.Enabled = False
                ChkStepRenzoku.Enabled = False
                chkJogCcw.Enabled = False
                chkJogCw.Enabled = False
                chkStepMax.Enabled = False
                chkStepMin.Enabled = False
                chkJogCcw.Checked = False
                chkJogCw.Checked = False
                chkStepMax.Checked = False
                chkStepMin.Checked = False
                ChkStop.Enabled = True
                ChkZero.Enabled = False
                ChkStop.ImageIndex = CInt(CheckImage.Down)
                ChkZero.ImageIndex = CInt(CheckImage.Up)
                dvgSetting.Enabled = True
                dvgProtectSetting.Enabled = True
            ' During zero return only Stop is enabled, while both grids stay editable.
            Case StatusSenni.Step3_Zero   'ゼロ点
                CmdOn.Enabled = True
                CmdOff.Enabled = True
                ChkJogRenzoku.Enabled = False
                ChkStepRenzoku.Enabled = False
                chkJogCcw.Enabled = False
                chkJogCw.Enabled = False
                chkStepMax.Enabled = False
                chkStepMin.Enabled = False
                chkJogCcw.Checked = False
                chkJogCw.Checked = False
                chkStepMax.Checked = False
                chkStepMin.Checked = False
                ChkStop.Enabled = True
                ChkZero.Enabled = False

                ChkStop.ImageIndex = CInt(CheckImage.Up)
                ChkZero.ImageIndex = CInt(CheckImage.Up)
                dvgSetting.Enabled = True
                dvgProtectSetting.Enabled = True

        End Select

        m_StatusSenni = p_StatusSennni

    End Sub

    ''' <summary>
    ''' Fills dvgSetting from GLB_TeuSetting in display units, value times Scaling. A numeric value
    ''' gets a numeric up-down cell limited to the scaled range; a non-numeric value gets a
    ''' read-only text cell. dvgSetting_Value is resized before any cell is set, so the
    ''' CellValueChanged events raised while filling land in the new array.
    ''' </summary>
    Private Sub DispSetting()

        dvgSetting.ClearSelection()
        dvgSetting.Enabled = False
        dvgSetting.RowCount = GLB_TeuSettingCount
        ReDim dvgSetting_Value(dvgSetting.RowCount, dvgSetting.ColumnCount)

        Dim i As Int32
        Dim Scaling As Double

        With dvgSetting
            For i = 0 To GLB_TeuSettingCount - 1

                'セル設定
                Dim Cell_NotEdited As New DataGridViewTextBoxCell
                Dim Cell_StepValue As New DataGridViewTextBoxCell
                Dim Cell_ZeroValue As New DataGridViewTextBoxCell
                Dim Cell_Edited As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                Dim Cell_Edited_Step As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                Dim Cell_Edited_Zero As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell

                Dim strFormat As String = "#0"

                'セル書式設定
                Cell_Edited.DecimalPlaces = GetDecimalPlaces(GLB_TeuSetting(i).Scaling)
                Scaling = GLB_TeuSetting(i).Scaling

                ' Format example: Scaling 0.01 gives 2 decimal places, so "#0" plus "." padded to
                ' 5 characters becomes "#0.00", and an area of 0 to 5000 is shown as 0.00 to
                ' 50.00.
                If Cell_Edited.DecimalPlaces > 0 Then
                    'ピリオドを入れる
                    strFormat = strFormat & "."
                    'ピリオドより後のゼロ
                    strFormat = strFormat.PadRight(Cell_Edited.DecimalPlaces + 3, "0"c)
                End If

                'セル書式設定をすべてのセルに反映
                Cell_Edited.Style.Format = strFormat

                '矢印ボタンクリック１回で変わる量
                Cell_Edited.Increment = CDec(GLB_TeuSetting(i).Scaling)
                ' Limits and step are in display units: AreaFrom and AreaTo are multiplied by
                ' Scaling, and each arrow click moves by exactly one drive unit.
                Cell_Edited.Minimum = CDec(GetScalingValue(GLB_TeuSetting(i).AreaFrom, Scaling))
                Cell_Edited.Maximum = CDec(GetScalingValue(GLB_TeuSetting(i).AreaTo, Scaling))

                'ステップ
                Cell_Edited_Step.DecimalPlaces = Cell_Edited.DecimalPlaces
                With Cell_Edited_Step
                    .Style.Format = Cell_Edited.Style.Format
                    .Increment = Cell_Edited.Increment
                    .Minimum = Cell_Edited.Minimum
                    .Maximum = Cell_Edited.Maximum
                End With

                Cell_Edited_Zero.DecimalPlaces = Cell_Edited.DecimalPlaces
                With Cell_Edited_Zero
                    .Style.Format = Cell_Edited.Style.Format
                    .Increment = Cell_Edited.Increment
                    .Minimum = Cell_Edited.Minimum
                    .Maximum = Cell_Edited.Maximum
                End With
                .Rows(i).Cells(0).Value = GLB_TeuSetting(i).ItemName
                .Rows(i).Cells(1).Value = Format(GetScalingValue(GLB_TeuSetting(i).AreaFrom, Scaling), strFormat) + rm.GetString("frmSelretia_FrmSelretia_Nami").ToString + Format(GetScalingValue(GLB_TeuSetting(i).AreaTo, Scaling), strFormat)

                ' The three value columns are decided separately, so one row may hold a numeric
                ' jog cell next to a text step cell.
                If IsNumeric(GLB_TeuSetting(i).JogValue) = True Then

                    .Rows(i).Cells(p_ColumnIdx_Jog) = Cell_Edited
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Jog).ReadOnly = False
                    .Rows(i).Cells(p_ColumnIdx_Jog).Value = GetScalingValue(CDbl(GLB_TeuSetting(i).JogValue), Scaling)
                Else
                    .Rows(i).Cells(p_ColumnIdx_Jog) = Cell_NotEdited
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Jog).ReadOnly = True
                    .Rows(i).Cells(p_ColumnIdx_Jog).Value = GLB_TeuSetting(i).JogValue
                End If

                If IsNumeric(GLB_TeuSetting(i).StepValue) = True Then

                    .Rows(i).Cells(p_ColumnIdx_Step) = Cell_Edited_Step
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Step).ReadOnly = False
                    .Rows(i).Cells(p_ColumnIdx_Step).Value = GetScalingValue(CDbl(GLB_TeuSetting(i).StepValue), Scaling)
                Else
                    .Rows(i).Cells(p_ColumnIdx_Step) = Cell_StepValue
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Step).ReadOnly = True
                    .Rows(i).Cells(p_ColumnIdx_Step).Value = GLB_TeuSetting(i).StepValue
                End If

                If IsNumeric(GLB_TeuSetting(i).ZeroValue) = True Then

                    .Rows(i).Cells(p_ColumnIdx_Zero) = Cell_Edited_Zero
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(5) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Zero).ReadOnly = False
                    .Rows(i).Cells(p_ColumnIdx_Zero).Value = GetScalingValue(CDbl(GLB_TeuSetting(i).ZeroValue), Scaling)
                Else
                    .Rows(i).Cells(p_ColumnIdx_Zero) = Cell_ZeroValue
                    If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(5) ' Mono inserts the cell rather than replacing it
                    .Rows(i).Cells(p_ColumnIdx_Zero).ReadOnly = True
                    .Rows(i).Cells(p_ColumnIdx_Zero).Value = GLB_TeuSetting(i).ZeroValue
                End If

                .Rows(i).Cells(5).Value = GLB_TeuSetting(i).Unit
                .Rows(i).Cells(6).Value = GLB_TeuSetting(i).Scaling

            Next i

        End With

        dvgSetting.Enabled = True

    End Sub

    ''' <summary>
    ''' Counts the digits after the decimal separator in Scaling's text: 0.01 becomes "0.01" with
    ''' the separator at position 2 of 4, giving 2. A whole Scaling such as 1 gives 0. The count
    ''' relies on ToString writing the same separator as DecimalSeparator.
    ''' </summary>
    Private Function GetDecimalPlaces(ByVal Scaling As Double) As Int32

        If InStr(Scaling.ToString, DecimalSeparator) > 0 Then
            GetDecimalPlaces = Scaling.ToString.Length - InStr(Scaling.ToString, DecimalSeparator)
        Else
            GetDecimalPlaces = 0
        End If

    End Function

    ''' <summary>
    ''' Same scheme as DispSetting for the protection grid, but every value cell is numeric and
    ''' editable, and the hidden columns keep Scaling, Bunrui and No for Update_Paras_Teu.
    ''' </summary>
    Private Sub DispProtectSetting()

        dvgProtectSetting.ClearSelection()
        dvgProtectSetting.Enabled = False
        dvgProtectSetting.RowCount = GLB_TeuProtectSettingCount
        ReDim dvgProtectSetting_Value(dvgProtectSetting.RowCount, dvgProtectSetting.ColumnCount)

        Dim i As Int32
        Dim Scaling As Double

        With dvgProtectSetting
            For i = 0 To GLB_TeuProtectSettingCount - 1
                Dim Cell_Edited As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell

                Dim strFormat As String = "#0"

                'セル書式設定
                Cell_Edited.DecimalPlaces = GetDecimalPlaces(GLB_TeuProtectSetting(i).Scaling)
                Scaling = GLB_TeuProtectSetting(i).Scaling

                If Cell_Edited.DecimalPlaces > 0 Then
                    'ピリオドを入れる
                    strFormat = strFormat & "."
                    'ピリオドより後のゼロ
                    strFormat = strFormat.PadRight(Cell_Edited.DecimalPlaces + 3, "0"c)
                End If

                'セル書式設定をすべてのセルに反映
                Cell_Edited.Style.Format = strFormat

                '矢印ボタンクリック１回で変わる量
                Cell_Edited.Increment = CDec(GLB_TeuProtectSetting(i).Scaling)
                Cell_Edited.Minimum = CDec(GetScalingValue(GLB_TeuProtectSetting(i).AreaFrom, Scaling))
                Cell_Edited.Maximum = CDec(GetScalingValue(GLB_TeuProtectSetting(i).AreaTo, Scaling))

                .Rows(i).Cells(0).Value = GLB_TeuProtectSetting(i).ItemName '項目名
                .Rows(i).Cells(1).Value = Format(GetScalingValue(GLB_TeuProtectSetting(i).AreaFrom, Scaling), strFormat) + rm.GetString("frmSelretia_FrmSelretia_Nami").ToString + Format(GetScalingValue(GLB_TeuProtectSetting(i).AreaTo, Scaling), strFormat)
                .Rows(i).Cells(2) = Cell_Edited 'This value can be changed
                If .Rows(i).Cells.Count > .ColumnCount Then .Rows(i).Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                .Rows(i).Cells(2).ReadOnly = False
                .Rows(i).Cells(2).Value = GetScalingValue(GLB_TeuProtectSetting(i).Value, Scaling)
                .Rows(i).Cells(3).Value = GLB_TeuProtectSetting(i).Unit
                .Rows(i).Cells(4).Value = GLB_TeuProtectSetting(i).Scaling
                .Rows(i).Cells(5).Value = GLB_TeuProtectSetting(i).Bunrui
                .Rows(i).Cells(6).Value = GLB_TeuProtectSetting(i).No

            Next i

        End With

        dvgProtectSetting.Enabled = True

    End Sub

    ''' <summary>
    ''' Switching a continuous mode releases that pair of direction buttons and switches their image
    ''' between Up and Renzoku, so the image shows which kind of motion the next press starts.
    ''' </summary>
    Private Sub ChkRenzoku_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                        Handles ChkJogRenzoku.CheckedChanged, ChkStepRenzoku.CheckedChanged

        Select Case sender.Name
            Case "ChkJogRenzoku"
                chkJogCcw.Checked = False
                chkJogCw.Checked = False
                If sender.Checked = False Then
                    chkJogCcw.ImageIndex = CInt(CheckImage.Up)
                    chkJogCw.ImageIndex = CInt(CheckImage.Up)
                Else
                    chkJogCcw.ImageIndex = CInt(CheckImage.Renzoku)
                    chkJogCw.ImageIndex = CInt(CheckImage.Renzoku)
                End If

            Case "ChkStepRenzoku"
                chkStepMax.Checked = False
                chkStepMin.Checked = False
                If sender.Checked = False Then
                    chkStepMax.ImageIndex = CInt(CheckImage.Up)
                    chkStepMin.ImageIndex = CInt(CheckImage.Up)
                Else
                    chkStepMax.ImageIndex = CInt(CheckImage.Renzoku)
                    chkStepMin.ImageIndex = CInt(CheckImage.Renzoku)
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Decides whether an error byte closes the screen. It returns False for every value, which
    ''' sends Send_Command to its servo-off path.
    ''' </summary>
    Private Function ErrBytCloseHantei(ByVal ErrByt As Byte) As Boolean
        Dim er As Int32 = CInt(ErrByt)

        Return False
    End Function

    ''' <summary>
    ''' ChkZero and ChkStop share this handler but not chk_MouseUp. ChkStop's release goes through
    ''' ChkStop_MouseUp, and ChkZero's flag is cleared by CmdOn_Click or by Timer1_Tick when the
    ''' buttons return to SrvLock.
    ''' </summary>
    Private Sub chk_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles chkJogCcw.MouseDown, chkJogCw.MouseDown, _
                                            chkStepMax.MouseDown, chkStepMin.MouseDown, _
                                            ChkZero.MouseDown, ChkStop.MouseDown

        If e.Button = MouseButtons.Left Then
            chk_MouseDownSub(sender)
        End If

    End Sub

    Private Sub chk_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles chkJogCcw.KeyDown, chkJogCw.KeyDown, _
                                            chkStepMax.KeyDown, chkStepMin.KeyDown, _
                                            ChkZero.KeyDown, ChkStop.KeyDown

        'スペース時
        Dim vk_code As Short = CShort(e.KeyCode)
        ' Space acts like a left click only without Shift, Alt or Control. Repeated KeyDown while
        ' Space is held is absorbed by MouseDownFlg.
        If Not (e.Shift Or e.Alt Or e.Control) AndAlso vk_code = Keys.Space Then
            chk_MouseDownSub(sender)
        End If

    End Sub

    ''' <summary>
    ''' Starts, resumes or pauses a motion for a pressed button. MouseDownFlg makes each button act
    ''' once until its release or a reset clears the flag. A press is taken when it is Stop, or when
    ''' the drive is not busy (bit 8) and no motion or ErrGet is pending; AndAlso binds tighter than
    ''' OrElse, so Stop skips both checks.
    ''' </summary>
    Private Sub chk_MouseDownSub(ByVal sender As System.Object)

        Dim bufErrByt As Short
        Dim i As Int16
        Dim bufReturn As Int16

        Select Case sender.Name
            Case "chkJogCcw"
                If MouseDownFlg(0) = True Then Exit Sub

                MouseDownFlg(0) = True
            Case "chkJogCw"
                If MouseDownFlg(1) = True Then Exit Sub
                MouseDownFlg(1) = True
            Case "chkStepMax"
                If MouseDownFlg(2) = True Then Exit Sub

                MouseDownFlg(2) = True
            Case "chkStepMin"
                If MouseDownFlg(3) = True Then Exit Sub
                MouseDownFlg(3) = True
            Case "ChkZero"

                If MouseDownFlg(4) = True Then Exit Sub
                MouseDownFlg(4) = True

            Case "ChkStop"

                If MouseDownFlg(5) = True Then Exit Sub

                MouseDownFlg(5) = True
        End Select
        bufReturn = trd_OutErrByt                '取り込みタイミング考慮
        If (sender.Name = "ChkStop") OrElse ((bufReturn And 8) = 0) AndAlso _
            (Not (trd_InReserveCommand = trdReserveCommand.ErrGet Or _
                trd_InReserveCommand = trdReserveCommand.StepMax Or _
                trd_InReserveCommand = trdReserveCommand.StepMin Or _
                trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                trd_InReserveCommand = trdReserveCommand.JogCw Or _
                trd_InReserveCommand = trdReserveCommand.Zero)) _
                Then
            ' From SrvLock or Pause a press starts or resumes a motion. During a motion only Stop
            ' is handled, as a pause.
            If (m_StatusSenni = StatusSenni.Step3_SrvLock) Or _
                    (m_StatusSenni = StatusSenni.Step3_Pause) Then

                Dim bufSennni As String
                bufSennni = sender.Name
                ' While paused, the pressed button is replaced by the motion that was paused, so
                ' the rest of that move is run toward its m_kioku target.
                If m_StatusSenni = StatusSenni.Step3_Pause Then
                    Select Case m_StatusPause
                        Case StatusSenni.Step3_JogCcw
                            bufSennni = "chkJogCcw"
                        Case StatusSenni.Step3_JogCw
                            bufSennni = "chkJogCw"
                        Case StatusSenni.Step3_StepMax
                            '継続なのに動けないなら
                            bufSennni = "chkStepMax"
                            m_StatusSenni = StatusSenni.Step3_StepMax
                            ' In continuous step, a paused step that had already reached its
                            ' target (remaining 0) turns around: the pause is dropped and new
                            ' targets are recorded from here. Without continuous step, such a step
                            ' falls back to SrvLock below.
                            If ChkStepRenzoku.Checked And m_MoveValue(m_StatusSenni) = 0 Then
                                bufSennni = "chkStepMin"                        '反対方向
                                m_StatusPause = StatusSenni.None             '再稼働するようになる
                                m_CalcKioku()
                            End If
                        Case StatusSenni.Step3_StepMin
                            bufSennni = "chkStepMin"
                            m_StatusSenni = StatusSenni.Step3_StepMin
                            If ChkStepRenzoku.Checked And m_MoveValue(m_StatusSenni) = 0 Then
                                bufSennni = "chkStepMax"                        '反対方向
                                m_StatusPause = StatusSenni.None             '再稼働するようになる
                                m_CalcKioku()
                            End If
                        Case StatusSenni.Step3_Zero
                            bufSennni = "ChkZero"
                    End Select
                Else
                    ' A fresh start drops any old pause and records targets from the current
                    ' position.
                    m_StatusPause = StatusSenni.None             '再稼働するようになる
                    m_CalcKioku()
                End If
                Select Case bufSennni
                    Case "chkJogCcw"
                        ' Timer1 is off while state and command are set and is started again in
                        ' every branch.
                        Timer1.Enabled = False
                        m_StatusSenni = StatusSenni.Step3_JogCcw
                        ' A zero distance, such as a NextMode jog already at the range end, falls
                        ' back to SrvLock and sends nothing.
                        If m_MoveValue(m_StatusSenni) = 0 Then
                            m_StatusSenni = StatusSenni.Step3_SrvLock
                            Timer1.Enabled = True
                        Else
                            Disp_Button(StatusSenni.Step3_JogCcw)
                            m_ReserveCommand = ReserveCommand.None
                            Timer1.Enabled = True
                            trd_InReserveCommand = trdReserveCommand.JogCcw
                        End If
                    Case "chkJogCw"
                        Timer1.Enabled = False
                        m_StatusSenni = StatusSenni.Step3_JogCw
                        If m_MoveValue(m_StatusSenni) = 0 Then
                            m_StatusSenni = StatusSenni.Step3_SrvLock
                            Timer1.Enabled = True
                        Else
                            Disp_Button(StatusSenni.Step3_JogCw)
                            m_ReserveCommand = ReserveCommand.None
                            Timer1.Enabled = True
                            trd_InReserveCommand = trdReserveCommand.JogCw
                        End If
                    Case "chkStepMax"
                        Timer1.Enabled = False
                        m_StatusSenni = StatusSenni.Step3_StepMax
                        If m_MoveValue(m_StatusSenni) = 0 Then
                            m_StatusSenni = StatusSenni.Step3_SrvLock
                            Timer1.Enabled = True
                        Else
                            ' NextMode refuses a step that would pass g_TeuMax: position 950, step
                            ' 100 and max 1000 give 1050, so the over-max message is shown and
                            ' nothing is sent.
                            If (g_TeuMotor + m_MoveValue(m_StatusSenni) > g_TeuMax And m_KidouMode = KidouMode.NextMode) Then
                                m_StatusSenni = StatusSenni.Step3_SrvLock
                                Timer1.Enabled = True
                                MsgBox(rm.GetString("FrmSelretia_FrmSelretia_MaxOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_StepMax_Faild").ToString)
                                Exit Sub
                            Else
                                m_ReverseWaitCount = GLB_TeReverseWaitCount

                                Disp_Button(StatusSenni.Step3_StepMax)
                                m_ReserveCommand = ReserveCommand.None
                                Timer1.Enabled = True

                                trd_InReserveCommand = trdReserveCommand.StepMax
                            End If
                        End If
                    Case "chkStepMin"
                        Timer1.Enabled = False
                        m_StatusSenni = StatusSenni.Step3_StepMin
                        If m_MoveValue(m_StatusSenni) = 0 Then
                            m_StatusSenni = StatusSenni.Step3_SrvLock
                            Timer1.Enabled = True
                        Else
                            If (g_TeuMotor - m_MoveValue(m_StatusSenni) < g_TeuMin And m_KidouMode = KidouMode.NextMode) Then
                                m_StatusSenni = StatusSenni.Step3_SrvLock
                                Timer1.Enabled = True
                                MsgBox(rm.GetString("FrmSelretia_FrmSelretia_MinOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_StepMin_Faild").ToString)
                                Exit Sub
                            Else
                                m_ReverseWaitCount = GLB_TeReverseWaitCount
                                Disp_Button(StatusSenni.Step3_StepMin)
                                m_ReserveCommand = ReserveCommand.None
                                Timer1.Enabled = True
                                trd_InReserveCommand = trdReserveCommand.StepMin
                            End If
                        End If

                    Case "ChkZero"
                        Timer1.Enabled = False
                        Disp_Button(StatusSenni.Step3_Zero)
                        m_ReserveCommand = ReserveCommand.None
                        Timer1.Enabled = True
                        trd_InReserveCommand = trdReserveCommand.Zero

                End Select

            ElseIf m_StatusSenni = StatusSenni.Step3_JogCcw Or _
                    m_StatusSenni = StatusSenni.Step3_JogCw Or _
                    m_StatusSenni = StatusSenni.Step3_StepMax Or _
                    m_StatusSenni = StatusSenni.Step3_StepMin Or _
                    m_StatusSenni = StatusSenni.Step3_Zero Then

                ' Stop during a motion saves it in m_StatusPause and reserves SrvOn, which ends
                ' the motion without a warning.
                If sender.Name = "ChkStop" Then
                    'ボタンが押したら停止予約
                    m_StatusPause = m_StatusSenni
                    Disp_Button(StatusSenni.Step3_Pause)
                    ' Stop stays disabled until Timer1_Tick handles SrvOn in the Pause state, so
                    ' the pause has gone through before a second press can resume.
                    ChkStop.Enabled = False
                    m_ReserveCommand = ReserveCommand.None
                    trd_InReserveCommand = trdReserveCommand.SrvOn        '停止時にコマンド是正(警告なし)

                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Prepares and writes the protection parameters before every motion. Rows are split by Bunrui
    ''' into user and system lists, GetDispUsrDATA copies the grids into the globals, each value is
    ''' stored into GLB_user_data at (Bunrui, No), and then the user list and the system list are
    ''' sent. An empty list is not sent, and a failed user send skips the system send. Returns True
    ''' only when no send failed.
    ''' </summary>
    Private Function Update_Paras_Teu() As Boolean
        Dim r As Boolean

        r = False
        '通信に必要なパラメーターを作成
        ReDim Paras_Teu(UBound(GLB_TeuProtectSetting))
        ReDim Paras_Teu_sys(UBound(GLB_TeuProtectSetting))

        Dim i As Int16
        Dim ParamsList As New List(Of Para)
        Dim ParamsList_sys As New List(Of Para)
        For i = LBound(GLB_TeuProtectSetting) To UBound(GLB_TeuProtectSetting)
            Dim bufPara As Para
            bufPara = New Para
            If (GLB_TeuProtectSetting(i).Bunrui > &HF) Then
                bufPara.assortment = GLB_TeuProtectSetting(i).Bunrui
                bufPara.no = GLB_TeuProtectSetting(i).No
                ParamsList_sys.Add(bufPara)
            Else
                bufPara.assortment = GLB_TeuProtectSetting(i).Bunrui
                bufPara.no = GLB_TeuProtectSetting(i).No
                ParamsList.Add(bufPara)
            End If
        Next
        Paras_Teu = ParamsList.ToArray
        Paras_Teu_sys = ParamsList_sys.ToArray

        GetDispUsrDATA()

        'ユーザーパラメーターの更新
        For i = LBound(GLB_TeuProtectSetting) To UBound(GLB_TeuProtectSetting)
            GLB_user_data(GLB_TeuProtectSetting(i).Bunrui, GLB_TeuProtectSetting(i).No) = GLB_TeuProtectSetting(i).Value
        Next i
        '保護パラメータを書き込む
        If Paras_Teu.Length > 0 AndAlso MSDA_SendUserParaForSelretia(Paras_Teu) = False Then
            ' m_Disp_MsgBox is held around the dialog so Send_Command's error handling stays out
            ' of the way meanwhile.
            m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title").ToString)
            m_Disp_MsgBox = False
        ElseIf Paras_Teu_sys.Length > 0 AndAlso MSDA_SendSystemParaForSelretia(Paras_Teu_sys) = False Then
            m_Disp_MsgBox = True
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
            m_Disp_MsgBox = False
        Else
            r = True
        End If

        Return r
    End Function

    Private Sub chk_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) _
                                    Handles chkJogCcw.MouseUp, chkJogCw.MouseUp, _
                                            chkStepMax.MouseUp, chkStepMin.MouseUp

        If e.Button = MouseButtons.Left Then
            chk_MouseUpSub(sender)
        End If

    End Sub

    Private Sub chk_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
                                    Handles chkJogCcw.KeyUp, chkJogCw.KeyUp, _
                                            chkStepMax.KeyUp, chkStepMin.KeyUp

        'スペース時
        Dim vk_code As Short = CShort(e.KeyCode)

        ' Unlike KeyDown, the release is taken with modifiers held, so MouseDownFlg is still
        ' cleared when a modifier is pressed before Space is let go.
        If vk_code = Keys.Space Then
            chk_MouseUpSub(sender)
        End If

    End Sub

    ''' <summary>
    ''' Ends a held jog or step on release. It first pumps messages until Send_Command has taken the
    ''' motion command and replaced it, so the motion is sent before it is cancelled. A pending
    ''' motion or ErrGet is then replaced by SrvOn, and the button's MouseDownFlg is cleared.
    ''' </summary>
    Private Sub chk_MouseUpSub(ByVal sender As System.Object)
        'ボタンが離されたら
        'Invoke()による更新が入るので少し待つ感じにする
        While trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                trd_InReserveCommand = trdReserveCommand.JogCw Or _
                trd_InReserveCommand = trdReserveCommand.StepMax Or _
                trd_InReserveCommand = trdReserveCommand.StepMin

            Application.DoEvents()

        End While
        If (trd_InReserveCommand = trdReserveCommand.JogCcw Or _
            trd_InReserveCommand = trdReserveCommand.JogCw Or _
            trd_InReserveCommand = trdReserveCommand.StepMax Or _
            trd_InReserveCommand = trdReserveCommand.StepMin Or _
            trd_InReserveCommand = trdReserveCommand.ErrGet) Then
            m_ReserveCommand = ReserveCommand.None
            trd_InReserveCommand = trdReserveCommand.SrvOn

        End If

        Select Case sender.Name
            Case "chkJogCcw"
                MouseDownFlg(0) = False
            Case "chkJogCw"
                MouseDownFlg(1) = False
            Case "chkStepMax"
                MouseDownFlg(2) = False
            Case "chkStepMin"
                MouseDownFlg(3) = False
        End Select

    End Sub

    Private Sub ChkStop_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChkStop.MouseUp

        If e.Button = MouseButtons.Left Then
            chkStop_MouseUpSub(sender)
        End If

    End Sub

    Private Sub chkStop_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ChkStop.KeyUp

        'スペース時
        Dim vk_code As Short = CShort(e.KeyCode)

        If vk_code = Keys.Space Then
            chkStop_MouseUpSub(sender)
        End If

    End Sub

    ''' <summary>
    ''' Stop's release only waits for a pending motion to be taken and clears its flag. It reserves
    ''' nothing, because the pause was set on press.
    ''' </summary>
    Private Sub chkStop_MouseUpSub(ByVal sender As System.Object)

        'ボタンが離されたら
        'Invoke()による更新が入るので少し待つ感じにする
        While trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                trd_InReserveCommand = trdReserveCommand.JogCw Or _
                trd_InReserveCommand = trdReserveCommand.StepMax Or _
                trd_InReserveCommand = trdReserveCommand.StepMin

            Application.DoEvents()

        End While

        MouseDownFlg(5) = False

    End Sub


    ''' <summary>
    ''' Mirrors the checked state in the image, Down when checked and Up otherwise. This overwrites
    ''' the Renzoku image whenever a direction button's check changes.
    ''' </summary>
    Private Sub chk_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                    Handles chkJogCcw.CheckedChanged, chkJogCw.CheckedChanged, _
                                            chkStepMax.CheckedChanged, chkStepMin.CheckedChanged


        If sender.Name = "chkJogCcw" OrElse _
            sender.Name = "chkJogCw" OrElse _
            sender.Name = "chkStepMax" OrElse _
            sender.Name = "chkStepMin" Then

            If sender.Checked = False Then
                sender.ImageIndex = CheckImage.Up
            Else
                sender.ImageIndex = CheckImage.Down
            End If

        End If

    End Sub
    Private Sub FrmSelretia_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        DeactivateSub()
    End Sub
    ''' <summary>
    ''' A held jog is released when the form loses activation, through the same path as letting go
    ''' of the button, so the jog does not go on running. Steps are left alone.
    ''' </summary>
    Public Sub DeactivateSub()
        'JOG 処理終了
        If (chkJogCcw.Checked = True) Then
            chk_MouseUpSub(chkJogCcw)
        ElseIf (chkJogCw.Checked = True) Then
            chk_MouseUpSub(chkJogCw)
        End If
    End Sub
    'サーボON
    Private Sub CmdOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOn.Click

        Dim bufMoveValue As Double

        ' From SrvOff the electronic gear info is refreshed and SrvOn reserved. In SrvLock nothing
        ' happens, and the jump also leaves the MouseDownFlg flags untouched. During a motion or
        ' pause SrvStop is reserved, which Send_Command follows with SrvOn, and the buttons return
        ' to SrvLock at once. Timer1_Tick also calls this when the position leaves the shown
        ' range.
        If (m_StatusSenni = StatusSenni.Step3_SrvOff) Or _
            (m_StatusSenni = StatusSenni.Step3_SrvLock) Then
            If m_StatusSenni = StatusSenni.Step3_SrvLock Then
                GoTo out_cmdon_click
            End If
            '動かす時の実効ギアを最新にする
            Call Glb0.GLB_SelretiaGetElectricGearInfo()
            'SrvOn 予約
            trd_InReserveCommand = trdReserveCommand.SrvOn

            'ボタン状態制御
            Disp_Button(StatusSenni.Step3_SrvLock)
            ' A new servo on allows one more RestoreProtectParams on the next SkipMode servo off.
            m_ParamsRestored = False
        ElseIf (m_StatusSenni = StatusSenni.Step3_JogCcw) Or _
                (m_StatusSenni = StatusSenni.Step3_JogCw) Or _
                (m_StatusSenni = StatusSenni.Step3_StepMax) Or _
                (m_StatusSenni = StatusSenni.Step3_StepMin) Or _
                (m_StatusSenni = StatusSenni.Step3_Zero) Or _
                (m_StatusSenni = StatusSenni.Step3_Pause) Then

            'サーボ停止
            trd_InReserveCommand = trdReserveCommand.SrvStop
            'ボタン状態制御
            Disp_Button(StatusSenni.Step3_SrvLock)
        End If

        'ボタンMouseDownフラグの操作
        MouseDownFlg(0) = False
        MouseDownFlg(1) = False
        MouseDownFlg(2) = False
        MouseDownFlg(3) = False
        MouseDownFlg(4) = False
        MouseDownFlg(5) = False
out_cmdon_click:
    End Sub

    'サーボOFF
    Private Sub CmdOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOff.Click

        ' Servo off from any state. SrvOff is reserved first. If a motion or pause is active,
        ' Timer1 is stopped and the drive is told directly through MSD_Selretia_SrvOff, and a
        ' failure there closes this form and FrmSelretiaSetting. The timer state saved here is
        ' restored only in SkipMode, which stays on this screen.
        Dim bufstackTimer As Boolean
        bufstackTimer = Timer1.Enabled
        trd_InReserveCommand = trdReserveCommand.SrvOff
        '----- ボタン状態制御 -----

        If (m_StatusSenni <> StatusSenni.Step3_SrvOff AndAlso _
            m_StatusSenni <> StatusSenni.Step3_SrvLock) Then
            '停止させる信号
            Timer1.Enabled = False
            If (msd_cmd.MSD_Selretia_SrvOff(False, rm.GetString("FrmSelretia_FrmSelretia_Srvoff_Faild"), rm.GetString("Panaterm_Panaterm_MnuHyouji_Click_SelretiaExclusionError")) = False) Then
                '自分に戻す （↓用にわざと）
                m_StatusSenni = StatusSenni.Step3_SrvLock
                Me.Close()                                  '閉じたら処理終了
                FrmSelretiaSetting.Close()
                Exit Sub

            End If
        End If

        Disp_Button(StatusSenni.Step3_SrvOff)

        '初期化
        If (Me.Visible = True) Then

            ' SkipMode stays on this screen with range and position reset to 0; NextMode goes back
            ' to FrmSelretiaSetting after a message.
            If m_KidouMode = KidouMode.SkipMode Then

                g_TeuMax = 0                '最大移動値表示
                g_TeuMin = 0                '最小移動値表示
                g_TeuMotor = 0
                lblMax.Text = CStr(g_TeuMax)
                lblMin.Text = CStr(g_TeuMin)
                lblMotor.Text = CStr(g_TeuMotor)

                '----- ずらし値を準備 -----
                PicSliderBitmap = New Bitmap(PicSlider.Width, PicSlider.Height)

                'ズレを作成して表示
                Disp_Slider(PicSliderBitmap)
                '表示
                PicSlider.Invalidate()
                If m_ParamsRestored = False Then
                    m_ParamsRestored = True
                    FrmSelretiaSetting.RestoreProtectParams()
                End If
                Timer1.Enabled = bufstackTimer
            Else
                ' NextMode ends the trial run: after the message it closes this form and shows
                ' FrmSelretiaSetting with a zero range, as CmdPrev_Click does. The second Visible
                ' check skips this when the form was hidden while the message was open.
                m_Disp_MsgBox = True
                MsgBox(rm.GetString("FrmSelretia_FrmSelretia_Reset").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_Reset_Title").ToString)
                m_Disp_MsgBox = False
                If (Me.Visible = True) Then

                    m_ReserveCommand = ReserveCommand.None
                    'スレッドを停止する
                    Timer1.Enabled = False
                    m_StatusSenni = StatusSenni.None

                    Me.Close()                                  '閉じたら処理終了
                    FrmSelretiaSetting.g_TesMax = 0                '最大移動値表示
                    FrmSelretiaSetting.g_TesMin = 0                '最小移動値表示
                    FrmSelretiaSetting.g_TesMotor = 0
                    FrmSelretiaSetting.Show()

                    FrmSelretiaSetting.Activate()
                    FrmSelretiaSetting.g_SetReserveSrvOff()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws the travel range and the position marker into pic: two vertical posts, a bar between
    ''' them at y 23, and a red downward triangle whose tip sits on the bar. The left post is the
    ''' upper limit, so the marker moves left as the position rises. Positions outside the range are
    ''' clamped to its ends, and a non-numeric label or max equal to min centres the marker at 0.5.
    ''' </summary>
    Public Sub Disp_Slider(ByRef pic As Object)
        Dim stackbufMoveValue_Max As Double
        Dim stacksngDraw As Short

        stackbufMoveValue_Max = 0.5

        Dim bx As Short
        Dim Y1 As Short
        Dim xx As Short
        Dim yy As Short

        ' bx is a third of lblMax's width and xx mirrors it from the right edge: a label width of
        ' 90 and a picture 300 wide give bx 30 and xx 270.
        bx = CShort(lblMax.Width / 3)

        xx = CShort(pic.width - bx)
        Y1 = 5
        yy = 23

        '----- 下辺までの長さ -----
        Dim bby As Short = 30
        Dim bbx As Short = CShort(2)                  'ずらし方向(x方向のみ)

        If TypeName(pic) = "Bitmap" Then              'Bitmapの場合
            Dim grp As Graphics = Graphics.FromImage(pic)
            grp.Dispose()
        Else
            Dim grp As Graphics = pic.Graphics
        End If

        'ペンの準備
        Dim p_Box As New Pen(SystemColors.ControlText)	'黒くて細いペン
        p_Box.Width = 1.0F                                  '線の太さ(単位:ピクセル）

        '----- 左(上限)の表示 ------
        DrawBox2(pic, CDbl(bx), CDbl(Y1), CDbl(bx + bbx), CDbl(bby), SystemColors.ControlText)

        '----- 右(下限)の表示 ------
        DrawBox2(pic, CDbl(xx - bbx), CDbl(Y1), CDbl(xx), CDbl(bby), SystemColors.ControlText)

        '----- 範囲表示 -----
        DrawBox2(pic, CDbl(bx + bbx), CDbl(yy), CDbl(xx - bbx), CDbl(yy + bbx), SystemColors.ControlText)

        '----- ポジションSliderの表示 -----
        '%で表示
        If Not (IsNumeric(lblMax.Text) = False Or _
            IsNumeric(lblMotor.Text) = False Or _
            IsNumeric(lblMin.Text) = False) Then
            ' Either label order works: when max is below min, the fraction is measured from max
            ' instead.
            If Val(lblMax.Text) <> Val(lblMin.Text) Then
                If Val(lblMax.Text) > Val(lblMin.Text) Then
                    If Val(lblMotor.Text) < Val(lblMin.Text) Then
                        stackbufMoveValue_Max = 0
                    ElseIf Val(lblMotor.Text) > Val(lblMax.Text) Then
                        stackbufMoveValue_Max = 1
                    Else
                        stackbufMoveValue_Max = (Val(lblMotor.Text) - Val(lblMin.Text)) / (Val(lblMax.Text) - Val(lblMin.Text))
                    End If
                Else
                    If Val(lblMotor.Text) < Val(lblMax.Text) Then
                        stackbufMoveValue_Max = 0
                    ElseIf Val(lblMotor.Text) > Val(lblMin.Text) Then
                        stackbufMoveValue_Max = 1
                    Else
                        stackbufMoveValue_Max = (Val(lblMotor.Text) - Val(lblMax.Text)) / (Val(lblMin.Text) - Val(lblMax.Text))
                    End If
                End If
            End If

        End If
        ' Example: bx 30, xx 270, min 0, max 1000 and position 250 give fraction 0.25. Then (270 -
        ' 1.5 - 31.5) * 0.75 = 177.75, which CShort rounds to 178, and adding 31 puts the marker
        ' at x 209.
        stacksngDraw = CShort((xx - 1.5 - (bx + 1.5)) * (1 - stackbufMoveValue_Max))
        stacksngDraw = stacksngDraw + (bx + 1)

        '三角
        DrawSankaku(pic, CDbl(stacksngDraw) - 7, CDbl(yy - 10), CDbl(stacksngDraw) + 7, CDbl(yy), Color.Red)


        p_Box.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a vertical line at x from y to yy, plus two strokes from 4 units to each side meeting
    ''' at (x, yy), forming a head that points toward yy.
    ''' </summary>
    Private Sub DrawArrow(ByRef Dev As Object, ByRef x As Double, ByRef y As Double, ByRef yy As Double, ByRef Col As Integer)
        'x:横方向座標
        Dim grp As Graphics

        If TypeName(Dev) = "Bitmap" Then
            grp = Graphics.FromImage(Dev)
        Else
            grp = Dev.Graphics
        End If

        Dim p As New Pen(uty.UTY_IntToColor(Col))

        grp.DrawLine(p, grpX(x), grpY(y), grpX(x), grpY(yy))
        grp.DrawLine(p, grpX(x - 4), grpY(yy - 4), grpX(x), grpY(yy))
        grp.DrawLine(p, grpX(x + 4), grpY(yy - 4), grpX(x), grpY(yy))

    End Sub

    ''' <summary>
    ''' Fills a triangle whose top edge runs from x to xx at Y and whose apex lies midway at yy;
    ''' with yy below Y it points down. A Graphics made from a Bitmap is disposed here, while one
    ''' taken from paint arguments is not.
    ''' </summary>
    Private Sub DrawSankaku(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As System.Drawing.Color)
        'x, y, xx, yy:三角形の外接長方形座標
        Dim grp As Graphics

        Dim p() As PointF = {New PointF(grpX(x), grpY(Y)), New PointF(grpX(xx), grpY(Y)), New PointF(grpX(x) + grpX(xx - x) / 2, grpY(yy))}

        If TypeName(Dev) = "Bitmap" Then
            grp = Graphics.FromImage(Dev)
        Else
            grp = Dev.Graphics
        End If

        Using br As New System.Drawing.SolidBrush(Col)
            grp.FillPolygon(br, p, System.Drawing.Drawing2D.FillMode.Winding)
        End Using
        If TypeName(Dev) = "Bitmap" Then grp.Dispose()

    End Sub
    ''' <summary>
    ''' Fills the rectangle from (x, Y) to (xx, yy) by passing width xx - x and height yy - Y.
    ''' Disp_Slider's posts are 2 wide and 25 high, from y 5 to 30.
    ''' </summary>
    Private Sub DrawBox2(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As System.Drawing.Color)
        'x, y, xx, yy:長方形座標
        Dim grp As Graphics

        If TypeName(Dev) = "Bitmap" Then
            grp = Graphics.FromImage(Dev)
        Else
            grp = Dev.Graphics
        End If

        Using br As New System.Drawing.SolidBrush(Col)
            grp.FillRectangle(br, grpX(x), grpY(Y), grpX(xx - x), grpY(yy - Y))
        End Using
        If TypeName(Dev) = "Bitmap" Then grp.Dispose()

    End Sub
    ''' <summary>
    ''' Outlines the same rectangle as DrawBox2 with four lines in the colour from UTY_IntToColor.
    ''' </summary>
    Private Sub DrawBox(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        'x, y, xx, yy:長方形座標
        Dim grp As Graphics

        If TypeName(Dev) = "Bitmap" Then
            grp = Graphics.FromImage(Dev)
        Else
            grp = Dev.Graphics
        End If

        Dim p As New Pen(uty.UTY_IntToColor(Col))

        grp.DrawLine(p, grpX(x), grpY(Y), grpX(x), grpY(yy))
        grp.DrawLine(p, grpX(xx), grpY(Y), grpX(xx), grpY(yy))
        grp.DrawLine(p, grpX(x), grpY(Y), grpX(xx), grpY(Y))
        grp.DrawLine(p, grpX(x), grpY(yy), grpX(xx), grpY(yy))

    End Sub
    ''' <summary>
    ''' Draws a rounded outline: an arc over the left half of the box and two arcs over the right
    ''' half, joined by top and bottom lines from x + 25 to xx - 30.
    ''' </summary>
    Private Sub DrawTerminal(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef xx As Double, ByRef yy As Double, ByRef Col As Integer)
        '長方形の両サイドを半円形にする
        'x,y,xx,yy:座標
        Dim grp As Graphics

        If TypeName(Dev) = "Bitmap" Then
            grp = Graphics.FromImage(Dev)
        Else
            grp = Dev.Graphics
        End If

        Dim p As New Pen(uty.UTY_IntToColor(Col))

        grp.DrawArc(p, grpX(x), grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 90, 180)
        grp.DrawLine(p, grpX(x + 25), grpY(Y), grpX(xx - 30), grpY(Y))
        grp.DrawLine(p, grpX(x + 25), grpY(yy), grpX(xx - 30), grpY(yy))
        grp.DrawArc(p, grpX(x) + grpX(xx - x) / 2, grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 0, 90)
        grp.DrawArc(p, grpX(x) + grpX(xx - x) / 2, grpY(Y), grpX(xx - x) / 2, grpY(yy - Y), 270, 90)

    End Sub
    ''' <summary>
    ''' Every drawing helper passes its coordinates through grpX and grpY, so ScaleX and ScaleY
    ''' scale the whole slider.
    ''' </summary>
    Public Function grpX(ByVal x As Double) As Single
        Return ScaleX * CSng(x)
    End Function
    Public Function grpY(ByVal y As Double) As Single
        Return ScaleY * CSng(y)
    End Function

    '戻る
    Private Sub CmdPrev_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrev.Click
        'スレッドを停止する

        m_ReserveCommand = ReserveCommand.None
        ' Timer1 is stopped and the state set to None before Close, so no further tick runs and
        ' FormClosing closes without asking. FrmSelretiaSetting is then shown with a zero range.
        Timer1.Enabled = False
        m_StatusSenni = StatusSenni.None

        Me.Close()                                  '閉じたら処理終了
        FrmSelretiaSetting.g_TesMax = 0                '最大移動値表示
        FrmSelretiaSetting.g_TesMin = 0                '最小移動値表示
        FrmSelretiaSetting.g_TesMotor = 0
        FrmSelretiaSetting.Show()

        FrmSelretiaSetting.Activate()

        ' The servo off is reserved on FrmSelretiaSetting, which takes over after this form closes.
        FrmSelretiaSetting.g_SetReserveSrvOff()

    End Sub

    '閉じる
    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()                                  '閉じたら処理終了
    End Sub

    ''' <summary>
    ''' fOnline False stops Disp_Err from waiting, Timer1 stops, and the state goes to None so the
    ''' close asks nothing. Thread end is reserved on FrmSelretiaSetting before this form closes.
    ''' </summary>
    Public Sub ConnectError()
        fOnline = False
        m_ReserveCommand = ReserveCommand.None
        Timer1.Enabled = False
        m_StatusSenni = StatusSenni.None
        'スレッドを含めてトラブルのため
        FrmSelretiaSetting.g_SetReserveTrdEndBeforeClose()

        Me.Close()                                  '閉じたら処理終了

    End Sub

    ''' <summary>
    ''' Reacts to what Send_Command left behind. The timer is off while a tick runs, because
    ''' DoEvents and dialogs inside could let another tick start, and it restarts at the end only
    ''' while the form is visible. Close requests are handled first: the fatal error flag, a hidden
    ''' form, the main window closing, and ErrorClose. Then m_ReserveCommand decides the work.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        Dim bufReturn As Int16
        Dim bufMoveValue As Double
        Timer1.Enabled = False
        ' Closing hides the form, so the Visible check just below then requests thread end and
        ' leaves.
        If trd_err_selretia = True Then
            trd_err_selretia = False
            Call FrmSelretiaSetting.g_SetReserveTrdEndBeforeClose()         'Close()前提のため別に作る
            Me.Close()                                  '閉じたら処理終了
        End If
        '隠れている時は停止
        If Me.Visible = False Then
            ' Hidden: servo off before thread end and thread end itself are requested, and the
            ' tick returns without restarting the timer.
            GLB_trd_SrvOff_BeforeTrdEnd = True
            GLB_trd_EndReq = True
            Exit Sub
        End If
        System.Windows.Forms.Application.DoEvents()
        '二回呼ばれるときがある(三回目から呼ばれない)
        If (Panaterm.IsCloseGoing(Timer1) = True) Then
            FrmSelretiaSetting.g_SetReserveSrvOffBeforeClose()
            Exit Sub
        End If
        If ErrorClose = True Then
            FrmSelretiaSetting.g_SetReserveSrvOffBeforeClose()
            Exit Sub
        End If
        bufReturn = trd_OutErrByt               '取り込みタイミング考慮
        ' Servo off requested by Send_Command's error path runs here, on the timer.
        If (m_ReserveChkOff = True) Then
            m_ReserveChkOff = False
            CmdOff_Click(CmdOff, e)
        End If
        '変更時は書き換え注意
        Select Case m_ReserveCommand
            Case ReserveCommand.None

                If Me.Visible = True Then
                    Timer1.Enabled = True
                End If
                Exit Select
            Case ReserveCommand.Wait
                '現在の位置の更新
                lblMotor.Text = CStr(g_TeuMotor)
                ' The labels only widen here: max rises and min falls. CmdOff_Click resets them in
                ' SkipMode.
                If Val(lblMax.Text) < g_TeuMax Then
                    lblMax.Text = CStr(g_TeuMax)
                End If
                If Val(lblMin.Text) > g_TeuMin Then
                    lblMin.Text = CStr(g_TeuMin)
                End If

                '----- ずらし値を準備 -----
                If PicSliderBitmap IsNot Nothing Then PicSliderBitmap.Dispose()
                PicSliderBitmap = New Bitmap(PicSlider.Width, PicSlider.Height)

                'ズレを作成して表示
                Disp_Slider(PicSliderBitmap)
                '表示
                PicSlider.Invalidate()

                'ソフトウェアリミットオーバー
                If Val(lblMax.Text) < Val(lblMotor.Text) OrElse _
                                        Val(lblMin.Text) > Val(lblMotor.Text) Then

                    Call CmdOn_Click(CmdOn, New System.EventArgs())
                ElseIf (trd_OutErrByt And 8) = 0 Then

                    '----- 連続運転制御 -----
                    If ChkStepRenzoku.Checked = True Then
                        Select Case m_StatusSenni
                            Case StatusSenni.Step3_StepMax
                                '逆転待ち
                                If m_ReverseWaitCount > 0 Then
                                    m_ReverseWaitCount -= 1
                                    GoTo Wait_End
                                End If
                                ' While the step or its ErrGet is still pending, nothing more
                                ' happens this tick.
                                If trd_InReserveCommand = trdReserveCommand.StepMax Or _
                                    trd_InReserveCommand = trdReserveCommand.ErrGet Then
                                    System.Windows.Forms.Application.DoEvents()
                                    GoTo Wait_End
                                End If

                                ' The opposite button's flag is cleared, and chk_MouseDown starts
                                ' the reverse step as if that button had been pressed, dropping
                                ' any pause and recording new targets.
                                MouseDownFlg(3) = False

                                Dim e1 As MouseEventArgs = New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                                chk_MouseDown("chkStepMin")

                                GoTo Wait_End
                            Case StatusSenni.Step3_StepMin
                                '逆転待ち
                                If m_ReverseWaitCount > 0 Then
                                    m_ReverseWaitCount -= 1
                                    GoTo Wait_End
                                End If
                                If trd_InReserveCommand = trdReserveCommand.StepMin Or _
                                    trd_InReserveCommand = trdReserveCommand.ErrGet Then
                                    System.Windows.Forms.Application.DoEvents()
                                    GoTo Wait_End
                                End If

                                MouseDownFlg(2) = False

                                Dim e1 As MouseEventArgs = New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)
                                chk_MouseDown("chkStepMax")

                                GoTo Wait_End
                            Case Else

                                ' With continuous step checked but a jog or zero state, handling
                                ' passes to SrvOn.
                                m_ReserveCommand = ReserveCommand.SrvOn
                                GoTo Wait_End
                        End Select
                    End If

                    ' Without continuous step the motion is over, and SrvOn handling takes over on
                    ' the next tick.
                    m_ReserveCommand = ReserveCommand.SrvOn

                End If
Wait_End:

            Case ReserveCommand.SrvOn
                '運転中は待つ
                If trd_InReserveCommand = trdReserveCommand.JogCcw Or _
                    trd_InReserveCommand = trdReserveCommand.JogCw Or _
                    trd_InReserveCommand = trdReserveCommand.StepMax Or _
                    trd_InReserveCommand = trdReserveCommand.StepMin Then
                    ' While a motion command is still pending, nothing is refreshed this tick.
                    Exit Select
                End If
                '現在の位置の更新
                lblMotor.Text = CStr(g_TeuMotor)
                If Val(lblMax.Text) < g_TeuMax Then
                    lblMax.Text = CStr(g_TeuMax)
                End If
                If Val(lblMin.Text) > g_TeuMin Then
                    lblMin.Text = CStr(g_TeuMin)
                End If

                '----- ずらし値を準備 -----
                If PicSliderBitmap IsNot Nothing Then PicSliderBitmap.Dispose()
                PicSliderBitmap = New Bitmap(PicSlider.Width, PicSlider.Height)

                'ズレを作成して表示
                Disp_Slider(PicSliderBitmap)
                '表示
                PicSlider.Invalidate()

                'ソフトウェアリミットオーバー
                If Val(lblMax.Text) < Val(lblMotor.Text) OrElse _
                                        Val(lblMin.Text) > Val(lblMotor.Text) Then

                    Call CmdOn_Click(CmdOn, New System.EventArgs())
                    Exit Select
                End If
                ' Busy replies keep the current buttons.
                If (trd_OutErrByt And 8) <> 0 Then Exit Select

                ' Decides in bufChk whether the motion has ended and the buttons go back to
                ' SrvLock. A plain jog or any zero return ends now. A continuous jog in NextMode
                ' ends only at the matching range end and in SkipMode never ends here. With
                ' continuous step, step states keep running because the Wait branch drives them.
                If (m_StatusSenni = StatusSenni.Step3_JogCcw Or _
                    m_StatusSenni = StatusSenni.Step3_JogCw Or _
                    m_StatusSenni = StatusSenni.Step3_StepMax Or _
                    m_StatusSenni = StatusSenni.Step3_StepMin Or _
                    m_StatusSenni = StatusSenni.Step3_Zero) Then
                    Dim bufChk As Boolean
                    bufChk = False
                    If ChkStepRenzoku.Checked <> True Then
                        If ChkJogRenzoku.Checked = True Then
                            Select Case m_StatusSenni
                                Case StatusSenni.Step3_JogCcw
                                    If m_KidouMode = KidouMode.NextMode And Val(lblMax.Text) <= Val(lblMotor.Text) Then
                                        bufChk = True
                                    End If
                                Case StatusSenni.Step3_JogCw
                                    If m_KidouMode = KidouMode.NextMode And Val(lblMin.Text) >= Val(lblMotor.Text) Then
                                        bufChk = True
                                    End If
                                Case Else
                                    bufChk = True
                            End Select
                        Else
                            bufChk = True
                        End If
                    Else
                        Select Case m_StatusSenni
                            Case StatusSenni.Step3_StepMax
                                '逆転待ちにくる
                            Case StatusSenni.Step3_StepMin

                            Case Else
                                bufChk = True
                        End Select
                    End If
                    ' MouseDownFlg(5) for Stop is not cleared here; Stop's own release clears it.
                    If bufChk = True Then
                        Disp_Button(StatusSenni.Step3_SrvLock)
                        MouseDownFlg(0) = False
                        MouseDownFlg(1) = False
                        MouseDownFlg(2) = False
                        MouseDownFlg(3) = False
                        MouseDownFlg(4) = False
                    End If
                    Exit Select
                ElseIf m_StatusSenni = StatusSenni.Step3_Pause Then
                    ' After a pause the stop has gone through, so Stop is enabled again for
                    ' resuming.
                    ChkStop.Enabled = True

                    MouseDownFlg(5) = False
                    Exit Select
                ElseIf m_StatusSenni = StatusSenni.Step3_SrvLock Then
                    ' SrvLock with SrvOn reserved: the buttons are redrawn for SrvLock and the
                    ' press flags cleared. This also covers states set to SrvLock without
                    ' Disp_Button.
                    If trd_InReserveCommand = trdReserveCommand.SrvOn Then
                        Disp_Button(StatusSenni.Step3_SrvLock)
                        MouseDownFlg(0) = False
                        MouseDownFlg(1) = False
                        MouseDownFlg(2) = False
                        MouseDownFlg(3) = False
                        MouseDownFlg(4) = False
                        Exit Select
                    End If
                End If

            Case Else
                'SrvOff の時

        End Select

        If Me.Visible = True Then
            Timer1.Enabled = True
        End If

    End Sub

    '----------------------------------------------------------------------
    'ボタンが押された時の処理
    Private Sub chk_MouseDown(ByVal sender_Name As String)
        ' Overload used by Timer1_Tick to start the next continuous step by name. Unlike
        ' chk_MouseDownSub it ignores MouseDownFlg and the busy checks, does not touch Timer1 or
        ' m_ReserveCommand, and handles only the two step buttons. The NextMode range check and
        ' its message are the same.
        m_StatusPause = StatusSenni.None             '再稼働するようになる
        m_CalcKioku()

        Select Case sender_Name
            Case "chkStepMax"
                m_StatusSenni = StatusSenni.Step3_StepMax
                If m_MoveValue(m_StatusSenni) = 0 Then
                    m_StatusSenni = StatusSenni.Step3_SrvLock
                Else
                    If (g_TeuMotor + m_MoveValue(m_StatusSenni) > g_TeuMax And m_KidouMode = KidouMode.NextMode) Then
                        m_StatusSenni = StatusSenni.Step3_SrvLock
                        MsgBox(rm.GetString("FrmSelretia_FrmSelretia_MaxOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_StepMax_Faild").ToString)
                        Exit Sub
                    Else
                        m_ReverseWaitCount = GLB_TeReverseWaitCount

                        Disp_Button(StatusSenni.Step3_StepMax)

                        trd_InReserveCommand = trdReserveCommand.StepMax
                    End If
                End If
            Case "chkStepMin"
                m_StatusSenni = StatusSenni.Step3_StepMin
                If m_MoveValue(m_StatusSenni) = 0 Then
                    m_StatusSenni = StatusSenni.Step3_SrvLock
                Else
                    If (g_TeuMotor - m_MoveValue(m_StatusSenni) < g_TeuMin And m_KidouMode = KidouMode.NextMode) Then
                        m_StatusSenni = StatusSenni.Step3_SrvLock
                        MsgBox(rm.GetString("FrmSelretia_FrmSelretia_MinOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_StepMin_Faild").ToString)
                        Exit Sub
                    Else
                        m_ReverseWaitCount = GLB_TeReverseWaitCount

                        Disp_Button(StatusSenni.Step3_StepMin)
                        trd_InReserveCommand = trdReserveCommand.StepMin
                    End If
                End If

        End Select

    End Sub

    '----- 異常処理 -----
    Private Sub Disp_Err(ByVal Title As String, ByVal ErrByt As Short)

        ' Blocks in 100 ms sleeps with DoEvents until Timer2_Tick has shown the error form and
        ' cleared m_Disp_Err, or until the form is hidden, so the caller does not go on before the
        ' error is shown. When offline it returns at once.
        If fOnline Then
            m_Disp_Err = True
            m_Title = Title
            m_ErrByt = ErrByt

            Do
                define.Sleep(100)
                System.Windows.Forms.Application.DoEvents()
            Loop While (m_Disp_Err And Me.Visible)
        End If

    End Sub

    '----- 異常表示処理 -----
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        ' Polls the error hand-off flags from the timer. For Disp_Err it shows FrmSelretiaErr; for
        ' a speed-pattern error it returns the buttons to SrvLock and shows the message. The timer
        ' is off during the tick, so an open message box cannot lead to the same flag being
        ' handled twice. CmdOn.Enabled follows PVT_NoErr on every tick.
        Timer2.Enabled = False

        If m_Disp_Err Then

            '----- 通信異常 -----
            FrmSelretiaErr.DspErr(m_Title, m_ErrByt)
            FrmSelretiaErr.Show()
            m_Disp_Err = False

        End If

        If m_Disp_ErrDialog Then
            Disp_Button(StatusSenni.Step3_SrvLock)
            MsgBox(rm.GetString("FrmSelretia_FrmSelretia_StepPattern_ErrMsg", culture))

            m_Disp_ErrDialog = False
        End If

        CmdOn.Enabled = PVT_NoErr '画面初期はONのみ

        Timer2.Enabled = True


    End Sub

    ''' <summary>
    ''' Drive value to display value: 150 with Scaling 0.01 gives 1.5. GetTruthValue is the inverse.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        Return TruthValue * Scaling
    End Function

    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        Return ScalingValue / Scaling
    End Function

    ''' <summary>
    ''' Keeps dvgProtectSetting_Value in step with the grid. This is the only way the array receives
    ''' edits, and it also fires while DispProtectSetting fills the grid.
    ''' </summary>
    Private Sub dvgProtectSetting_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgProtectSetting.CellValueChanged
        dvgProtectSetting_Value(e.RowIndex, e.ColumnIndex) = sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    ''' <summary>
    ''' Keeps dvgSetting_Value in step with the grid, including the values set while DispSetting
    ''' fills it.
    ''' </summary>
    Private Sub dvgSetting_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgSetting.CellValueChanged
        dvgSetting_Value(e.RowIndex, e.ColumnIndex) = sender.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
    End Sub

    Private Sub FrmSelretia_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Ignored until Load sets LoadFlg. At full size the form drags FrmSelretiaSetting along; at
        ' the small size it only records MiniSizeLoc for ToSmall_size.
        If LoadFlg Then
            If fResize = False Then
                FrmSelretiaSetting.Location = Me.Location
            Else
                'ミニの時の位置記憶処理へ
                MiniSizeLoc = Me.Location
            End If
        End If
    End Sub


    ''' <summary>
    ''' Hides the form during the switch so the moves are not shown one by one. fResize is flipped
    ''' first, so FrmSelretia_LocationChanged already treats the new layout correctly when SetBounds
    ''' or Location moves the form.
    ''' </summary>
    Private Sub CmdResize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdResize.Click

        Me.Visible = False
        fResize = Not fResize
        If fResize Then
            ToSmall_size()
        Else
            ToUpper_size()
        End If
        Me.Visible = True
    End Sub


    ''' <summary>
    ''' Switches to the compact layout at MiniSizeLoc. Controls are shifted by the Form_Size_Min
    ''' numbers, all texts except the continuous toggles are blanked, the servo buttons share the
    ''' top row, and the direction buttons shrink to 41 by 38.
    ''' </summary>
    Private Sub ToSmall_size()
        Dim cmdSize As New Size(41, 38)
        '小さくする時の処理
        Me.tlpSTEP.Top += 148
        Me.dvgSetting.Location = New Point(dvgSetting.Location.X + 332, dvgSetting.Location.Y)
        Me.dvgProtectSetting.Location = New Point(dvgProtectSetting.Location.X + 332, dvgProtectSetting.Location.Y)
        Me.Label1.Left += 332
        Me.SetBounds(MiniSizeLoc.X, MiniSizeLoc.Y, CInt(Form_Size_Min.Width), CInt(Form_Size_Min.Height))
        CmdOn.Text = ""                          'サーボオン
        CmdOff.Text = ""                         'サーボオフ

        ChkJogRenzoku.Text = "JOG"          'JOG連続
        ChkStepRenzoku.Text = "STEP"          'STEP連続
        lblJogCcw.Text = ""
        lblJogCw.Text = ""
        lblPause.Text = ""
        lblZero.Text = ""
        lblStepMax.Text = ""
        lblStepMin.Text = ""
        CmdOn.SetBounds(0, 0, 158, 30)          'サーボオン
        CmdOn.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        CmdOff.SetBounds(158, 0, 158, 30)         'サーボオフ
        CmdOff.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        TableLayoutPanel1.SetBounds(0, 30, 315, 78)
        ' Row 1 of TableLayoutPanel1 is collapsed in the small layout, and ToUpper_size gives it
        ' 25 again.
        TableLayoutPanel1.RowStyles(1).Height = 0
        chkJogCcw.Size = cmdSize
        chkJogCw.Size = cmdSize
        ChkStop.Size = cmdSize
        ChkZero.Size = cmdSize
        chkStepMax.Size = cmdSize
        chkStepMin.Size = cmdSize

        CmdResize.Image = My.Resources.cmdResizeMax
    End Sub
    ''' <summary>
    ''' Reverses ToSmall_size with the same offsets and restores the texts from the Tag copies made
    ''' in Load, so it must only follow ToSmall_size.
    ''' </summary>
    Private Sub ToUpper_size()
        Dim cmdSize As New Size(52, 48)
        Me.tlpSTEP.Top -= 148
        Me.dvgSetting.Location = New Point(dvgSetting.Location.X - 332, dvgSetting.Location.Y)
        Me.dvgProtectSetting.Location = New Point(dvgProtectSetting.Location.X - 332, dvgProtectSetting.Location.Y)
        Me.Label1.Left -= 332
        Me.Size = New Size(CInt(Form_Size.Width), CInt(Form_Size.Height))
        ' Takes FrmSelretiaSetting's position; the LocationChanged this raises writes the same
        ' position back.
        Me.Location = FrmSelretiaSetting.Location
        CmdOn.Text = CStr(CmdOn.Tag)                          'サーボオン
        CmdOff.Text = CStr(CmdOff.Tag)                         'サーボオフ
        ChkJogRenzoku.Text = CStr(ChkJogRenzoku.Tag)          'JOG連続
        ChkStepRenzoku.Text = CStr(ChkStepRenzoku.Tag)          'STEP連続
        lblJogCcw.Text = CStr(lblJogCcw.Tag)
        lblJogCw.Text = CStr(lblJogCw.Tag)
        lblPause.Text = CStr(lblPause.Tag)
        lblZero.Text = CStr(lblZero.Tag)
        lblStepMax.Text = CStr(lblStepMax.Tag)
        lblStepMin.Text = CStr(lblStepMin.Tag)
        CmdOn.SetBounds(327, 225, 231, 50)          'サーボオン
        CmdOn.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        CmdOff.SetBounds(557, 225, 231, 50)         'サーボオフ
        CmdOff.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        TableLayoutPanel1.SetBounds(327, 275, 461, 119)
        TableLayoutPanel1.RowStyles(0).Height = 25
        TableLayoutPanel1.RowStyles(1).Height = 25
        TableLayoutPanel1.RowStyles(2).Height = 50
        chkJogCcw.Size = cmdSize
        chkJogCw.Size = cmdSize
        ChkStop.Size = cmdSize
        ChkZero.Size = cmdSize
        chkStepMax.Size = cmdSize
        chkStepMin.Size = cmdSize
        CmdResize.Image = My.Resources.cmdResizeMin
    End Sub
End Class
End Namespace
