' Runs an automatic tuning session from a form. The user sets a level with the slider, and
' StartTuning checks the connection, shows a caution dialog and records the current parameter
' values. It then hands off to StartZ or StartA according to GLB_AutoTuneType. Either start
' routine enables Timer1, and each tick polls through PolingZ or PolingA until the run succeeds,
' fails or is cancelled; every ending releases COM lock 2 and, for type A, the MSDA lock. The
' fields auto_sel, PVT_AutoTuneDone and Timer1 carry state between these steps, and closing the
' form writes through FrmEEP only after a completed type-A run.
Option Explicit On
Namespace Project1
Friend Class FrmAuto
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The level sent to MSDZ_auto, MSDA_AutoTuneStart and MSDA_AutoTuneStat; it is set to 1 on
    ''' load and afterwards follows the slider, whose range is 1 to GLB_AutoMaxRigidity.
    ''' </summary>
    Dim auto_sel As Short
    ''' <summary>
    ''' Becomes True only when PolingA sees status 3, and is reset on load; FormClosed checks it to
    ''' decide whether to write through FrmEEP.
    ''' </summary>
    Dim PVT_AutoTuneDone As Boolean
    ''' <summary>
    ''' Receives a copy of GLB_ParaSource each time CmdZikkou is clicked, before tuning starts.
    ''' </summary>
    Dim ParaSource_Back As Integer = 0


    ''' <summary>
    ''' Returns at once while the form is hidden, so calls made after FormClosed sets Visible to
    ''' False touch neither the controls nor the status bar; working=True disables the controls and
    ''' routes msg to UpdStatFix instead of UpdStat.
    ''' </summary>
    Public Sub SetStatus(ByRef msg As String, ByRef working As Boolean)
        If Me.Visible = False Then Exit Sub
        TbStart.Enabled = Not working
        TbExit.Enabled = Not working
        TbEEP.Enabled = Not working
        CmdZikkou.Enabled = Not working
        SldGouSei.Enabled = Not working
        If working Then
            Panaterm.UpdStatFix(msg)
        Else
            Panaterm.UpdStat(msg)
        End If
    End Sub

    Private Sub CmdEepW_Click()
        Dim emg As Boolean
        emg = True
        If msd_cmd.MSD_check(emg, rm.GetString("FrmAuto_FrmAuto_CmdEepW_Click_Write").ToString) = False Then Exit Sub
        ' The previous enabled state is restored rather than forced to True, so TbEEP stays
        ' disabled if SetStatus disabled it for a running tune.
        Dim eepEnabled As Boolean = TbEEP.Enabled
        TbEEP.Enabled = False
        Dim EEP As FrmEEP
        EEP = New FrmEEP
        EEP.Exec("/USER/明示的に書込", False)
        EEP.Dispose()
        TbEEP.Enabled = eepEnabled
    End Sub


    Private Sub CmdZiKkou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdZikkou.Click
        ParaSource_Back = GLB_ParaSource
        StartTuning()
    End Sub

    ''' <summary>
    ''' Load prepares the controls, shows or hides the seven parameter rows, runs
    ''' ChkeckDataToUserData and then fills the "before" column through DispGainBefor.
    ''' </summary>
    Private Sub FrmAuto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Icon = rm.GetObject("IcoWELVAREX")


        ' 解像度が低い時はスクロールバーを表示
		If AutoScrolEnable(Me.Name, Me.GetType()) = True Then Me.AutoScroll = True

        Dim i As Short


        ' Timer1_Tick stops itself whenever ErrorClose is True, so clearing it here keeps a
        ' leftover value from halting this form's polling.
        ErrorClose = False

        TbStart.Image = ImageList1.Images.Item(0) 'スタート
        TbExit.Image = ImageList1.Images.Item(1) '終了
        TbEEP.Image = ImageList1.Images.Item(2) 'EEPROM

        '汎用方式のメッセージ出力
        msg_out()
        LblMsgGouSei.Text = auto_msg(9)

        SldGouSei.Minimum = 1
        SldGouSei.Maximum = GLB_AutoMaxRigidity

        auto_sel = 1 '剛性
        LblGouSei.Text = auto_sel

        PVT_AutoTuneDone = False
        ' Entries 0 to 6 of GLB_AutoPara map to the three label arrays; a row whose Valid is False
        ' is hidden in all three columns.
        For i = 0 To 6
            LblPara(i).Visible = GLB_AutoPara(i).Valid
            LblParaVal(i).Visible = GLB_AutoPara(i).Valid
            LblParaValAfter(i).Visible = GLB_AutoPara(i).Valid

            LblPara(i).Text = GLB_AutoPara(i).Name
        Next

        Dim EEP As FrmEEP
        EEP = New FrmEEP
        EEP.ChkeckDataToUserData()
        EEP.Dispose()

        DispGainBefor()
    End Sub

    Private Sub auto_end_Click()
        ' StartZ switches to the auto-tuning timeout, so the default is restored before the form
        ' closes.
        Call com.COM_SetTimeOutDefault()
        Me.Close()
    End Sub

    Private Sub FrmAuto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' A run still polling is cancelled first so its locks are released; hiding the form
        ' afterwards makes later SetStatus calls no-ops.
        If Timer1.Enabled Then
            CmdCancel_Click()
            Timer1.Enabled = False
        End If
        Me.Visible = False

        If PVT_AutoTuneDone Then
            'CMDSメモリを書き込む
            Dim EEP As FrmEEP
            EEP = New FrmEEP
            EEP.Exec("/USER/暗黙的に書込", False)
            EEP.Dispose()
        End If
    End Sub


    Private Sub StartZ()
        Dim MSDStatus As Short
        ' A return of 0 means the start was refused; otherwise the auto timeout is set and Timer1
        ' drives PolingZ.
        MSDStatus = msdZ_cmd.MSDZ_auto(auto_sel)
        If MSDStatus = 0 Then
            SetStatus(rm.GetString("AutoTuningFailed").ToString, False)
            MsgBox(rm.GetString("AutoTuningFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("AutoTuning").ToString)
            '開始失敗
            Call com.COM_UnLock(2)
            Exit Sub
        End If
        SetStatus(rm.GetString("InAutoTuning").ToString, True)
        com.COM_SetTimeOutAuto()
        Timer1.Enabled = True
    End Sub

    Private Sub StartA()
        Dim MSDStatus, status, serve As Short

        ' COM lock 2 is taken first, then the MSDA lock; every failure path below releases both,
        ' and they stay held only when polling continues.
        Call com.COM_Lock(2)
        If Not MSDA_cmd.MSDA_Lock(True) Then
            SetStatus(rm.GetString("AutoTuningFailed").ToString, False)
            Call com.COM_UnLock(2)
            Void = MSDA_cmd.MSDA_Lock(False)
            Exit Sub
        End If


        MSDStatus = MSDA_cmd.MSDA_AutoTuneStart(auto_sel, status, serve)

        ' Any nonzero bit in serve counts as failure, and bit &H4 picks the message: serve=6 gives
        ' the ServeOff text, serve=1 gives CantExecute.
        If MSDStatus = 0 Or serve <> 0 Then
            SetStatus(rm.GetString("AutoTuningFailed").ToString, False)
            If serve And &H4 Then
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_ServeOff").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
            Else
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_CantExecute").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
            End If
            Call com.COM_UnLock(2)
            Void = MSDA_cmd.MSDA_Lock(False)
            Exit Sub
        End If

        ' Statuses 0, 2 and 3 are treated as started and polling begins; 5 and every other value
        ' abort with different messages.
        Select Case status
            Case 0, 2, 3
                SetStatus(rm.GetString("InAutoTuning").ToString, True)
                Timer1.Enabled = True
            Case 5
                '完了していない
                SetStatus(rm.GetString("FrmAuto_FrmAuto_StartA_CantExecute").ToString, False)
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_CantUsed").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)

                Call com.COM_UnLock(2)
                Void = MSDA_cmd.MSDA_Lock(False)

            Case Else
                SetStatus(rm.GetString("FrmAuto_FrmAuto_StartA_CantExecute").ToString, False)
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_incomplete").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
                Call com.COM_UnLock(2)
                Void = MSDA_cmd.MSDA_Lock(False)
        End Select
    End Sub

    Private Sub PolingZ()
        Dim d_Complete As Short
        ' A return of 1 means the reply is complete; rcv_buf(0)=0 with no COM_Err(255) is read as
        ' success, and anything else leaves the status at "in tuning" for the next tick.
        d_Complete = RsDmy.PTM_RcvCmd2(PTM, d_axis, d_cmd, d_mode, rcv_buf(0), d_N)
        If d_Complete = 1 Then
            Call com.COM_UnLock(2)
            Void = MSDA_cmd.MSDA_Lock(False)
            ' The timer is stopped before the modal boxes, since a Windows Forms timer keeps
            ' ticking while a message box pumps messages.
            Timer1.Enabled = False
            If rcv_buf(0) = 0 And Not com.COM_Err(CByte(255)) Then 'エラーの時は 0 以外が返る
                MsgBox(rm.GetString("Tuningsucceeded").ToString) '不要か？
            Else
                'エラー
                MsgBox(rm.GetString("TuningFailed").ToString) '不要か？
            End If

            SetStatus(rm.GetString("AutoTuningComp").ToString, False)
            Call com.COM_UnLock(2)
            com.COM_SetTimeOutDefault()
        Else
            SetStatus(rm.GetString("InAutoTuning").ToString, True)
        End If
    End Sub

    Private Sub PolingA()
        Dim MSDStatus, status, serve As Short

        ' The timer is off during the status query and the message boxes, so ticks cannot
        ' re-enter; only statuses 0 and 2 turn it back on.
        Timer1.Enabled = False

        MSDStatus = MSDA_cmd.MSDA_AutoTuneStat(auto_sel, status, serve)
        If MSDStatus = 0 Or serve <> 0 Then
            SetStatus(rm.GetString("AutoTuningFailed").ToString, False)

            If serve And &H4 Then
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_ServeOff").ToString, MsgBoxStyle.OkOnly, rm.GetString("StrError").ToString)
            Else
                MsgBox(rm.GetString("AutoTuningFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("StrError").ToString)
            End If

            Call com.COM_UnLock(2)
            Void = MSDA_cmd.MSDA_Lock(False)
            Exit Sub
        End If

        ' 0 and 2 mean still running, 1 and 4 incomplete, 5 not usable, and 3 finished; each
        ' ending except 0 and 2 releases both locks.
        Select Case status
            Case 0, 2
                Timer1.Enabled = True
            Case 1, 4
                '完了していない
                SetStatus(rm.GetString("AutoTuningFailed").ToString, False)
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_incomplete").ToString, MsgBoxStyle.OkOnly, rm.GetString("StrError").ToString)
                Call com.COM_UnLock(2)
                Void = MSDA_cmd.MSDA_Lock(False)
            Case 5
                SetStatus(rm.GetString("AutoTuningFailed").ToString, False)
                MsgBox(rm.GetString("FrmAuto_FrmAuto_StartA_CantUsed").ToString, MsgBoxStyle.OkOnly, rm.GetString("StrError").ToString)
                Call com.COM_UnLock(2)
                Void = MSDA_cmd.MSDA_Lock(False)

            Case 3

                ' Marking completion here makes FormClosed write the results; DispGainAfter then
                ' fills the "after" column.
                PVT_AutoTuneDone = True

                DispGainAfter()

                SetStatus(rm.GetString("AutoTuningCompleted").ToString, False)

                MsgBox(rm.GetString("TuningCompleted").ToString, MsgBoxStyle.OkOnly, rm.GetString("ActionCompleted").ToString)

                Call com.COM_UnLock(2)
                Void = MSDA_cmd.MSDA_Lock(False)

        End Select

    End Sub

    Private Sub StartTuning()
        ' MSD_check runs both before and after the caution dialog, so a change made while the
        ' dialog was open still stops the start; a held COM lock also refuses.
        If msd_cmd.MSD_check(True, rm.GetString("StartAutoTuning").ToString) = False Then Exit Sub
        If com.COM_IsLock() Then
            MsgBox(rm.GetString("FrmAuto_FrmAuto_StartTuning_CantExecute").ToString, MsgBoxStyle.OkOnly, rm.GetString("AutoTuning").ToString)
            Exit Sub
        End If


        Dim CAUTION As FrmCaution
        CAUTION = New FrmCaution
        If CAUTION.Exec(1) Then
        Else
            CAUTION.Dispose()
            Exit Sub
        End If
        CAUTION.Dispose()
        If msd_cmd.MSD_check(True, rm.GetString("StartAutoTuning").ToString) = False Then Exit Sub


        ' The "before" values are refreshed and the "after" column is blanked, so the two columns
        ' always belong to the same run.
        DispGainBefor()
        ClearGainAfter()
        SetStatus(rm.GetString("StartAutoTuning").ToString, True)

        Select Case GLB_AutoTuneType

            Case EnumAutoType.typeZ
                StartZ()
            Case EnumAutoType.typeA
                StartA()

        End Select


    End Sub

    Public Sub MnuAutoExec_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuAutoExec.Click
        StartTuning()
    End Sub

    Public Sub MnuWriteEEP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuWriteEEP.Click
        CmdEepW_Click()
    End Sub

    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TbExit.Click, TbEEP.Click, TbStart.Click
        ' One handler serves the three toolbar buttons and dispatches on the sender's Name, so
        ' renaming a button breaks its action.
        Select Case sender.Name
            Case "TbExit"
                auto_end_Click()
            Case "TbEEP"
                CmdEepW_Click()
            Case "TbStart"
                StartTuning()

        End Select
    End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Static, so the count survives between ticks and cycles 1, 2 … 10, then 11 resets it to
        ' 0; the progress bar therefore fills and restarts during a long run.
        Static ad As Short

        If ErrorClose Then
            Timer1.Enabled = False
            Exit Sub
        End If

        ad = ad + 1
        If ad > 10 Then
            ad = 0
        End If
        Panaterm.UpdPbar(ad, 10)
        SetStatus(rm.GetString("InAutoTuning").ToString, True)

        Select Case GLB_AutoTuneType

            Case EnumAutoType.typeZ
                PolingZ()
            Case EnumAutoType.typeA
                PolingA()

        End Select

    	' After each poll, an open FrmPara is told to refresh its displayed values.
    	If uty.UTY_IsLoad("FrmPara") Then FrmPara.UpdForRecv(rm.GetString("FrmAuto_FrmAuto_Timer1_Tick_Value").ToString)
    End Sub

    ''' <summary>
    ''' Stops polling, releases COM lock 2 and restores the default timeout; only type A also has an
    ''' MSDA lock to release.
    ''' </summary>
    Private Sub CmdCancel_Click()
        Timer1.Enabled = False
        SetStatus(rm.GetString("AutoTuningInterrupted").ToString, False)
        Call com.COM_UnLock(2)
        Call com.COM_SetTimeOutDefault()
        Select Case GLB_AutoTuneType

            Case EnumAutoType.typeX
            Case EnumAutoType.typeZ

            Case EnumAutoType.typeA
                Void = MSDA_cmd.MSDA_Lock(False)

        End Select

    End Sub

    Private Sub SldGouSei_Change(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SldGouSei.CursorChanged
        ' The Scroll handler forwards here, so both events keep auto_sel and the label equal to
        ' the slider value.
        auto_sel = SldGouSei.Value
        LblGouSei.Text = auto_sel
    End Sub
	
	Private Sub SldGouSei_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SldGouSei.Scroll
		SldGouSei_Change(SldGouSei, New System.EventArgs())
	End Sub

    ''' <summary>
    ''' Only valid rows are blanked, because hidden rows are never filled.
    ''' </summary>
    Private Sub ClearGainAfter()
        Dim i As Short
        For i = 0 To 6
            If GLB_AutoPara(i).Valid Then
                LblParaValAfter(i).Text = ""
            End If
        Next
    End Sub

    Private Sub DispGainAfter()
        Dim i As Short


        '自動調整を行った軸について結果の表示
        If PTM <> 0 Then
            MsgBox(rm.GetString("FrmAuto_FrmAuto_DispGainAfter_Receiving").ToString, , rm.GetString("FrmAuto_FrmAuto_DispGainAfter_Save").ToString)
            pmt_Renamed.PMT_ReadParam()
        End If

        For i = 0 To 6
            If GLB_AutoPara(i).Valid = True Then
                ' No packs a row and a column of GLB_user_data: for example, No=&H0105 reads
                ' GLB_user_data(1, 5).
                LblParaValAfter(i).Text = GLB_user_data(GLB_AutoPara(i).No \ &H100S, GLB_AutoPara(i).No Mod &H100S)
            End If
        Next i
    End Sub

    Private Sub DispGainBefor()
        Dim i As Short

        '自動調整を行った軸について結果の表示
        For i = 0 To 6

            If GLB_AutoPara(i).Valid = True Then
                ' Each valid parameter is fetched first with MSDZ_RecvOnePara, so GLB_user_data
                ' holds the live value before it is displayed.
                msdZ_cmd.MSDZ_RecvOnePara(GLB_AutoPara(i).No)
                LblParaVal(i).Text = GLB_user_data(GLB_AutoPara(i).No \ &H100S, GLB_AutoPara(i).No Mod &H100S)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Draws auto_msg(0) to auto_msg(7) to the right of Image1, 1.4 times the height of a "W"
    ''' apart; ypos starts one step above, so with a height of 20 the lines fall at y=12, 40, 68 and
    ''' so on.
    ''' </summary>
    Private Sub msg_out() '汎用方式のメッセージ出力
        Dim x_axis, ypos As Double
        Dim pg As System.Drawing.Graphics
        ' Drawing on CreateGraphics is not retained, which is why Picture1_Paint calls this again
        ' each time the box is repainted.
        pg = Picture1.CreateGraphics
	    Dim Font1 As System.Drawing.Font
        Font1 = New System.Drawing.Font(CStr(rm.GetObject("MiddleFont").name), CType(rm.GetObject("MiddleFont").size, Single), FontStyle.Regular)
        Dim size As System.Drawing.SizeF
        size = pg.MeasureString("W", Font1)
        x_axis = Image1.Location.X + Image1.Size.Width + size.Width * 0.6
        ypos = size.Height * 0.6 - size.Height * 1.4

        Dim i As Short
        Dim brush1 As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        For i = 0 To 7
            ypos = ypos + size.Height * 1.4 '1.4はYについての行間
            pg.DrawString(auto_msg(i), Font1, brush1, CType(x_axis, Single), CType(ypos, Single))
        Next i
        brush1.Dispose()
        Font1.Dispose()
        pg.Dispose()
    End Sub

    ''' <summary>
    ''' Public refresh: reloads the "before" values and blanks the "after" column, as StartTuning
    ''' does.
    ''' </summary>
    Public Sub UpdAxis()
        DispGainBefor()
        ClearGainAfter()
    End Sub

    Private Sub Picture1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Picture1.Paint
        msg_out()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        'コントロールが使用不可の時ツールチップを表示しない
        Try
            ' Late-bound access to enabled; any exception is swallowed, so a window lacking that
            ' member simply shows its tooltip.
            Dim A As Object = e.AssociatedWindow
            If A.enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closing runs FormClosed, which cancels any polling run and releases its locks.
    ''' </summary>
    Public Sub ConnectError()
        Me.Close()
    End Sub

End Class
End Namespace
