' Runs a timed battery refresh from a child form of Panaterm. The Start button sends a start
' command and stores the start moment in GLB_StartTime. A one-second timer then counts five
' minutes down from that moment on lblTimeLeft. GLB_StartTime is the shared state: Nothing means
' idle and any other value means a refresh is running, so reopening the form resumes the
' countdown. It is cleared, and the buttons return to idle, when the countdown ends, when Stop
' succeeds or when ConnectError is called.
Option Strict Off

Namespace Project1
Public Class FrmBatteryRefresh

#Region "列挙型定数"
    ''' <summary>
    ''' Button and timer states applied by SwichingEnabled; non disables both buttons and the timer.
    ''' </summary>
    Private Enum RefCond
        non = -1
        def
        refresh
    End Enum

    Private Enum RefMode
        Estart = 1
        Estop
    End Enum
    Private Enum Form_Size
        Width = 452
        Height = 313
    End Enum
#End Region


#Region "ローカル変数"
    Private LoadFlg As Boolean = False        '初期処理フラグ
    Private StopFlg As Boolean                '停止フラグ
    Private fOnline As Boolean                'パラメータ受信フラグ
    Private PVT_NoErr As Boolean = True        'エラーなし (~0:エラー)

    ''' <summary>
    ''' InitTime is the full refresh length (five minutes) and LimitTime is the zero floor the
    ''' countdown is clamped to; both are set in InitRefreshCondition.
    ''' </summary>
    Private InitTime As TimeSpan
    Private LimitTime As TimeSpan
    Private P_condition As RefCond
    Private lblTimeLeft_Text As String

#End Region

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化処理を追加します。
        MdiParent = Panaterm
        Panaterm.Show()

    End Sub

    Private Sub FrmSpsr_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Timer1.Enabled = False
    End Sub

    Private Sub FrmSpsr_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
    End Sub

    ''' <summary>
    ''' StopFlg stays True until the end of Load, so a tick from a timer enabled by
    ''' InitRefreshCondition returns early until loading finishes.
    ''' </summary>
    Private Sub FrmSpsr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Panaterm.ToolStrip1.Enabled = False
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)
        Me.Icon = rm.GetObject("IcoWELVAREX")

        LoadFlg = True
        StopFlg = True
        Me.Timer1.Interval = 1000
        Me.Timer1.Enabled = False
        P_condition = RefCond.non
        If PTM Then
            fOnline = True
        Else
            fOnline = False
        End If
        Call InitRefreshCondition()

        Dim HelpPath As String

        '呼び出し元でﾌｧｲﾙの有無を確認する為、
        '有る場合は、FileLanguageに見合うﾍﾙﾌﾟを呼び出す形に変更
        HelpPath = "help\" & rm.GetString("defFileLanguage") & "BatteryRefresh.pdf"

        Dim filePath As String
        filePath = UTY_AppFullPath(HelpPath)
        If (System.IO.File.Exists(filePath) = True) Then
            HelpProvider1.HelpNamespace = filePath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)        'Form毎に、Help無効
        End If
        Me.Focus()
        LoadFlg = False
        StopFlg = False
        Panaterm.ToolStrip1.Enabled = True
    End Sub
    Private Sub InitRefreshCondition()
        InitTime = New TimeSpan(0, 5, 0)
        LimitTime = New TimeSpan(0, 0, 0)

        Dim setCond As RefCond
        'Timer(起動時間)　null  =   実行中(バッテリリフレッシュ中)
        'Timer(起動時間)　NOTnull  =   未実行
        If GLB_StartTime = Nothing Then
            setCond = RefCond.def
            lblTimeLeft.Text = EXchgToMMSS(LimitTime)
        Else
            setCond = RefCond.refresh
            SetTimeLeft()
        End If

        Call SwichingEnabled(setCond)
    End Sub

    ''' <summary>
    ''' Sets fin only to True, and only once time has run out, so callers pass False in; started
    ''' 5:20 ago gives 5:00 − 5:20 = −0:20, clamped to 00:00 with fin True. With no start time the
    ''' label and fin are left unchanged.
    ''' </summary>
    Private Sub SetTimeLeft(Optional ByRef fin As Boolean = False)
        Dim nowTime As TimeSpan
        Dim leftTime As TimeSpan
        If GLB_StartTime <> Nothing Then

            nowTime = Date.Now - GLB_StartTime
            leftTime = InitTime - nowTime

            If leftTime < LimitTime Then
                leftTime = LimitTime
                fin = True
            End If
            lblTimeLeft.Text = EXchgToMMSS(leftTime)
        End If

    End Sub
    Private Sub SwichingEnabled(ByVal cond As RefCond)
        Select Case cond
            Case RefCond.non
                CmdZikkou.Enabled = False
                CmdStop.Enabled = False
                Me.Timer1.Enabled = False
            Case RefCond.def
                CmdZikkou.Enabled = True
                CmdStop.Enabled = False
                Me.Timer1.Enabled = False
            Case RefCond.refresh
                CmdZikkou.Enabled = False
                CmdStop.Enabled = True
                Me.Timer1.Enabled = True
        End Select
        Me.P_condition = cond
    End Sub

    ''' <summary>
    ''' Acts only while idle; the start time is recorded only after the start command succeeds, so a
    ''' failed send leaves the form idle.
    ''' </summary>
    Private Sub CmdZikkou_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdZikkou.Click
        '実行中(バッテリリフレッシュ中)開始抑止
        If GLB_StartTime = Nothing Then
            If Panaterm.IsValidBlockOpeFunc Then
                MsgBox(rm.GetString("Welvarex_Welvarex_FunctionExecuteError"))
                Exit Sub
            End If
            If MsgBox(rm.GetString("FrmBatteryRefresh_FrmBatteryRefresh_SendCommandChk"), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                If SendBatteryRefresh(RefMode.Estart) Then
                    lblTimeLeft.Text = EXchgToMMSS(InitTime)
                    SwichingEnabled(RefCond.refresh)
                    GLB_StartTime = Date.Now
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' If the stop command fails, the start time and timer are kept and the countdown goes on.
    ''' </summary>
    Private Sub CmdStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdStop.Click
        If GLB_StartTime <> Nothing Then
            If SendBatteryRefresh(RefMode.Estop) Then

                lblTimeLeft.Text = EXchgToMMSS(LimitTime)
                SwichingEnabled(RefCond.def)
                GLB_StartTime = Nothing
            End If

        End If
    End Sub
    ''' <summary>
    ''' Returns True only when MSDA_Ext2CommandData succeeds; otherwise it shows the resource error
    ''' text and returns False. FuncNo receives RefMode values 1 or 2.
    ''' </summary>
    Private Function SendBatteryRefresh(ByVal FuncNo As Byte) As Boolean
        SendBatteryRefresh = False

        Dim r As Short
        Dim err_string As String = ""

        If Not msd_cmd.MSDA_Ext2CommandData(FuncNo, r) Then
            If (r And 32) Then
                err_string = rm.GetString("FrmBatteryRefresh_FrmBatteryRefresh_SendCommandErr")
            Else
                err_string = rm.GetString("FrmBatteryRefresh_FrmBatteryRefresh_SendCommandErr")
            End If

        End If

        If err_string <> "" Then
            MsgBox(err_string)
        Else
            SendBatteryRefresh = True
        End If
    End Function

    ''' <summary>
    ''' Hours are dropped and only minutes and seconds are kept: 5 minutes gives "00:05:00", and
    ''' removing the first three characters leaves "05:00".
    ''' </summary>
    Private Function EXchgToMMSS(ByVal Span As TimeSpan) As String
        Dim SpanMS = New TimeSpan(0, Span.Minutes, Span.Seconds)
        EXchgToMMSS = SpanMS.ToString.Remove(0, 3)
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Me.IsDisposed = True Then Exit Sub
        ' StopFlg blocks re-entry, for example a tick arriving while the finish MsgBox is open.
        If StopFlg = True Then Exit Sub
        StopFlg = True
        Dim LimitFlg As Boolean = False
        Call SetTimeLeft(LimitFlg)

        If LimitFlg Then
            ' The timer is stopped before the message box so no further ticks run while it is
            ' shown.
            Me.Timer1.Enabled = False
            MsgBox(rm.GetString("FrmBatteryRefresh_FrmBatteryRefresh_Finish_Msg"))
            SwichingEnabled(RefCond.def)
            GLB_StartTime = Nothing
        End If
        StopFlg = False
    End Sub

    ''' <summary>
    ''' Clears the start time before closing, so a later opening of the form starts idle rather than
    ''' resuming.
    ''' </summary>
    Public Sub ConnectError()
        Me.fOnline = False
        Me.Timer1.Enabled = False
        GLB_StartTime = Nothing
        Me.Close()
    End Sub

End Class
End Namespace
