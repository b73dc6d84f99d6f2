' Builds and drives the settings grid. DispGridData fills one row per setting item from global
' parameter tables, choosing a combo, numeric spin or text cell by kind and storing the raw value
' and parameter address beside it. Click and current-cell events read each row's Enable and Kind
' cells to decide whether the update button may be used. A click on a code row turns its value
' cell into a button, or opens a code dialog whose result is written back. SetLimitSetting makes
' the editable rows writable again, then applies every limit condition that currently holds: it
' forces values, locks rows and may queue a notice. EnabledSwitch toggles the form's and main
' menu's commands together, and GetTextMsg shows the help text of the selected row.
Namespace Project1
Partial Friend Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Columns are addressed through ColItem. Besides the shown value, each row holds bookkeeping
    ''' cells such as Enable, Kind, Assort, No and oValue, which the handlers below read back
    ''' instead of consulting the item tables.
    ''' </summary>
    Private WithEvents dgvSetting As DataGridViewExRTEX

    ''' <summary>
    ''' Sets the update button from the first selected row: disabled rows and title or code rows
    ''' turn it off, and combo and spin rows turn it on. Any other kind, or an exception, leaves the
    ''' button as it was.
    ''' </summary>
    Private Sub dgvSetting_CurrentCellChanged(sender As Object, e As System.EventArgs) Handles dgvSetting.CurrentCellChanged

        Try
            'ダブルクリックで行選択を行っても
            '一度前の行の選択が残ってしまうため
            '下記を行うことでその対策とする
            Dim i As Integer
            Dim dgR As DataGridViewRow
            ' Only the first selected row counts; the loop is left at that row whatever its kind.
            For i = 0 To dgvSetting.RowCount - 1
                dgR = dgvSetting.Rows(i)
                If dgR.Selected Then
                    ' A disabled row wins over its kind, so the button is off even for a combo or
                    ' spin row.
                    If dgR.Cells(ColItem.Enable).Value = pEditDisable Then
                        CmdUpdVal.Enabled = False
                        Exit Sub
                    End If

                    Dim tKind As Object = dgR.Cells(ColItem.Kind).Value
                    If tKind = KIND_TITLE OrElse tKind = KIND_CODE Then
                        'タイトルまたは2行表示なら
                        CmdUpdVal.Enabled = False
                        Exit For
                    ElseIf tKind = KIND_COMBO OrElse tKind = KIND_SPIN Then
                        CmdUpdVal.Enabled = True
                        Exit For
                    End If
                    ' Nothing follows the loop, so Exit Sub here and Exit For above end the
                    ' handler the same way.
                    Exit Sub
                End If
                dgR = Nothing
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Header clicks (row index -1) are ignored. For code rows, the first click converts the value
    ''' cell into a tagged button cell, and a click on that button opens the code dialog.
    ''' </summary>
    Private Sub dgvSetting_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgvSetting.CellClick

        If e.RowIndex < 0 Then Exit Sub
        ' A click in any column other than 2 has SelectSet select the Value cell of the first
        ' selected row.
        If e.ColumnIndex <> 2 Then SelectSet()

        With dgvSetting.Rows(e.RowIndex)
            ' Unlike the current-cell handler, a disabled row ends here even when it is a code
            ' row, so a locked code row gets neither the button nor the dialog.
            If .Cells(ColItem.Enable).Value = pEditDisable Then
                CmdUpdVal.Enabled = False
                Exit Sub
            End If
            Dim tKind As Object = .Cells(ColItem.Kind).Value
            If tKind = KIND_TITLE OrElse tKind = KIND_CODE Then
                'タイトルまたはコードなら
                CmdUpdVal.Enabled = False
            ElseIf tKind = KIND_COMBO OrElse tKind = KIND_SPIN Then
                CmdUpdVal.Enabled = True
            End If
            ' The cell Tag marks the stage: an untagged cell is swapped for a button cell, and a
            ' tagged cell opens the dialog.
            If .Cells(ColItem.Kind).Value = KIND_CODE Then
                Try
                    ' The text is kept so it can be put back into the replacement button cell
                    ' further down.
                    Dim tTextTemp As String = .Cells(ColItem.Value).Value
                    Dim tTempCode As New DataGridViewButtonCell

                    If .Cells(ColItem.Value).Tag = "Button" Then
                        Dim TypeCodeVal As Integer = 0
                        '初期化中は選択できないので対応
                        If .Cells(ColItem.Assort).Value >= 0 And .Cells(ColItem.No).Value >= 0 Then
                            TypeCodeVal = GLB_user_data(.Cells(ColItem.Assort).Value, .Cells(ColItem.No).Value)
                        End If
                        'カスタムコード画面の表示
                        Dim frmName As String = "FrmRtexMonCode"
                        ' If a form of that name is already loaded, the click does nothing.
                        If uty.UTY_IsLoad(frmName) Then
                        Else
                            FrmRtexCode = New FrmRtexMonCode
                            Dim ret As Boolean = FrmRtexCode.Exec(TypeCodeVal)
                            FrmRtexCode.Dispose()
                            FrmRtexCode.Close()
                            ' When Exec returns False the row is left untouched; otherwise the
                            ' code text is shown and TypeCodeVal is passed to UpdateOnePara.
                            If ret = False Then Exit Sub
                            ' The row index is saved before UpdateOnePara runs, and the current
                            ' cell is restored from it afterwards.
                            dgvSelRow = e.RowIndex
                            .Cells(ColItem.Value).Value = GetRTEXTypeCodeText(TypeCodeVal)
                            'データをセットする
                            Call UpdateOnePara(TypeCodeVal)
                            '選択行の記憶
                            Me.ActiveControl = dgvSetting
                            ' Focus returns to the grid first, then the current cell is put on the
                            ' row's Value cell, so the same row stays active after the dialog.
                            dgvSetting.CurrentCell = dgvSetting.Rows(dgvSelRow).Cells(ColItem.Value)
                        End If
                    Else
                        ' Assigning a new cell object does not carry over the old cell's style or
                        ' value, which is why both are set again below.
                        .Cells(ColItem.Value) = tTempCode
                        If .Cells.Count > .DataGridView.ColumnCount Then .Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                        .Cells(ColItem.Value).Style = ValStyle_Button
                        .Cells(ColItem.Value).Value = tTextTemp
                        .Cells(ColItem.Value).Tag = "Button"
                        ' Mono keeps the replaced cell as current and would take the next click for a row change
                        StopFlg = True : dgvSetting.CurrentCell = .Cells(ColItem.Value) : StopFlg = False
                    End If
                    '更新ボタンは使用禁止　DropDown選択確定で実行
                    CmdUpdVal.Enabled = False
                Catch ex As Exception
                End Try
            End If
        End With

    End Sub

    ''' <summary>
    ''' Every row entry refreshes the help text box.
    ''' </summary>
    Private Sub dgvSetting_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvSetting.RowEnter
        GetTextMsg()
    End Sub

    ''' <summary>
    ''' Finds the help message by the first selected row's Index cell and shows each LF-separated
    ''' part on its own line. With no selected row, or no matching message, the box stays empty.
    ''' </summary>
    Private Sub GetTextMsg()
        Dim i As Integer
        Dim idxPrm As Integer
        Dim msg() As String
        Dim j As Integer
        idxPrm = -1
        txtMsg.Clear()

        '選択されているパラメータインデックス(0～)を取得する
        For i = 0 To dgvSetting.RowCount - 1
            If dgvSetting.Rows(i).Selected Then
                ' Title rows carry an Index too, so headings can also show help text.
                idxPrm = dgvSetting.Rows(i).Cells(ColItem.Index).Value
                Exit For
            End If
        Next i

        If idxPrm < 0 Then Exit Sub

        ' The bound is inclusive, so GLB_RtexSettingMsgCount is used as the last valid position.
        For i = 0 To GLB_RtexSettingMsgCount
            If idxPrm = GLB_RtexSettingMsg(i).Index Then
                ' The parts are rejoined with CRLF, e.g. "A" LF "B" becomes "A" CRLF "B".
                msg = Split(GLB_RtexSettingMsg(i).Message, vbLf)
                For j = 0 To msg.Length - 1
                    If j = 0 Then
                        txtMsg.Text = msg(j)
                    Else
                        txtMsg.Text &= vbCrLf & msg(j)
                    End If
                Next

                Exit For
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns False only when an exception occurs; the result is True otherwise, including when no
    ''' row is selected.
    ''' </summary>
    Private Function SelectSet() As Boolean
        Dim i As Integer
        Dim dgR As DataGridViewRow
        SelectSet = True
        Try
            For i = 0 To dgvSetting.RowCount - 1
                dgR = dgvSetting.Rows(i)
                If dgR.Selected Then
                    dgR.Cells(ColItem.Value).Selected = True
                    Exit For
                End If
                dgR = Nothing
            Next
        Catch ex As Exception
            SelectSet = False
        End Try
    End Function

    ''' <summary>
    ''' The static UpdateSW holds the last applied state, so a repeated call with the same value
    ''' does nothing.
    ''' </summary>
    Private Sub EnabledSwitch(ByVal SW As Boolean)
        Static UpdateSW As Boolean = True
        ' Captured at disable time, so re-enabling restores the update button's earlier state
        ' instead of forcing it on.
        Static CmdUpdValEnable As Boolean = True

        If SW <> UpdateSW Then
            '更新するとき
            Dim SetEnable As Boolean
            ' Items gated by SetEnable need PTM to be non-zero as well as SW; the rest follow SW
            ' alone.
            SetEnable = (PTM <> 0)

            Write.Enabled = SW
            Recv.Enabled = SetEnable And SW
            Send.Enabled = SetEnable And SW
            tbExit.Enabled = SW
            ScreenCap.Enabled = SW

            EEP.Enabled = SetEnable And SW
            MnuPrmHoZon.Enabled = SW
            MnuPrmYomiDashi.Enabled = SW
            MnuPrmZyuShin.Enabled = SetEnable And SW
            MnuPrmSouShin.Enabled = SetEnable And SW
            MnuEepromKakiKomi.Enabled = SetEnable And SW
            MnuHenSyuComment.Enabled = SW

            MenuScreen.Enabled = SW

            If SW = False Then
                'メニューバーのセット設定
                Panaterm.MnuSeTtei(0).Enabled = False
                Panaterm.MnuSeTtei(1).Enabled = False
                Panaterm.MnuSeTtei(2).Enabled = False
                Panaterm.MnuSeTtei(3).Enabled = False
                Panaterm.MnuSeTtei(5).Enabled = False
                Panaterm.MnuSeTtei(4).Enabled = False
            End If

            Panaterm.MnuClose.Enabled = SW
            Panaterm.MnuSyuuRyou.Enabled = SW

            TabRTEX.Enabled = SW
            cmbComRate.Enabled = SW

            dgvSetting.Enabled = SW

            ' The order matters: the button's state is read before it is forced off, or the stored
            ' value would always be False.
            If SW = False Then
                '停止なら
                CmdUpdValEnable = CmdUpdVal.Enabled()
                CmdUpdVal.Enabled = SW
            Else
                Me.CmdUpdVal.Enabled = CmdUpdValEnable
            End If

            UpdateSW = SW
        End If
    End Sub

#Region "設定スプレットシート表示"

    ''' <summary>
    ''' Rebuilds the grid from scratch out of GLB_RtexSettingItem. Titles become read-only heading
    ''' rows. Other items get a row only if they pass the attribute check and, for combos, have at
    ''' least one option inside the parameter's min..max. At the end, the grid is made editable and
    ''' the help text is refreshed.
    ''' </summary>
    Private Sub DispGridData()
        Dim i As Integer
        Dim j As Integer
        Dim idx As Integer
        Dim txt As String
        Dim name As String
        Dim Index As Integer
        Dim Assort As Integer
        Dim No As Integer
        Dim min As Integer
        Dim max As Integer
        Dim Attrib As Short
        Dim Kind As String
        Dim typ As String
        Dim Bit As Integer

        Dim comcell As DataGridViewComboBoxCell
        Dim setVal As Integer
        Dim setValIndex As Integer
        Dim bitMask As Long = 0

        Dim numUpDownCell As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
        Dim setValNumeric As Double
        Dim setValNumericMin As Double

        Dim dispFmt As String
        Dim increase As Double = 1
        Dim IncreaseTemp As String = ""
        Dim IncreaseValue As Double = 0
        Dim IncreaseVerification As Boolean
        Dim TypeCodeText As String = ""
        Dim TypeCodeVal As Integer = 0
        Dim RowCount As Integer = 0

        ' Clearing first lets every new row be appended and addressed as RowCount - 1.
        dgvSetting.Rows.Clear()

        With dgvSetting
            For i = 0 To GLB_RtexSettingItemCount
                With GLB_RtexSettingItem(i)
                    If .Kind = KIND_TITLE Then
                        Me.dgvSetting.RowCount += 1
                        RowCount = dgvSetting.RowCount - 1
                        dgvSetting.Rows(RowCount).Cells(ColItem.Name).Value = .Name
                        dgvSetting.Rows(RowCount).Cells(ColItem.Index).Value = .Index
                        dgvSetting.Rows(RowCount).Cells(ColItem.Kind).Value = .Kind

                        ' Title rows get no Enable or parameter cells, only name, index and kind.
                        dgvSetting.Rows(RowCount).DefaultCellStyle = RowStyle_Title
                        dgvSetting.Rows(RowCount).ReadOnly = True
                    Else
                        'MTTD,MTTQの場合表示を変えるためチェック 2017/08/22
                        If PMT_ChkAtr(.Assort, .No, 384) Then Continue For

                        ' The values are copied to locals because the row-filling block below uses
                        ' a different With target, where .Name would mean the row.
                        Kind = .Kind
                        name = .Name
                        Index = .Index
                        Assort = .Assort
                        No = .No
                        min = GLB_ParaMenu(.Assort, .No).min_data
                        max = GLB_ParaMenu(.Assort, .No).max_data
                        Attrib = GLB_ParaMenu(.Assort, .No).Attrib
                        typ = .Type
                        Bit = .Bit

                        ' Fresh cells are made for each item; only the one matching the kind goes
                        ' into the row.
                        comcell = New DataGridViewComboBoxCell()
                        comcell.FlatStyle = FlatStyle.Flat

                        numUpDownCell = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell()
                        dispFmt = "#0"
                        increase = 1
                        IncreaseTemp = ""
                        IncreaseValue = 0
                        ' These are reset for each item, so a spin item without a parsable
                        ' increment does not inherit the previous item's step.
                        IncreaseVerification = False

                        If Kind = KIND_COMBO Then
                            Dim dt As New DataTable
                            dt.Columns.Add("Display", GetType(String))

                            For j = 0 To .Input.Length - 1
                                txt = .Input(j).Name
                                ' SetValue must parse as an Integer. Options outside min..max are
                                ' left out; e.g. with min 0 and max 2, options 0, 1 and 2 stay and
                                ' 3 is dropped.
                                idx = Integer.Parse(.Input(j).SetValue)
                                If idx >= min AndAlso idx <= max Then
                                    dt.Rows.Add(txt)
                                End If
                            Next
                            ' An item with no option in range gets no row at all.
                            If dt.Rows.Count = 0 Then
                                Continue For
                            End If

                            comcell.DisplayMember = "Display"
                            comcell.DataSource = dt

                            comcell.AutoComplete = False
                            If typ = TYPE_BIT Then
                                'BIT型
                                bitMask = 1 << Bit
                                ' The item is skipped when the mask exceeds max and its negative
                                ' is below min; e.g. min 0, max 7 and bit 3 give 8 > 7 and -8 < 0,
                                ' so it is skipped.
                                If bitMask > max AndAlso bitMask * -1 < min Then
                                    Continue For
                                End If
                                If (CInt(GLB_user_data(.Assort, .No)) And bitMask) Then
                                    setVal = 1
                                    setValIndex = 1
                                Else
                                    setVal = 0
                                    setValIndex = 0
                                End If
                            Else
                                ' A non-bit combo takes the stored parameter value directly as
                                ' both set value and index.
                                setVal = GLB_user_data(.Assort, .No)
                                setValIndex = GLB_user_data(.Assort, .No)
                            End If

                        ElseIf Kind = KIND_SPIN Then
                            IncreaseTemp = GLB_ParaMenu(.Assort, .No).IncreaseValue
                            If Double.TryParse(IncreaseTemp, IncreaseValue) Then
                                IncreaseVerification = True
                            End If

                            '小数点位置
                            If IsNumeric(GLB_ParaMenu(.Assort, .No).DecimalPlaces) Then
                                ' DecimalPlaces from the parameter table wins. Otherwise the
                                ' digits after the separator in the increment text count: "0.01"
                                ' has the separator at position 2 of 4, giving 2 places.
                                numUpDownCell.DecimalPlaces = GLB_ParaMenu(.Assort, .No).DecimalPlaces
                                dispFmt &= "."
                                ' The format grows from "#0." padded to places + 3 characters, so
                                ' 2 places give "#0.00".
                                dispFmt = dispFmt.PadRight(numUpDownCell.DecimalPlaces + 3, "0"c)
                            ElseIf InStr(IncreaseTemp, DecimalSeparator) > 0 Then
                                numUpDownCell.DecimalPlaces = IncreaseTemp.Length - InStr(IncreaseTemp, DecimalSeparator)
                                dispFmt &= "."
                                dispFmt = dispFmt.PadRight(numUpDownCell.DecimalPlaces + 3, "0"c)
                            Else
                                ' With neither source, the format stays "#0".
                                numUpDownCell.DecimalPlaces = 0
                            End If

                            numUpDownCell.Style.Format = dispFmt

                            If IncreaseVerification Then
                                '刻み幅あればセット
                                increase = IncreaseValue
                                numUpDownCell.Increment = IncreaseValue
                            Else
                                increase = 1
                                numUpDownCell.Increment = 1
                            End If

                            ' The limits are scaled with the same increment as the value. The
                            ' row's Min and Max cells still receive the raw min and max, and the
                            ' increment is kept in the Scale cell.
                            numUpDownCell.Minimum = GetScalingValue(min, increase)
                            numUpDownCell.Maximum = GetScalingValue(max, increase)

                            setValNumeric = GetScalingValue(GLB_user_data(.Assort, .No), increase)
                            setValNumericMin = GetScalingValue(GLB_user_data(.Assort, .No), increase)

                        ElseIf Kind = KIND_CODE Then
                            TypeCodeText = GetRTEXTypeCodeText(GLB_user_data(.Assort, .No))
                            TypeCodeVal = GLB_user_data(.Assort, .No)
                        Else
                            ' Items of any other kind produce no row.
                            Continue For
                        End If

                        Me.dgvSetting.RowCount += 1
                        RowCount = dgvSetting.RowCount - 1
                        With dgvSetting.Rows(RowCount)
                            .Cells(ColItem.Enable).Value = pEditEnable
                            .Cells(ColItem.Name).Value = name
                            .Cells(ColItem.Index).Value = Index
                            .Cells(ColItem.Assort).Value = Assort
                            .Cells(ColItem.No).Value = No
                            .Cells(ColItem.Min).Value = min
                            .Cells(ColItem.Max).Value = max
                            .Cells(ColItem.Attrib).Value = Attrib
                            .Cells(ColItem.Kind).Value = Kind

                            ' A non-zero Attrib And 16 picks the Init styles, anything else the
                            ' Normal styles; e.g. Attrib 18 gives 16 and so Init.
                            If (Attrib And 16) Then
                                '初期化ありならば
                                .DefaultCellStyle = RowStyle_Init
                                .Cells(ColItem.Value).Style = ValStyle_Init
                            Else
                                .DefaultCellStyle = RowStyle_Normal
                                .Cells(ColItem.Value).Style = ValStyle_Normal
                            End If

                            '値をパラメータリストより取得
                            'ComboBoxの場合は文字列を取得,SpinBoxの場合は数値を取得
                            If Kind = KIND_COMBO Then
                                If typ = TYPE_BIT Then
                                    ' The Type and Bit cells are filled only for bit items.
                                    .Cells(ColItem.Type).Value = typ 'BitFlag
                                    .Cells(ColItem.Bit).Value = Bit 'Bit
                                End If

                                Dim DispText As String = ""
                                ' ValueToCmbItem turns the item name and set value into the
                                ' combo's shown text. oValue keeps the index, which is 0 or 1 for
                                ' bit items.
                                Call ValueToCmbItem(DispText, name, setVal)
                                .Cells(ColItem.Value) = comcell
                                If .Cells.Count > .DataGridView.ColumnCount Then .Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                                .Cells(ColItem.Value).Value = DispText
                                .Cells(ColItem.oValue).Value = setValIndex

                            ElseIf Kind = KIND_SPIN Then
                                .Cells(ColItem.Value) = numUpDownCell
                                If .Cells.Count > .DataGridView.ColumnCount Then .Cells.RemoveAt(3) ' Mono inserts the cell rather than replacing it
                                .Cells(ColItem.Value).Style.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Cells(ColItem.Scale).Value = increase
                                .Cells(ColItem.DecPl).Value = numUpDownCell.DecimalPlaces

                                ' Value and oValue receive the same scaled number, so both start
                                ' out equal.
                                .Cells(ColItem.Value).Value = setValNumeric
                                .Cells(ColItem.oValue).Value = setValNumericMin

                            ElseIf Kind = KIND_CODE Then
                                ' Code rows stay read-only text cells showing the code text; the
                                ' button cell only appears after a click.
                                .Cells(ColItem.Value).Value = TypeCodeText
                                .Cells(ColItem.oValue).Value = TypeCodeVal
                                .Cells(ColItem.Value).ReadOnly = True
                            End If
                        End With
                    End If
                End With
            Next i
        End With

        ' With EditOnEnter, a cell opens its editor as soon as it becomes current.
        dgvSetting.Enabled = True
        dgvSetting.ReadOnly = False
        dgvSetting.EditMode = DataGridViewEditMode.EditOnEnter

        Call GetTextMsg()
    End Sub

#End Region

    ''' <summary>
    ''' Recomputes the locks. Every combo, spin and code row is first marked enabled. Then, for each
    ''' limit condition that holds, the mapped rows get their forced value and may be made read-only
    ''' and marked disabled. The grid is disabled during the pass and re-enabled in Finally, even if
    ''' an error stops it.
    ''' </summary>
    Private Sub SetLimitSetting()
        Try
            dgvSetting.Enabled = False
            Dim i As Integer
            Dim j As Integer
            Dim limitIndex As Integer = 0
            Dim msgSet As Boolean = False
            Dim SetMsg As String = ""
            Dim SetLimtMsg As String = ""
            Dim setRowCnt As Integer

            '初期化
            setRowCnt = dgvSetting.RowCount - 1
            ' The reset runs first, so a row locked by a condition that no longer holds becomes
            ' editable again.
            For i = 0 To setRowCnt
                With dgvSetting.Rows(i)
                    Select Case .Cells(ColItem.Kind).Value
                        Case KIND_TITLE
                            .ReadOnly = True
                        Case KIND_CODE
                            .ReadOnly = True
                            .Cells(ColItem.Enable).Value = pEditEnable
                        Case KIND_COMBO, KIND_SPIN
                            .ReadOnly = False
                            .Cells(ColItem.Enable).Value = pEditEnable
                    End Select
                End With
            Next

            For i = 0 To GLB_RtexLimitCondCount
                '制限中
                If Not ChkNeedToLimit(i, SetLimtMsg) Then Continue For

                ' Each GLB_RtexSettingLimit entry up to setRowCnt is mapped by its Index to a grid
                ' row through GetIndexOfDGV; entries with no matching row are skipped.
                For j = 0 To setRowCnt
                    limitIndex = 0
                    If GetIndexOfDGV(GLB_RtexSettingLimit(j).Index, limitIndex) Then
                        With GLB_RtexSettingLimit(j).SetLimit(i)
                            ' "-" means the value is left alone. Anything else is written through
                            ' CngPmtVal together with the row's oValue, and the row's name is
                            ' added to the notice.
                            If .SetValue <> "-" Then
                                CngPmtVal(limitIndex, .SetValue, dgvSetting.Rows(limitIndex).Cells(ColItem.oValue).Value)

                                SetMsg &= " - " & dgvSetting.Rows(limitIndex).Cells(ColItem.Name).Value & vbCrLf
                                msgSet = True
                            End If

                            ' Rows are only locked here, never unlocked, so a row stays locked if
                            ' any holding condition locks it.
                            If Not .SetEnable Then
                                dgvSetting.Rows(limitIndex).ReadOnly = Not .SetEnable
                                dgvSetting.Rows(limitIndex).Cells(ColItem.Enable).Value = pEditDisable
                            End If
                        End With
                    End If
                Next

                ' A notice is queued only while tpSetting is the selected tab and once a value has
                ' been forced. Contains keeps the same text from being queued twice.
                If msgSet And TabRTEX.SelectedTab.Name = "tpSetting" Then
                    If Not LimitSettings.Contains(SetLimtMsg & vbCrLf & SetMsg) Then
                        LimitSettings.Add(SetLimtMsg & vbCrLf & SetMsg)
                        Call ActivateTimShowNotSend()
                    End If
                End If

                ' Cleared for each condition, so each notice lists only that condition's rows.
                SetMsg = ""
            Next
        Catch ex As Exception
        Finally
            dgvSetting.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Evaluates the first GLB_RtexLimitCond entry whose Index equals No. When it holds, LimtMsg
    ''' becomes the message matching the sub-condition that fired, with the last match winning. If
    ''' an exception interrupts, Finally returns whatever setFlg holds at that point.
    ''' </summary>
    Private Function ChkNeedToLimit(ByVal No As Integer, ByRef LimtMsg As String) As Boolean
        Dim i As Integer
        Dim setFlg As Boolean = False
        Dim setMsgIndex As Integer = -1

        ' The resource text is the message used when no condition fires or no message index
        ' matches.
        LimtMsg = GLB15.rm.GetString("FrmRtexCom_FrmRtexCom_TimShowNotSend_Tick_LimitPara")
        Try
            For i = 0 To GLB_RtexLimitCondCount
                With GLB_RtexLimitCond(i)
                    If .Index = No Then
                        setFlg = ChkNeedToLimit_Sub(.CondItem, setMsgIndex)
                        Exit For
                    End If
                End With
            Next

            If setFlg Then
                For i = 0 To GLB_RtexLimitMsgCount
                    If setMsgIndex = GLB_RtexLimitMsg(i).Index Then
                        LimtMsg = GLB_RtexLimitMsg(i).Message
                    End If
                Next
            End If
        Catch ex As Exception
        Finally
            ChkNeedToLimit = setFlg
        End Try
    End Function

    ''' <summary>
    ''' Treats the sub-conditions as an OR of ANDs: a sub-condition holds only if all its items
    ''' compare true against the user data, and one with no items holds at once. The first one that
    ''' holds sets Msgindex and ends the search. Each item picks its comparison by matching its
    ''' Limit text against the names of GLB_RtexLimitLogic entries 0 to 7.
    ''' </summary>
    Private Function ChkNeedToLimit_Sub(ByVal tCmbItem() As RtexLimitCondItem, ByRef Msgindex As Integer) As Boolean

        Dim i As Integer
        Dim j As Integer
        Dim setFlg As Boolean
        Dim tmpflg As Boolean
        Dim MsgIndextmp As Integer = 0

        Dim Length As Integer = tCmbItem.Length - 1
        Dim FlgArray(Length) As Boolean


        Dim num As Integer
        Dim No As Integer
        Dim UserValue As Integer
        Dim ComboValue As Integer
        For i = 0 To Length

            setFlg = True

            MsgIndextmp = tCmbItem(i).MsgIndex

            For j = 0 To tCmbItem(i).Item.Length - 1
                tmpflg = False
                num = tCmbItem(i).Item(j).Assort
                No = tCmbItem(i).Item(j).No
                ComboValue = tCmbItem(i).Item(j).Value
                UserValue = GLB_user_data(num, No)
                ' A Limit text matching none of the eight names leaves tmpflg False, which fails
                ' the whole sub-condition.
                Select Case tCmbItem(i).Item(j).Limit
                    Case GLB_RtexLimitLogic(0).Name
                        If UserValue = ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(1).Name
                        If UserValue <> ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(2).Name
                        If UserValue < ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(3).Name
                        If UserValue <= ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(4).Name
                        If UserValue > ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(5).Name
                        If UserValue >= ComboValue Then tmpflg = True
                    Case GLB_RtexLimitLogic(6).Name
                        ' Value is a bit number here: Value 2 tests mask 4, so a user value of 6
                        ' passes the set test and 3 passes the clear test.
                        If (UserValue And (1 << ComboValue)) Then tmpflg = True
                    Case GLB_RtexLimitLogic(7).Name
                        If (UserValue And (1 << ComboValue)) = 0 Then tmpflg = True
                End Select

                '機能制限判定結果更新
                setFlg = setFlg And tmpflg
            Next

            If setFlg Then
                Msgindex = MsgIndextmp
                Exit For
            End If
        Next

        ' When no sub-condition holds, False is returned and Msgindex keeps the caller's value,
        ' which is -1 from ChkNeedToLimit.
        ChkNeedToLimit_Sub = setFlg

    End Function

End Class
End Namespace
