' Handles the result-selection screen's grids and sends a chosen tuning result to the device.
' LoadDataReflect rebuilds the result model fg_result_md from the loaded result table and restores
' the saved conditions onto the controls. Step5_Send_Click_Sub reads the checked dgvStep5 row and,
' online, passes it to SendFitGainParameter. SendFitGainParameter writes values one at a time
' through CngPmtVal, in a fixed order, and sends block values through Send_NotchData and
' SendUpdatePara. The manual grid handlers share manIX and manIY, the last allowed cell. CellEnter
' sets them, CellPainting outlines that cell, and TimReDisp_Tick moves the cursor back to it.
Imports System.Security.Permissions
Imports System.Text
Imports DataGridViewNumericUpDownElements
Namespace Project1
Partial Public Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Makes dgvCSelect a single choice. Checking a row unchecks every other checked row, makes
    ''' those rows editable again, locks the checked row read-only so a click cannot clear it, and
    ''' passes its index to cobCondition_SelectedIndexChanged. Unchecking does nothing, and any
    ''' exception is discarded.
    ''' </summary>
    Private Sub dgvStep5_CellValueChanged( _
    ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) _
    Handles dgvStep5.CellValueChanged
        Try
            With dgvStep5

                If e.ColumnIndex = .Columns("dgvCSelect").Index Then
                    If CBool(.Rows(e.RowIndex).Cells.Item("dgvCSelect").Value) = True Then
                        Dim NowRow As Integer = e.RowIndex
                        Dim chk As Boolean = False
                        For r As Integer = 0 To .RowCount - 1
                            If r <> NowRow Then
                                If CBool(.Rows(r).Cells.Item("dgvCSelect").Value) = True Then
                                    .Rows.Item(r).Cells.Item("dgvCSelect").ReadOnly = False
                                    ' Writing False raises CellValueChanged again for that row,
                                    ' but the nested call fails the True test above and returns,
                                    ' so the handlers do not loop.
                                    .Rows.Item(r).Cells.Item("dgvCSelect").Value = False
                                End If
                            Else
                                .Rows.Item(r).Cells.Item("dgvCSelect").ReadOnly = True
                                chk = True
                            End If
                        Next
                        ' chk is set whenever NowRow is one of the grid's rows, so the condition
                        ' handler runs once per check.
                        If chk = True Then
                            Call cobCondition_SelectedIndexChanged(NowRow)
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Both combo boxes share this handler. The disabled grid works as a guard: a change that
    ''' arrives while the redraw runs finds Enabled False and is ignored.
    ''' </summary>
    Private Sub cobManual_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cobManual_Index.SelectedIndexChanged, cobManual_Ext.SelectedIndexChanged
        If dgvManual.Enabled = True Then
            dgvManual.Enabled = False
            Call ReDispFitGain_Step5Manual()
            dgvManual.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Paints each data cell in two passes. The first pass paints the backgrounds and the outline
    ''' of the cell at (manIX, manIY). The second pass paints the remaining parts on top, so the
    ''' outline never covers the text. Handled stops default painting. Header cells (index -1) and
    ''' passes without Background keep default painting.
    ''' </summary>
    Private Sub dgvManual_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles dgvManual.CellPainting
        If 0 <= e.ColumnIndex AndAlso 0 <= e.RowIndex AndAlso (e.PaintParts And DataGridViewPaintParts.Background) = DataGridViewPaintParts.Background Then
            Dim paintParts As DataGridViewPaintParts = e.PaintParts And (DataGridViewPaintParts.Background Or DataGridViewPaintParts.SelectionBackground)

            e.Paint(e.ClipBounds, paintParts)

            If e.ColumnIndex = Me.manIX AndAlso e.RowIndex = Me.manIY Then
                Dim p As New Pen(m_SelectionLineColor, 1)
                ' Subtracting 2 keeps the 1-pixel outline inside the cell. For a 100 by 20 cell at
                ' x 0, the right edge is drawn at x 98.
                e.Graphics.DrawRectangle(p, e.CellBounds.X, e.CellBounds.Y, e.CellBounds.Width - 2, e.CellBounds.Height - 2)
                p.Dispose()
            End If

            ' Takes the complement of the first pass. With e.PaintParts = All, this leaves border,
            ' content, error icon and focus.
            paintParts = CType(e.PaintParts And (Not paintParts), DataGridViewPaintParts)

            e.Paint(e.ClipBounds, paintParts)
            e.Handled = True
        End If
    End Sub


    ''' <summary>
    ''' A cell whose inherited back colour equals the colour of m_DefStyle, m_VibStyle or
    ''' m_DownStyle may not be chosen, and neither may one whose style lookup throws. Entering a
    ''' cell that may be chosen records it as the new position and can trigger
    ''' MnuFitGainSouShin_Click.
    ''' </summary>
    Private Sub dgvManual_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvManual.CellEnter
        Dim canAdd As Boolean
        Try
            If dgvManual.Rows(e.RowIndex).Cells(e.ColumnIndex).InheritedStyle.BackColor = m_DefStyle.BackColor OrElse dgvManual.Rows(e.RowIndex).Cells(e.ColumnIndex).InheritedStyle.BackColor = m_VibStyle.BackColor OrElse dgvManual.Rows(e.RowIndex).Cells(e.ColumnIndex).InheritedStyle.BackColor = m_DownStyle.BackColor Then
                canAdd = False
            Else
                canAdd = True
                manIX = e.ColumnIndex
                manIY = e.RowIndex
            End If
        Catch ex As Exception
            canAdd = False
        End Try
        If canAdd = False AndAlso manIX >= 0 AndAlso manIY >= 0 Then
            ' The move back is left to the timer, so CurrentCell changes only after this enter
            ' event has finished.
            TimReDisp.Enabled = True
        Else
            ' The menu action runs only when the Step5 row at GLB_FitGain2Step5Count is checked.
            If GLB_FitGain2Step5Count >= 0 AndAlso CBool(dgvStep5.Rows(GLB_FitGain2Step5Count).Cells("dgvCSelect").Value) = True Then
                MnuFitGainSouShin_Click(MnuFitGainSouShin, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The timer fires once per arming because it disables itself first. Before LoadFlg is set,
    ''' nothing moves.
    ''' </summary>
    Private Sub TimReDisp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimReDisp.Tick
        TimReDisp.Enabled = False
        If LoadFlg = True Then
            Try
                If manIX >= 0 And manIY >= 0 Then
                    Me.dgvManual.ClearSelection()

                    Dim r As DataGridViewCell
                    r = dgvManual.Rows(manIY).Cells(manIX)
                    ' Setting CurrentCell raises CellEnter again, this time for the recorded cell.
                    dgvManual.CurrentCell = r
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Only the first tab redraws the Step5 view, never while StopFlg is set, and redraw errors are
    ''' discarded.
    ''' </summary>
    Private Sub tabRecommend_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabRecommend.SelectedIndexChanged
        If StopFlg = False Then
            If tabRecommend.SelectedIndex = 0 Then
                Try
                    Call ReDispFitGain_Step5(False)
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each record Datas(ci) is one flat row of values. It holds IndexCount scaled values, six ext
    ''' values, then the int values, pattern, stabilizing time, over and level. A column beyond the
    ''' record's width gets a default. The loaded rows are converted into fg_result_md, and the
    ''' form's inputs are then restored.
    ''' </summary>
    Private Function LoadDataReflect() As Boolean

        Dim sOther As Double = 1.0 ' Command Format用
        Dim samp_data As New List(Of Integer)
        Dim samp_ext As New List(Of Integer)
        Dim samp_int As New List(Of Integer)
        Dim ri As Integer
        Dim ci As Integer
        Dim ei As Integer
        Dim endIX As Integer
        Dim endIY As Integer
        Dim endEI As Integer
        Dim result_index As Integer
        Dim norm_index As Integer
        Dim plus_index As Integer
        Dim pat_res As Byte

        Dim res_stab_time As Integer
        Dim res_over As Integer
        Dim res_level As Integer

        '-----------------------------------------------------------------------------
        'reflect recsult 
        '-----------------------------------------------------------------------------

        endIX = GLB_Load_FG_COND.IndexCount - 1
        ' Worked layout with IndexCount 10 and SAVEPARA.Count 20. Data uses columns 0 to 9, ext
        ' uses 10 to 15 (norm_index 15), and int uses 16 to 29 (plus_index 29). Pattern is column
        ' 30, stabilizing time 31, over 32 and level 33.
        norm_index = endIX + 6
        plus_index = endIX + GLB_Load_FG_SAVEPARA.Count
        result_index = GLB_Load_FG_DATARES.Count - 1
        endIY = 0
        endEI = 0


        'Ver1.1.0.0
        If 0 <= result_index Then
            ' The width of the first record of the first result row sets endEI for every record. A
            ' shorter record makes an index throw, and the Catch below drops only that record.
            endIY = GLB_Load_FG_DATARES(0).Datas.Count - 1
            If 0 <= endIY Then
                endEI = GLB_Load_FG_DATARES(0).Datas(0).Count - 1
            End If
        End If


        ' A new model replaces the old one on every call, so earlier at_list entries are dropped.
        fg_result_md = New FitGainExe2(GLB_Load_FG_COND.INP, endIY, _
                                       GLB_Load_FG_COND.IniRig, _
                                       GLB_Load_FG_COND.Level, _
                                       GLB_Load_FG_COND.IniMode, 1, 1000, 1, False)

        For ri = 0 To result_index
            For ci = 0 To endIY
                Try
                    samp_data.Clear()
                    samp_ext.Clear()
                    samp_int.Clear()
                    res_stab_time = -1

                    For ei = 0 To endIX
                        If ei <= endEI Then
                            If ei <= GLB_RealtimeAutoTuningCommandFormatCount - 1 Then
                                ' The loaded value is divided by the command format scale. With
                                ' scale 0.1, a stored 25 becomes 250. CInt rounds halves to even,
                                ' so 2.5 becomes 2.
                                sOther = GLB_RealtimeAutoTuningCommandFormat(ei).Scale
                            Else
                                sOther = 1.0
                            End If

                            samp_data.Add(CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei) / sOther))
                        Else
                            samp_data.Add(0)
                        End If
                    Next

                    For ei = endIX + 1 To norm_index
                        If ei <= endEI Then
                            samp_ext.Add(CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei)))
                        Else
                            samp_ext.Add(0)
                        End If
                    Next

                    For ei = norm_index + 1 To plus_index
                        If ei <= endEI Then
                            samp_int.Add(CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei)))
                        Else
                            samp_int.Add(0)
                        End If
                    Next

                    ' When a column is absent, the defaults are: pattern 1, stabilizing time 0,
                    ' over equal to GLB_Load_FG_COND.INP, and level 2000.
                    ei = plus_index + 1
                    If ei <= endEI Then
                        pat_res = CByte(GLB_Load_FG_DATARES(ri).Datas(ci)(ei))
                    Else
                        pat_res = 1
                    End If

                    ei += 1
                    If ei <= endEI Then
                        res_stab_time = CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei))
                    Else
                        res_stab_time = 0
                    End If

                    ei += 1
                    If ei <= endEI Then
                        res_over = CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei))
                    Else
                        res_over = GLB_Load_FG_COND.INP
                    End If

                    ei += 1
                    If ei <= endEI Then
                        res_level = CInt(GLB_Load_FG_DATARES(ri).Datas(ci)(ei))
                    Else
                        res_level = 2000
                    End If

                    fg_result_md.AddData(samp_data.ToArray, samp_ext.ToArray, samp_int.ToArray, _
                                         pat_res, res_stab_time, ri, res_over, res_level)
                Catch ex As Exception
                End Try
            Next
        Next

        ' Controls of a disposed form cannot be updated, so in that case only the model is
        ' rebuilt.
        If Me.IsDisposed = False Then

            ' Conditions are restored only when the saved count equals GLB_FitGain2Step5Count, and
            ' then from the last entry. A count of 3 uses index 2. All four filter rows get their
            ' saved values in Tag.
            If GLB_Load_FG_EXTCOND.Count = GLB_FitGain2Step5Count Then
                ci = GLB_FitGain2Step5Count - 1
                For idx As Integer = 0 To 3
                    cob_Index(idx).Tag = dgv_Index_Header(GLB_Load_FG_EXTCOND(ci).Datalist(idx).Index)
                    cob_Ext(idx).Tag = GLB_FitGainCombo1(GLB_Load_FG_EXTCOND(ci).Datalist(idx).Ext)
                    cob_Sort(idx).Tag = GLB_FitGainCombo2(GLB_Load_FG_EXTCOND(ci).Datalist(idx).Sort)
                    nud_LimVal(idx).Tag = GLB_Load_FG_EXTCOND(ci).Datalist(idx).RestVal
                    cob_LimCond(idx).Tag = GLB_FitGainCombo3(GLB_Load_FG_EXTCOND(ci).Datalist(idx).RestCond)
                Next
            End If


            ' A negative saved value leaves the current input alone. Text is set along with Value
            ' so the displayed text matches at once.
            If GLB_Load_FG_COND.StabTime >= 0 Then
                nud_Time.Value = GLB_Load_FG_COND.StabTime
                nud_Time.Text = CStr(GLB_Load_FG_COND.StabTime)
            End If

            If GLB_Load_FG_COND.Over >= 0 Then
                nud_Over.Value = GLB_Load_FG_COND.Over
                nud_Over.Text = CStr(GLB_Load_FG_COND.Over)
            End If

            Dim inLvl As Integer = GLB_Load_FG_COND.InputLevel
            ' Called directly with Nothing arguments so the restored values take effect.
            Call nud_ValueChanged(Nothing, Nothing)

            SelectMode = GLB_Load_FG_COND.IniMode

            ' rgList gets a rigidity each time the value changes in at_list order, so rigidities
            ' 5,5,6,5 give 5,6,5. rsList holds the responses of the first run only: rigidities
            ' 5,5,6 with responses 10,20,10 give 10,20.
            rgList = New List(Of Integer)
            rsList = New List(Of Integer)
            Dim oldrg As Integer = -1
            For Each it As FitGainChk2 In fg_result_md.at_list
                If oldrg <> it.at_rigidity Then
                    oldrg = it.at_rigidity
                    rgList.Add(oldrg)
                End If
                If rgList.Count = 1 Then
                    rsList.Add(it.at_response)
                End If
            Next

            Call ReDispFitGain_Step5Manual_Initialize()
            Call ReDispFitGain_Step5Manual()

            Call SetText_TrialSetting()
            Call ManualSettingDisp(fg_choice_md_List.Count)

        End If

        LoadDataReflect = False

    End Function


    ''' <summary>
    ''' Offline, the checked row is only remembered. Online, a selection that differs from the last
    ''' one sent is confirmed and sent. Online, the result is whether the form's current rigidity
    ''' and response equal the selection.
    ''' </summary>
    Private Function Step5_Send_Click_Sub() As Boolean

        Step5_Send_Click_Sub = False

        Dim ret As Boolean = True

        Dim msg As String

        Dim sel_rigidity As Integer = -1
        Dim sel_mode As Integer = -1
        Dim sel_response As Integer = -1

        Dim res_col As Double = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        ' Static locals keep the last sent or recorded selection across calls. Their start value
        ' of -1 makes the first online selection always count as changed.
        Static fg_rigidity As Integer = -1
        Static fg_mode As Integer = -1
        Static fg_response As Integer = -1

        With dgvStep5
            For i As Integer = 0 To .RowCount - 1
                If CBool(.Rows(i).Cells("dgvCSelect").Value) = True Then
                    sel_rigidity = CInt(.Rows(i).Cells("dgvCRigidity").Value)
                    sel_mode = CInt(.Rows(i).Cells("dgvCMode").Value)
                    ' The pattern cell holds the response times the scale; dividing and rounding
                    ' gives the raw value. Example: scale 0.5 and cell 10 give 20. The message
                    ' multiplies it back.
                    sel_response = CInt(Math.Round(.Rows(i).Cells("dgvCPattern").Value / res_col))
                    Exit For
                End If
            Next
        End With

        ' If no row is checked, the -1 values fail this test, as does a set StopFlg, and the
        ' function returns True.
        If sel_rigidity >= 0 And sel_mode >= 0 And sel_response >= 0 And StopFlg = False Then
            If fOnline = False Then
                fg_rigidity = sel_rigidity
                fg_mode = sel_mode
                fg_response = sel_response
            Else
                ' ComResume is cleared before the dialog. If it is True afterwards, the function
                ' leaves with the False set at its start.
                com.ComResume = False
                If sel_rigidity <> fg_rigidity Or sel_mode <> fg_mode Or sel_response <> fg_response Then

                    msg = Replace(rm.GetString("FrmFitGain2_EEP_Kakunin"), "%RIGIDITY%", CStr(sel_rigidity))
                    msg = Replace(msg, "%RESPONSE%", CStr(sel_response * res_col))
                    ret = uty.UTY_Sure(msg, "よろしいですか？")
                Else
                    ret = False
                End If
                If com.ComResume = True Then
                    Exit Function
                End If

                If ret = True Then
                    Call SendFitGainParameter(sel_rigidity, sel_mode, sel_response)
                    fg_rigidity = sel_rigidity
                    fg_mode = sel_mode
                    fg_response = sel_response
                End If

                ' This overwrites ret whatever the dialog answer was, so an unchanged selection
                ' still returns True when the form already matches it.
                ret = (Me(FG.Step1.Rigidity) = sel_rigidity And Me(FG.Step1.Response) = sel_response)
            End If
        End If
        Step5_Send_Click_Sub = ret

    End Function

    ''' <summary>
    ''' The old rigidity is read before anything is written. The parameter at Step1(4) is written
    ''' first, as 1.0 when mode is 0, otherwise as the mode value. Notch data goes before a raise in
    ''' rigidity and after a lowering. Parameters of kind ED are then reset to their def values, the
    ''' response is written, and a mode of 0 is written last. After that, the chosen result's block
    ''' values are sent and the parameters are read back.
    ''' </summary>
    Private Sub SendFitGainParameter(ByVal rigidity As Integer, ByVal mode As Integer, ByVal response As Integer)

        Dim sel_index As Integer
        Dim ocrigid As Integer
        Dim oc_norm As Integer

        fg_result_md.Holding(55)

        ocrigid = Me(FG.Step1.Rigidity)           '旧剛性設定

        If mode = 0 Then

            Call CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, 1.0, _
                           GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))

        Else

            Call CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, mode, _
                         GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))

        End If

        d_rg = rigidity
        d_md = mode
        d_rp = response


        ' d_rg, d_md and d_rp are set just before this search. If no entry is found, the index is
        ' -1 and neither block sender transmits anything.
        sel_index = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_response)

        If rigidity >= ocrigid Then
            Call Send_NotchData(sel_index)
        End If

        Call CngPmtVal(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no, rigidity, _
                       ocrigid)

        If rigidity < ocrigid Then
            Call Send_NotchData(sel_index)
        End If

        oc_norm = 0
        For i As Integer = 0 To GLB_FitGain2ParameterCount - 1
            With GLB_FitGain2Parameter(i)
                If .Kind = "ED" Then
                    Call CngPmtVal(.assortment, .no, .def, _
                    GLB_user_data(.assortment, .no))
                    oc_norm += 1
                End If
            End With
        Next
        Call CngPmtVal(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no, response, _
                       GLB_user_data(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no))

        If mode = 0 Then
            Call CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, mode, _
                           GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))
        End If

        Call SendUpdatePara(sel_index)

        Call RecvParameter()

    End Sub

    ''' <summary>
    ''' Parameters flagged recv with kind NF, NW or ND are taken in table order, and the i-th gets
    ''' the i-th notch value of the chosen result. If there are fewer notch values, the extra
    ''' parameters keep their old user data but are still sent. Everything goes out in one call.
    ''' </summary>
    Public Sub Send_NotchData(ByVal sel_index As Integer)

        Dim SelectedPara As New List(Of Para)()
        Dim FG_p As New Para

        For i As Integer = 0 To GLB_FitGain2ParameterCount - 1
            If GLB_FitGain2Parameter(i).recv = True Then
                Select Case GLB_FitGain2Parameter(i).Kind
                    Case "NF", "NW", "ND"
                        FG_p.assortment = CStr(GLB_FitGain2Parameter(i).assortment)
                        FG_p.no = CStr(GLB_FitGain2Parameter(i).no)
                        SelectedPara.Add(FG_p)
                End Select
            End If
        Next

        If sel_index < 0 Then Exit Sub
        ' Clone copies the Integer array, so storing values does not touch the model.
        Dim in_notch As Integer() = CType(fg_result_md.at_list(sel_index).dataNotch.notch.Clone, Integer())

        For i As Integer = 0 To SelectedPara.Count - 1
            Try
                GLB_user_data(CInt(SelectedPara(i).assortment), CInt(SelectedPara(i).no)) = in_notch(i)
            Catch ex As Exception
            End Try
        Next

        Call MSDA_cmd.MSDA_SendUserPara(SelectedPara.ToArray)

    End Sub


    ''' <summary>
    ''' The values come from the last row of dataNotch.para, and update parameter pid takes column
    ''' pid. The Finally adds each parameter even when its lookup fails, so every update parameter
    ''' is sent.
    ''' </summary>
    Private Sub SendUpdatePara(ByVal sel_index As Integer)

        If sel_index >= 0 Then
            Dim in_res As FitGainChk2 = fg_result_md.at_list(sel_index)

            Dim UPParaList As New List(Of Para)()
            Dim FG_p As New Para()

            Dim ip As Integer = in_res.dataNotch.para.Count - 1
            For pid As Integer = 0 To GLB_FG_UpdateParaCount - 1

                Try
                    FG_p.assortment = CStr(GLB_FG_UpdatePara(pid).Assortment)
                    FG_p.no = CStr(GLB_FG_UpdatePara(pid).No)

                    GLB_user_data(CInt(FG_p.assortment), CInt(FG_p.no)) = in_res.dataNotch.para(ip)(pid)
                Catch ex As Exception
                Finally
                    UPParaList.Add(FG_p)
                End Try
            Next
            ' Afterwards, only the local user data of the Step1(4) parameter is set to 0.
            GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no) = 0

            Dim sendQue As New List(Of Para)()
            Dim p_end As Integer = UPParaList.Count - 1

            For j As Integer = 0 To p_end
                sendQue.Add(UPParaList(j))
                ' Sends and reads back in batches of at most 8. For example, 19 parameters go as
                ' 8, 8 and 3.
                If sendQue.Count = 8 OrElse j = p_end Then
                    MSDA_cmd.MSDA_SendUserPara(sendQue.ToArray)
                    MSDA_cmd.MSDA_RecvUserPara(sendQue.ToArray, True)
                    sendQue.Clear()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the current value first: online from the device, with a system read when attribute
    ''' 8 is set, and offline by copying oV. Next, V is clamped to the menu's min and max. Only a
    ''' changed value is written locally and sent, and a failure restores the saved value.
    ''' </summary>
    Private Sub CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByRef V As Double, ByRef oV As Double)
        '------------------------------------------------------------------------------------------------------------------------------
        '   機能概要：パラメータ値が更新時処理
        '------------------------------------------------------------------------------------------------------------------------------
        Dim stmp As String
        Dim sv As Integer

        If com.GLB_Port <> 0 Then
            If pmt_Renamed.PMT_ChkAtr(IX, IY, 8) = True Then
                Call MSDA_cmd.MSDA_RecvOneSysPara(IX, IY)
            Else
                Call MSDA_cmd.MSDA_RecvOnePara(IX, IY)
            End If
        Else
            GLB_user_data(IX, IY) = oV
        End If

        If V < GLB_ParaMenu(IX, IY).min_data Then
            V = GLB_ParaMenu(IX, IY).min_data
        ElseIf V > GLB_ParaMenu(IX, IY).max_data Then
            V = GLB_ParaMenu(IX, IY).max_data
        End If

        If GLB_user_data(IX, IY) <> V Then
            ' The saved value passes through CInt, so a value of 2.6 is restored as 3.
            sv = CInt(GLB_user_data(IX, IY))    'Userデータ値保存

            ' Parameters with attribute 384 or attribute 8 are not written here.
            If pmt_Renamed.PMT_ChkAtr(IX, IY, 384) = True Then
            ElseIf pmt_Renamed.PMT_ChkAtr(IX, IY, 8) = True Then
            Else
                'フィットゲイン以外のセルの場合はユーザーデータに反映

                GLB_user_data(IX, IY) = V

                If com.GLB_Port <> 0 Then
                    stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString
                    Call working(stmp, True)
                    stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString
                    ' Nothing is sent unless MSD_check passes. Otherwise the old value is restored
                    ' and the failure message is shown.
                    If msd_cmd.MSD_check(True, stmp) = True Then
                        If MSDA_cmd.MSDA_SendOnePara(IX, IY) = True Then
                            stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString
                            Call working(stmp, True)
                            ' After a successful send, the value is read back so the user data
                            ' shows what the device holds.
                            Call MSDA_cmd.MSDA_RecvOnePara(IX, IY)
                            stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString
                            Call working(stmp, False)
                            Exit Sub
                        Else
                            GLB_user_data(IX, IY) = sv
                            stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                            Call working(stmp, False)               '応答受信失敗または、MSD1の応答が正常でない場合
                            Exit Sub
                        End If
                    Else
                        '通信失敗
                        GLB_user_data(IX, IY) = sv
                        stmp = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                        Call working(stmp, False)           '応答受信失敗または、MSD1の応答が正常でない場合
                        Exit Sub
                    End If
                End If

            End If

        End If

    End Sub
End Class
End Namespace
