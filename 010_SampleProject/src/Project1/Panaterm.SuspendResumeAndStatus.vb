' Keeps the main form's status area, window caption and connection state in step with the link to
' the device. When the link drops, every loaded and visible sub-form gets a ConnectError call, and
' on return a smaller set gets ConnectResume. Short status texts and progress values are shown
' here and cleared by Timer1 unless a "Fix" variant stopped it. The ComHeartBeat and ComRetry
' timers drive periodic heartbeats and reconnect attempts. A forced-offline flag read by the retry
' tick ends retrying. FrmPanatermActive gates every status and caption update.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class Panaterm
    Inherits System.Windows.Forms.Form
    Public ToolTip1 As System.Windows.Forms.ToolTip

    Public WithEvents TimFrmPopEEPDisable As System.Windows.Forms.Timer
    Public WithEvents TimFrmEEPDisable As System.Windows.Forms.Timer
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents LblStat As System.Windows.Forms.Label
    Public WithEvents PicStat As System.Windows.Forms.Panel

    ''' <summary>
    ''' While False, UpdCaption, UpdStat, UpdStatFix, UpdPbar and UpdPbarFix return at once and
    ''' leave the UI untouched.
    ''' </summary>
    Private FrmPanatermActive As Boolean
    ''' <summary>
    ''' Heartbeat interval in milliseconds (Timer.Interval units). SetHeartBeat uses it for every
    ''' link type except Wi-Fi, which gets the 1000 ms value below.
    ''' </summary>
    Private Const HeartBeat_USB As Integer = 500
    Private Const HeartBeat_WIFI As Integer = 1000

    ''' <summary>
    ''' For each sub-form found loaded by name through UTY_IsLoad and currently visible,
    ''' ConnectError runs via Invoke. It therefore executes on the thread owning that form's handle,
    ''' and this method waits for it. Hidden or unloaded forms are skipped.
    ''' </summary>
    Private Sub AllSuspend()
        'サブフォームを全て停止状態にする
        Dim frmtmp As String

        frmtmp = NameOf(FrmGraph)
        If UTY_IsLoad(frmtmp) Then
            If FrmGraph.Visible Then
                FrmGraph.Invoke(New AxisDispDelegate(AddressOf FrmGraph.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmMonitor)
        If UTY_IsLoad(frmtmp) Then
            If FrmMonitor.Visible Then
                FrmMonitor.Invoke(New AxisDispDelegate(AddressOf FrmMonitor.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmTrbl)
        If UTY_IsLoad(frmtmp) Then
            If FrmTrbl.Visible Then
                FrmTrbl.Invoke(New AxisDispDelegate(AddressOf FrmTrbl.ConnectError))
            End If
        End If

        ' The load check uses the FrmSelretia name, while visibility and the call go through the
        ' m_FrmSelretia instance.
        frmtmp = NameOf(FrmSelretia)
        If UTY_IsLoad(frmtmp) Then
            If m_FrmSelretia.Visible Then
                m_FrmSelretia.Invoke(New AxisDispDelegate(AddressOf m_FrmSelretia.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmSelretiaSetting)
        If UTY_IsLoad(frmtmp) Then
            If FrmSelretiaSetting.Visible Then
                FrmSelretiaSetting.Invoke(New AxisDispDelegate(AddressOf FrmSelretiaSetting.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmSpsr)
        If UTY_IsLoad(frmtmp) Then
            If FrmSpsr.Visible Then
                FrmSpsr.Invoke(New AxisDispDelegate(AddressOf FrmSpsr.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmGadj)
        If UTY_IsLoad(frmtmp) Then
            If FrmGadj.Visible Then
                FrmGadj.Invoke(New AxisDispDelegate(AddressOf FrmGadj.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmFitGain)
        If UTY_IsLoad(frmtmp) Then
            If FrmFitGain.Visible Then
                FrmFitGain.Invoke(New AxisDispDelegate(AddressOf FrmFitGain.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmFitGain2)
        If UTY_IsLoad(frmtmp) Then
            If FrmFitGain2.Visible Then
                FrmFitGain2.Invoke(New AxisDispDelegate(AddressOf FrmFitGain2.ConnectError))
            End If
        End If


        ' These two forms are invoked through CommErrorDelegate instead of AxisDispDelegate, so
        ' their ConnectError signatures must match that delegate.
        frmtmp = NameOf(FrmFitGain2Result)
        If UTY_IsLoad(frmtmp) Then
            If FrmFitGain2Result.Visible Then
                FrmFitGain2Result.Invoke(New CommErrorDelegate(AddressOf FrmFitGain2Result.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmFitGain2Load)
        If UTY_IsLoad(frmtmp) Then
            If FrmFitGain2Load.Visible Then
                FrmFitGain2Load.Invoke(New CommErrorDelegate(AddressOf FrmFitGain2Load.ConnectError))
            End If
        End If


        frmtmp = NameOf(FrmObjectMonitor)
        If UTY_IsLoad(frmtmp) Then
            If FrmObjectMonitor.Visible Then
                FrmObjectMonitor.Invoke(New AxisDispDelegate(AddressOf FrmObjectMonitor.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmBlockEditor)
        If UTY_IsLoad(frmtmp) Then
            If FrmBlockEditor.Visible Then
                FrmBlockEditor.Invoke(New AxisDispDelegate(AddressOf FrmBlockEditor.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmProgMonitor)
        If UTY_IsLoad(frmtmp) Then
            If FrmProgMonitor.Visible Then
                FrmProgMonitor.Invoke(New AxisDispDelegate(AddressOf FrmProgMonitor.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmBlockMonitor)
        If UTY_IsLoad(frmtmp) Then
            If FrmBlockMonitor.Visible Then
                FrmBlockMonitor.Invoke(New AxisDispDelegate(AddressOf FrmBlockMonitor.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmBatteryRefresh)
        If UTY_IsLoad(frmtmp) Then
            If FrmBatteryRefresh.Visible Then
                FrmBatteryRefresh.Invoke(New AxisDispDelegate(AddressOf FrmBatteryRefresh.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmDtrDiag)
        If UTY_IsLoad(frmtmp) Then
            If FrmDtrDiag.Visible Then
                FrmDtrDiag.Invoke(New AxisDispDelegate(AddressOf FrmDtrDiag.ConnectError))
            End If
        End If

        frmtmp = NameOf(FrmRtexCom)
        If UTY_IsLoad(frmtmp) Then
            If FrmRtexCom.Visible Then
                FrmRtexCom.Invoke(New AxisDispDelegate(AddressOf FrmRtexCom.ConnectError))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only six forms are resumed here, against eighteen notified in AllSuspend. The others get no
    ''' ConnectResume call from this method.
    ''' </summary>
    Private Sub AllResume()
        '通信断からの復帰時にサブフォームを全て起動する
        Dim frmtmp As String

        frmtmp = NameOf(FrmGraph)
        If UTY_IsLoad(frmtmp) Then
            If FrmGraph.Visible Then
                FrmGraph.Invoke(New AxisDispDelegate(AddressOf FrmGraph.ConnectResume))
            End If
        End If

        frmtmp = NameOf(FrmMonitor)
        If UTY_IsLoad(frmtmp) Then
            If FrmMonitor.Visible Then
                FrmMonitor.Invoke(New AxisDispDelegate(AddressOf FrmMonitor.ConnectResume))
            End If
        End If

        frmtmp = NameOf(FrmTrbl)
        If UTY_IsLoad(frmtmp) Then
            If FrmTrbl.Visible Then
                FrmTrbl.Invoke(New AxisDispDelegate(AddressOf FrmTrbl.ConnectResume))
            End If
        End If

        frmtmp = NameOf(FrmGadj)
        If UTY_IsLoad(frmtmp) Then
            If FrmGadj.Visible Then
                FrmGadj.Invoke(New AxisDispDelegate(AddressOf FrmGadj.ConnectResume))
            End If
        End If

        frmtmp = NameOf(FrmDtrDiag)
        If UTY_IsLoad(frmtmp) Then
            If FrmDtrDiag.Visible Then
                FrmDtrDiag.Invoke(New AxisDispDelegate(AddressOf FrmDtrDiag.ConnectResume))
            End If
        End If

        frmtmp = NameOf(FrmRtexCom)
        If UTY_IsLoad(frmtmp) Then
            If FrmRtexCom.Visible Then
                FrmRtexCom.Invoke(New AxisDispDelegate(AddressOf FrmRtexCom.ConnectResume))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the global model name and treats the link as online whenever com.GLB_Port is nonzero.
    ''' </summary>
    Sub UpdCaption()
        UpdCaption(GLB_KiSyuMei, com.GLB_Port <> 0)
    End Sub

    ''' <summary>
    ''' Caption pieces are added in order: model, axis text for RS-485, nickname moved to the front,
    ''' link description, then user level. Example: nickname N, model X, RS-485, axis 2, port 3,
    ''' baud 115200, SE gives "N X " + axis text + "2" + COM text + "3 115200bps) SE".
    ''' </summary>
    Sub UpdCaption(ByVal KiSyuMei As String, ByVal fOnline As Boolean)
        '表題に機種名称などを設定する
        If Not FrmPanatermActive Then Exit Sub

        Dim msg As String = ""

        msg = UTY_AstToNul(KiSyuMei) & " "

        If fOnline Then
            If GLB_CommType = EnumCommType.use485 Then
                msg = msg & rm.GetString("Panaterm_Panaterm_UpdCaption_Axis").ToString & GLB_axis_no
            End If
            ' This runs after the axis text is added but is prepended, so the nickname still leads
            ' the caption.
            If GLB_NickName <> "" Then
                msg = SetDispNickName(GLB_NickName) & " " & msg
            End If
            ' USB and Wi-Fi end with ")" and show no port or baud; every other link type shows
            ' port and baud.
            If GLB_CommType = EnumCommType.useusb Then
                msg = msg & rm.GetString("Panaterm_Panaterm_UpdCaption_COM_USB").ToString & ")"
            ElseIf GLB_CommType = EnumCommType.usewifi Then
                msg = msg & rm.GetString("Panaterm_Panaterm_UpdCaption_COM_WIFI").ToString & ")"
            Else
                msg = msg & rm.GetString("Panaterm_Panaterm_UpdCaption_COM").ToString & com.GLB_Port & " " & com.GLB_Baud & "bps)"
            End If
        Else
            msg = msg & rm.GetString("Panaterm_Panaterm_UpdCaption_Notuse").ToString
        End If

        ' User level appends only a space; levels not listed add nothing.
        Select Case GLB_UserLevel
            Case EnumUserLevel.User
                msg = msg & " "
            Case EnumUserLevel.Maker
                msg = msg & " MAKER"
            Case EnumUserLevel.SE
                msg = msg & " SE"
        End Select

        ' The tool strip is re-enabled only when a real model is selected. For the "no select"
        ' text its state is left as it was.
        If KiSyuMei <> rm.GetString("FrmMonitor_FrmMonitor_NoSelect") Then
            SetToolStripEnable()

        End If

        Me.Text = msg
    End Sub

    ''' <summary>
    ''' Shows Stat and restarts Timer1. Switching it off and on resets the countdown, so the text
    ''' stays a full interval after the last update before Timer1_Tick clears it.
    ''' </summary>
    Sub UpdStat(ByRef Stat As String)
        'サブフォームで処理を行っている際にメッセージを表示する
        If Not FrmPanatermActive Then Exit Sub
        LblStat.Text = Stat
        ' Refresh repaints at once, so the text appears even if the caller keeps the UI thread
        ' busy afterwards.
        PicStat.Refresh()
        Timer1.Enabled = False '一度ﾀｲﾏｰを殺して
        Timer1.Enabled = True 'ﾀｲﾏｰ起動
    End Sub

    ''' <summary>
    ''' Timer1 is stopped and not restarted, so the text persists until a later UpdStat or UpdPbar
    ''' restarts the timer and it ticks.
    ''' </summary>
    Sub UpdStatFix(ByRef Stat As String)
        'サブフォームで処理を行っている際にメッセージを表示する
        If Not FrmPanatermActive Then Exit Sub

        LblStat.Text = Stat
        PicStat.Refresh()
        Timer1.Enabled = False '一度ﾀｲﾏｰを殺して
    End Sub

    ''' <summary>
    ''' B is raised to at least 1 and a capped at B, so Maximum stays positive and Value never
    ''' exceeds it. Maximum is set first so a is checked against the new range. Example: a=5, B=0
    ''' becomes B=1, a=1, a full bar.
    ''' </summary>
    Sub UpdPbar(ByVal a As Short, ByVal B As Short)

        'サブフォームで演算の状況を知らせる
        If Not FrmPanatermActive Then Exit Sub

        If B <= 0 Then B = 1
        PBar.Maximum = B
        If a > B Then a = B
        PBar.Value = a

        PicStat.Refresh()
        Timer1.Enabled = False '一度ﾀｲﾏｰを殺して
        Timer1.Enabled = True 'ﾀｲﾏｰ起動
    End Sub

    ''' <summary>
    ''' Same clamping as UpdPbar, but the stopped timer leaves the bar showing until a later restart
    ''' lets Timer1_Tick clear it.
    ''' </summary>
    Sub UpdPbarFix(ByVal a As Short, ByVal B As Short)
        'サブフォームで演算の状況を知らせる
        If Not FrmPanatermActive Then Exit Sub

        If B <= 0 Then B = 1
        PBar.Maximum = B
        If a > B Then a = B
        PBar.Value = a

        PicStat.Refresh()
        Timer1.Enabled = False '一度ﾀｲﾏｰを殺して
    End Sub

    ''' <summary>
    ''' Clears bar and text together, then disables itself, so each restart yields exactly one
    ''' clear.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        '数値と指令の内容クリア
        PBar.Value = 0
        LblStat.Text = Nothing
        PicStat.Refresh()
        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' The tick only switches the timer off, so its Enabled state stays True for one interval after
    ''' it is started.
    ''' </summary>
    Private Sub TimFrmEEPDisable_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimFrmEEPDisable.Tick
        TimFrmEEPDisable.Enabled = False
    End Sub

    ''' <summary>
    ''' Same one-shot pattern as TimFrmEEPDisable: Enabled stays True for one interval.
    ''' </summary>
    Private Sub TimFrmPopEEPDisable_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimFrmPopEEPDisable.Tick
        TimFrmPopEEPDisable.Enabled = False
    End Sub

    ''' <summary>
    ''' Supplies the tooltip texts for the two label handlers below. It must be assigned before
    ''' either label's text changes, or GetString on Nothing throws NullReferenceException.
    ''' </summary>
    Private PVT_ResourceFrm As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' On every text change, passes the label, the shared ToolTip1 and that label's resource
    ''' tooltip string for the current culture.
    ''' </summary>
    Private Sub LblStat_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LblStat.TextChanged
        DisplayAbbreviatedString(CType(sender, System.Windows.Forms.Label), ToolTip1, PVT_ResourceFrm.GetString("LblStat.ToolTip", culture))
    End Sub

    Private Sub lblComStatus_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblComStatus.TextChanged
        DisplayAbbreviatedString(CType(sender, System.Windows.Forms.Label), ToolTip1, PVT_ResourceFrm.GetString("lblComStatus.ToolTip", culture))
    End Sub

    ''' <summary>
    ''' Each tick sends one heartbeat. The interval is set by SetHeartBeat.
    ''' </summary>
    Private Sub ComHeartBeat_Tick(sender As Object, e As EventArgs) Handles ComHeartBeat.Tick
        msdZ_cmd.SendComHeartBeat()
    End Sub

    ''' <summary>
    ''' The interval is chosen only when switching from off to on, so a running timer keeps its old
    ''' interval. With communication enabled, all three connection icons are hidden and the status
    ''' text cleared. Otherwise the heartbeat is only stopped.
    ''' </summary>
    Public Sub SetHeartBeat(Enable As Boolean)
        If GLB_ComEnable Then
            If Not ComHeartBeat.Enabled And Enable Then
                If GLB_CommType = EnumCommType.usewifi Then
                    ComHeartBeat.Interval = HeartBeat_WIFI
                Else
                    ComHeartBeat.Interval = HeartBeat_USB
                End If
            End If
            ComHeartBeat.Enabled = Enable
            PicComConnect.Visible = False
            PicComDisconnect.Visible = False
            PicComWaiting.Visible = False
            lblComStatus.Text = ""
        Else
            ComHeartBeat.Enabled = False
        End If
    End Sub

    Private Sub ComRetry_Tick(sender As Object, e As EventArgs) Handles ComRetry.Tick
        ' Static locals keep their values across ticks. Both are reset on success and are not read
        ' in this handler.
        Static Counter As Integer = 0
        Static FlgReTry As Boolean = False
        ' The timer is stopped before each attempt and restarted only when an attempt fails. A
        ' successful resume or a forced offline leaves it stopped, so
        ' retrying ends in either case.
        ComRetry.Enabled = False            '一旦ストップ
        ' Runs once per forced offline, since the flag is cleared below. SetComRetry(False) hides
        ' the icons and blanks the label, so the disconnect icon and NG text must be set after it
        ' or they would be erased.
        If GLB_Resume_OfflineFlg Then       '強制復帰された場合
            com.CommunicationEnd()
            com.ComResume = False
            SetComRetry(False)
            ComHeartBeat.Enabled = False    'MSDA_cmd.ComRetry()とも考えたがリトライ中なので無意味と思われる
            PicComDisconnect.Visible = True
            lblComStatus.Text = rm.GetString("Panaterm_lblComStatus_NG")
            GLB_Resume_OfflineFlg = False
            UpVersion(False)
            UpdCaption()
            Return
        End If
        Try
            If MSDA_cmd.SendComRetry() Then
                ' A change of series closes sub-forms through AllClose before the resume is
                ' signalled.
                If (GLB_oSeriesMei <> GLB_SeriesMei) Then
                    AllClose(CShort(&H90))
                End If
                com.CommunicationResume()       '復帰検知
                FlgReTry = False
                Counter = 0
            Else
                ' A failed attempt re-enables the timer, so the next tick retries.
                ComRetry.Enabled = True
            End If
        Catch ex As Exception
            ' Exceptions are swallowed and treated like a failed attempt, which keeps retrying
            ' alive.
            ComRetry.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' With communication enabled, starts or stops retries and resets the connection indicators.
    ''' Otherwise it shows a message box and leaves the retry timer unchanged.
    ''' </summary>
    Public Sub SetComRetry(Enable As Boolean)
        If GLB_ComEnable Then
            ComRetry.Enabled = Enable
            PicComConnect.Visible = False
            PicComDisconnect.Visible = False
            PicComWaiting.Visible = False
            lblComStatus.Text = ""
        Else
            MsgBox(rm.GetString("FrmHanTei_FrmHanTei_Exec_CantCommunication").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
        End If
    End Sub

End Class
End Namespace
