' Shows a modal picker that lists command codes from the global code table, filtered by the kind
' chosen in a combo box, and hands the chosen numeric code back to the caller. Exec seeds the
' shared return value and opens the form. Load builds the combo and the grid, then fills the rows
' and highlights the row that matches that value. Changing the combo or resizing the form refills
' the rows and keeps the highlighted code, and OK copies the selected row's hidden numeric cell
' back into the return value before closing. StopFlg and LoadFlg together keep the event handlers
' from acting during load or while a refill is already running.
Option Strict Off
Option Explicit On

Namespace Project1
Public Class FrmRtexMonCode

    '----- データグリッド定義 --------------------------------------------------
    Private Enum ColItem
        ''' <summary>
        ''' Members are listed in column order. InitDataGridView sets the grid's column count from
        ''' the number of members and uses each member's integer value as the column index, so
        ''' adding or reordering members moves the columns.
        ''' </summary>
        Value
        Code
        Name
        Unit
        CValue
    End Enum

    '-----------------------------------------------------------------------
    '    設定ファイルデータリスト
    '-----------------------------------------------------------------------
    Private Structure GridCodeList
        ''' <summary>
        ''' CmdValue is the numeric code that OK returns and that GetGridCode compares against the
        ''' value to highlight.
        ''' </summary>
        Public CmdValue As Integer       ' コマンド＆表示値
        Public CmdCode As String         ' コマンドコード
        Public CmdName As String         ' 表示名称
        Public CmdUnit As String         ' 単位
        ''' <summary>
        ''' This holds the text of the table entry's CCode. GetGridCode also accepts a numeric match
        ''' on it when it looks for the row to highlight.
        ''' </summary>
        Public CmdCValue As String       ' 可変値（内部使用）
    End Structure

    '-------- フォーム表示用変数定義 ---------------------------------------
    Dim LoadFlg As Boolean = False          ' フォームロード済みフラグ
    ''' <summary>
    ''' StopFlg is True while loading or while a refill runs. The combo, resize, activate and OK
    ''' handlers act only when it is False, so a refill cannot re-enter itself through the events it
    ''' triggers.
    ''' </summary>
    Dim StopFlg As Boolean                  ' インターバルタイマー停止フラグ
    ''' <summary>
    ''' Exec sets this from the caller's value before the dialog opens, and GetGridCode reads it on
    ''' the first fill. Only OK overwrites it, and Exec compares it with the original to decide
    ''' whether anything changed.
    ''' </summary>
    Dim PVT_RetValue As Integer             ' 戻り値（OKで書き換え）
    ''' <summary>
    ''' The array is rebuilt from scratch on each GetGridCode call, and its order equals the grid
    ''' row order.
    ''' </summary>
    Dim GridCodeSet() As GridCodeList       ' 指令コードリスト
    Dim m_ItemFont As Font                  ' パラメータ名称表示用フォント設定用変数

    '-------------------------------------------------------------------------------
    ' フォーム初期化
    '-------------------------------------------------------------------------------
    '機能：アプリケーションの起動時に一度だけ行われる初期化処理
    Private Sub FrmRtexMonCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        '----- 言語、スクロール設定 --------------------------------------
        If AutoScrolEnable(Me.Name, Me.GetType()) Then
            Me.AutoScroll = True
        End If
        ' Centers the dialog over Panaterm. For example, a main window at Left 100 that is 800
        ' wide and a dialog 400 wide give Left 100 + 200 = 300. Centering is skipped while
        ' Panaterm is minimized.
        If Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            Left = Panaterm.Left + ((Panaterm.Width - Width) / 2)
            Top = Panaterm.Top + ((Panaterm.Height - Height) / 2)
        End If
        Icon = rm.GetObject("IcoPANATERM")                      ' アイコンの設定 
        Me.Font = AppFonts.MiddleFont(False)

        ' The flag is raised before the combo is bound, so the change events fired by the binding
        ' and by SelectedIndex = 0 do not trigger a refill. LoadFlg, still False here, blocks them
        ' as well.
        StopFlg = True                                          ' インターバルタイマー停止
        m_ItemFont = New Font(AppFonts.SmallFont(False).Name, AppFonts.SmallFont(False).Size, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))


        '-------- データリスト選択 -----------------------------------------
        InitDataGridView()          ' データグリッドの再設定
        ' This must run after InitDataGridView, because it reads CmbSelect.SelectedIndex and
        ' writes into the columns set up there. LoadFlg is still False at this point, so it
        ' highlights the caller's value.
        GetGridCode()               ' 指令選択リストの再設定

        '-------- 表示状況を設定 --------------------------------------------
        LoadFlg = True
        CmdOk.Focus()               ' フォーカスの設定

        ' Only from here on do the combo, resize, activate and OK handlers react.
        StopFlg = False                                         '  インターバルタイマー開始
        Activate()                                              '  フォームのアクティブ化

    End Sub

    '-------------------------------------------------------------
    '　執行処理（呼び出し処理）
    '-------------------------------------------------------------
    '機能：フォーム表示処理
    Public Function [Exec](ByRef Value As Integer) As Boolean


        '----- 事前情報の設定（サブフォームの開始） --------------------
        Exec = False
        ' PstValue keeps the caller's original value, so the test after ShowDialog can tell
        ' whether OK picked a different code.
        Dim PstValue As Integer
        PstValue = Value
        PVT_RetValue = Value

        '------------- モーダルフォームの起動 --------------------------
        ShowDialog()

        '----- 設定後の戻り情報の設定 ----------------------------------
        If PVT_RetValue = PstValue Then
            '----- 未変更 ----------------------------------------------------

        Else
            '----- 変更あり --------------------------------------------------
            Value = PVT_RetValue
            ' The function returns True only when OK chose a code different from the one passed
            ' in. Cancel, closing the window, or OK on the same code leave Value untouched and
            ' return False.
            Exec = True
        End If

    End Function

    '-------------------------------------------------------------
    '　データグリッドの再設定処理
    '-------------------------------------------------------------
    '機能：選択に応じて内容を変更する
    Private Sub InitDataGridView()
        Dim ct As Integer
        Dim rc As Integer
        Dim ptrData As DataTable
        Dim IntervalValue As Integer
        Dim dgStyle As DataGridViewCellStyle

        '-------- 選択コンボボックス初期設定 -----------------------------------------------------

        CmbSelect.Items.Clear()
        '
        ptrData = New DataTable()                             '  一時エリア確保
        ptrData.Columns.Add("Display", GetType(String))

        ' The bound is inclusive, so GLB_TypeCodeSelectCount is treated as the last index. Combo
        ' position i therefore corresponds to GLB_TypeCodeSelect(i), which GetGridCode relies on.
        For ct = 0 To GLB_TypeCodeSelectCount
            With GLB_TypeCodeSelect(ct)
                ptrData.Rows.Add(.Name)
            End With
        Next

        CmbSelect.DisplayMember = "Display"
        CmbSelect.DropDownStyle = ComboBoxStyle.DropDownList
        CmbSelect.DataSource = ptrData
        CmbSelect.SelectedIndex = 0

        '-------- データグリッド初期設定 ----------------------------------------------------------
        ' --列ヘッダーの表示位置指定
        rc = System.Enum.GetNames(GetType(ColItem)).Length
        ' Splits the grid width, minus 24 pixels, into ten units shared 2:5:3 by the code, name
        ' and unit columns. For example, a 524-pixel grid gives 50, so the widths are 100, 250 and
        ' 150. Integer division drops any remainder.
        IntervalValue = (dvgInpData.Width - 24) \ 10               ' 全体幅／10（明細数+1）
        dgStyle = New DataGridViewCellStyle
        dgStyle.BackColor = SystemColors.Control
        dgStyle.ForeColor = SystemColors.ControlText
        dgStyle.SelectionBackColor = SystemColors.Control
        dgStyle.SelectionForeColor = SystemColors.ControlText

        With dvgInpData
            .ColumnHeadersDefaultCellStyle = dgStyle                '　ヘッダースタイル設定

            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""

            '---- 行ヘッダーの表示位置指定
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            .RowHeadersWidth = (.Width * 5) \ 100
            .RowHeadersVisible = False
            ' --明細の表示位置指定
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            '----- パラメータ名称表示用フォント設定 -----------------------------------------
            .DefaultCellStyle.Font = m_ItemFont
            .DefaultCellStyle.WrapMode = DataGridViewTriState.False
            ' --表示列数
            .RowCount = 0                                           '　行クリア
            ' Column index equals the ColItem value.
            .ColumnCount = rc                                       '　列設定
            '- - 1列目 コマンド情報 (数字でなくRtex指令の場合は空白)--
            .Columns(CInt(ColItem.Value)).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns(CInt(ColItem.Value)).Width = 5
            .Columns(CInt(ColItem.Value)).MinimumWidth = 5
            .Columns(CInt(ColItem.Value)).ReadOnly = True
            .Columns(CInt(ColItem.Value)).Visible = False
            '- - 2列目 指令 並び--
            .Columns(CInt(ColItem.Code)).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns(CInt(ColItem.Code)).Width = IntervalValue * 2
            .Columns(CInt(ColItem.Code)).MinimumWidth = 5
            .Columns(CInt(ColItem.Code)).ReadOnly = True
            .Columns(CInt(ColItem.Code)).Visible = True
            '- - 3列目 名称 --
            .Columns(CInt(ColItem.Name)).Name = rm.GetString("pmt_pmt_PMT_Print_Name")
            .Columns(CInt(ColItem.Name)).Width = IntervalValue * 5
            .Columns(CInt(ColItem.Name)).MinimumWidth = 5
            .Columns(CInt(ColItem.Name)).ReadOnly = True
            .Columns(CInt(ColItem.Name)).Visible = True
            ' - - 4列目 単位 --
            .Columns(CInt(ColItem.Unit)).Name = rm.GetString("pmt_pmt_PMT_Print_Unit")
            .Columns(CInt(ColItem.Unit)).Width = IntervalValue * 3
            .Columns(CInt(ColItem.Unit)).MinimumWidth = 5
            .Columns(CInt(ColItem.Unit)).ReadOnly = True
            .Columns(CInt(ColItem.Unit)).Visible = True
            '- - 5列目 コマンド情報 --
            .Columns(CInt(ColItem.CValue)).Name = rm.GetString("FrmPara_FrmPara_ValueHeader")
            .Columns(CInt(ColItem.CValue)).Width = 5
            .Columns(CInt(ColItem.CValue)).MinimumWidth = 5
            .Columns(CInt(ColItem.CValue)).ReadOnly = True
            ' This column is hidden like the Value column, and its cell holds the CCode text.
            .Columns(CInt(ColItem.CValue)).Visible = False
            ' --明細の並び順指示
            .Columns(CInt(ColItem.Value)).SortMode = DataGridViewColumnSortMode.NotSortable        ' 列クリック時の並び替え無効 
            .Columns(CInt(ColItem.Code)).SortMode = DataGridViewColumnSortMode.NotSortable         ' 列クリック時の並び替え無効 
            .Columns(CInt(ColItem.Name)).SortMode = DataGridViewColumnSortMode.NotSortable         ' 列クリック時の並び替え無効 
            .Columns(CInt(ColItem.Unit)).SortMode = DataGridViewColumnSortMode.NotSortable         ' 列クリック時の並び替え無効 
            .Columns(CInt(ColItem.CValue)).SortMode = DataGridViewColumnSortMode.NotSortable        ' 列クリック時の並び替え無効 
            ' --伸縮処理無効
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            ' --一行選択モード
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            '--- ツールチップ無効
            .ShowCellToolTips = False
            ' --複数行選択不許可
            .MultiSelect = False
        End With

    End Sub

    '-------------------------------------------------------------
    '　データグリッドの再設定処理
    '-------------------------------------------------------------
   '機能：選択に応じて内容を変更する
    Private Function GetGridCode() As Boolean
        Dim ctProfile As Integer
        Dim ctData As Integer
        Dim SelIndex As Integer
        Dim SelectValue As Integer
        Dim Code As Integer
        Dim CodeSize As Integer

        '-------- パラメータ数再設定 -------------------------------------------------------------------
        CodeSize = 0                                '  0オリジン
        SelectValue = 0
        SelIndex = 0
        Code = -1
        ' The array starts with one element. If no table entry passes the filter, this default
        ' element survives, so the grid still gets one row holding 0 and empty cells, and that row
        ' becomes the highlighted one.
        ReDim GridCodeSet(CodeSize)

        '-------- 一覧表変更 -------------------------------------------------------------------------
        If LoadFlg = False Then                     '  初期処理

            ' On the first fill, the caller's value is the one to highlight. On later fills, the
            ' hidden numeric cell of the selected row is used instead, or 0 if no row is selected.
            SelectValue = PVT_RetValue              '  引継いだ値が選択値
        Else
            '----- 選択中の情報の取得 -------------------------------------------------
            If dvgInpData.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                '----- 選択済みの場合 -------------------------------------------------
                SelectValue = CInt(dvgInpData.SelectedRows.Item(0).Cells(CInt(ColItem.Value)).Value) '  反転行の選択値を求める     
            End If
        End If
        With Glb0.GLB_TypeCodeItemCount
            '-------- コード選択テーブル作成 ---------------------------------------------------------------
            Code = Glb0.GLB_TypeCodeSelect(CmbSelect.SelectedIndex).Kind
            For ctProfile = 0 To Glb0.GLB_TypeCodeItemCount
                With Glb0.GLB_TypeCodeItem(ctProfile)
                    ' An entry is listed when the chosen kind is negative (all entries), when the
                    ' entry's own kind is negative (shown for every kind), or when the two kinds
                    ' are equal. For example, with kind 2, entries of kind -1 and 2 appear and
                    ' kind 3 does not. GLB_TypeCodeItemCount is used as the last index here too.
                    If Code < 0 Or .Kind < 0 Or .Kind = Code Then  'マスク条件に適合
                        ReDim Preserve GridCodeSet(CodeSize)                            ' データリストの再構成
                        GridCodeSet(CodeSize).CmdValue = .Code                          ' 指令コード
                        ' Pads a single hex digit to two. For example, 10 becomes 0x0A and 26
                        ' becomes 0x1A, while 300 becomes 0x12C.
                        If (.Code < 16) Then
                            GridCodeSet(CodeSize).CmdCode = "0x0" & Convert.ToString(.Code, 16).ToUpper()   ' 指令コード（文字）
                        Else
                            GridCodeSet(CodeSize).CmdCode = "0x" & Convert.ToString(.Code, 16).ToUpper()        ' 指令コード（文字）
                        End If
                        GridCodeSet(CodeSize).CmdName = .Name                           ' 名称
                        GridCodeSet(CodeSize).CmdUnit = .Unit                           ' 単位
                        GridCodeSet(CodeSize).CmdCValue = CStr(.CCode)                  ' コマンド内容（内部値）

                        CodeSize = CodeSize + 1
                    End If
                End With
            Next
        End With
        With dvgInpData
            .SuspendLayout()
            .Enabled = False                                        '  動作停止（データグリッドビュー）
            ' Setting the count to zero before the new count discards the previous kind's rows, so
            ' every row is rewritten below. The grid is disabled meanwhile, so nothing can be
            ' selected while rows are half filled.
            .RowCount = 0
            .RowCount = GridCodeSet.Length

            '----- 一覧表の設定 -------------------------------------------------------------------------
            For ctData = 0 To GridCodeSet.Length - 1
                '----- 一覧表の更新 -----------------------------------
                With .Rows.Item(ctData)
                    .Cells(ColItem.Value).Value = GridCodeSet(ctData).CmdValue      ' 指令コード
                    .Cells(ColItem.Code).Value = GridCodeSet(ctData).CmdCode       ' 指令コード（文字）
                    .Cells(ColItem.Name).Value = GridCodeSet(ctData).CmdName       ' 名称
                    .Cells(ColItem.Unit).Value = GridCodeSet(ctData).CmdUnit       ' 単位
                    .Cells(ColItem.CValue).Value = GridCodeSet(ctData).CmdCValue     ' コマンド内容（内部値）
                    ' A row matches when its numeric code equals SelectValue, or, when SelectValue
                    ' is not 0, when its CCode text equals SelectValue numerically under Option
                    ' Strict Off. A later match overwrites an earlier one, and with no match
                    ' SelIndex stays 0, the first row. For example, SelectValue 5 over codes 3, 5
                    ' and 7 gives row 1.
                    If GridCodeSet(ctData).CmdValue = SelectValue Then  '  表示内容値が選択値のNO（数値比較）
                        SelIndex = ctData
                    ElseIf SelectValue <> 0 And GridCodeSet(ctData).CmdCValue = SelectValue Then
                        SelIndex = ctData
                    End If
                End With

            Next
            '-------- 属性に応じて編集抑止等の設定 -------------------------------
            .Enabled = True                                         '  許可（データグリッドビュー）
            '-------- 一覧表画像を記録アドレスに戻す -----------------------------
            If .RowCount > 0 Then
                ' Selects and scrolls to the chosen row so that it is visible after the refill.
                dvgInpData.Rows(SelIndex).Selected = True       ' インデックスから該当行に変更
                dvgInpData.FirstDisplayedScrollingRowIndex = SelIndex
            End If

            '-------- 一覧表画像の再表示処理 -------------------------------------
            .ResumeLayout()
        End With
    End Function


    '-----------------------------------------------------------------------------
    '　操作選択時処理
    '-----------------------------------------------------------------------------
    '機能：操作選択時処理
    Private Sub CmbSelect_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbSelect.SelectedValueChanged
        ' The refill runs only after load and when no other refill is in progress. StopFlg is
        ' raised so that events caused by the refill itself do nothing.
        If StopFlg = False And LoadFlg = True Then              '  操作可能の場合
            StopFlg = True
            Try
                Me.ActiveControl = dvgInpData
                GetGridCode()                                   ' 指令選択リスト再設定
            Catch ex As Exception

            Finally
                ' StopFlg is lowered in Finally, so a failed refill, whose exception is silently
                ' dropped, does not leave the handlers blocked.
                StopFlg = False
            End Try
        End If
    End Sub
    '-----------------------------------------------------------------------------------------
    ' フォームのアクティブ化
    '-----------------------------------------------------------------------------------------
    Private Sub FrmRtexMonCode_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated

        If StopFlg = False And LoadFlg = True Then
            ' Gives OK the focus each time the dialog is reactivated, so keyboard input goes to
            ' that button.
            CmdOk.Focus()
        End If
    End Sub
    '-------------------------------------------------------------
    '　キャンセルボタン選択時処理
    '-------------------------------------------------------------
    '機能：キャンセルボタン選択時処理
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        ' Closes without touching PVT_RetValue, so Exec sees no change and returns False.
        Close()
    End Sub

    '-------------------------------------------------------------
    '　OKボタン選択時処理
    '-------------------------------------------------------------
    '機能：OKボタン選択時処理
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOk.Click

        ' OK is ignored during load or a refill. When no row is selected, PVT_RetValue keeps its
        ' previous value and the dialog still closes.
        If StopFlg = False And LoadFlg = True Then
            Try

                '----- 選択中の情報の取得 -------------------------------------------------
                If dvgInpData.Rows.GetRowCount(DataGridViewElementStates.Selected) > 0 Then
                    '----- 選択済みの場合 -------------------------------------------------
                    PVT_RetValue = CInt(dvgInpData.SelectedRows.Item(0).Cells(CInt(ColItem.Value)).Value) '  反転行の選択値（数値指令値）を求める     
                End If
                Close()
            Catch ex As Exception
                ' If reading the selection fails, the message is shown and the dialog stays open,
                ' because Close is skipped.
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString())     '「表示ファイルの選択が間違っています．」を表示
            End Try
        End If
    End Sub

    '-----------------------------------------------------------------------------------------
    '  Screen Change
    '-----------------------------------------------------------------------------------------
    '機能：サイズ変更時に一覧表を再設定する
    Private Sub FrmRtexMonCode_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If StopFlg = False And LoadFlg = True Then
            StopFlg = True
            ' Rebuilds the rows for the current kind. LoadFlg is True here, so the highlighted
            ' code comes from the selected row and is kept across the resize.
            GetGridCode()                                   ' データ表再設定
            StopFlg = False
        End If
    End Sub

End Class
End Namespace
