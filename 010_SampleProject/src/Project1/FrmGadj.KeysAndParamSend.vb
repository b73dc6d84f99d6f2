Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class FrmGadj

#Region "イベント（パラメータ画面 FrmPara と同じ操作）"

    ''' <summary>
    ''' Stops the four timers so no tick runs against the closing form. It then detaches the
    ''' File-menu handler that Load attached, so Panaterm's menu stops calling into this form. If
    ''' automatic checking was ticked and the port is open, the device is told to stop checking.
    ''' </summary>
    Private Sub FrmGadj_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Timer1.Enabled Then Timer1.Enabled = False
        If Timer2.Enabled Then Timer2.Enabled = False
        If TimReDisp.Enabled Then TimReDisp.Enabled = False
        If TimScrCap.Enabled Then TimScrCap.Enabled = False
        RemoveHandler Panaterm.MnuFil.DropDownOpening, AddressOf Me.MnuFil_Click
        '自動チェック、応答レベル自動設定の停止
        If ChkAuto.Checked AndAlso com.GLB_Port Then Send_AutoCheckStop()
    End Sub

    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' The timer is turned off before capturing, so each time it is enabled it produces a
        ' single capture.
        TimScrCap.Enabled = False
        ' Passes the form's current size, top, left and window state as they stand at the moment
        ' of the tick.
        GetScreen(Size, Location.Y, Location.X, WindowState)
    End Sub

    Private Sub tbExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbExit.Click
        ' Closing goes through FrmGadj_FormClosed, which shuts down the timers and the automatic
        ' check.
        Me.Close()
    End Sub

    Private Sub cbxExtract_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbxExtract.CheckedChanged
        ' The rebuild takes its extract flags from m_Extract_Para: the ticked rows go there first.
        m_Extract_Para = New List(Of Extract_Para)
        ' The list is rebuilt rather than appended to. Unticked rows drop out, and each ticked row
        ' adds one assortment/number pair.
        For Each d As GridPara In GridData
            If d.Extract Then m_Extract_Para.Add(New Extract_Para(d.assortment, d.no))
        Next
        ' This is the same rebuild call Load makes after reading the settings file.
        GetGridData(-1)
    End Sub

    Private Sub dvgData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvgData.Enter
        ' Nothing in this file turns the update button off again.
        CmdUpdVal.Enabled = True
    End Sub

    Private Sub dvgData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData.KeyDown
        ' Skipped while a send or row-leave write-back is running, so selection moves do not
        ' interleave with it.
        If StopFlg = True Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        ' e.Handled is never set in this handler. The grid still applies its own handling of each
        ' key after this code runs.
        Select Case e.KeyCode
            Case Keys.Left
                ' The first selected row gets its dvgC cell selected. If no row is selected,
                ' nothing changes.
                For i = 0 To dvgData.RowCount - 1
                    With dvgData.Rows(i)
                        If .Selected = True Then
                            .Cells("dvgC").Selected = True
                            Exit Sub
                        End If
                    End With
                Next i
                Exit Sub
            Case Keys.Right
                For i = 0 To dvgData.RowCount - 1
                    With dvgData.Rows(i)
                        If .Selected = True Then
                            .Cells("dvgCMin_Max").Selected = True
                            Exit Sub
                        End If
                    End With
                Next i
                Exit Sub
            Case Keys.Down
                SelectSet()
                Exit Sub
            Case Keys.Up
                SelectSet()
                Exit Sub
            ' Tab falls through to the row loop below. Every other key not listed is left to the
            ' grid.
            Case Keys.Tab
            Case Else
                Exit Sub
        End Select

        ' Only the first selected row is acted on.
        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected = True Then
                If e.Shift = True Then
                    ' Shift+Tab on the first row leaves the grid. On other rows it moves to the
                    ' previous row.
                    If i = 0 Then
                        ' Focus goes back to the previous control. No Exit Sub follows, so the
                        ' loop keeps scanning the remaining rows.
                        Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    Else
                        dvgData.Rows(i - 1).Cells("dvgC").Selected = True
                        Exit Sub
                    End If
                Else
                    ' Tab on the last row moves focus onward and wraps selection to row 0. It then
                    ' reloads GridPoolData from row 0 the same way RowEnter does, so a later
                    ' RowLeave restores the right value.
                    If i = dvgData.RowCount - 1 Then
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        dvgData.Rows(0).Selected = True
                        With dvgData.Rows(0)
                            ' A row with an empty index cell carries no parameter, so 0 is pooled.
                            If .Cells("dvgCIndexNo").Value <> "" Then
                                If IsNumeric(.Cells("dvgCScale").Value) Then
                                    ' Scaled rows pool the raw value. Non-scaled rows map the
                                    ' combo text back to its number.
                                    GridPoolData = GetTruthValue(CDbl(.Cells("dvgCValue").Value), CDbl(.Cells("dvgCScale").Value))
                                Else
                                    GridPoolData = Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment").Value) _
                                                                     , CInt(.Cells("dvgCNo").Value) _
                                                                     , CStr(.Cells("dvgCValue").Value))
                                End If
                            Else
                                GridPoolData = 0
                            End If
                        End With
                    Else
                        ' Tab goes to the next row's Max cell only when that cell is visible.
                        ' Otherwise the loop ends and the grid handles Tab itself.
                        If dvgData.Rows(i + 1).Cells("dvgCMax").Visible = True Then
                            dvgData.Rows(i + 1).Cells("dvgCMax").Selected = True
                            Exit Sub
                        End If
                        Exit For
                    End If
                End If
            End If
        Next i
    End Sub

    Private Sub dvgData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dvgData.KeyPress
        ' Every key is swallowed unless there are rows and the current cell is an editable value
        ' cell. Typing therefore goes through EditBuf, not the grid's own editor.
        If dvgData.RowCount = 0 Then
            e.Handled = True
            Exit Sub
        End If

        If dvgData.CurrentCell.ColumnIndex <> dvgData.Columns("dvgCValue").Index Then
            e.Handled = True
            Exit Sub
        End If

        If dvgData.CurrentCell.ReadOnly = True Then
            e.Handled = True
            Exit Sub
        End If

        Select Case e.KeyChar.ToString
            ' Digits and minus are accepted in any position. The buffer is not checked as a number
            ' here; SendOne skips non-numeric text on scaled rows.
            Case "0" To "9", "-"
                ' 11 characters is enough for "-2147483648", the longest Integer text.
                If Len(EditBuf) < 11 Then EditBuf = EditBuf & e.KeyChar.ToString
                dvgData.CurrentCell.Value = EditBuf
            Case vbBack
                ' Backspace on an empty buffer still writes "" to the cell.
                If Len(EditBuf) > 0 Then EditBuf = Strings.Left(EditBuf, Len(EditBuf) - 1)
                dvgData.CurrentCell.Value = EditBuf
            Case vbCr
                ' StopFlg keeps RowLeave, KeyDown and click handlers from acting while the value
                ' is sent and focus is reset.
                StopFlg = True
                ' SendOne must run first, because it sets EnterRow, which SetFocusPA then reads.
                SendOne()
                SetFocusPA()
                StopFlg = False
                RepaintPA()

                ' After sending, the buffer is cleared and GridPoolData is reloaded from the
                ' stored raw value. A following RowLeave then restores the sent value, not the one
                ' captured on row entry.
                EditBuf = ""
                ' This reads the stored value after CngPmtVal. That is either the value read back
                ' from the device or the value restored after a failed write.
                GridPoolData = GLB_user_data(CInt(dvgData.CurrentRow.Cells("dvgCAssortment").Value) _
                                                 , CInt(dvgData.CurrentRow.Cells("dvgCNo").Value))

            Case vbEscape
                ' Escape puts the stored value back into the cell in its displayed form.
                If IsNumeric(dvgData.CurrentRow.Cells("dvgCScale").Value) Then
                    dvgData.CurrentCell.Value = GetScalingValue(GLB_user_data(CInt(dvgData.CurrentRow.Cells("dvgCAssortment").Value) _
                                                              , CInt(dvgData.CurrentRow.Cells("dvgCNo").Value)), CDbl(dvgData.CurrentRow.Cells("dvgCScale").Value))
                Else
                    dvgData.CurrentCell.Value = Get_CmbItemFromGLB_user_data(CInt(dvgData.CurrentRow.Cells("dvgCAssortment").Value) _
                                                              , CInt(dvgData.CurrentRow.Cells("dvgCNo").Value))
                End If
                EditBuf = ""
        End Select

    End Sub

    ''' <summary>
    ''' Returns False only if an exception is thrown, for example when there is no current cell. The
    ''' KeyDown callers ignore the result.
    ''' </summary>
    Private Function SelectSet() As Boolean

        Dim r As Integer

        SelectSet = True

        Try

            For r = 0 To dvgData.RowCount - 1
                With dvgData.Rows(r)
                    If .Selected = True Then
                        ' Up and Down keep the focus in the Front Protect column if that is where
                        ' it was. From any other column they snap to the value column.
                        If dvgData.Columns(dvgData.CurrentCell.ColumnIndex).Name = "dvgCFrontProtect" Then
                            .Cells("dvgCFrontProtect").Selected = True
                        Else
                            .Cells("dvgCValue").Selected = True
                        End If
                        Exit Function
                    End If
                End With
            Next r

        Catch ex As Exception

            SelectSet = False
        End Try
    End Function

#End Region

#Region "パラメータ送信（FrmPara / FrmDtrDiag と同じ処理）"

    Private Sub RepaintPA()
        If Me.IsDisposed Then Exit Sub
        ' The redraw happens on TimReDisp's tick rather than here, and is skipped once the form is
        ' disposed.
        TimReDisp.Enabled = True    'ディスプレイのリフレッシュ
    End Sub

    '選択行の値を送信
    Private Sub SendOne()
        ' EnterRow records the first selected row, or -1 when none is selected. SetFocusPA later
        ' reselects this row.
        EnterRow = -1
        For r As Integer = 0 To dvgData.RowCount - 1
            If dvgData.Rows(r).Selected Then
                EnterRow = r
                Exit For
            End If
        Next
        If EnterRow = -1 Then Exit Sub
        With dvgData.Rows(EnterRow)
            ' A scaled row whose value cell is not numeric is skipped silently, and nothing is
            ' sent.
            If IsNumeric(.Cells("dvgCScale").Value) Then
                If IsNumeric(.Cells("dvgCValue").Value) Then
                    ' GridPoolData, the value captured for the row before editing, is passed as
                    ' the old value.
                    CngPmtVal(CInt(.Cells("dvgCAssortment").Value), CInt(.Cells("dvgCNo").Value), GetTruthValue(CDbl(.Cells("dvgCValue").Value), CDbl(.Cells("dvgCScale").Value)), GridPoolData)
                End If
            Else
                CngPmtVal(CInt(.Cells("dvgCAssortment").Value), CInt(.Cells("dvgCNo").Value), Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment").Value), CInt(.Cells("dvgCNo").Value), CStr(.Cells("dvgCValue").Value)), GridPoolData)
            End If
        End With
    End Sub

    '送信した行を選択し直す
    Private Sub SetFocusPA()
        If EnterRow < 0 OrElse EnterRow >= dvgData.RowCount Then Exit Sub
        dvgData.Rows(EnterRow).Cells("dvgCValue").Selected = True
    End Sub

    Private Function CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByVal V As Double, ByVal oV As Double) As Boolean
        Dim P1, P2 As Short
        Dim i As Integer

        ' Only the low 8 bits of each index are kept, so 260 becomes 4.
        P1 = (IX And 255)
        P2 = (IY And 255)
        CngPmtVal = False

        ' When online, the current value is read from the device first, as a system parameter or
        ' as a user parameter depending on attribute 8. When offline, the old value oV is put back
        ' into the store as the baseline.
        If com.GLB_Port Then
            If pmt_Renamed.PMT_ChkAtr(P1, P2, 8) = True Then
                MSDA_cmd.MSDA_RecvOneSysPara(P1, P2)
            Else
                MSDA_cmd.MSDA_RecvOnePara(P1, P2)
            End If
        Else
            GLB_user_data(P1, P2) = oV
        End If
        ' If the stored value already equals V, the function returns False and nothing is written.
        If GLB_user_data(P1, P2) <> V Then
            i = GLB_user_data(P1, P2)
            ' For parameters with attribute 384 or 8, the value is not written, yet the function
            ' still returns True.
            If pmt_Renamed.PMT_ChkAtr(P1, P2, 384) = True Then
            ElseIf pmt_Renamed.PMT_ChkAtr(P1, P2, 8) = True Then
            Else
                ' When offline, only the local store is changed, and the function returns True.
                pmt_Renamed.PMT_SetValue(P1, P2, V)
                If com.GLB_Port Then
                    working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                    ' AndAlso means the send is tried only after MSD_check passes. On success the
                    ' value is read back, so the store reflects what the device holds.
                    If msd_cmd.MSD_check(True, GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) AndAlso MSDA_cmd.MSDA_SendOnePara(P1, P2) Then
                        working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                        MSDA_cmd.MSDA_RecvOnePara(P1, P2)
                        working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)
                    Else
                        ' On failure, the value read before the change is put back and False is
                        ' returned.
                        GLB_user_data(P1, P2) = i
                        working(GLB15.rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                        Exit Function
                    End If
                End If
            End If
            CngPmtVal = True
        End If
    End Function

    Private Sub LoadCmb(ByRef Cmb As DataGridViewComboBoxCell, ByVal Item() As String)
        Dim i As Short
        For i = LBound(Item) To UBound(Item)
            ' Items stop at the first empty string, and any entries after it are not added.
            If Item(i) = "" Then Exit For
            Cmb.Items.Add(Item(i))
        Next i
    End Sub

    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        ' CInt rounds half to even. For example, 2.5 / 1 gives 2 and 3.5 / 1 gives 4, while 12.3 /
        ' 0.1 gives 123.
        Return CInt(ScalingValue / Scaling)
    End Function

    Private Function Get_GLB_user_dataFromCmbItem(ByVal IX As Integer, ByVal IY As Integer, ByVal Item As String) As Integer
        Dim loop1 As Short
        ' The result is min_data plus the matching item's position. With min_data -1 and items
        ' "Off" then "On", "On" gives 0. Text that matches no item gives min_data plus the item
        ' count.
        Dim Dat As Integer = GLB_ParaMenu(IX, IY).min_data

        For loop1 = LBound(GLB_ParaMenu(IX, IY).Input) To UBound(GLB_ParaMenu(IX, IY).Input)
            If GLB_ParaMenu(IX, IY).Input(loop1) = Item Then
                Exit For
            End If
            Dat += 1
        Next

        Return Dat
    End Function

    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        ' An empty message leaves the status bar as it is; only the cursor changes.
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    'オートゲインチューニングの説明(PDF)
    Private Sub CmdInfomation_Click()
        ' This opens the same info file whose existence Load checks before enabling the info
        ' button and menu item.
        Panaterm.dsp_pdf(UTY_AppDataFullPath("ini\def\" & GLB_GetInfoFilePath(InfoFile.AutoGainTuning, True)))
    End Sub

#End Region

End Class
End Namespace
