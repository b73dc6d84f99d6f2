' Fills the graph form's style grid and loads its combo boxes and preset ("omakase") buttons from
' global tables. DispStyleGrid reads GLB_GrpMsrItm, the observed and reference wave tables in WGD
' and their WGDAT/WGDATRef slots, and records in StyleGridWgdInfo which data slot each grid row
' stands for. The measurement-item combo helpers share CmbGrpMsrItmIndex and
' CmbGrpMsrItmIndexCount, which LoadCmbGrpMsrItm fills, so the number-to-name and number-to-index
' lookups only work after combo 0 has been loaded. The preset-button code loads comments or whole
' files into the global GLB_Comment table, so every such load is wrapped by ShelterParaComment
' calls that move GLB_Comment into GLB_Comment_Back and then back again.
Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

#Region "Dgv初期設定"

#End Region

#Region "Dgv選択"

    ''' <summary>
    ''' Rebuilds Style_Setting from scratch on each call, in blocks: block 0 holds the observed rows
    ''' and block k holds the rows for reference slot num(k). Each item keeps the same position
    ''' m_num in every block, so its row is m_num + m * k. Example: with m = 3 items and n = 2
    ''' references there are 9 rows, and the second item's row for the second reference is 1 + 3 * 2
    ''' = 7.
    ''' </summary>
    Private Sub DispStyleGrid()
        'グラフスタイル変更時、再描画しない
        If fStyleSettingNotRenew Then
            fStyleSettingNotRenew = False : Exit Sub
        End If

        Dim i As Int32
        Dim j As Int16
        Dim m As Int32      '選択項目数
        Dim n As Int32      'リファレンス数

        ' Used from index 1: num(1) to num(n) hold the numbers of the reference slots that have
        ' data, and num(0) is never set. Eleven entries cover all ten slots.
        Dim num(10) As Int16

        ' The grid stays disabled while it is rebuilt and is enabled again only at the end of this
        ' method.
        Style_Setting.ClearSelection()
        Style_Setting.Enabled = False

        'グリッド初期化(Clear)
        Style_Setting.RowCount = 0

        '選択項目数
        m = 0
        ' The count uses the same Visible And Selected test as the filling loop below, so the rows
        ' created match the rows filled.
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If (GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Selected) Then
                m = m + 1
            End If
        Next i

        'Ref数
        n = 0
        ' Example: if only slots 2 and 5 have SokuteiNum > 0, then n = 2, num(1) = 2 and num(2) =
        ' 5.
        For j = 0 To 9
            If WGD.GLB_WaveMCRef(j).SokuteiNum > 0 Then
                n = n + 1
                num(n) = j
            End If
        Next j

        '観測・リファレンスの行 項目数 * (1 + Ｒef数)
        '+1 は観測
        Style_Setting.RowCount = m * (n + 1)

        Dim m_num As Integer = 0
        ' When the grid is hidden the rows above are created but left empty. When it is visible,
        ' the display column is replaced on every call.
        If Style_Setting.Visible AndAlso m > 0 Then
            '表示列をチェックボックス列に置き換える
            Dim colName As String = rm.GetString("FrmGraphSelect_FrmGraph_Display").ToString
            Dim chkColumn As New DataGridViewCheckBoxColumn
            chkColumn.DataPropertyName = colName
            Dim colWidth As Int32 = Style_Setting.Columns(colName).Width
            Style_Setting.Columns(colName).Visible = False
            Style_Setting.Columns.Insert(Style_Setting.Columns(colName).Index, chkColumn)
            Style_Setting.Columns.Remove(colName)
            chkColumn.Name = colName
            Style_Setting.Columns(colName).Width = colWidth

            For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If (GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Selected) Then
                    For k = 0 To n

                        ' Every block labels its row with the item's short name, so one item shows
                        ' the same header in the observed and reference blocks.
                        Style_Setting.Rows(m_num + m * k).HeaderCell.Value = GLB_GrpMsrItm(i).ShortName
                        '行名設定
                        If k = 0 Then   '観測Data;
                            ' Observed defaults: check value 0, white colour and a plain text cell
                            ' in column 3, which shows no line image. These stay unless the search
                            ' below finds a matching signal.
                            Style_Setting.Rows(m_num + m * k).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Obsrv").ToString
                            Style_Setting.Rows(m_num + m * k).Cells(1).Value = 0
                            Style_Setting.Rows(m_num + m * k).Cells(2).Style.BackColor = Color.White
                            Dim dataGridViewCell2 As DataGridViewCell = New DataGridViewTextBoxCell()
                            Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell2
                            If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it

                            ' Read-only until the signal search finishes; the final state is set
                            ' after that loop.
                            Style_Setting.Rows(m_num + m * k).Cells(1).ReadOnly = True

                            'グリッドMeasウザーデータ
                            StyleGridWgdInfo(m_num + m * k).fKansoku = True
                            ' Index stays -1 when no MesNo entry equals the item's signal number.
                            StyleGridWgdInfo(m_num + m * k).RefNo = -1
                            StyleGridWgdInfo(m_num + m * k).Index = -1
                            StyleGridWgdInfo(m_num + m * k).fDataValid = False

                            Dim fDataValid As Boolean = False
                            Dim fMesReq As Boolean = False

                            ' Searches the observed measurement numbers for this item's ShingouNo.
                            ' The first match is used and ends the search.
                            For j = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                                If (WGD.GLB_WaveMC.MesNo(j) = GLB_GrpMsrItm(i).ShingouNo) Then
                                    fDataValid = WGD.WGDAT(j).DataValid
                                    fMesReq = WGD.GLB_WaveMC.MesReq(j)
                                    '信号が存在する場合
                                    If (fDataValid Or fMesReq) Then
                                        If fDataValid = True Then
                                            Style_Setting.Rows(m_num + m * k).Cells(1).Value = CBool(WGD.WGDAT(j).ChkDsp)
                                        End If
                                        Style_Setting.Rows(m_num + m * k).Cells(2).Style.BackColor = ColorTranslator.FromOle(WGD.WGDAT(j).ColPlot)
                                        Dim dataGridViewCell As DataGridViewCell = New DataGridViewImageCell

                                        Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell
                                        If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it

                                        ' Thick = 0 shows the ImgSenHoSo image; any other
                                        ' thickness shows ImgSenFuTo.
                                        If WGD.WGDAT(j).Thick = 0 Then
                                            Style_Setting.Item(3, m_num + m * k).Value = ImgSenHoSo.Image
                                        Else
                                            Style_Setting.Item(3, m_num + m * k).Value = ImgSenFuTo.Image
                                        End If

                                        '信号が存在しない場合
                                    Else
                                        Dim dataGridViewCell As DataGridViewCell = New DataGridViewTextBoxCell
                                        Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell
                                        If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it
                                    End If

                                    StyleGridWgdInfo(m_num + m * k).fKansoku = True
                                    StyleGridWgdInfo(m_num + m * k).RefNo = -1
                                    StyleGridWgdInfo(m_num + m * k).Index = j
                                    StyleGridWgdInfo(m_num + m * k).fDataValid = fDataValid

                                    Exit For
                                End If
                            Next j
                            ' The check cell is editable only when both MnuDsp and the matched
                            ' slot's DataValid are set. fDataValid stays False when no slot
                            ' matched, so such rows stay read-only.
                            Style_Setting.Rows(m_num + m * k).Cells(1).ReadOnly = (GLB_GrpMsrItm(i).MnuDsp And fDataValid) = 0
                        Else 'Ref
                            '行名設定
                            Style_Setting.Rows(m_num + m * k).Cells(0).Value = rm.GetString("FrmGraphSelect_FrmGraph_Ref").ToString + CStr(num(k) + 1)
                            Style_Setting.Rows(m_num + m * k).Cells(1).Value = 0
                            Style_Setting.Rows(m_num + m * k).Cells(2).Style.BackColor = Color.White
                            Dim dataGridViewCell2 As DataGridViewCell = New DataGridViewTextBoxCell()
                            Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell2
                            If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it

                            Style_Setting.Rows(m_num + m * k).Cells(1).ReadOnly = True

                            'グリッドMeasウザーデータ
                            StyleGridWgdInfo(m_num + m * k).fKansoku = False
                            ' Before a match RefNo holds k - 1. A successful match overwrites it
                            ' with the slot number num(k).
                            StyleGridWgdInfo(m_num + m * k).RefNo = k - 1
                            StyleGridWgdInfo(m_num + m * k).Index = -1
                            StyleGridWgdInfo(m_num + m * k).fDataValid = False

                            Dim fDataValid As Boolean = False
                            Dim fMesReq As Boolean = False

                            ' Same search as the observed case, against reference slot num(k) and
                            ' its WGDATRef(num(k), j) entries.
                            For j = LBound(WGD.GLB_WaveMCRef(num(k)).MesNo) To UBound(WGD.GLB_WaveMCRef(num(k)).MesNo)
                                If (WGD.GLB_WaveMCRef(num(k)).MesNo(j) = GLB_GrpMsrItm(i).ShingouNo) Then
                                    fDataValid = WGD.WGDATRef(num(k), j).DataValid
                                    fMesReq = WGD.GLB_WaveMCRef(num(k)).MesReq(j)
                                    '信号が存在する場合
                                    If (fDataValid Or fMesReq) Then
                                        If (fDataValid = True) Then
                                            Style_Setting.Rows(m_num + m * k).Cells(1).Value = CBool(WGD.WGDATRef(num(k), j).ChkDsp)
                                        End If
                                        Style_Setting.Rows(m_num + m * k).Cells(2).Style.BackColor = ColorTranslator.FromOle(WGD.WGDATRef(num(k), j).ColPlot)
                                        Dim dataGridViewCell As DataGridViewCell = New DataGridViewImageCell

                                        Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell
                                        If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it

                                        If WGD.WGDATRef(num(k), j).Thick = 0 Then
                                            Style_Setting.Item(3, m_num + m * k).Value = ImgSenHoSo.Image
                                        Else
                                            Style_Setting.Item(3, m_num + m * k).Value = ImgSenFuTo.Image
                                        End If

                                    Else
                                        Dim dataGridViewCell As DataGridViewCell = New DataGridViewTextBoxCell
                                        Style_Setting.Rows(m_num + m * k).Cells(3) = dataGridViewCell
                                        If Style_Setting.Rows(m_num + m * k).Cells.Count > Style_Setting.ColumnCount Then Style_Setting.Rows(m_num + m * k).Cells.RemoveAt(4) ' Mono inserts the cell rather than replacing it
                                    End If

                                    StyleGridWgdInfo(m_num + m * k).fKansoku = False
                                    StyleGridWgdInfo(m_num + m * k).RefNo = num(k)
                                    StyleGridWgdInfo(m_num + m * k).Index = j
                                    StyleGridWgdInfo(m_num + m * k).fDataValid = fDataValid

                                    Exit For
                                End If
                            Next j
                            Style_Setting.Rows(m_num + m * k).Cells(1).ReadOnly = (GLB_GrpMsrItm(i).MnuDsp And fDataValid) = 0
                        End If
                    Next k
                    ' m_num advances only for included items, which keeps each item's position the
                    ' same in every block.
                    m_num = m_num + 1
                End If
            Next i
        End If

        ' Only when the form is active and rows exist does focus move to the first row, ending in
        ' column 0.
        If FrmGraphActive Then
            If Style_Setting.Rows.Count > 0 Then
                Style_Setting.CurrentCell = Style_Setting.Item(1, 0)
                Style_Setting.CurrentCell = Style_Setting.Item(0, 0)
            End If
        End If

        Style_Setting.Enabled = True


    End Sub


#End Region


#Region "コンボボックス ロード"

    ''' <summary>
    ''' Adds the Cmnt texts of row Typ from index 0 until the first empty Cmnt; entries after a gap
    ''' are never listed. Existing items are not cleared first.
    ''' </summary>
    Private Sub LoadCmb(ByRef Cmb As Object, ByRef Typ As Int16)
        Dim idx As Int16

        For idx = 0 To 100
            If GLB_HakeiCmb(Typ, idx).Cmnt = "" Then
                Exit For
            End If
            Cmb.Items.Add(GLB_HakeiCmb(Typ, idx).Cmnt)
        Next
    End Sub

#End Region

#Region "コンボボックス Index取得(ByValue)"

    ''' <summary>
    ''' Returns the first index from 0 to 100 whose Cmnt equals Value, or -1 when none does.
    ''' </summary>
    Private Function GetCmbValue2Index(ByRef Typ As Int16, ByRef Value As String) As Int16
        Dim i As Int16
        Dim id As Int16 = -1

        For i = 0 To 100
            If GLB_HakeiCmb(Typ, i).Cmnt = Value Then
                id = i
                Exit For
            End If
        Next

        Return id
    End Function

#End Region

#Region "コンボボックス ValueAttributeName取得(ByIndex)"

    ''' <summary>
    ''' Only the second dimension is checked; Typ is used as given. An out-of-range Index, such as
    ''' the -1 that GetCmbValue2Index returns for no match, gives "".
    ''' </summary>
    Private Function GetCmbIndex2Value(ByRef Typ As Int16, ByRef Index As Int16) As String
        Dim str As String

        If LBound(GLB_HakeiCmb, 2) <= Index And UBound(GLB_HakeiCmb, 2) >= Index Then
            str = GLB_HakeiCmb(Typ, Index).Cmnt
        Else
            str = ""
        End If

        Return str
    End Function

#End Region

#Region "コンボボックス ロード"

    ''' <summary>
    ''' Each filter uses -1 for any value, 0 for False and any other number for True. For every
    ''' listed item, the item's GLB_GrpMsrItm index is stored at the item's combo position in
    ''' CmbGrpMsrItmIndex(CmbNo, position).
    ''' </summary>
    Private Sub LoadCmbGrpMsrItm(ByRef Cmb As Object, _
                                 ByRef CmbNo As Int16, _
                                 Optional ByVal Visible As Int16 = -1, _
                                 Optional ByVal Selected As Int16 = -1, _
                                 Optional ByVal Syurui As GrpMsrItmSyurui = -1)
        Dim idx As Int32
        Dim Ref As TypeDefMsrItm
        Dim InvCngVerFlg As Boolean
        Dim SaveInvCngVerFlg As Int32

        ' Only combo 0 consults ChkInvCngVerFlg. When it is true, Visible and Syurui come from
        ' GetMsrItm, while Selected and ShortName still come from GLB_GrpMsrItm.
        If CmbNo = 0 Then
            InvCngVerFlg = ChkInvCngVerFlg()
        Else

            InvCngVerFlg = False
        End If

        SaveInvCngVerFlg = 0

        Cmb.Items.Clear()

        For idx = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If InvCngVerFlg Then
                Ref = GetMsrItm(idx, SaveInvCngVerFlg)
                ' With a filter of -1, IIf yields the item's own value, so that comparison always
                ' passes. Example: Visible = 1, Selected = -1 and Syurui = -1 list every visible
                ' item whatever its selection.
                If ((Ref.Visible = IIf(Visible = -1, Ref.Visible, IIf(Visible = 0, False, True))) And _
                    (GLB_GrpMsrItm(idx).Selected = IIf(Selected = -1, GLB_GrpMsrItm(idx).Selected, IIf(Selected = 0, False, True))) And _
                    (Ref.Syurui = IIf(Syurui = -1, Ref.Syurui, Syurui))) Then
                    Cmb.Items.Add(GLB_GrpMsrItm(idx).ShortName)
                    CmbGrpMsrItmIndex(CmbNo, Cmb.Items.Count - 1) = idx
                End If
            Else
                If ((GLB_GrpMsrItm(idx).Visible = IIf(Visible = -1, GLB_GrpMsrItm(idx).Visible, IIf(Visible = 0, False, True))) And _
                    (GLB_GrpMsrItm(idx).Selected = IIf(Selected = -1, GLB_GrpMsrItm(idx).Selected, IIf(Selected = 0, False, True))) And _
                    (GLB_GrpMsrItm(idx).Syurui = IIf(Syurui = -1, GLB_GrpMsrItm(idx).Syurui, Syurui))) Then
                    Cmb.Items.Add(GLB_GrpMsrItm(idx).ShortName)
                    CmbGrpMsrItmIndex(CmbNo, Cmb.Items.Count - 1) = idx
                End If
            End If
        Next

        ' Stores the last combo position, not the count: three items give 2, and an empty combo
        ' gives -1.
        CmbGrpMsrItmIndexCount(CmbNo) = Cmb.Items.Count - 1

    End Sub

#End Region

#Region "コンボボックス 名称 → 名称Index取得(ByValue)"

    ''' <summary>
    ''' Returns the GLB_GrpMsrItm index of the first item whose short name matches, not its combo
    ''' position, or -1 when none matches.
    ''' </summary>
    Private Function GetCmbGrpMsrItmValue2Index(ByRef Value As String) As Int16
        Dim idx As Int16
        Dim num As Int16 = -1

        For idx = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(idx).ShortName = Value Then
                num = idx
                Exit For
            End If
        Next

        Return num
    End Function

#End Region

#Region "コンボボックス 名称 → データNO取得(ByValue)"

    ''' <summary>
    ''' An empty Value selects the trigger A object. Otherwise the result is the signal number of
    ''' the first item with that short name, or -1 when none matches.
    ''' </summary>
    Private Function GetCmbGrpMsrItmValue2No(ByRef Value As String) As Int16
        Dim idx As Int16
        Dim num As Int16 = -1

        If Value = vbNullString Then  '空値ならトリガ指定
            num = GLB_WaveMC.triger_object_A
        Else
            For idx = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(idx).ShortName = Value Then
                    num = GLB_GrpMsrItm(idx).ShingouNo
                    Exit For
                End If
            Next
        End If

        Return num
    End Function

#End Region

#Region "コンボボックス 名称 → データNO取得(ByValue/トリガ)" 
    ''' <summary>
    ''' An empty Value picks trigger A or trigger B by the flag. Any other value is resolved by
    ''' GetCmbGrpMsrItmValue2No.
    ''' </summary>
    Private Function GetCmbGrpMsrItmValue2NoCond(ByRef Value As String, ByVal trigerA As Boolean) As Int16
        Dim num As Int16 = -1

        If Value = vbNullString Then  '空値ならトリガ指定
            If trigerA Then
                num = GLB_WaveMC.triger_object_A
            Else
                num = GLB_WaveMC.triger_object_B
            End If
        Else
            num = Me.GetCmbGrpMsrItmValue2No(Value)
        End If

        Return num
    End Function
#End Region

#Region "コンボボックス データNO → 名称取得(ByIndex)"

    ''' <summary>
    ''' Searches only the items listed in combo 0, positions 0 to CmbGrpMsrItmIndexCount(0). Returns
    ''' "" when no item has this signal number or when the first item that has it is not visible.
    ''' </summary>
    Private Function GetCmbGrpMsrItmNo2Value(ByRef No As Int16) As String
        Dim idx As Int32
        Dim i As Int32
        Dim str As String = ""

        For i = 0 To Me.CmbGrpMsrItmIndexCount(0)
            idx = CmbGrpMsrItmIndex(0, i)
            If GLB_GrpMsrItm(idx).ShingouNo = No Then
                If GLB_GrpMsrItm(idx).Visible = False Then
                    Exit For
                End If
                str = GLB_GrpMsrItm(idx).ShortName
                Exit For
            End If
        Next

        Return str
    End Function

#End Region

#Region "コンボボックス データNO → インデックス取得(ByIndex)"

    ''' <summary>
    ''' Returns the GLB_GrpMsrItm index of the first combo-0 item with this signal number. A miss
    ''' returns 0, which looks the same as a match on item 0.
    ''' </summary>
    Private Function GetCmbGrpMsrItmNo2Index(ByRef No As Int16) As Int16
        Dim idx As Int32
        Dim i As Int32
        Dim ret_idx As Int16 = 0

        For i = 0 To Me.CmbGrpMsrItmIndexCount(0)
            idx = CmbGrpMsrItmIndex(0, i)
            If GLB_GrpMsrItm(idx).ShingouNo = No Then
                ret_idx = idx
                Exit For
            End If
        Next

        Return ret_idx
    End Function
#End Region


#Region "コンボボックス ロード"

    ''' <summary>
    ''' Items use the form No(Name). GetCmbErrNo2Value builds the same form, so its result matches
    ''' an item text; for example, No 12 with name X gives "12(X)".
    ''' </summary>
    Private Sub LoadCmbErr(ByRef Cmb As Object)
        Dim i As Int32

        For i = 0 To GLB_ErrorExplanationMain.Length - 1
            Cmb.Items.Add(GLB_ErrorExplanationMain(i).No.ToString + "(" + GLB_ErrorExplanationMain(i).Name + ")")
        Next

    End Sub

#End Region

#Region "コンボボックス Index取得(ByValue)"

    ''' <summary>
    ''' Returns the display text of the first entry with this number, or "" when no entry has it.
    ''' </summary>
    Private Function GetCmbErrNo2Value(ByRef No As Int32) As String
        Dim i As Int16
        Dim str As String = ""

        For i = 0 To GLB_ErrorExplanationMain.Length - 1
            If GLB_ErrorExplanationMain(i).No = No Then
                str = GLB_ErrorExplanationMain(i).No.ToString + "(" + GLB_ErrorExplanationMain(i).Name + ")"
                Exit For
            End If
        Next

        Return str
    End Function

#End Region

#Region "コンボボックス ロード"

    ''' <summary>
    ''' Warning numbers are shown through UTY_Hex2 in the same No(Name) form that
    ''' GetCmbWarningNo2Value builds.
    ''' </summary>
    Private Sub LoadCmbWarning(ByRef Cmb As Object)
        Dim i As Int16

        For i = 0 To GLB_WarningExplanation.Length - 1
            Cmb.Items.Add(UTY_Hex2(GLB_WarningExplanation(i).No) + "(" + GLB_WarningExplanation(i).Name + ")")
        Next
    End Sub

#End Region

#Region "コンボボックス Index取得(ByValue)"

    Private Function GetCmbWarningNo2Value(ByRef No As Int32) As String
        Dim i As Int16
        Dim str As String = ""

        For i = 0 To GLB_WarningExplanation.Length - 1
            If GLB_WarningExplanation(i).No = No Then
                str = UTY_Hex2(GLB_WarningExplanation(i).No) + "(" + GLB_WarningExplanation(i).Name + ")"
                Exit For
            End If
        Next

        Return str
    End Function

#End Region


#Region "ボタン ロード"
    ''' <summary>
    ''' Each button's current Text is taken as a file name and saved in GLB_OmakaseBtn. When that
    ''' file's comment loads, the Tag keeps the file name and the Text shows the comment's first
    ''' entry, or the file name if that entry is empty; otherwise the button gets the default for
    ''' Typ.
    ''' </summary>
    Private Sub LoadOmakaseButton(ByRef Typ As Int16)

        Dim Idx As Int32
        Dim BName As String
        ' Layout is suspended while button texts change and resumed afterwards.
        Me.SuspendLayout()

        Idx = UBound(OmakaseButton)

        GLB_OmakaseBtnCount = UBound(OmakaseButton) + 1
        ReDim GLB_OmakaseBtn(Idx)


        For i As Int32 = 0 To Idx
            GLB_OmakaseBtn(i) = OmakaseButton(i).Text
            BName = ""
            If GetFileComment(GLB_OmakaseBtn(i), BName) Then
                If BName = "" Then BName = GLB_OmakaseBtn(i)
                OmakaseButton(i).Tag = GLB_OmakaseBtn(i)
                OmakaseButton(i).Text = BName
            Else
                DefaultOmakaseButton(Typ, i)
            End If
        Next

        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' The loader is chosen by the last five characters, compared case-sensitively, so "a.wgd6"
    ''' uses FIL_LoadWaveDataComment and any other ending fails. On success the name is
    ''' GLB_Comment(1, 0), read before the backed-up comments are restored.
    ''' </summary>
    Private Function GetFileComment(ByRef FName As String, ByRef BName As String) As Boolean
        Dim Sts As Boolean
        Dim Ext As String
        Dim RtnVal As Boolean
        Sts = False

        Call ShelterParaComment(GLB_Comment, GLB_Comment_Back)
        Ext = Strings.Right(FName, 5)
        If Ext = ".wgc5" Or Ext = ".wgc6" Then
            RtnVal = FIL_LoadWaveCondComment(FName, False)
        ElseIf Ext = ".wgd5" Or Ext = ".wgd6" Then
            RtnVal = FIL_LoadWaveDataComment(FName, False)
        ElseIf Ext = ".wgp5" Or Ext = ".wgp6" Then
            RtnVal = FIL_LoadWaveDataParaComment(FName, False)
        Else
            RtnVal = False
        End If
        If RtnVal = True Then
            BName = GLB_Comment(1, 0)
            Sts = True
        End If
        Call ShelterParaComment(GLB_Comment_Back, GLB_Comment)
        GetFileComment = Sts

    End Function
    ''' <summary>
    ''' Copies the 7 by 20 block (0..6, 0..19) from FromData to ToData and blanks FromData. Arrays
    ''' are reference types, so the caller's arrays change even though they are passed ByVal.
    ''' Calling it again with the arguments reversed restores the data and clears the backup.
    ''' </summary>
    Private Sub ShelterParaComment(ByVal FromData(,) As String, ByVal ToData(,) As String)
        Dim iI As Int16


        For iI = 0 To 6
            For iJ = 0 To 19
                ToData(iI, iJ) = FromData(iI, iJ)
                FromData(iI, iJ) = vbNullString
            Next
        Next
    End Sub
    ''' <summary>
    ''' A default entry needs both Name and Cmnt. Cmnt is the file path, resolved by
    ''' UTY_AppFullPath, and Name is the label; if either is empty, nothing is loaded and the button
    ''' shows the not-set text.
    ''' </summary>
    Private Sub DefaultOmakaseButton(ByRef Typ As Int16, ByRef Index As Int32)
        Dim oFName, BName As String

        If GLB_HakeiButton(Typ, Index).Name = "" Or GLB_HakeiButton(Typ, Index).Cmnt = "" Then
            oFName = "" : BName = ""
        Else
            oFName = UTY_AppFullPath(GLB_HakeiButton(Typ, Index).Cmnt)
            BName = GLB_HakeiButton(Typ, Index).Name
        End If
        RegistOmakaseButton(Index, oFName, BName)
    End Sub
    ''' <summary>
    ''' Loads oFName, writes the label into comment row 1 and saves the result under the button's
    ''' original file name DspName. A given BName is pushed in at entry 0, shifting entries down so
    ''' entry 19 is lost. Otherwise an existing first comment stays as the label and the source file
    ''' name is inserted at entry 1; with no comment, the file name becomes the label.
    ''' </summary>
    Private Sub RegistOmakaseButton(ByRef Index As Int32, ByRef oFName As String, ByRef BName As String)
        Dim Sts As Boolean
        Dim DspName As String

        Sts = False
        DspName = GLB_OmakaseBtn(Index)
        If oFName <> "" Then
            Call ShelterParaComment(GLB_Comment, GLB_Comment_Back)
            Sts = LoadOmakaseFile(oFName)
            If Sts Then
                If BName <> "" Then
                    For iI = 19 To 1 Step -1
                        GLB_Comment(1, iI) = GLB_Comment(1, iI - 1)
                    Next
                    GLB_Comment(1, 0) = BName
                Else
                    If GLB_Comment(1, 0) <> "" Then
                        BName = GLB_Comment(1, 0)
                        For iI = 19 To 2 Step -1
                            GLB_Comment(1, iI) = GLB_Comment(1, iI - 1)
                        Next
                        GLB_Comment(1, 1) = System.IO.Path.GetFileName(oFName)
                    Else
                        BName = System.IO.Path.GetFileName(oFName)
                        GLB_Comment(1, 0) = BName
                    End If
                End If
                Sts = SaveOmakaseFile(DspName)

            End If
            Call ShelterParaComment(GLB_Comment_Back, GLB_Comment)
        End If
        ' Any failure to load or save leaves the Tag empty and shows the localized not-set text.
        If Sts = False Then
            DspName = ""
            BName = rm.GetString("FrmGraph_OmakaseButton_NotSet")
        End If
        OmakaseButton(Index).Tag = DspName
        OmakaseButton(Index).Text = BName

    End Sub
    ''' <summary>
    ''' Clears every WGDAT slot first, so a failed load leaves the slots cleared. Success means the
    ''' text returned by OmakaseYomiKomi contains "cond"; the sample unit and sample time are then
    ''' overridden only by positive global values.
    ''' </summary>
    Private Function LoadOmakaseFile(ByRef FName As String) As Boolean
        Dim Sts As Boolean

        Sts = False
        '画面を初期化する（信号をクリアする）
        For wkI = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            WGD.WGD_Init(WGD.WGDAT(wkI))
        Next
        '画面へ読み込む項目
        If InStr(OmakaseYomiKomi(FName), "cond") <> 0 Then
            Sts = True
            If GLB_SampleUnit > 0 Then WGD.GLB_WaveMC.sample_unit = GLB_SampleUnit
            If CsvReadSldValue > 0 Then WGD.GLB_WaveMC.sample_time = CsvReadSldValue
        End If

        LoadOmakaseFile = Sts

    End Function

#End Region

End Class
End Namespace
