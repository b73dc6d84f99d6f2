' Builds and refreshes two signal-monitor grids from global signal tables. GetGridLODataObject,
' GetGridEIDataObject and GetGridEODataObject copy entries of Glb0.GLB_LogicalSignal or
' Glb0.GLB_ExtSignal into the GridDataLO, GridDataEI and GridDataEO arrays. They keep only entries
' whose CommunicationKind equals m_ExpCode4 or m_InpCode4 and whose NoSetFlg is off. GetGridLOData
' lays out dvgExpDataLO, refills GridDataLO and GridDataEO, and writes one row per logical entry
' followed by one per extension entry, then calls GetGridLODataSet to colour each row from
' amplifier bits. GetGridLIDataSet colours dvgInpDataLI in the same way from GridDataLI and
' GridDataEI, which must already be filled. The colouring passes depend on the row order
' GetGridLOData writes: logical rows first, extension rows after.
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    '高さパディング設定

#Region "DefaultCellStyle"
    'デフォルトスタイルの定義

#End Region

    ''' <summary>
    ''' Number of 20-pixel rows that fit in dvgExpDataLO's base height, less one when more than one
    ''' fits. It is set only while LoadFlg is False and later compared with the signal count to
    ''' decide whether RowCount must change.
    ''' </summary>
    Private cd As Integer

    ''' <summary>
    ''' Fills GridDataEI with a copy of each of the first GLB_ExtSignalCount GLB_ExtSignal entries
    ''' whose CommunicationKind equals m_InpCode4 and whose NoSetFlg is off, keeping table order.
    ''' Returns True on success, and False when nothing matches or an exception occurs.
    ''' </summary>
    Private Function GetGridEIDataObject() As Boolean

        'データグリッドへの表示用のデータの取得（テーブルのデータの取得）

        Dim RtnVal As Boolean = False       'リターン値

        Try
            ' Starts at -1 so that after counting it holds the last index rather than the count.
            ' For example, three matches leave 2, and ReDim GridDataEI(2) then makes three
            ' elements.
            Dim MaxC3 As Integer = -1   '行数(セット可能分のみのオブジェクト数)

            '行数の取得
            For i As Integer = 0 To Glb0.GLB_ExtSignalCount - 1
                If Glb0.GLB_ExtSignal(i).CommunicationKind = m_InpCode4 AndAlso _
                    Not Glb0.GLB_ExtSignal(i).NoSetFlg Then
                    MaxC3 += 1
                End If
            Next

            '行数が０なら以降の処理は行わない
            If MaxC3 < 0 Then Exit Function

            '配列の確保
            ReDim GridDataEI(MaxC3)

            ' Reached only when at least one entry matched. With none, the function has already
            ' returned its default False and GridDataEI keeps whatever it held before.
            Dim j As Integer = 0
            GridDataEI(j).Initialize() 'クラスの初期化

            For i As Integer = 0 To Glb0.GLB_ExtSignalCount - 1
                ' These two tests must repeat the counting filter exactly; otherwise j could run
                ' past MaxC3 or leave trailing elements unfilled.
                If Glb0.GLB_ExtSignal(i).CommunicationKind = m_InpCode4 Then
                    If Not Glb0.GLB_ExtSignal(i).NoSetFlg Then
                        GridDataEI(j).Initialize() 'クラスの初期化
                        GridDataEI(j).PinNo = Glb0.GLB_ExtSignal(i).PinNo
                        GridDataEI(j).NoSetFlg = Glb0.GLB_ExtSignal(i).NoSetFlg
                        GridDataEI(j).CommunicationKind = Glb0.GLB_ExtSignal(i).CommunicationKind
                        GridDataEI(j).Irrever = Glb0.GLB_ExtSignal(i).Irrever
                        GridDataEI(j).SetPinNo = Glb0.GLB_ExtSignal(i).SetPinNo
                        GridDataEI(j).Point = Glb0.GLB_ExtSignal(i).Point

                        GridDataEI(j).Position.CommunicationSign = Glb0.GLB_ExtSignal(i).Position.CommunicationSign
                        GridDataEI(j).Position.CommunicationName = Glb0.GLB_ExtSignal(i).Position.CommunicationName

                        GridDataEI(j).Speed.CommunicationSign = Glb0.GLB_ExtSignal(i).Speed.CommunicationSign
                        GridDataEI(j).Speed.CommunicationName = Glb0.GLB_ExtSignal(i).Speed.CommunicationName

                        GridDataEI(j).Toruku.CommunicationSign = Glb0.GLB_ExtSignal(i).Toruku.CommunicationSign
                        GridDataEI(j).Toruku.CommunicationName = Glb0.GLB_ExtSignal(i).Toruku.CommunicationName

                        GridDataEI(j).FullColse.CommunicationSign = Glb0.GLB_ExtSignal(i).FullColse.CommunicationSign
                        GridDataEI(j).FullColse.CommunicationName = Glb0.GLB_ExtSignal(i).FullColse.CommunicationName

                        ' j advances only for copied entries, so GridDataEI stays densely packed
                        ' from index 0 in source order.
                        j += 1
                    End If
                End If
            Next

            RtnVal = True
        Catch ex As Exception
            ' An exception can leave GridDataEI partly filled, with later elements still holding
            ' their ReDim defaults.
            RtnVal = False
        End Try

        Return (RtnVal)
    End Function

    ''' <summary>
    ''' Colours the sign cell of each dvgInpDataLI row from input bits. The first GridDataLI.Length
    ''' rows are coloured by their pin number against Glb0.GLB_Amplifier(34) to (41). The rows after
    ''' them, one per GridDataEI element, use successive bits of GLB_AmplifierExt.Input.
    ''' </summary>
    Private Function GetGridLIDataSet() As Boolean
        'GetGridLODataSetより
        'ポジション、スピード、トルク、フルクローズに関数なし。
        Dim RtnVal As Boolean = False       'リターン値
        Dim Kosuu As Integer                'ピン数
        Dim i As Integer
        Dim kihon As Long
        Try
            ' Rows are matched to GridDataLI only by position, so dvgInpDataLI needs at least
            ' GridDataLI.Length rows. After a complete loop Kosuu equals GridDataLI.Length, which
            ' is where the extension rows begin.
            For Kosuu = 0 To GridDataLI.Length - 1
                With dvgInpDataLI.Rows(Kosuu)
                    kihon = 0  'キャストではよくない
                    ' The pin number picks one of GLB_Amplifier(34) to (41), eight pins per value,
                    ' and a bit in it. Pins 1 to 8 use value 34, bits 0 to 7; pins 9 to 16 use
                    ' value 35, and so on. A multiple of 8 stays in the lower value at bit 7. For
                    ' example, pin 9 reads value 35 bit 0, and pin 8 reads value 34 bit 7. Pin
                    ' numbers above 64 always show as off.
                    Select Case .Cells("dvgCIPinNoLI").Value \ 8 'インデックス
                        Case 0
                            kihon = Glb0.GLB_Amplifier(34).Value
                        Case 1
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(35).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(34).Value
                            End If
                        Case 2
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(36).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(35).Value
                            End If
                        Case 3
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(37).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(36).Value
                            End If
                        Case 4
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(38).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(37).Value
                            End If
                        Case 5
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(39).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(38).Value
                            End If
                        Case 6
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(40).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(39).Value
                            End If
                        Case 7
                            If .Cells("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                kihon = Glb0.GLB_Amplifier(41).Value
                            Else
                                kihon = Glb0.GLB_Amplifier(40).Value
                            End If
                        Case 8
                            If .Cells("dvgCIPinNoLI").Value Mod 8 = 0 Then
                                kihon = Glb0.GLB_Amplifier(41).Value
                            End If
                        Case Else
                            kihon = 0
                    End Select
                    'ビットに応じて下位null,上位値無視。出力は下位値採用。
                    If CStr(IIf((kihon And (1 << IIf(.Cells("dvgCIPinNoLI").Value Mod 8 = 0, 7, .Cells("dvgCIPinNoLI").Value Mod 8 - 1))) = 0, "0", "1")) = "1" Then
                        .Cells("dvgCIPinSignLI").Style = m_CellStyle_Red
                    Else
                        .Cells("dvgCIPinSignLI").Style = m_CellStyle_Rose
                    End If
                End With
            Next

            RtnVal = True
        Catch ex As Exception
            RtnVal = False
        End Try
        'No5拡張端子分
        '拡張端子は1bitなので下位ビットから表示
        If Kosuu < dvgInpDataLI.RowCount Then
            Try
                ' Extension row i takes bit i of GLB_AmplifierExt.Input, so i = 0 tests mask 1 and
                ' i = 2 tests mask 4. 2 ^ i is a Double in Visual Basic, hence the conversion to
                ' Long before the And. A row index past the grid's end throws, which silently ends
                ' the pass and leaves later rows unchanged.
                For i = 0 To GridDataEI.Length - 1
                    With dvgInpDataLI.Rows(Kosuu + i)
                        If (CUInt(Glb0.GLB_AmplifierExt.Input And CType(2 ^ (i), Long)) = 0UL) Then
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Rose
                        Else
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Red
                        End If
                    End With
                Next
            Catch ex As Exception
            End Try
        End If

        ' The result reflects only the pin-row pass; failures while styling extension rows are
        ' swallowed and do not affect it.
        Return (RtnVal)

    End Function

    ''' <summary>
    ''' Lays out dvgExpDataLO and, when p_SyoriFlg is True, also refills GridDataLO and GridDataEO,
    ''' writes their rows and colours them through GetGridLODataSet. With p_SyoriFlg False it only
    ''' performs the placeholder layout (while LoadFlg is False) and returns False.
    ''' </summary>
    Private Function GetGridLOData(ByVal p_SyoriFlg As Boolean) As Boolean
        'True時はGetDataSetも行う。

        Dim RtnVal As Boolean = False       'リターン値
        Dim Kosuu As Integer                'ピン数
        Dim Kosuu2 As Integer
        Dim i As Integer

        Dim EO As Boolean = False

        'データグリッドタイトル行の設定
        If LoadFlg = False Then

            'グリッドの定義
            With dvgExpDataLO
                ' Placeholder layout: the grid is sized to m_BaseHeight, disabled, and given empty
                ' rows until real signal rows are written.
                .Height = m_BaseHeight
                .Enabled = False
                .RowCount = 1

                i = 0

                .Rows(i).Cells("dvgCIPinSignLO").Value = ""
                .Rows(i).Cells("dvgCIPinNoLO").Value = ""
                .Rows(i).Cells("dvgCIPinNameLO").Value = ""
                ' Rows are taken as 20 pixels high, matching the ColumnHeadersHeight set later,
                ' and one row is given up when more than one fits. For example, a height of 200
                ' gives cd = 10 and then 9 placeholder rows. A height under 20 gives 0, and the
                ' single empty row stays.
                cd = .Height \ 20

                If cd > 1 Then
                    cd = cd - 1
                End If

                If cd > 0 Then
                    .RowCount = cd
                    .Rows(0).Selected = True
                End If
            End With
        End If

        ' Only this branch rebuilds the data arrays. Both builders run before any row is written,
        ' so row counts come from the freshly built arrays.
        If p_SyoriFlg = True Then

            'LOオブジェクトからGridDataLOを復元()
            RtnVal = GetGridLODataObject()

            ' EO is False when no extension entry matches. In that case GridDataEO is ignored for
            ' sizing and filling, even if it still holds earlier contents.
            EO = GetGridEODataObject()

            i = 0

            ' RtnVal is tested first, so a builder that failed or found nothing skips all row
            ' writing, and the function returns False.
            If RtnVal AndAlso GridDataLO IsNot Nothing AndAlso GridDataLO(i).PinNo >= 0 Then

                'ピン数取得

                If EO Then
                    ' For example, 12 logical and 4 extension entries need 16 rows.
                    Kosuu = GridDataLO.Length + GridDataEO.Length
                Else
                    Kosuu = GridDataLO.Length
                End If

                'グリッドの定義
                If LoadFlg = False Then
                    Kosuu2 = 0 'ドットを除く幅
                    With dvgExpDataLO
                        .Enabled = True
                        ' The test simply means Kosuu differs from cd. When the signal count
                        ' equals cd, the placeholder rows are reused as they are.
                        If Kosuu > cd OrElse Kosuu < cd Then
                            .RowCount = Kosuu
                        End If

                        .ColumnHeadersHeight = 20

                        .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
                        .DefaultCellStyle = m_DefaultCellStyle
                    End With

                    'DataGridViewNumericUpDownColumnコントロール変換時
                    With dvgCIPinSignLO
                        ' Header texts are looked up by key through GLB15.rm; the widths set below
                        ' are fixed pixel values.
                        .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LO_PinSignHeader").ToString
                        .MinimumWidth = 5
                        .Width = 70
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        If .Visible Then
                            Kosuu2 = Kosuu2 + .Width
                        End If
                    End With
                    With dvgCIPinNoLO
                        .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LO_PinNoHeader").ToString
                        .MinimumWidth = 5
                        .Width = 35
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                        If .Visible Then
                            Kosuu2 = Kosuu2 + .Width
                        End If
                    End With
                    With dvgCIPinNameLO
                        .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LO_PinNameHeader").ToString
                        .MinimumWidth = 5
                        .Width = 157
                        .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                        If .Visible Then
                            Kosuu2 = Kosuu2 + .Width
                        End If
                    End With
                    ' Kosuu2 sums the widths of visible columns only. With all three visible it is
                    ' 70 + 35 + 157 = 262, and the grid becomes 284 pixels wide.
                    dvgExpDataLO.Width = Kosuu2 + 22
                Else
                    ' On later loads only the row count is adjusted; the column layout from the
                    ' first load is kept.
                    With dvgExpDataLO
                        If Kosuu > cd OrElse Kosuu < cd Then
                            .RowCount = Kosuu
                        End If
                    End With
                End If

                ' Logical rows occupy indices 0 to GridDataLO.Length - 1, and GetGridLODataSet
                ' walks exactly this range.
                For i = 0 To GridDataLO.Length - 1

                    With dvgExpDataLO.Rows(i)

                        ' Pin numbers are stored as two-digit strings, so 5 becomes "05", while
                        ' 123 stays "123" because PadLeft never shortens. GetGridLODataSet later
                        ' does arithmetic on this cell, relying on late binding to turn the string
                        ' back into a number.
                        .Cells("dvgCIPinNoLO").Value = CStr(GridDataLO(i).PinNo).PadLeft(2, CChar("0"))

                        ' g_Mode 0 shows the Position pair, 1 shows Speed, 2 shows Toruku, and any
                        ' other value shows FullColse.
                        Select Case g_Mode
                            Case 0
                                .Cells("dvgCIPinSignLO").Value = GridDataLO(i).Position.CommunicationSign
                                .Cells("dvgCIPinNameLO").Value = GridDataLO(i).Position.CommunicationName
                            Case 1
                                .Cells("dvgCIPinSignLO").Value = GridDataLO(i).Speed.CommunicationSign
                                .Cells("dvgCIPinNameLO").Value = GridDataLO(i).Speed.CommunicationName
                            Case 2
                                .Cells("dvgCIPinSignLO").Value = GridDataLO(i).Toruku.CommunicationSign
                                .Cells("dvgCIPinNameLO").Value = GridDataLO(i).Toruku.CommunicationName
                            Case Else
                                .Cells("dvgCIPinSignLO").Value = GridDataLO(i).FullColse.CommunicationSign
                                .Cells("dvgCIPinNameLO").Value = GridDataLO(i).FullColse.CommunicationName
                        End Select

                        'NoSetFlgの代わりに使用していただけ
                        If .Cells("dvgCIPinSignLO").Value = "" Then
                            .Visible = False
                        Else
                            .Visible = True
                        End If

                    End With

                Next

                If EO Then

                    Dim Max As Integer = GridDataEO.Length - 1
                    ' After the loop above, i equals GridDataLO.Length, so extension rows start
                    ' right after the last logical row. For example, 12 logical rows put extension
                    ' entry 0 at row 12.
                    Dim offset As Integer = i
                    For i = 0 To Max
                        With dvgExpDataLO.Rows(i + offset)
                            'ピン振り表示
                            .Cells("dvgCIPinNoLO").Value = CStr(GridDataEO(i).PinNo).PadLeft(2, CChar("0"))
                            Select Case g_Mode
                                Case 0
                                    .Cells("dvgCIPinSignLO").Value = GridDataEO(i).Position.CommunicationSign
                                    .Cells("dvgCIPinNameLO").Value = GridDataEO(i).Position.CommunicationName
                                Case 1
                                    .Cells("dvgCIPinSignLO").Value = GridDataEO(i).Speed.CommunicationSign
                                    .Cells("dvgCIPinNameLO").Value = GridDataEO(i).Speed.CommunicationName
                                Case 2
                                    .Cells("dvgCIPinSignLO").Value = GridDataEO(i).Toruku.CommunicationSign
                                    .Cells("dvgCIPinNameLO").Value = GridDataEO(i).Toruku.CommunicationName
                                Case Else
                                    .Cells("dvgCIPinSignLO").Value = GridDataEO(i).FullColse.CommunicationSign
                                    .Cells("dvgCIPinNameLO").Value = GridDataEO(i).FullColse.CommunicationName
                            End Select
                            If .Cells("dvgCIPinSignLO").Value = "" Then
                                .Visible = False
                            Else
                                .Visible = True
                            End If
                        End With
                    Next

                End If

                dvgExpDataLO.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

                ' Colouring runs last and its result becomes the return value, so True from the
                ' builders can still end as False.
                RtnVal = GetGridLODataSet()

            End If
        End If
        Return (RtnVal)
    End Function

    ''' <summary>
    ''' Fills GridDataLO from the Glb0.GLB_LogicalSignal entries whose CommunicationKind equals
    ''' m_ExpCode4 and whose NoSetFlg is False, in table order. It walks the whole array by Length
    ''' rather than by a separate count. Returns False when none match, which leaves GridDataLO
    ''' unchanged, or on an exception.
    ''' </summary>
    Private Function GetGridLODataObject() As Boolean
        Dim RtnVal As Boolean = False       'リターン値

        Try

            ' As in the other builders, the count ends as the last index. For example, four
            ' matches give ReDim GridDataLO(3).
            Dim Cnt As Integer = -1

            For i As Integer = 0 To Glb0.GLB_LogicalSignal.Length - 1
                If Glb0.GLB_LogicalSignal(i).CommunicationKind = m_ExpCode4 Then
                    If Glb0.GLB_LogicalSignal(i).NoSetFlg = False Then
                        Cnt += 1
                    End If
                End If
            Next

            If Cnt < 0 Then Exit Function

            ReDim GridDataLO(Cnt)

            ' Cnt is reused only to initialise element 0; the copy loop below indexes with j
            ' instead.
            Cnt = 0

            GridDataLO(Cnt).Initialize()          'クラスの初期化

            Dim j As Integer = 0

            For i As Integer = 0 To Glb0.GLB_LogicalSignal.Length - 1
                ' This filter must match the counting loop so that j ends exactly at the array
                ' length.
                If Glb0.GLB_LogicalSignal(i).CommunicationKind = m_ExpCode4 Then

                    If Glb0.GLB_LogicalSignal(i).NoSetFlg = False Then

                        ' クラスの初期化
                        GridDataLO(j).Initialize()

                        GridDataLO(j).PinNo = CType(Glb0.GLB_LogicalSignal(i).PinNo, Integer)
                        GridDataLO(j).NoSetFlg = Glb0.GLB_LogicalSignal(i).NoSetFlg
                        GridDataLO(j).CommunicationKind = Glb0.GLB_LogicalSignal(i).CommunicationKind
                        GridDataLO(j).Irrever = Glb0.GLB_LogicalSignal(i).Irrever
                        GridDataLO(j).SetPinNo = Glb0.GLB_LogicalSignal(i).SetPinNo
                        GridDataLO(j).Point = Glb0.GLB_LogicalSignal(i).Point

                        ' All four mode-specific sign and name pairs are copied, and GetGridLOData
                        ' shows one pair per row according to g_Mode.
                        GridDataLO(j).Position.CommunicationSign = Glb0.GLB_LogicalSignal(i).Position.CommunicationSign
                        GridDataLO(j).Position.CommunicationName = Glb0.GLB_LogicalSignal(i).Position.CommunicationName

                        GridDataLO(j).Speed.CommunicationSign = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                        GridDataLO(j).Speed.CommunicationName = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName

                        GridDataLO(j).Toruku.CommunicationSign = Glb0.GLB_LogicalSignal(i).Toruku.CommunicationSign
                        GridDataLO(j).Toruku.CommunicationName = Glb0.GLB_LogicalSignal(i).Toruku.CommunicationName

                        GridDataLO(j).FullColse.CommunicationSign = Glb0.GLB_LogicalSignal(i).FullColse.CommunicationSign
                        GridDataLO(j).FullColse.CommunicationName = Glb0.GLB_LogicalSignal(i).FullColse.CommunicationName

                        j = j + 1

                    End If

                End If
            Next

            RtnVal = True

        Catch ex As Exception

            RtnVal = False
        End Try

        Return (RtnVal)

    End Function

    ''' <summary>
    ''' Works like GetGridEIDataObject but selects GLB_ExtSignal entries whose CommunicationKind
    ''' equals m_ExpCode4. It fills GridDataEO, which supplies the extension rows of dvgExpDataLO.
    ''' </summary>
    Private Function GetGridEODataObject() As Boolean
        Dim RtnVal As Boolean = False       'リターン値

        Try

            Dim MaxC4 As Integer = -1 '行数(セット可能分のみのオブジェクト数)

            'ピン数取得
            For i As Integer = 0 To Glb0.GLB_ExtSignalCount - 1

                If Glb0.GLB_ExtSignal(i).CommunicationKind = m_ExpCode4 Then
                    If Glb0.GLB_ExtSignal(i).NoSetFlg = False Then
                        MaxC4 += 1
                    End If
                End If
            Next

            ' Leaving here skips the ReDim, so GridDataEO keeps any earlier contents.
            ' GetGridLOData therefore relies on the False result, not on the array, to know there
            ' are no extension rows.
            If MaxC4 < 0 Then
                Exit Function
            End If

            '配列の確保
            ReDim GridDataEO(MaxC4)

            Dim j As Integer = 0
            GridDataEO(j).Initialize() 'クラスの初期化

            For i As Integer = 0 To Glb0.GLB_ExtSignalCount - 1
                ' Must apply the same two conditions as the counting loop above, or j would not
                ' line up with MaxC4.
                If Glb0.GLB_ExtSignal(i).CommunicationKind = m_ExpCode4 Then
                    If Glb0.GLB_ExtSignal(i).NoSetFlg = False Then
                        GridDataEO(j).Initialize() 'クラスの初期化
                        GridDataEO(j).PinNo = Glb0.GLB_ExtSignal(i).PinNo
                        GridDataEO(j).NoSetFlg = Glb0.GLB_ExtSignal(i).NoSetFlg
                        GridDataEO(j).CommunicationKind = Glb0.GLB_ExtSignal(i).CommunicationKind
                        GridDataEO(j).Irrever = Glb0.GLB_ExtSignal(i).Irrever
                        GridDataEO(j).SetPinNo = Glb0.GLB_ExtSignal(i).SetPinNo
                        GridDataEO(j).Point = Glb0.GLB_ExtSignal(i).Point
                        GridDataEO(j).Position.CommunicationSign = Glb0.GLB_ExtSignal(i).Position.CommunicationSign
                        GridDataEO(j).Position.CommunicationName = Glb0.GLB_ExtSignal(i).Position.CommunicationName

                        GridDataEO(j).Speed.CommunicationSign = Glb0.GLB_ExtSignal(i).Speed.CommunicationSign
                        GridDataEO(j).Speed.CommunicationName = Glb0.GLB_ExtSignal(i).Speed.CommunicationName

                        GridDataEO(j).Toruku.CommunicationSign = Glb0.GLB_ExtSignal(i).Toruku.CommunicationSign
                        GridDataEO(j).Toruku.CommunicationName = Glb0.GLB_ExtSignal(i).Toruku.CommunicationName

                        GridDataEO(j).FullColse.CommunicationSign = Glb0.GLB_ExtSignal(i).FullColse.CommunicationSign
                        GridDataEO(j).FullColse.CommunicationName = Glb0.GLB_ExtSignal(i).FullColse.CommunicationName

                        j = j + 1

                    End If

                End If

            Next

            RtnVal = True

        Catch ex As Exception

            RtnVal = False
        End Try

        Return (RtnVal)

    End Function
    ''' <summary>
    ''' Colours the sign cell of each dvgExpDataLO row. Rows 0 to GridDataLO.Length - 1 are coloured
    ''' by the pin number shown in the row, using the same eight-pins-per-value mapping onto
    ''' Glb0.GLB_Amplifier(34) to (41) as GetGridLIDataSet. Then one row per GridDataEO element is
    ''' coloured by successive bits of GLB_AmplifierExt.Output.
    ''' </summary>
    Private Function GetGridLODataSet() As Boolean
        'グリッド内容更新
        Dim RtnVal As Boolean = False      'リターン値
        Dim Kosuu As Integer
        Dim i As Integer
        Dim KIHON As Long = 0

        Try
            For Kosuu = 0 To GridDataLO.Length - 1
                With dvgExpDataLO.Rows(Kosuu)
                    KIHON = 0
                    ' The pin cell holds the padded string written by GetGridLOData. For example,
                    ' "09" is late-bound to 9, 9 \ 8 = 1, and 9 Mod 8 = 1 > 0 selects value 35.
                    Select Case .Cells("dvgCIPinNoLO").Value \ 8 'インデックス
                        Case 0
                            KIHON = Glb0.GLB_Amplifier(34).Value
                        Case 1
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(35).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(34).Value
                            End If
                        Case 2
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(36).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(35).Value
                            End If
                        Case 3
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(37).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(36).Value
                            End If
                        Case 4
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(38).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(37).Value
                            End If
                        Case 5
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(39).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(38).Value
                            End If
                        Case 6
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(40).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(39).Value
                            End If
                        Case 7
                            If .Cells("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                KIHON = Glb0.GLB_Amplifier(41).Value
                            Else
                                KIHON = Glb0.GLB_Amplifier(40).Value
                            End If
                        ' Only pin 64 reads a value here (value 41, bit 7). Pins 65 to 71 keep 0,
                        ' and like all higher pins under Case Else they show as off.
                        Case 8
                            If .Cells("dvgCIPinNoLO").Value Mod 8 = 0 Then
                                KIHON = Glb0.GLB_Amplifier(41).Value
                            End If
                        Case Else
                            KIHON = 0
                    End Select

                    ' For example, "09" tests bit 0 (mask 1) of value 35, and "24" gives 24 \ 8 =
                    ' 3 with remainder 0, so it tests bit 7 of value 36. A set bit gives
                    ' m_CellStyle_Red.
                    If CStr(IIf((KIHON And (1 << IIf(.Cells("dvgCIPinNoLO").Value Mod 8 = 0, 7, .Cells("dvgCIPinNoLO").Value Mod 8 - 1))) = 0, "0", "1")) = "1" Then
                        .Cells("dvgCIPinSignLO").Style = m_CellStyle_Red
                    Else
                        .Cells("dvgCIPinSignLO").Style = m_CellStyle_Rose
                    End If
                End With
            Next

            RtnVal = True
        Catch ex As Exception
            RtnVal = False
        End Try

        '拡張端子分
        If Kosuu < dvgExpDataLO.RowCount Then
            Try
                ' Extension row i takes bit i of GLB_AmplifierExt.Output, so i = 3 tests mask 8; a
                ' clear bit gives Rose and a set bit gives Red. Any exception ends the pass
                ' silently without changing RtnVal.
                For i = 0 To GridDataEO.Length - 1
                    With dvgExpDataLO.Rows(Kosuu + i)
                        If (CUInt(Glb0.GLB_AmplifierExt.Output And CType(2 ^ (i), Long)) = 0UL) Then
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Rose
                        Else
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Red
                        End If
                    End With
                Next
            Catch ex As Exception
            End Try
        End If

        Return (RtnVal)
    End Function

End Class
End Namespace
