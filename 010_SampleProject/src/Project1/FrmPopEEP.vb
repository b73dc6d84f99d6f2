' Compares the working step table and the 16-bit and 32-bit parameter tables with the copies held
' for the current axis (GLB_axis_no) in the GLB_Pop...InEEP arrays, lists every difference, and
' lets the user write the working values. Exec builds the list and either shows it modally or,
' when nothing differs, finishes at once. CmdOk_Click writes, then calls PopCheckPoint to re-read
' all three copies, so the next comparison starts from the new baseline. Results go back through
' the global GLB_OK. Cancel, OK and ConnectError enable Panaterm.TimFrmPopEEPDisable, and while it
' is enabled Exec returns at once and leaves GLB_OK untouched.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Namespace Project1
Friend Class FrmPopEEP
	Inherits System.Windows.Forms.Form

    Private PVT_ExecOption As String

    Public Sub Exec(ByRef ExecOption As String)
        Dim Lvi As New System.Windows.Forms.ListViewItem
        Dim New_Renamed As String = Nothing
        Dim Old_Renamed As String = Nothing
        Dim i As Short
        Dim Cnt As Short

        GlbPop.GLB_PopStepInEEP.Initialize()

        ' Returning here skips the comparison entirely and leaves GLB_OK at its previous value.
        If Panaterm.TimFrmPopEEPDisable.Enabled = True Then
            Exit Sub
        End If
        PVT_ExecOption = ExecOption

        ' When the communication check fails, GLB_OK becomes 0 and the form closes before any rows
        ' are built.
        If msd_cmd.MSD_check(False, "通信エラー") = False Then
            GLB_OK = 0
            Me.Close()
            Exit Sub
        End If

        ListView1.Columns.Clear()
        ' Widths are fractions of 32ths of the list width: 3, 11, 2, 6 and 6, using 28/32 in all;
        ' a 640-pixel list gives 60, 220, 40, 120 and 120.
        ListView1.Columns.Add(rm.GetString("Type").ToString(), CInt(ListView1.Width / 32 * 3), Windows.Forms.HorizontalAlignment.Left)
        ListView1.Columns.Add(rm.GetString("Title").ToString(), CInt(ListView1.Width / 32 * 11), Windows.Forms.HorizontalAlignment.Left)
        ListView1.Columns.Add(rm.GetString("Number").ToString(), CInt(ListView1.Width / 32 * 2), Windows.Forms.HorizontalAlignment.Center)
        ListView1.Columns.Add(rm.GetString("ChangeBefore").ToString(), CInt(ListView1.Width / 32 * 6), Windows.Forms.HorizontalAlignment.Left)
        ListView1.Columns.Add(rm.GetString("ChangeAfter").ToString(), CInt(ListView1.Width / 32 * 6), Windows.Forms.HorizontalAlignment.Left)

        ListView1.View = Windows.Forms.View.Details
        ListView1.Items.Clear()
        Cnt = 0
        ' Each step row is added only when StepIsChanged finds a field difference; Cnt counts rows
        ' across all three loops.
        For i = 0 To GlbPop.GLB_PopStepCount - 1
            If StepIsChanged(i, Old_Renamed, New_Renamed) Then
                Lvi = ListView1.Items.Add("Step")
                Lvi.SubItems.Add(UTY_Hex2(i))
                Lvi.SubItems.Add(GlbPop.GLB_PopStep(i).Cmt)
                Lvi.SubItems.Add(Old_Renamed)
                Lvi.SubItems.Add(New_Renamed)
                Cnt = Cnt + 1
            End If
        Next i
        For i = 0 To GlbPop.GLB_PopParam16Count - 1
            ' A parameter is listed when its working value differs from the stored copy and
            ' POP_ChkAtr reports neither attribute 256 nor 128 for it; VB's And evaluates all
            ' three tests every time.
            If Not (GlbPop.GLB_PopParam16(i).Value = GlbPop.GLB_PopParam16InEEP(Glb0.GLB_axis_no).PopParam16(i).Value) And ModPop.POP_ChkAtr(i, 256) = False And ModPop.POP_ChkAtr(i, 128) = False Then
                Lvi = ListView1.Items.Add("Prm16")
                Lvi.SubItems.Add(UTY_Hex2(i))
                Lvi.SubItems.Add(GlbPop.GLB_PopParam16(i).Name)
                Lvi.SubItems.Add(Format(GlbPop.GLB_PopParam16InEEP(Glb0.GLB_axis_no).PopParam16(i).Value, "0"))
                Lvi.SubItems.Add(Format(GlbPop.GLB_PopParam16(i).Value, "0"))
                Cnt = Cnt + 1
            End If
        Next i
        For i = 0 To GlbPop.GLB_PopParam32Count - 1
            If Not (GlbPop.GLB_PopParam32(i).Value = GlbPop.GLB_PopParam32InEEP(Glb0.GLB_axis_no).PopParam32(i).Value) And ModPop.POP_ChkAtr32(i, 256) = False And ModPop.POP_ChkAtr32(i, 128) = False Then
                Lvi = ListView1.Items.Add("Prm32")
                Lvi.SubItems.Add(UTY_Hex2(i))
                Lvi.SubItems.Add(GlbPop.GLB_PopParam32(i).Name)
                Lvi.SubItems.Add(Format(GlbPop.GLB_PopParam32InEEP(Glb0.GLB_axis_no).PopParam32(i).Value, "0"))
                Lvi.SubItems.Add(Format(GlbPop.GLB_PopParam32(i).Value, "0"))
                Cnt = Cnt + 1
            End If
        Next i
        ' Cleared before branching, so the check after the confirmation prompt only sees a resume
        ' that was flagged while the prompt was open.
        com.ComResume = False
        ' With differences the form is shown modally, and GLB_OK is then set by whichever button
        ' handler closes it.
        If Cnt <> 0 Then
            ListView1.Visible = True
            ShowDialog()
        Else
            ' With no differences, the "/明示的に書込" option still offers a write after confirmation;
            ' without it GLB_OK is set to &HEA.
            If InStr(ExecOption, "/明示的に書込") Then
                If UTY_Sure(rm.GetString("FrmPopEEP_FrmPopEEP_Exec_NopChange").ToString(), "よろしいですか？") Then
                    If com.ComResume Then
                        If GLB_ComEnable = Glb0.EnumComEnable.UseWifi Then
                            MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                        Else
                            MsgBox(rm.GetString("CommunicationResumeError"))
                        End If
                        GLB_OK = 0
                    Else
                        ' Runs the OK handler directly, so it performs the write and closes the
                        ' form; the Close below then runs on a form already closed.
                        CmdOk_Click(CmdOK, New System.EventArgs())
                    End If
                Else
                    GLB_OK = 0
                End If
            Else
                GLB_OK = &HEA
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Adds Delim only between items: Base "" plus "100" gives "100", then adding "Fast" with " "
    ''' gives "100 Fast".
    ''' </summary>
    Public Sub UTY_CatStr(ByRef Base As String, ByRef Delim As String, ByRef Add_Renamed As String)
        If Base = "" Then
            Base = Add_Renamed
        Else
            Base = Base & Delim & Add_Renamed
        End If
    End Sub

	''' <summary>
	''' Compares Pos, Acc, Blk, Dec, PosMod and Vel of step i against the stored copy for the
	''' current axis. Pos is formatted as a number and the others pass through POP_Name with kinds
	''' 1, 4, 2, 3 and 0. Before and After therefore gain tokens in the same order.
	''' </summary>
	Private Function StepIsChanged(ByRef i As Short, ByRef Before As String, ByRef After As String) As Boolean
		' Reset first because Exec passes the same variables for every step, and stale text would
		' otherwise carry over.
		Before = ""
		After = ""

        If (GlbPop.GLB_PopStep(i).Pos <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Pos)) Then
            UTY_CatStr(Before, " ", VB6.Format((GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Pos), "0"))
            UTY_CatStr(After, " ", VB6.Format(GlbPop.GLB_PopStep(i).Pos, "0"))
        End If

        If (GlbPop.GLB_PopStep(i).Acc <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Acc)) Then
            UTY_CatStr(Before, " ", GlbPop.POP_Name(1, (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Acc)))
            UTY_CatStr(After, " ", GlbPop.POP_Name(1, GlbPop.GLB_PopStep(i).Acc))
        End If

        If (GlbPop.GLB_PopStep(i).Blk <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Blk)) Then
            UTY_CatStr(Before, " ", GlbPop.POP_Name(4, (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Blk)))
            UTY_CatStr(After, " ", GlbPop.POP_Name(4, GlbPop.GLB_PopStep(i).Blk))
        End If

        If (GlbPop.GLB_PopStep(i).Dec <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Dec)) Then
            UTY_CatStr(Before, " ", GlbPop.POP_Name(2, (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Dec)))
            UTY_CatStr(After, " ", GlbPop.POP_Name(2, GlbPop.GLB_PopStep(i).Dec))
        End If
        If (GlbPop.GLB_PopStep(i).PosMod <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).PosMod)) Then
            UTY_CatStr(Before, " ", GlbPop.POP_Name(3, (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).PosMod)))
            UTY_CatStr(After, " ", GlbPop.POP_Name(3, GlbPop.GLB_PopStep(i).PosMod))
        End If

        If (GlbPop.GLB_PopStep(i).Vel <> (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Vel)) Then
            UTY_CatStr(Before, " ", GlbPop.POP_Name(0, (GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep(i).Vel)))
            UTY_CatStr(After, " ", GlbPop.POP_Name(0, GlbPop.GLB_PopStep(i).Vel))
        End If


        ' True when at least one token was appended to Before.
        StepIsChanged = (Before <> "")
    End Function

    ''' <summary>
    ''' Closing with GLB_OK 0 and enabling the timer means later Exec calls return immediately while
    ''' it stays enabled.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        GLB_OK = 0
		Me.Close()
        Panaterm.TimFrmPopEEPDisable.Enabled = True
    End Sub

    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click
        ' On a failed communication check the form stays open and GLB_OK is not changed.
        If msd_cmd.MSD_check(False, "通信エラー") = False Then
            MsgBox(rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_CommunicationFailed").ToString(), MsgBoxStyle.OkOnly, rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEP").ToString())
            Panaterm.UpdStat(rm.GetString("FrmEEP_FrmEEP_CmdOk_Click_WriteEEPFail").ToString())
            Exit Sub
        End If

        If com.ComResume Then
            If GLB_ComEnable = Glb0.EnumComEnable.UseWifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(rm.GetString("CommunicationResumeError"))
            End If
            GLB_OK = 0
        Else
            ' Lock and unlock use the same argument, 64, and bracket both the write and the
            ' re-read of the stored copies.
            Call com.COM_Lock(64)
            Panaterm.UpdStat(rm.GetString("FrmPopEEP_FrmPopEEP_CmdOk_Click_Comp").ToString())
            Call MSDA_cmd.MSDA_PopWriteEEP()
            Panaterm.UpdStat(rm.GetString("FrmPopEEP_FrmPopEEP_CmdOk_Click_Finish").ToString())
            ' The order has no "/未だなら読む", so all three copies are read again regardless of their
            ' Valid flags.
            PopCheckPoint("/強制設定/ALL")
            Call com.COM_UnLock(64)
            ' -1 reports a completed write to the caller, against 0 for cancel or error.
            GLB_OK = -1
        End If
        Me.Close()
        Panaterm.TimFrmPopEEPDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' Refreshes the stored copies from the device without writing anything.
    ''' </summary>
    Private Sub CmdSetBase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSetBase.Click
        PopCheckPoint("/強制設定/ALL")
	End Sub


    'CheckPoint (強制設定)
    Public Sub PopCheckPoint(ByRef Order As String)

        ' With "/未だなら読む" the read is skipped when all three copies are already Valid; any other
        ' order always reads.
        If InStr(Order, "/未だなら読む") Then
            If (GlbPop.GLB_PopParam16InEEP(Glb0.GLB_axis_no).Valid And GlbPop.GLB_PopParam32InEEP(Glb0.GLB_axis_no).Valid And GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).Valid) Then
                Exit Sub
            End If
        End If

        ' A failed check returns before any read, so the Valid flags keep their previous values.
        If msd_cmd.MSD_check(False, "通信エラー") = False Then
            Exit Sub
        End If

        ' The second argument is (Count - 1) \ 8, so 64 entries give 7 and 1 entry gives 0.
        ' Each copy is marked valid only when its receive returned -1 (success).
        GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).Valid = (MSDA_cmd.MSDA_RecvPopStep(0, (GlbPop.GLB_PopStepCount - 1) \ 8, GlbPop.GLB_PopStepInEEP(Glb0.GLB_axis_no).PopStep, rm.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopStep").ToString()) = -1)
        GlbPop.GLB_PopParam16InEEP(Glb0.GLB_axis_no).Valid = (MSDA_cmd.MSDA_RecvPop16(0, (GlbPop.GLB_PopParam16Count - 1) \ 8, GlbPop.GLB_PopParam16InEEP(Glb0.GLB_axis_no).PopParam16, rm.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam16").ToString()) = -1)
        GlbPop.GLB_PopParam32InEEP(Glb0.GLB_axis_no).Valid = (MSDA_cmd.MSDA_RecvPop32(0, (GlbPop.GLB_PopParam32Count - 1) \ 8, GlbPop.GLB_PopParam32InEEP(Glb0.GLB_axis_no).PopParam32, rm.GetString("FrmPopEEP_FrmPopEEP_PopCheckPoint_PopParam32").ToString()) = -1)

    End Sub

    ''' <summary>
    ''' Hides the form if it is still visible when the close completes.
    ''' </summary>
    Private Sub FrmPopEEP_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me.Visible Then
            Me.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Ends the dialog the same way as Cancel: GLB_OK 0, close, and the timer enabled.
    ''' </summary>
    Public Sub ConnectError()
        GLB_OK = 0
        Me.Close()
        Panaterm.TimFrmPopEEPDisable.Enabled = True
    End Sub

    ''' <summary>
    ''' Sets the icon from resources and turns on scrolling only when AutoScrolEnable approves this
    ''' form's name and type.
    ''' </summary>
    Private Sub FrmPopEEP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = rm.GetObject("IcoWELVAREX")
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If
    End Sub
End Class
End Namespace
