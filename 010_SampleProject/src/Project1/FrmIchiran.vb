' Lists the parameters marked in use, one grid row each with group number, number within the
' group, name and value, and lets the value column be edited by typing. Every parameter number i
' is split into (i \ 256, i Mod 256) to index the global arrays, and Load scans 0 to 4095, plus
' 4096 to 8191 at user level 2 or above. CellEnter records the row's parameter number and starting
' value, KeyPress builds the typed text in EditBuf, and CellLeave passes the result to CngVal,
' which stores it and may send it and read it back. The Loading flag keeps the cell events idle
' while Load sets the first current cell. CurrentCellChanged moves a highlight style from the
' previous current cell to the new one.
Namespace Project1
Friend Class FrmIchiran
    Inherits System.Windows.Forms.Form
    '********************************************************************************
    '	モジュール名	: FrmIchiran.frm
    '
    '	機能			: パラメータ一覧フォーム
    '********************************************************************************

    '==========================================================
    '開始インデックス
    '==========================================================
    Const STARTROWINDEX As Integer = 0
    Const STARTCOLINDEX As Integer = 1
    '==========================================================
    '変数/定数
    '==========================================================

    '追加分変数

    Dim PVT_DataCnt As Short   'レコード数

    '表示パラメータ番号

    Dim PrmNo As Short

    '設定前値
    Dim OrgVal As Integer

    '表示前値
    Dim EditBuf As String

    '前回選択行インデックスを保存
    Private oldRowIndex As Integer = 0
    '前回選択列インデックスを保存
    Private oldColIndex As Integer = 1
    'コントールキー未押下時のセル選択色
    Private notSelectstyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
    'セルの元々の色
    Private normalStyle As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle

    '初期処理中フラグ
    Dim Loading As Boolean

    '********************************************************************************
    '	機能		: リスト表示初期処理
    '
    '	返り値		: なし
    '
    '	機能説明	: フォームロードイベント
    '********************************************************************************
    Private Sub FrmIchiran_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '**** Local Variables Define ******************************************************


        Dim i As Short          'カウンタ

        ' RD_PrmCnt is the next grid row to fill; Pass selects the number range, 0 for 0 to 4095
        ' and 1 for 4096 to 8191.
        Dim RD_PrmCnt As Integer
        Dim Pass As Integer
        Dim StartNo As Integer
        Dim EndNo As Integer

        '処理開始

        Loading = True

        PrmNo = 0
        Label1.Text = rm.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Param16List").ToString

        '格子初期化
        Dim ld As DataGridViewEx = layout_Renamed
        ' These 34 rows are only for layout; the row count is set again below, and finally to the
        ' number of in-use parameters.
        ld.ColumnCount = 4
        ld.RowCount = 34

        ld.TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
        ld.TopLeftHeaderCell.Value = ""

        ld.RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
        ' Widths are fractions of the grid width, so the row header and four columns take 0.05 +
        ' 0.13 + 0.13 + 0.41 + 0.22 = 0.94 of it.
        ld.RowHeadersWidth = layout_Renamed.Width * 0.05

        ld.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
        ld.Columns(0).Name = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
        ld.Columns(0).Width = layout_Renamed.Width * 0.13

        ld.Columns(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
        ld.Columns(1).Name = rm.GetString("FrmPara_FrmPara_NoHeader").ToString
        ld.Columns(1).Width = layout_Renamed.Width * 0.13

        ld.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        ld.Columns(2).Name = rm.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Param").ToString
        ld.Columns(2).Width = layout_Renamed.Width * 0.41

        ld.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
        ld.Columns(3).Name = rm.GetString("FrmIchiran_FrmIchiran_FrmIchiran_Load_Value").ToString
        ld.Columns(3).Width = layout_Renamed.Width * 0.22

        ' Sorting is off, so rows stay in ascending parameter-number order as filled.
        ld.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        ld.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        ld.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        ld.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

        ' Column header selection lets a header click select a whole column; the two header click
        ' handlers switch between this mode and row header selection.
        ld.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect

        ld = Nothing

        'コントロールキー未押下時のセル選色
        With notSelectstyle
            ' The selected and unselected colours are the same, so the current cell looks the same
            ' whether or not the grid marks it selected.
            .SelectionBackColor = Color.WhiteSmoke
            .SelectionForeColor = Color.Black
            .BackColor = Color.WhiteSmoke
            .ForeColor = Color.Black
        End With

        'セルの元々の色
        With normalStyle
            ' Color.Empty leaves each colour unset, so a cell given this style falls back to the
            ' grid's defaults; it is used to undo the highlight.
            .SelectionBackColor = Color.Empty
            .SelectionForeColor = Color.Empty
            .BackColor = Color.Empty
            .ForeColor = Color.Empty
        End With

        'パラメータ数設定
        If (GLB_UserLevel >= 2) Then
            ' This row count is replaced once the in-use entries are counted below.
            PVT_DataCnt = GLB_MaxItem + 1
        Else
            PVT_DataCnt = GLB_UserItem
        End If
        layout_Renamed.RowCount = PVT_DataCnt

        '読み込み済みパラメータ数計算
        PVT_DataCnt = 0
        ' Number i maps to GLB_user_use(i \ 256, i Mod 256); for example 300 gives (1, 44).
        ' Numbers 4096 to 8191 (first index 16 to 31) are counted only at level 2 or above, the
        ' same condition that lets the fill loop run its second pass.
        For i = 0 To 4095
            If (GLB_user_use(i \ 256, i Mod 256)) Then
                PVT_DataCnt = PVT_DataCnt + 1
            End If
        Next i
        If (GLB_UserLevel >= 2) Then
            For i = 4096 To 8191
                If (GLB_user_use(i \ 256, i Mod 256)) Then
                    PVT_DataCnt = PVT_DataCnt + 1
                End If
            Next i
        End If

        RD_PrmCnt = 0
        ' The row count equals the in-use count and the fill loop uses the same test, so RD_PrmCnt
        ' ends exactly at the last row.
        layout_Renamed.RowCount = PVT_DataCnt

        ' Below level 2 the loop exits after pass 0, so the upper range is never shown.
        For Pass = 0 To 1
            If (Pass = 0) Then
                StartNo = 0
                EndNo = 4095
            Else
                StartNo = 4096
                EndNo = 8191
            End If
            For i = StartNo To EndNo
                Dim j As Integer = i Mod 256
                If (GLB_user_use(i \ 256, i Mod 256)) Then
                    ' The formats pad the parts, e.g. 300 gives "01" and "044"; CellEnter reads
                    ' these back as 1 * 256 + 44 = 300.
                    layout_Renamed.Rows(RD_PrmCnt).Cells(0).Value = Format(i \ 256, "00")
                    layout_Renamed.Rows(RD_PrmCnt).Cells(1).Value = Format(j, "000")
                    layout_Renamed.Rows(RD_PrmCnt).Cells(2).Value = GLB_ParaMenu(i \ 256, i Mod 256).Name
                    ' The value is shown as a whole number with no padding.
                    layout_Renamed.Rows(RD_PrmCnt).Cells(3).Value = Format(GLB_user_data(i \ 256, i Mod 256), "0")
                    RD_PrmCnt = RD_PrmCnt + 1
                End If

            Next i
            If (GLB_UserLevel < 2) Then
                Exit For
            End If
        Next Pass
        ' Loading is still True here, so the cell event handlers return early and the highlight is
        ' applied directly.
        layout_Renamed.CurrentCell = layout_Renamed.Item(1, 0)

        layout_Renamed.CurrentCell.Style = notSelectstyle
        ' oldRowIndex and oldColIndex start at row 0, column 1, the same cell, so the first
        ' CurrentCellChanged removes this highlight.
        PrmNo = 0

        Loading = False

    End Sub

    '********************************************************************************
    '	機能		: 設定キー入力イベント
    '
    '	返り値		: ハンドルフラグ
    '
    '	機能説明	: 設定キー入力イベント
    '********************************************************************************
    Private Sub layout_Renamed_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles layout_Renamed.KeyPress

        ' Only column 3 accepts typing; marking the key handled elsewhere suppresses its normal
        ' processing.
        Select Case layout_Renamed.CurrentCell.ColumnIndex
            Case 3
            Case Else
                e.Handled = True
                Return
        End Select

        Select Case e.KeyChar.ToString
            Case "0" To "9", "-"
                ' EditBuf is capped at 11 characters; digits and "-" are accepted in any position,
                ' and the text is written straight into the cell, e.g. "12" then Back shows "1".
                If (Len(EditBuf) < 11) Then
                    EditBuf = EditBuf & e.KeyChar.ToString
                End If
                layout_Renamed.CurrentCell.Value = EditBuf
            Case Chr(Keys.Back)
                If (Len(EditBuf) > 0) Then
                    EditBuf = Microsoft.VisualBasic.Left(EditBuf, Len(EditBuf) - 1)
                End If
                layout_Renamed.CurrentCell.Value = EditBuf
            Case Chr(Keys.Enter)
                ' Enter moves one row down in the same column, or one row up on the last row;
                ' leaving the cell fires CellLeave, which commits the value.
                If (layout_Renamed.CurrentCell.RowIndex < (PVT_DataCnt - 1)) Then
                    layout_Renamed.CurrentCell = layout_Renamed.Item(layout_Renamed.CurrentCell.ColumnIndex, layout_Renamed.CurrentCell.RowIndex + 1)
                Else
                    layout_Renamed.CurrentCell = layout_Renamed.Item(layout_Renamed.CurrentCell.ColumnIndex, layout_Renamed.CurrentCell.RowIndex - 1)
                End If
            Case Chr(Keys.Escape)
                ' This restores the display and discards the typed text. The value is still
                ' committed on leaving the cell, now equal to the stored one.
                layout_Renamed.CurrentCell.Value = CStr(GLB_user_data(PrmNo \ 256, PrmNo Mod 256))
                ' Clearing the buffer makes the next key start a fresh entry.
                EditBuf = ""
        End Select

    End Sub

    '********************************************************************************
    '  機能    : セルフォーカス消失時処理
    '
    '  機能説明    : 入力値を設定する
    '********************************************************************************
    Private Sub layout_Renamed_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles layout_Renamed.CellLeave
        ' Skipped during Load so that setting the first current cell commits nothing.
        If Loading Then
            Exit Sub
        End If
        If layout_Renamed.CurrentCell.ColumnIndex = 3 Then
            ' The cell text is passed through UTY_LimLng and written back, then its Val goes to
            ' CngVal with the value saved on entry as the fallback.
            layout_Renamed.CurrentCell.Value = CStr(UTY_LimLng(layout_Renamed.CurrentCell.Value))
            CngVal(OrgVal, Val(layout_Renamed.CurrentCell.Value))
        End If
    End Sub

    '********************************************************************************
    '  機能    : セル設定処理
    '
    '  機能説明    : セルフォーカス取得時処理
    '********************************************************************************
    Private Sub layout_Renamed_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles layout_Renamed.CellEnter
        If Loading Then
            Exit Sub
        End If
        If layout_Renamed.CurrentCell.ColumnIndex = 3 Then
            Dim KubunCnt As Integer
            Dim NoCnt As Integer

            ' OrgVal is the value CngVal restores if sending fails; EditBuf is cleared so typing
            ' replaces rather than appends.
            OrgVal = UTY_LimLng(layout_Renamed.CurrentCell.Value)
            EditBuf = ""
            ' Columns 0 and 1 hold padded text such as "01" and "044", converted to Integer on
            ' assignment.
            KubunCnt = layout_Renamed.Rows(layout_Renamed.CurrentCell.RowIndex).Cells(0).Value
            NoCnt = layout_Renamed.Rows(layout_Renamed.CurrentCell.RowIndex).Cells(1).Value
            ' For example, 1 * 256 + 44 gives PrmNo 300, the number used by CngVal and by Escape.
            PrmNo = KubunCnt * 256 + NoCnt

        End If
    End Sub

    '********************************************************************************
    '	機能		: 設定処理
    '
    '	返り値		: なし
    '
    '	機能説明	: エディタキー値をコントロールキーへ設定する。
    '
    '	備考		: オンライン，オフライン共に処理有り
    '********************************************************************************
    Private Sub CngVal(ByRef Org As Integer, ByRef Edt As Integer)

        '処理開始

        If PMT_ChkAtr(PrmNo, 8) Then
            ' Under attribute 8 the value is stored only at user level 2 or above; otherwise
            ' nothing is stored or sent and the cell is just redisplayed from the stored value at
            ' the end.
            If (GLB_UserLevel >= 2) Then
                ' PMT_SetValue stores the edited value; its return is discarded into Void.
                Void = PMT_SetValue(PrmNo, Edt)

                ' When attribute 256 or 128 is set, nothing is sent; the cell is refreshed from
                ' the stored value and the method returns.
                If (PMT_ChkAtr(PrmNo, 256) Or PMT_ChkAtr(PrmNo, 128)) Then
                    layout_Renamed.CurrentCell.Value = CStr(Val(CStr(GLB_user_data(PrmNo \ 256, PrmNo Mod 256))))
                    Exit Sub
                Else
                    ' With GLB_Port set, the value is sent and read back on success; on failure
                    ' Org is written back to the array, so the closing redisplay shows the
                    ' previous value.
                    If (GLB_Port) Then
                        If MSDZ_SendOneSysPara(PrmNo) Then
                            '32bit用入出力変換ルーチン
                            Call MSDZ_RecvOneSysPara(PrmNo)
                        Else
                            '設定失敗処理
                            GLB_user_data(PrmNo \ 256, PrmNo Mod 256) = Org
                        End If
                    End If
                End If
            End If
        Else
            ' Same sequence as the attribute 8 branch, but at any user level and with the
            ' SendOnePara and RecvOnePara routines.
            Void = PMT_SetValue(PrmNo, Edt)

            '表示パラメータ更新
            If (PMT_ChkAtr(PrmNo, 256) Or PMT_ChkAtr(PrmNo, 128)) Then
                layout_Renamed.CurrentCell.Value = CStr(Val(CStr(GLB_user_data(PrmNo \ 256, PrmNo Mod 256))))
                Exit Sub
            Else
                If (GLB_Port) Then
                    ' Failure restores Org in the array; the closing redisplay then shows it.
                    If MSDZ_SendOnePara(PrmNo) Then
                        Call MSDZ_RecvOnePara(PrmNo)
                    Else
                        '設定失敗処理
                        GLB_user_data(PrmNo \ 256, PrmNo Mod 256) = Org
                    End If
                End If
            End If
        End If


        '表示パラメータ更新
        layout_Renamed.CurrentCell.Value = CStr(Val(CStr(GLB_user_data(PrmNo \ 256, PrmNo Mod 256))))

    End Sub

    '********************************************************************************
    '	機能		: 行選択処理
    '
    '	返り値		: なし
    '********************************************************************************
    Private Sub layout_Renamed_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles layout_Renamed.RowHeaderMouseClick
        '最初にすべての選択を解除する
        layout_Renamed.ClearSelection()
        ' The mode switches to row header selection before the row is selected; moving the current
        ' cell fires CellLeave, so a pending value edit is committed first.
        layout_Renamed.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        layout_Renamed.CurrentCell = layout_Renamed.Item(0, e.RowIndex)
        'クリックされた行を選択する
        layout_Renamed.Rows(e.RowIndex).Selected = True
    End Sub

    '********************************************************************************
    '	機能		: 列選択処理
    '
    '	返り値		: なし
    '********************************************************************************
    Private Sub layout_Renamed_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles layout_Renamed.ColumnHeaderMouseClick
        '最初にすべての選択を解除する
        layout_Renamed.ClearSelection()
        ' Mirrors the row header handler: column mode, current cell at row 0 of the clicked
        ' column, then the whole column selected.
        layout_Renamed.SelectionMode = DataGridViewSelectionMode.ColumnHeaderSelect
        layout_Renamed.CurrentCell = layout_Renamed.Item(e.ColumnIndex, 0)
        'クリックされた列を選択する
        layout_Renamed.Columns(e.ColumnIndex).Selected = True
    End Sub

    '********************************************************************************
    '  機能    : 前セル選択色復元
    '********************************************************************************
    Private Sub layout_Renamed_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles layout_Renamed.CurrentCellChanged
        If Loading Then
            Exit Sub
        End If
        Dim ld As DataGridViewEx = layout_Renamed
        ' The previous cell gets the default style back before the new position is recorded and
        ' highlighted.
        ld.Rows(oldRowIndex).Cells(oldColIndex).Style = normalStyle
        oldRowIndex = ld.CurrentCell.RowIndex
        oldColIndex = ld.CurrentCell.ColumnIndex

        ld.CurrentCell.Style = notSelectstyle
    End Sub

    '********************************************************************************
    '  機能    : 左上隅マウス押下時処理
    '********************************************************************************
    Private Sub layout_Renamed_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles layout_Renamed.MouseDown
        ' Only the left button counts, and only on the top-left header, which clears the selection
        ' and moves to column 0 of row STARTROWINDEX.
        If e.Button = MouseButtons.Left Then
            'ヒットテストを行う
            Dim hti As DataGridView.HitTestInfo = layout_Renamed.HitTest(e.X, e.Y)

            '左上隅をクリックした場合のみ先頭セルへ移動する
            If hti.Type = DataGridViewHitTestType.TopLeftHeader Then
                '選択を解除する
                layout_Renamed.ClearSelection()
                layout_Renamed.CurrentCell = layout_Renamed.Item(0, STARTROWINDEX)
            End If
        End If
    End Sub

    '********************************************************************************
    '  機能    : コンテンツクリックのイベント
    '********************************************************************************
    Private Sub layout_Renamed_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles layout_Renamed.CellContentClick

    End Sub


    ''' <summary>
    ''' Closes the form only if it is currently shown.
    ''' </summary>
    Public Sub ConnectError()
        If Me.Visible = True Then
            Call Me.Close()
        End If
    End Sub
End Class
End Namespace
