' Shows a modal grid where the user sets each task input argument, either by picking from a list
' or with a bounded numeric spinner, and packs the chosen values into one 32-bit integer. Exec
' records the caller's value and position, shows the dialog, and writes back through its ByRef
' argument only if OK or Reset has set f_ChgVal. The Load handler builds cell styles and then the
' grid. The grid's rows come from GLB_TaskOpeCommand, and their starting values come from
' FrmBlockEditor.P_TaskINList when that entry's Count is not negative, otherwise from each
' command's init value. On OK, ExchgToTaskPara stores each row's value back into that list and
' computes the packed result.
Imports DataGridViewNumericUpDownElements

Namespace Project1
Public Class FrmBlockTaskIN

    ''' <summary>
    ''' Column indices used when a row's value cell is replaced; TaskNo is the same column as
    ''' ColTask.Value, which ExchgToTaskPara reads back.
    ''' </summary>
    Private Enum ColItemP
        Name = 0
        TaskNo = 1
    End Enum

    ''' <summary>
    ''' P_Value and kind both map to column 2, a hidden column that first receives the command kind
    ''' and, for COMBO and SPIN rows, is then overwritten with the cell's starting value.
    ''' </summary>
    Private Enum ColTask
        Name = 0
        Value = 1
        P_Value = 2
        kind = 2
        min = 3
        max = 4
    End Enum

    ''' <summary>
    ''' LoadFlg is set once the Load handler runs; StopFlg is True only while the grid is being
    ''' built, so Activated, OK and Reset ignore events fired during setup.
    ''' </summary>
    Private LoadFlg As Boolean = False
    Private StopFlg As Boolean
    ''' <summary>
    ''' Copies of Exec's arguments; p_value becomes the result handed back through Exec's ByRef
    ''' parameter.
    ''' </summary>
    Private p_value As Integer
    Private p_index As Integer
    Private p_assort As Integer
    Private p_no As Integer

    ''' <summary>
    ''' Width in bits of the packed result; ExchgToTaskPara places each field below the bits already
    ''' used, counting down from this value.
    ''' </summary>
    Private Const BIT_MAX As Integer = 32

    ''' <summary>
    ''' f_EnSet chooses stored list values over command defaults when the grid is filled; f_ChgVal
    ''' tells Exec whether to write p_value back.
    ''' </summary>
    Private f_EnSet As Boolean = False
    Private f_ChgVal As Boolean = False

    Private m_DefStyle As DataGridViewCellStyle
    Private m_SpinStyle As DataGridViewCellStyle
    Private m_CombStyle As DataGridViewCellStyle
    Private m_HeaderStyle As DataGridViewCellStyle
    Private m_ValueStyle As DataGridViewCellStyle

    ''' <summary>
    ''' Must run before DataGridViewDrow because COMBO cells are given m_CombStyle; the spin and
    ''' combo styles copy the default style and differ from it only in alignment.
    ''' </summary>
    Private Sub InitControl()
        Dim forecol As Color = Color.Black
        Dim backcol As Color = Color.White
        Dim headercol As Color = Color.LightGray

        m_DefStyle = New DataGridViewCellStyle
        m_DefStyle.WrapMode = DataGridViewTriState.True
        m_DefStyle.BackColor = backcol
        m_DefStyle.ForeColor = forecol

        m_HeaderStyle = New DataGridViewCellStyle
        m_HeaderStyle.SelectionBackColor = headercol
        m_HeaderStyle.SelectionForeColor = forecol
        m_HeaderStyle.BackColor = headercol
        m_HeaderStyle.ForeColor = forecol

        m_ValueStyle = New DataGridViewCellStyle
        m_ValueStyle.SelectionBackColor = backcol
        m_ValueStyle.SelectionForeColor = forecol
        m_ValueStyle.BackColor = backcol
        m_ValueStyle.ForeColor = forecol

        m_SpinStyle = New DataGridViewCellStyle(m_DefStyle)
        m_SpinStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        m_CombStyle = New DataGridViewCellStyle(m_DefStyle)
        m_CombStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

    End Sub

    ''' <summary>
    ''' Returns True only after a successful OK or after Reset; on Cancel, or when ExchgToTaskPara
    ''' fails, Value is left unchanged and the result is False. ShowDialog blocks, so the lines
    ''' after it run only once the form has closed.
    ''' </summary>
    Public Function Exec(ByRef Value As Integer, ByVal index As Integer, ByVal assort As Integer, ByVal no As Integer) As Boolean

        Exec = False
        p_value = Value
        p_index = index
        p_assort = assort
        p_no = no
        '----初期設定の中で. 未使用Noへの対応。そのための準備。
        If (FrmBlockEditor.P_TaskINList(p_index).Count < 0) Then
            ' A negative Count marks the entry as never stored or left unfinished by a failed
            ' ExchgToTaskPara, so the grid falls back to each command's init value.
            f_EnSet = False
        Else
            f_EnSet = True
        End If
        '-----
        ShowDialog()

        ' f_ChgVal is set only by OK with a successful conversion or by Reset.
        If f_ChgVal = True Then
            Value = p_value
            Exec = True
        End If

    End Function

    Private Sub FrmBlockIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' ************* フォームの表示位置をパナの表示位置から計算 ***************
        If (Panaterm.WindowState <> FormWindowState.Minimized) Then
            ' Centers the form over Panaterm unless that window is minimized; e.g. a parent at
            ' Left 100 and Width 800 with this form 400 wide gives Left 100 + 200 = 300.
            Me.Left = Panaterm.Left + ((Panaterm.Width - Width) / 2)
            Me.Top = Panaterm.Top + ((Panaterm.Height - Height) / 2)
        End If

        ' ********** 共通フォント設定 **********
        Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Font = AppFonts.MiddleFont(False)  ' False=オートスケール


        ' StopFlg stays True across the grid build and the focus call, so the Activated handler
        ' and the buttons do nothing until setup is complete.
        LoadFlg = True
        StopFlg = True
        InitControl()
        DataGridViewDrow()
        CmdOk.Focus()
        StopFlg = False
        TimReDisp.Enabled = False
        Activate()

    End Sub

    ''' <summary>
    ''' Builds one row per command: column 0 shows the name, column 1 is replaced with an editable
    ''' combo or spinner cell, and columns 2 to 4 hold kind or value, min and max but are hidden.
    ''' </summary>
    Private Sub DataGridViewDrow()
        Dim rw As DataGridViewRow
        Dim i, j As Integer
        Dim blockno As Integer

        With dgvTask
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .ColumnCount = 5                                                 ' 列数
            .RowCount = GLB_TaskOpeCommandCount

            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""

            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowHeadersWidth = .Width * 5 \ 100                                  ' 行見出しの幅
            .RowHeadersVisible = False                                          ' 行見出し 

            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns.Item(0).Name = GLB15.rm.GetString("FrmBlockCParaIN_FrmBlockCParaIN_ArgumentHeader")
            .Columns.Item(0).FillWeight = 50
            .Columns.Item(0).ReadOnly = True
            .Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(1).Name = GLB15.rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns.Item(1).FillWeight = 50
            .Columns.Item(1).ReadOnly = False
            .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Item(2).Name = GLB15.rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns.Item(2).FillWeight = 50
            .Columns.Item(2).ReadOnly = False

            ' Column 2 is configured a second time; these settings override the ones just above
            ' and then hide the column.
            .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(2).Name = GLB15.rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(2).FillWeight = 10
            .Columns.Item(2).ReadOnly = True

            .Columns.Item(2).Visible = False

            .Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(3).Name = GLB15.rm.GetString("FrmPara_FrmPara_MinHeader")
            .Columns.Item(3).FillWeight = 10
            .Columns.Item(3).ReadOnly = True

            .Columns.Item(3).Visible = False

            .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(4).Name = GLB15.rm.GetString("FrmPara_FrmPara_MaxHeader")
            .Columns.Item(4).FillWeight = 10
            .Columns.Item(4).ReadOnly = True

            .Columns.Item(4).Visible = False

            .Columns(ColTask.Name).SortMode() = DataGridViewColumnSortMode.NotSortable
            .Columns(ColTask.Value).SortMode() = DataGridViewColumnSortMode.NotSortable
            .Columns(ColTask.P_Value).SortMode() = DataGridViewColumnSortMode.NotSortable
            .Columns(ColTask.P_Value).SortMode() = DataGridViewColumnSortMode.NotSortable
            .Columns(ColTask.min).SortMode() = DataGridViewColumnSortMode.NotSortable
            .Columns(ColTask.max).SortMode() = DataGridViewColumnSortMode.NotSortable

            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns(ColTask.Name).Resizable() = DataGridViewTriState.False
            .Columns(ColTask.Value).Resizable() = DataGridViewTriState.False
            .Columns(ColTask.P_Value).Resizable() = DataGridViewTriState.False
            .Columns(ColTask.P_Value).Resizable() = DataGridViewTriState.False
            .Columns(ColTask.min).Resizable() = DataGridViewTriState.False
            .Columns(ColTask.max).Resizable() = DataGridViewTriState.False
            .SelectionMode() = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect() = False
            .Enabled = True
        End With

        With dgvTask
            ' Row j always corresponds to GLB_TaskOpeCommand(j) and to list item j, which
            ' ExchgToTaskPara relies on when reading rows back by index.
            For j = 0 To GLB_TaskOpeCommandCount - 1
                rw = dgvTask.Rows.Item(j)
                rw.Cells.Item(ColItemP.Name).Value = GLB_TaskOpeCommand(j).name
                rw.Cells.Item(ColTask.P_Value).Value = GLB_TaskOpeCommand(j).kind
                rw.Cells.Item(ColTask.min).Value = GLB_TaskOpeCommand(j).min
                rw.Cells.Item(ColTask.max).Value = GLB_TaskOpeCommand(j).max
                Select Case GLB_TaskOpeCommand(j).kind
                    Case "COMBO"
                        ' Each list entry displays "No:Name" while the cell's value is the number
                        ' alone; e.g. an input with No 3 and Name X shows "3:X" and stores 3.
                        Dim dt As New DataTable
                        Dim lisData As String

                        dt.Columns.Add("Display", GetType(String))
                        dt.Columns.Add("Value", GetType(Integer))
                        For i = 0 To GLB_TaskOpeCommand(j).input.Length - 1
                            blockno = CInt(GLB_TaskOpeCommand(j).input(i).No)
                            lisData = blockno.ToString() + ":" + GLB_TaskOpeCommand(j).input(i).Name
                            dt.Rows.Add(lisData, blockno)
                        Next i

                        Dim DataGridViewTaskComboCll As New DataGridViewComboBoxCell()
                        DataGridViewTaskComboCll.FlatStyle = FlatStyle.Flat
                        DataGridViewTaskComboCll.DataSource = dt
                        DataGridViewTaskComboCll.ValueMember = "Value"
                        DataGridViewTaskComboCll.DisplayMember = "Display"
                        rw.Cells(ColItemP.TaskNo) = DataGridViewTaskComboCll
                        If rw.Cells.Count > rw.DataGridView.ColumnCount Then rw.Cells.RemoveAt(ColItemP.TaskNo + 1) ' Mono inserts the cell rather than replacing it
                        rw.Cells(ColItemP.TaskNo).Style = m_CombStyle

                        If (f_EnSet = False) Then
                            rw.Cells.Item(ColItemP.TaskNo).Value = GLB_TaskOpeCommand(j).init
                        Else
                            ' Stored entries are strings, so they are converted to Integer to
                            ' match the type of the combo's Value column.
                            rw.Cells.Item(ColItemP.TaskNo).Value = CInt(FrmBlockEditor.P_TaskINList(p_index).Item(j))
                        End If
                        rw.Cells.Item(ColTask.P_Value).Value = rw.Cells.Item(ColItemP.TaskNo).Value
                        rw.Visible = True

                    Case "SPIN"
                        Dim nud As New DataGridViewNumericUpDownCell
                        Dim formatStr As String
                        Dim wmin, wmax As Integer

                        nud.DecimalPlaces = 0
                        formatStr = "#0"
                        ' Padding "#0" to three characters gives the format "#00", so a value of 5
                        ' displays as 05.
                        formatStr = formatStr.PadRight(3, "0"c)
                        nud.Style.Format = formatStr
                        nud.Increment = 1D
                        wmin = GLB_TaskOpeCommand(j).min
                        wmax = GLB_TaskOpeCommand(j).max
                        If wmin < Int32.MinValue Then wmin = Int32.MinValue
                        If wmax > Int32.MaxValue Then wmin = Int32.MaxValue
                        ' The spinner's range is taken from the command's min and max.
                        nud.Minimum = wmin
                        nud.Maximum = wmax

                        rw.Cells(ColItemP.TaskNo) = nud
                        If rw.Cells.Count > rw.DataGridView.ColumnCount Then rw.Cells.RemoveAt(ColItemP.TaskNo + 1) ' Mono inserts the cell rather than replacing it
                        If (f_EnSet = False) Then
                            rw.Cells.Item(ColItemP.TaskNo).Value = GLB_TaskOpeCommand(j).init
                        Else
                            rw.Cells.Item(ColItemP.TaskNo).Value = CInt(FrmBlockEditor.P_TaskINList(p_index).Item(j))
                        End If

                        rw.Visible = True
                        rw.Cells.Item(ColTask.P_Value).Value = rw.Cells.Item(ColItemP.TaskNo).Value
                    ' Rows of any other kind are hidden and given 0, so they still consume bits in
                    ' the packed result but add nothing to it.
                    Case Else
                        rw.Cells.Item(ColItemP.TaskNo).Value = 0
                        rw.Visible = False
                End Select

            Next
        End With
        uty.UTY_BoundComboCells(dgvTask, BindingContext)
        ' EditOnEnter opens the combo or spinner editor as soon as a cell is entered, without a
        ' separate click or key press.
        dgvTask.EditMode() = DataGridViewEditMode.EditOnEnter
        txbMsg.Text = ""

        ' Shows the message whose Assort and No match the values passed to Exec; if several match,
        ' the last one wins, and if none match the box stays empty.
        For j = 0 To GLB_TaskParaMsg.Count - 1
            With GLB_TaskParaMsg(j)
                If (p_assort = .Assort AndAlso p_no = .No) Then
                    txbMsg.Text = .Msg
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Returns focus to OK each time the form is activated after loading.
    ''' </summary>
    Private Sub FrmAssignIN_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If (StopFlg = True) Then Exit Sub

        If (LoadFlg = True) Then
            CmdOk.Focus()
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Closing without setting f_ChgVal makes Exec return False and leave the caller's value
        ' alone.
        Me.Close()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        If (StopFlg = True) Then Exit Sub
        If LoadFlg = True Then
            Try
                ' When ExchgToTaskPara returns False the form still closes, but f_ChgVal stays
                ' False, so Exec reports no change.
                If ExchgToTaskPara() = True Then
                    f_ChgVal = True
                End If
                Me.Close()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reset makes Exec write 0 back and return True; P_TaskINList is not touched, so the next Exec
    ''' still fills the grid from the stored values.
    ''' </summary>
    Private Sub CmdReset_Click(sender As Object, e As EventArgs) Handles CmdReset.Click
        If (StopFlg = True) Then Exit Sub
        If LoadFlg = True Then
            f_ChgVal = True
            p_value = 0
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Walks the rows in command order, saving each value as a string and packing it into p_value
    ''' using each command's size; returns False if any step throws.
    ''' </summary>
    Private Function ExchgToTaskPara() As Boolean
        Dim i As Integer
        Dim t As Integer
        Dim total_size As Integer = 0

        ExchgToTaskPara = False
        Dim total As Integer = 0
        Try
            ' Count is set to -1 before writing, so if any step throws the entry stays marked as
            ' unset and the next Exec shows defaults rather than a half-updated list.
            FrmBlockEditor.P_TaskINList(p_index).Count = -1
            For i = 0 To GLB_TaskOpeCommandCount - 1
                With GLB_TaskOpeCommand(i)
                    total_size += .size
                    ' Reads column 1, which holds the combo's selected number or the spinner's
                    ' value.
                    t = CInt(dgvTask.Rows(i).Cells(ColTask.Value).Value)
                    FrmBlockEditor.P_TaskINList(p_index).Item(i) = CStr(t)
                    ' Each value is shifted so that its field ends just below the previous one:
                    ' with sizes 8 and 4, a first value 3 becomes 3 << 24 and a second value 5
                    ' becomes 5 << 20. Bits shifted past bit 31 are discarded.
                    total += t << (BIT_MAX - total_size)
                End With
            Next i
            p_value = total
            ' Count is restored to the command count only after every row has been written, which
            ' marks the entry as valid for the next Exec.
            FrmBlockEditor.P_TaskINList(p_index).Count = GLB_TaskOpeCommandCount
            ExchgToTaskPara = True
        Catch ex As Exception
            ExchgToTaskPara = False
        End Try

    End Function

End Class
End Namespace
