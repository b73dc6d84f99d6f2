' Handles the parameter grid (dvgData) and the help tree (trvFile) of the parameter form. Each
' parameter is stored as a raw integer in GLB_user_data. The grid shows it either as a scaled
' number or as the text of a combo item. When a row is entered, its raw value is kept in
' GridPoolData, and typed digits build up in EditBuf. Enter sends the value and reloads the pool,
' and leaving a row writes the pooled value back into the cell and into GLB_user_data. StopFlg is
' set while one handler runs so that the grid events it triggers return early. Double-clicking a
' tree node opens the node's help document in the program associated with that file.
Option Strict Off
Option Explicit On

Imports System
Imports System.IO
Imports System.Resources
Imports System.Threading
Imports System.Windows.Forms
Imports System.Drawing
Imports Minas6ToolComm
Imports System.ComponentModel
Imports System.Management
Imports System.Text

Namespace Project1
Partial Friend Class FrmPara
    Inherits System.Windows.Forms.Form


#Region "ver 1.00 対応 displayData"

    ''' <summary>
    ''' Converts a raw stored value to its displayed form by multiplying by the row's scale. For
    ''' example, 125 with scale 0.1 gives 12.5.
    ''' </summary>
    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        GetScalingValue = TruthValue * Scaling
    End Function

    ''' <summary>
    ''' Inverse of GetScalingValue. The quotient is clamped to the Int32 range before CInt, so a
    ''' huge entry saturates instead of overflowing. CInt rounds half to even, so 12.5 / 0.1 gives
    ''' 125, and 2.5 / 1 gives 2.
    ''' </summary>
    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        GetTruthValue = ScalingValue / Scaling
        If GetTruthValue > 2147483647 Then
            GetTruthValue = 2147483647
        ElseIf GetTruthValue < -2147483648 Then
            GetTruthValue = -2147483648
        End If
        GetTruthValue = CInt(GetTruthValue)
    End Function

    ''' <summary>
    ''' Looks up the node's text in the GLB_SetItem table for the current theme. The column searched
    ''' depends on tree depth: a root node (Level 0) matches column 1, its children match column 2,
    ''' and so on. Returns column 6 of the first matching row, or "" when nothing matches.
    ''' </summary>
    Private Function GetHelpFileName(ByVal pNode As TreeNode) As String
        Dim Node As TreeNode = New TreeNode
        Dim p1 As Integer
        Dim i As Integer
        Dim NodeName As String
        Dim ThemeNo As Integer = cmbTheme.SelectedIndex
        i = pNode.Level
        NodeName = pNode.Text
        GetHelpFileName = ""
        ' The loop bound is inclusive, so index GLB_SetItemYCount itself is also checked.
        For p1 = 0 To GLB_SetItemYCount
            If GLB_SetItem(ThemeNo, i + 1, p1) = NodeName Then
                GetHelpFileName = GLB_SetItem(ThemeNo, 6, p1)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Nodes with a help file are drawn like a link, dark blue and underlined, and other nodes use
    ''' the default window colors. A selected node only gets the highlight colors and keeps whatever
    ''' font it had before.
    ''' </summary>
    Private Sub SetNodeColor(ByRef pNode As TreeNode, ByVal Selected As Boolean)
        If Selected = False Then
            If GetHelpFileName(pNode) = "" Then
                pNode.BackColor = SystemColors.Window
                pNode.ForeColor = SystemColors.WindowText
                ' A new Font is built from trvFile's font each time, so that only the style
                ' differs from the tree's own font.
                pNode.NodeFont = New System.Drawing.Font(trvFile.Font.FontFamily, trvFile.Font.Size, FontStyle.Regular, trvFile.Font.Unit, trvFile.Font.GdiCharSet)
            Else
                pNode.BackColor = SystemColors.Window
                pNode.ForeColor = Color.DarkBlue
                pNode.NodeFont = New System.Drawing.Font(trvFile.Font.FontFamily, trvFile.Font.Size, FontStyle.Underline, trvFile.Font.Unit, trvFile.Font.GdiCharSet)
            End If
        Else
            'カレントノードの色設定
            pNode.BackColor = SystemColors.Highlight
            pNode.ForeColor = SystemColors.HighlightText
        End If
    End Sub
    
#End Region

#Region " 【MD10 テキストファイル色付け表示】 "

    ''' <summary>
    ''' True when any bit of the mask is also set in Attrib. For example, Attrib 6 with bit 2 gives
    ''' 2, which is True, and with bit 1 gives 0, which is False.
    ''' </summary>
    Public Function ChkAttrib(ByVal Attrib As Short, ByVal bit As Short) As Boolean
        If (Attrib And bit) Then ChkAttrib = True Else ChkAttrib = False
    End Function


#End Region

#Region " 【MD11 データコピー】 "
    ''' <summary>
    ''' Adds items in array order and stops at the first empty string, so entries after an empty one
    ''' are never added.
    ''' </summary>
    Private Sub LoadCmb(ByRef Cmb As DataGridViewComboBoxCell, ByVal Item() As String)
        Dim i As Short

        For i = LBound(Item) To UBound(Item)
            If Item(i) = "" Then Exit For
            Cmb.Items.Add(Item(i))
        Next i
    End Sub

    ''' <summary>
    ''' A combo parameter stores its item position offset by min_data. For example, with min_data -1
    ''' and a stored 1, the index is 2. An index outside the Input array falls back to the first
    ''' item.
    ''' </summary>
    Private Function Get_CmbItemFromGLB_user_data(ByVal IX As Integer, ByVal IY As Integer) As String
        Dim i As Integer

        i = GLB_user_data(IX, IY) - GLB_ParaMenu(IX, IY).min_data

        If LBound(GLB_ParaMenu(IX, IY).Input) <= i And UBound(GLB_ParaMenu(IX, IY).Input) >= i Then
            Get_CmbItemFromGLB_user_data = GLB_ParaMenu(IX, IY).Input(i)
        Else
            Get_CmbItemFromGLB_user_data = GLB_ParaMenu(IX, IY).Input(0)
        End If

    End Function

    ''' <summary>
    ''' Same mapping as Get_CmbItemFromGLB_user_data, but it reads the pooled value captured on row
    ''' entry instead of the stored value.
    ''' </summary>
    Private Function Get_CmbItemFromGridPoolData(ByVal IX As Integer, ByVal IY As Integer) As String
        Dim i As Short

        i = GridPoolData - GLB_ParaMenu(IX, IY).min_data

        If LBound(GLB_ParaMenu(IX, IY).Input) <= i And UBound(GLB_ParaMenu(IX, IY).Input) >= i Then
            Get_CmbItemFromGridPoolData = GLB_ParaMenu(IX, IY).Input(i)
        Else
            Get_CmbItemFromGridPoolData = GLB_ParaMenu(IX, IY).Input(0)
        End If

    End Function

    ''' <summary>
    ''' Inverse of the combo mapping: counts up from min_data once for each entry before the match.
    ''' With Input {"A","B","C"} and min_data -1, "C" gives 1. An item that is not found gives
    ''' min_data plus the entry count, which is 2 here.
    ''' </summary>
    Private Function Get_GLB_user_dataFromCmbItem(ByVal IX As Integer, ByVal IY As Integer, ByVal Item As String) As Integer
        Dim i As Short

        Get_GLB_user_dataFromCmbItem = GLB_ParaMenu(IX, IY).min_data
        For i = LBound(GLB_ParaMenu(IX, IY).Input) To UBound(GLB_ParaMenu(IX, IY).Input)
            If GLB_ParaMenu(IX, IY).Input(i) = Item Then Exit For
            Get_GLB_user_dataFromCmbItem = Get_GLB_user_dataFromCmbItem + 1
        Next i

    End Function

    '----------------------------------------------------------------------------
    '		@description	GetMsg
    '		@param			なし
    '		@return			なし															
    '		@note			なし
    '		@since			2011.11.28
    '----------------------------------------------------------------------------
    Private Function GetMsg() As Boolean
        Dim i As Integer        '一般Loopｶｳﾝﾀ
        Dim j As Integer        '一般Loopｶｳﾝﾀ
        Dim k As Integer        '一般Loopｶｳﾝﾀ
        Dim lastMsg As String   '一時格納欄
        Dim RVs() As String     '一時格納欄

        ' Both check boxes stay hidden and the text stays empty unless the selected row matches an
        ' entry in GridData.
        cbxRangeOut.Visible = False
        cbxDspDecimal.Visible = False
        txbMsg.Clear()

        ' Only the first selected row is used. The outer loop exits after it whether or not a
        ' message was found.
        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected = True Then

                If dvgData.Rows(i).Cells("dvgCIndexNo").Value <> "" Then
                    For j = 0 To GridData.Length - 1
                        If GridData(j).IndexNo = dvgData.Rows(i).Cells("dvgCIndexNo").Value Then
                            lastMsg = GridData(j).Message
                            ' Messages use bare LF separators, and each part is joined with CRLF
                            ' so the text box shows them as separate lines.
                            RVs = Split(lastMsg, vbLf)
                            For k = 0 To RVs.Length - 1
                                If k = 0 Then
                                    txbMsg.Text = RVs(k)
                                Else
                                    txbMsg.Text += vbCrLf & RVs(k)
                                End If
                            Next k
                            cbxRangeOut.Visible = True
                            cbxDspDecimal.Visible = True
                            Exit For
                        End If
                    Next j
                End If

                Exit For
            End If
        Next i

    End Function

    Private Sub dvgData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgData.KeyDown
        ' Keys are ignored while another handler holds StopFlg, such as the send triggered by
        ' Enter.
        If StopFlg = True Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Select Case e.KeyCode
            ' Left and Right move the selection within the selected row, to the dvgC and
            ' dvgCMin_Max cells.
            Case Keys.Left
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
            ' Up and Down call SelectSet to put the selection back on the value (or front-protect)
            ' cell.
            Case Keys.Down
                SelectSet()
                Exit Sub
            Case Keys.Up
                SelectSet()
                Exit Sub
            ' Tab falls through to the row walk below, and every other key ends here.
            Case Keys.Tab
            Case Else
                Exit Sub
        End Select

        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected = True Then
                ' Shift+Tab on the first row passes focus to the previous control. On any other
                ' row it selects dvgC of the row above.
                If e.Shift = True Then
                    If i = 0 Then
                        Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    Else
                        dvgData.Rows(i - 1).Cells("dvgC").Selected = True
                        Exit Sub
                    End If
                Else
                    ' Tab on the last row moves focus to the next control and wraps the selection
                    ' to row 0. Its raw value is pooled the same way dvgData_RowEnter does, since
                    ' this selection change is made in code here.
                    If i = dvgData.RowCount - 1 Then
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                        dvgData.Rows(0).Selected = True
                        With dvgData.Rows(0)
                            If .Cells("dvgCIndexNo").Value <> "" Then
                                If IsNumeric(.Cells("dvgCScale").Value) Then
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
                        ' On other rows, Tab jumps to the next row's dvgCMax cell only when that
                        ' cell is visible. Otherwise the loop ends and the key keeps its default
                        ' handling.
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
        ' Keys are swallowed unless the current cell is an editable value cell, so only the value
        ' column can be typed into.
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
            Case "0" To "9", "-"
                ' Digits and minus build the entry in EditBuf. The 11-character limit fits
                ' "-2147483648", the longest Int32 value. The whole buffer replaces the cell text
                ' on each key.
                If Len(EditBuf) < 11 Then EditBuf = EditBuf & e.KeyChar.ToString
                dvgData.CurrentCell.Value = EditBuf
            Case vbBack
                If Len(EditBuf) > 0 Then EditBuf = Strings.Left(EditBuf, Len(EditBuf) - 1)
                dvgData.CurrentCell.Value = EditBuf
            Case vbCr
                ' StopFlg is held while sending so that the grid events fired by SendOne and
                ' SetFocusPA return early. dvgData_RowLeave is one of them, and would otherwise
                ' rewrite the value.
                StopFlg = True
                SendOne(Cursor_Renamed)
                SetFocusPA(Cursor_Renamed)
                StopFlg = False
                RepaintPA()

                EditBuf = ""
                ' The pool is refreshed from the value just stored. A later row leave then
                ' restores the new value instead of the one seen on row entry.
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
                ' EditBuf is cleared so that the next digit starts a fresh entry.
                EditBuf = ""
        End Select

    End Sub

    Private Sub dvgData_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgData.CellMouseClick
        ' After a click, SelectSet moves the selection onto the value cell of the clicked row.
        If StopFlg = True Then Exit Sub
        SelectSet()
    End Sub

    Private Sub dvgData_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles dvgData.Enter
        ' Enables the update button each time the grid receives focus.
        CmdUpdVal.Enabled = True
    End Sub

    ''' <summary>
    ''' Keeps the selection on an editable cell of the first selected row. The front-protect cell
    ''' stays selected if the current column is that one, and otherwise the value cell is selected.
    ''' Returns False only if an exception occurs, for example when there is no current cell.
    ''' </summary>
    Private Function SelectSet() As Boolean

        Dim r As Integer

        SelectSet = True

        Try

            For r = 0 To dvgData.RowCount - 1
                With dvgData.Rows(r)
                    If .Selected = True Then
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

    Private Sub dvgData_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.RowEnter
        Dim i As Integer

        ' Refreshes the help text for the newly selected row before its value is pooled.
        GetMsg()

        For i = 0 To dvgData.RowCount - 1
            With dvgData.Rows(i)
                If .Selected = True Then
                    ' A row with no index number has no stored value, so the pool is set to 0.
                    If .Cells("dvgCIndexNo").Value <> "" Then

                        ' A numeric scale marks a number row, which is converted back from its
                        ' scaled display. Otherwise the row is a combo row, and its item text is
                        ' mapped to its raw value.
                        If IsNumeric(.Cells("dvgCScale").Value) Then
                            GridPoolData = GetTruthValue(CDbl(.Cells("dvgCValue").Value), CDbl(.Cells("dvgCScale").Value))
                        Else
                            GridPoolData = Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment").Value) _
                                                             , CInt(.Cells("dvgCNo").Value) _
                                                             , CStr(.Cells("dvgCValue").Value))
                        End If

                    Else
                        GridPoolData = 0
                    End If

                    Exit For
                End If
            End With
        Next i

        ' Typing starts from an empty buffer in each new row.
        EditBuf = ""

    End Sub

    Private Sub dvgData_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgData.RowLeave

        Dim i As Integer
        Dim n As Integer
        Dim EditFlg As Boolean
        'ON すると ValueChaged が呼ばれ メッセージが入力されてしまうため。

        If Me.ActiveControl Is Nothing Then Exit Sub
        ' Clicking CmdUpdVal leaves the row untouched, so the edited cell value is still there
        ' when that button's handler runs.
        If Me.ActiveControl.Name = "CmdUpdVal" Then Exit Sub

        If StopFlg = True Then Exit Sub
        ' StopFlg is set first so that cell changes made below don't re-enter this or the other
        ' grid handlers.
        StopFlg = True

        EditFlg = False

        Try
            n = dvgData.RowCount - 1

            For i = 0 To n
                With dvgData.Rows(i)
                    If .Selected = True Then

                        ' A row without an index number only needs RefreshEdit. Exit Try still
                        ' runs the Finally block, where the storing step is skipped for it.
                        If .Cells("dvgCIndexNo").Value = "" Then
                            EditFlg = True
                            Exit Try
                        End If

                        If IsNumeric(.Cells("dvgCScale").Value) Then
                            ' The cell is reset to the value pooled on row entry, which drops any
                            ' unsent typing. Because Enter refreshes the pool, a sent value
                            ' survives this step.
                            .Cells("dvgCValue").Value = GetScalingValue(GridPoolData, CDbl(.Cells("dvgCScale").Value))
                        Else
                            .Cells("dvgCValue").Value = Get_CmbItemFromGridPoolData(CInt(.Cells("dvgCAssortment").Value) _
                                                                                    , CInt(.Cells("dvgCNo").Value))
                        End If
                        EditFlg = True
                        Exit Try
                    End If
                End With
            Next i

        Catch ex As Exception
        Finally

            ' RefreshEdit pushes the reset value into any open editing control. This way
            ' EditedFormattedValue, read below, reflects it.
            If EditFlg = True Then dvgData.RefreshEdit()

            ' i stays at the selected row because of Exit Try. If no row was selected, the loop
            ' leaves i = n + 1 and nothing is stored.
            If i <= n Then
                With dvgData.Rows(i)

                    If .Cells("dvgCIndexNo").Value <> "" Then

                        If IsNumeric(.Cells("dvgCScale").Value) Then
                            ' The cell's value, now equal to the pool, is converted back to raw
                            ' form and stored in GLB_user_data.
                            GLB_user_data(CInt(.Cells("dvgCAssortment").Value) _
                                          , CInt(.Cells("dvgCNo").Value)) = GetTruthValue(CDbl(.Cells("dvgCValue").EditedFormattedValue), CDbl(.Cells("dvgCScale").Value))
                        Else
                            GLB_user_data(CInt(.Cells("dvgCAssortment").Value) _
                                          , CInt(.Cells("dvgCNo").Value)) = Get_GLB_user_dataFromCmbItem(CInt(.Cells("dvgCAssortment").Value) _
                                                               , CInt(.Cells("dvgCNo").Value) _
                                                               , CStr(.Cells("dvgCValue").EditedFormattedValue))
                        End If

                    End If
                End With
            End If

        End Try
        StopFlg = False

    End Sub

    Private Sub dvgData_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dvgData.MouseUp

        ' Clicking the front-protect cell of an editable row flips that parameter's front-protect
        ' setting. The grid is then repainted.
        If dvgData.HitTest(e.X, e.Y).Type = DataGridViewHitTestType.Cell Then
            If dvgData.RowCount = 0 Then Exit Sub
            If dvgData.CurrentCell.RowIndex < 0 Then Exit Sub
            If dvgData.Rows(dvgData.CurrentCell.RowIndex).ReadOnly = True Then Exit Sub
            If dvgData.Columns(dvgData.CurrentCell.ColumnIndex).Name = "dvgCFrontProtect" Then
                If dvgData.Rows(dvgData.CurrentCell.RowIndex).Cells("dvgCFrontProtect").Value = True Then
                    CngFrontProtect(dvgData.Rows(dvgData.CurrentCell.RowIndex).Cells("dvgCAssortment").Value _
                                  , dvgData.Rows(dvgData.CurrentCell.RowIndex).Cells("dvgCNo").Value _
                                  , False)
                Else
                    CngFrontProtect(dvgData.Rows(dvgData.CurrentCell.RowIndex).Cells("dvgCAssortment").Value _
                                  , dvgData.Rows(dvgData.CurrentCell.RowIndex).Cells("dvgCNo").Value _
                                  , True)
                End If
                RepaintPA()
            End If
        End If
    End Sub


    Private Sub FrmPara_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        ' Each resize only restarts a one-shot timer. A burst of size changes therefore leads to a
        ' single redraw in TimReSize_Tick.
        If Me.IsDisposed = True Then Exit Sub
        TimReSize.Enabled = True
    End Sub

    Private Sub TimReSize_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimReSize.Tick
        Dim Selected As Integer
        Dim i As Integer

        ' The timer disables itself first so the redraw runs once per burst of resizes.
        TimReSize.Enabled = False

        If StopFlg = True Then Exit Sub
        If LoadFlg = False Then Exit Sub

        DispColorGrid()

        If dvgData.RowCount = 0 Then Exit Sub

        ' The selected row index is remembered so that GetGridData can rebuild the grid around it
        ' and the selection and focus can be restored. A value of -1 means no row was selected,
        ' and then nothing is restored.
        Selected = -1
        For i = 0 To dvgData.RowCount - 1
            If dvgData.Rows(i).Selected = True Then
                Selected = i
                Exit For
            End If
        Next

        GetGridData(True, False, Selected)

        If Selected >= 0 Then
            dvgData.Rows(Selected).Selected = True
            SelectSet()
            dvgData.Focus()
        End If


    End Sub
#End Region

    Private Sub trvFile_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles trvFile.MouseDoubleClick
        Dim Node As TreeNode = New TreeNode

        Try

            Dim i As Integer        '一般Loopｶｳﾝﾀ
            Dim j As Integer        '一般Loopｶｳﾝﾀ
            Dim NodeName As String  '現選択Node名
            Dim ThemeNo As Integer = cmbTheme.SelectedIndex
            Dim HelpFileName As String = ""
            Dim FileName As String = ""
            Dim HelpPageNo As String = ""
            Dim FilePathName As String

            ' The same level-based lookup as GetHelpFileName. It also takes columns 7 and 8, which
            ' are passed on the command line, and column 8 carries the page.
            i = trvFile.SelectedNode.Level
            NodeName = trvFile.SelectedNode.Text

            For j = 0 To GLB_SetItemYCount
                If GLB_SetItem(ThemeNo, i + 1, j) = NodeName Then
                    HelpFileName = GLB_SetItem(ThemeNo, 6, j)
                    FileName = GLB_SetItem(ThemeNo, 7, j)
                    HelpPageNo = GLB_SetItem(ThemeNo, 8, j)
                    Exit For
                End If
            Next j

            ' Nodes with no help file do nothing on double-click.
            If HelpFileName = "" Then Exit Try

            Dim AppExe As String = ""
            Dim FileFullPath As String

            '2015.06.01 追加
            FilePathName = "ini\def\" & GLB_SeriesMei & "\" & rm.GetString("defFileLanguage").ToString & HelpFileName
            FileFullPath = UTY_AppDataFullPath(FilePathName)

            If File.Exists(FileFullPath) = False Then
                MsgBox(Replace(rm.GetString("FrmPara_FrmPara_NoFile").ToString, "%FILE%", HelpFileName))
                Exit Sub
            Else
                '2015.08.10 読込元の関連付けExeファイル取得処理
                AppExe = GetExecutablePath(FileFullPath)
            End If

            If AppExe = "" Then
                MsgBox(rm.GetString("HelpOpenErrorForNotInstall").ToString)
                Exit Sub
            End If

            If File.Exists(AppExe) = False Then
                MsgBox(rm.GetString("HelpOpenErrorForNotInstall").ToString)
                Exit Sub
            End If

            '2016.1.25 SetFocusが前面にして、Pdf閉じないように
            My.Forms.Panaterm.PdfProcessKill_ParaHelp(False)

            ' GLB_ParaHelpF and GLB_ParaHelpProc keep the launched viewer process at global scope,
            ' so code outside this handler can reach it.
            GLB_ParaHelpF = True
            Dim p As New ProcessStartInfo
            GLB_ParaHelpProc = New Process
            With p
                .FileName = AppExe

                '2015.06.01 /N で Acrobat再利用を抑止する
                .Arguments = "/N " & FileName & " " & """" & FileFullPath & """ " & HelpPageNo

                .WindowStyle = ProcessWindowStyle.Normal
            End With

            GLB_ParaHelpProc.StartInfo = p
            GLB_ParaHelpProc.Start()

        Catch ex As Exception
            ' Any exception, including a double-click with no selected node, shows one generic
            ' error message.
            MsgBox(rm.GetString("FrmPara_FrmPara_MouseDoubleClick_Err").ToString)
        End Try
    End Sub

    ''' <summary>
    ''' The tree's DoubleClickBeforeExpand event sets NodeFlg, and the next expand or collapse is
    ''' then cancelled once. Double-clicking a node to open its help therefore doesn't also toggle
    ''' it.
    ''' </summary>
    Private Sub trvFile_BeforeChange(sender As Object, e As TreeViewCancelEventArgs) Handles trvFile.BeforeExpand, trvFile.BeforeCollapse
        If NodeFlg Then
            e.Cancel = True
            NodeFlg = False
        End If
    End Sub

    Private Sub trvFile_DoubleClickBeforeExpand(sender As Object, e As EventArgs) Handles trvFile.DoubleClickBeforeExpand
        NodeFlg = True
    End Sub

#Region " 【待受画面】 "

#End Region

#Region " 【終了処理】 "

    Private Sub ProcessKill(ByVal Tool As String, ByVal FileName As String)

    End Sub


#End Region

#Region " 【MD08 オフズーム】 "

#End Region

End Class
End Namespace
