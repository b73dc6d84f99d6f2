' Lets the user pick how the program reaches the amplifier: an RS-232 port, an RS-485 drive link,
' or no device, working from a file instead. Load fills the port list and selects the option from
' GLB_CommType. CmdOk_Click disables the form, clears the cached device data, and hands off to
' Ok232, Ok485 or OkFile. Each of those sets fClose and closes the form only on success. GLB_OK
' and PVT_ComBroken are shared with FormClosing, which decides whether the window may close
' without a device.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic

Namespace Project1
Friend Class FrmPort
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Cleared on Load and set in CmdOk_Click when GLB_FrmPortDarty is true. While it is set and
	''' GLB_OK is 0, FormClosing asks before letting the form close, and the catch blocks leave
	''' fClose false.
	''' </summary>
	Dim PVT_ComBroken As Boolean

Private Sub FrmPort_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    Dim SW232 As Boolean
	Dim i As Short
    Dim helpPath As String
    Dim helpFile As String

    ChkSeriesAutoSet.Checked = GLB_CreateSeriesAutoSet()

    PVT_ComBroken = False
    ComResume = False

	GLB_OK = 0 '0410

	Icon = rm.GetObject("IcoWELVAREX")
    Me.Font = AppFonts.MiddleFont(False)
    ' The help PDF name starts with a language prefix from resources; if that file is missing, F1
    ' help is turned off for the form.
    helpFile = "help" & "\" & rm.GetString("defFileLanguage").ToString & "UsbConnect.pdf"
    helpPath = UTY_AppFullPath(helpFile)
    If System.IO.File.Exists(helpPath) Then
        HelpProvider1.HelpNamespace = helpPath
        HelpProvider1.SetShowHelp(Me, True)
    Else
        HelpProvider1.HelpNamespace = ""
        HelpProvider1.SetShowHelp(Me, False)
    End If
    ''マルチ解像度対応のため
    If AutoScrolEnable(Me.Name, Me.GetType) Then
        Me.AutoScroll = True
    End If
	' Item 0 is the auto-detect entry, so each later index equals its COM number. Str puts a space
	' before a non-negative number, so the item text reads "COM" plus " 1".
	CmbPort.Items.Clear()
	CmbPort.Items.Add(rm.GetString("AutoSet").ToString)
	CmbPort.Items.Add("COM" & Str(1))
	For i = 2 To GLB_MaxPort
		CmbPort.Items.Add("COM" & Str(i))
	Next i
	' The RS-485 option and its label are usable only when GLB_485Enable is true.
	SW232 = IIf(GLB_485Enable = False, False, True)
	OptDrv.Enabled = SW232
	LblDrvMsg.Enabled = SW232
	
	' If GLB_CommType matches none of the cases, no option is checked and EnableDrive is not
	' called.
	Select Case GLB_CommType
		Case EnumCommType.use232
			Opt232.Checked = True
            Call EnableDrive(True, EnumCommType.use232)
		Case EnumCommType.use485
			OptDrv.Checked = True
            Call EnableDrive(True, EnumCommType.use485)
		Case EnumCommType.notuse
			OptNoDrv.Checked = True
            Call EnableDrive(False, EnumCommType.notuse)
	End Select
	' The list was just cleared, so moving from -1 to 0 fires SelectedIndexChanged, which fills
	' LblComMsg.
	CmbPort.SelectedIndex = 0
End Sub
'イベントプロシージャ Load() 終わり


'イベントプロシージャ EnableDrive() 始まり
Private Sub EnableDrive(ByRef SW As Boolean, ByRef CommType As EnumCommType) '(SW:gb)
	
	' Turns the port-selection controls on or off together; the RS-485 option and its label are
	' set only in Load.
	ChkSeriesAutoSet.Enabled = SW
    FramPort.Enabled = SW
    LblDrv.Enabled = SW
    LblComMsg.Enabled = SW
    CmbPort.Enabled = SW
	
End Sub
'イベントプロシージャ EnableDrive() 終わり


'イベントプロシージャ Opt232_Click() 始まり
Private Sub Opt232_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Opt232.CheckedChanged
	If eventSender.Checked Then
        Call EnableDrive(True, EnumCommType.use232)
    End If
End Sub
'イベントプロシージャ Opt232_Click() 終わり


'イベントプロシージャ OptDrv_Click() 始まり
Private Sub OptDrv_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptDrv.CheckedChanged
	If eventSender.Checked Then
        Call EnableDrive(True, EnumCommType.use485)
    End If
End Sub
'イベントプロシージャ OptDrv_Click() 終わり


'イベントプロシージャ OptNoDrv_Click() 始まり
Private Sub OptNoDrv_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OptNoDrv.CheckedChanged
	If eventSender.Checked Then
        Call EnableDrive(False, EnumCommType.notuse)
    End If
End Sub
'イベントプロシージャ OptNoDrv_Click() 終わり


'イベントプロシージャ CmbPort_Click() 始まり
    Private Sub CmbPort_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmbPort.SelectedIndexChanged
        ' Index 0 shows the auto-detect message; any other index puts the chosen item text in
        ' place of %PORT%.
        If CmbPort.SelectedIndex = 0 Then
            LblComMsg.Text = rm.GetString("FrmPort_FrmPort_CmbPort_SelectedIndexChanged_Check").ToString
        Else
            LblComMsg.Text = Replace(rm.GetString("FrmPort_FrmPort_CmbPort_SelectedIndexChanged_PC").ToString, "%PORT%", CmbPort.Text)
        End If
    End Sub
'イベントプロシージャ CmbPort_Click() 終わり


'イベントプロシージャ Ok232() 始まり
Private Sub Ok232(ByRef fClose As Boolean) '(Ok:ui)
	Dim iPort As Short
	Dim iBaud As Integer

    ' The speed table is reset from a copy of the defaults, so changes made later do not alter
    ' GLB_ComSpeed_def.
    Try
        GLB_SelectSeriesAndModel = 1
        GLB_ComSpeedCnt = GLB_ComSpeedCnt_def
        GLB_ComSpeed = CType(GLB_ComSpeed_def.Clone(), Integer())

        ' Both branches give the list index, so picking "COM 3" gives iPort 3, and the auto entry
        ' gives 0.
        Select Case CmbPort.SelectedIndex
            Case 0
                iPort = 0
            Case Else
                iPort = CmbPort.SelectedIndex
        End Select
        iBaud = GLB_ComSpeed(0)

        Call FrmHanTei.Exec(iPort, iBaud)
        ' A GLB_OK of 0 after FrmHanTei.Exec leaves fClose false, so CmdOk_Click re-enables the
        ' form for another try.
        If GLB_OK = 0 Then Exit Sub
        ' If the axis set-up fails, the port is closed and the form stays open.
        If FrmAxis.Set232Axis() = False Then
            Call COM_Close()
            Exit Sub
        End If

        GLB_ExecutionRight = MSDA_ExecutionRight(True)
		
		GLB_OK = -1
        Panaterm.UpdCaption()
		fClose = True
		Me.Enabled = True ' a disabled form ignores Close under Mono
		Me.Close()
        Exit Sub

    Catch ex As Exception
        Call COM_Close()
        Me.Close()
        ' Close has already gone through FormClosing. With GLB_OK 0 and the link broken, fClose is
        ' false and the caller re-enables the form.
        fClose = Not (GLB_OK = 0 AndAlso PVT_ComBroken)
    End Try
End Sub
'イベントプロシージャ Ok232() 終わり


'イベントプロシージャ Ok485() 始まり
Private Sub Ok485(ByRef fClose As Boolean) '(Ok:ui)
	Dim axis As Short
	Dim iPort As Short
	Dim iBaud As Integer
	Dim ret As Short

    Try
        GLB_SelectSeriesAndModel = 1
        GLB_ComSpeedCnt = GLB_ComSpeedCnt_def
        GLB_ComSpeed = CType(GLB_ComSpeed_def.Clone(), Integer())

        Select Case CmbPort.SelectedIndex
            Case 0
                iPort = 0
            Case Else
                iPort = CmbPort.SelectedIndex
        End Select
        iBaud = GLB_ComSpeed(0)

        Call FrmHanTei.Exec(iPort, iBaud)

        If GLB_OK = 0 Then Exit Sub

		axis = 0
		' A non-zero result from ValidAxis on axis 0 means no RS-485 link: the port is closed and
		' the user may choose again.
		ret = ValidAxis(axis, 0)
		If ret Then
			Call MsgBox(rm.GetString("FrmPort_FrmPort_Ok485_No485").ToString, , rm.GetString("FrmPort_FrmPort_Ok485_commAMP").ToString)
			Call COM_Close()
			Exit Sub
		End If

        FrmAxis.Exec()
		
		' A non-zero GLB_OK from FrmAxis.Exec counts as success; otherwise the port is closed and
		' the form stays open.
		If GLB_OK Then
			GLB_OK = -1
			fClose = True
			Me.Enabled = True ' a disabled form ignores Close under Mono
			Me.Close()
		Else
			Call COM_Close()
		End If
        Exit Sub
    Catch ex As Exception
        Call COM_Close()
        Me.Close()
        fClose = Not (GLB_OK = 0 AndAlso PVT_ComBroken)
    End Try
End Sub
'イベントプロシージャ Ok485() 終わり


'イベントプロシージャ OkFile() 始まり
Private Sub OkFile(ByRef fClose As Boolean) '(Ok:ui)
    GLB_SelectSeriesAndModel = 2
    ' The form closes only if FrmType.Exec returns a non-zero value. The port is still closed in
    ' that case, since no device is used.
    GLB_OK = FrmType.Exec(False)
    If GLB_OK Then
        If UTY_IsLoad("FrmMenu") Then
            FrmMenu.SetEnable()
        End If
        GLB_OK = -1
        Call COM_Close()
        fClose = True
        Me.Enabled = True ' a disabled form ignores Close under Mono
        Me.Close()
    End If
End Sub
'イベントプロシージャ OkFile() 終わり


'イベントプロシージャ CmdOk_Click() 始まり
Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click
    Dim fClose As Boolean
	Dim i As Integer
	
    ' The form stays disabled during the connection attempt and is re-enabled below only if the
    ' chosen handler left fClose false.
    Me.Enabled = False

	fClose = False

    ' A pending change marks the link as broken and saves the current series and model names into
    ' the GLB_o fields.
    If GLB_FrmPortDarty = True Then
        PVT_ComBroken = True
        GLB_oSeriesMei = GLB_SeriesMei
        GLB_oKiSyuMei = GLB_KiSyuMei
    End If

    If Opt232.Checked Then GLB_CommType = EnumCommType.use232
    If OptDrv.Checked Then GLB_CommType = EnumCommType.use485
    If OptNoDrv.Checked Then GLB_CommType = EnumCommType.notuse

    Dim idx As Integer
    idx = 0
    ' Clears CPU version entries 0 to 2 and extended entries 0 to GLB_CpuVerExtCount, both
    ' inclusive, along with the serials and model. Data from an earlier device cannot outlive a
    ' new connection.
    Do
        GLB_CpuVer(idx).Initialize()
        idx = idx + 1
    Loop While idx <= 2
    For i = 0 To GLB_CpuVerExtCount
        GLB_CpuVerExt(i).Initialize()
    Next
    GLB_MotModel.Initialize()
    GLB_SerialNo = ""

    GLB_AmpSerialNo = ""
    GLB_MotSerialNo = ""

    GLB_MonitorCmdMode = MonitorCmdMode.Monitor

    Select Case GLB_CommType
        Case EnumCommType.notuse
            Call OkFile(fClose)
        Case EnumCommType.use485
            Call Ok485(fClose)
        Case EnumCommType.use232
            Call Ok232(fClose)
    End Select

    If fClose = False Then
        Me.Enabled = True
    End If

End Sub
'イベントプロシージャ CmdOk_Click() 終わり


'イベントプロシージャ CmdCancel_Click() 始まり
Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
    Me.Close()
End Sub
'イベントプロシージャ CmdCancel_Click() 終わり

'********************************************************************
'
'   ：概要
'   FrmP()　キープレスリスナー
'
'   ：戻り値
'   　版数変更ボタンを表示：<管理者モード>
'
'   ：機能説明
'   キーが押された際のリスナー
'
'   ：備考
'
'********************************************************************
Dim dg As String
Private Sub FrmPort_KeyPress(ByVal eventsender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
    Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
    ' Only the last seven characters typed are kept. A match against one of the listed sequences
    ' sets the user level, shows or hides CmdDataInstall, and clears the buffer.
    dg = VB.Right(dg & Chr(KeyAscii), 7)

    Select Case dg
        Case "3470448" '管理者モード
            GLB_UserLevel = CType(2, EnumUserLevel)
            MsgBox(rm.GetString("ModeInternal").ToString)
            CmdDataInstall.Visible = False
            dg = ""
        Case "0598292" 'サービスエンジニア
            GLB_UserLevel = CType(3, EnumUserLevel)
            MsgBox(rm.GetString("ModeSE").ToString)
            CmdDataInstall.Visible = True
            dg = ""
        Case "0000000" 'ノーマル
            GLB_UserLevel = CType(1, EnumUserLevel)
            MsgBox(rm.GetString("ModeNormal").ToString)
            CmdDataInstall.Visible = False
            dg = ""
    End Select

    eventArgs.KeyChar = Chr(KeyAscii)
    ' The character is written back unchanged and suppressed only when its code is 0.
    If KeyAscii = 0 Then eventArgs.Handled = True
End Sub


'********************************************************************
'
'   ：概要　
'　　CmdDataInstall＿イベント
'
'   ：戻り値
'   　void
'
'   ：機能説明
'   　Ａ：にインストールする（Visible=false）
'
'   ：備考
'
'********************************************************************
Private Sub CmdDataInstall_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdDataInstall.Click
    Void = FrmLzfDataInst.Execute("A:", False)
    ' A non-zero GLB_OK lets FormClosing skip its confirmation, so the form closes after the
    ' install.
    GLB_OK = 7
    Me.Close()
End Sub

'********************************************************************
'
'   ：概要
'   ツールチップの表示・非表示設定する。
'
'   ：戻り値
'   　Void
'
'   ：機能説明
'   　ツールチップの表示・非表示
'
'   ：備考
'
'********************************************************************
Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
    Try
        ' The window is read late-bound. Tooltips are suppressed for disabled controls, and any
        ' error lets the tooltip show.
        If CObj(e.AssociatedWindow).enabled = False Then
            e.Cancel = True
        End If
    Catch ex As Exception
    End Try
End Sub

Private Sub FrmPort_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    ' Closing with GLB_OK 0 and a broken link needs confirmation. Yes sets GLB_OK to 123 and the
    ' close goes on; No shows a notice and cancels the close. In all other cases the form closes
    ' without a prompt.
    If GLB_OK = 0 Then
        If PVT_ComBroken Then
            If UTY_Sure(rm.GetString("FrmPort_FrmPort_CmdCancel_Click_NoCancel").ToString, rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString) Then
                GLB_OK = 123
            Else
                MsgBox(rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectOK").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmPort_FrmPort_CmdCancel_Click_SelectAMP").ToString)
                e.Cancel = True
            End If
        End If
    End If
End Sub

Private Sub ChkSeriesAutoSet_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSeriesAutoSet.CheckedChanged
    ' Load also sets this box from GLB_CreateSeriesAutoSet, which raises this event and writes
    ' that same value back.
    Call GLB_SetSeriesAutoSet(ChkSeriesAutoSet.Checked)
End Sub

End Class
End Namespace
