' Shows a modal dialog where each entry of GLB_CustomEnableList is given one of its input options
' through a combo-box cell, and packs the chosen option numbers into one integer bit field. Exec
' records the caller's value and list index, decides whether rows are prefilled from
' FrmBlockEditor.P_CstmINList, shows the form, and copies the packed value back unless the dialog
' result is Cancel. Load centers the form and builds the grid through DataGridViewDrow.
' CmdOk_Click runs ExchgToCSetPara, which stores each row's choice back into the same list entry
' and rebuilds p_value before closing.
Namespace Project1
Public Class FrmBlockCSetIN

    'ロードフラグ
    Dim LoadFlg As Boolean = False
    ''' <summary>
    ''' Kept True while the grid is being built so that CmdOk_Click and the Activated handler do
    ''' nothing until Load has finished.
    ''' </summary>
    Dim StopFlg As Boolean
    ''' <summary>
    ''' Packed result; it is seeded from the caller in Exec, replaced by ExchgToCSetPara and copied
    ''' back to the caller by Exec.
    ''' </summary>
    Dim p_value As Integer
    ''' <summary>
    ''' Selects which entry of FrmBlockEditor.P_CstmINList this dialog reads from and writes to.
    ''' </summary>
    Dim p_index As Integer
    Private Const BIT_MAX As Integer = 32

    ''' <summary>
    ''' True when the selected list entry already holds saved choices, so the grid is prefilled from
    ''' them instead of zeros.
    ''' </summary>
    Dim f_EnSet As Boolean = False

    ''' <summary>
    ''' Column positions in dgvCustom, with Bit at 0, Name at 1 and Value at 2.
    ''' </summary>
    Private Enum ColCstm
        Bit
        Name
        Value
    End Enum

    Public Function Exec(ByRef Value As Integer, _
                         ByVal index As Integer) As Boolean

        Exec = False

        p_value = Value
        p_index = index
        ' A negative Count marks the entry as unset, because ExchgToCSetPara sets it to -1 and
        ' only sets the real row count after every row is written.
        If FrmBlockEditor.P_CstmINList(p_index).Count < 0 Then
            f_EnSet = False
        Else
            f_EnSet = True
        End If
        ShowDialog()

        ' Value is left unchanged and False is returned when the dialog ends as Cancel.
        If DialogResult <> System.Windows.Forms.DialogResult.Cancel Then
            Value = p_value
            Exec = True
        End If

    End Function

    '----------------------------------------------------------------------------------
    'モジュール名　:FrmBlockIN_Load
    '機能　　　　　:フォームロード時の処理
    '　　　　　　　:データグリッド作成(無効化)とスパンを設定する
    '入力　　　　　:sender :呼び出し元
    '　　　　　　　:e      :イベントデータ
    '戻り値　　　　:なし
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Sub FrmBlockIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Centers over Panaterm; for example, Left 100, Width 800 and a form width of 400 give
            ' 100 + 400 / 2 = 300.
            Me.Left = CInt(Panaterm.Left + (Panaterm.Width - Me.Width) / 2)
            Me.Top = CInt(Panaterm.Top + (Panaterm.Height - Me.Height) / 2)
        End If

        Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Font = AppFonts.MiddleFont(False)

        LoadFlg = True '2008/02/21　追加

        StopFlg = True '2008.03.10 topFLG

        ' The grid is filled while StopFlg is True, so focus and OK events raised during the build
        ' are ignored.
        DataGridViewDrow()

        CmdOk.Focus()

        StopFlg = False '2008.03.10 topFLG

        TimReDisp.Enabled = False

        Activate()

    End Sub

    '----------------------------------------------------------------------------------
    'モジュール名　:DataGridViewDrow
    '機能　　　　　:ユーザー設定用の開始行のグリッドレイアウト設定を行なう
    '　　　　　　　:無効と読み出し専用のセルと行をロック
    '入力　　　　　:なし
    '戻り値　　　　:なし
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Sub DataGridViewDrow()
        Dim Msg As String
        Dim bitcount As Integer
        Dim dgv As System.Windows.Forms.DataGridView
        ' 入力情報設定用の表示項目を定義
        dgv = dgvCustom
        ' 文字列を折り返して表示、セルの高さを自動的に設定
        dgv.DefaultCellStyle.WrapMode = DataGridViewTriState.True
        dgv.ColumnCount = 3
        ' One row per entry of GLB_CustomEnableList, in list order, so row i matches list item i
        ' here and in ExchgToCSetPara.
        dgv.RowCount = GLB_CustomEnableListCount
        dgv.TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
        dgv.TopLeftHeaderCell.Value = ""
        dgv.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' The header width is 5 percent of the grid width, although the row headers are hidden on
        ' the next line.
        dgv.RowHeadersWidth = dgv.Width * 5 \ 100
        dgv.RowHeadersVisible = False
        dgv.Columns.Item(ColCstm.Bit).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        dgv.Columns.Item(ColCstm.Bit).Name = GLB15.rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_BitHeader")
        ' The fill weights 8, 60 and 32 add up to 100, so they act as percentage shares of the
        ' width.
        dgv.Columns.Item(ColCstm.Bit).FillWeight = 8
        dgv.Columns.Item(ColCstm.Bit).ReadOnly = True
        dgv.Columns.Item(ColCstm.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv.Columns.Item(ColCstm.Name).Name = GLB15.rm.GetString("FrmBlockCSetIN_FrmBlockCSetIN_NameHeader")
        dgv.Columns.Item(ColCstm.Name).FillWeight = 60
        dgv.Columns.Item(ColCstm.Name).ReadOnly = True
        dgv.Columns.Item(ColCstm.Value).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        dgv.Columns.Item(ColCstm.Value).Name = GLB15.rm.GetString("FrmPara_FrmPara_ValueHeader")
        dgv.Columns.Item(ColCstm.Value).FillWeight = 32
        dgv.Columns.Item(ColCstm.Value).ReadOnly = False

        dgv.Columns.Item(ColCstm.Bit).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns.Item(ColCstm.Name).SortMode = DataGridViewColumnSortMode.NotSortable
        dgv.Columns.Item(ColCstm.Value).SortMode = DataGridViewColumnSortMode.NotSortable

        dgv.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
        'Columns行のリサイズ禁止
        dgv.Columns.Item(ColCstm.Bit).Resizable = DataGridViewTriState.False
        dgv.Columns.Item(ColCstm.Name).Resizable = DataGridViewTriState.False
        dgv.Columns.Item(ColCstm.Value).Resizable = DataGridViewTriState.False

        dgv.SelectionMode = DataGridViewSelectionMode.FullRowSelect       'セルの複数選択を無効にする
        dgv.MultiSelect = False        '複数行の選択を不可にする

        For i As Integer = 0 To GLB_CustomEnableListCount - 1
            dgv.Rows(i).Cells(ColCstm.Bit).Value = GLB_CustomEnableList(i).bit
            dgv.Rows(i).Cells(ColCstm.Name).Value = GLB_CustomEnableList(i).name
            ' The combo values run from 0 to Length - 1, so the stored value is the option's index
            ' in the input array; an empty array leaves the combo with no items.
            Dim maxCode As Integer = GLB_CustomEnableList(i).input.Length - 1
            Dim table As New DataTable
            table.Columns.Add("Display", GetType(String))
            table.Columns.Add("Value", GetType(Integer))
            For j As Integer = 0 To maxCode
                bitcount = j
                Msg = GLB_CustomEnableList(i).input(j)
                table.Rows.Add(Msg, bitcount)
            Next
            Dim comboBoxCell As New DataGridViewComboBoxCell
            comboBoxCell.FlatStyle = FlatStyle.Flat '2009/9/22
            comboBoxCell.DataSource = table
            comboBoxCell.ValueMember = "Value"
            comboBoxCell.DisplayMember = "Display"
            dgv.Rows(i).Cells(ColCstm.Value) = comboBoxCell
            ' Removing the surplus cell keeps each row's cell count equal to ColumnCount, so the
            ' Value column keeps its index.
            If dgv.Rows(i).Cells.Count > dgv.Rows(i).DataGridView.ColumnCount Then dgv.Rows(i).Cells.RemoveAt(ColCstm.Value + 1) ' Mono inserts the cell rather than replacing it
            If f_EnSet = False Then
                ' Without saved choices, every row starts at option 0.
                dgv.Rows(i).Cells(ColCstm.Value).Value = 0
            Else
                ' Saved items are strings written by ExchgToCSetPara and are converted back to the
                ' integer combo value.
                dgv.Rows(i).Cells(ColCstm.Value).Value = CInt(FrmBlockEditor.P_CstmINList(p_index).Item(i))
            End If
            dgv.Visible = True
        Next

        dgv = Nothing

        ' Runs after the loop, so it sees every combo cell once all of them are in place.
        uty.UTY_BoundComboCells(dgvCustom, BindingContext)
        dgvCustom.EditMode = DataGridViewEditMode.EditOnEnter

    End Sub

    '----------------------------------------------------------------------------------
    'モジュール名　:FrmAssignIN_Activated
    '機能　　　　　:フォームフォーカス時の処理
    '　　　　　　　:CmdOkボタンにフォーカス移動する
    '入力　　　　　:sender :呼び出し元
    '　　　　　　　:e      :イベントデータ
    '戻り値　　　　:なし
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Sub FrmAssignIN_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        ' Focus moves to OK only after Load has set LoadFlg and finished the grid build.
        If StopFlg = False And LoadFlg Then
            CmdOk.Focus()
        End If

    End Sub

    '----------------------------------------------------------------------------------
    'モジュール名　:CmdCancel_Click
    '機能　　　　　:割付設定の入力キャンセル
    '入力　　　　　:sender :呼び出し元
    '　　　　　　　:e      :イベントデータ
    '戻り値　　　　:なし
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click

        Me.Close()
    End Sub
    '----------------------------------------------------------------------------------
    'モジュール名　:CmdOk_Click
    '機能　　　　　:割付設定の入力チェックと保存
    '入力　　　　　:sender :呼び出し元
    '　　　　　　　:e      :イベントデータ
    '戻り値　　　　:なし
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click

        ' This guard blocks a click that arrives while the grid is still being built.
        If StopFlg Then Exit Sub

        If LoadFlg Then
            Try

                'データグリッドビュー設定
                ExchgToCSetPara()


                '画面を消す
                Close()

            Catch ex As Exception
            End Try
        End If

    End Sub
    '----------------------------------------------------------------------------------
    'モジュール名　:ExchgToCSetPara
    '機能　　　　　:データグリッドビューの設定値をパラメータ設定値に変換
    '入力　　　　　:なし
    '戻り値　　　　:True  - 異常終了
    '　　　　　　　:False - データ変換後正常終了
    '備考　　　　　:
    '----------------------------------------------------------------------------------
    Private Function ExchgToCSetPara() As Boolean

        ExchgToCSetPara = False
        Dim setValue As Integer '1 bit value 
        Dim offset As Integer = 0
        Dim value As Integer = 0

        Try
            ' Marking the entry unset first means a failure partway through leaves Count at -1, so
            ' the next Exec starts from zeros instead of partly written choices.
            FrmBlockEditor.P_CstmINList(p_index).Count = -1
            'データイン処理
            For i As Integer = 0 To GLB_CustomEnableListCount - 1
                With GLB_CustomEnableList(i)
                    setValue = CInt(dgvCustom.Rows(i).Cells(ColCstm.Value).Value)
                    FrmBlockEditor.P_CstmINList(p_index).Item(i) = CStr(setValue)
                    ' Each row's choice is shifted past the bits of the earlier rows; for example,
                    ' sizes 2 and 3 with choices 1 and 2 give 1 + (2 << 2) = 9.
                    value = value + (setValue << offset)
                    ' The offset grows by each entry's size, so the entries' fields sit next to
                    ' each other from bit 0 upward.
                    offset += .size
                End With
            Next
            p_value = value
            FrmBlockEditor.P_CstmINList(p_index).Count = GLB_CustomEnableListCount
        Catch ex As Exception
            ' True means the conversion failed; p_value then keeps its previous value and Count
            ' stays at -1.
            ExchgToCSetPara = True
        End Try
    End Function
End Class
End Namespace
