' Rebuilds the parameter grid dvgData for whichever node is selected in trvFile. It first clears
' the tree highlighting and empties and disables the grid. It then finds the contiguous block of
' GLB_SetItem rows, for the current theme, whose name matches the node text. Each "D" row in that
' block becomes one GridData entry, copied from GLB_ParaMenu and GLB_user_data, and is given spin
' or combo input. Finally it counts the rows the current GLB_UserLevel may see, sizes and labels
' the grid, and fills each visible row with a text, numeric up-down or combo value cell. It also
' records GridPoolData and calls GetMsg.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports MotionCommand
Imports Panatool.Lib
Imports Panatool.CommonUnit
Imports Panatool.Ctrls

#End Region

Namespace Project1
Partial Friend Class FrmPara
    Inherits Form

#Region "Subプロシージャ"

    Private Function GetGridData(ByVal p_SyoriFlg As Boolean, Optional ByVal p_ShokikaFlg As Boolean = False, Optional ByVal p_SelectRow As Integer = -1) As Boolean
        ' The result is set to False here and is not changed later, so callers get False on every
        ' path.
        GetGridData = False

        ' Returning early here means a disposed form's controls are never touched.
        If Me.IsDisposed Then
            Exit Function
        End If

        Dim wNode As New TreeNode
        Dim wNode1 As New TreeNode
        Dim wNode2 As New TreeNode

        dvgData.EditMode = DataGridViewEditMode.EditOnEnter

        ' Only the first three levels of the tree are reset to the unselected colour. A node at
        ' depth three or deeper keeps whatever colour it had.
        For Each wNode In trvFile.Nodes
            SetNodeColor(wNode, False)

            If wNode.Nodes.Count > 0 Then
                For Each wNode1 In wNode.Nodes
                    SetNodeColor(wNode1, False)

                    If wNode1.Nodes.Count > 0 Then
                        For Each wNode2 In wNode1.Nodes
                            SetNodeColor(wNode2, False)
                        Next
                    End If

                Next
            End If
        Next

        ' The highlight goes on after the reset, so exactly the selected node ends up marked among
        ' the levels walked above.
        SetNodeColor(trvFile.SelectedNode, True)

        'グリッド、レンジアウト、10進数Dispチェックボックスは全て使用不可に
        cbxRangeOut.Checked = GLB_RangeOut
        ' These controls stay disabled unless at least one entry is built. They are re-enabled
        ' only after the empty-data check further down.
        cbxRangeOut.Enabled = False
        cbxDspDecimal.Enabled = False
        dvgData.Enabled = False
        dvgData.ClipboardCopyMode = DataGridViewClipboardCopyMode.Disable

        '行数設定
        dvgData.RowCount = 0

        'グリッドイベントを行わない
        If p_SyoriFlg = False Then
            ' GridStartFlg is set on this early exit as well as after a full load. The empty-data
            ' exit below leaves it unchanged.
            GridStartFlg = 1
            Exit Function
        End If

        Dim wTheme As Integer
        wTheme = cmbTheme.SelectedIndex
        Dim wLayerIx As Integer
        Dim wNodeName As String
        Dim wStartRow As Integer
        Dim wEndRow As Integer
        Dim wCnt As Integer
        Dim wParaCnt As Integer
        Dim ix As Integer
        Dim jx As Integer
        Dim kx As Integer
        ' SelectedNode is dereferenced here, so a node must be selected whenever p_SyoriFlg is
        ' True; otherwise this line throws a NullReferenceException.
        wLayerIx = trvFile.SelectedNode.Level
        wNode = trvFile.SelectedNode
        wNodeName = wNode.Text
        wStartRow = -1
        wEndRow = -1

        ' The name column searched is the node level plus one, so a root node is matched against
        ' column 1 and a level-1 node against column 2. The scan covers rows 0 through
        ' GLB_SetItemYCount inclusive and stops at the first match.
        For kx = 0 To GLB_SetItemYCount
            If GLB_SetItem(wTheme, wLayerIx + 1, kx) = wNodeName Then
                wStartRow = kx
                Exit For
            End If
        Next kx

        ' If no row carries the node's name, the block starts at row 0. The end search then stops
        ' at the first later row, so the block is normally just row 0.
        If wStartRow = -1 Then
            wStartRow = 0
        End If

        ' The end is the row before the first later row whose name differs, so matching rows are
        ' assumed to be contiguous. Example: rows 5 to 7 match and row 8 differs, giving start 5
        ' and end 7.
        For kx = 0 To GLB_SetItemYCount
            If wStartRow < kx Then
                If GLB_SetItem(wTheme, wLayerIx + 1, kx) <> wNodeName Then
                    wEndRow = kx - 1
                    Exit For
                End If
            End If
        Next kx

        ' If every row after the start matches, no differing row was found and the block runs to
        ' the last row.
        If wEndRow = -1 Then
            wEndRow = GLB_SetItemYCount
        End If

        wCnt = 0
        ' wParaCnt starts at -1 so that, after counting, it is the upper bound for ReDim: three
        ' "D" rows give 2, which is an array of three. With no "D" rows it stays -1 and ReDim
        ' yields an empty array, which the Length check below catches.
        wParaCnt = -1

        For kx = wStartRow To wEndRow
            If GLB_SetItem(wTheme, 0, kx) = "D" Then
                wParaCnt = wParaCnt + 1
            End If
        Next kx

        ReDim GridData(wParaCnt)

        ' Only rows marked "D" produce an entry, and wCnt moves once per such row. Every slot
        ' sized above is therefore filled, either with real data or with the NoData placeholder.
        For kx = wStartRow To wEndRow
            Select Case GLB_SetItem(wTheme, 0, kx)
                Case "D"
                    Dim wDispFlg As Boolean = False
                    Dim wAss As Integer
                    Dim wNo As Integer

                    ' Columns 4 and 5 must both be numeric. A non-numeric value, or one outside
                    ' 0–76 or 0–256, leaves wDispFlg False and yields a NoData entry.
                    If (IsNumeric(GLB_SetItem(wTheme, 4, kx)) And IsNumeric(GLB_SetItem(wTheme, 5, kx))) Then

                        wAss = CInt(GLB_SetItem(wTheme, 4, kx))
                        wNo = CInt(GLB_SetItem(wTheme, 5, kx))

                        If wAss >= 0 And wAss <= 76 And wNo >= 0 And wNo <= 256 Then
                            GridData(wCnt).IndexNo = wCnt
                            GridData(wCnt).assortment = wAss
                            GridData(wCnt).no = wNo
                            GridData(wCnt).Name = GLB_ParaMenu(wAss, wNo).Name
                            GridData(wCnt).max_data = GLB_ParaMenu(wAss, wNo).max_data
                            GridData(wCnt).min_data = GLB_ParaMenu(wAss, wNo).min_data
                            GridData(wCnt).Value = CInt(GLB_user_data(wAss, wNo))
                            GridData(wCnt).Message = GLB_ParaMenu(wAss, wNo).Message

                            ' For a parameter not in use, the shared GLB_ParaMenu entry itself is
                            ' switched to Spin with step 1 and 0 decimals. The combo check below
                            ' and later rebuilds therefore see it as Spin.
                            If GLB_user_use(wAss, wNo) = False Then
                                GridData(wCnt).Attrib = -1   '無効

                                GLB_ParaMenu(wAss, wNo).InputType = Para_InputType.Spin
                                GLB_ParaMenu(wAss, wNo).IncreaseValue = 1
                                GLB_ParaMenu(wAss, wNo).DecimalPlaces = 0
                            Else
                                ' Restricted entries get Attrib -32768, or -32760 when the
                                ' assortment is &H10 or more. Their limits are widened to the full
                                ' Integer range. These values are written back into GLB_ParaMenu,
                                ' so they persist across rebuilds.
                                If pmt_Renamed.PMT_ChkAtr(wAss, wNo, 128) Then
                                    GridData(wCnt).Attrib = -32768   '制限

                                    If wAss >= &H10 Then
                                        GridData(wCnt).Attrib += 8
                                    End If

                                    GridData(wCnt).max_data = Integer.MaxValue
                                    GridData(wCnt).min_data = Integer.MinValue
                                    GLB_ParaMenu(wAss, wNo).Attrib = GridData(wCnt).Attrib
                                    GLB_ParaMenu(wAss, wNo).max_data = GridData(wCnt).max_data
                                    GLB_ParaMenu(wAss, wNo).min_data = GridData(wCnt).min_data
                                    GLB_ParaMenu(wAss, wNo).InputType = Para_InputType.Spin
                                    GLB_ParaMenu(wAss, wNo).IncreaseValue = 1
                                    GLB_ParaMenu(wAss, wNo).DecimalPlaces = 0
                                Else
                                    GridData(wCnt).Attrib = GLB_ParaMenu(wAss, wNo).Attrib  '通常
                                End If
                            End If

                            GridData(wCnt).Type = GLB_ParaMenu(wAss, wNo).Type '計算された小数点位置

                            ' A combo survives only when decimal display is on, the range fits an
                            ' Integer, and, unless range-out is checked with GLB_Port zero, the
                            ' Input list has one entry per value in the range and the current
                            ' value lies inside it. Every other case falls back to Spin with step
                            ' 1 and 0 decimals.
                            If GLB_ParaMenu(wAss, wNo).InputType = Para_InputType.Combo Then
                                Dim wDataRange As Long
                                Dim wSubtractVal As Integer
                                If cbxDspDecimal.Checked = False Then
                                    GridData(wCnt).InputType = Para_InputType.Spin
                                    GridData(wCnt).IncreaseValue = 1
                                    GridData(wCnt).DecimalPlaces = 0
                                Else
                                    ' The range is computed in Long so that extreme limits cannot
                                    ' overflow. Example: min -2147483648 and max 2147483647 give
                                    ' 4294967295, which exceeds Integer.MaxValue and forces Spin.
                                    wDataRange = CLng(GLB_ParaMenu(wAss, wNo).max_data) - CLng(GLB_ParaMenu(wAss, wNo).min_data)

                                    If wDataRange > Integer.MaxValue Or wDataRange < Integer.MinValue Then
                                        GridData(wCnt).InputType = Para_InputType.Spin
                                        GridData(wCnt).IncreaseValue = 1
                                        GridData(wCnt).DecimalPlaces = 0
                                    Else
                                        wSubtractVal = CInt(wDataRange)
                                        If GLB_Port <> 0 Then
                                            ' Upper bound equal to max minus min means one entry
                                            ' per value. Example: min 0 and max 3 need Input(0)
                                            ' through Input(3).
                                            If UBound(GLB_ParaMenu(wAss, wNo).Input) = wSubtractVal Then
                                                If (GLB_user_data(wAss, wNo) >= GLB_ParaMenu(wAss, wNo).min_data And GLB_user_data(wAss, wNo) <= GLB_ParaMenu(wAss, wNo).max_data) Then
                                                    '該当パラメータの値が、min_dataとmax_dataの範囲内である場合
                                                    GridData(wCnt).InputType = Para_InputType.Combo
                                                Else
                                                    '値が範囲外の場合
                                                    GridData(wCnt).InputType = Para_InputType.Spin
                                                    GridData(wCnt).IncreaseValue = 1
                                                    GridData(wCnt).DecimalPlaces = 0
                                                End If
                                            Else
                                                GridData(wCnt).InputType = Para_InputType.Spin
                                                GridData(wCnt).IncreaseValue = 1
                                                GridData(wCnt).DecimalPlaces = 0
                                            End If
                                        ElseIf cbxRangeOut.Checked Then
                                            'レンジチェックをしない。（すべてスピンにする）
                                            GridData(wCnt).InputType = Para_InputType.Spin
                                            GridData(wCnt).IncreaseValue = 1
                                            GridData(wCnt).DecimalPlaces = 0
                                        Else
                                            If UBound(GLB_ParaMenu(wAss, wNo).Input) = wSubtractVal Then
                                                If (GLB_user_data(wAss, wNo) >= GLB_ParaMenu(wAss, wNo).min_data And GLB_user_data(wAss, wNo) <= GLB_ParaMenu(wAss, wNo).max_data) Then
                                                    '該当パラメータの値が、min_dataとmax_dataの範囲内である場合
                                                    GridData(wCnt).InputType = Para_InputType.Combo
                                                Else
                                                    '値が範囲外の場合
                                                    GridData(wCnt).InputType = Para_InputType.Spin
                                                    GridData(wCnt).IncreaseValue = 1
                                                    GridData(wCnt).DecimalPlaces = 0
                                                End If
                                            Else
                                                GridData(wCnt).InputType = Para_InputType.Spin
                                                GridData(wCnt).IncreaseValue = 1
                                                GridData(wCnt).DecimalPlaces = 0
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                GridData(wCnt).InputType = GLB_ParaMenu(wAss, wNo).InputType
                            End If

                            ' With decimal display on, the step, decimals and unit come straight
                            ' from GLB_ParaMenu. With it off, the value is edited as a raw
                            ' integer, and the unit text is rewritten to show what one raw count
                            ' is worth.
                            If GridData(wCnt).InputType = Para_InputType.Spin Then
                                If cbxDspDecimal.Checked = True Then
                                    GridData(wCnt).IncreaseValue = GLB_ParaMenu(wAss, wNo).IncreaseValue
                                    GridData(wCnt).DecimalPlaces = GLB_ParaMenu(wAss, wNo).DecimalPlaces
                                    GridData(wCnt).Unit = GLB_ParaMenu(wAss, wNo).Unit
                                Else
                                    Dim wUnitText As String
                                    Dim wDecimalPlaces As Integer
                                    Dim wTempUnit As Integer
                                    Dim wCBuffer As Integer

                                    wUnitText = GLB_ParaMenu(wAss, wNo).Unit
                                    wDecimalPlaces = 0

                                    ' DecimalPlaces is compared with an empty string here, and a
                                    ' blank value is treated as 0 decimals.
                                    If GLB_ParaMenu(wAss, wNo).DecimalPlaces <> "" Then
                                        wDecimalPlaces = GLB_ParaMenu(wAss, wNo).DecimalPlaces
                                    End If

                                    If wDecimalPlaces > 0 And wUnitText <> "" Then
                                        wTempUnit = 1

                                        ' Each loop pass tries to parse the first jx+1 characters
                                        ' as an Integer and keeps the last non-zero result. The
                                        ' loop stops at the first character that neither extends
                                        ' the number nor is the decimal separator, leaving jx on
                                        ' it. If the whole text parses, jx ends at the text
                                        ' length.
                                        For jx = 0 To (wUnitText.Length - 1)
                                            ' キャラクタ変換チェック
                                            If Integer.TryParse(wUnitText.Substring(0, jx + 1), wCBuffer) = False Then
                                                If wUnitText.Substring(jx, 1) <> DecimalSeparator Then
                                                    'Numerics Chrではない場合
                                                    Exit For
                                                End If
                                            Else
                                                If wCBuffer <> 0 Then
                                                    wTempUnit = wCBuffer
                                                End If
                                            End If
                                        Next jx

                                        'Unit文字列から数値を抽出
                                        wUnitText = wUnitText.Substring(jx)
                                        ' The leading number is scaled by 10 to the power of minus
                                        ' the decimal places and put back in front of the rest of
                                        ' the text. Example: "10ms" with 1 decimal stops at jx 2,
                                        ' keeps "ms", and becomes "1ms". Example: "mm" with 2
                                        ' decimals has no number, so wTempUnit stays 1 and the
                                        ' text becomes "0.01mm".
                                        wUnitText = (wTempUnit * (10 ^ (-wDecimalPlaces))).ToString() & wUnitText
                                    End If

                                    GridData(wCnt).Unit = wUnitText

                                End If
                                ' Spin entries carry a one-element Input holding an empty string,
                                ' so Input is never left unallocated.
                                ReDim GridData(wCnt).Input(0)
                                GridData(wCnt).Input(0) = ""

                            Else
                                ' The combo list is copied element by element into a new array, so
                                ' GridData and GLB_ParaMenu each hold their own array.
                                ReDim GridData(wCnt).Input(UBound(GLB_ParaMenu(wAss, wNo).Input))
                                For jx = 0 To UBound(GLB_ParaMenu(wAss, wNo).Input)
                                    GridData(wCnt).Input(jx) = GLB_ParaMenu(wAss, wNo).Input(jx)
                                Next jx
                            End If
                            wDispFlg = True
                        End If

                    End If


                    ' The NoData placeholder gets Attrib -1, the same value that both the row
                    ' count and the fill loop below use to hide an entry. It keeps its slot in
                    ' GridData but never reaches the grid.
                    If wDispFlg = False Then  'データ無し
                        wAss = 0 : wNo = 0

                        GridData(wCnt).IndexNo = wCnt
                        GridData(wCnt).assortment = wAss
                        GridData(wCnt).no = wNo
                        GridData(wCnt).Name = "NoData"
                        GridData(wCnt).max_data = 0
                        GridData(wCnt).min_data = 0
                        GridData(wCnt).Value = 0
                        GridData(wCnt).Message = ""
                        GridData(wCnt).Attrib = -1
                        GridData(wCnt).Type = 0
                        GridData(wCnt).InputType = Para_InputType.Spin
                        GridData(wCnt).IncreaseValue = "1"
                        GridData(wCnt).DecimalPlaces = 0
                        GridData(wCnt).Unit = "---"
                        ReDim GridData(wCnt).Input(0)
                        GridData(wCnt).Input(0) = ""
                    End If

                    wCnt = wCnt + 1

            End Select

        Next kx


        Dim wTmp As Integer

        wTmp = 0
        ' The check also stops when the first entry has all of these fields Nothing. In either
        ' case the controls stay disabled and GridStartFlg is left as it was.
        If GridData.Length = 0 OrElse (IsNothing(GridData(wTmp).assortment) And IsNothing(GridData(wTmp).no) And IsNothing(GridData(wTmp).Name) And IsNothing(GridData(wTmp).max_data) And IsNothing(GridData(wTmp).min_data) And IsNothing(GridData(wTmp).Value) And IsNothing(GridData(wTmp).IndexNo)) Then
            Exit Function
        End If

        'ロック状態でRangeOut中は解除不可
        cbxRangeOut.Enabled = GLB_RangeOut_LOCK = False
        ' Unlike the range-out box, whose Enabled follows the comparison with GLB_RangeOut_LOCK,
        ' the decimal box and the grid are always enabled once there is data.
        cbxDspDecimal.Enabled = True
        dvgData.Enabled = True

        Dim wCol As Integer
        Dim wRows As Integer


        wCol = 0 'グリッドの列幅のMAX値
        ' The count starts at the array length and drops once per hidden entry. It must match the
        ' number of rows the fill loop writes, because rows are addressed by index wRow.
        wRows = GridData.Length   '表示する行数分の配列の大きさ


        '表示する行数を確定
        For jx = 0 To GridData.Length - 1
            ' Select Case True takes the first true case, so an Attrib -1 entry is removed once
            ' even for a low user level. Example: 10 entries, 2 NoData and one with assortment 40
            ' at level 1 give 7 rows.
            Select Case True
                Case GridData(jx).Attrib = -1
                    wRows = wRows - 1
                Case GLB_UserLevel < 2
                    'レベル2(ベンダーのレベルは3)でないとメーカー領域は見えない
                    If ChkAttrib(GridData(jx).Attrib, 8) Then
                        wRows = wRows - 1
                    Else
                        ' Assortment is converted with CDbl before the comparison. &H20 is 32, so
                        ' assortments 32 and above are hidden below level 2.
                        If CDbl(GridData(jx).assortment) >= &H20 Then
                            wRows = wRows - 1
                        End If
                    End If

            End Select
        Next

        ' Rows must exist before the fill loop writes cells into them by index.
        dvgData.RowCount = wRows
        GridStartFlg = 1

        '---▽コントロールの幅の取得▽-----------------------------
        Dim wStyle As New DataGridViewCellStyle(dvgData.ColumnHeadersDefaultCellStyle)

        wStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        wStyle.BackColor = SystemColors.Control
        wStyle.ForeColor = SystemColors.ControlText
        wStyle.SelectionBackColor = SystemColors.Control
        wStyle.SelectionForeColor = SystemColors.ControlText
        dvgData.ColumnHeadersDefaultCellStyle = wStyle

        dvgData.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' Each column gets a localized header text from rm. Widths of visible columns only are
        ' summed into wCol for the grid width below.
        With dvgCAssortment
            .HeaderText = rm.GetString("FrmPara_FrmPara_AssortmentHeader").ToString
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCNo
            .HeaderText = rm.GetString("FrmPara_FrmPara_NoHeader").ToString
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCFrontProtect
            .HeaderText = rm.GetString("FrmPara_FrmPara_FrontProtectHeader").ToString
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCName
            .HeaderText = rm.GetString("FrmPara_FrmPara_NameHeader").ToString
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCMin_Max
            .HeaderText = rm.GetString("FrmPara_FrmPara_MinMaxHeader").ToString
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCMin
            .HeaderText = rm.GetString("FrmPara_FrmPara_MinHeader").ToString
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCKigou
            .HeaderText = ""
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCMax
            .HeaderText = rm.GetString("FrmPara_FrmPara_MaxHeader").ToString
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCValue
            .HeaderText = rm.GetString("FrmPara_FrmPara_ValueHeader").ToString
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' This ReadOnly is column-wide. Each editable row later sets its own value cell back
            ' to ReadOnly = False.
            .ReadOnly = True 'DataGridViewらしくない挙動だけど
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCUnit
            .HeaderText = rm.GetString("FrmPara_FrmPara_UnitHeader").ToString
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgCIndexNo
            .HeaderText = rm.GetString("FrmPara_FrmPara_IndexNoHeader").ToString
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        With dvgC
            .HeaderText = ""
            If .Visible = True Then
                wCol = wCol + .Width
            End If
        End With

        ' The grid is sized to the visible column widths plus a fixed 21 pixels.
        dvgData.Width = wCol + 21

        Dim wRow As Integer

        ' wRow starts at -1 and is incremented before use, so the first visible entry lands on row
        ' 0. From then on jx indexes GridData and wRow indexes grid rows, and the two diverge
        ' whenever an entry is hidden.
        wRow = -1

        '---▽パラメータ名称設定▽-----------------------------------------------
        For jx = 0 To GridData.Length - 1

            If Not GridData(jx).Attrib = -1 Then '無効
                Dim wColDefStyle As New DataGridViewCellStyle
                Dim wColDefStyleAssort2 As New DataGridViewCellStyle
                Dim wColDefStyleAssort3 As New DataGridViewCellStyle

                ' The first matching attribute value wins, in the order 256, 128, 16, 8, then the
                ' white default. The row style is copied before selection colours are set, so only
                ' the value cell and, through the later copy, the front-protect cell carry
                ' explicit selection colours.
                Select Case True
                    Case ChkAttrib(GridData(jx).Attrib, 256)
                        wColDefStyle.ForeColor = Color.Black
                        wColDefStyle.BackColor = Color.Orange

                        wColDefStyleAssort2 = New DataGridViewCellStyle(wColDefStyle)
                        ' For 256 and 128 the value cell uses the system highlight when selected.
                        ' For the other cases the selection colours equal the normal ones, so
                        ' selection does not change how those cells look.
                        wColDefStyle.SelectionForeColor = SystemColors.HighlightText
                        wColDefStyle.SelectionBackColor = SystemColors.Highlight

                    Case ChkAttrib(GridData(jx).Attrib, 128)
                        wColDefStyle.ForeColor = Color.Black
                        wColDefStyle.BackColor = Color.DarkGray

                        wColDefStyleAssort2 = New DataGridViewCellStyle(wColDefStyle)
                        wColDefStyle.SelectionForeColor = SystemColors.HighlightText
                        wColDefStyle.SelectionBackColor = SystemColors.Highlight

                    Case ChkAttrib(GridData(jx).Attrib, 16)
                        wColDefStyle.ForeColor = Color.Black
                        wColDefStyle.BackColor = Color.Yellow

                        wColDefStyleAssort2 = New DataGridViewCellStyle(wColDefStyle)
                        wColDefStyle.SelectionForeColor = Color.Black
                        wColDefStyle.SelectionBackColor = Color.Yellow

                    Case ChkAttrib(GridData(jx).Attrib, 8)
                        wColDefStyle.ForeColor = Color.Black
                        wColDefStyle.BackColor = Color.Pink

                        wColDefStyleAssort2 = New DataGridViewCellStyle(wColDefStyle)
                        wColDefStyle.SelectionForeColor = Color.Black
                        wColDefStyle.SelectionBackColor = Color.Pink

                    Case Else
                        wColDefStyle.ForeColor = Color.Black
                        wColDefStyle.BackColor = Color.White

                        wColDefStyleAssort2 = New DataGridViewCellStyle(wColDefStyle)
                        wColDefStyle.SelectionForeColor = Color.Black
                        wColDefStyle.SelectionBackColor = Color.White

                End Select

                ' This copy is taken after the selection colours but before any alignment change
                ' below, so a combo's left alignment affects only the value cell.
                wColDefStyleAssort3 = New DataGridViewCellStyle(wColDefStyle)

                'レベル2(ベンダーのレベルは3)でないとメーカー領域は見えない
                If GLB_UserLevel >= 2 OrElse Not (ChkAttrib(GridData(jx).Attrib, 8) Or CDbl(GridData(jx).assortment) >= &H20) Then
                    wRow = wRow + 1

                    '---▽全てのデータの読込み▽-----------------------------------------------
                    dvgData.Rows(wRow).Cells("dvgCAssortment").Value = GridData(jx).assortment.PadLeft(2, "0"c)
                    dvgData.Rows(wRow).Cells("dvgCNo").Value = GridData(jx).no.PadLeft(3, "0"c)

                    dvgData.Rows(wRow).Cells("dvgCFrontProtect").Value = ChkAttrib(GridData(jx).Attrib, 1)

                    dvgData.Rows(wRow).Cells("dvgCName").Value = GridData(jx).Name

                    '　最大,最小
                    dvgData.Rows(wRow).Cells("dvgCMin_Max").Value = CStr(GridData(jx).min_data).PadLeft(11, Microsoft.VisualBasic.Space(1)) & "-" & CStr(GridData(jx).max_data).PadLeft(11, Microsoft.VisualBasic.Space(1))
                    dvgData.Rows(wRow).Cells("dvgCMax").Value = CStr(GridData(jx).max_data)
                    dvgData.Rows(wRow).Cells("dvgCKigou").Value = "-"
                    dvgData.Rows(wRow).Cells("dvgCMin").Value = CStr(GridData(jx).min_data)
                    dvgData.Rows(wRow).Cells("dvgCIndexNo").Value = CStr(GridData(jx).IndexNo)

                    Dim wFormat As String
                    Dim wInt As Integer
                    ' In the read-only path the value cell is replaced with a plain text box cell,
                    ' so no spinner or drop-down editor appears.
                    If ChkAttrib(GridData(jx).Attrib, 384) Then
                        '読込のみ
                        dvgData.Rows(wRow).Cells("dvgCValue").ReadOnly = True
                        Dim wChkNumeric As New DataGridViewTextBoxCell

                        dvgData.Rows(wRow).Cells("dvgCValue") = wChkNumeric


                        If GridData(jx).InputType = Para_InputType.Spin Then
                            ' The format gets one zero per decimal place. DecimalPlaces 2 turns
                            ' "#0." into "#0.00". A step of "0.01" has the separator at position 2
                            ' of 4 characters, which also gives 2 places and "#0.00".
                            wFormat = "#0"

                            If IsNumeric(GridData(jx).DecimalPlaces) Then
                                wInt = CInt(GridData(jx).DecimalPlaces)
                                wFormat = wFormat & "."
                                wFormat = wFormat.PadRight(wInt + 3, "0"c)
                            ElseIf InStr(GridData(jx).IncreaseValue, DecimalSeparator) > 0 Then
                                wInt = GridData(jx).IncreaseValue.Length - InStr(GridData(jx).IncreaseValue, DecimalSeparator)
                                wFormat = wFormat & "."
                                wFormat = wFormat.PadRight(wInt + 3, "0"c)
                            Else
                                wInt = 0
                            End If

                            ' Scale is the step size as a Double, such as 0.01 for "0.01", or 1
                            ' when the step is not numeric. It is passed with each raw value to
                            ' GetScalingValue for display.
                            If InStr(GridData(jx).IncreaseValue, DecimalSeparator) > 0 Then
                                GridData(jx).Scale = CDbl(GridData(jx).IncreaseValue)
                            ElseIf IsNumeric(GridData(jx).IncreaseValue) Then
                                GridData(jx).Scale = CDbl(GridData(jx).IncreaseValue)
                            Else
                                GridData(jx).Scale = 1
                            End If

                            dvgData.Rows(wRow).Cells("dvgCValue").Value = CStr(GetScalingValue(GridData(jx).Value, GridData(jx).Scale))
                            dvgData.Rows(wRow).Cells("dvgCMin_Max").Value = Format(GetScalingValue(GridData(jx).min_data, GridData(jx).Scale), wFormat).PadLeft(11, Microsoft.VisualBasic.Space(1)) _
                                                                           & "-" & Format(GetScalingValue(GridData(jx).max_data, GridData(jx).Scale), wFormat).PadLeft(11, Microsoft.VisualBasic.Space(1))
                            dvgData.Rows(wRow).Cells("dvgCScale").Value = CStr(GridData(jx).Scale)

                            '単位欄
                            If GridData(jx).Unit.Trim = "" Then
                                dvgData.Rows(wRow).Cells("dvgCUnit").Value = StrDup(3, "-")
                            Else
                                dvgData.Rows(wRow).Cells("dvgCUnit").Value = GridData(jx).Unit
                            End If
                        Else
                            'ComboBox

                            If GridData(jx).Value - GridData(jx).min_data >= LBound(GridData(jx).Input) And GridData(jx).Value - GridData(jx).min_data <= UBound(GridData(jx).Input) Then
                                ' Combo values index the list by offset from the minimum: min 1
                                ' and value 3 show Input(2). An offset outside the list shows
                                ' Input(0).
                                dvgData.Rows(wRow).Cells("dvgCValue").Value = GridData(jx).Input(GridData(jx).Value - GridData(jx).min_data)
                            Else
                                dvgData.Rows(wRow).Cells("dvgCValue").Value = GridData(jx).Input(0)
                            End If

                            wColDefStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            ' A read-only combo shows 23 dashes instead of limits and "COMBO" in
                            ' the scale column.
                            dvgData.Rows(wRow).Cells("dvgCMin_Max").Value = StrDup(23, "-")
                            dvgData.Rows(wRow).Cells("dvgCScale").Value = "COMBO"
                            dvgData.Rows(wRow).Cells("dvgCUnit").Value = StrDup(3, "-")
                        End If

                        dvgData.Rows(wRow).ReadOnly = True

                    Else
                        dvgData.Rows(wRow).Cells("dvgCValue").ReadOnly = False

                        If GridData(jx).InputType = Para_InputType.Spin Then
                            ' Scale is reset to 1 before being recomputed below, so a value from
                            ' an earlier build never carries over.
                            Dim wCChkNumeric As New DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell
                            wFormat = "#0"
                            GridData(jx).Scale = 1

                            If IsNumeric(GridData(jx).DecimalPlaces) Then
                                wCChkNumeric.DecimalPlaces = CInt(GridData(jx).DecimalPlaces)

                                wFormat = wFormat & "."
                                wFormat = wFormat.PadRight(wCChkNumeric.DecimalPlaces + 3, "0"c)

                            ElseIf InStr(GridData(jx).IncreaseValue, DecimalSeparator) > 0 Then
                                ' With no numeric DecimalPlaces, the count of digits after the
                                ' separator in the step sets the decimals. Example: "0.25" gives
                                ' 2.
                                wCChkNumeric.DecimalPlaces = GridData(jx).IncreaseValue.Length - InStr(GridData(jx).IncreaseValue, DecimalSeparator)

                                wFormat = wFormat & "."
                                wFormat = wFormat.PadRight(wCChkNumeric.DecimalPlaces + 3, "0"c)

                            Else
                                wCChkNumeric.DecimalPlaces = 0
                            End If

                            If InStr(GridData(jx).IncreaseValue, DecimalSeparator) > 0 Then
                                GridData(jx).Scale = CDbl(GridData(jx).IncreaseValue)
                            ElseIf IsNumeric(GridData(jx).IncreaseValue) Then
                                GridData(jx).Scale = CDbl(GridData(jx).IncreaseValue)
                            Else
                                GridData(jx).Scale = 1
                            End If

                            wCChkNumeric.Style.Format = wFormat

                            ' The up-down step is the raw step value, or 1 when the step is not
                            ' numeric.
                            If IsNumeric(GridData(jx).IncreaseValue) Then
                                wCChkNumeric.Increment = CDbl(GridData(jx).IncreaseValue)
                            Else
                                wCChkNumeric.Increment = Decimal.One
                            End If

                            Dim wChkMinimum As Integer
                            Dim wChkMaximum As Integer

                            ' Limits are applied when range-out is unchecked, or whenever GLB_Port
                            ' is nonzero whatever the checkbox says. Only with range-out checked
                            ' and GLB_Port zero does the cell span the full Integer range.
                            If cbxRangeOut.Checked = False Or GLB_Port <> 0 Then     'ポートがUsbMotionの時、RangeOutChk無し

                                ' A non-numeric limit falls back to the matching Integer extreme
                                ' before being scaled.
                                If IsNumeric(GridData(jx).min_data) Then
                                    wChkMinimum = GridData(jx).min_data
                                    If wChkMinimum < Integer.MinValue Then
                                        wChkMinimum = Integer.MinValue
                                    End If
                                Else
                                    wChkMinimum = Integer.MinValue
                                End If

                                wCChkNumeric.Minimum = GetScalingValue(wChkMinimum, GridData(jx).Scale)


                                If IsNumeric(GridData(jx).max_data) Then
                                    wChkMaximum = GridData(jx).max_data
                                    If wChkMaximum > Integer.MaxValue Then
                                        wChkMaximum = Integer.MaxValue
                                    End If
                                Else
                                    wChkMaximum = Integer.MaxValue
                                End If

                                wCChkNumeric.Maximum = GetScalingValue(wChkMaximum, GridData(jx).Scale)

                            Else
                                wChkMinimum = Integer.MinValue
                                wCChkNumeric.Minimum = GetScalingValue(wChkMinimum, GridData(jx).Scale)

                                wChkMaximum = Integer.MaxValue
                                wCChkNumeric.Maximum = GetScalingValue(wChkMaximum, GridData(jx).Scale)
                            End If

                            ' The new cell replaces the existing one, so ReadOnly and Value are
                            ' set only after this line to apply to the new cell.
                            dvgData.Rows(wRow).Cells("dvgCValue") = wCChkNumeric

                            dvgData.Rows(wRow).Cells("dvgCValue").ReadOnly = False
                            dvgData.Rows(wRow).Cells("dvgCValue").Value = GetScalingValue(GridData(jx).Value, GridData(jx).Scale)
                            dvgData.Rows(wRow).Cells("dvgCMin_Max").Value = Format(GetScalingValue(GridData(jx).min_data, GridData(jx).Scale), wFormat).PadLeft(11, Microsoft.VisualBasic.Space(1)) _
                                                                            & "-" & Format(GetScalingValue(GridData(jx).max_data, GridData(jx).Scale), wFormat).PadLeft(11, Microsoft.VisualBasic.Space(1))
                            ' Here Scale is stored as a number, while the read-only path stores
                            ' its text.
                            dvgData.Rows(wRow).Cells("dvgCScale").Value = GridData(jx).Scale

                            If GridData(jx).Unit.Trim = "" Then
                                dvgData.Rows(wRow).Cells("dvgCUnit").Value = StrDup(3, "-")
                            Else
                                dvgData.Rows(wRow).Cells("dvgCUnit").Value = GridData(jx).Unit
                            End If
                        Else
                            ' The drop-down items are loaded from this entry's Input list before
                            ' the cell goes into the grid. The selected text is then chosen by the
                            ' same offset-from-minimum rule as the read-only combo.
                            Dim wComboChkNumeric As New DataGridViewComboBoxCell
                            wComboChkNumeric.FlatStyle = FlatStyle.Flat
                            LoadCmb(wComboChkNumeric, GridData(jx).Input)

                            dvgData.Rows(wRow).Cells("dvgCValue") = wComboChkNumeric

                            If GridData(jx).Value - GridData(jx).min_data >= LBound(GridData(jx).Input) And GridData(jx).Value - GridData(jx).min_data <= UBound(GridData(jx).Input) Then
                                dvgData.Rows(wRow).Cells("dvgCValue").Value = GridData(jx).Input(GridData(jx).Value - GridData(jx).min_data)
                            Else
                                dvgData.Rows(wRow).Cells("dvgCValue").Value = GridData(jx).Input(0)
                            End If

                            wColDefStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                            ' An editable combo shows its raw, unscaled limits rather than dashes.
                            dvgData.Rows(wRow).Cells("dvgCMin_Max").Value = GridData(jx).min_data.ToString.PadLeft(11, Microsoft.VisualBasic.Space(1)) & "-" & GridData(jx).max_data.ToString.PadLeft(11, Microsoft.VisualBasic.Space(1))
                            dvgData.Rows(wRow).Cells("dvgCScale").Value = "COMBO"
                            dvgData.Rows(wRow).Cells("dvgCUnit").Value = StrDup(3, "-")
                        End If

                        dvgData.Rows(wRow).ReadOnly = False

                    End If

                    ' The front-protect cell, the value cell and the rest of the row each receive
                    ' the style built for their part above.
                    dvgData.Rows(wRow).Cells("dvgCFrontProtect").Style = wColDefStyleAssort3
                    dvgData.Rows(wRow).Cells("dvgCValue").Style = wColDefStyle
                    dvgData.Rows(wRow).DefaultCellStyle = wColDefStyleAssort2

                    ' Each cell copies the tooltip of its column. IndexNo and Scale cells are not
                    ' given one here.
                    dvgData.Rows(wRow).Cells("dvgCAssortment").ToolTipText = dvgCAssortment.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCNo").ToolTipText = dvgCNo.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCFrontProtect").ToolTipText = dvgCFrontProtect.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCName").ToolTipText = dvgCName.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCMin_Max").ToolTipText = dvgCMin_Max.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCMax").ToolTipText = dvgCMax.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCKigou").ToolTipText = dvgCKigou.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCMin").ToolTipText = dvgCMin.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCValue").ToolTipText = dvgCValue.ToolTipText
                    dvgData.Rows(wRow).Cells("dvgCUnit").ToolTipText = dvgCUnit.ToolTipText
                    ' GridPoolData takes the raw, unscaled value of row p_SelectRow, or of row 0
                    ' when no row is given. If p_SelectRow is past the last visible row,
                    ' GridPoolData keeps its previous value.
                    If p_SelectRow = -1 Then
                        If wRow = 0 Then
                            GridPoolData = GridData(jx).Value
                        End If
                    Else
                        If wRow = p_SelectRow Then
                            GridPoolData = GridData(jx).Value
                        End If
                    End If
                End If
                '---▲全てのデータの読込み▲-----------------------------------------------

            End If
        Next

        ' GetMsg runs only after every visible row has been filled, and only on the path that
        ' loads data.
        GetMsg()

    End Function 'GetGridData

#End Region

End Class
End Namespace
