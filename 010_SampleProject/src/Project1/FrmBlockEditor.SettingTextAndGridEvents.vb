' Decodes packed integer command and setting words into readable "name:value" text for the block
' editor, and handles the editor's toolbar, message timers, unit labels and key-by-key value
' editing in its two grids. Each Exchg function resets one entry of P_EditINListPC, P_TaskINList
' or P_CstmINList, walks a global field table to cut bit fields out of the value, stores each
' field in that entry and builds a comma-separated description. The four functions differ in
' whether fields are read from the top or the bottom bits and in how negative values are
' recovered. The grid handlers share EditBufBP/EditBufGP as the text being typed and StopFlg as a
' guard that makes CellEnter, CellLeave and click handlers do nothing while a value is sent or
' edit mode is being changed.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports FFTTuning
Imports DataGridViewNumericUpDownElements
Imports System.Drawing.Printing

Namespace Project1
Partial Friend Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns a programmable command held in two words into text such as "Name, A:3, B:On". Value_C
    ''' carries the command code in its top bits followed by input fields, and fields that run past
    ''' BIT_MAX continue in Value_D. On success the decoded items, the command index (Csel) and the
    ''' field count are stored in P_EditINListPC(indexL). On an early exit the result stays the
    ''' not-defined text, or the not-set text when both words are zero.
    ''' </summary>
    Private Function ExchgToProgSetting(Value_C As Integer, Value_D As Integer, indexL As Integer) As String
        ExchgToProgSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError") 'プログラマブルコマンドが登録されていない
        Dim ii, jj As Integer
        Dim SerchNo As Integer = -1, content As String = "", part As String = ""
        Dim fter As Long, tmp As Long
        Dim size As Integer = 0
        Try
            ' An all-zero pair only changes the fallback text; decoding still runs and, if it
            ' completes, its text replaces this one.
            If Value_C = 0 AndAlso Value_D = 0 Then
                ExchgToProgSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet") '設定なし
            End If
            ' The entry is reinitialized before decoding, so it is reset even when no command
            ' matches.
            P_EditINListPC(indexL).Initialize(63)
            Dim Max, Min, divi, signbit As Long
            Dim fsigned As Boolean
            For ii = 0 To GLB_ProgramableCommand.Length - 1
                With GLB_ProgramableCommand(ii)
                    ' Compares the top .size bits of Value_C with each command's code; for
                    ' example, with BIT_MAX 32 and .size 8, Value_C is shifted right 24 and masked
                    ' with 255. The first table entry that matches wins.
                    If CInt((Value_C >> (BIT_MAX - .size)) And (2 ^ .size - 1)) = .code Then
                        size += .size
                        ' SerchNo is later used as an index into GLB_ProgramableCommand, so .no
                        ' has to equal the entry's own position in that array.
                        SerchNo = .no
                        Exit For
                    End If
                End With
            Next ii
            If SerchNo < 0 Then
                Exit Function
            End If

            content = GLB_ProgramableCommand(SerchNo).name & ", "
            For ii = 0 To GLB_ProgramableCommand(SerchNo).count - 1
                With GLB_ProgramableCommand(SerchNo).input(ii)
                    Max = Long.Parse(GLB_OperationCombo(.Index).max)
                    Min = Long.Parse(GLB_OperationCombo(.Index).min)
                    ' size is the running bit count from the top of Value_C: the code width plus
                    ' the widths of the inputs so far, which gives the end position of the field
                    ' being extracted.
                    size += .bitsize
                    fter = (2 ^ .bitsize) - 1
                    signbit = 2 ^ (.bitsize - 1)
                    fsigned = (Min < 0)
                    ' Once the running count passes BIT_MAX, the field lies in the second word and
                    ' its end is counted as size - BIT_MAX bits from Value_D's top. E.g. with
                    ' BIT_MAX 32, an 8-bit field ending at 40 is Value_D shifted right 24 and
                    ' masked with 255.
                    If size > BIT_MAX Then
                        tmp = (Value_D >> (BIT_MAX - (size - BIT_MAX))) And fter
                        ' Fields whose operation allows a negative Min are read as two's
                        ' complement. If the field's top bit is set, the bits from
                        ' CalcSignedBitHigh(.bitsize) are ORed in above it so the value widens as
                        ' negative; a 4-bit raw 14 has sign bit 8 set and takes this path.
                        If fsigned AndAlso (tmp And signbit) Then
                            tmp = CalcSignedBitHigh(.bitsize) Or tmp
                        End If
                    Else
                        tmp = (Value_C >> (BIT_MAX - size)) And fter
                        If fsigned AndAlso (tmp And signbit) Then
                            tmp = CalcSignedBitHigh(.bitsize) Or tmp
                        End If
                    End If
                    ' Out-of-range values are clamped to the operation's Max/Min rather than
                    ' rejected, so the stored item lies within the range.
                    If tmp > Max Then
                        tmp = Max
                    ElseIf tmp < Min Then
                        tmp = Min
                    End If
                    P_EditINListPC(indexL).Item(ii) = tmp
                    ' A COMBO field must equal one of the operation's listed numbers, and a value
                    ' with no entry ends the decode with the fallback text. A SPIN field is shown
                    ' as the number itself.
                    Select Case GLB_OperationCombo(.Index).kind
                        Case "COMBO"
                            For jj = 0 To GLB_OperationCombo(.Index).input.Length - 1
                                If tmp = Long.Parse(GLB_OperationCombo(.Index).input(jj).No) Then
                                    part = .Name & ":" & GLB_OperationCombo(.Index).input(jj).Name & ", "
                                    Exit For
                                End If
                            Next jj
                            If part <> "" Then
                                content &= part
                            Else
                                Exit Function
                            End If
                            part = ""
                        Case "SPIN"
                            content &= .Name & ":" & tmp & ", "
                            part = ""
                    End Select
                End With
            Next ii
            ' TrimEnd removes the trailing ", " left after the last field; a command with no
            ' inputs yields just its name.
            ExchgToProgSetting = content.TrimEnd(",", " ")
            ' Csel and Count are written only here, after every field has decoded.
            P_EditINListPC(indexL).Csel = SerchNo
            P_EditINListPC(indexL).Count = GLB_ProgramableCommand(SerchNo).count
        Catch ex As Exception
            ' Any exception, such as Min/Max text that Long.Parse rejects or a table index out of
            ' range, replaces the result with the unusual-command text.
            ExchgToProgSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualCommandError") '異常な指令値です
        End Try
    End Function

    ''' <summary>
    ''' Decodes a task operation word into text using the fixed field list GLB_TaskOpeCommand,
    ''' storing each field in P_TaskINList(index). Fields are packed from the top, with each
    ''' .size-bit field following the previous one below BIT_MAX, and there is no sign handling or
    ''' clamping.
    ''' </summary>
    Private Function ExchgToTaskSetting(Value As Integer, index As Integer) As String
        ExchgToTaskSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError") '未定義
        Dim ii, jj As Integer
        Dim content As String = "", part As String = ""
        Dim size, tmp As Integer
        Dim size_all As Integer = 0
        ' Initialize runs before the Try, so an exception there is not turned into the
        ' unusual-value text.
        P_TaskINList(index).Initialize(63)
        Try
            If Value = 0 Then
                ExchgToTaskSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet") '設定 無し
            End If
            For ii = 0 To GLB_TaskOpeCommandCount - 1
                With GLB_TaskOpeCommand(ii)
                    size_all += .size
                    ' size is reused here as the field mask, so a 3-bit field gives (1 << 3) - 1 =
                    ' 7. With sizes 2 then 3, the first field is (Value >> (BIT_MAX - 2)) And 3
                    ' and the second is (Value >> (BIT_MAX - 5)) And 7.
                    size = (1 << .size) - 1
                    tmp = (Value >> (BIT_MAX - size_all)) And size
                    P_TaskINList(index).Item(ii) = tmp
                    Select Case .kind
                        Case "COMBO"
                            For jj = 0 To .input.Length - 1
                                ' Only a value listed among the field's inputs is accepted;
                                ' otherwise the function exits, leaving the fallback text and
                                ' Count unset.
                                If tmp = CInt(.input(jj).No) Then
                                    part = .name & ":" & .input(jj).Name
                                    Exit For
                                End If
                            Next
                            If part <> "" Then
                                content &= part & ", "
                            Else
                                Exit Function
                            End If
                            part = ""
                        Case "SPIN"
                            part = .name & ":" & tmp
                            content &= part & ", "
                            part = ""
                    End Select
                End With
            Next ii
            ExchgToTaskSetting = content.TrimEnd(",", " ")
            P_TaskINList(index).Count = GLB_TaskOpeCommandCount
        Catch ex As Exception
            ExchgToTaskSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualError") '異常な値です
        End Try
    End Function

    ''' <summary>
    ''' Decodes custom enable flags from the low bits upward: the first field sits at bit 0 and
    ''' size_all, advanced after each field, gives the next shift. A field's value is used directly
    ''' as a position in .input, so it must be below .input.Length or the decode stops with the
    ''' fallback text.
    ''' </summary>
    Private Function ExchgToCustomEnable(Value As Integer, index As Integer) As String
        ExchgToCustomEnable = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError")
        Dim ii, jj As Integer
        Dim content As String = "", part As String = ""
        Dim size, tmp As Integer
        Dim size_all As Integer = 0
        P_CstmINList(index).Initialize(63)
        Try
            If Value = 0 Then
                ExchgToCustomEnable = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet") '設定 無し
            End If
            For ii = 0 To GLB_CustomEnableListCount - 1
                With GLB_CustomEnableList(ii)
                    size = (1 << .size) - 1
                    ' E.g. with sizes 1 then 2, field 0 is Value And 1 and field 1 is (Value >> 1)
                    ' And 3.
                    tmp = (Value >> size_all) And size
                    P_CstmINList(index).Item(ii) = tmp
                    For jj = 0 To .input.Length - 1
                        If tmp = jj Then
                            part = .name & ":" & .input(jj)
                            Exit For
                        End If
                    Next
                    If part = "" Then
                        Exit Function
                    End If
                    content &= part & ", "
                    part = ""
                    ' size_all advances after extraction, not before as in ExchgToTaskSetting,
                    ' because counting starts at bit 0 here.
                    size_all += .size
                End With
            Next ii
            ExchgToCustomEnable = content.TrimEnd(",", " ")
            P_CstmINList(index).Count = GLB_CustomEnableListCount
        Catch ex As Exception
            ExchgToCustomEnable = rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualError") '異常な値です
        End Try

    End Function

    ''' <summary>
    ''' Decodes a custom parameter's value for row index of dgvData_custom. The row's assortment and
    ''' number select the matching GLB_CustomParaList entry, whose inputs are unpacked from the low
    ''' bits upward. That entry's array position becomes Csel.
    ''' </summary>
    Private Function ExchgToCustomSetting(Value As Integer, index As Integer) As String
        ExchgToCustomSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError")
        Dim ii, jj As Integer
        Dim content As String = "", part As String = ""
        Dim size, tmp As Integer
        Dim Assort, No As Integer
        Dim SerchNo As Integer = -1
        Dim val, Max, Min, ber As Long
        Dim size_all As Integer = 0
        P_CstmINList(index).Initialize(63)
        Try
            If Value = 0 Then
                ExchgToCustomSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet") '設定 無し
            End If
            ' The bit layout depends on which parameter the row shows, so the lookup needs these
            ' two cells; a row with no matching entry leaves the fallback text.
            With dgvData_custom.Rows(index)
                Assort = CInt(.Cells("dgvCAssortment_custom").Value)
                No = CInt(.Cells("dgvCNo_custom").Value)
            End With

            For ii = 0 To GLB_CustomParaListCount - 1
                With GLB_CustomParaList(ii)
                    If .Assort = Assort AndAlso .No = No Then
                        SerchNo = ii
                        Exit For
                    End If
                End With
            Next

            If SerchNo < 0 Then
                Exit Function
            End If

            For ii = 0 To GLB_CustomParaList(SerchNo).Count - 1
                With GLB_CustomParaList(SerchNo).input(ii)
                    ber = (2 ^ (.bitsize)) - 1
                    val = (Value >> size_all) And ber
                    Max = Long.Parse(GLB_OperationCombo(.Index).max)
                    Min = Long.Parse(GLB_OperationCombo(.Index).min)
                    ' Fields are stored unsigned, so a raw value above Max is moved back into the
                    ' range by subtracting its width Max - Min + 1. With Min -8 and Max 7, raw 12
                    ' becomes 12 - 16 = -4.
                    If val > Max Then
                        val -= (Max - Min) + 1
                    ElseIf val < Min Then
                        val = 0 - val + val - ((Max - Min) + 1)
                    End If
                    ' The adjusted value is what gets stored and what the COMBO match and SPIN
                    ' text use.
                    P_CstmINList(index).Item(ii) = val
                    size_all += .bitsize
                    Select Case GLB_OperationCombo(.Index).kind
                        Case "COMBO"
                            For jj = 0 To GLB_OperationCombo(.Index).input.Length - 1
                                If val = Long.Parse(GLB_OperationCombo(.Index).input(jj).No) Then
                                    part = .Name & ":" & GLB_OperationCombo(.Index).input(jj).Name & ", "
                                    Exit For
                                End If
                            Next
                            If part <> "" Then
                                content &= part
                            Else
                                Exit Function
                            End If
                            part = ""
                        Case "SPIN"
                            content &= .Name & ":" & val & ", "
                            part = ""
                    End Select
                End With
            Next
            ExchgToCustomSetting = content.TrimEnd(",", " ")
            P_CstmINList(index).Csel = SerchNo
            P_CstmINList(index).Count = GLB_CustomParaList(SerchNo).Count
        Catch ex As Exception
            ExchgToCustomSetting = rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualError")
        End Try
    End Function

    ''' <summary>
    ''' Shows msg on the status bar through Panaterm.UpdStat when it is not empty, and shows the
    ''' wait cursor while SW is True. Both parameters are ByRef but are only read.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub TimDispMessage_Tick(sender As Object, e As EventArgs) Handles TimDispMessage.Tick
        ' The timer is disabled first so it acts as a one-shot and cannot tick again while the
        ' modal message box is open.
        TimDispMessage.Enabled = False
        If Me.IsDisposed = False Then
            ' The warning appears only when a port is set and the parameters are out of sync, and
            ' not once the form has been disposed.
            If GLB_ParaSync = False And GLB_Port <> 0 Then
                MsgBox(rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Mess").ToString, , rm.GetString("FrmPara_FrmPara_TimMsgParaNotSend_Tick_Title").ToString)
            End If
        End If
    End Sub

    'ボーレート変更後パラメータの有効になるタイミング通知メッセージ終了タイマーイベント
    Private Sub TimShowValidAfterBoot_Tick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TimShowValidAfterBoot.Tick
        ' Disabled before the message box for the same one-shot reason as TimDispMessage_Tick.
        Me.TimShowValidAfterBoot.Enabled = False
        MsgBox(rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Mess").ToString, , rm.GetString("FrmPara_FrmPara_TimShowValidAfterBoot_Tick_Title").ToString)
    End Sub

    ''' <summary>
    ''' Keeps each toolbar button and its menu counterpart enabled together: receive and send follow
    ''' fOnline, and EEPROM writing follows GLB_ParaSyncSys. Nothing is touched once the form is
    ''' disposed.
    ''' </summary>
    Private Sub BtnEnabledChange()

        If Me.IsDisposed = False Then
            Recv.Enabled = fOnline '通信ボタン有効

            'ZENPAN,STD-2012/08/15,1行追加
            MnuPrmZyuShin.Enabled = fOnline

            Send.Enabled = fOnline 'PC→サーボボタン有効

            'ZENPAN,STD-2012/08/15,1行追加
            MnuPrmSoushin.Enabled = fOnline


            EEP.Enabled = GLB_ParaSyncSys   'EEPROM書き込みボタン有効

            'ZENPAN,STD-2012/08/15,1行追加
            MnuEepromKakikomi.Enabled = GLB_ParaSyncSys

        End If

    End Sub

    'BPの単位を切り替え
    Private Sub BPUnitChange(ByVal acc As Integer, ByVal dec As Integer)
        ' For every unit-change rule, finds the BP grid row with the same main/sub index,
        ' assortment and number and rebuilds its unit text. Rules with Type True use dec and the
        ' parameter at Depress_Index; the others use acc and Press_Index. An index below 0 leaves
        ' tmp at -1.
        Dim ii, zz As Integer
        Dim tmp As Integer
        Dim OptionalVal As Integer
        For ii = 0 To GLB_UnitChange_Count - 1
            For zz = 0 To GridDataBP.Length - 1
                If GridDataBP(zz).main_index = GLB_UnitChange(ii).MainIndex And GridDataBP(zz).sub_index = GLB_UnitChange(ii).SubIndex And CDbl(GridDataBP(zz).assortment) = GLB_UnitChange(ii).Assort And CDbl(GridDataBP(zz).no) = GLB_UnitChange(ii).No Then
                    tmp = -1
                    If GLB_UnitChange(ii).Type Then
                        OptionalVal = dec
                        If Depress_Index >= 0 Then
                            tmp = GLB_GP_Para(Depress_Index).Value
                        End If
                    Else
                        OptionalVal = acc
                        If Press_Index >= 0 Then
                            tmp = GLB_GP_Para(Press_Index).Value
                        End If
                    End If
                    '単位の変更
                    Select Case OptionalVal
                        ' The primary unit is picked by the scale: 1, 5, 10, 100 and 1000 map to
                        ' Unit(1) through Unit(5), and any other value maps to Unit(0).
                        Case 1
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(1)
                        Case 5
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(2)
                        Case 10
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(3) 'ver2
                        Case 100
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(4) 'ver2
                        Case 1000
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(5) 'ver2
                        Case Else
                            GridDataBP(zz).Unit = GLB_UnitChange(ii).Unit(0)
                    End Select

                    ' The parameter value adds an alternative unit after " or ": 1 gives Unit(7),
                    ' 5 gives Unit(8), 10 gives Unit(9), 100 gives Unit(10) and 1000 gives
                    ' Unit(11). -1 adds nothing, other values up to 5 use Unit(6), and other
                    ' values above 5 add nothing, as does an empty entry. E.g. acc 5 with a
                    ' parameter value of 10 gives Unit(2) & " or " & Unit(9).
                    If tmp <= 5 Then
                        Select Case tmp
                            Case 1
                                If GLB_UnitChange(ii).Unit(7) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(7) 'ver2
                                End If
                            Case 5
                                If GLB_UnitChange(ii).Unit(8) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(8) 'ver2
                                End If
                            Case -1

                            Case Else
                                If GLB_UnitChange(ii).Unit(6) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(6) 'ver2
                                End If
                        End Select
                    Else
                        Select Case tmp
                            Case 10
                                If GLB_UnitChange(ii).Unit(9) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(9) 'ver2
                                End If
                            Case 100
                                If GLB_UnitChange(ii).Unit(10) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(10) 'ver2
                                End If
                            Case 1000
                                If GLB_UnitChange(ii).Unit(11) <> "" Then
                                    GridDataBP(zz).Unit &= " or " & GLB_UnitChange(ii).Unit(11) 'ver2
                                End If
                        End Select
                    End If


                    ' GridDataBP positions are used as dvgData row indexes, so both must stay in
                    ' the same order; only the first matching row for each rule is updated.
                    dvgData.Rows(zz).Cells("dvgCUnit").Value = GridDataBP(zz).Unit
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Handles the nine listed toolbar buttons by forwarding to the matching menu handlers, so the
    ''' toolbar and the menu run the same code.
    ''' </summary>
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Read.Click, Write.Click, Recv.Click, Print.Click, tbExit.Click, ScreenCap.Click, Comment.Click, Send.Click, EEP.Click
        Dim ii As Integer

        ToolStrip1.Refresh()

        ' Each selected row's on-screen edited text is written to its Value cell first, so
        ' commands such as send or save see what was typed even if the edit was not committed.
        For ii = 0 To dvgData.RowCount - 1
            If dvgData.Rows(ii).Selected = True Then
                dvgData.Rows(ii).Cells("dvgCValue").Value = dvgData.Rows(ii).Cells("dvgCValue").EditedFormattedValue
            End If
        Next ii

        ' sender is late-bound under Option Strict Off, and the dispatch relies on each button's
        ' Name matching one of these cases.
        Dim newfoucus = sender.Name
        'ボタンが押された処理
        Select Case newfoucus
            Case "Read"
                MnuPrmYomidashi_Click(MnuPrmYomiDashi, New System.EventArgs())          'パラメータ読出し
            Case "Write"
                MnuPrmHozon_Click(MnuPrmHoZon, New System.EventArgs())                  'パラメータ書き込み
            Case "Comment"
                MnuHensyuComment_Click(MnuHensyuComment, New System.EventArgs())        'コメント入力
            Case "Recv"
                MnuPrmZyushin_Click(MnuPrmZyuShin, New System.EventArgs())              'パラメータ受信
            Case "Send"
                MnuPrmSoushin_Click(MnuPrmSoushin, New System.EventArgs())              'パラメータ送信
            Case "EEP"
                MnuEepromKakikomi_Click(MnuEepromKakikomi, New System.EventArgs())    'EEPROM書き込み
            Case "ScreenCap"
                ' Screen capture is not done here; it happens when TimScrCap ticks.
                TimScrCap.Enabled = True
            Case "Print"
                MnuInSatu_Click(MnuInSatu, New System.EventArgs())                      'パラメータ印刷
            Case "tbExit"
                set_end_Click() '終了
                Exit Select
        End Select
    End Sub

    ''' <summary>
    ''' Builds the BP grid's typed value in EditBufBP one key at a time and sends it on Enter. Only
    ''' an editable Value cell takes keys; every other column swallows them.
    ''' </summary>
    Private Sub dvgData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dvgData.KeyPress
        Dim ChkStr As String

        If dvgData.RowCount = 0 Then
            e.Handled = True
            Exit Sub
        End If

        Select Case dvgData.CurrentCell.ColumnIndex
            Case dvgData.Columns("dvgCValue").Index
                If dvgData.CurrentCell.ReadOnly = True Then
                    e.Handled = True
                Else
                    ChkStr = e.KeyChar.ToString
                    If (ChkStr >= "0" AndAlso ChkStr <= "9") OrElse (ChkStr = "-") Then '数値キーorマイナス記号
                        ' The buffer is capped at 11 characters, and extra digits are dropped
                        ' while the cell is still refreshed. A minus sign is accepted at any
                        ' position.
                        If Len(EditBufBP) < 11 Then
                            EditBufBP &= e.KeyChar.ToString
                        End If
                        dvgData.CurrentCell.Value = EditBufBP
                    ElseIf ChkStr = vbBack Then 'BackSpaceキー
                        If Len(EditBufBP) > 0 Then
                            EditBufBP = Microsoft.VisualBasic.Left(EditBufBP, Len(EditBufBP) - 1)
                        End If
                        dvgData.CurrentCell.Value = EditBufBP
                    ElseIf ChkStr = vbCr Then 'EnterKey(入力)
                        ' StopFlg is held during SendOneBP so that CellEnter, CellLeave and click
                        ' handlers raised during the send do nothing. Afterwards the buffer is
                        ' cleared and TimReDisp triggers a later redisplay.
                        StopFlg = True
                        SendOneBP()
                        StopFlg = False   '放すとCellLeaveが起きる。
                        If Me.IsDisposed = False Then
                            TimReDisp.Enabled = True
                        End If
                        EditBufBP = ""
                    ElseIf ChkStr = ChrW(27) Then 'Escapeキー
                        ' Escape restores the cell from the dvgC column, which holds the current
                        ' value.
                        dvgData.CurrentCell.Value = dvgData.CurrentRow.Cells("dvgC").Value
                    End If
                End If
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Same key handling as dvgData_KeyPress, for the GP grid, using EditBufGP, the dgvC column and
    ''' SendOneGP.
    ''' </summary>
    Private Sub dgvData_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles dgvData.KeyPress
        Dim ChkStr As String

        If dgvData.RowCount = 0 Then
            e.Handled = True
            Exit Sub
        End If

        Select Case dgvData.CurrentCell.ColumnIndex
            Case dgvData.Columns("dgvCValue").Index
                If dgvData.CurrentCell.ReadOnly = True Then
                    e.Handled = True
                Else
                    ChkStr = e.KeyChar.ToString
                    If (ChkStr >= "0" AndAlso ChkStr <= "9") OrElse (ChkStr = "-") Then '数値キーorマイナス記号
                        If Len(EditBufGP) < 11 Then
                            EditBufGP &= e.KeyChar.ToString
                        End If
                        dgvData.CurrentCell.Value = EditBufGP
                    ElseIf ChkStr = vbBack Then 'BackSpaceキー
                        If Len(EditBufGP) > 0 Then
                            EditBufGP = Microsoft.VisualBasic.Left(EditBufGP, Len(EditBufGP) - 1)
                        End If
                        dgvData.CurrentCell.Value = EditBufGP
                    ElseIf ChkStr = vbCr Then 'EnterKey(入力)
                        StopFlg = True
                        SendOneGP()
                        StopFlg = False   '放すとCellLeaveが起きる。
                        If Me.IsDisposed = False Then
                            TimReDisp.Enabled = True
                        End If
                        EditBufGP = ""
                    ElseIf ChkStr = ChrW(27) Then 'Escapeキー
                        dgvData.CurrentCell.Value = dgvData.CurrentRow.Cells("dgvC").Value
                    End If
                End If
            Case Else
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Entering an editable Value cell starts edit mode at once with its text selected. StopFlg
    ''' keeps this from re-entering if cell events arrive during BeginEdit. The ActiveControl check
    ''' skips it while the form has no focused control.
    ''' </summary>
    Private Sub dvgData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellEnter  'CellがEnterしたら
        If Me.ActiveControl IsNot Nothing Then
            If dvgData.CurrentCell IsNot Nothing Then
                Select Case dvgData.CurrentCell.ColumnIndex
                    Case dvgData.Columns("dvgCValue").Index
                        If dvgData.CurrentCell.ReadOnly = False Then
                            Dim ii As Integer
                            ii = dvgData.CurrentCell.RowIndex
                            If StopFlg = False Then
                                StopFlg = True
                                dvgData.BeginEdit(True)
                                StopFlg = False
                            End If
                        End If
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same as dvgData_CellEnter, for the GP grid.
    ''' </summary>
    Private Sub dgvData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvData.CellEnter  'CellがEnterしたら
        If Me.ActiveControl IsNot Nothing Then
            If dgvData.CurrentCell IsNot Nothing Then
                Select Case dgvData.CurrentCell.ColumnIndex
                    Case dgvData.Columns("dgvCValue").Index
                        If dgvData.CurrentCell.ReadOnly = False Then
                            Dim ii As Integer
                            ii = dgvData.CurrentCell.RowIndex
                            If StopFlg = False Then
                                StopFlg = True
                                dgvData.BeginEdit(True)
                                StopFlg = False
                            End If
                        End If
                End Select
            End If
        End If

    End Sub

    ''' <summary>
    ''' Leaving the Value cell while it is in edit mode discards the edit and restores the current
    ''' value from dvgC, so only Enter sends a typed value. When focus moves to the control named
    ''' CmdUpdVal, the edit is left in place.
    ''' </summary>
    Private Sub dvgData_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.CellLeave
        If Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.Name <> "CmdUpdVal" Then
            If dvgData.CurrentCell IsNot Nothing Then
                Select Case dvgData.CurrentCell.ColumnIndex
                    Case dvgData.Columns("dvgCValue").Index
                        Dim ii As Integer
                        ii = dvgData.CurrentCell.RowIndex
                        If StopFlg = False Then
                            StopFlg = True
                            If dvgData.IsCurrentCellInEditMode Then
                                'エディットコントロールを取り消す
                                dvgData.CancelEdit()
                                'セルの値を現在値に戻す
                                dvgData.CurrentCell.Value = dvgData.Rows(ii).Cells("dvgC").Value
                                EditBufBP = ""
                            End If
                            StopFlg = False
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' GP grid counterpart of dvgData_CellLeave, clearing EditBufGP instead.
    ''' </summary>
    Private Sub dgvData_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvData.CellLeave
        If Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.Name <> "CmdUpdVal" Then
            If dgvData.CurrentCell IsNot Nothing Then
                Select Case dgvData.CurrentCell.ColumnIndex
                    Case dgvData.Columns("dgvCValue").Index
                        Dim ii As Integer
                        ii = dgvData.CurrentCell.RowIndex
                        If StopFlg = False Then
                            StopFlg = True
                            If dgvData.IsCurrentCellInEditMode Then
                                'エディットコントロールを取り消す
                                dgvData.CancelEdit()
                                'セルの値を現在値に戻す
                                dgvData.CurrentCell.Value = dgvData.Rows(ii).Cells("dgvC").Value
                                EditBufGP = ""
                            End If
                            StopFlg = False
                        End If
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' A click reselects the Value cell through SelectSetBP unless StopFlg shows a send or edit
    ''' change in progress.
    ''' </summary>
    Private Sub dvgData_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dvgData.CellMouseClick
        If StopFlg = False Then
            SelectSetBP()
        End If
    End Sub

    Private Sub dgvData_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles dgvData.CellMouseClick
        If StopFlg = False Then
            SelectSetGP()
        End If
    End Sub
    'パラメータ選択時の処理
    Private Function SelectSetBP() As Boolean
        ' Works on the first selected row only. If the current column is 0, that cell is selected;
        ' otherwise the Value cell is selected, and if it already was, CellEnter is called
        ' directly to restart edit mode. Returns False if anything throws.
        SelectSetBP = True
        Try
            For ii As Integer = 0 To dvgData.RowCount - 1
                With dvgData.Rows(ii)
                    If .Selected = True Then
                        If dvgData.CurrentCell.ColumnIndex = 0 Then
                            .Cells(0).Selected = True
                        Else
                            If .Cells("dvgCValue").Selected = True Then
                                '現在の選択セルがデータ編集中のセルの場合
                                dvgData_CellEnter(dvgData, Nothing)
                            Else
                                .Cells("dvgCValue").Selected = True
                            End If
                        End If
                        Exit For
                    End If
                End With
            Next ii
        Catch ex As Exception
            SelectSetBP = False
        End Try
    End Function

End Class

End Namespace
