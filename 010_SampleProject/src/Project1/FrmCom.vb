' Provides a dialog for choosing RS-232C or USB communication, the COM port, baud rate, timeouts
' and retry counts. Load fills the controls from the shared com settings, falls back to the saved
' juncture when no port is set, and hides the RS-485 frame unless its conditions hold. OK
' normalizes the text boxes through the adjustment data read at load and writes the timeouts back
' to com. It then either saves the port to the juncture or reopens it through FrmHanTei. Cancel
' restores the port and baud captured at load and reopens that port.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Friend Class FrmCom
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Adjustment data read from ini\com.adj in Load; tbx_Leave hands it to Adj.ADJ_Ctrl, so Load
	''' must run before any text box is left.
	''' </summary>
	Private adj_Renamed As Adj.s_adj
	''' <summary>
	''' Port and baud captured at load so Cancel can put them back.
	''' </summary>
	Private PVT_PrevBaud As Integer
	Private PVT_PrevPort As UShort
	''' <summary>
	''' Ascending copy of GLB_ComSpeed whose indexes match the borate list, so ok_Click maps
	''' SelectedIndex straight back to a baud value.
	''' </summary>
	Private evComSpeed() As Integer
	
	
	
	Private Sub FrmCom_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim com_adj As Boolean
		Dim MaxPortLoop As Integer
		Dim PortLoop As Integer
		Dim baudLoop As Integer
		Dim PortNo As UShort
		Dim baudNo As Integer
		Dim baud_sel As Integer
		Dim swap As Integer
		Dim com_ini As String
		Dim fname As String
		Dim End_Renamed As Integer
		Dim max_num As Integer
		Dim help_fname As String
        ' Keeps only the caption text before the first "/".
        OptUSB.Text = OptUSB.Text.Substring(0, OptUSB.Text.IndexOf("/"))

        adj_Renamed.Initialize()
		
		'com.adj
		Void = Adj.ADJ_Open(adj_Renamed, "ini\com.adj")
		
		' The RS-485 frame is shown only when com.adj yields at least six entries, among other
		' conditions below.
		com_adj = adj_Renamed.Cnt >= 6
		
		
		If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Centers the dialog over Panaterm, unless Panaterm is minimized.
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If
        Me.Icon = CType(GLB15.rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)
        Me.Font = AppFonts.MiddleFont(False)
        ' The help file name carries a language prefix, and F1 help is turned on only when that
        ' file exists.
        help_fname = "help\" & GLB15.rm.GetString("defFileLanguage") & "ComSetup.pdf"
		fname = uty.UTY_AppFullPath(help_fname)
        If System.IO.File.Exists(fname) Then
            Me.HelpProvider1.HelpNamespace = fname
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        Dim ComEnable As Integer = Glb0.GLB_CreateComEnable()
        If ComEnable = 0 Then
            Me.Opt232.Checked = True
        Else
            Me.OptUSB.Checked = True
        End If
        PVT_PrevPort = com.GLB_Port
        PVT_PrevBaud = com.GLB_Baud

        PortNo = com.GLB_Port
		baudNo = com.GLB_Baud
		' With no port set, the port comes from juncture field 0 and the baud from field 2.
		If PortNo <= 0 Then
			com_ini = "XXXX"
			If DefFil.FIL_LoadJuncture(com_ini) Then
				Short.TryParse(Glb0.GLB_ComJuncture(0), PortNo)
                Integer.TryParse(Glb0.GLB_ComJuncture(2), baudNo)
            End If
		End If
		
		
		' COM1 is always listed, even when GLB_MaxPort is below 2.
		rs232c.Items.Add("COM" & CStr(1))
		MaxPortLoop = com.GLB_MaxPort
		For PortLoop = 2 To MaxPortLoop
			rs232c.Items.Add("COM" & CStr(PortLoop))
		Next 
		
		' Port 3 selects index 2; port 0 or 1 selects COM1, and a port above 16 is reset to COM1.
		If PortNo > 1 Then
			If PortNo > 16 Then
				PortNo = 1
			End If
			rs232c.SelectedIndex = PortNo - 1
		Else
			rs232c.SelectedIndex = 0
		End If
		
		
		' Cloned so the sort below leaves the global speed table in its order.
		evComSpeed = Glb0.GLB_ComSpeed.Clone
		
		max_num = Glb0.GLB_ComSpeedCnt - 1
		End_Renamed = Glb0.GLB_ComSpeedCnt - 2
		' Exchange sort; for example {9600, 2400, 19200} becomes {2400, 9600, 19200}.
		For baudLoop = 0 To End_Renamed
			For PortLoop = baudLoop + 1 To max_num
				If (evComSpeed(baudLoop) > evComSpeed(PortLoop)) Then
					swap = evComSpeed(baudLoop)
					evComSpeed(baudLoop) = evComSpeed(PortLoop)
					evComSpeed(PortLoop) = swap
				End If
			Next 
		Next baudLoop
		
		baud_sel = 0
		
		' If baudNo is not in the list, the lowest speed at index 0 stays selected; if it appears
		' twice, the last match wins.
		For baudLoop = 0 To Glb0.GLB_ComSpeedCnt - 1
            borate.Items.Add(evComSpeed(baudLoop))
			If evComSpeed(baudLoop) = baudNo Then
				baud_sel = baudLoop
			End If
		Next 
		
		borate.SelectedIndex = baud_sel
		
        ' T1 is shown in units of 100 and T2 in units of 1000, using integer division, so a stored
        ' T2 of 12345 shows as 12. ok_Click multiplies back, which gives 12000.
        time1.Text = CStr(com.GLB_TimeOutT1_RS232C \ 100)
        time2.Text = CStr(com.GLB_TimeOutT2 \ 1000)
        retry.Text = CStr(com.GLB_retryNo)

        '485 setting
        If com_adj AndAlso Glb0.GLB_485Enable <> 0 AndAlso Glb0.GLB_UserLevel > 1 AndAlso uty.UTY_DEFVersionCheck(com.RS485SetDefVersion) Then
            ' The RS-485 T2 uses a factor of 100, unlike the RS-232C T2.
            time1_485.Text = CStr(com.GLB_TimeOutT1_RS485 \ 100)
            time2_485.Text = CStr(com.GLB_TimeOutT2_RS485 \ 100)
            retry_485.Text = CStr(com.GLB_retryNo_RS485)
        Else
            ' Shrinks the form by the frame height plus 15 when the RS-485 section is hidden.
            Me.Height = Me.Height - (Frame3.Height + 15)
            Frame3.Enabled = False
            Frame3.Visible = False
        End If

        Me.Activate()
	End Sub
	
	Private Sub ok_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
		Dim PortNo As Short
		Dim baud_val As Integer
		Dim Ret_Renamed As Boolean
		
		'OK button
		'
        Ret_Renamed = False
        Try

            'データの後処理
            Call tbx_Leave(retry, New System.EventArgs())
            ' Runs the leave handling so each box is adjusted before Val reads it, even if focus
            ' never left the box.
            Call tbx_Leave(time1, New System.EventArgs())
            Call tbx_Leave(time2, New System.EventArgs())
            ' When the RS-485 frame is hidden, the RS-485 values in com stay untouched.
            If Frame3.Visible Then
                Call tbx_Leave(retry_485, New System.EventArgs())
                Call tbx_Leave(time1_485, New System.EventArgs())
                Call tbx_Leave(time2_485, New System.EventArgs())
            End If

            com.GLB_TimeOutT1_RS232C = Val(time1.Text) * 100
            com.GLB_TimeOutT2 = Val(time2.Text) * 1000
            com.GLB_retryNo = CShort(Val(retry.Text))

            baud_val = evComSpeed(borate.SelectedIndex)
            ' List index 0 corresponds to COM1.
            PortNo = rs232c.SelectedIndex + 1


            If Frame3.Visible Then
                com.GLB_TimeOutT1_RS485 = Val(time1_485.Text) * 100
                com.GLB_TimeOutT2_RS485 = Val(time2_485.Text) * 100
                com.GLB_retryNo_RS485 = CShort(Val(retry_485.Text))
            End If

            ' Keeps the dialog inert while a port change, possibly through FrmHanTei, is in
            ' progress.
            Me.Enabled = False

            If Opt232.Checked Then
                Call GLB_SetComEnable(0)
                ' Under USB, WiFi or no communication, the port is not opened and is only saved to
                ' the juncture file. Otherwise it is applied live.
                If GLB_CommType = Glb0.EnumCommType.useusb OrElse GLB_CommType = Glb0.EnumCommType.usewifi OrElse
            GLB_CommType = Glb0.EnumCommType.notuse Then
                    If PortNo <> 0 Then DefFil.FIL_SaveJuncture(PortNo, baud_val)
                    Ret_Renamed = True
                Else
                    Ret_Renamed = SetComPort(PortNo, baud_val)
                End If
            Else
                ' USB mode saves only the enable flag; the port and baud are not stored.
                Call GLB_SetComEnable(1)
                Ret_Renamed = True
            End If

        Catch ex As Exception
            Ret_Renamed = False
        Finally
            ' On failure, or when the user backs out of FrmHanTei, the dialog stays open and
            ' enabled so the user can try again.
            If Ret_Renamed = False Then
                Me.Enabled = True
            Else
                Me.Enabled = True ' a disabled form ignores Close under Mono
                Me.Close()
            End If
        End Try

	End Sub
	
	''' <summary>
	''' Returns True only when FrmHanTei leaves GLB_OK at -1. It then stores the values in com,
	''' closes the current port, reopens it unless Port is 0, and refreshes the main caption.
	''' Otherwise com is left unchanged.
	''' </summary>
	Private Function SetComPort(ByRef Port As UShort, ByRef Baud As Integer) As Boolean
		'
		'Set comm port
		'
		SetComPort = False
		FrmHanTei.Exec(Port, Baud)
		'Exit if the user pressed escape (Exec= 0).
		'-----------------------------------------------------------------------------------------------------------
		If GLB_OK = -1 Then
			com.GLB_Port = Port
			com.GLB_Baud = Baud
			
			com.COM_Close()
			'Close the present port.
			'-----------------------------------------------------------------------------------------------------------
			If Port <> 0 Then
				Void = com.COM_Open(com.GLB_Port, com.GLB_Baud, True)
			End If
			Panaterm.UpdCaption()
			'Open the new port and change the screen caption.
			'-----------------------------------------------------------------------------------------------------------
			SetComPort = True
		End If
		
	End Function
	
	''' <summary>
	''' Always closes and reopens the port with the values saved at load, even if nothing changed;
	''' port 0 leaves it closed.
	''' </summary>
	Private Sub cancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cancel.Click
		
		'CANCEL button
		'
		com.GLB_Port = PVT_PrevPort
        com.GLB_Baud = PVT_PrevBaud
		com.COM_Close()
        'Close the COM port for restore setting.  
        '-----------------------------------------------------------------------------------------------------------
        Sleep(100)
        If com.GLB_Port <> 0 Then
            Void = com.COM_Open(com.GLB_Port, com.GLB_Baud, True)
        End If
        Me.Close()
	End Sub
	
	''' <summary>
	''' Saves the current text in Tag so Escape can restore it.
	''' </summary>
	Private Sub tbx_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles retry.Enter, time2.Enter, time1.Enter, time2_485.Enter, time1_485.Enter, retry_485.Enter
		'テキストボックスに入った時、そのテキスト
		'を Tag に保存しておく。この内容は ESCが
		'おされた時に復帰される。
		eventSender.Tag = eventSender.Text
	End Sub
	Private Sub tbx_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles retry.KeyPress, time2.KeyPress, time1.KeyPress, time2_485.KeyPress, time1_485.KeyPress, retry_485.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' 27 is Escape: the text saved on Enter is restored.
		If KeyAscii = 27 Then
			eventSender.Text = eventSender.Tag
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		' A key code of 0 is marked handled and never reaches the box.
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
    Private Sub tbx_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles retry.Leave, time2.Leave, time1.Leave, time2_485.Leave, time1_485.Leave, retry_485.Leave
        'ロストフォーカスの時、小数点位置を設定
        Dim ctl As System.Windows.Forms.TextBox
        ctl = TryCast(eventSender, System.Windows.Forms.TextBox)
        If Not (ctl Is Nothing) Then
            ' Applies the com.adj adjustment data to the box's text.
            Call Adj.ADJ_Ctrl(adj_Renamed, ctl)
        End If

    End Sub
	
    ''' <summary>
    ''' Only the newly checked option acts, so each switch calls SettingEnable once.
    ''' </summary>
    Private Sub OptUSB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptUSB.CheckedChanged
        If OptUSB.Checked Then
            SettingEnable(False)
        End If
    End Sub

    Private Sub Opt232_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Opt232.CheckedChanged
        If Opt232.Checked Then
            SettingEnable(True)
        End If
    End Sub

    Private Sub SettingEnable(ByVal State As Boolean)
        Frame1.Enabled = State
		Frame2.Enabled = State
        ' Frame3 is enabled even when it was hidden at load; hidden, it stays out of reach.
        Frame3.Enabled = State
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            '非表示デフォルト値の場合表示しない
            If CObj(e.AssociatedWindow).enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try

    End Sub

End Class
End Namespace
