' Polls a connected drive on a timer and shows its I/O ports, alarms, speed, torque, deviation,
' pulse counts, absolute encoder status and full-closed scale data, with one panel per tab. Load
' builds the tab set from configuration flags and stacks five Frame4 panels at the same spot, and
' the tab change handler enables and raises the panel that matches the selected tab's Name.
' Timer1_Tick drives the refresh: it stops the timer, checks the link, reads ports and speed,
' updates only the selected tab's panel and then re-arms itself. Text lists are drawn into
' off-screen bitmaps and copied to picture boxes, and the Paint handlers redraw from those
' bitmaps. Pulse counts are shown relative to baselines that the reset buttons capture and
' RestPulse zeroes.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Project1
Friend Class FrmMoni

    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
        ' The form becomes an MDI child of Welvarex, which is shown so the child has a visible
        ' parent.
        MdiParent = Panaterm
        Panaterm.Show()
    End Sub

    ''' <summary>
    ''' Off-screen bitmaps are created in Load at the size of their picture boxes, and they stay
    ''' Nothing until then, so every _Update routine checks them before drawing.
    ''' </summary>
    Dim Picture1Bitmap As Bitmap ' I/O image
    Dim Picture2Bitmap As Bitmap ' I/O image
    Dim PicAlartBitmap As Bitmap 'Alert image
    Dim PicAbsoStatBitmap As Bitmap 'Absolute encoder status
    ''' <summary>
    ''' Raw values filled by MSDA_fclose_mon on the full-closed tab; Reset2 and reset1 copy
    ''' PVT_SumPulse into the baseline that is subtracted for display.
    ''' </summary>
    Dim PVT_SumPulse As Integer 'Integrated pulse count of external scale
    Dim PVT_ErrPulse As Integer 'Deviation pulse count between the motor and external scale

    ''' <summary>
    ''' Tab captions are read from the resource manager when the form is constructed, and Load
    ''' assigns them to the pages it adds.
    ''' </summary>
    Dim TAB_PAGE1 As String = rm.GetString("FrmMoni_FrmMoni_Const_IO1").ToString
    Dim TAB_PAGE2 As String = rm.GetString("FrmMoni_FrmMoni_Const_IO2").ToString
    Dim TAB_LOAD As String = rm.GetString("FrmMoni_FrmMoni_Const_Load").ToString
    Dim TAB_ABSO As String = rm.GetString("FrmMoni_FrmMoni_Const_ABS").ToString
    Dim TAB_PULS As String = rm.GetString("FrmMoni_FrmMoni_Const_PLS").ToString
    Dim TAB_FCLOSE As String = rm.GetString("FrmMoni_FrmMoni_Const_FullClose").ToString

    '//Reset button
    Private Sub CmdBatClr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdBatClr.Click
        ' MSD_check must pass before the confirmation prompt is shown; either refusal leaves the
        ' encoder untouched, and the clear command's result is discarded.
        If msd_cmd.MSD_check(True, rm.GetString("FrmMoni_FrmMoni_CmdBatClr_Click_Clear").ToString) = False Then Exit Sub

        If uty.UTY_Sure(rm.GetString("FrmMoni_FrmMoni_CmdBatClr_Click_Q").ToString, "よろしいですか？") = False Then Exit Sub
        Void = MSDA_cmd.MSDA_AbsoBatClr(True)
    End Sub
    Private Sub CmdClr_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClr.Click
        If msd_cmd.MSD_check(True, rm.GetString("FrmMoni_FrmMoni_CmdClr_Click_Clear").ToString) = False Then Exit Sub

        ' FrmCaution.Exec returns False when the user backs out, and the dialog is disposed on
        ' both paths before the clear command is sent.
        Dim poFrmCaution As New FrmCaution
        If poFrmCaution.Exec(2) = False Then
            poFrmCaution.Dispose()
            Exit Sub
        End If
        poFrmCaution.Dispose()

        Void = MSDA_cmd.MSDA_AbsoClr(True)
    End Sub

    '//load / terminate
    Private Sub FrmMoni_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Icon = rm.GetObject("IcoWELVAREX")

        'initialize picture handling
        If GLB15.AutoScrolEnable(Name, Me.GetType()) Then AutoScroll = True 'Horizontal scroll bar is  On
        TbExit.Image = ImageList1.Images(0)
        ScreenCap.Image = ImageList1.Images(1)
        ' Enabling the timer here starts the polling loop in Timer1_Tick, which re-arms the timer
        ' itself after each pass.
        Timer1.Enabled = True
        ErrorClose = False
        ' Each bitmap matches its picture box size at load time, so a picture box resized later
        ' shows only the part of the bitmap that fits.
        Picture1Bitmap = New Bitmap(Picture1.Width, Picture1.Height)
        Picture2Bitmap = New Bitmap(Picture2.Width, Picture2.Height)
        PicAlartBitmap = New Bitmap(PicAlart.Width, PicAlart.Height)
        PicAbsoStatBitmap = New Bitmap(PicAbsoStat.Width, PicAbsoStat.Height)

        '//form initialize
        Frame4(0).BackColor = SystemColors.Control
        Frame4(1).BackColor = SystemColors.Control
        Frame4(2).BackColor = SystemColors.Control
        Frame4(3).BackColor = SystemColors.Control
        Frame4(4).BackColor = SystemColors.Control
        ' All five panels share one position, so only the one in front is seen; the tab handler
        ' chooses it with BringToFront.
        Frame4(0).Left = 24
        Frame4(1).Left = 24
        Frame4(2).Left = 24
        Frame4(3).Left = 24
        Frame4(4).Left = 24
        Frame4(0).Top = 82
        Frame4(1).Top = 82
        Frame4(2).Top = 82
        Frame4(3).Top = 82
        Frame4(4).Top = 82

        Label11.Text = auto_msg(20)
        Label7.Text = auto_msg(21)
        Label8(0).Text = auto_msg(22)
        Label5.Text = auto_msg(23)
        Label16.Text = auto_msg(23)
        Label6.Text = auto_msg(24)
        Label12.Text = auto_msg(25)

        Frame4(0).BringToFront()

        Dim index As Short
        For index = 0 To Tabstrip1.TabPages.Count - 1
            Tabstrip1.TabPages.RemoveAt(index)
        Next

        ' Pages are added in a fixed order (I/O 1, I/O 2, Pulse, Load, Absolute encoder, Full
        ' closed), and the optional ones depend on the GLB_MonPage flags; Pulse and Full closed
        ' are always added.
        If GLB_MonPageIO1 <> 0 Then
            Tabstrip1.TabPages.Add(1)
            ' The page Name is the key that Tabstrip1_SelectedIndexChanged, Timer1_Tick and
            ' DispPort match on, so these strings must stay identical in all three places.
            Tabstrip1.TabPages.Item(0).Name = "I/O 1"
            Tabstrip1.TabPages.Item(0).Text = TAB_PAGE1
            Tabstrip1.TabPages.Item(0).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispIO").ToString
        End If
        If GLB_MonPageIO2 <> 0 Then
            Tabstrip1.TabPages.Add(1)
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Name = "I/O 2"
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Text = TAB_PAGE2
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispIO").ToString
        End If
        Tabstrip1.TabPages.Add(1)
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Name = "Pulse"
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Text = TAB_PULS
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispPulse").ToString
        ' A True comparison is -1 in VB, so negating it gives 1 when the flag is set and 0
        ' otherwise; for example GLB_MonPageLoad = 2 gives index = 1, which then acts as True for
        ' the If and the Visible settings below.
        index = -(GLB_MonPageLoad <> 0)
        If index Then
            Tabstrip1.TabPages.Add(1)
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Name = "Load"
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Text = TAB_LOAD
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispLoad").ToString
        End If
        ' The command and feedback counters follow only the Load flag, while the four load and
        ' factor labels below are also hidden when GLB_UserLevel is below 1.
        LblCmdCnt.Visible = index
        LblFBCnt.Visible = index
        If GLB_UserLevel < 1 Then index = 0
        LblLoad.Visible = index
        LblKaisei.Visible = index
        LblLoadMsg.Visible = index
        LblKaiseiMsg.Visible = index

        ' The control mode labels are shown only when GLB_MonCtrlMode is set, and Timer1_Tick
        ' updates LblCtrlMode only while it is visible.
        index = -(GLB_MonCtrlMode <> 0)
        LblCtrlMode.Visible = index
        LblCtrlModeMsg.Visible = index

        index = -(GLB_MonPageAbso <> 0)
        If index Then
            Tabstrip1.TabPages.Add(1)
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Name = "Absolute encoder"
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Text = TAB_ABSO
            Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispABS").ToString
            Call UpdAxis()
        End If

        Tabstrip1.TabPages.Add(1)
        ' The Full closed page reuses the absolute encoder tooltip resource.
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Name = "Full closed"
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).Text = TAB_FCLOSE
        Tabstrip1.TabPages.Item(Tabstrip1.TabPages.Count - 1).ToolTipText = rm.GetString("FrmMoni_FrmMoni_FrmMoni_Load_DispABS").ToString

    End Sub
    ''' <summary>
    ''' The timer is stopped so that no further ticks poll the drive after the form has closed.
    ''' </summary>
    Private Sub FrmMoni_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Timer1.Enabled = True Then
            Timer1.Enabled = False
        End If

        Visible = False
    End Sub
    Private Sub monitor_end_Click()
        ' The timer is stopped before Close so that no tick runs against a closing form.
        Timer1.Enabled = False
        Close()
    End Sub

    '//tabstrip
    Private Sub Tabstrip1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabstrip1.SelectedIndexChanged
        ' SelectedTab can be Nothing while pages are being removed or added during Load.
        If Tabstrip1.SelectedTab Is Nothing Then
            Exit Sub
        End If

        ' Each case maps a page Name to its Frame4 index; both I/O pages share panel 0, and
        ' DispPort tells them apart by the selected Name.
        Select Case Tabstrip1.SelectedTab.Name
            Case "I/O 1", "I/O 2"
                PnlEnblChanger(0)
                Frame4(0).BringToFront()
            Case "Load"
                PnlEnblChanger(1)
                Frame4(1).BringToFront()
            Case "Absolute encoder"
                PnlEnblChanger(2)
                Frame4(2).BringToFront()
            Case "Pulse"
                PnlEnblChanger(3)
                Frame4(3).BringToFront()
            Case "Full closed"
                PnlEnblChanger(4)
                Frame4(4).BringToFront()
        End Select

    End Sub
    ''' <summary>
    ''' Enables only the Frame4 panel whose index equals pnlNo and disables the other four (indices
    ''' 0 to 4); a value outside that range leaves all five disabled.
    ''' </summary>
    Private Sub PnlEnblChanger(ByVal pnlNo As Integer)
        Dim i As Integer
        For i = 0 To 4
            If pnlNo = i Then
                Frame4(i).Enabled = True
            Else
                Frame4(i).Enabled = False
            End If
        Next i
    End Sub

    Private Sub TBar_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TbExit.Click, ScreenCap.Click
        ' Dispatches on the sender control's Name, so both toolbar items share this handler.
        Select Case (sender.Name)
            Case "TbExit"
                Call monitor_end_Click()
            Case "ScreenCap"
                Call GLB15.GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
        End Select
    End Sub

    '//Timer
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' The timer is stopped first so that DoEvents cannot start another tick while this one is
        ' running; every path that continues polling must enable it again.
        Timer1.Enabled = False
        ' If the form is hidden, the tick returns without re-arming the timer, so polling stops
        ' until something enables Timer1 again.
        If Me.Visible = False Then Exit Sub ' Disp tab
        System.Windows.Forms.Application.DoEvents() ' Other process activate
        If Panaterm.IsCloseGoing(Me.Timer1) Then Exit Sub 'Close processing
        If ErrorClose Then Exit Sub

        '//Check comm status
        If com.COM_IsLock Then 'devide work?
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Timer1.Interval = 200
            Timer1.Enabled = True
            Exit Sub
        End If

        '//Get  Input /Output port 
        If GetPort() = False Then ' Connection error
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Timer1.Interval = 10000
            Timer1.Enabled = True
            Exit Sub
        End If

        ' The timer is re-armed before the remaining reads, so a failure in GetSpeed below still
        ' leaves polling active; a multiplier of 3, for example, gives a 600 ms interval.
        Timer1.Interval = 200 * ModTim.TIM_GetJiKanZyouSu()
        Timer1.Enabled = True

        Call DispAlart()

        '//Immediate error information acquisition
        If msd_cmd.MSD_err_mon Then Call display_err()

        '// Get actual speed, torque and numbers of error deviation pulses
        If GetSpeed() = False Then
            LblWork.Text = rm.GetString("FrmAlm_FrmAlm_Timer1_Tick_Kuromaru").ToString
            LblWork.Refresh()
            Exit Sub
        End If
        speed.Text = CStr(speed_mon) & " r/min"
        trq.Text = VB6.Format(trq_mon, "0.0") & " %"
        err_cnt.Text = CStr(err_mon) & " pulse"

        If LblCtrlMode.Visible Then
            ' GLB_CtrlModeName is only indexed for modes 0 to 10; any other value leaves the
            ' previous text showing.
            If GLB_CtrlMode < 11 And GLB_CtrlMode >= 0 Then
                LblCtrlMode.Text = GLB_CtrlModeName(GLB_CtrlMode)
            End If
        End If

        ' Only the selected page's data is requested from the drive, which keeps each tick's
        ' traffic limited to what is visible.
        Select Case Tabstrip1.SelectedTab.Name
            Case "I/O 1", "I/O 2"
                Call DispPort()

            Case "Load", "Pulse"
                '//Command / Feedback pulse amount of movement, load factor, making factor acquisition
                If MSDA_cmd.MSDA_etc_mon(GLB_CmdCnt, GLB_FBCnt, GLB_Load, GLB_Kaisei) Then
                    ' The counts are shown relative to the baselines that the reset buttons set;
                    ' for example GLB_CmdCnt = 1500 with GLB_CmdCnt_Back = 1000 shows "500 pulse".
                    LblCmdCnt.Text = CStr(GLB_CmdCnt - GLB_CmdCnt_Back) & " pulse"
                    LblFBCnt.Text = CStr(GLB_FBCnt - GLB_FBCnt_back) & " pulse"
                    LblLoad.Text = VB6.Format(GLB_Load, "0.0") & " %"
                    LblKaisei.Text = VB6.Format(GLB_Kaisei, "0.0") & " %"
                End If

                '//Reference not undefined coordinates, rotation correctly during compligte flag monitoring
                If MSDA_cmd.MSDA_NotAbsoMon(GLB_NotAbsoPosS) Then
                    LblNotAbsoPosS.Visible = True
                    Label13.Visible = True
                    LblNotAbsoPosS.Text = CStr(GLB_NotAbsoPosS)
                Else
                    LblNotAbsoPosS.Text = ""
                End If

            Case "Absolute encoder"

                '//Absolute status monitoring
                Call MSDA_cmd.MSDA_AbsoMon(GLB_AbsoUse, GLB_AbsoStat, GLB_AbsoPosS, GLB_AbsoPosM)

                'Check type of the scale?
                Dim enc As TypeDefEncoder = UTY_SearchEncoder(GLB_AbsoUse)
                Dim bEnable As Boolean
                LblAbsoType.Text = enc.Name
                bEnable = enc.IsAbso
                ' Encoders whose status is not valid have their status forced to 0, so that a
                ' later DispAbsoStat would draw every bit as clear.
                If enc.StatusValid = False Then GLB_AbsoStat = 0

                LblAbsoType.Visible = bEnable
                LblAbsoTypeMsg.Visible = bEnable
                LblAbsoPosS.Visible = bEnable
                LblAbsoPosSMsg.Visible = bEnable
                LblAbsoPosM.Visible = bEnable
                LblAbsoPosMMsg.Visible = bEnable
                PicAbsoStat.Visible = bEnable
                LblAbsoStatMsg.Visible = bEnable

                ' The clear buttons follow IsAbso, and CmdClr is also hidden unless GLB_MonAbsoClr
                ' is set and the user level is at least 1.
                CmdClr.Enabled = bEnable
                CmdBatClr.Enabled = bEnable
                If enc.IsAbso Then
                    If GLB_MonAbsoClr <> 0 And GLB_UserLevel >= 1 Then
                        CmdClr.Visible = True
                    Else
                        CmdClr.Visible = False
                    End If

                    LblAbsoPosS.Text = CStr(GLB_AbsoPosS)
                    LblAbsoPosM.Text = CStr(GLB_AbsoPosM)
                    Call DispAbsoStat(GLB_AbsoStat)
                End If

            Case "Full closed"

                ' Whether full-closed data applies depends on the current control mode through the
                ' GLB_FullCloseEnable table.
                If GLB_FullCloseEnable(GLB_CtrlMode) Then

                    ' LblExtFBPSum.Enabled stands for the whole label group, so the seven controls
                    ' are switched only when the state actually changes.
                    If LblExtFBPSum.Enabled = False Then
                        LblExtFBPSum.Enabled = True
                        LblExtFBErr.Enabled = True
                        Label15.Enabled = True
                        Label15a.Enabled = True
                        Label15b.Enabled = True
                        Label14.Enabled = True
                        Label11.Enabled = True
                    End If

                    If MSDA_cmd.MSDA_fclose_mon(PVT_SumPulse, PVT_ErrPulse) Then
                        ' The external scale sum is shown relative to PVT_SumPulse_back, while the
                        ' deviation is shown raw.
                        LblExtFBPSum.Text = CStr(PVT_SumPulse - PVT_SumPulse_back) & " pulse"
                        LblExtFBErr.Text = CStr(PVT_ErrPulse) & " pulse"
                    End If

                Else

                    If LblExtFBPSum.Enabled = True Then
                        LblExtFBPSum.Enabled = False
                        LblExtFBErr.Enabled = False
                        Label15.Enabled = False
                        Label15a.Enabled = False
                        Label15b.Enabled = False
                        Label14.Enabled = False
                        Label11.Enabled = False
                    End If

                    ' The readings are blanked once when full-closed mode ends, so stale values
                    ' are not left on screen.
                    If LblExtFBPSum.Text <> "" Then
                        LblExtFBPSum.Text = ""
                        LblExtFBErr.Text = ""
                    End If

                End If

                If MSDA_cmd.MSDA_etc_mon(GLB_CmdCnt, GLB_FBCnt, GLB_Load, GLB_Kaisei) Then
                    ' This label shows the raw command count, not the baseline-adjusted value that
                    ' the Load and Pulse tabs show.
                    LblCmdCnt2.Text = CStr(GLB_CmdCnt) & " pulse"
                End If

        End Select

        LblWork.Text = ""
        LblWork.Refresh()

        Timer1.Interval = 200 * ModTim.TIM_GetJiKanZyouSu()

        ' Switching Enabled off and on again restarts the countdown with the new interval measured
        ' from the end of this tick.
        Timer1.Enabled = False
        Timer1.Enabled = True
    End Sub

    '//Update Axis setting
    Public Sub UpdAxis()

    End Sub

    '//Monitor processing(original, added as necessary)
    Public Function GetSpeed() As Object
        ' Returns 0 by default and otherwise passes through the result of MSDZ_mon; Timer1_Tick
        ' treats a result equal to False as a failure.
        GetSpeed = 0    'Monitoring can be skipped for new instrument

        ' Get actual speed, torque and numbers of error deviation pulses
        If GLB_Protocol = 1 Then Exit Function   '//Compact series can't get speed and load
        GetSpeed = msdZ_cmd.MSDZ_mon

    End Function

    Public Function GetPort() As Object
        Dim result As Object
        'Port monitoring
        Select Case msd_cmd.MSD_io_mon(GLB_InData, GLB_OutData, GLB_CtrlMode, GLB_Stat, GLB_Alart)
            Case -1
                result = True
            Case Else
                result = False
        End Select
        GetPort = result

    End Function

    '// translate from bit number to actual bit pattern
    Public Function bit(ByRef B As Short) As Integer
        Select Case B
            Case 31
                Return Int32.MinValue   '80000000H(minus value)
            Case Else
                Return 2.0 ^ B
        End Select

    End Function

    '//Alart
    Private Sub DispAlart()
        ' Lists the names of the alarm bits that are set among bits 0 to 15 of GLB_Alart, row by
        ' row in the alarm bitmap, and then copies the bitmap to the screen.
        Dim g As Graphics = Graphics.FromImage(PicAlartBitmap)
        Dim normalFont As New Font(CStr(rm.GetObject("SmallFont").name), _
                                     CSng(rm.GetObject("SmallFont").size), _
                                     FontStyle.Regular, _
                                     GraphicsUnit.Point, 128)
        Dim alarmBrush As New System.Drawing.SolidBrush(Color.DarkBlue)
        Dim i, j As Short
        j = 0
        g.Clear(BackColor)
        For i = 0 To 15
            If (GLB_Alart And bit(i)) <> 0 Then
                g.DrawString(GLB_BitName(10, i), normalFont, _
                                alarmBrush, _
                                (VB6.TwipsToPixelsX(0.5)), (j * normalFont.Height))
                ' j counts only the drawn names, so the set alarms stack without gaps; for example
                ' bits 2 and 7 land on rows 0 and 1.
                j = j + 1
            End If
        Next
        alarmBrush.Dispose()
        normalFont.Dispose()
        g.Dispose()
        Call PicAlart_Update()

    End Sub

    '//I/O(digital input/output monitoring)
    Private Sub DispPort()
        ' Draws 16 input names into Picture1Bitmap and 16 output names into Picture2Bitmap,
        ' choosing the high or low name for each bit from its state, and then pushes both bitmaps
        ' to their picture boxes.
        Dim g As Graphics = Graphics.FromImage(Picture1Bitmap)
        Dim g2 As Graphics = Graphics.FromImage(Picture2Bitmap)
        Dim normalFont As New Font(CStr(rm.GetObject("SmallFont").name), _
                                     CSng(rm.GetObject("SmallFont").size), _
                                     FontStyle.Regular, _
                                     GraphicsUnit.Point, 128)
        Dim blackBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim GroupPage As Short
        Dim i As Short

        ' GroupPage offsets the bit numbers, so I/O 1 shows bits 0 to 15 and I/O 2 shows bits 16
        ' to 31.
        Select Case Tabstrip1.SelectedTab.Name
            Case "I/O 1"
                GroupPage = 0
            Case "I/O 2"
                GroupPage = 16
        End Select

        g.Clear(BackColor)
        g2.Clear(BackColor)

        For i = 0 To 15
            ' Rows are 18 pixels apart starting at y = 6; for example i = 2 is drawn at y = 42.
            If (GLB_InData And bit(GroupPage + i)) Then
                g.DrawString(InNameH(GroupPage + i), normalFont, _
                                blackBrush, _
                                    12, (i * (12 + 6) + 6))
            Else
                g.DrawString(InNameL(GroupPage + i), normalFont, _
                                blackBrush, _
                                    12, (i * (12 + 6) + 6))
            End If

            If (GLB_OutData And bit(GroupPage + i)) Then
                g2.DrawString(OutNameH(GroupPage + i), normalFont, _
                                blackBrush, _
                                    12, (i * (12 + 6) + 6))
            Else
                g2.DrawString(OutNameL(GroupPage + i), normalFont, _
                                blackBrush, _
                                    12, (i * (12 + 6) + 6))
            End If
        Next i
        blackBrush.Dispose()
        normalFont.Dispose()
        g.Dispose()
        g2.Dispose()
        Call Picture1_Update()
        Call Picture2_Update()

    End Sub

    '//Absolute encoder status
    Private Sub DispAbsoStat(ByRef Stat As Object)
        ' Draws the high or low name for bits 0 to 15 of GLB_AbsoStat with rows 19 pixels apart
        ' starting at y = 7, then copies the bitmap to PicAbsoStat.
        Dim g As Graphics = Graphics.FromImage(PicAbsoStatBitmap)
        Dim normalFont As New Font(CStr(rm.GetObject("SmallFont").name), _
                                     CSng(rm.GetObject("SmallFont").size), _
                                     FontStyle.Regular, _
                                     GraphicsUnit.Point, 128)

        Dim statBrush As New System.Drawing.SolidBrush(Color.Black)
        Dim i, j As Short
        g.Clear(BackColor)
        For i = 0 To 15
            ' j starts at 0 and rises with i, so it selects the same bit and name index as the row
            ' number.
            If (GLB_AbsoStat And bit(j)) Then
                g.DrawString(GLB_AbsoNameH(j), normalFont, _
                                statBrush, _
                                    12, (i * (12 + 7) + 7))
            Else
                g.DrawString(GLB_AbsoNameL(j), normalFont, _
                                statBrush, _
                                    12, (i * (12 + 7) + 7))
            End If
            j = j + 1
        Next
        statBrush.Dispose()
        normalFont.Dispose()
        g.Dispose()
        Call PicAbsoStat_Update()

    End Sub

    '//Immediate error information acquisition
    Private Sub display_err()
        'Immediate error information acquisition
        LblAlmMsgNow.Text = ""
        ' The label first gets the error number with the undefined text, and that text is replaced
        ' only if GLB_ErrorExplanationMain has an entry with the same No; a non-zero error is
        ' shown in dark red.
        If now_error <> 0 Then
            LblAlmMsgNow.Text = Str(now_error) & " " & rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_Undefined").ToString
            Dim i As Short
            For i = 0 To GLB_ErrorExplanationMain.Length - 1
                If GLB_ErrorExplanationMain(i).No = now_error Then
                    LblAlmMsgNow.Text = Str(now_error) & " " & GLB_ErrorExplanationMain(i).Name
                    Exit For
                End If
            Next
            LblAlmMsgNow.ForeColor = Color.FromArgb(192, 0, 0)
        Else
            ' With no current error, the normal operation text is shown in the standard window
            ' text color.
            LblAlmMsgNow.Text = rm.GetString("FrmAlm_FrmAlm_PicAlmMsgNow_NormalAction").ToString
            LblAlmMsgNow.ForeColor = SystemColors.WindowText
        End If

    End Sub

    '//Redraw functions
    Private Sub PicAlart_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAlart.Paint
        ' Paint events redraw from the cached bitmap, so the content survives being covered or
        ' minimized without polling the drive again.
        Call PicAlart_Update()
    End Sub
    Private Sub PicAlart_Update()
        ' Copies the cached bitmap onto the control through CreateGraphics only while the form is
        ' visible; the Nothing check covers Paint events that arrive before Load has created the
        ' bitmap.
        If Me.Visible Then
            Dim g As Graphics = PicAlart.CreateGraphics
            If PicAlartBitmap Is Nothing = False Then
                g.DrawImage(PicAlartBitmap, 0, 0, PicAlartBitmap.Width, PicAlartBitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub
    Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        Call Picture1_Update()
    End Sub
    Private Sub Picture1_Update()
        If Me.Visible Then
            Dim g As Graphics = Picture1.CreateGraphics
            If Picture1Bitmap Is Nothing = False Then
                ' This copy draws at the bitmap's own size, like the explicit width and height
                ' used in the other _Update routines.
                g.DrawImage(Picture1Bitmap, 0, 0)
            End If
            g.Dispose()
        End If
    End Sub
    Private Sub Picture2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture2.Paint
        Call Picture2_Update()
    End Sub
    Private Sub Picture2_Update()
        If Me.Visible Then
            Dim g As Graphics = Picture2.CreateGraphics
            If Picture2Bitmap Is Nothing = False Then
                g.DrawImage(Picture2Bitmap, 0, 0, Picture2Bitmap.Width, Picture2Bitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub
    Private Sub PicAbsoStat_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PicAbsoStat.Paint
        Call PicAbsoStat_Update()
    End Sub
    Private Sub PicAbsoStat_Update()
        If Me.Visible Then
            Dim g As Graphics = PicAbsoStat.CreateGraphics
            If PicAbsoStatBitmap Is Nothing = False Then
                g.DrawImage(PicAbsoStatBitmap, 0, 0, PicAbsoStatBitmap.Width, PicAbsoStatBitmap.Height)
            End If
            g.Dispose()
        End If
    End Sub

    '//Disabled tooltip (after motor ON)
    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Suppresses a tooltip when its control is disabled; if the associated window is not a
            ' Control, the failed cast is caught and the tooltip shows as usual.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then e.Cancel = True  ' is parental control disabled?
        Catch ex As System.Exception
            ' Do nothing
        End Try
    End Sub

    '// connection abnormal
    Public Sub ConnectError()
        ' Another part of the program can call this to shut the monitor down; the timer is stopped
        ' before Close so that no further tick polls the drive.
        Timer1.Enabled = False
        Close()
    End Sub

    '// reset integrated data
    Public Sub RestPulse()
        ' Zeroes the baselines, so the displayed command, feedback and external scale counts
        ' become the raw totals.
        GLB_CmdCnt_Back = 0
        PVT_SumPulse_back = 0
        GLB_FBCnt_back = 0
    End Sub

    Private Sub Reset2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reset2.Click
        ' Captures the current totals as baselines, so the displayed counts restart from 0 and
        ' grow by whatever accumulates after the click.
        GLB_CmdCnt_Back = GLB_CmdCnt
        PVT_SumPulse_back = PVT_SumPulse
        GLB_FBCnt_back = GLB_FBCnt
    End Sub

    Private Sub reset1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles reset1.Click
        ' Does the same as Reset2_Click, so both reset buttons set the same three baselines.
        GLB_CmdCnt_Back = GLB_CmdCnt
        PVT_SumPulse_back = PVT_SumPulse
        GLB_FBCnt_back = GLB_FBCnt
    End Sub

End Class
End Namespace
