' Builds the parameter setting table and the theme and tree controls of FrmPara from the global
' GLB_TreeView rows, where column 0 marks each row as a theme (T) or a data row (N or D).
' CSV_GetData flattens those rows once into GLB_SetItem(theme, column, row) and adds parameter
' details looked up in GLB_ParaMenu. SetCmb lists the themes in cmbTheme, and SetNode then builds
' a three-level tree for the selected theme, so SetCmb must run first. Selecting a tree node runs
' the AfterSelect handler, which rebuilds the grid and selects its first row. StopFlg stops that
' handler from running again while it is already running.
Imports ClsCom
Imports Gantry

Namespace Project1
Partial Friend Class FrmPara
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when the tree selection changes. This includes the selection that SetNode sets, because
    ''' setting SelectedNode raises AfterSelect.
    ''' </summary>
    Private Sub trvFile_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvFile.AfterSelect
        If StopFlg Then Exit Sub
        Dim i As Integer

        ' Set before the grid is rebuilt, so that any re-entry of this handler during the rebuild
        ' returns at once.
        StopFlg = True

        'Parameter一括設定リスト作成
        GetGridData(True, False, -1)

        'グリッドデータがない場合は抜ける
        If dvgData.RowCount = 0 Then
            ' The flag must be cleared on this early exit too, or every later tree selection would
            ' be ignored.
            StopFlg = False
            Exit Sub
        End If

        'リストの最上位、データ記録番号1を選択状態とする
        For i = 0 To dvgData.RowCount - 1
            ' Clears every row first so that only row 0 ends up selected.
            dvgData.Rows(i).Selected = False
        Next
        dvgData.Rows(0).Selected = True
        dvgData.Refresh()

        'フォーカス設定
        trvFile.Focus()
        ' Cleared last, after focus is back on the tree.
        StopFlg = False
    End Sub
    '*********************************************************************************
    '機能      :Tree項目データ作成
    '*********************************************************************************
    Private Function CSV_GetData() As Boolean
        ' Z indexes themes, X indexes columns and Y indexes GLB_TreeView rows. Data counts the
        ' extra parameter columns filled for a D row.
        Dim ti_SetCsv_X As Integer
        Dim ti_SetCsv_Y As Integer
        Dim ti_SetCsv_Z As Integer
        Dim ti_SetCsv_Data As Integer

        Dim ti_SetCsv_GLB_SetItemZCount As Integer
        Dim ti_SetCsv_GLB_SetItemYCount As Integer

        ' Work is the next GLB_SetItem row and counts N and D rows across all themes. Work3 is the
        ' current theme index. Work4 and Work5 are the GLB_ParaMenu indices. Work6 stays -1 until
        ' that lookup succeeds.
        Dim ti_SetCsv_Work As Integer
        Dim ti_SetCsv_Work3 As Integer
        Dim ti_SetCsv_Work4 As Integer
        Dim ti_SetCsv_Work5 As Integer
        Dim ti_SetCsv_Work6 As Integer

        Dim ts_mes As String

        ' The function ends True both after a rebuild and when the rebuild is skipped.
        CSV_GetData = False

        ' The table is built only while LoadF.ParameterTree is False. It is set True at the end,
        ' so later calls skip the work.
        If LoadF.ParameterTree = False Then


            '読み込み開始を表示-----------------------------------------------------------------------------------start
            ts_mes = rm.GetString("FrmPara_FrmPara_TreeCsv_Select").ToString
            Panaterm.UpdStatFix(ts_mes)

            'ＣＳＶ内容をもとにＴｒｅｅ項目数の算出---------------------------------------------------------------start
            'Ｔ、Ｎ、Ｄ項目の数を入れる
            ti_SetCsv_GLB_SetItemZCount = -1
            ' Both counters start at -1, so they end as highest indexes, which matches ReDim's
            ' inclusive bounds. For example, 2 T rows and 5 N or D rows give 1 and 4.
            ti_SetCsv_GLB_SetItemYCount = -1

            For ti_SetCsv_Y = 0 To GLB_TreeViewYCount - 1
                Select Case (GLB_TreeView(0, ti_SetCsv_Y))
                    Case "T"
                        ti_SetCsv_GLB_SetItemZCount = ti_SetCsv_GLB_SetItemZCount + 1
                    Case "N"
                        ti_SetCsv_GLB_SetItemYCount = ti_SetCsv_GLB_SetItemYCount + 1
                    Case "D"
                        ti_SetCsv_GLB_SetItemYCount = ti_SetCsv_GLB_SetItemYCount + 1
                    Case Else
                End Select
            Next

            'Ｔｒｅｅ項目の最大カウント値を設定（Tree項目の数))
            GLB_SetItemXCount = GLB_TreeViewXCount - 2 + (GLB_TreeParameterXCount - 2)
            ' Tree row columns come first, then parameter columns. For example, GLB_TreeViewXCount
            ' 8 and GLB_TreeParameterXCount 9 give 6 + 7 = 13, so columns 1 to 6 come from the
            ' tree row and columns 7 to 13 from GLB_ParaMenu.
            GLB_SetItemYCount = ti_SetCsv_GLB_SetItemYCount
            GLB_SetItemZCount = ti_SetCsv_GLB_SetItemZCount
            ti_SetCsv_Work = 0
            ' The first T row raises Work3 to 0. The table must therefore open with a T row, since
            ' an N or D row before it would index theme -1.
            ti_SetCsv_Work3 = -1
            '------------------------------------

            ReDim GLB_SetItem(GLB_SetItemZCount, GLB_SetItemXCount, GLB_SetItemYCount)
            For ti_SetCsv_Y = 0 To GLB_TreeViewYCount - 1

                '文字列配列をクリアにする。（追加対策）
                If ti_SetCsv_Work <= GLB_SetItemYCount Then
                    ' Row Work is blanked in every theme's slice before any theme writes to it.
                    ' Rows that belong to other themes stay empty strings in this theme's slice.
                    For ti_SetCsv_Z = 0 To GLB_SetItemZCount
                        For ti_SetCsv_X = 0 To GLB_SetItemXCount
                            GLB_SetItem(ti_SetCsv_Z, ti_SetCsv_X, ti_SetCsv_Work) = ""
                        Next
                    Next
                End If

                Select Case (GLB_TreeView(0, ti_SetCsv_Y))
                    Case "T"
                        ti_SetCsv_Work3 = ti_SetCsv_Work3 + 1

                    Case "N"

                        '１データ毎に処理
                        For ti_SetCsv_Z = 0 To GLB_SetItemXCount

                            ' Column 0 keeps the row type letter. Columns 1 onward copy
                            ' GLB_TreeView(column + 1), so tree column 1 is skipped. Columns past
                            ' the tree range stay blank for N rows.
                            Select Case True
                                Case ti_SetCsv_Z > (GLB_TreeViewXCount - 2)
                                    'tree_parameter分追加
                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = ""
                                Case ti_SetCsv_Z > 0
                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_TreeView(ti_SetCsv_Z + 1, ti_SetCsv_Y)
                                Case ti_SetCsv_Z = 0
                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_TreeView(ti_SetCsv_Z, ti_SetCsv_Y)
                            End Select
                        Next

                        ' The row counter moves on only for N and D rows, never for T rows.
                        ti_SetCsv_Work = ti_SetCsv_Work + 1

                    Case "D"
                        'Treeから
                        ti_SetCsv_Data = 0

                        For ti_SetCsv_Z = 0 To GLB_SetItemXCount

                            Select Case True
                                Case ti_SetCsv_Z > (GLB_TreeViewXCount - 2)
                                    'tree_parameter分追加
                                    ti_SetCsv_Work6 = -1
                                    ' GLB_TreeView columns 5 and 6 give the GLB_ParaMenu indices.
                                    ' Both must be numeric and lie within 0 to 76 and 0 to &H100,
                                    ' or the entry at (0, 0) is used instead.
                                    If IsNumeric(GLB_TreeView(5, ti_SetCsv_Y)) And IsNumeric(GLB_TreeView(6, ti_SetCsv_Y)) Then
                                        ti_SetCsv_Work4 = CInt(GLB_TreeView(5, ti_SetCsv_Y))
                                        ti_SetCsv_Work5 = CInt(GLB_TreeView(6, ti_SetCsv_Y))

                                        If ti_SetCsv_Work4 >= 0 And ti_SetCsv_Work4 <= 76 And ti_SetCsv_Work5 >= 0 And ti_SetCsv_Work5 <= &H100 Then
                                            ' Data chooses the field for each extra column: 0
                                            ' name, 1 upper limit, 2 lower limit, 3 initial value,
                                            ' 4 attribute, 5 attribute type, 6 message. Any extra
                                            ' column past 6 keeps the blank written by the row
                                            ' clearing.
                                            Select Case ti_SetCsv_Data
                                                Case 0
                                                    '名称
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                Name
                                                Case 1
                                                    '上限
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                max_data)
                                                Case 2
                                                    '下限
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                min_data)
                                                Case 3
                                                    '初期値
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                default_date)
                                                Case 4
                                                    '属性
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                Attrib)
                                                Case 5
                                                    '属性種類０or１
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                Type)
                                                Case 6
                                                    'メッセージ
                                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_ParaMenu(ti_SetCsv_Work4, ti_SetCsv_Work5). _
                                                                                                                Message
                                            End Select
                                            ti_SetCsv_Work6 = 0
                                        End If
                                    End If

                                    ' Work6 is still -1 when the indices were missing, not numeric
                                    ' or out of range. The same fields are then taken from
                                    ' GLB_ParaMenu(0, 0).
                                    If ti_SetCsv_Work6 = -1 Then

                                        '番号範囲が異なる場合
                                        Select Case ti_SetCsv_Data
                                            Case 0
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_ParaMenu(0, 0).Name

                                            Case 1
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(0, 0).max_data)

                                            Case 2
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(0, 0).min_data)

                                            Case 3
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(0, 0).default_date)

                                            Case 4
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(0, 0).Attrib)

                                            Case 5
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = CStr(GLB_ParaMenu(0, 0).Type)

                                            Case 6
                                                GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_ParaMenu(0, 0).Message
                                            Case Else
                                        End Select

                                    End If

                                    ' This advances once per extra column, whether the lookup
                                    ' succeeded or fell back.
                                    ti_SetCsv_Data = ti_SetCsv_Data + 1

                                Case ti_SetCsv_Z > 0
                                    ' Columns 1 to GLB_TreeViewXCount - 2 copy the tree row
                                    ' shifted by one, as for N rows.
                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_TreeView(ti_SetCsv_Z + 1, ti_SetCsv_Y)
                                Case ti_SetCsv_Z = 0
                                    GLB_SetItem(ti_SetCsv_Work3, ti_SetCsv_Z, ti_SetCsv_Work) = GLB_TreeView(ti_SetCsv_Z, ti_SetCsv_Y)
                            End Select
                        Next

                        ti_SetCsv_Work = ti_SetCsv_Work + 1
                    Case Else
                End Select


                ' The progress bar updates on every 20th row. For example, 100 rows update it at
                ' 0, 20, 40, 60 and 80 against a maximum of 99.
                If ti_SetCsv_Y Mod 20 = 0 Then Panaterm.UpdPbarFix(CShort(ti_SetCsv_Y), CShort(GLB_TreeViewYCount - 1))

                ' Called once for each GLB_TreeView row.
                GLB_SelretiaDoEvents()
            Next


            '処理完了を表示
            Panaterm.UpdStat("")
            Panaterm.UpdPbar(0, 1)

            LoadF.ParameterTree = True

        End If
        CSV_GetData = True
    End Function


    '*********************************************************************************
    '機能      :テーマ選択コンボボックス設定
    '*********************************************************************************
    Private Function SetCmb(Optional ByVal p_Kubun As Integer = 0) As Boolean
        Dim wintIndex As Integer

        ' Themes are added in table order, so a combo index equals the theme index that
        ' CSV_GetData and SetNode count from T rows.
        cmbTheme.Items.Clear()

        For wintIndex = 0 To GLB_TreeViewYCount - 1
            '---------
            If GLB_TreeView(0, wintIndex) = "T" Then
                ' Column 1 of a T row holds the text shown for the theme.
                cmbTheme.Items.Add(GLB_TreeView(1, wintIndex))
            End If
        Next

        ' p_Kubun must be below the number of T rows, or -1 for no selection. Otherwise setting
        ' SelectedIndex throws.
        cmbTheme.SelectedIndex = p_Kubun
    End Function


    ''' <summary>
    ''' Builds the tree only from the N rows of the theme selected in cmbTheme. GLB_TreeView columns
    ''' 2, 3 and 4 hold the top (F0), middle (F1) and bottom (F2) levels. D rows and rows with all
    ''' three blank add nothing.
    ''' </summary>
    Private Function SetNode() As Boolean
        Dim wintIndex As Integer
        ' wintT counts T rows. wintNP is the index of the current top node and wintF1 the index of
        ' the current child under it. All start at -1.
        Dim wintT As Integer
        Dim wintNP As Integer
        Dim wintF1 As Integer
        Dim wDr As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode
        Dim wDrs As New System.Windows.Forms.TreeNode

        'TreeView内クリア
        trvFile.Nodes.Clear()
        wintT = -1
        wintNP = -1
        'F0->F1->F2
        wintF1 = -1
        For wintIndex = 0 To GLB_TreeViewYCount - 1
            Select Case GLB_TreeView(0, wintIndex)
                Case "T"
                    wintT = wintT + 1
                Case "N"
                    ' N rows of other themes are skipped, but their T rows are still counted
                    ' above.
                    If cmbTheme.SelectedIndex <> wintT Then Continue For

                    'F0がブランクの時、“NoData”をセット (the first F1 or F2 row with no F0 row before it)
                    If (wintNP = -1) And (Trim(GLB_TreeView(3, wintIndex)) <> "" Or Trim(GLB_TreeView(4, wintIndex)) <> "") Then
                        ' When an F1 or F2 row comes before any top node, a top node is made
                        ' first. It uses the row's F0 text, or "NoData" if that is blank.
                        If Trim(GLB_TreeView(2, wintIndex)) <> "" Then
                            trvFile.Nodes.Add(GLB_TreeView(2, wintIndex))
                        Else
                            trvFile.Nodes.Add("NoData")
                        End If
                        wintNP = wintNP + 1
                    End If

                    'Ｆ0(T)
                    If Trim(GLB_TreeView(2, wintIndex)) <> "" And Trim(GLB_TreeView(3, wintIndex)) = "" And Trim(GLB_TreeView(4, wintIndex)) = "" Then
                        ' A row with only F0 text starts a new top node. wintF1 is reset so the
                        ' next F2 row opens a new child.
                        trvFile.Nodes.Add(GLB_TreeView(2, wintIndex))
                        wintNP = wintNP + 1
                        wintF1 = -1
                        'Ｆ1
                    ElseIf Trim(GLB_TreeView(3, wintIndex)) <> "" And Trim(GLB_TreeView(4, wintIndex)) = "" Then
                        ' An F1 row adds a child under the current top node and becomes the child
                        ' that later F2 rows attach to.
                        wDr = trvFile.Nodes(wintNP)

                        wDr.Nodes.Add(GLB_TreeView(3, wintIndex))
                        wintF1 = wintF1 + 1
                        'Ｆ2
                    ElseIf Trim(GLB_TreeView(4, wintIndex)) <> "" Then
                        'F1
                        If wintF1 = -1 Then
                            ' An F2 row with no child yet under this top node first adds one, from
                            ' the row's F1 text or "NoData". Once a child exists, any F1 text on
                            ' an F2 row is ignored and the F2 joins the latest child. For example,
                            ' rows (A,,), (,B,), (,,C) give A, then B under A, then C under B.
                            wDr = trvFile.Nodes(wintNP)
                            If Trim(GLB_TreeView(3, wintIndex)) <> "" Then
                                wDr.Nodes.Add(GLB_TreeView(3, wintIndex))
                            Else
                                wDr.Nodes.Add("NoData")
                            End If

                            wintF1 = wintF1 + 1
                        End If
                        'F2
                        Call wDr.Nodes(wintF1).Nodes.Add(GLB_TreeView(4, wintIndex))
                    End If
            End Select

        Next wintIndex


        ' A result of True means at least one top node was made. Selecting node 0 then raises
        ' AfterSelect, which rebuilds the grid.
        If wintNP >= 0 Then
            'すべてのＴｒｅｅを表示
            trvFile.SelectedNode = trvFile.Nodes(0)
            SetNode = True
        Else

            SetNode = False
        End If
    End Function
End Class
End Namespace
