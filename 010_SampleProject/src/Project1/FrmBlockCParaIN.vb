' Lets the user edit one integer as a row of named fields, each shown as a drop-down, a spin box
' or a hidden row, and packs the fields back into that integer on OK. Exec stores the caller's
' value and index and shows the form modally. The Load handler builds the cell styles and fills
' the grid through DataGridViewDrow, taking the rows from GLB_CustomParaList and each field's kind
' from GLB_OperationCombo. On OK, ExchgToCPara shifts each cell value by the running total of
' field bit sizes and writes the sum to p_value. Exec then copies p_value back to the caller
' unless the dialog result is Cancel.
Namespace Project1
Public Class FrmBlockCParaIN

    Private Enum ColCstm
        Name
        Value
    End Enum


    ' 画面非表示ﾌﾗｸﾞ
    Private LoadFlg As Boolean = False
    ' 画面動作停止ﾌﾗｸﾞ
    Private StopFlg As Boolean

    '=============================================================================
    ' 情報データ
    '=============================================================================
    Private p_value As Integer
    Private p_index As Integer


    ' 最大bit数
    Private Const BIT_MAX As Integer = 32
    ' 設定フラグ
    Private f_EnSet As Boolean = False

	' 暫定処置／操作入力両対応 ここから =======================================
	' 暫定処置
	' CParaプールセレクト
	Private p_PoolSelect As Integer = 0
	' CParaプールデータ
	Private p_PoolData As Integer = 0
	' 暫定処置／操作入力両対応 ここまで =======================================


    Private m_DefStyle As DataGridViewCellStyle
    Private m_SpinStyle As DataGridViewCellStyle
    Private m_CombStyle As DataGridViewCellStyle
    Private m_EditingControl As DataGridViewTextBoxEditingControl

    ''' <summary>   Initialize datagridview stype   </summary>
    ''' <remarks></remarks>
    Private Sub InitControl()

        Dim forCol As Color     ' 前景色
        Dim bakCol As Color     ' 背景色

        forCol = Drawing.Color.Black
        bakCol = Drawing.Color.White
        Dim selCol As Color = Drawing.Color.LightGray

        Me.m_DefStyle = New DataGridViewCellStyle
        Me.m_DefStyle.WrapMode = DataGridViewTriState.True
        Me.m_DefStyle.BackColor = bakCol
        Me.m_DefStyle.ForeColor = forCol

        Me.m_SpinStyle = New DataGridViewCellStyle(Me.m_DefStyle)
        Me.m_SpinStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.m_CombStyle = New DataGridViewCellStyle(Me.m_DefStyle)
        Me.m_CombStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

    End Sub

	''' <summary>
	''' 実行処理
	''' </summary>
	''' <param name="Value">入力</param>
	''' <returns>Boolean</returns>
	''' <remarks>For text value1 and result</remarks>
	Public Function Exec(ByRef Value As Integer, index As Integer) As Boolean
		Dim ret As Boolean = False

        ' p_value is only carried back to the caller, never shown: the grid is seeded from the
        ' editor's saved items or from field defaults, not from Value.
        p_value = Value
        p_index = index

        ' f_EnSet picks the seed source for DataGridViewDrow: True reads
        ' FrmBlockEditor.P_CstmINList(p_index).Item per row, False uses each field's init default.
        If FrmBlockEditor.P_CstmINList(p_index).Count < 0 Then
            f_EnSet = False
        Else
            f_EnSet = True
        End If

		'画面を表示します
		Me.ShowDialog()

		' Only Cancel leaves the caller's Value untouched. Any other result copies p_value back.
		Select Case Me.DialogResult
			Case System.Windows.Forms.DialogResult.Cancel
			Case Else
				Value = p_value

				ret = True
		End Select

		Return ret
	End Function

	''' <summary>Form initialize process</summary>
	''' <remarks></remarks>
	Private Sub FrmBlockIN_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Centres the dialog over Panaterm, e.g. Panaterm Left 100, Width 1000 and a 400-wide form
        ' give Left = 100 + 300 = 400; a minimized Panaterm keeps the designer position.
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If
        Me.Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)

        Me.Font = AppFonts.MiddleFont(False)
		' 初期設定ここから -----------------------------------------------------------------------------------------------------

		LoadFlg = True
		' StopFlg stays True for the whole setup so that the Activated handler and CmdOk_Click
		' ignore events raised before the grid is filled; it is cleared further down.
		StopFlg = True

        InitControl()

        DataGridViewDrow()

		CmdOk.Focus()

		StopFlg = False

		TimReDisp.Enabled = False

		Me.Activate()

		' 初期設定終り---------------------------------------------------------------------------------------------------------

	End Sub

    ''' <summary>DataGridView初期処理</summary>
    ''' <remarks></remarks>
    ''' <history>
    ''' </history>

    Private Sub DataGridViewDrow()
        Dim Str As String
        Dim IdxCl As Integer
        Dim IdxBit As Integer
        Dim NoBit As Integer
        Dim CmbRow As System.Windows.Forms.DataGridViewComboBoxCell
        Dim spinrow As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell

        ' Csel selects which GLB_CustomParaList definition drives the rows; ExchgToCPara reads the
        ' same entry, so rows and packed fields stay in the same order.
        Dim Cstm As Integer = FrmBlockEditor.P_CstmINList(p_index).Csel
        '１カラムに対する特別設定はしない。
        With DgvCustom
            .DefaultCellStyle.WrapMode = DataGridViewTriState.True
            '行数:number、列数2
            .ColumnCount = 2
            ' One grid row per input field of the selected definition.
            .RowCount = GLB_CustomParaList(Cstm).Count

            '左上隅のヘッダーセル(TopLeftHeaderCell)を取得し、スタイルの変更
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""

            '行ヘッダー表示位置を上詰めに
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            '行ヘッダーの幅を指定
            .RowHeadersWidth = .Width * 5 \ 100
            .RowHeadersVisible = False

            .Columns(ColCstm.Name).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(ColCstm.Name).Name = rm.GetString("FrmBlockCParaIN_FrmBlockCParaIN_ArgumentHeader")
            .Columns(ColCstm.Name).FillWeight = 40
            .Columns(ColCstm.Name).ReadOnly = True

            .Columns(ColCstm.Value).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .Columns(ColCstm.Value).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns(ColCstm.Value).FillWeight = 32
            .Columns(ColCstm.Value).ReadOnly = False


            '各列をソート不能にする
            .Columns(ColCstm.Name).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColCstm.Value).SortMode = DataGridViewColumnSortMode.NotSortable
            '行ヘッダーのサイズ変更を不可能にする
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            '列幅を変更を不可能にする
            .Columns(ColCstm.Name).Resizable = DataGridViewTriState.False
            .Columns(ColCstm.Value).Resizable = DataGridViewTriState.False

            '行選択に変更（セル選択は無し）
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            'マルチセレクトを無効に
            .MultiSelect = False

        End With

		For IdxCl = 0 To GLB_CustomParaList(Cstm).Count - 1

            DgvCustom.Rows(IdxCl).Cells(ColCstm.Name).Value = GLB_CustomParaList(Cstm).input(IdxCl).Name
			With GLB_CustomParaList(Cstm).input(IdxCl)

				' The field's kind in GLB_OperationCombo decides which cell type replaces the
				' default text cell in the Value column.
				Select Case GLB_OperationCombo(.Index).kind

					Case "COMBO"
                        Dim dgTbl As New DataTable()
                        dgTbl.Columns.Add("Display", GetType(String))
                        dgTbl.Columns.Add("Value", GetType(Long))

                        For IdxBit = 0 To GLB_OperationCombo(.Index).input.Length - 1

                            ' Each choice is shown as "No:Name", e.g. No "3" and Name "High" give
                            ' "3:High", while the cell's stored value is the number 3.
                            NoBit = Long.Parse(GLB_OperationCombo(.Index).input(IdxBit).No)
                            Str = NoBit.ToString + ":" + GLB_OperationCombo(.Index).input(IdxBit).Name
                            dgTbl.Rows.Add(Str, NoBit)
                        Next
                        ' コンボボックスセル用
                        CmbRow = New System.Windows.Forms.DataGridViewComboBoxCell
                        CmbRow.FlatStyle = FlatStyle.Flat
                        CmbRow.DataSource = dgTbl
                        CmbRow.ValueMember = "Value"      ' コンボボックスで選択した時に返される値
                        CmbRow.DisplayMember = "Display"  ' プルダウンに表示される値

                        ' Assigning a new cell object swaps out the column's default cell for this
                        ' row only.
                        DgvCustom.Rows(IdxCl).Cells(ColCstm.Value) = CmbRow
                        If DgvCustom.Rows(IdxCl).Cells.Count > DgvCustom.Rows(IdxCl).DataGridView.ColumnCount Then DgvCustom.Rows(IdxCl).Cells.RemoveAt(ColCstm.Value + 1) ' Mono inserts the cell rather than replacing it
                        DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Style = m_CombStyle
                        If f_EnSet = False Then
                            DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Value = Long.Parse(GLB_OperationCombo(.Index).init)
                        Else
                            ' Saved items are indexed by row number, so the saved list must have
                            ' an entry for every row of the definition.
                            DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Value = Long.Parse(FrmBlockEditor.P_CstmINList(p_index).Item(IdxCl))
                        End If

                        DgvCustom.Rows(IdxCl).Visible = True

                    Case "SPIN"
                        Dim NoMin As Long
                        Dim NoMax As Long
                        Dim NumFmt As String

                        'スピンセル(NumericUpDown)
                        spinrow = New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                        spinrow.DecimalPlaces = 0
                        NumFmt = "#0"
                        ' "#0" padded to three characters becomes "#00", so values show at least
                        ' two digits, e.g. 5 is displayed as "05".
                        NumFmt = NumFmt.PadRight(3, "0"c)
                        spinrow.Style.Format = NumFmt
                        spinrow.Increment = 1

                        NoMax = Long.Parse(GLB_OperationCombo(.Index).max)
                        NoMin = Long.Parse(GLB_OperationCombo(.Index).min)
                        ' Clamping keeps the spin range between the signed 32-bit minimum and the
                        ' unsigned 32-bit maximum, e.g. a max of "5000000000" becomes 4294967295.
                        If NoMin < Int32.MinValue Then
                            NoMin = Int32.MinValue
                        End If
                        If NoMax > UInt32.MaxValue Then
                            NoMax = UInt32.MaxValue
                        End If
                        spinrow.Minimum = NoMin
                        spinrow.Maximum = NoMax

                        DgvCustom.Rows(IdxCl).Cells(ColCstm.Value) = spinrow
                        If DgvCustom.Rows(IdxCl).Cells.Count > DgvCustom.Rows(IdxCl).DataGridView.ColumnCount Then DgvCustom.Rows(IdxCl).Cells.RemoveAt(ColCstm.Value + 1) ' Mono inserts the cell rather than replacing it
                        DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Style = m_SpinStyle
                        If f_EnSet = False Then
                            DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Value = Long.Parse(GLB_OperationCombo(.Index).init)
                        Else
                            DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Value = Long.Parse(FrmBlockEditor.P_CstmINList(p_index).Item(IdxCl))
                        End If

                        DgvCustom.Rows(IdxCl).Visible = True

                    Case Else
                        ' Rows of any other kind are hidden and hold 0, so they add nothing to the
                        ' packed value but their bitsize still advances the bit position in
                        ' ExchgToCPara.
                        DgvCustom.Rows(IdxCl).Cells(ColCstm.Value).Value = 0
                        DgvCustom.Rows(IdxCl).Visible = False
                End Select

            End With

		Next

		' 初期起動時のみ表示
		DgvCustom.EditMode = DataGridViewEditMode.EditOnEnter

		Dim Assort As Integer
		Dim Num As Integer
		Dim for60 As Integer

		' Every message entry with the same Assort and No is written in turn, so the last match
		' wins; with no match txbMsg keeps whatever text it already had.
		Assort = GLB_CustomParaList(Cstm).Assort
		Num = GLB_CustomParaList(Cstm).No
		For for60 = 0 To GLB_CustomParaMsg.Count - 1
			With GLB_CustomParaMsg(for60)
				If (Assort = .Assort) And (Num = .No) Then
					txbMsg.Text = .Msg
				End If
			End With
		Next
	End Sub

	' 当フォームに戻ってきた場合
	Private Sub FrmAssignIN_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated

		' 動作中でない場合
		If ((StopFlg = False) And (LoadFlg = True)) Then
			' 操作を有効にする
			' グリッドフォーカス
			CmdOk.Focus()
		End If

	End Sub


    ''' <summary>  キャンセルボタン押下時処理  </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>   </remarks>
    Private Sub CmdCancel_Click(sender As Object, e As EventArgs) Handles CmdCancel.Click
        ' Closing returns control from ShowDialog in Exec; the grid values are not packed on this
        ' path.
        Me.Close()
	End Sub


    ''' <summary>   OKボタン押下時処理   </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CmdOk_Click(sender As Object, e As EventArgs) Handles CmdOk.Click

        '動作中でない場合
        If ((StopFlg = False) And (LoadFlg = True)) Then
            ' ExchgToCPara catches its own exceptions. Close runs only when it reports success;
            ' otherwise the dialog stays open.
            Try
                ' 値を内部保持コマンドに反映
                ' exceptionが発生した場合は表示を継続する
                If ExchgToCPara() = False Then
                    ' ExchgToCPara returns False on success, so the dialog closes only once
                    ' p_value holds the packed result.
                    MyBase.Close()
                Else
                    ' Setting DialogResult back to None keeps a modal form open even when the
                    ' clicked button carries a result of its own.
                    Me.DialogResult = System.Windows.Forms.DialogResult.None
                End If
            Catch ex As Exception

            End Try
        End If
	End Sub

	'*****************************************************************************************
	' 機能:画面用CmdPara→Cmd内部編集コマンドに反映
	' 返り値:無し
	' 機能説明: 画面上のパラメータを編集コマンドに反映
	'*****************************************************************************************
	Private Function ExchgToCPara() As Boolean

		' ret uses an inverted convention: False means the values were packed, True means an
		' exception was caught.
		Dim ret As Boolean = False
		Dim RowNo As Integer
		Dim UbitData As Long
		Dim BitPos As Integer = 0
        Dim CSel As Integer = FrmBlockEditor.P_CstmINList(p_index).Csel
		' Value64 accumulates in 64 bits so that fields reaching bit 31 do not overflow before the
		' range check below.
		Dim Value64 As Long = 0

		Try

            For RowNo = 0 To GLB_CustomParaList(CSel).Count - 1
                ' 情報データからデータを取得
                With GLB_CustomParaList(CSel).input(RowNo)
                    ' Example with bit sizes 4 and 8 and cell values 3 and 10: 3 << 0 = 3, then 10
                    ' << 4 = 160, giving 163. Addition rather than Or means a value wider than its
                    ' bitsize carries into the next field.
                    UbitData = CType(DgvCustom.Rows(RowNo).Cells(ColCstm.Value).Value, Long)
                    Value64 = Value64 + (UbitData << BitPos)
                    BitPos = BitPos + .bitsize
                End With
            Next

            ' Sums from 2^31 up to 2^32 - 1 are read as unsigned and mapped to their signed form,
            ' e.g. 4294967295 - 4294967296 = -1.
            If Value64 > Integer.MaxValue Then
                Value64 = Value64 - &H100000000L
            End If
            ' A sum still outside the Integer range makes this conversion throw, which is caught
            ' below and reported as failure.
            p_value = CType(Value64, Integer)

        Catch ex As Exception
            ' True means failure. CmdOk_Click then keeps the dialog open.
            ret = True
        End Try
		Return ret

	End Function

End Class
End Namespace
