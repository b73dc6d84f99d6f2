' Modal dialog that lets the user pick one block or programmable command and edit its input fields
' in a grid, then packs the command code and field values into two signed 32-bit words. Exec loads
' the command table and the previous selection, shows the form, and hands back p_value_C and
' p_value_D only when OK packed them successfully or Reset zeroed them. The grid is built from
' CommandIN and the GLB_OperationCombo descriptors, and is rebuilt through a one-shot timer
' whenever the command changes. Cell events keep typed values in range and restore the last good
' value on bad input. ExchgToParameter fills C from its top bit and carries on into D once 32 bits
' are used.
Namespace Project1
Public Class FrmBlockIN
    Inherits System.Windows.Forms.Form
    '画面起動状態
    Private LoadFlg As Boolean = False
    ''' <summary>
    ''' Set True around load and around BeginEdit; while True, OK and Reset do nothing and
    ''' CellEditStart returns at once.
    ''' </summary>
    Private StopFlg As Boolean
    'ユーザー設定値用領域
    Private p_value_C As Int32
    Private p_value_D As Int32
    'ビット数
    Private Const BIT_MAX = 32

	'数値選択フラグ
	Private f_EnSet As Boolean = False
	''' <summary>
	''' Set by a successful OK or by Reset; Exec copies the values back only when it is True.
	''' </summary>
	Private f_ChgVal As Boolean = False
	''' <summary>
	''' Code of the command last seen in CmbCommand, used to tell a real selection change from a
	''' mere focus or drop-down event.
	''' </summary>
	Private p_PoolSelect As Integer = 0
	''' <summary>
	''' Value of the number cell taken on CellEnter, used when a bad entry is rejected and when
	''' Escape is pressed.
	''' </summary>
	Private p_PoolData As Int64 = 0

    ''' <summary>
    ''' Command table chosen by Exec's mode; InitControl, DataGridViewDrow and ExchgToParameter all
    ''' index into it.
    ''' </summary>
    Dim CommandIN() As Glb0.BlockOpeCommand
    ''' <summary>
    ''' Styles for the value column: number cells right-aligned, dropdown cells left-aligned, both
    ''' copied from m_DefStyle.
    ''' </summary>
    Private m_DefStyle As DataGridViewCellStyle
    Private m_SpinStyle As DataGridViewCellStyle
    Private m_CombStyle As DataGridViewCellStyle

    ''' <summary>
    ''' Index of the preselected command; Exec turns a negative value into 0 and then uses the table
    ''' defaults.
    ''' </summary>
    Private P_code_sel As Integer
    Private P_ItemCount As Integer
    ''' <summary>
    ''' Saved field values as strings, read by row position k only when f_EnSet is True, so entry k
    ''' belongs to grid row k.
    ''' </summary>
    Private P_ItemList As String()
    ''' <summary>
    ''' Text editing control of the value column, kept so PreviewKeyDown can reset its text on
    ''' Escape.
    ''' </summary>
    Private m_EditingControl As DataGridViewTextBoxEditingControl
    ''' <summary>
    ''' コンボボックス等のコントロールの設定
    ''' </summary>
    Private Sub InitControl()
        ' Builds the cell styles and binds the command dropdown to a Display/Value table of name
        ' and code, then preselects P_code_sel.
        Dim tempTable As DataTable
        Dim i As Integer
        Dim Item As BlockOpeCommand
        Dim BFcolor As Color = Color.Black
        Dim BKcolor As Color = Color.White
        Dim UNcolor As Color = Color.LightGray

        ' スタイル初期化
        m_DefStyle = New DataGridViewCellStyle
        ' Copying m_DefStyle keeps the wrap mode and colours the same in both derived styles; only
        ' the alignment differs.
        m_DefStyle.WrapMode = DataGridViewTriState.True
        m_DefStyle.BackColor = BKcolor
        m_DefStyle.ForeColor = BFcolor
        m_SpinStyle = New DataGridViewCellStyle(m_DefStyle)
        m_SpinStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        m_CombStyle = New DataGridViewCellStyle(m_DefStyle)
        m_CombStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

        ' コンボボックスコントロール初期化
        CmbCommand.Items.Clear()

        ' コンボボックスコントロールにリストデータ設定
        tempTable = New DataTable()
        ' Value holds the command code, so SelectedValue later returns the code and not the list
        ' position.
        tempTable.Columns.Add("Display", GetType(String))
        tempTable.Columns.Add("Value", GetType(Integer))

        For i = 0 To CommandIN.Length - 1
            Item = CommandIN(i)
            tempTable.Rows.Add(Item.name, Item.code)
        Next

        ' The member names are set before DataSource, so items show the names as soon as binding
        ' takes place.
        CmbCommand.ValueMember = "Value"
        CmbCommand.DisplayMember = "Display"
        CmbCommand.DropDownStyle = ComboBoxStyle.DropDownList
        CmbCommand.DataSource = tempTable

        ' P_code_sel has to be a valid row of CommandIN here, or setting SelectedIndex throws.
        CmbCommand.SelectedIndex = P_code_sel
        ' Takes the first pooled code, so the first LostFocus or DropDownClosed without a change
        ' does not rebuild the grid.
        p_PoolSelect = CInt(CmbCommand.SelectedValue)

    End Sub

    ''' <summary>
    ''' メニューからの実行
    ''' </summary>
    Public Function Exec(ByRef Value_C As Integer, ByRef Value_D As Integer, mode As String, index As Integer) As Boolean
        ' Stays False unless OK or Reset set f_ChgVal; an unknown mode returns False without
        ' showing the form.
        Dim ret As Boolean = (False)
        p_value_C = Value_C
        p_value_D = Value_D
        ' The mode picks the command table and which editor list (BC or PC) the saved selection
        ' and values come from.
        Select Case mode
            Case "Block"
                CommandIN = GLB_BlockOpeCommand
                P_code_sel = FrmBlockEditor.P_EditINListBC(index).Csel
                P_ItemCount = FrmBlockEditor.P_EditINListBC(index).Count
                P_ItemList = FrmBlockEditor.P_EditINListBC(index).Item
                Me.Text = rm.GetString("FrmBlockIN_Block_Text")
            Case "Programable"
                CommandIN = GLB_ProgramableCommand
                P_code_sel = FrmBlockEditor.P_EditINListPC(index).Csel
                P_ItemCount = FrmBlockEditor.P_EditINListPC(index).Count
                P_ItemList = FrmBlockEditor.P_EditINListPC(index).Item
                Me.Text = rm.GetString("FrmBlockIN_Proglamable_Text")
            Case Else
                Exit Function
        End Select
        ' With no saved selection, command 0 is shown and f_EnSet False makes the grid use each
        ' field's init default instead of P_ItemList.
        If P_code_sel < 0 Then
            P_code_sel = 0
            f_EnSet = False
        Else
            f_EnSet = True
        End If
        ' Blocks until the form closes; by then OK or Reset may have written p_value_C and
        ' p_value_D.
        ShowDialog()
        If f_ChgVal = True Then
            Value_C = p_value_C
            Value_D = p_value_D
            ret = True
        End If
        Exec = ret
    End Function

    ''' <summary>
    ''' Column order of dgvEdit: name, value, kind, min, max. Other code also uses the plain numbers
    ''' 0 to 4 for the same columns.
    ''' </summary>
    Private Enum ColItem As Integer
        Name = 0
        data
        kind
        min
        max
    End Enum
    ''' <summary>
    ''' フォームロード
    ''' </summary>
    Private Sub FrmBlockIN_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '画面の中央表示
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Centres the dialog on the main window unless that window is minimised; the Double
            ' from / is rounded to whole pixels.
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), Icon)							'タイトルバーのアイコン
        Me.Font = AppFonts.MiddleFont(False)
        '
        LoadFlg = True
        ' Kept True while the controls and grid are built, so OK, Reset and CellEditStart ignore
        ' what happens during setup.
        StopFlg = True
        'コントロールの初期化
        InitControl()
        'グリッド設定
        DataGridViewDrow()
        ' Focus on OK keeps the grid from starting an edit as the form opens.
        CmdOk.Focus() 'Default Forcus Obj
        'リセットによる復帰
        StopFlg = False
        ' The rebuild timer starts off; only RepaintPA turns it on after a command change.
        TimReDisp.Enabled = False
        '
        Me.Activate()
    End Sub

    ''' <summary>
    ''' グリッド設定用Function
    ''' </summary>
    Private Sub DataGridViewDrow()
        ' Rebuilds the grid for the command at CmbCommand.SelectedIndex, one row per input field,
        ' with kind, min and max in hidden columns that the cell events read.
        Dim i As Integer
        Dim NameStr As String
        Dim No As Integer
        Dim j As Integer
        Dim k As Integer
        Dim cell As DataGridViewComboBoxCell
        Dim dtSensor As DataTable

        ' スタイル初期化（ヘッダー色設定）
        Dim Style As New DataGridViewCellStyle
        Style.BackColor = SystemColors.Control
        Style.ForeColor = SystemColors.ControlText
        Style.SelectionBackColor = SystemColors.Control
        Style.SelectionForeColor = SystemColors.ControlText
        With dgvEdit

            .ColumnHeadersDefaultCellStyle = Style
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            .ColumnCount = 5
            .RowCount = 0
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            '行番号表示設定
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '行番号を中央寄せする
            ' The row header is sized to 5% of the grid width, though it is then hidden.
            .RowHeadersWidth = (.Width * 5) \ 100
            .RowHeadersVisible = False
            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft        '格納
            .Columns.Item(0).Name = rm.GetString("FrmPara_FrmPara_NameHeader")                           '名称
            .Columns.Item(0).FillWeight = 50
            .Columns.Item(0).ReadOnly = True
            .Columns.Item(ColItem.data).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight   '格納
            .Columns.Item(ColItem.data).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")            '値
            .Columns.Item(ColItem.data).FillWeight = 50
            .Columns.Item(ColItem.data).ReadOnly = False
            .Columns.Item(ColItem.kind).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '格納
            .Columns.Item(ColItem.kind).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(ColItem.kind).FillWeight = 10
            .Columns.Item(ColItem.kind).ReadOnly = True
            ' Kind, min and max stay in the grid but are hidden; CellEndEdit and KeyPress read
            ' them to check entries.
            .Columns.Item(ColItem.kind).Visible = False                                             '種別は見せない
            .Columns.Item(ColItem.min).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '格納
            .Columns.Item(ColItem.min).Name = rm.GetString("FrmPara_FrmPara_MinHeader")             '下限
            .Columns.Item(ColItem.min).FillWeight = 10
            .Columns.Item(ColItem.min).ReadOnly = True
            .Columns.Item(ColItem.min).Visible = False                                              '下限値は見せない
            .Columns.Item(ColItem.max).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter '格納
            .Columns.Item(ColItem.max).Name = rm.GetString("FrmPara_FrmPara_MaxHeader")             '上限
            .Columns.Item(ColItem.max).FillWeight = 10
            .Columns.Item(ColItem.max).ReadOnly = True
            .Columns.Item(ColItem.max).Visible = False


            .Columns.Item(ColItem.Name).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(ColItem.data).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(ColItem.kind).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(ColItem.min).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(ColItem.max).SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            .Columns.Item(ColItem.Name).Resizable = DataGridViewTriState.False
            .Columns.Item(ColItem.data).Resizable = DataGridViewTriState.False
            .Columns.Item(ColItem.kind).Resizable = DataGridViewTriState.False
            .Columns.Item(ColItem.min).Resizable = DataGridViewTriState.False
            .Columns.Item(ColItem.max).Resizable = DataGridViewTriState.False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
        End With
        '
        dgvEdit.Enabled = True
        'データグリッド
        dgvEdit.Rows.Clear()

        ' The list position, not the command code, picks the CommandIN entry for the rows.
        j = CmbCommand.SelectedIndex
        For k = 0 To CommandIN(j).count - 1
            With dgvEdit
                .RowCount += 1
            End With
            With CommandIN(j).input(k)
                dgvEdit.Rows(k).Cells(0).Value = .Name

                ' .Index picks the field's descriptor in GLB_OperationCombo; its kind decides the
                ' cell type and its min and max bound later edits.
                dgvEdit.Rows(k).Cells(2).Value = GLB_OperationCombo(.Index).kind
                dgvEdit.Rows(k).Cells(3).Value = GLB_OperationCombo(.Index).min
                dgvEdit.Rows(k).Cells(4).Value = GLB_OperationCombo(.Index).max

                Select Case GLB_OperationCombo(.Index).kind
                    Case "COMBO"
                        'テーブルの設定（テーブルに、Texxtの表示内容、Valueに設定値を設定）
                        dtSensor = New DataTable()
                        dtSensor.Columns.Add("Display", GetType(String))
                        dtSensor.Columns.Add("Value", GetType(Long))

                        ' Each choice shows as "No:Name" and stores No, so with No "3" and Name
                        ' "ON" the text is "3:ON" and the cell value is 3.
                        For i = 0 To GLB_OperationCombo(.Index).input.Length - 1
                            No = Long.Parse(GLB_OperationCombo(.Index).input(i).No)
                            NameStr = No.ToString + ":" + GLB_OperationCombo(.Index).input(i).Name
                            dtSensor.Rows.Add(NameStr, No)
                        Next
                        '新規にコンボボックスセルを追加
                        cell = New DataGridViewComboBoxCell
                        'コンボボックスに表示するタイプを指定する
                        cell.FlatStyle = FlatStyle.Flat
                        cell.DataSource = dtSensor
                        cell.ValueMember = "Value"
                        cell.DisplayMember = "Display"
                        ' Replaces the plain text cell of column 1 with a dropdown cell bound to
                        ' this field's choices.
                        dgvEdit.Rows(k).Cells(1) = cell
                        dgvEdit.Rows(k).Cells(1).Style = m_CombStyle
                        ' Fresh defaults after a command change, or saved values when reopening
                        ' the same selection; Long.Parse throws on a non-numeric entry.
                        If f_EnSet = False Then
                            dgvEdit.Rows(k).Cells(1).Value = Long.Parse(GLB_OperationCombo(.Index).init)
                        Else
                            dgvEdit.Rows(k).Cells(1).Value = Long.Parse(P_ItemList(k))
                        End If
                        dgvEdit.Rows(k).Visible = True
                    ' Number fields keep the text cell; their input is limited by the KeyPress and
                    ' CellEndEdit handlers.
                    Case "SPIN"
                        dgvEdit.Rows(k).Cells(1).Style = m_SpinStyle
                        If f_EnSet = False Then
                            dgvEdit.Rows(k).Cells(1).Value = Long.Parse(GLB_OperationCombo(.Index).init)
                        Else
                            dgvEdit.Rows(k).Cells(1).Value = Long.Parse(P_ItemList(k))
                        End If
                        dgvEdit.Rows(k).Visible = True
                    ' Fields of any other kind are hidden with value 0, yet still take part in
                    ' packing in ExchgToParameter.
                    Case Else
                        dgvEdit.Rows(k).Cells(1).Value = 0
                        dgvEdit.Rows(k).Visible = False
                End Select
            End With
        Next
        ' With EditOnEnter, moving onto a cell starts editing at once.
        dgvEdit.EditMode = DataGridViewEditMode.EditOnEnter
    End Sub

    ''' <summary>
    ''' フォームアクティブ化
    ''' </summary>
    Private Sub FrmBlockIN_Activated(sender As Object, e As EventArgs) Handles MyBase.Activated
        ' Brings focus back to OK only after load has finished and no edit start is under way.
        If StopFlg = False AndAlso LoadFlg = True Then
            CmdOk.Focus() 'Default Forcus Obj
        End If
    End Sub

    ''' <summary>
    ''' キャンセルボタン
    ''' </summary>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' OKボタン
    ''' </summary>
    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click
        ' Ignored while loading or starting an edit, so a half-built grid is never packed.
        If StopFlg = True Then Exit Sub
        If LoadFlg = False Then Exit Sub
        Try
            ' The form closes even if packing fails; f_ChgVal then stays False and Exec returns
            ' False.
            If ExchgToParameter() = True Then
                f_ChgVal = True
            End If
            Me.Close()
        Catch ex As Exception
            'なにもしない
        End Try
    End Sub

    ''' <summary>
    ''' クリアボタン
    ''' </summary>
    Private Sub CmdReset_Click(sender As Object, e As EventArgs) Handles CmdReset.Click
        If StopFlg = True Then Exit Sub
        If LoadFlg = False Then Exit Sub
        ' Reset closes with both words set to 0, and Exec still reports a change.
        f_ChgVal = True
        p_value_C = 0
        p_value_D = 0
        Me.Close()
    End Sub

    ''' <summary>
    ''' パラメータ変換
    ''' </summary>
    Private Function ExchgToParameter() As Boolean
        ' Packs the selected code into the top size bits of C, then each row's value in grid order
        ' into the next nowdat bits. Fields past bit 32 go on into D, and both totals are turned
        ' into signed Int32.
        Dim flg As Boolean = False
        Dim i As Integer
        Dim j As Integer = -1
        Dim Code As Int32
        Dim nowdat As Int32
        Dim nowbitsize As Integer = 0
        Dim tmpCodedata As Int32
        Dim dataset As Int64
        Dim dataset_c As Int64 = 0
        Dim dataset_d As Int64 = 0
        Dim Maxdata As Int64 = 0
        Dim dataset_s As Integer
        'コード計算
        Try
            ' データセット（上位データ作成）
            Code = CmbCommand.SelectedValue
            ' nowbitsize starts as the code width and then counts every bit used so far, code
            ' included.
            nowbitsize = CommandIN(CmbCommand.SelectedIndex).size
            ' コード分シフト
            tmpCodedata = Code << (BIT_MAX - nowbitsize)
            ' With size 8 and code 5, the code is shifted 24 and adds 83886080 (0x05000000) to C.
            dataset_c = dataset_c + tmpCodedata
            ' The code is matched to its entry, and that entry's no selects the CommandIN entry
            ' whose input bit widths are used; with no match j stays -1 and the index throws into
            ' the Catch.
            For i = 0 To CommandIN.Length - 1
                If Code = CommandIN(i).code Then
                    j = CommandIN(i).no
                    Exit For
                End If
            Next
            ' Goes through every row, hidden rows included, so each field's width is used even
            ' when its value is 0.
            For i = 0 To dgvEdit.RowCount - 1
                'データセット
                dataset = Int64.Parse(CStr(dgvEdit.Rows(i).Cells(1).Value))
                ' Int64.Parse turns the cell value to text first, so a dropdown value and a typed
                ' number are read the same way.
                nowdat = CommandIN(j).input(i).bitsize
                nowbitsize = nowbitsize + nowdat
                ' Once the running total passes 32, the field ends in D or spans both words.
                If nowbitsize > BIT_MAX Then
                    '下位データセットへ
                    ' 最大値計算用（下位）
                    Maxdata = (2 ^ nowdat - 1)
                    ' データセット時の不正データ対策
                    dataset = dataset And Maxdata
                    ' コード分シフト
                    dataset_s = (BIT_MAX - (nowbitsize - BIT_MAX))
                    ' Shift s = 64 - nowbitsize puts the field in its place in a 64-bit frame.
                    ' With 28 bits used and an 8-bit value 0xAB, nowbitsize is 36 and s is 28: 0xA
                    ' goes to the low bits of C and 0xB0000000 to D.
                    dataset_c = dataset_c + ((dataset << dataset_s) >> BIT_MAX)
                    ' Keeps only the lower 32 bits of the shifted field for D.
                    dataset_d = dataset_d + ((dataset << dataset_s) And &HFFFFFFFFL)
                Else
                    ' 上位データセット
                    ' 最大値計算用（上位）
                    Maxdata = (2 ^ nowdat - 1)
                    ' データセット時の不正データ対策
                    dataset = dataset And Maxdata
                    ' コード分シフト
                    dataset_s = (BIT_MAX - (nowbitsize))
                    ' The field ends inside C: after 8 code bits, a 4-bit field has nowbitsize 12
                    ' and shifts 20. Masking first to 2^nowdat - 1 also turns a negative entry
                    ' into two's complement, so -1 in 4 bits becomes 15.
                    dataset_c = dataset_c + (dataset << dataset_s)
                End If
            Next
            ' A total above Int32.MaxValue is read as a 32-bit pattern and made negative, so
            ' 0xF0000000 (4026531842 minus 2) becomes -268435456.
            If dataset_c > Int32.MaxValue Then
                dataset_c = dataset_c - 4294967296L
            End If
            If dataset_d > Int32.MaxValue Then
                dataset_d = dataset_d - 4294967296L
            End If
            ' Both totals now fit Int32 and become the values Exec hands back.
            p_value_C = dataset_c
            p_value_D = dataset_d
            flg = True
        Catch ex As Exception
            ' Any parse or index error makes the result False, so the caller's values stay as they
            ' were.
            flg = False
            p_value_C = 0
            p_value_C = 0
        End Try
        Return (flg)
    End Function

    ''' <summary>
    ''' 再描画処理
    ''' </summary>
    Private Sub RepaintPA()
        ' Only arms the timer, so the grid rebuild runs on a later tick and not inside the combo
        ' event.
        If Not Me.IsDisposed Then
            TimReDisp.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' コンボボックスLostForce対応
    ''' </summary>
    Private Sub CmbCommand_LostFocus(sender As Object, e As EventArgs) Handles CmbCommand.LostFocus
        ' Only a real change of command drops the saved values and rebuilds; SelectedValue is the
        ' code from the Value column.
        If p_PoolSelect <> CmbCommand.SelectedValue Then
            f_EnSet = False
            RepaintPA()
        End If
        ' The pooled code is updated every time, so later events compare with the current
        ' selection.
        p_PoolSelect = CInt(CmbCommand.SelectedValue)
    End Sub

    ''' <summary>
    ''' コンボボックスDropDownClosed対応
    ''' </summary>
    Private Sub CmbCommand_DropDownClosed(sender As Object, e As EventArgs) Handles CmbCommand.DropDownClosed
        ' The same change test as LostFocus; whichever event comes first rebuilds, and the other
        ' sees no change.
        If p_PoolSelect <> CmbCommand.SelectedValue Then
            f_EnSet = False
            RepaintPA()
        End If
        p_PoolSelect = CInt(CmbCommand.SelectedValue)
    End Sub

    ''' <summary>
    ''' 再描画対応
    ''' </summary>
    Private Sub TimReDisp_Tick(sender As Object, e As EventArgs) Handles TimReDisp.Tick
        ' Turning the timer off at once makes the rebuild happen once per RepaintPA.
        TimReDisp.Enabled = False
		dgvEdit.Enabled = False
		' The grid is disabled while rows are rebuilt and then gets focus for the new command's
		' fields.
		DataGridViewDrow()
		dgvEdit.Enabled = True
		dgvEdit.Focus()
    End Sub

    ''' <summary>
    ''' セルの編集が終了した後に発生するイベント(データグリッド)
    ''' </summary>
    Private Sub dgvEdit_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit.CellEndEdit
        ' Limits a typed number to the row's hidden min and max, and puts back the value pooled on
        ' CellEnter when the text is not a number.
        Dim select_value As Int64
        Dim select_max As Int64
        Dim select_min As Int64
        Dim tempRow As DataGridViewRow

        If e.RowIndex >= 0 Then
            tempRow = dgvEdit.Rows(e.RowIndex)
            ' Dropdown rows can only hold listed choices and hidden rows cannot be edited, so
            ' neither is checked.
            If tempRow.Visible = False Or tempRow.Cells(2).Value = "COMBO" Then
                Exit Sub
            End If

            ' Parses the descriptor's bounds again on every edit; a bound that is not a number
            ' throws here.
            select_max = Long.Parse(CType(tempRow.Cells(4).Value, String))
            select_min = Long.Parse(CType(tempRow.Cells(3).Value, String))

            If Long.TryParse(CType(tempRow.Cells(1).Value, String), select_value) Then
                ' Clamps out-of-range numbers; with min 0 and max 100, 250 becomes 100 and -5
                ' becomes 0.
                If select_value > select_max Then
                    tempRow.Cells(1).Value = select_max
                ElseIf select_value < select_min Then
                    tempRow.Cells(1).Value = select_min
                End If
            Else
                'データ異常のときは、一つ前のデータに戻す
                select_value = p_PoolData
                ' The restored value is raised to min, but is not checked against max.
                If select_value < select_min Then select_value = select_min
                tempRow.Cells(1).Value = select_value
            End If
        End If
        Return

    End Sub

    ''' <summary>
    ''' CellEnter operations
    ''' </summary>
    Private Sub dgvEdit_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit.CellEnter
        ' Stores the number cell's value as it is entered, so CellEndEdit and Escape can restore
        ' it.
        Dim select_value As Int64
        Dim tempRow As DataGridViewRow

        If e.RowIndex >= 0 Then
            tempRow = dgvEdit.Rows(e.RowIndex)
            If tempRow.Visible = False Or tempRow.Cells(2).Value = "COMBO" Then
                Exit Sub
            End If
            ' A value that does not parse is pooled as 0.
            If Long.TryParse(CType(tempRow.Cells(1).Value, String), select_value) Then
                ' 取得データPool
                p_PoolData = select_value
            Else
                ' 取得データPool
                p_PoolData = 0
            End If

        End If
        Return

    End Sub

    ''' <summary>
    ''' キーイベント（データグリッド）
    ''' </summary>
    Private Sub dvgData_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles dgvEdit.EditingControlShowing
        ' Only text cells of the value column get the key filters; dropdown cells use another
        ' editing control.
        If TypeOf (e.Control) Is DataGridViewTextBoxEditingControl Then
            If dgvEdit.CurrentCell.ColumnIndex = dgvEdit.Columns(1).Index Then
                m_EditingControl = CType(e.Control, DataGridViewTextBoxEditingControl)
                ' The grid reuses its editing control, so handlers are removed before being added
                ' to stop them from piling up on each edit.
                RemoveHandler m_EditingControl.KeyPress, AddressOf m_EditingControl_KeyPress
                RemoveHandler m_EditingControl.PreviewKeyDown, AddressOf m_EditingControl_PreviewKeyDown
                AddHandler m_EditingControl.KeyPress, AddressOf m_EditingControl_KeyPress
                AddHandler m_EditingControl.PreviewKeyDown, AddressOf m_EditingControl_PreviewKeyDown
            End If
        End If
    End Sub

    ''' <summary>
    ''' キーイベント（データグリッド内容）
    ''' </summary>
    Private Sub m_EditingControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Accepts only digits, a minus sign when the row's min is negative, and Backspace while
        ' there is text; every other key is dropped.
        Dim temp_row As Integer
        Dim temp_maxDispno As Integer
        Dim temp_dispmin As Integer
        Dim tempControl As DataGridViewTextBoxEditingControl

        '行番号
        temp_row = dgvEdit.CurrentCell.RowIndex
        '入力値限界
        temp_maxDispno = 11
        '表示最少値
        temp_dispmin = dgvEdit.Rows(temp_row).Cells(3).Value
        '型式変換
        tempControl = CType(sender, DataGridViewTextBoxEditingControl)
        'キーチェックロジック
        Select Case e.KeyChar.ToString
            '正数処理
            Case "0" To "9"
                ' 入力制限チェック
                If tempControl.Text.Length > temp_maxDispno Then
                    '入力が一杯だった場合、これ以上文字を受け付けない
                    e.Handled = True
                    ' The length is checked before the key is added, so up to 12 characters can be
                    ' typed; at 12, any further digit is refused.
                    Exit Sub
                End If
                '負数処理
            Case "-"
                ' The minus sign is refused when the field cannot be negative or the text is full;
                ' where it goes in the text is not checked.
                If (temp_dispmin >= 0 OrElse tempControl.Text.Length > temp_maxDispno) Then
                    e.Handled = True
                    Exit Sub
                End If
                '消去
            Case Chr(Keys.Back)
                ' Backspace on empty text is dropped, since there is nothing to delete.
                If tempControl.Text.Length = 0 Then
                    e.Handled = True
                    Exit Sub
                End If
                '入力規制
            Case Else
                ' Letters, spaces and other symbols are all blocked by marking the key as handled.
                e.Handled = True
        End Select
        Return
    End Sub
    ''' <summary>
    ''' Enter commits the edit, which runs the clamping in CellEndEdit. Escape puts the pooled value
    ''' back in the text box without ending the edit.
    ''' </summary>
    Private Sub m_EditingControl_PreviewKeyDown(ByVal sender As Object, ByVal e As PreviewKeyDownEventArgs)
        'リターンキー
        If e.KeyCode = Keys.Enter Then
            dgvEdit.EndEdit()
            dgvEdit.Focus()
            Exit Sub
            'エスケープキー
        ElseIf e.KeyCode = Keys.Escape Then
            ' p_PoolData is turned into text, so Escape shows the value from when the cell was
            ' entered.
            m_EditingControl.Text = p_PoolData
        End If
        Return

    End Sub
    ''' <summary>
    ''' セルエンターイベント（データグリッド内容）
    ''' </summary>
    Private Sub dvgData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dgvEdit.CellEnter
        'フォーカス設定
        If Not Me.ActiveControl Is Nothing AndAlso Not dgvEdit.CurrentCell Is Nothing AndAlso dgvEdit.CurrentCell.ColumnIndex = dgvEdit.Columns(1).Index AndAlso dgvEdit.CurrentCell.ReadOnly = False Then
            Dim temp_row As Integer

            '行番号取得
            temp_row = dgvEdit.CurrentCell.RowIndex
            'コンボボックスはみない
            If dgvEdit.Rows(temp_row).Cells(2).Value = "COMBO" Then
                ' Dropdown rows are left to the grid's own EditOnEnter handling.
                Exit Sub
            End If
            'エディットスタート
            CellEditStart()
        End If

    End Sub

    ''' <summary>
    ''' 編集を開始する
    ''' </summary>
    Private Sub CellEditStart()
        ' Starts editing with the whole text selected, so typing replaces the old number.
        Dim temp_originalValue As String

        ' Returns at once during load or when called again while BeginEdit is running, so only one
        ' edit start is under way at a time.
        If StopFlg = True Then Exit Sub
        StopFlg = True

        '現在の値を緊急避難
        temp_originalValue = CType(dgvEdit.CurrentCell.Value, String)
        dgvEdit.BeginEdit(True)

        ' Clearing the flag turns OK, Reset and later edit starts back on.
        StopFlg = False
    End Sub

End Class
End Namespace
