Option Strict Off
Option Explicit On

Imports System.Globalization
'************ ＣＳＶファイル処理関数宣言      ***********************************

Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' Parses one already-split CSV row into the global table chosen by p_Type and appends one
    ''' record. It writes that table's new count back through i. Each array branch grows its array
    ''' by one slot at index Count, fills it by column position, and only then increments Count, so
    ''' Count equals the number of filled slots. A type name not listed adds nothing and leaves i
    ''' unchanged. An exception is caught at the end and discarded; if it happens before the counter
    ''' line, that counter is not advanced.
    ''' </summary>
    Private Sub LoadGetObjData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)
        Try
            Dim idx As Integer
            ' Highest valid index of GetItem; an empty array gives -1, so every For loop below
            ' runs zero times.
            Dim reccnt As Integer
            ' Next free slot in the record's Input list; it advances only once a pair of cells is
            ' complete.
            Dim cnt As Integer

            'CM0328 CM0473
            reccnt = GetItem.Length - 1 'GetItemは配列なので数は＋１している CM0328で上１行追加、CM0473で変更

            'Classの場合、TypeがPDS state/ESM state/OBJECT VALUEの場合は収集したCSVファイルにパラーメータとして作成する。
            'Classの場合、TypeがOBJECT TREEとUNIT CHANGEの場合は収集したCSVファイルにデータとして作成する。
            'SW0335 Type追加ESM
            '2次改良 Type追加 Gantry SET 
            Select Case p_Type
                Case "OBJECT VALUE"
                    ' The slot at index GLB_GP_ParaCount is the new record. ReDim Preserve keeps
                    ' the earlier rows, and Initialize resets the slot before columns are copied
                    ' in.
                    ReDim Preserve Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount)
                    Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Initialize()
                    cnt = 0               'SW0335 
                    For idx = 0 To reccnt
                        'パラメータのカラムの要素数分列挙する
                        '1 Row Label
                        Select Case idx
                            Case 0    'SW0335 該当列の列数 4 -> 0
                                ' MainIndex and SubIndex are stored as trimmed text, while Assort
                                ' and No are taken only from numeric cells; otherwise they keep
                                ' their Initialize values.
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).MainIndex = Trim(GetItem(idx))
                            Case 1
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).SubIndex = Trim(GetItem(idx))
                            Case 2
                                ' SW0335 N/A -> 2
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Assort = GetItem(idx)
                            Case 3
                                ' SW0335 N/A -> 3
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).No = GetItem(idx)
                            Case 4
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Name = Trim(GetItem(idx))
                            Case 5
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Type = Trim(GetItem(idx))
                            Case 6
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Unit = Trim(GetItem(idx))
                            Case 7
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Attrib = GetItem(idx)
                            Case 8
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Min = Trim(GetItem(idx))
                            Case 9
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Max = Trim(GetItem(idx))
                            Case 10
                                ' Only a numeric 1 sets Eep to True and any other number gives
                                ' False; a non-numeric cell leaves the Initialize value.
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Eep = IIf(CInt(GetItem(idx)) = 1, True, False)
                            Case 11
                                Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).kind = Trim(GetItem(idx))
                            Case 12
                                ' The comparison is exact after trimming, so any other text,
                                ' including lowercase or an empty cell, selects Spin.
                                If Trim(GetItem(idx)) = "COMBO" Then
                                    'Version 1.02.090 2013.05.28
                                    'データ入力方法にSPINを追加する。
                                    Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).InputType = Glb0.Para_InputType.Combo
                                Else
                                    Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).InputType = Glb0.Para_InputType.Spin
                                    'End Version1.02.090
                                End If
                            ' Columns from 13 on hold value/label pairs: odd columns a numeric
                            ' value, even columns its label. With 13="0", 14="Off", 15="1",
                            ' 16="On", Input(0) becomes 0/Off and Input(1) becomes 1/On. The first
                            ' blank or non-numeric odd column ends the row, so trailing empty
                            ' cells add nothing.
                            Case Else
                                'SW0335 STA
                                If idx Mod 2 = 1 Then
                                    If GetItem(idx) <> "" AndAlso IsNumeric(GetItem(idx)) Then
                                        ReDim Preserve Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Input(cnt)
                                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Input(cnt).No = GetItem(idx)
                                    Else
                                        Exit For
                                    End If
                                Else
                                    Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Input(cnt).Name = Trim(GetItem(idx))
                                    'Version 1.02.090 2013.05.28
                                    'データ入力方法にSPINを追加する。
                                    cnt += 1
                                    'End Version1.02.090
                                End If

                                'SW0335 END
                        End Select
                    Next idx
                    'Classのアドレス番号にてCSVファイルにレコード番号を指定
                    If Strings.Left(Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).MainIndex, 1) = "3" Then
                        ' Only rows whose MainIndex starts with "3" get a ParaItem label; with
                        ' Assort 5 and No 7 it reads "Pr5.07", the No padded to two digits.
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).ParaItem = "Pr" & Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Assort & "." & Format(Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).No, "00")
                    End If
                    ' The counter advances after the row is filled, and the caller receives the
                    ' new count through i.
                    Glb0.GLB_GP_ParaCount = Glb0.GLB_GP_ParaCount + 1
                    i = Glb0.GLB_GP_ParaCount
                Case "OBJECT TREE"
                    ' Tree rows go into a List, so no ReDim or separate counter is needed; the
                    ' List's Count is what i receives.
                    Dim s1 As New Glb0.OBJ_Tree
                    s1.Initialize()

                    For idx = 0 To reccnt
                        'CM0328
                        Select Case idx
                            Case 0 ' Mode
                                s1.Mode = Trim(GetItem(idx))
                            Case 1  ' Theme
                                s1.theme = Trim(GetItem(idx))
                            Case 2  ' Node 1
                                s1.Node1 = Trim(GetItem(idx))
                            Case 3  ' Node 2
                                s1.Node2 = Trim(GetItem(idx))
                            Case 4  ' Node 3
                                s1.Node3 = Trim(GetItem(idx))
                            Case 5
                                s1.MainIndex = Trim(GetItem(idx))
                            Case 6
                                s1.SubIndex = Trim(GetItem(idx))
                            Case 7
                                ' Non-numeric Assort or No cells are skipped. These two fields,
                                ' together with MainIndex and SubIndex, form the key that
                                ' SycObjectTreeAndValue matches on.
                                If IsNumeric(GetItem(idx)) Then s1.Assort = GetItem(idx)
                                'CM0442 PR5.25が0だとエラーになる CM0441で配列が二重になることを防ぐために追加したが、その場合0の時エラーになる
                            Case 8
                                If IsNumeric(GetItem(idx)) Then s1.No = GetItem(idx)
                        End Select

                    Next idx
                    'GLB_GP_Paraのアドレス番号にてCSVファイルにレコード番号を指定

                    Glb0.GLB_OBJ_Tree.Add(s1)
                    i = Glb0.GLB_OBJ_Tree.Count
                Case "PDS STATE"
                    Dim s As New List(Of String)

                    ' Exactly two columns are always stored: a row with one cell "A" becomes ["A",
                    ' ""], and columns beyond the second are dropped.
                    For idx = 0 To 1
                        If idx < GetItem.Length Then
                            s.Add(Trim(GetItem(idx)))
                        Else
                            s.Add("")
                        End If
                    Next
                    ' Each PDS row is a two-element list appended to GLB_PDS; i receives the new
                    ' list count.
                    Glb0.GLB_PDS.Add(s)
                    i = Glb0.GLB_PDS.Count
                Case "ESM STATE"
                    ReDim Preserve Glb0.GLB_ESM(Glb0.GLB_ESM_Count)
                    Glb0.GLB_ESM(Glb0.GLB_ESM_Count).Initialize()
                    For idx = 0 To reccnt
                        Select Case idx
                            Case 0
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_ESM(Glb0.GLB_ESM_Count).Phase = GetItem(idx)
                            Case 1
                                ' Contact is True only for the text TRUE in any letter case. The
                                ' cell is not trimmed, so " true" or "1" gives False.
                                If GetItem(idx).ToUpper = "TRUE" Then
                                    Glb0.GLB_ESM(Glb0.GLB_ESM_Count).Contact = True
                                Else
                                    Glb0.GLB_ESM(Glb0.GLB_ESM_Count).Contact = False
                                End If
                            Case 2
                                Glb0.GLB_ESM(Glb0.GLB_ESM_Count).Text = Trim(GetItem(idx))
                        End Select
                    Next
                    Glb0.GLB_ESM_Count = Glb0.GLB_ESM_Count + 1
                    i = Glb0.GLB_ESM_Count
                Case "UNIT CHANGE"
                    ReDim Preserve Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count)
                    Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Initialize()
                    cnt = 0
                    For idx = 0 To reccnt
                        Select Case idx
                            Case 0
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).MainIndex = Trim(GetItem(idx))
                            Case 1
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).SubIndex = Trim(GetItem(idx))
                            Case 2
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Assort = GetItem(idx)
                            Case 3
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).No = GetItem(idx)
                            ' Column 4 is passed over without storing anything.
                            Case 4
                            Case 5
                                ' A numeric 1 maps to the Dec unit type and any other number to
                                ' Acc, stored as their integer values.
                                If IsNumeric(GetItem(idx)) Then Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Type = IIf(CInt(GetItem(idx)) = 1, CInt(Glb0.UnitType.Dec), CInt(Glb0.UnitType.Acc))
                            Case 6
                                ' Columns 6 through 17 fill Unit in order, except that column 16
                                ' writes to index MaxDataIX rather than a literal index.
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(0) = Trim(GetItem(idx))
                            Case 7
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(1) = Trim(GetItem(idx))
                            Case 8
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(2) = Trim(GetItem(idx))
                            Case 9
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(3) = Trim(GetItem(idx))
                            Case 10
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(4) = Trim(GetItem(idx))
                            Case 11
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(5) = Trim(GetItem(idx))
                            Case 12
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(6) = Trim(GetItem(idx))
                            Case 13
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(7) = Trim(GetItem(idx))
                            Case 14
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(8) = Trim(GetItem(idx))
                            Case 15
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(9) = Trim(GetItem(idx))
                            Case 16
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(MaxDataIX) = Trim(GetItem(idx))
                            Case 17
                                Glb0.GLB_UnitChange(Glb0.GLB_UnitChange_Count).Unit(11) = Trim(GetItem(idx))
                        End Select
                    Next idx
                    Glb0.GLB_UnitChange_Count = Glb0.GLB_UnitChange_Count + 1
                    i = Glb0.GLB_UnitChange_Count
                    'Version V6.02.1.1　新規項目追加
                Case "HOME OFFSET SET"
                    ' Same grow, fill and count pattern as the other arrays; the With block only
                    ' shortens access to the new slot, and column 0 is kept as an integer Index.
                    ReDim Preserve Glb0.GLB_OBJ_HomeOffset(Glb0.GLB_OBJ_HomeOffsetCount)
                    Glb0.GLB_OBJ_HomeOffset(Glb0.GLB_OBJ_HomeOffsetCount).Initialize()
                    With Glb0.GLB_OBJ_HomeOffset(Glb0.GLB_OBJ_HomeOffsetCount)
                        For idx = 0 To reccnt
                            Select Case idx
                                Case 0
                                    If IsNumeric(GetItem(idx)) Then .Index = CInt(GetItem(idx))
                                Case 1
                                    .MainIndex = Trim(GetItem(idx))
                                Case 2
                                    .SubIndex = Trim(GetItem(idx))
                                Case 3
                                    If IsNumeric(GetItem(idx)) Then .Assort = GetItem(idx)
                                Case 4
                                    If IsNumeric(GetItem(idx)) Then .No = GetItem(idx)
                            End Select
                        Next idx
                    End With
                    Glb0.GLB_OBJ_HomeOffsetCount = Glb0.GLB_OBJ_HomeOffsetCount + 1
                    i = Glb0.GLB_OBJ_HomeOffsetCount
                Case "GANTRY SET"
                    ReDim Preserve Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count)

                    ' cnt restarts at 0 for each row because the Input list belongs to the new
                    ' record.
                    cnt = 0
                    Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Initialize()

                    For idx = 0 To reccnt
                        Select Case idx
                            Case 0
                                Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).MainIndex = Trim(GetItem(idx))
                            Case 1
                                Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).SubIndex = Trim(GetItem(idx))
                            Case 2
                                Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Name = Trim(GetItem(idx))
                            Case 3
                                ' A Spin entry stops reading at column 3 and so keeps no Input
                                ' list; only COMBO rows read the pairs that follow.
                                If Trim(GetItem(idx)) = "COMBO" Then
                                    Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).InputType = Glb0.Para_InputType.Combo
                                Else
                                    Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).InputType = Glb0.Para_InputType.Spin
                                    Exit For
                                End If
                            Case Else
                                ' From column 4 on, even columns hold a numeric value and odd
                                ' columns a label. The value text is stored as both No and Name,
                                ' then the label is appended after a colon, so cells "2" and
                                ' "Auto" give No 2 and Name "2:Auto". A blank or non-numeric even
                                ' cell ends the row.
                                If idx Mod 2 = 0 Then
                                    If GetItem(idx) <> "" AndAlso IsNumeric(GetItem(idx)) Then
                                        ReDim Preserve Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Input(cnt)
                                        Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Input(cnt).No = CInt(GetItem(idx))
                                        Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Input(cnt).Name = GetItem(idx)
                                    Else
                                        Exit For
                                    End If
                                Else
                                    Glb0.GLB_GANTRY_Set(Glb0.GLB_GANTRY_Set_Count).Input(cnt).Name &= ":" & GetItem(idx)
                                    'データ入力方法にSPINを追加する。
                                    cnt += 1
                                End If
                        End Select
                    Next idx
                    Glb0.GLB_GANTRY_Set_Count = Glb0.GLB_GANTRY_Set_Count + 1
                    i = Glb0.GLB_GANTRY_Set_Count
            End Select
        Catch ex As Exception

        End Try

    End Sub

    '********************************************************************************
    '   機能： Object情報の調査とパラーメータテーブルの作成
    '   Ｉ／Ｏ：　True - 成功     False - 失敗
    '********************************************************************************
    Private Function SycObjectTreeAndValue() As Boolean
        '新規追加
        Dim Idx As Integer
        ' Indices into GLB_GP_Para that already have a tree node, either found or newly appended;
        ' the second loop uses it to find parameters that have no tree node.
        Dim vIdx As New List(Of Integer)

        Dim ix As Integer
        ' Counts parameters checked without a match; it reaches GLB_GP_ParaCount only when the
        ' search found nothing, including when the table is empty.
        Dim buf As Integer

        SycObjectTreeAndValue = False
        Try
            '(Mode Operation Only)Tree と一致するオブジェクトカウント（Valueに存在する）
            ' Tree - Value完全に一致のIndexはlist vIdxに設定

            For ix = 0 To Glb0.GLB_OBJ_Tree.Count - 1
                ' Only tree rows in mode D are checked against the parameters; rows in other modes
                ' neither match nor create parameters.
                If Glb0.GLB_OBJ_Tree.Item(ix).Mode = "D" Then
                    buf = 0
                    ' The upper bound is read again on each pass of the outer loop. A parameter
                    ' appended for one tree node is therefore found by a later node with the same
                    ' key instead of being added twice.
                    For Idx = 0 To Glb0.GLB_GP_ParaCount - 1
                        ' A match needs MainIndex, SubIndex, Assort and No all equal, and the
                        ' first match wins.
                        If Glb0.GLB_OBJ_Tree.Item(ix).MainIndex = Glb0.GLB_GP_Para(Idx).MainIndex AndAlso
                            Glb0.GLB_OBJ_Tree.Item(ix).SubIndex = Glb0.GLB_GP_Para(Idx).SubIndex AndAlso
                            Glb0.GLB_OBJ_Tree.Item(ix).Assort = Glb0.GLB_GP_Para(Idx).Assort AndAlso
                            Glb0.GLB_OBJ_Tree.Item(ix).No = Glb0.GLB_GP_Para(Idx).No Then
                            vIdx.Add(Idx)
                            Exit For
                        End If
                        buf += 1
                    Next
                    'Valueに存在しない場合、Valueに追加
                    If buf = Glb0.GLB_GP_ParaCount Then
                        '新規オブジェクトの追加、GLB_GP_Paraに新しいオブジェクトは存在しない
                        ReDim Preserve Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount)
                        ' A tree node with no matching parameter gets a placeholder parameter that
                        ' copies its four key fields and is marked IsFromTree.
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Initialize()
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).MainIndex = Glb0.GLB_OBJ_Tree.Item(ix).MainIndex
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).SubIndex = Glb0.GLB_OBJ_Tree.Item(ix).SubIndex
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Assort = Glb0.GLB_OBJ_Tree.Item(ix).Assort
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).No = Glb0.GLB_OBJ_Tree.Item(ix).No
                        If Strings.Left(Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).MainIndex, 1) = "3" Then
                            ' When MainIndex starts with 3, the placeholder gets a ParaItem such
                            ' as "Pr5.07" and type I32; any other placeholder gets type "-".
                            Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).ParaItem = "Pr" & Glb0.GLB_OBJ_Tree.Item(ix).Assort & "." & Format(Glb0.GLB_OBJ_Tree.Item(ix).No, "00")
                            'add 20171213
                            'Pr/Prmで新規オブジェクト作る場合はTypeは[I32]とする
                            Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Type = "I32"
                            'add
                        Else
                            '標準オブジェクトTree-Value不一致の場合、他の属性は設定できない
                            Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Type = "-"
                        End If
                        ' The placeholder name is read from the resource manager with the en-US
                        ' culture, so it does not follow the UI language.
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).Name = rm.GetString("FrmPara_DispColorGrid_NotUse", New Globalization.CultureInfo("en-US", False))
                        Glb0.GLB_GP_Para(Glb0.GLB_GP_ParaCount).IsFromTree = True
                        ' Recording the new index keeps the second loop from building a tree node
                        ' back for this placeholder.
                        vIdx.Add(Glb0.GLB_GP_ParaCount)
                        Glb0.GLB_GP_ParaCount = Glb0.GLB_GP_ParaCount + 1
                    End If
                End If
            Next
            ' Value - Treeの不一致の場合、オブジェクトテーブルを新規追加
            For Idx = 0 To Glb0.GLB_GP_ParaCount - 1
                ' Every parameter not matched above gets a tree node under Object list / All
                ' object, grouped by the leading characters of its MainIndex.
                If Not vIdx.Contains(Idx) Then
                    Dim tmp As OBJ_Tree
                    tmp.Mode = "D"
                    tmp.theme = "Object list"
                    tmp.Node1 = "All object"
                    ' With MainIndex "3105", Node2 becomes "3000h" and Node3 becomes "3100h".
                    tmp.Node2 = Strings.Left(Glb0.GLB_GP_Para(Idx).MainIndex, 1) & "000h"   'Assort
                    tmp.Node3 = Strings.Left(Glb0.GLB_GP_Para(Idx).MainIndex, 2) & "00h"    'MainIndex
                    tmp.MainIndex = Glb0.GLB_GP_Para(Idx).MainIndex
                    tmp.SubIndex = Glb0.GLB_GP_Para(Idx).SubIndex
                    tmp.Assort = Glb0.GLB_GP_Para(Idx).Assort
                    tmp.No = Glb0.GLB_GP_Para(Idx).No
                    ' Marks the node as built from a parameter row rather than read from the tree
                    ' CSV.
                    tmp.IsFromValue = True  'Object Treeに存在しないValueから作成
                    Glb0.GLB_OBJ_Tree.Add(tmp)
                End If
            Next
            Dim sortCmpr As New SortGPComp
            ' Sorting is the last step because it reorders GLB_GP_Para, after which the indices in
            ' vIdx would no longer point at the same records; the order comes from SortGPComp.
            Array.Sort(Glb0.GLB_GP_Para, sortCmpr)
            SycObjectTreeAndValue = True
        Catch ex As Exception
            ' On an exception, entries already appended to either table stay in place; only the
            ' return value reports the failure.
            SycObjectTreeAndValue = False
        End Try
    End Function

    '********************************************************************************
    '   機能：　トラブルシューティングデータの取り込み
    '   返り値：    True - 読込成功
    Public Function CSV_GetTroubleShootingData(ByRef FName As String) As Boolean
        Dim rtn As Boolean

        rtn = False

        ' The file is read only once. After a success the flag short-circuits later calls, which
        ' return True without reading.
        If LoadF.TroubleShooting = False Then       ' To Exclude allready input case 
            Dim FullPath As String

            ' FName is resolved under the ini\def folder of the application data path.
            FullPath = uty.UTY_AppDataFullPath("ini\def\" & FName)

            ' On a failed read the jump skips both setting the flag and rtn = True, so the
            ' function returns False and a later call tries again.
            If CSV_GetTroubleShootingFactorData(FullPath, False) = False Then
                'ANPファイルの読み込みのエラ
                GoTo CSV_GetTroubleShootingData_Err
            End If

            LoadF.TroubleShooting = True            '  Set Loaded flag
        End If
        rtn = True

' Both paths end here; rtn is still False only when the read failed.
CSV_GetTroubleShootingData_Err:                     '..... ERROR !! ....

        CSV_GetTroubleShootingData = rtn
    End Function
End Module
End Namespace
