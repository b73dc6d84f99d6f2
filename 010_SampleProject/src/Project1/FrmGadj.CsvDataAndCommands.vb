' Reads tagged sections from a CSV stream into the form's auto-measurement defaults and extraction
' list, and handles the form's command buttons and parameter grids. GetDiscernment reads the next
' non-comment line and reports its section tag. GetData then parses one split line for that tag
' and reports, through its ByRef counter, how many items it consumed. Most handlers share StopFlg
' and LoadFlg as gates: they return early while StopFlg is set or before LoadFlg is, and CmdUpd
' sets StopFlg itself while it sends. Mode toggles switch each parameter grid between editable and
' read-only, and leaving edit mode or confirming a grid-button action pushes values out through
' the matching Update_n routine.
Namespace Project1
Partial Class FrmGadj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Section tags that GetDiscernment recognises in the first comma-separated field. GetData acts
    ''' only on the last two, so a line passed to it with m_AutoFileIndex stores nothing but still
    ''' reports its item count.
    ''' </summary>
    Private Const m_AutoFileIndex As String = "AutoData"
    Private Const m_AutoSelection As String = "AUTO SELECTION"
    Private Const m_ExtractParameter As String = "EXT PARA"

#Region "CSVデータの取得"
    ''' <summary>
    ''' Returns the trimmed first field when it is one of the known tags, "CSV END" at end of stream
    ''' or on any read error, and otherwise the whole trimmed line. Only one non-comment line is
    ''' consumed per call.
    ''' </summary>
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String

        Dim ret As String = ""

        Try
            If sr.getEof Then
                ret = "CSV END"
                Return Trim(ret)
            End If
            ' Continue Do jumps to the Until test, so comment lines are skipped until a real line
            ' appears. If the stream ends after only comments, the loop exits and the result falls
            ' through to "CSV END".
            Do
                ret = sr.LineInput
                Dim buf() As String = Split(ret, ",")
                ' A line whose first field begins with "#" is treated as a comment.
                If Strings.Left(Trim(buf(0)), 1) = "#" Then Continue Do
                Select Case Trim(buf(0))
                    Case m_AutoFileIndex, m_AutoSelection, m_ExtractParameter
                        ret = Trim(buf(0))
                    Case "CSV END", "END"
                        ret = Trim(buf(0))

                End Select
                ' Leaves after the first non-comment line whether or not its tag was recognised.
                ' For example, "12, 3" is not a tag, so ret keeps the full line and "12, 3" is
                ' returned.
                Exit Try
            Loop Until sr.getEof
            ret = "CSV END"

        Catch ex As Exception
            ret = "CSV END"
        End Try

        Return Trim(ret)

    End Function
    ''' <summary>
    ''' Parses one split CSV line for section p_Type. With Write False nothing is stored, but i is
    ''' still set to the item count. i becomes 0 on an empty array or on any exception.
    ''' </summary>
    Private Sub GetData(ByRef GetItem() As String, _
                        ByRef i As Integer, _
                        ByVal p_Type As String, _
                        Optional ByRef Write As Boolean = True)

        Dim id As Integer = 0

        Try

            ' Exit Sub inside Try still runs Finally, so i is set from id, which is still 0.
            If GetItem.Length <= 0 Then Exit Sub

            Dim data_idmax As Integer = GetItem.Length

            If Write Then
                Select Case p_Type
                    Case m_AutoSelection
                        ' Defaults are reset before parsing, so a short line leaves the missing
                        ' fields at these values. For example, items {"AUTO SELECTION","true","3"}
                        ' give Auto True, SelectMeasure 3, MeasureCount 0, Assortment -1 and No
                        ' -1.
                        m_Default_Value.Auto = False
                        m_Default_Value.SelectMeasure = 0
                        m_Default_Value.MeasureCount = 0
                        m_Default_Value.MeasureTime = 0
                        m_Default_Value.Assortment = -1
                        m_Default_Value.No = -1
                        m_Default_Value.FreqAuto = False
                        For id = 0 To data_idmax - 1
                            Select Case id
                                ' Field 0 holds the tag itself and is ignored. Fields beyond index
                                ' 6 are read but have no case.
                                Case 0
                                Case 1 : If Trim(GetItem(id)).ToUpper = "TRUE" Then m_Default_Value.Auto = True
                                ' Non-numeric text such as "abc" keeps the default. Numeric text
                                ' is stored through implicit conversion from String.
                                Case 2 : If IsNumeric(GetItem(id)) Then m_Default_Value.SelectMeasure = GetItem(id)
                                Case 3 : If IsNumeric(GetItem(id)) Then m_Default_Value.MeasureCount = GetItem(id)
                                Case 4 : If IsNumeric(GetItem(id)) Then m_Default_Value.MeasureTime = GetItem(id)
                                Case 5 : If IsNumeric(GetItem(id)) Then m_Default_Value.Assortment = GetItem(id)
                                Case 6 : If IsNumeric(GetItem(id)) Then m_Default_Value.No = GetItem(id)
                            End Select
                        Next

                    Case m_ExtractParameter
                        ' For this section, fields 0 and 1 are the assortment and number. Both
                        ' start at -1 so that a missing or non-numeric field can be detected
                        ' below.
                        Dim vp As New Extract_Para
                        vp.Assortment = -1
                        vp.No = -1
                        For id = 0 To data_idmax - 1
                            Select Case id
                                Case 0 : If IsNumeric(GetItem(id)) Then vp.Assortment = GetItem(id)
                                Case 1 : If IsNumeric(GetItem(id)) Then vp.No = GetItem(id)
                            End Select
                        Next

                        ' An entry is kept only when both values are non-negative. For example,
                        ' "3,abc" leaves No at -1 and the line is dropped without error.
                        If vp.Assortment >= 0 And vp.No >= 0 Then
                            m_Extract_Para.Add(vp)
                        End If
                End Select
            End If
            ' Success reports the full length, e.g. 7 for a seven-field AUTO SELECTION line, even
            ' though only fields 1 to 6 are used.
            id = data_idmax
        Catch ex As Exception
            ' Values already assigned to m_Default_Value before the fault are not rolled back.
            id = 0
        Finally
            i = id
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Shows the selection dialog modally and releases it before acting. Updata_Custom runs only
    ''' when the dialog closed with OK.
    ''' </summary>
    Private Sub CmdCust_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCust.Click

        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        FrmGadjSelect = New FrmGadjSelect
        Dim ret As DialogResult = FrmGadjSelect.ShowDialog
        FrmGadjSelect.Dispose()
        FrmGadjSelect = Nothing

        If ret = Windows.Forms.DialogResult.OK Then Call Updata_Custom()

    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it takes effect only if it is attached to the mode buttons
    ''' elsewhere.
    ''' </summary>
    Private Sub CmdMode_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
        CmdMode_CheckedChangedSub(sender)

    End Sub
    ''' <summary>
    ''' Switches grid n between edit state (sender checked) and non-edit state, using sender.Name to
    ''' pick the grid. Focus is passed through to Update_n when edit ends.
    ''' </summary>
    Private Sub CmdMode_CheckedChangedSub(ByVal sender As Object, Optional Focus As Boolean = True)

        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        ' sender is late-bound, so it must expose Checked, BackColor, Text and Name. The caption
        ' comes from the resource manager.
        Dim enable As Boolean = sender.Checked
        If enable Then
            sender.BackColor = SystemColors.GradientActiveCaption
            sender.Text = GLB15.rm.GetString("FrmGadj_CmdMode_Monitor").ToString                    '20130510
        Else
            sender.BackColor = SystemColors.Control
            sender.Text = GLB15.rm.GetString("FrmGadj_CmdMode_Edit").ToString                       '20130510
        End If

        Select Case sender.Name
            Case "_CmdMode_0"

                'Param Write 
                For id As Short = 0 To dvgParam_0.RowCount - 1
                    ' Send is enabled inside the row loop, so with zero rows the Send button keeps
                    ' its previous state.
                    dvgParam_0.Rows(id).Cells(1).ReadOnly = Not enable
                    _CmdSend_0.Enabled = enable             'Send
                Next

                ' Unchecking pushes the grid's values through Update_0 with its first argument
                ' True, which CmdSend_Click does not pass.
                If Not enable Then
                    Update_0(True, Focus)
                End If

            Case "_CmdMode_1"

                For id As Short = 0 To dvgParam_1.RowCount - 1

                    'Param Click  
                    If Not enable Then
                        ' In edit state, columns 1 and 2 become button cells that the CellClick
                        ' handler acts on; otherwise they revert to plain text cells.
                        Dim c1 As New DataGridViewTextBoxCell        'テキストボックス型
                        dvgParam_1.Rows(id).Cells(1) = c1
                        Dim c2 As New DataGridViewTextBoxCell        'テキストボックス型
                        dvgParam_1.Rows(id).Cells(2) = c2
                    Else
                        Dim c1 As New DataGridViewButtonCell         'ボタン型
                        dvgParam_1.Rows(id).Cells(1) = c1
                        Dim c2 As New DataGridViewButtonCell         'ボタン型
                        dvgParam_1.Rows(id).Cells(2) = c2
                    End If
                    ' Replaced cells do not keep the earlier style, so both columns are restyled
                    ' gray after every swap.
                    For j As Short = 1 To 2
                        dvgParam_1.Rows(id).Cells(j).Style.ForeColor = Color.Black
                        dvgParam_1.Rows(id).Cells(j).Style.BackColor = Color.LightGray
                        dvgParam_1.Rows(id).Cells(j).Style.SelectionForeColor = Color.Black
                        dvgParam_1.Rows(id).Cells(j).Style.SelectionBackColor = Color.LightGray
                    Next

                    'Param Write 

                    dvgParam_1.Rows(id).Cells(3).ReadOnly = Not enable
                    dvgParam_1.Rows(id).Cells(4).ReadOnly = Not enable
                    dvgParam_1.Rows(id).Cells(5).ReadOnly = Not enable
                    _CmdSend_1.Enabled = enable             'Send
                Next

                If Not enable Then
                    Update_1(True, Focus)
                End If

            Case "_CmdMode_2"

                ' Same cell swap as grid 1, but four value columns (3 to 6) follow the edit state
                ' here.
                For id As Short = 0 To dvgParam_2.RowCount - 1
                    If Not enable Then
                        Dim c1 As New DataGridViewTextBoxCell        'テキストボックス型
                        dvgParam_2.Rows(id).Cells(1) = c1
                        Dim c2 As New DataGridViewTextBoxCell        'テキストボックス型
                        dvgParam_2.Rows(id).Cells(2) = c2
                    Else
                        Dim c1 As New DataGridViewButtonCell         'ボタン型
                        dvgParam_2.Rows(id).Cells(1) = c1
                        Dim c2 As New DataGridViewButtonCell         'ボタン型
                        dvgParam_2.Rows(id).Cells(2) = c2
                    End If
                    For j As Short = 1 To 2
                        dvgParam_2.Rows(id).Cells(j).Style.ForeColor = Color.Black
                        dvgParam_2.Rows(id).Cells(j).Style.BackColor = Color.LightGray
                        dvgParam_2.Rows(id).Cells(j).Style.SelectionForeColor = Color.Black
                        dvgParam_2.Rows(id).Cells(j).Style.SelectionBackColor = Color.LightGray
                    Next

                    'Param Write 
                    dvgParam_2.Rows(id).Cells(3).ReadOnly = Not enable
                    dvgParam_2.Rows(id).Cells(4).ReadOnly = Not enable
                    dvgParam_2.Rows(id).Cells(5).ReadOnly = Not enable
                    dvgParam_2.Rows(id).Cells(6).ReadOnly = Not enable

                    _CmdSend_2.Enabled = enable             'Send
                Next

                If Not enable Then
                    Update_2(True, Focus)
                End If

            ' Grid 3 follows the grid 0 pattern: a single writable column and no cell swap.
            Case "_CmdMode_3"

                'Param Write 
                For id As Short = 0 To dvgParam_3.RowCount - 1
                    dvgParam_3.Rows(id).Cells(1).ReadOnly = Not enable
                    _CmdSend_3.Enabled = enable             'Send
                Next

                If Not enable Then
                    Update_3(True, Focus)
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Disables its own button for the duration so a second toggle cannot start mid-change. Every
    ''' exit path re-enables it.
    ''' </summary>
    Private Sub CmdMeasure_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CmdMeasure.CheckedChanged
        CmdMeasure.Enabled = False
        If StopFlg Then CmdMeasure.Enabled = True : Exit Sub
        If Not LoadFlg Then CmdMeasure.Enabled = True : Exit Sub

        Dim enable As Boolean = sender.Checked

        If enable Then
            CmdMeasure.BackColor = SystemColors.GradientActiveCaption
            sender.Text = GLB15.rm.GetString("FrmGadj_CmdMeasure_Stop").ToString                '2013051
            ' Starting a measurement clears the monitor grid and reinitialises the autotune data
            ' before any new samples arrive.
            dvgMon.RowCount = 0
            Init_m_autotune_data()
        Else
            CmdMeasure.BackColor = SystemColors.Control
            sender.Text = GLB15.rm.GetString("FrmGadj_CmdMeasure_Start").ToString               '2013051
            ' Stopping only sets a Tag flag on both timers; the timers are not stopped here.
            Timer1.Tag = True
            Timer2.Tag = True
        End If
        ' Measurement settings are locked while a measurement runs and unlocked when it stops.
        cobMeasure.Enabled = Not enable
        txtMeasureCount.Enabled = Not enable
        txtMeasureTime.Enabled = Not enable
        CmdMeasure.Enabled = True
    End Sub
    ''' <summary>
    ''' Sends the first selected data row, if any. Runs from either the grid's CmdUpd event or the
    ''' update button.
    ''' </summary>
    Public Sub CmdUpd() Handles dvgData.CmdUpd, CmdUpdVal.Click
        EnterRow = -1

        For dataRow As Integer = 0 To dvgData.RowCount - 1
            If dvgData.Rows(dataRow).Selected = True Then
                EnterRow = dataRow
                Exit For
            End If
        Next


        If EnterRow <> -1 Then
            ' StopFlg stays set during SendOne and SetFocusPA, so handlers that check it return
            ' immediately meanwhile.
            StopFlg = True
            CmdUpdVal.Enabled = False
            dvgData.Enabled = False

            SendOne()
            SetFocusPA()

            StopFlg = False
            dvgData.Focus()
            RepaintPA()
            EditBuf = ""

            ' Caches the stored user data indexed by the current row's assortment and number
            ' cells.
            GridPoolData = GLB_user_data(dvgData.CurrentRow.Cells.Item("dvgCAssortment").Value, dvgData.CurrentRow.Cells.Item("dvgCNo").Value)

        End If
    End Sub
    ''' <summary>
    ''' Steps the value by one within its limits. For example, a value already at txtGousei_Maximum
    ''' makes Up do nothing. Both buttons stay disabled until the step finishes.
    ''' </summary>
    Private Sub cmdGousei_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdGouseiUp.Click, cmdGouseiDown.Click
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        cmdGouseiUp.Enabled = False
        cmdGouseiDown.Enabled = False

        Select Case sender.Name
            Case "cmdGouseiUp"
                If txtGousei_Value < txtGousei_Maximum Then

                    UpdateGouseiSettei(1)
                    ' The change tracker is set to the value as it stands after
                    ' UpdateGouseiSettei.
                    txtGousei_Change = txtGousei_Value

                End If
            Case "cmdGouseiDown"
                If txtGousei_Value > txtGousei_Minimum Then

                    UpdateGouseiSettei(-1)
                    txtGousei_Change = txtGousei_Value

                End If
        End Select

        cmdGouseiUp.Enabled = True
        cmdGouseiDown.Enabled = True

    End Sub
    ''' <summary>
    ''' Picks the grid's Update routine from the button name and uses its default arguments. Has no
    ''' Handles clause, so it must be wired elsewhere.
    ''' </summary>
    Private Sub CmdSend_Click(ByVal sender As Object, ByVal e As EventArgs)
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        Select Case sender.Name
            Case "_CmdSend_0"
                Update_0()

            Case "_CmdSend_1"
                Update_1()

            Case "_CmdSend_2"
                Update_2()

            Case "_CmdSend_3"
                Update_3()
        End Select

    End Sub
    ''' <summary>
    ''' Handles the column 1 and 2 buttons of grid 1, and only while that grid's mode reports edit
    ''' state. Any exception is caught and ignored, so a failed update gives no message.
    ''' </summary>
    Private Sub dvgParam_1_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgParam_1.CellClick
        If e.RowIndex < 0 Then Exit Sub '見出しの場合は処理を抜ける
        If dvgParam_1.RowCount = 0 Then Exit Sub
        If dvgParam_1.CurrentCell Is Nothing Then Exit Sub 'セルの選択がない場合は処理を抜ける
        If dvgParam_1.CurrentCell.RowIndex < 0 Then Exit Sub
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        If GetCmdModeStatus(CmdMode(1)) = False Then '編集以外は処理を抜ける

            Exit Sub

        End If

        Try

            Select Case e.ColumnIndex

                Case 1 ''剛性

                    Dim Msg As String

                    ' %NO% comes from the row's column 0 and %VALUE% from the displayed label
                    ' text.
                    Msg = Replace(GLB15.rm.GetString("FrmGadj_Tekiou_Set_Kakunin").ToString, "%NO%", dvgParam_1.Rows(e.RowIndex).Cells(0).Value)
                    Msg = Replace(Msg, "%VALUE%", lblKyoushin.Text)                           '20130510 ' 剛性値 
                    ' Cleared before the modal box so that a communication resume during the
                    ' dialog can be detected after it closes.
                    com.ComResume = False
                    Select Case MsgBox(Msg, MsgBoxStyle.OkCancel)

                        Case MsgBoxResult.Ok
                            ' If communication resumed while the box was open, the action is
                            ' refused and a message is shown, with a Wi-Fi variant.
                            If com.ComResume = True Then    '2014/05/23 通信中にPCが操作中
                                If GLB_CommType = EnumCommType.usewifi Then
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                                Else
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                                End If

                            Else
                                Dim item As Short
                                Dim arg As String
                                ' Takes the first command-format entry of kind index 2 and scales
                                ' the autotune value at that same index using grid-data row 2 for
                                ' this row. If none matches, cell 3 is left as is but Update_1
                                ' still runs.
                                For item = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                                    If GLB_RealtimeAutoTuningCommandFormat(item).Kind = m_CmdFormatKind(2) Then       ''Supue
                                        Dim Id As Short = 2
                                        arg = GetScalingValue(GLB_autotune_data(item), GridDataFordvgParam(Id, e.RowIndex).Scale)
                                        dvgParam_1.Rows(e.RowIndex).Cells(3).Value = arg
                                        Exit For
                                    End If
                                Next
                                Update_1()
                            End If
                        Case MsgBoxResult.Cancel

                    End Select

                Case 2

                    Dim Msg As String

                    Msg = Replace(GLB15.rm.GetString("FrmGadj_Tekiou_Clear_Kakunin").ToString, "%NO%", dvgParam_1.Rows(e.RowIndex).Cells(0).Value)
                    com.ComResume = False
                    Select Case MsgBox(Msg, MsgBoxStyle.OkCancel)

                        Case MsgBoxResult.Ok
                            If com.ComResume Then
                                If GLB_CommType = EnumCommType.usewifi Then
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                                Else
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                                End If
                            Else
                                Dim arg As String
                                Dim Id As Short = 2 ''Supue

                                ' Clearing puts the scaled maximum in column 3 and fixed values 2
                                ' and 0 in columns 4 and 5 before sending.
                                arg = GetScalingValue(GridDataFordvgParam(Id, e.RowIndex).max_data, GridDataFordvgParam(Id, e.RowIndex).Scale)
                                dvgParam_1.Rows(e.RowIndex).Cells(3).Value = arg

                                dvgParam_1.Rows(e.RowIndex).Cells(4).Value = 2
                                dvgParam_1.Rows(e.RowIndex).Cells(5).Value = 0

                                Update_1()
                            End If

                        Case MsgBoxResult.Cancel

                    End Select
            End Select

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Mirrors the grid 1 handler for grid 2, using command-format kind index 3, grid-data row 5
    ''' and its own message keys. Any exception is swallowed.
    ''' </summary>
    Private Sub dvgParam_2_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgParam_2.CellClick
        If e.RowIndex < 0 Then Exit Sub '見出しの場合は処理を抜ける
        If dvgParam_2.RowCount = 0 Then Exit Sub
        If dvgParam_2.CurrentCell Is Nothing Then Exit Sub 'セルの選択がない場合は処理を抜ける
        If dvgParam_2.CurrentCell.RowIndex < 0 Then Exit Sub
        If StopFlg Then Exit Sub
        If Not LoadFlg Then Exit Sub

        If GetCmdModeStatus(CmdMode(2)) = False Then '編集以外は処理を抜ける

            Exit Sub

        End If

        Try
            Select Case e.ColumnIndex

                Case 1


                    Dim Msg As String

                    Msg = Replace(GLB15.rm.GetString("FrmGadj_Seishin_Set_Kakunin").ToString, "%NO%", dvgParam_2.Rows(e.RowIndex).Cells(0).Value)
                    Msg = Replace(Msg, "%VALUE%", lblShindou.Text)                           '20130510 '振動除去値

                    com.ComResume = False
                    Select Case MsgBox(Msg, MsgBoxStyle.OkCancel)

                        Case MsgBoxResult.Ok
                            If com.ComResume = True Then    '2014/05/23 通信中にPCが操作中
                                If GLB_CommType = EnumCommType.usewifi Then
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                                Else
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                                End If

                            Else
                                Dim item As Short
                                Dim arg As String
                                For item = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
                                    If GLB_RealtimeAutoTuningCommandFormat(item).Kind = m_CmdFormatKind(3) Then       ''Vibration
                                        Dim Id As Short = 5
                                        arg = GetScalingValue(GLB_autotune_data(item), GridDataFordvgParam(Id, e.RowIndex).Scale)
                                        dvgParam_2.Rows(e.RowIndex).Cells(3).Value = arg
                                        Exit For
                                    End If
                                Next
                                Update_2()
                            End If
                        Case MsgBoxResult.Cancel

                    End Select
                Case 2


                    Dim Msg As String

                    Msg = Replace(GLB15.rm.GetString("FrmGadj_Seishin_Clear_Kakunin").ToString, "%NO%", dvgParam_2.Rows(e.RowIndex).Cells(0).Value)
                    com.ComResume = False
                    Select Case MsgBox(Msg, MsgBoxStyle.OkCancel)

                        Case MsgBoxResult.Ok
                            If com.ComResume Then
                                If GLB_CommType = EnumCommType.usewifi Then
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                                Else
                                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                                End If
                            Else
                                ' Clearing zeroes all four value columns, 3 to 6, before Update_2
                                ' sends them.
                                dvgParam_2.Rows(e.RowIndex).Cells(3).Value = 0                 '    Set  ''CL制振周波数1
                                dvgParam_2.Rows(e.RowIndex).Cells(4).Value = 0                 '    Set  ''CL制振ダンピング1
                                dvgParam_2.Rows(e.RowIndex).Cells(5).Value = 0                 '    Set  ''CL制振周波数2
                                dvgParam_2.Rows(e.RowIndex).Cells(6).Value = 0                 '    Set  ''CL制振ダンピング2

                                Update_2()
                            End If
                        Case MsgBoxResult.Cancel

                    End Select
            End Select


        Catch ex As Exception

        End Try

    End Sub
End Class
End Namespace
