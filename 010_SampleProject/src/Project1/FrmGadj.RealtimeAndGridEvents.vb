' Drives the parameter grid of the adjustment form and its realtime data exchange. TimReDisp_Tick
' copies GLB_user_data into the grid. RowEnter caches the selected row's raw value in
' GridPoolData, and RowLeave (also reached through CellLeave) writes the cell back into
' GLB_user_data, with StopFlg blocking re-entry. Timer1 rebuilds the Paras_Gadj request list on
' every tick, sends it with MSDA_AutoTuning, feeds frequency commands to DampingFreqAutoSet and
' stores per-trial measurement rows. Timer2 runs ReDispGadj, gives way while Timer1.Tag is set,
' and skips one tick after its own Tag is set.
#Region "Imports"

Imports Microsoft.VisualBasic.FileIO

#End Region


Namespace Project1
Partial Friend Class FrmGadj
    Inherits Form

#Region "Implements: Realtime Adjustment"

    ''' <summary>
    ''' One-shot refresh of the grid from GLB_user_data. A numeric scale cell means a scaled numeric
    ''' value; anything else means an item from the parameter's Input list.
    ''' </summary>
    Private Sub TimReDisp_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimReDisp.Tick
        ' The timer disables itself first, so nothing here re-arms it. When StopFlg is set or
        ' LoadFlg is clear the sub exits before the Try, so the Finally step that re-enables the
        ' grid does not run either.
        TimReDisp.Enabled = False

        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        Try
            With dvgData
                For RowX As Integer = 0 To .RowCount - 1
                    With .Rows(RowX)
                        If IsNumeric(.Cells("dvgCScale").Value) Then
                            ' The raw value is passed to fRound with the row's Min and Max before
                            ' GetScalingValue converts it to display units.
                            .Cells("dvgCValue").Value = GetScalingValue(uty.fRound(GLB_user_data(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value), .Cells("dvgCMin").Value, .Cells("dvgCMax").Value), .Cells("dvgCScale").Value)
                        Else
                            ' Rows with a non-numeric scale show combo text, chosen by offsetting
                            ' the raw value by min_data.
                            .Cells("dvgCValue").Value = Get_CmbItemFromGLB_user_data(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value)
                        End If

                    End With
                Next
            End With

            dvgData.Refresh()
        Catch ex As Exception
            ' 8/16 add start
        Finally
            ' Restores a grid left disabled elsewhere: it re-enables it, reselects EnterRow and
            ' reruns SelectSet. This happens only when rows exist and EnterRow is not negative.
            If dvgData.Enabled = False And dvgData.RowCount > 0 AndAlso EnterRow >= 0 Then
                dvgData.Enabled = True
                dvgData.Rows(EnterRow).Selected = True
                SelectSet()
            End If

            dvgData.Focus()
            ' add end
        End Try
    End Sub

    ''' <summary>
    ''' Maps a stored raw value to its display text. The index is the value minus min_data, so with
    ''' min_data 1 and a value of 3 the result is Input(2).
    ''' </summary>
    Private Function Get_CmbItemFromGLB_user_data(ByVal IX As Integer, ByVal IY As Integer) As String

        ' Any index outside the Input bounds falls back to Input(0) instead of throwing.
        Dim data As Integer = GLB_user_data(IX, IY) - GLB_ParaMenu(IX, IY).min_data
        If LBound(GLB_ParaMenu(IX, IY).Input) <= data And UBound(GLB_ParaMenu(IX, IY).Input) >= data Then
            Get_CmbItemFromGLB_user_data = GLB_ParaMenu(IX, IY).Input(data)
        Else
            Get_CmbItemFromGLB_user_data = GLB_ParaMenu(IX, IY).Input(0)
        End If

    End Function

    ''' <summary>
    ''' Same mapping as Get_CmbItemFromGLB_user_data, but it takes the value cached in GridPoolData
    ''' instead of reading GLB_user_data.
    ''' </summary>
    Private Function Get_CmbItemFromGridPoolData(ByVal IX As Integer, ByVal IY As Integer, ByVal PoolData As Double) As String

        ' Storing the Double difference in a Short rounds it to the nearest whole number; a value
        ' of 2.5 gives 2 under round-half-to-even.
        Dim data As Short = PoolData - GLB_ParaMenu(IX, IY).min_data

        If LBound(GLB_ParaMenu(IX, IY).Input) <= data And UBound(GLB_ParaMenu(IX, IY).Input) >= data Then
            Get_CmbItemFromGridPoolData = GLB_ParaMenu(IX, IY).Input(data)
        Else
            Get_CmbItemFromGridPoolData = GLB_ParaMenu(IX, IY).Input(0)
        End If

    End Function

    Private Sub dvgData_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dvgData.CellMouseClick
        If StopFlg Then Exit Sub

        '本タイミングで'CellLeave'発生しないため、処理を追加
        SelectSet()
    End Sub

    ''' <summary>
    ''' Caches the selected row's raw value in GridPoolData so that RowLeave can restore it. It
    ''' finds the row by scanning for Selected, not by e.RowIndex.
    ''' </summary>
    Private Sub dvgData_RowEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dvgData.RowEnter

        With dvgData
            For RowX As Integer = 0 To .RowCount - 1
                With .Rows(RowX)

                    If .Selected Then

                        If (.Cells("dvgCIndexNo").Value <> "") Then
                            If IsNumeric(.Cells("dvgCScale").Value) Then
                                ' GetTruthValue turns the displayed, scaled value back into a raw
                                ' value; combo rows go through Get_GLB_user_dataFromCmbItem.
                                GridPoolData = GetTruthValue(.Cells("dvgCValue").Value, .Cells("dvgCScale").Value)
                            Else
                                GridPoolData = Get_GLB_user_dataFromCmbItem(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value, .Cells("dvgCValue").Value)
                            End If
                        Else
                            ' Rows with a blank index cell cache 0.
                            GridPoolData = 0
                        End If


                        Exit For
                    End If
                End With

            Next
        End With
        ' Clearing EditBuf starts every row with an empty edit buffer.
        EditBuf = ""
    End Sub

    ''' <summary>
    ''' Writes the current row back to GLB_user_data. The value cell is first reset from
    ''' GridPoolData, and then its EditedFormattedValue is converted and stored.
    ''' </summary>
    Private Sub dvgData_RowLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dvgData.RowLeave
        Dim i As Integer, FlgSet As Boolean

        ' Leaving the row by clicking CmdUpdVal skips the write-back here.
        If Me.ActiveControl Is Nothing Then Exit Sub
        If Me.ActiveControl.Name = "CmdUpdVal" Then
            Exit Sub
        End If

        If dvgData.CurrentRow Is Nothing Then Exit Sub

        ' StopFlg makes nested calls, such as the one coming through CellLeave, return at once. It
        ' is cleared again after the Finally block.
        If StopFlg Then Exit Sub

        StopFlg = True

        Try
            FlgSet = False
            With dvgData
                For i = 0 To .RowCount - 1
                    With .Rows(i)
                        If dvgData.CurrentRow.Index = i Then
                            If (.Cells("dvgCIndexNo").Value = "") Then
                                FlgSet = True
                                Exit For
                            End If

                            ' The display value is rebuilt from the raw value cached at RowEnter,
                            ' using the same scale-or-combo choice as TimReDisp_Tick.
                            If IsNumeric(.Cells("dvgCScale").Value) Then
                                ' 8/16 change start
                                .Cells("dvgCValue").Value = GetScalingValue(GridPoolData, .Cells("dvgCScale").Value)
                                ' 8/16 change end
                            Else
                                ' 8/16 change start
                                .Cells("dvgCValue").Value = Get_CmbItemFromGridPoolData(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value, GridPoolData)
                                ' 8/16 change end
                            End If
                            FlgSet = True
                            Exit For
                        End If
                    End With
                Next
            End With
        Catch ex As Exception
            ' 8/16 add start
        Finally
            ' If the value cell is in edit mode, RefreshEdit reloads the editor from the value
            ' just set. EditedFormattedValue below then reads that value.
            If dvgData.CurrentRow.Cells("dvgCValue").IsInEditMode Then
                If FlgSet Then
                    dvgData.RefreshEdit() ' 8/16 add end
                End If
            End If

            ' i still holds the row index at which the loop above exited.
            With dvgData.Rows(i)

                If (.Cells("dvgCIndexNo").Value <> "") Then
                    If IsNumeric(.Cells("dvgCScale").Value) Then
                        ' The scaled text is converted back to raw units with GetTruthValue before
                        ' it is stored.
                        GLB_user_data(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value) = GetTruthValue(.Cells("dvgCValue").EditedFormattedValue, .Cells("dvgCScale").Value)
                    Else
                        GLB_user_data(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value) = Get_GLB_user_dataFromCmbItem(.Cells("dvgCAssortment").Value, .Cells("dvgCNo").Value, .Cells("dvgCValue").EditedFormattedValue)
                    End If
                End If
            End With
        End Try

        StopFlg = False
    End Sub

    ''' <summary>
    ''' Only leaving the value column triggers the row write-back; leaving other cells does nothing
    ''' here.
    ''' </summary>
    Private Sub dvgData_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles dvgData.CellLeave
        '1 9/7 ADD　ST　二重処理防止
        With dvgData
            If .CurrentCell IsNot Nothing Then
                If .CurrentCell.ColumnIndex = .Columns("dvgCValue").Index Then
                    dvgData_RowLeave(sender, e)
                End If
            End If
        End With
        '1 9/7 ADD　ED　二重処理防止
    End Sub

    ''' <summary>
    ''' Commits a change in the Extract column as soon as it becomes dirty. This makes
    ''' CellValueChanged fire without the user leaving the cell.
    ''' </summary>
    Private Sub dvgData_CurrentCellDirtyStateChange(ByVal sender As Object, ByVal e As EventArgs) Handles dvgData.CurrentCellDirtyStateChanged
        With Me.dvgData
            Dim idx As Integer = dvgData.Columns("dvgCExtract").Index

            If .CurrentCellAddress.X = idx AndAlso .IsCurrentCellDirty Then
                .CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Mirrors the Extract cell into GridData at the same row index. Any exception is swallowed,
    ''' for example when a header row raises the event with index -1.
    ''' </summary>
    Private Sub dvgData_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dvgData.CellValueChanged
        Try
            With Me.dvgData
                Dim idx As Integer = dvgData.Columns("dvgCExtract").Index

                If e.ColumnIndex = idx Then
                    GridData(e.RowIndex).Extract = .Rows(e.RowIndex).Cells("dvgCExtract").Value
                End If
            End With
        Catch ex As Exception
        End Try
    End Sub

    ' Réécrire l'affichage
    Private Sub Tabstrip1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Tabstrip1.SelectedIndexChanged

        If Not (Tabstrip1.SelectedTab Is Nothing) Then
            Call GetdvgParam()

            ' Each tab applies its own mode through CmdMode_CheckedChangedSub. Recv is enabled
            ' only on tab 3, which opens the realtime menu instead.
            Select Case Tabstrip1.SelectedIndex
                Case 0
                    Recv.Enabled = False
                    Call CmdMode_CheckedChangedSub(CmdMode(0), False)   ' Slower
                Case 1
                    Recv.Enabled = False
                    Call CmdMode_CheckedChangedSub(CmdMode(1), False)   ' Inertia ratio
                    Call CmdMode_CheckedChangedSub(CmdMode(2), False)   ' Search
                Case 2
                    Recv.Enabled = False
                    Call CmdMode_CheckedChangedSub(CmdMode(3), False)   ' Tuning less
                Case 3
                    Recv.Enabled = True
                    Call MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs())   ' Real-time
            End Select
        End If

    End Sub

    ''' <summary>
    ''' One-shot polling tick. It re-arms itself only after RealtimeRecvGadj returns, or when the
    ''' COM lock is held. Hiding the form, closing, ErrorClose or an exception leave the timer
    ''' stopped.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False

        If Not Visible Then Exit Sub

        ' DoEvents lets pending UI messages run before the port is checked and used.
        Application.DoEvents()

        If Panaterm.IsCloseGoing(Timer1) Then Exit Sub
        If ErrorClose Then Exit Sub
        If com.COM_IsLock() Then
            Timer1.Enabled = True
            Exit Sub
        End If

        Call RealtimeRecvGadj()

        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds the list of parameters to request this tick, sends it with the measurement settings,
    ''' and handles the automatic frequency and per-trial data storage.
    ''' </summary>
    Private Sub RealtimeRecvGadj()

        Dim Dat As AutoTuningParam
        Dat = New AutoTuningParam()
        Dim Assortment As Integer
        Dim No As Integer

        ' The list starts with one default element, which the first match overwrites at index 0.
        ReDim Paras_Gadj(0)
        Dim ParaT() As Para = Nothing
        Dim ParaA() As Para = Nothing
        Dim ParaTCount As Short = 0

        For Cnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(Cnt).RealtimeRecv Then
                Assortment = GLB_RealtimeAutoTuningParameter(Cnt).Assortment
                No = GLB_RealtimeAutoTuningParameter(Cnt).No
                ' Parameters for which PMT_ChkAtr reports attribute 128 are not requested.
                If pmt_Renamed.PMT_ChkAtr(Assortment, No, 128) = False Then

                    ReDim Preserve Paras_Gadj(ParaTCount)
                    Paras_Gadj(ParaTCount).assortment = Assortment
                    Paras_Gadj(ParaTCount).no = No
                    ParaTCount = ParaTCount + 1
                End If
            End If
            ' RealtimeRecvAdpt is cleared for every entry here and set again below only for the
            ' adaptive-filter matches.
            GLB_RealtimeAutoTuningParameter(Cnt).RealtimeRecvAdpt = False
        Next


        ' With ChkAuto checked, entries of kind m_TxtKind(0) not yet flagged are added once,
        ' without the attribute check. They are then flagged, so on later ticks the first loop
        ' picks them up.
        If ChkAuto.Checked = True Then
            For Cnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
                If GLB_RealtimeAutoTuningParameter(Cnt).Kind = m_TxtKind(0) Then
                    If GLB_RealtimeAutoTuningParameter(Cnt).RealtimeRecv = False Then
                        ReDim Preserve Paras_Gadj(ParaTCount)
                        Paras_Gadj(ParaTCount).assortment = GLB_RealtimeAutoTuningParameter(Cnt).Assortment
                        Paras_Gadj(ParaTCount).no = GLB_RealtimeAutoTuningParameter(Cnt).No
                        ParaTCount = ParaTCount + 1
                        GLB_RealtimeAutoTuningParameter(Cnt).RealtimeRecv = True
                    End If
                End If
            Next
        Else
            For Cnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
                If GLB_RealtimeAutoTuningParameter(Cnt).Kind = m_TxtKind(0) Then
                    GLB_RealtimeAutoTuningParameter(Cnt).RealtimeRecv = False
                End If
            Next
        End If

        ' Reads the adjustment filter mode from its combo as a raw value, SelectedIndex +
        ' min_data. Data stays 0 if no entry has that kind.
        Dim iCobKind As Cobkind = Cobkind.AdjustmentFilterMode
        Dim Data As Integer
        For CobCnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(CobCnt).Kind = m_CobKind(iCobKind) Then
                Assortment = GLB_RealtimeAutoTuningParameter(CobCnt).Assortment
                No = GLB_RealtimeAutoTuningParameter(CobCnt).No
                Data = cobParam(iCobKind).SelectedIndex + GLB_ParaMenu(Assortment, No).min_data
                Exit For
            End If
        Next

        ' Entries of kind m_DvgKind(2) lose their realtime flag only after this tick's list is
        ' built, so one already added is still sent this time.
        For CobCnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(CobCnt).Kind = m_DvgKind(2) Then
                GLB_RealtimeAutoTuningParameter(CobCnt).RealtimeRecv = False
            End If
        Next

        ' Adaptive filter parameters whose FilterSetting equals the selected mode are requested,
        ' and the matching realtime entries are marked RealtimeRecvAdpt.
        For Cnt As Short = LBound(GLB_AdaptiveFilterUpdateParameter) To UBound(GLB_AdaptiveFilterUpdateParameter)
            If GLB_AdaptiveFilterUpdateParameter(Cnt).FilterSetting = Data Then
                Assortment = GLB_AdaptiveFilterUpdateParameter(Cnt).Assortment
                No = GLB_AdaptiveFilterUpdateParameter(Cnt).No
                If pmt_Renamed.PMT_ChkAtr(Assortment, No, 128) = False Then

                    ReDim Preserve Paras_Gadj(ParaTCount)
                    Paras_Gadj(ParaTCount).assortment = Assortment
                    Paras_Gadj(ParaTCount).no = No
                    ParaTCount = ParaTCount + 1
                    For CobCnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
                        If GLB_RealtimeAutoTuningParameter(CobCnt).Assortment = GLB_AdaptiveFilterUpdateParameter(Cnt).Assortment And GLB_RealtimeAutoTuningParameter(CobCnt).No = GLB_AdaptiveFilterUpdateParameter(Cnt).No Then
                            GLB_RealtimeAutoTuningParameter(CobCnt).RealtimeRecvAdpt = True
                        End If
                    Next
                End If
            End If
        Next

        ' The auto-tuning request carries at most 8 parameters. With 11 entries the first 8 stay
        ' in Paras_Gadj and the other 3 go to ParaA, which is fetched separately with
        ' MSDA_RecvUserPara.
        If Paras_Gadj.Length > 8 Then
            Dim ParaT_Cnt As Short = 0
            Dim ParaA_Cnt As Short = 0
            For Cnt As Short = LBound(Paras_Gadj) To UBound(Paras_Gadj)
                If ParaT_Cnt = 8 Then
                    ReDim Preserve ParaA(ParaA_Cnt)
                    ParaA(ParaA_Cnt).assortment = Paras_Gadj(Cnt).assortment
                    ParaA(ParaA_Cnt).no = Paras_Gadj(Cnt).no
                    ParaA_Cnt += 1
                Else
                    ReDim Preserve ParaT(ParaT_Cnt)
                    ParaT(ParaT_Cnt).assortment = Paras_Gadj(Cnt).assortment
                    ParaT(ParaT_Cnt).no = Paras_Gadj(Cnt).no
                    ParaT_Cnt += 1
                End If
            Next
            Paras_Gadj = ParaT
        End If

        '//-------------------------------------------------
        '// トルク指令
        '//-------------------------------------------------
        Call GetMeasure(Dat)
        ' GetMeasure must fill Dat before this send.
        MSDA_cmd.MSDA_AutoTuning(Dat, Paras_Gadj)
        If ParaA IsNot Nothing Then
            MSDA_cmd.MSDA_RecvUserPara(ParaA, True)
        End If

        If FAutoFlg Then
            Dim FreqCmd As Double
            For i As Integer = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                If GLB_RealtimeAutoTuningCommandFormat(i).Kind = m_CmdFormatKind(3) Then
                    FreqCmd = GetScalingValue(GLB_autotune_data(i), GLB_RealtimeAutoTuningCommandFormat(i).Scale)
                    ' Damping frequencies are recalculated only when a nonzero frequency command
                    ' differs from the last one handled, which is kept in oVfreq.
                    If FreqCmd <> 0 AndAlso FreqCmd <> oVfreq Then
                        oVfreq = FreqCmd
                        Dim bfList As New List(Of Para)
                        DampingFreqAutoSet(FreqCmd, bfList)
                        MSDA_cmd.MSDA_SendUserPara(bfList.ToArray)
                        UpdateFreqAuto()
                    End If
                End If
            Next
        End If

        'オートチューニングで機械系共振周波数自動設定機能有効(測定中でない場合はスキップ)
        If Not Me.Visible Then
            Exit Sub
        End If

        ' Trial data is stored only while the measure count is positive and the measure button
        ' shows the measuring state.
        If (txtMeasureCount.Value > 0) And (GetCmdMeasureStatus(CmdMeasure) = CmdMeasureStatus.Sokutei) Then      '全試行完了していない

            '///-------------------------------------------------
            ' 全試行データ格納
            '///-------------------------------------------------
            Dim KeyCount As Integer = 0
            For i As Short = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                If GLB_RealtimeAutoTuningCommandFormat(i).Order = 1 Then
                    KeyCount = GLB_autotune_data(i)    ' 試行番号
                    Exit For
                End If
            Next

            ' Assigning Nothing to an Integer gives 0, so a negative trial number is stored as
            ' trial 0.
            If KeyCount < 0 Then KeyCount = Nothing

            ' Each trial number is stored once. Repeated ticks with the same number, for example
            ' 3, skip storage until the number changes.
            If KeyCount <> m_autotune_data_Recv Then

                For i As Short = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                    If GLB_RealtimeAutoTuningCommandFormat(i).Order <> 1 Then
                        m_autotune_data(KeyCount, i) = GLB_autotune_data(i)   ' 指令バッファ
                    End If
                Next

                ' The trial-number field is written last and also updates m_autotune_data_Recv.
                For i As Short = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                    If GLB_RealtimeAutoTuningCommandFormat(i).Order = 1 Then
                        m_autotune_data(KeyCount, i) = GLB_autotune_data(i)   ' 指令バッファ
                        m_autotune_data_Recv = GLB_autotune_data(i)
                        Exit For
                    End If
                Next

            End If
        Else
            ' Outside measurement the last-received trial number is reset to 0.
            If m_autotune_data_Recv <> 0 Then m_autotune_data_Recv = Nothing
        End If

        ' Frotement
        If ChkAuto.Checked AndAlso txtGousei_Value < txtGousei_Change Then
            ' With ChkAuto checked, the maximum is raised to txtGousei_Change whenever the current
            ' value is below it.
            txtGousei_Maximum = txtGousei_Change
        End If
    End Sub

#End Region

#Region "Auto Freq"
    ''' <summary>
    ''' Builds one CalcDampingFreq per realtime parameter whose AutoSetting is 1. A non-numeric
    ''' DecimalPlaces counts as 0.
    ''' </summary>
    Private Sub InitFreqAuto()
        DFreqList = New List(Of CalcDampingFreq)
        For Cnt As Short = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            If GLB_RealtimeAutoTuningParameter(Cnt).AutoSetting = 1 Then
                Dim ass As Integer = GLB_RealtimeAutoTuningParameter(Cnt).Assortment
                Dim No As Integer = GLB_RealtimeAutoTuningParameter(Cnt).No
                Dim decimalPlaces As Integer = 0
                If IsNumeric(GLB_ParaMenu(ass, No).DecimalPlaces) Then
                    decimalPlaces = GLB_ParaMenu(ass, No).DecimalPlaces
                End If
                Dim NewDFreq As New CalcDampingFreq(ass, No, decimalPlaces)
                DFreqList.Add(NewDFreq)
            End If
        Next
        ' With no such parameters the checkbox is disabled, and neither the default value nor
        ' StartFreqAuto is applied.
        If DFreqList.Count <= 0 Then
            ChkFreqAuto.Enabled = False
            Exit Sub
        End If
        ChkFreqAuto.Checked = m_Default_Value.FreqAuto
        If ChkFreqAuto.Checked = True Then
            StartFreqAuto()
        End If
    End Sub

    ''' <summary>
    ''' Adds every entry's DFreqPara to Paras, then picks one entry to update from the commanded
    ''' frequency Vfreq.
    ''' </summary>
    Private Sub DampingFreqAutoSet(Vfreq As Double, ByRef Paras As List(Of Para))
        Dim NearFlg As Boolean = False
        Dim InitFlg As Boolean = False
        Dim setCnt As Integer = -1 '共振セットNo
        ' 計算するパラメータをParas(Para構造体のリスト）にセットする
        For Cnt As Integer = 0 To DFreqList.Count - 1
            Paras.Add(DFreqList(Cnt).DFreqPara)
            ' Among entries that pass NearCheck, the one with the smallest NearValue wins, and the
            ' earlier one wins a tie. If entries 0 and 2 both pass with values 20 and 10, entry 2
            ' is chosen.
            If DFreqList(Cnt).NearCheck(Vfreq) = True Then
                If NearFlg = True Then
                    If DFreqList(setCnt).NearValue(Vfreq) > DFreqList(Cnt).NearValue(Vfreq) Then setCnt = Cnt
                Else
                    setCnt = Cnt
                    NearFlg = True
                End If
            Else
                ' Until a near match or an entry failing InitCheck is found, entries passing
                ' InitCheck compete, and the one with the larger DFreq is kept.
                If NearFlg = False And InitFlg = False Then
                    If DFreqList(Cnt).InitCheck = True Then
                        ' 初期値設定範囲内
                        If setCnt < 0 Then
                            setCnt = Cnt
                        ElseIf DFreqList(setCnt).DFreq < DFreqList(Cnt).DFreq Then
                            setCnt = Cnt
                        End If
                    Else
                        ' The first entry that fails InitCheck is chosen and ends this fallback
                        ' search. A later near match still replaces it.
                        setCnt = Cnt
                        InitFlg = True
                    End If
                End If
            End If
        Next
        ' A near match is averaged toward Vfreq. Any other entry now near its new DFreq forms a
        ' pair with it: the lower index of the pair is set to Vfreq and the higher index to 0.
        If NearFlg = True Then  ' 一致検索
            '変更あり
            DFreqList(setCnt).WeightAverage(Vfreq)
            For cnt2 As Integer = 0 To DFreqList.Count - 1
                If Not cnt2 = setCnt Then
                    If DFreqList(cnt2).NearCheck(DFreqList(setCnt).DFreq) Then
                        ' 初期設定
                        Dim ChangeCnt As Integer = cnt2
                        Dim KeepCnt As Integer = setCnt
                        If cnt2 > setCnt Then
                            ChangeCnt = setCnt
                            KeepCnt = cnt2
                        End If
                        DFreqList(ChangeCnt).InitSet(Vfreq)
                        DFreqList(KeepCnt).InitSet(0)
                    End If
                End If
            Next
        ElseIf InitFlg = True Then
            '検索なし → DFreq = 0 手動調整以外の場合(端スタートの場合)
            DFreqList(setCnt).InitSet(Vfreq)
        Else
            '初期設定なし → DFreq > Vfreq
            If DFreqList(setCnt).DFreq > Vfreq Then DFreqList(setCnt).InitSet(Vfreq)
        End If
    End Sub

#End Region

#Region "Realtimerecieve"

    ''' <summary>
    ''' Timer2 is one-shot: it disables itself on entry and re-arms only on the paths that set
    ''' Enabled back to True.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer2.Tick

        Try

            Timer2.Enabled = False
            If Not Visible Then Exit Sub

            Application.DoEvents()

            ' While Timer1.Tag is True this tick only re-arms, so ReDispGadj does not run
            ' alongside Timer1's work.
            If Timer1.Tag = True Then
                Timer2.Enabled = True
                Exit Sub
            End If

            ' A True Timer2.Tag skips exactly one redisplay and is then cleared.
            If Timer2.Tag = True Then
                Timer2.Tag = False
                Timer2.Enabled = True
                Exit Sub
            End If

            If Panaterm.IsCloseGoing(Timer2) Then Exit Sub
            If ErrorClose Then Exit Sub
            If com.COM_IsLock() Then
                Timer2.Enabled = True
                Exit Sub
            End If

            If Not Visible Then Exit Sub

            'タイマー再起動
            Call ReDispGadj()

            Timer2.Enabled = True

        Catch ex As Exception
            ' Any exception shows the resume-error message and leaves Timer2 stopped.
            MsgBox(rm.GetString("FrmGadj_ConnectResume_Error").ToString)
        End Try

    End Sub


    ' 一回の処理にmtypeを切り分けて行なう
    Private Sub Send_AutoCheckStop()
        ' Sends an auto-tuning command with a zero-length parameter list and detection switched
        ' off.
        Dim Dat As AutoTuningParam
        Dat = New AutoTuningParam()
        'オートチューニングの一部機能が動作しない不具合の対応
        ' 例外的に空でtlen=0で送信して、リアルタイムレシーブを停止する。
        ReDim Paras_Gadj(-1)

        '//-------------------------------------------------
        '// トルク指令
        '//-------------------------------------------------
        Call GetMeasure(Dat)

        ' This overrides whatever GetMeasure set, so it must come after that call.
        Dat.AutoDetection = 0

        MSDA_cmd.MSDA_AutoTuning(Dat, Paras_Gadj)

    End Sub

#End Region

End Class
End Namespace
