' Runs a motor search screen: the user switches the servo on or off and starts a search, and a
' background worker thread sends the matching device command every timer interval. The UI thread
' and the worker share state only through fields. The UI writes trd_InReserveCommand and the end
' flags. The worker reports back through m_ReserveCommand, m_StatusSenni, trd_OutErrByt,
' g_TeuMotor and trd_err_spsr. Timer1 reads those reports to redraw a dial rotated by
' GLB_StepNowValue and to close the form on failure, while Timer2 shows errors queued by Disp_Err.
' Load snapshots the protected parameters before starting the thread, and the worker writes them
' back to GLB_user_data and sends them to the device when it ends.
Imports System.Threading
Imports DataGridViewNumericUpDownElements
Imports Gantry.HomeGet
Imports Minas6ToolComm

Namespace Project1
Public Class FrmSpsr

    ''' <summary>
    ''' The worker loop keeps running only while this is True; Load sets it before starting the
    ''' thread.
    ''' </summary>
    Private LoadFlg As Boolean = False
    Private StopFlg As Boolean
    ''' <summary>
    ''' Gates Disp_Err: while False, errors are dropped instead of waited on; ConnectError clears
    ''' it.
    ''' </summary>
    Private fOnline As Boolean
    ''' <summary>
    ''' Handshake with Timer2: Disp_Err fills m_Title and m_ErrByt and sets this flag, and Timer2
    ''' shows the dialog and clears the flag, which releases the waiting worker.
    ''' </summary>
    Private m_Disp_Err As Boolean
    Private m_Title As String
    Private m_ErrByt As Short
    ''' <summary>
    ''' True while a modal message box is up; Send_Command returns early on warning replies during
    ''' that time, so the same command is retried on the next pass.
    ''' </summary>
    Private m_Disp_MsgBox As Boolean
    ''' <summary>
    ''' Latch so a warning dialog appears once per run of warnings; it is reset by the next clean
    ''' reply and also drives CmdSrvOn.Enabled.
    ''' </summary>
    Private PVT_NoErr As Boolean = True

    '=============================================================
    'Thread定義
    '=============================================================
    Private trd As Threading.Thread
    ''' <summary>
    ''' Sleep time between worker commands, copied from Timer1.Interval so the worker and the UI
    ''' poll at the same rate.
    ''' </summary>
    Private trd_Interval As Integer
    ''' <summary>
    ''' Set by the UI to make the worker run its shutdown block and leave the loop.
    ''' </summary>
    Private trd_EndReq As Boolean = False
    ''' <summary>
    ''' Asks the worker to switch the servo off before it ends; the worker clears it afterwards, and
    ''' SetReserveSrvOffBeforeTrdEnd waits for that.
    ''' </summary>
    Private trd_SrvOff_BeforeTrdEnd As Boolean = False
    ''' <summary>
    ''' True from just before the thread starts until the loop has finished, so waiters stop
    ''' blocking once the worker is gone.
    ''' </summary>
    Private trd_Running As Boolean = False
    ''' <summary>
    ''' Set by the worker whenever a command fails; the next Timer1 tick sees it and closes the
    ''' form.
    ''' </summary>
    Private trd_err_spsr As Boolean = False
    ''' <summary>
    ''' Selects which device call the next Send_Command pass makes; its numeric values differ from
    ''' ReserveCommand's, so the two enums are not interchangeable.
    ''' </summary>
    Private Enum trdReserveCommand
        None = -1
        SrvStop = 0
        SrvOff = 1
        SrvOn = 2
        Search = 3
        ErrGet = 4
    End Enum
    'スレッドに渡す引数
    Private trd_InReserveCommand As trdReserveCommand
    Private trd_InMotorValue As Integer
    Private trd_InMotorMin As Integer
    Private trd_InMotorMax As Integer
    Private trd_InJogSpeed As Integer
    Private trd_InJogSpeedTime As Integer
    'スレッドから返される引数
    Private trd_OutMotorValue As Integer
    Private trd_OutMotorMin As Integer
    Private trd_OutMotorMax As Integer
    ''' <summary>
    ''' Error byte from the most recent reply, written in Send_Command's Finally block and read by
    ''' Timer1.
    ''' </summary>
    Private trd_OutErrByt As Short

    Private m_UsrFileName As String = "users"
    Private Const m_UsrFileIndex As String = "Selretia"
    ''' <summary>
    ''' Parallel arrays: Paras_Spsr(i) identifies the parameter whose Load-time value is
    ''' Paras_Spsr_Data(i). The _sys pair holds entries with Bunrui above 15 the same way.
    ''' </summary>
    Private Paras_Spsr() As Para
    Private Paras_Spsr_Data() As Double
    Private Paras_Spsr_sys() As Para
    Private Paras_Spsr_Dara_sys() As Double
    ''' <summary>
    ''' Screen state that selects the buttons and dial; Disp_Button records it and the worker resets
    ''' it to None on failure.
    ''' </summary>
    Private Enum StatusSenni
        None = 0
        SrvOff = 1
        SrvOn = 2
        Search = 3
    End Enum
    Private m_StatusSenni As StatusSenni
    ''' <summary>
    ''' Used as pixel sizes for the form in New, not as an enumeration.
    ''' </summary>
    Private Enum Form_Size
        Width = 452
        Height = 313
    End Enum
    Const ParseNumDef As Double = 10000.0
    ''' <summary>
    ''' Encoder pulses per revolution taken in Load; GetDegree treats this count as one full turn of
    ''' the dial.
    ''' </summary>
    Private ParseNum As Double
    Private Enum CheckImage
        Up = 0
        Down = 1
    End Enum
    ''' <summary>
    ''' State reported by the worker to Timer1. SrvOff and SrvOn redraw the matching dial, and Wait
    ''' means a search was sent and the UI waits for bit &amp;H8 of the error byte to clear.
    ''' </summary>
    Private Enum ReserveCommand
        None = -1
        SrvOff = 0
        SrvOn = 1
        Wait = 9
    End Enum
    Private m_ReserveCommand As ReserveCommand
    ''' <summary>
    ''' Set by the worker after a warning reply; Timer1 then turns the servo off through
    ''' CmdSrvOn_Click on the UI thread.
    ''' </summary>
    Private m_ReserveChkOff As Boolean = False
    Private m_RetryCount As Integer
    ''' <summary>
    ''' Fixed search arguments passed to MSD_SpSearch: move value 0, speed 60 and speed time 0.
    ''' </summary>
    Private ReadOnly Property m_MoveValue() As Integer
        Get
            Return 0
        End Get
    End Property
    Private ReadOnly Property m_Speed() As Integer
        Get
            Return 60
        End Get
    End Property
    Private ReadOnly Property m_SpeedTime() As Integer
        Get
            Return 0
        End Get
    End Property
    '20241114
    Private ReadOnly Property m_ParseNum() As Integer
        Get
            Return ParseNum
        End Get
    End Property

    ''' <summary>
    ''' Selretia900の位置
    ''' </summary>
    Private lblMotor_Text As String
    ''' <summary>
    ''' Motor position kept as text. The getter returns 0 while the text is not numeric, for example
    ''' before the first set. The worker sets it and Timer1 shows it.
    ''' </summary>
    Public Property g_TeuMotor() As Integer
        Get
            If IsNumeric(lblMotor_Text) Then
                Return CInt(lblMotor_Text)
            Else
                Return 0
            End If

        End Get
        Set(ByVal value As Integer)
            lblMotor_Text = value
        End Set
    End Property

    ''' <summary>
    ''' Attaches the form as an MDI child, shows the parent, and fixes the size at 452 by 313.
    ''' </summary>
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' 初期化を InitializeComponent() 呼び出しの後で追加します。

        ' MDI Window Display Setting
        Me.MdiParent = Panaterm
        Panaterm.Show()
        Me.Width = Form_Size.Width
        Me.Height = Form_Size.Height

    End Sub

    ''' <summary>
    ''' Only when FrmSelretiaErr is on the calling thread and visible is its ConnectError run
    ''' through Invoke; otherwise nothing happens.
    ''' </summary>
    Private Sub FrmSpsr_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If FrmSelretiaErr.InvokeRequired Then
        Else
            If FrmSelretiaErr.Visible Then
                FrmSelretiaErr.Invoke(New CommErrorDelegate(AddressOf FrmSelretiaErr.ConnectError))
            End If
        End If

    End Sub

    ''' <summary>
    ''' While the servo is on or a search runs, closing needs confirmation, and a refusal cancels
    ''' the close. A form that is already hidden returns before trd_EndReq is set, leaving shutdown
    ''' to the VisibleChanged and Timer1 paths.
    ''' </summary>
    Private Sub FrmSpsr_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
            m_Disp_MsgBox = True
            ' Raising m_Disp_MsgBox during the question keeps the worker from handling warnings
            ' while the dialog is up.
            If Not UTY_Sure(rm.GetString("FrmSpsr_FrmSpsr_Close_Kakunin").ToString, "よろしいですか？") Then
                e.Cancel = True
                m_Disp_MsgBox = False
                Exit Sub
            End If
            m_Disp_MsgBox = False
            '   フォームを非表示にしてからフォームを閉じる時には 
            ' スレッド終了時にサーボオフを行う必要がない(Cnt_gui_move_stop を実行しない)。
            If Not Me.Visible Then
                Exit Sub
            End If
            ' Blocks until the worker has switched the servo off, then leaves the state at None.
            SetReserveSrvOffBeforeTrdEnd()
        End If
        trd_EndReq = True
    End Sub

    ''' <summary>
    ''' Hiding the form while GLB_DoThreadEnd is set ends the worker the same way a close does.
    ''' </summary>
    Private Sub FrmSpsr_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If (Me.Visible = False) AndAlso GLB_DoThreadEnd Then
            If (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
                SetReserveSrvOffBeforeTrdEnd()
            End If
            trd_EndReq = True
        End If
    End Sub

    ''' <summary>
    ''' Order matters here: parameters are snapshot, ParseNum is read, the panels are shaped and the
    ''' initial states are set before the worker thread starts with a servo-off command.
    ''' </summary>
    Private Sub FrmSpsr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Welvarex Menu Disable
        Panaterm.ToolStrip1.Enabled = False

        '位置,アイコン設定
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        Icon = DirectCast(rm.GetObject("IcoWELVAREX"), Icon)

        LoadFlg = True
        StopFlg = True
        Timer2.Enabled = True
        m_Disp_Err = False
        m_Disp_MsgBox = False

        fOnline = True

        '------------------------------------
        ' start 20130627
        ' PDFファイル
        '------------------------------------
        Dim strPdfName As String
        Dim strPdfFullName As String

        ' The help file name gets a language prefix from resources, and help is enabled only when
        ' that file exists.
        strPdfName = "help\" + rm.GetString("defFileLanguage").ToString & "ZphaseSearch.pdf"
        strPdfFullName = UTY_AppFullPath(strPdfName)
        'ファイルの有無確認
        If System.IO.File.Exists(strPdfFullName) = True Then
            ' pdfあり
            HelpProvider1.HelpNamespace = strPdfFullName
            HelpProvider1.SetShowHelp(Me, True)
        Else
            ' pdfなし
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If
        ' end 20130627

        '-------------------------------------------
        'パラメータ取得初期化
        '-------------------------------------------
        If GLB_SpsrProtectSettingCount <= 0 Then
        Else
            ' These ReDim sizes are replaced by the ToArray results below, so the final lengths
            ' come from the split, not from UBound.
            ReDim Paras_Spsr(UBound(GLB_SpsrProtectSetting))
            ReDim Paras_Spsr_Data(UBound(GLB_SpsrProtectSetting))
            ReDim Paras_Spsr_sys(UBound(GLB_SpsrProtectSetting))
            ReDim Paras_Spsr_Dara_sys(UBound(GLB_SpsrProtectSetting))

            Dim _Paras_Spsr As New List(Of Para)
            Dim _Paras_Spsr_Data As New List(Of Double)
            Dim _Paras_Spsr_sys As New List(Of Para)
            Dim _Paras_Spsr_Dara_sys As New List(Of Double)
            Dim min As Short = CShort(LBound(GLB_SpsrProtectSetting))
            Dim max As Short = CShort(UBound(GLB_SpsrProtectSetting))
            'パラメータグループへの登録
            For i As Short = min To max
                Dim iPara As New Para

                ' Entries are split by Bunrui. For example, settings with Bunrui 0, 3 and 16 put
                ' two entries in the user arrays and one in the _sys arrays, each with its current
                ' GLB_user_data value.
                If GLB_SpsrProtectSetting(i).Bunrui > 15 Then
                    iPara.assortment = CInt(GLB_SpsrProtectSetting(i).Bunrui)
                    iPara.no = CInt(GLB_SpsrProtectSetting(i).No)
                    _Paras_Spsr_sys.Add(iPara)
                    _Paras_Spsr_Dara_sys.Add(GLB_user_data(GLB_SpsrProtectSetting(i).Bunrui, GLB_SpsrProtectSetting(i).No))

                Else
                    iPara.assortment = CInt(GLB_SpsrProtectSetting(i).Bunrui)
                    iPara.no = CInt(GLB_SpsrProtectSetting(i).No)

                    _Paras_Spsr.Add(iPara)
                    _Paras_Spsr_Data.Add(GLB_user_data(GLB_SpsrProtectSetting(i).Bunrui, GLB_SpsrProtectSetting(i).No))
                End If
            Next

            Paras_Spsr = _Paras_Spsr.ToArray
            Paras_Spsr_Data = _Paras_Spsr_Data.ToArray
            Paras_Spsr_sys = _Paras_Spsr_sys.ToArray
            Paras_Spsr_Dara_sys = _Paras_Spsr_Dara_sys.ToArray
        End If
        Dim EncData As TypeDefEncoder
        ' The encoder chosen by GLB_AbsoUse supplies Ppr, which scales positions to dial degrees.
        EncData = UTY_SearchEncoder(GLB_AbsoUse)
        ParseNum = EncData.Ppr

        '丸いPanel"PanelFront"
        Dim objFrontPath As New Drawing2D.GraphicsPath
        '描画用のGraphicsPathオブジェクトに楕円を描く
        objFrontPath.AddEllipse(New Rectangle(0, 0, PanelFront.Width, PanelFront.Height))
        'フォームの領域をGraphicsPathオブジェクトの領域と同じにする
        PanelFront.Region = New Region(objFrontPath)

        PictureFront.BackgroundImage = ImageDial.Images.Item(CheckImage.Down)
        '丸いPanel"PanelBack"
        Dim objBackPath As New Drawing2D.GraphicsPath
        '描画用のGraphicsPathオブジェクトに楕円を描く
        objBackPath.AddEllipse(New Rectangle(0, 0, PanelBack.Width, PanelBack.Height))
        'フォームの領域をGraphicsPathオブジェクトの領域と同じにする
        PanelBack.Region = New Region(objBackPath)

        PictureBack.BackgroundImage = ImageDial.Images.Item(CheckImage.Up)

        m_StatusSenni = StatusSenni.None
        m_ReserveCommand = ReserveCommand.None

        ' Serve Off実行
        m_ReserveCommand = ReserveCommand.SrvOff

        Timer1.Interval = GLB_TeTimer1Interval
        Timer1.Enabled = True

        Me.Focus()
        ' Disp_Button also sets m_StatusSenni to SrvOff.
        Disp_Button(StatusSenni.SrvOff)

        Timer1.Enabled = True

        ' The worker's first command is servo off through MSD_StepModeEnd.
        trd_InReserveCommand = trdReserveCommand.SrvOff

        trd_SrvOff_BeforeTrdEnd = False
        trd_EndReq = False

        trd_Interval = Timer1.Interval
        trd = New Threading.Thread(New Threading.ThreadStart(AddressOf trd_TaskLoop))
        ' A background thread does not keep the process alive. trd_Running is set before Start so
        ' a waiter cannot see False before the loop begins.
        trd.IsBackground = True
        trd.Priority = ThreadPriority.Highest
        trd_Running = True
        ' rm.GetString calls on the worker pass this culture, so its messages match the UI
        ' language.
        trd.CurrentCulture = culture
        trd.CurrentUICulture = culture
        trd.Start()

        StopFlg = False
        Panaterm.ToolStrip1.Enabled = True
    End Sub

    ''' <summary>
    ''' Each pass checks for an end request, sleeps trd_Interval and sends one command. The end path
    ''' optionally switches the servo off, then restores the Load-time parameter values on the
    ''' device when a connection check passes.
    ''' </summary>
    Private Sub trd_TaskLoop()
        While True
            If trd_EndReq Then
#Disable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
                ' Clearing trd_SrvOff_BeforeTrdEnd releases SetReserveSrvOffBeforeTrdEnd on the UI
                ' thread; a failed servo off also drops the state to None.
                If trd_SrvOff_BeforeTrdEnd Then
                    If Not MSD_Selretia_SrvOff(True, rm.GetString("FrmSelretia_FrmSelretia_Srvoff_Faild", culture), rm.GetString("Welvarex_Welvarex_MnuHyouji_Click_SpsrExclusionError", culture)) Then
                        m_StatusSenni = StatusSenni.None
                    End If
                    trd_SrvOff_BeforeTrdEnd = False
                End If
#Enable Warning BC42105 ' 関数は、すべてのコード パスで値を返しません
                If GLB_SpsrProtectSettingCount <= 0 Then
                    Exit While
                End If

                Dim USB_ConectFlg As Boolean = False
                Dim eMessage As String = "通信エラー"
                If MSD_checkForSelretia(USB_ConectFlg, eMessage) = False Then
                    Exit While
                End If
                ' Update_Paras_Spsr overwrote these entries with the protect settings' values, so
                ' the Load-time snapshot is written back before sending.
                For i As Short = LBound(Paras_Spsr_Data) To UBound(Paras_Spsr_Data)
                    GLB_user_data(CInt(Paras_Spsr(i).assortment), CInt(Paras_Spsr(i).no)) = Paras_Spsr_Data(i)

                Next
                For i As Short = LBound(Paras_Spsr_Dara_sys) To UBound(Paras_Spsr_Dara_sys)
                    GLB_user_data(CInt(Paras_Spsr_sys(i).assortment), CInt(Paras_Spsr_sys(i).no)) = Paras_Spsr_Dara_sys(i)

                Next
                ' Empty groups are not sent. A failed send shows a message but the thread still
                ' exits.
                If Paras_Spsr.Length > 0 Then '保護パラメータ個数の確認
                    If MSDA_SendUserParaForSelretia(Paras_Spsr) = False Then
                        'エラー処理を追加 start 20131204
                        MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
                    End If
                End If
                If Paras_Spsr_sys.Length > 0 Then '保護パラメータ個数の確認
                    If MSDA_SendSystemParaForSelretia(Paras_Spsr_sys) = False Then
                        'エラー処理を追加 start 20131204
                        MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
                    End If
                End If
                Exit While
            End If
            If LoadFlg = False Then

                Exit While
            End If

            ' Sleeping before the send means the first command goes out one interval after start.
            Threading.Thread.Sleep(trd_Interval)

            Send_Command()

        End While

        trd_Running = False

    End Sub

    ''' <summary>
    ''' Runs on the UI thread. It pumps messages in 100 ms steps until the worker clears the request
    ''' in its end block or stops running, so the UI stays responsive while it waits.
    ''' </summary>
    Private Sub SetReserveSrvOffBeforeTrdEnd()
        trd_SrvOff_BeforeTrdEnd = True
        trd_EndReq = True
        Do
            Sleep(100)
            Application.DoEvents()
        Loop While (trd_SrvOff_BeforeTrdEnd = True) And (trd_Running = True)
        m_StatusSenni = StatusSenni.None
    End Sub

    ''' <summary>
    ''' The command is copied once so a UI change during the call cannot mix two commands. A call
    ''' returning 0 is a failure; otherwise ErrByt decides the next command and reported state.
    ''' Returns True only when the call succeeded and no early exit was taken.
    ''' </summary>
    Private Function Send_Command() As Boolean
        Dim DeviceErr_Flag As Boolean = False
        Send_Command = False
        Dim ErrByt As Short = 0

        Dim Command As trdReserveCommand = trd_InReserveCommand
        'エラーバイト
        Dim Jog_Speed As Integer = trd_InJogSpeed
        Dim Jog_SpeedTime As Integer = trd_InJogSpeedTime
        Dim SpSearch_MoveValue As Integer
        Dim SpSearch_Speed As Integer
        Dim SpSearch_SpeedTime As Integer
        Dim WarningString As String = ""

        Try
            Select Case Command
                Case trdReserveCommand.SrvOff
                    DeviceErr_Flag = (MSD_StepModeEnd(ErrByt) <> 0)
                Case trdReserveCommand.SrvOn
                    DeviceErr_Flag = (MSD_SpSearchSrvOn(ErrByt) <> 0)
                Case trdReserveCommand.ErrGet
                    DeviceErr_Flag = (MSD_StepErrGet(ErrByt) <> 0)
                Case trdReserveCommand.SrvStop
                    DeviceErr_Flag = (MSD_StepSrvStop(ErrByt) <> 0)
                Case trdReserveCommand.Search
                    ' Before a search the protect settings' values are pushed to the device; if
                    ' that fails, the search is abandoned like any other failure.
                    If Not Update_Paras_Spsr() Then
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_spsr = True
                        Exit Function
                    End If

                    SpSearch_MoveValue = m_MoveValue
                    DeviceErr_Flag = (MSD_SpSearch(ErrByt, SpSearch_MoveValue, m_Speed, m_SpeedTime) <> 0)
            End Select
            ' Failure path: after the error is shown, the worker falls back to servo off and flags
            ' Timer1 to close the form.
            If Not DeviceErr_Flag Then
                Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), &H80)
                m_ReserveCommand = ReserveCommand.None
                m_StatusSenni = StatusSenni.None
                trd_InReserveCommand = trdReserveCommand.SrvOff
                trd_err_spsr = True
                Exit Function
            Else
                ' Clean replies chain commands. Search sends ErrGet next and reports Wait, ErrGet
                ' and SrvStop send SrvOn next, and SrvOn and SrvOff repeat themselves while
                ' reporting their own state.
                If ErrByt = 0 Then
                    If Not PVT_NoErr Then
                        PVT_NoErr = True
                    End If
                    Select Case Command
                        Case trdReserveCommand.SrvOff
                            m_ReserveCommand = ReserveCommand.SrvOff
                        Case trdReserveCommand.SrvOn
                            m_ReserveCommand = ReserveCommand.SrvOn
                        Case trdReserveCommand.SrvStop
                            trd_InReserveCommand = trdReserveCommand.SrvOn
                        Case trdReserveCommand.Search
                            trd_InReserveCommand = trdReserveCommand.ErrGet
                            m_ReserveCommand = ReserveCommand.Wait
                        Case trdReserveCommand.ErrGet
                            trd_InReserveCommand = trdReserveCommand.SrvOn
                    End Select
                ElseIf ErrByt > 0 Then
                    '警告
                    If (ErrByt And &H8) Then
                        If Command = trdReserveCommand.SrvOn Then
                            m_ReserveCommand = ReserveCommand.SrvOn
                        End If
                    ElseIf (ErrByt And &H1) Or (ErrByt And &H2) Or (ErrByt And &H20) Or (ErrByt And &H4) Or (ErrByt And &H40) Then
                        If m_Disp_MsgBox Then Exit Function
                        If PVT_NoErr = True Then
                            Disp_Err(WarningString, ErrByt)
                            PVT_NoErr = False
                        End If
                        ' ErrBytCloseHantei returns False, so the else branch runs: step values
                        ' and the position go to 0, the next command is servo off, and Timer1 is
                        ' told to toggle the buttons.
                        If ErrBytCloseHantei(ErrByt) Then
                            m_ReserveCommand = ReserveCommand.None
                            m_StatusSenni = StatusSenni.None
                            trd_InReserveCommand = trdReserveCommand.SrvOff
                            trd_err_spsr = True
                            Exit Function
                        Else
                            GLB_StepMaxValue = 0
                            GLB_StepMinValue = 0
                            GLB_StepNowValue = 0
                            g_TeuMotor = 0
                            m_ReserveCommand = ReserveCommand.None
                            trd_InReserveCommand = trdReserveCommand.SrvOff
                            m_ReserveChkOff = True

                            Exit Function

                        End If
                    Else
                        ' The remaining nonzero bytes, for example &H10 or &H80 alone, close the
                        ' form; only &H10 selects its own message.
                        If ErrByt And &H10 Then
                            Disp_Err(rm.GetString("msd_cmd_msd_cmd_Selretia485Error", culture), &H80)
                        Else
                            Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), &H80)
                        End If
                        m_ReserveCommand = ReserveCommand.None
                        m_StatusSenni = StatusSenni.None
                        trd_InReserveCommand = trdReserveCommand.SrvOff
                        trd_err_spsr = True
                        Exit Function
                    End If
                End If
            End If

            If DeviceErr_Flag Then
                Send_Command = True
            End If
        Catch ex As Exception
            Disp_Err(rm.GetString("msd_cmd_msd_cmd_Fail", culture), &H80)
            m_ReserveCommand = ReserveCommand.None
            m_StatusSenni = StatusSenni.None
            trd_InReserveCommand = trdReserveCommand.SrvOff
            trd_err_spsr = True
        Finally
            trd_OutErrByt = ErrByt
            Select Case m_ReserveCommand
                Case ReserveCommand.Wait, ReserveCommand.SrvOff, ReserveCommand.SrvOn
                    g_TeuMotor = GLB_StepNowValue
            End Select
        End Try

    End Function

    ''' <summary>
    ''' Copies each protect setting's Value into GLB_user_data, then sends the user and system
    ''' groups named by the Paras arrays. Returns True when there are no settings or both sends
    ''' succeed, and False after the message box of the first failed send.
    ''' </summary>
    Private Function Update_Paras_Spsr() As Boolean
        Update_Paras_Spsr = False
        If GLB_SpsrProtectSettingCount <= 0 Then
        Else

            'すべてのパラメータの値を一旦取得
            For i As Short = LBound(GLB_SpsrProtectSetting) To UBound(GLB_SpsrProtectSetting)
                GLB_user_data(CInt(GLB_SpsrProtectSetting(i).Bunrui), CInt(GLB_SpsrProtectSetting(i).No)) = GLB_SpsrProtectSetting(i).Value
            Next
            If Paras_Spsr.Length > 0 Then '保護パラメータ個数の確認
                If MSDA_SendUserParaForSelretia(Paras_Spsr) = False Then
                    m_Disp_MsgBox = True
                    'エラー処理を追加 start 20131204
                    MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
                    m_Disp_MsgBox = False
                    Exit Function
                End If
            End If
            If Paras_Spsr_sys.Length > 0 Then '保護パラメータ個数の確認
                If MSDA_SendSystemParaForSelretia(Paras_Spsr_sys) = False Then
                    m_Disp_MsgBox = True
                    'エラー処理を追加 start 20131204
                    MsgBox(rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild", culture).ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmSelretia_FrmSelretia_ProtectedParaUpdateFaild_Title", culture).ToString)
                    m_Disp_MsgBox = False
                    Exit Function
                End If
            End If

        End If

        Update_Paras_Spsr = True

    End Function

    ''' <summary>
    ''' Sets button enables, centres the indicator over the visible dial and records the new state.
    ''' For example, PanelBack at Left 20 and Width 200 with a 60-wide PanelSp gives Left 90. The
    ''' Search case does not redraw the dial.
    ''' </summary>
    Private Sub Disp_Button(ByVal p_StatusSennni As StatusSenni)
        Select Case p_StatusSennni
            Case StatusSenni.SrvOff
                CmdSrvOn.Enabled = PVT_NoErr
                CmdSrvOn.Text = rm.GetString("FrmSpsr_FrmSpsr_SrvOn").ToString
                CmdSearch.Enabled = False
                'テューンはフロントパネルは常に見えません。
                PanelFront.Visible = False
                'コントロール画面での、ディスプレイインジケーターの位置設定
                PanelSp.Left = CInt(PanelBack.Left + (PanelBack.Width - PanelSp.Width) / 2)
                lblMotor.Left = CInt(PanelBack.Left + (PanelBack.Width - lblMotor.Width) / 2)
                lblMotor.Text = CStr(g_TeuMotor)
                PictureBack.BackgroundImage = Rotate(ImageDial.Images(CheckImage.Up), GetDegree(GLB_StepNowValue))

            Case StatusSenni.SrvOn
                CmdSrvOn.Enabled = True
                CmdSrvOn.Text = rm.GetString("FrmSpsr_FrmSpsr_SrvOff").ToString
                CmdSearch.Enabled = True

                PanelFront.Visible = True
                PanelSp.Left = CInt(PanelFront.Left + (PanelFront.Width - PanelSp.Width) / 2)
                lblMotor.Left = CInt(PanelFront.Left + (PanelFront.Width - lblMotor.Width) / 2)
                lblMotor.Text = CStr(g_TeuMotor)

                PictureFront.BackgroundImage = Rotate(ImageDial.Images(CheckImage.Down), GetDegree(GLB_StepNowValue))

            Case StatusSenni.Search
                CmdSrvOn.Enabled = False
                CmdSearch.Enabled = False

                PanelFront.Visible = True
                PanelSp.Left = CInt(PanelFront.Left + (PanelFront.Width - PanelSp.Width) / 2)
                lblMotor.Left = CInt(PanelFront.Left + (PanelFront.Width - lblMotor.Width) / 2)

        End Select
        m_StatusSenni = p_StatusSennni
    End Sub

    ''' <summary>
    ''' Returns False for every byte.
    ''' </summary>
    Private Function ErrBytCloseHantei(ByVal ErrByt As Byte) As Boolean
        Return False
    End Function

    Private Sub CmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Stops the UI timer and clears fOnline so Disp_Err no longer blocks, then closes the form.
    ''' </summary>
    Public Sub ConnectError()

        fOnline = False
        m_ReserveCommand = ReserveCommand.None
        Timer1.Enabled = False

        m_StatusSenni = StatusSenni.None
        ' 常に表示しておく必要がないため、自動的に閉じる
        Me.Close()

    End Sub

    ''' <summary>
    ''' Called from the worker thread. It queues the message for Timer2 and blocks in 100 ms steps
    ''' until Timer2 has shown it or the form is hidden. When offline it returns at once.
    ''' </summary>
    Private Sub Disp_Err(ByVal Title As String, ByVal ErrByt As Short)
        '2009.11.25 Error時の対応--------------------------------------------------------
        If fOnline = True Then
            m_Disp_Err = True
            m_Title = Title
            m_ErrByt = ErrByt
            Do
                Sleep(100)
                Application.DoEvents()
            Loop While (m_Disp_Err And Me.Visible)
        End If

    End Sub
    ''' <summary>
    ''' The timer is disabled while the dialog is shown so ticks cannot re-enter; the servo-on
    ''' button follows the warning latch.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False
        If m_Disp_Err Then
            FrmSelretiaErr.DspErr(m_Title, m_ErrByt)
            FrmSelretiaErr.Show()
            m_Disp_Err = False
        End If
        CmdSrvOn.Enabled = PVT_NoErr
        Timer2.Enabled = True

    End Sub

    ''' <summary>
    ''' Only the command and the buttons change here. The device acts on the next worker pass, so
    ''' the screen state runs ahead of the device by up to one interval.
    ''' </summary>
    Private Sub CmdSrvOn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSrvOn.Click
        If m_StatusSenni = StatusSenni.SrvOff Then
            trd_InReserveCommand = trdReserveCommand.SrvOn
            Disp_Button(StatusSenni.SrvOn)
        ElseIf (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
            trd_InReserveCommand = trdReserveCommand.SrvOff
            Disp_Button(StatusSenni.SrvOff)
        End If
    End Sub

    ''' <summary>
    ''' Checks the shutdown conditions first: worker failure, a hidden form, the parent closing,
    ''' then ErrorClose. Only then does it apply the worker's reported state to the dial and
    ''' buttons.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' The state is already None after a worker failure, so Close skips the confirmation, and
        ' the flag makes the worker switch the servo off as it ends.
        If trd_err_spsr Then
            trd_err_spsr = False
            trd_SrvOff_BeforeTrdEnd = True
            Close()
        End If

        If Me.Visible = False Then
            Timer1.Enabled = False
            trd_EndReq = True
            If (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
                SetReserveSrvOffBeforeTrdEnd()
            End If
            Exit Sub
        End If

        Dim ErrByt As Short

        System.Windows.Forms.Application.DoEvents()

        If Panaterm.IsCloseGoing(Timer1) Then
            trd_EndReq = True
            If (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
                SetReserveSrvOffBeforeTrdEnd()
            End If
            Exit Sub
        ElseIf ErrorClose Then
            Timer1.Enabled = False
            trd_EndReq = True
            If (m_StatusSenni = StatusSenni.SrvOn) Or (m_StatusSenni = StatusSenni.Search) Then
                SetReserveSrvOffBeforeTrdEnd()
            End If
            Exit Sub
        Else
            If Me.Visible = False Then
                Timer1.Enabled = False
                Exit Sub
            End If

            ErrByt = trd_OutErrByt

            ' After a warning, both the SrvOn and Search states end in servo off through
            ' CmdSrvOn_Click on the UI thread.
            If m_ReserveChkOff Then
                m_ReserveChkOff = False
                If m_StatusSenni = StatusSenni.SrvOn Then
                    CmdSrvOn_Click(CmdSrvOn, e)
                ElseIf m_StatusSenni = StatusSenni.Search Then
                    m_StatusSenni = StatusSenni.SrvOn
                    CmdSrvOn_Click(CmdSrvOn, e)
                End If
            End If

            Select Case m_ReserveCommand

                Case ReserveCommand.SrvOff
                    '全サーボオフ
                    lblMotor.Text = CStr(g_TeuMotor)
                    Dim img As Image
                    img = Rotate(ImageDial.Images(CheckImage.Up), GetDegree(GLB_StepNowValue))
                    ' Rotate makes a new bitmap each tick, so the old background is disposed
                    ' before it is replaced.
                    If PictureBack.BackgroundImage IsNot Nothing Then PictureBack.BackgroundImage.Dispose()
                    PictureBack.BackgroundImage = img

                Case ReserveCommand.SrvOn
                    '全サーボオン

                    lblMotor.Text = CStr(g_TeuMotor)
                    Dim img As Image
                    img = Rotate(ImageDial.Images(CheckImage.Down), GetDegree(GLB_StepNowValue))
                    If PictureFront.BackgroundImage IsNot Nothing Then PictureFront.BackgroundImage.Dispose()
                    PictureFront.BackgroundImage = img
                    ' While a search is shown, a SrvOn report with bit &H8 clear returns the
                    ' buttons to the servo-on state.
                    If ErrByt And &H8 Then
                    ElseIf m_StatusSenni = StatusSenni.Search Then
                        Disp_Button(StatusSenni.SrvOn)
                    End If

                Case ReserveCommand.Wait
                    lblMotor.Text = CStr(g_TeuMotor)

                    Dim img As Image
                    img = Rotate(ImageDial.Images(CheckImage.Down), GetDegree(GLB_StepNowValue))
                    If PictureFront.BackgroundImage IsNot Nothing Then PictureFront.BackgroundImage.Dispose()
                    PictureFront.BackgroundImage = img
                    ' Once bit &H8 clears, switching to SrvOn lets the next tick's SrvOn branch
                    ' restore the buttons.
                    If (ErrByt And &H8) = 0 Then
                        m_ReserveCommand = ReserveCommand.SrvOn
                    End If

                Case ReserveCommand.None

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Converts a position to degrees, one ParseNum being a full turn. For example, 2500 with
    ''' ParseNum 10000 gives 90, and 12500 gives 450, which Rotate brings back into range.
    ''' </summary>
    Private Function GetDegree(ByVal Value As Integer) As Integer
        Dim dblValue As Double = Value
        dblValue = dblValue / CDbl(m_ParseNum) * 360
        Return CInt(dblValue)
    End Function

    ''' <summary>
    ''' Negates the angle and brings it into 0 to 360. It rotates by whole quarter turns with
    ''' RotateFlip, then draws the remainder with a matrix. For example, 100 becomes 260, which is a
    ''' 180 flip plus 80. Source is disposed here, so callers must not use it afterwards.
    ''' </summary>
    Private Function Rotate(ByVal Source As Image, ByVal Degree As Integer) As Image
        '例外処理
        If (IsNothing(Source)) Then
            Throw New System.NullReferenceException("Sourceに値が設定されていません。")
        End If
        '角度の正規化
        Degree = -Degree
        If (Degree < 0) Then
            Degree = 360 - ((0 - Degree) Mod 360)
        End If
        '画像の反転回転
        Dim img As Image = DirectCast(Source.Clone, Image)
        Select Case ((Degree \ 90) Mod 4)
            Case 1
                Call img.RotateFlip(RotateFlipType.Rotate90FlipNone)
                Degree = (Degree Mod 90)
            Case 2
                Call img.RotateFlip(RotateFlipType.Rotate180FlipNone)
                Degree = (Degree Mod 90)
            Case 3
                Call img.RotateFlip(RotateFlipType.Rotate270FlipNone)
                Degree = (Degree Mod 90)
        End Select
        '画像の回転による領域のサイズを取得
        Dim hypotenuse As Single = (img.Height * Math.Sin(ToRadian(Degree)))
        Dim width As Integer = CInt((img.Width * Math.Cos(ToRadian(Degree))) + hypotenuse)
        Dim height As Integer = CInt((img.Height * Math.Cos(ToRadian(Degree))) + (img.Width * Math.Sin(ToRadian(Degree))))
        '描画先とするImageオブジェクトを作る
        Dim dest As New Bitmap(width, height)
        '描画先とするImageオブジェクトからGraphicsオブジェクトを作る
        Dim g As Graphics = Graphics.FromImage(dest)
        Dim m As New Drawing2D.Matrix
        '画像を描く
        With g
            '背景色で塗りつぶす
            Using br As New SolidBrush(Me.BackColor)
                ' The form's back colour fills the corners left uncovered by the rotated image.
                .FillRectangle(br, dest.GetBounds(GraphicsUnit.Pixel))
            End Using
            '回転の中心を設定
            m.Translate(hypotenuse, 0)
            m.Rotate(Degree)
            .Transform = m
            '画像の描画
            .DrawImage(img, New Point(0, 0))
            img.Dispose()
            Source.Dispose()
            m.Dispose()
            g.Dispose()
            Return dest
        End With
    End Function

    Private Shared Function ToRadian(ByVal Degrees As Double) As Double
        Return ((Math.PI / 180) * Degrees)
    End Function

    ''' <summary>
    ''' Only allowed from servo on. Clearing the reported command stops Timer1 acting on the old
    ''' SrvOn report until the worker reports Wait.
    ''' </summary>
    Private Sub CmdSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSearch.Click
        If m_StatusSenni = StatusSenni.SrvOn Then
            ' Serve On中の場合
            Disp_Button(StatusSenni.Search)
            m_ReserveCommand = ReserveCommand.None
            trd_InReserveCommand = trdReserveCommand.Search

        End If
    End Sub

End Class
End Namespace
