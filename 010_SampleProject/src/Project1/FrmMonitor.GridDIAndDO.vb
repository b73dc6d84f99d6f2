' Builds and refreshes the monitor form's DI and DO grids from the global pin-assignment tables.
' GetGridDIDataObject sizes GridDataDI in a counting pass and then fills it in a second pass. Both
' passes read the input-kind entries of one source table, chosen by fPlay, GLB_SignalConvCount and
' fPressEnable, followed by those of GLB_CN8_PinAssign. GetGridDIDataSet walks GridDataDI
' alongside the rows of dvgInpDataDI and colours each row's sign cell by testing one bit of a
' GLB_Amplifier word. GetGridDOData lays out dvgExpDataDO, calls GetGridDODataObject, fills the
' rows from GridDataDO in the mode given by g_Mode, and returns what GetGridDODataSet returns.
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of placeholder rows that fit the DO grid's height. GetGridDOData computes it while
    ''' LoadFlg is False and compares it with GridDataDO.Length to decide whether the row count must
    ''' be rewritten. When LoadFlg is True it keeps its earlier value.
    ''' </summary>
    Private cb As Integer


    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    '------     DI　設定 取得                                               ------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Function GetGridDIDataObject() As Boolean

        ' Returns True only when at least one entry matched and both passes ran to the end. With
        ' no match it returns False and leaves GridDataDI as it was. Any exception, including a
        ' write past the end of the array, is caught and also gives False.
        GetGridDIDataObject = False
        Dim iMaxGridCount As Integer
        Try
            ' Starts at -1 so that after counting it holds the highest index, not the count. Three
            ' matches leave 2, and ReDim GridDataDI(2) then makes exactly three slots.
            iMaxGridCount = -1
            ''テーブル設定
            If fPlay Then
                ' In play mode every input-kind entry is counted with no NoSetFlg check, which
                ' matches the fill pass below, where every such entry is copied.
                For i2 As Integer = 0 To GLB_PhysicalSignal.Length - 1
                    If GLB_PhysicalSignal(i2).CommunicationKind = m_InpCode1 Then
                        iMaxGridCount = iMaxGridCount + 1
                    End If
                Next
            ElseIf GLB_SignalConvCount > 0 AndAlso Not fPressEnable Then
                For i2 As Integer = 0 To GLB_PinAssign_Press.Length - 1
                    ' Entries of any other communication kind are skipped in both the count and
                    ' the fill.
                    Select Case GLB_PinAssign_Press(i2).CommunicationKind
                        Case m_InpCode1
                            If Not GLB_PinAssign_Press(i2).NoSetFlg Then
                                iMaxGridCount = iMaxGridCount + 1
                            End If
                        Case Else
                            Continue For
                    End Select
                Next
            Else
                For i2 As Integer = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(i2).CommunicationKind
                        Case m_InpCode1
                            If Not GLB_PinAssign(i2).NoSetFlg Then
                                iMaxGridCount = iMaxGridCount + 1
                            End If
                        Case Else
                            Continue For
                    End Select
                Next
            End If

            ' CN8 entries are counted whichever branch ran above. They are written after the
            ' chosen table's entries, so they always sit at the tail of GridDataDI.
            For i2 As Integer = 0 To GLB_CN8_PinAssign.Length - 1
                Select Case GLB_CN8_PinAssign(i2).CommunicationKind
                    Case m_InpCode1
                        If Not GLB_CN8_PinAssign(i2).NoSetFlg Then
                            iMaxGridCount = iMaxGridCount + 1
                        End If
                    Case Else
                        Continue For
                End Select
            Next
            ' With nothing to show, the function leaves before the ReDim, so the old array
            ' survives and the result stays False.
            If iMaxGridCount < 0 Then
                Exit Function
            End If

            ' ReDim without Preserve discards every old entry. iMaxGridCount is then reused as the
            ' write index, starting from 0.
            ReDim GridDataDI(iMaxGridCount)
            iMaxGridCount = 0
            ' テーブル の初期化：Pinアサイン-----------------------------------------------------------------------
            GridDataDI(iMaxGridCount).Initialize()       'セットPinNo の初期化

            '-----  　Pin の描画------------------------
            If fPlay Then
                ' Play-mode rows copy the pin numbers and the signal signs and names from
                ' GLB_PhysicalSignal. They do not copy the flags or values: they force NoSetFlg
                ' True, Irrever False, and Point and every signal Value to 0, and they are tagged
                ' as CN5.
                For i2 As Integer = 0 To GLB_PhysicalSignal.Length - 1
                    Select Case GLB_PhysicalSignal(i2).CommunicationKind
                        Case m_InpCode1
                            With GridDataDI(iMaxGridCount)
                                .PinNo = GLB_PhysicalSignal(i2).PinNo
                                .DispPinNo = GLB_PhysicalSignal(i2).DispPinNo
                                .NoSetFlg = True
                                .CommunicationKind = GLB_PhysicalSignal(i2).CommunicationKind
                                .Irrever = False
                                .SetPinNo = GLB_PhysicalSignal(i2).SetPinNo
                                .DispSetPinNo = GLB_PhysicalSignal(i2).DispSetPinNo
                                .Point = 0
                                .Position.CommunicationSign = GLB_PhysicalSignal(i2).Position.CommunicationSign
                                .Position.CommunicationName = GLB_PhysicalSignal(i2).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_PhysicalSignal(i2).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_PhysicalSignal(i2).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_PhysicalSignal(i2).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_PhysicalSignal(i2).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_PhysicalSignal(i2).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_PhysicalSignal(i2).FullColse.CommunicationName
                                .Position.Value = 0
                                .Speed.Value = 0
                                .Toruku.Value = 0
                                .FullColse.Value = 0
                                .AssignConnector = AssignConnector.CN5
                            End With
                            ' The write index moves only for matched entries, which keeps it in
                            ' step with the count taken above. If the filters in the two passes
                            ' ever differ, the index can run past the array, and the Catch turns
                            ' that into False.
                            iMaxGridCount = iMaxGridCount + 1

                        Case Else
                            Continue For
                    End Select
                Next
            ElseIf GLB_SignalConvCount > 0 AndAlso Not fPressEnable Then
                ' Copies every field, including each signal set's Value, from GLB_PinAssign_Press
                ' and tags the row as connector CN5.
                For i2 As Integer = 0 To GLB_PinAssign_Press.Length - 1
                    Select Case GLB_PinAssign_Press(i2).CommunicationKind
                        Case m_InpCode1
                            ' Entries flagged NoSetFlg are neither copied nor counted, and their
                            ' slot is not initialised, so the write index stays within the array.
                            If GLB_PinAssign_Press(i2).NoSetFlg Then
                            Else
                                GridDataDI(iMaxGridCount).Initialize()       'セットPinNo の初期化
                                With GridDataDI(iMaxGridCount)
                                    .PinNo = GLB_PinAssign_Press(i2).PinNo
                                    .DispPinNo = GLB_PinAssign_Press(i2).DispPinNo
                                    .NoSetFlg = GLB_PinAssign_Press(i2).NoSetFlg
                                    .CommunicationKind = GLB_PinAssign_Press(i2).CommunicationKind
                                    .Irrever = GLB_PinAssign_Press(i2).Irrever
                                    .SetPinNo = GLB_PinAssign_Press(i2).SetPinNo
                                    .DispSetPinNo = GLB_PinAssign_Press(i2).DispSetPinNo
                                    .Point = GLB_PinAssign_Press(i2).Point
                                    .Position.CommunicationSign = GLB_PinAssign_Press(i2).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_PinAssign_Press(i2).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_PinAssign_Press(i2).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_PinAssign_Press(i2).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_PinAssign_Press(i2).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_PinAssign_Press(i2).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_PinAssign_Press(i2).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_PinAssign_Press(i2).FullColse.CommunicationName
                                    .Position.Value = GLB_PinAssign_Press(i2).Position.Value
                                    .Speed.Value = GLB_PinAssign_Press(i2).Speed.Value
                                    .Toruku.Value = GLB_PinAssign_Press(i2).Toruku.Value
                                    .FullColse.Value = GLB_PinAssign_Press(i2).FullColse.Value
                                    .AssignConnector = AssignConnector.CN5
                                End With
                                iMaxGridCount = iMaxGridCount + 1
                            End If
                        Case Else
                            Continue For
                    End Select
                Next
            Else
                ' Same field-by-field copy from GLB_PinAssign, used when neither play mode nor the
                ' press table applies.
                For i2 As Integer = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(i2).CommunicationKind
                        Case m_InpCode1
                            If GLB_PinAssign(i2).NoSetFlg Then
                            Else
                                GridDataDI(iMaxGridCount).Initialize()       'セットPinNo の初期化
                                With GridDataDI(iMaxGridCount)
                                    .PinNo = GLB_PinAssign(i2).PinNo
                                    .DispPinNo = GLB_PinAssign(i2).DispPinNo
                                    .NoSetFlg = GLB_PinAssign(i2).NoSetFlg
                                    .CommunicationKind = GLB_PinAssign(i2).CommunicationKind
                                    .Irrever = GLB_PinAssign(i2).Irrever
                                    .SetPinNo = GLB_PinAssign(i2).SetPinNo
                                    .DispSetPinNo = GLB_PinAssign(i2).DispSetPinNo
                                    .Point = GLB_PinAssign(i2).Point
                                    .Position.CommunicationSign = GLB_PinAssign(i2).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_PinAssign(i2).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_PinAssign(i2).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_PinAssign(i2).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_PinAssign(i2).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_PinAssign(i2).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_PinAssign(i2).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_PinAssign(i2).FullColse.CommunicationName
                                    .Position.Value = GLB_PinAssign(i2).Position.Value
                                    .Speed.Value = GLB_PinAssign(i2).Speed.Value
                                    .Toruku.Value = GLB_PinAssign(i2).Toruku.Value
                                    .FullColse.Value = GLB_PinAssign(i2).FullColse.Value
                                    .AssignConnector = AssignConnector.CN5
                                End With
                                iMaxGridCount = iMaxGridCount + 1
                            End If
                        Case Else
                            Continue For
                    End Select
                Next
            End If
            ' The write index carries on from where the table pass above stopped, so CN8 rows
            ' follow directly after those rows with no gap.
            For i2 As Integer = 0 To GLB_CN8_PinAssign.Length - 1
                Select Case GLB_CN8_PinAssign(i2).CommunicationKind
                    Case m_InpCode1
                        If GLB_CN8_PinAssign(i2).NoSetFlg Then
                        Else
                            GridDataDI(iMaxGridCount).Initialize()       'セットPinNo の初期化
                            With GridDataDI(iMaxGridCount)
                                .PinNo = GLB_CN8_PinAssign(i2).PinNo
                                .DispPinNo = GLB_CN8_PinAssign(i2).DispPinNo
                                .NoSetFlg = GLB_CN8_PinAssign(i2).NoSetFlg
                                .CommunicationKind = GLB_CN8_PinAssign(i2).CommunicationKind
                                .Irrever = GLB_CN8_PinAssign(i2).Irrever
                                .SetPinNo = GLB_CN8_PinAssign(i2).SetPinNo
                                .DispSetPinNo = GLB_CN8_PinAssign(i2).DispSetPinNo
                                .Point = GLB_CN8_PinAssign(i2).Point
                                .Position.CommunicationSign = GLB_CN8_PinAssign(i2).Position.CommunicationSign
                                .Position.CommunicationName = GLB_CN8_PinAssign(i2).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_CN8_PinAssign(i2).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_CN8_PinAssign(i2).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_CN8_PinAssign(i2).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_CN8_PinAssign(i2).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_CN8_PinAssign(i2).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_CN8_PinAssign(i2).FullColse.CommunicationName
                                ' Unlike the other passes, every signal set's Value is set to 1
                                ' instead of being copied, and the connector is CN8. In the DO
                                ' grid a Value of 0 combined with Irrever hides a row, so these
                                ' settings decide row visibility in GetGridDOData.
                                .Position.Value = 1
                                .Speed.Value = 1
                                .Toruku.Value = 1
                                .FullColse.Value = 1
                                .AssignConnector = AssignConnector.CN8
                            End With
                            iMaxGridCount = iMaxGridCount + 1
                        End If
                    Case Else
                        Continue For
                End Select
            Next

            GetGridDIDataObject = True
        Catch ex As Exception
            GetGridDIDataObject = False
        End Try


    End Function

    ''--------------------------------------------------------------------------------------
    ''      GetGridDIDataSet() モーション DI の　確定
    ''--------------------------------------------------------------------------------------
    Private Function GetGridDIDataSet() As Boolean

        ' Colours the sign cell of each DI grid row from live amplifier bits. Row i of
        ' dvgInpDataDI is paired with slot i of GridDataDI, so the grid needs at least
        ' GridDataDI.Length rows. A missing row or an unset GridDataDI throws; the exception is
        ' printed to the debug output and the function returns False.
        GetGridDIDataSet = False

        Dim iGridCount As Integer

        Dim ValueList As Long
        ''GridDataDI(iGridCount)内のパラメータを詰めていく
        Try
            For iGridCount = 0 To GridDataDI.Length - 1
                Dim data As DataGridViewRow = dvgInpDataDI.Rows(iGridCount)
                ' Reset for each row, so a CN5 pin that reaches no word tests against 0 and shows
                ' as off. Values 57 to 63 land in Case 7 with a nonzero remainder and read
                ' nothing.
                ValueList = 0
                Dim strPinNo As String
                Dim ires As Integer
                strPinNo = data.Cells("dvgCIPinNoDI").Value
                ' The row's pin number text is looked up against GridDataDI. The resulting ires
                ' picks both the amplifier word and the bit tested below.
                ires = GetGridParaPinNo(strPinNo, GridDataDI)

                ' The connector is read back from the row's connector cell, not from GridDataDI.
                If data.Cells("dvgCIConnectorDI").Value = AssignConnector.CN5 Then
                    ' ires is taken as 1-based: pins 1 to 8 read word 26, 9 to 16 read word 27,
                    ' and so on, so the word is 26 + (ires - 1) \ 8. A multiple of 8 belongs to
                    ' the lower word, which is why each case checks ires Mod 8. Only 1 to 56 reach
                    ' a word; above 56 they fall to Case Else and always show as off.
                    Select Case ires \ 8
                        Case 0
                            ValueList = GLB_Amplifier(26).Value
                        Case 1
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(27).Value
                            Else
                                ValueList = GLB_Amplifier(26).Value
                            End If
                        Case 2
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(28).Value
                            Else
                                ValueList = GLB_Amplifier(27).Value
                            End If
                        Case 3
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(29).Value
                            Else
                                ValueList = GLB_Amplifier(28).Value
                            End If
                        Case 4
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(30).Value
                            Else
                                ValueList = GLB_Amplifier(29).Value
                            End If
                        Case 5
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(31).Value
                            Else
                                ValueList = GLB_Amplifier(30).Value
                            End If
                        Case 6
                            If (ires Mod 8) > 0 Then
                                ValueList = GLB_Amplifier(32).Value
                            Else
                                ValueList = GLB_Amplifier(31).Value
                            End If
                        Case 7
                            If (ires Mod 8) = 0 Then
                                ValueList = GLB_Amplifier(32).Value
                            End If
                        Case Else
                            ValueList = 0
                    End Select
                Else
                    ' Every pin on a connector other than CN5 reads the same word 33. Only the bit
                    ' position still depends on ires.
                    ValueList = GLB_Amplifier(33).Value
                End If

                ' The bit index is (ires Mod 8) - 1, or 7 when ires is a multiple of 8. So ires 3
                ' tests word 26 bit 2, ires 10 tests word 27 bit 1, and ires 16 tests word 27 bit
                ' 7. A set bit gives the red style and a clear bit the rose style.
                If CStr(IIf((ValueList And (1 << IIf((ires Mod 8) = 0, 7, (ires Mod 8) - 1))) = 0, "0", "1")) = "1" Then
                    data.Cells("dvgCIPinSignDI").Style = m_CellStyle_Red
                Else
                    data.Cells("dvgCIPinSignDI").Style = m_CellStyle_Rose
                End If
            Next iGridCount

            GetGridDIDataSet = True
        Catch ex As Exception
            Debug.Print(ex.Message)
            GetGridDIDataSet = False
        End Try

    End Function

    ''-----------------------------------------------------------------------------------------------------------------------------------------------------
    ''--   DO　取得                              ------------------------------------------------------------------------------
    ''-----------------------------------------------------------------------------------------------------------------------------------------------------
    Private Function GetGridDOData(ByVal p_SyoriFlg As Boolean) As Boolean
        ' Prepares and fills the DO grid. It returns GetGridDODataSet's result only when
        ' p_SyoriFlg is True, GridDataDO is set and its first entry has a PinNo of 0 or more;
        ' every other path returns False. There is no Try block, so exceptions reach the caller.
        ' The block below runs only while LoadFlg is False: it places the grid level with the DI
        ' grid, disables it and blanks its single row.
        If Not LoadFlg Then
            With dvgExpDataDO
                .Top = dvgInpDataDI.Top        '10
                .Height = m_DOHeight           '171
                .Enabled = False               '無効に設定
                .RowCount = 1
                Dim i2 As Integer = 0
                .Rows(i2).Cells("dvgCOChkDO").Value = False
                .Rows(i2).Cells("dvgCOPinSignDO").Value = ""
                .Rows(i2).Cells("dvgCOPinNoDO").Value = ""
                .Rows(i2).Cells("dvgCOPinNameDO").Value = ""

                ' Rows are taken as 20 pixels high, and one row is dropped when more than one
                ' fits. A height of 171 gives 171 \ 20 = 8, then cb = 7 placeholder rows, with row
                ' 0 selected. A height under 20 gives 0, which leaves the single blank row and no
                ' selection.
                cb = .Height \ 20
                If cb > 1 Then
                    cb = cb - 1
                End If
                If cb > 0 Then
                    .RowCount = cb
                    .Rows(0).Selected = True
                End If
            End With
        End If


        ' Filling runs only when p_SyoriFlg is True. GetGridDODataObject is called first, and
        ' GridDataDO is read only after it returns.
        If p_SyoriFlg Then
            '--------------
            GetGridDODataObject()
            ''GridのDOGridData(Grid No.)内のパラメータを詰めていく
            Dim iri4 As Integer
            iri4 = 0
            If Not GridDataDO Is Nothing Then
                ' GridDataDO must hold at least one entry, since entry 0 is read without a length
                ' check. A negative PinNo there skips all filling and leaves the placeholder rows
                ' in place.
                If GridDataDO(iri4).PinNo >= 0 Then

                    If LoadFlg = False Then
                        Dim Width As Integer = 0 'dvgExpDataDO幅調整用
                        ' ObjectListにより書式をセット
                        With dvgExpDataDO
                            ' Enabled here only on this path; the grid stays disabled when
                            ' GridDataDO is unset or its first PinNo is negative.
                            .Enabled = True
                            ' The row count is rewritten only when it differs from cb, so when the
                            ' lengths match the placeholder rows are reused and overwritten below.
                            If GridDataDO.Length > cb OrElse GridDataDO.Length < cb Then
                                .RowCount = GridDataDO.Length
                            End If
                            .ColumnHeadersHeight = 20     'ヘッダー高さを設定
                            .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle   'ヘッダーのスタイルを設定
                            .DefaultCellStyle = m_DefaultCellStyle
                        End With

                        ' Each visible column's width is added to Width. With all five visible
                        ' that is 25 + 70 + 35 + 132 + 70 = 332, and the grid is then set 22
                        ' pixels wider, at 354.
                        With dvgCOChkDO
                            .MinimumWidth = 25
                            .Width = 25
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible Then Width += .Width
                        End With

                        With dvgCOPinSignDO
                            ' Header texts come from string resources, so the grid shows them in
                            ' the form's resource language.
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinSignHeader").ToString
                            .MinimumWidth = 5
                            .Width = 70
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible Then Width += .Width
                        End With

                        With dvgCOPinNoDO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinNoHeader").ToString
                            .MinimumWidth = 5
                            .Width = 35
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible Then Width += .Width
                        End With

                        With dvgCOPinNameDO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinNameHeader").ToString
                            .MinimumWidth = 5
                            .Width = 132
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            If .Visible Then Width += .Width
                        End With

                        With dvgCOConnectorDO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_ConnectorHeader").ToString
                            .MinimumWidth = 5
                            .Width = 70
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            If .Visible Then Width += .Width
                        End With
                        dvgExpDataDO.Width = Width + 22
                    Else
                        ' On later calls only the row count is adjusted. Column widths, header
                        ' texts and styles are left as they are.
                        Dim setting_target As DataGridViewEx = dvgExpDataDO
                        If GridDataDO.Length > cb OrElse GridDataDO.Length < cb Then
                            setting_target.RowCount = GridDataDO.Length
                        End If
                    End If     '----------------------------

                    Dim iGridCount As Integer
                    For iGridCount = 0 To GridDataDO.Length - 1

                        ' Every row is made visible again first, so rows hidden by an earlier call
                        ' are judged afresh against the current data.
                        dvgExpDataDO.Rows(iGridCount).Visible = True
                        Dim data As DataGridViewRow = dvgExpDataDO.Rows(iGridCount)
                        ' For rows not on CN5, the check column's cell is swapped for an empty
                        ' text cell, so only CN5 rows keep that column's own cell type.
                        If GridDataDO(iGridCount).AssignConnector <> AssignConnector.CN5 Then
                            Dim cnt As DataGridViewTextBoxCell = New DataGridViewTextBoxCell
                            data.Cells("dvgCOChkDO") = cnt
                            data.Cells("dvgCOChkDO").Value = ""
                        End If
                        data.Cells("dvgCOPinNoDO").Value = GridDataDO(iGridCount).DispPinNo
                        ' g_Mode picks which of the four signal sets supplies the sign and name
                        ' shown; any value other than 0, 1 or 2 uses FullColse. In each mode, a
                        ' row whose Irrever is True is hidden when that set's Value is 0.
                        Select Case g_Mode
                            Case 0      '--- 振動抑制画面
                                data.Cells("dvgCOPinSignDO").Value = GridDataDO(iGridCount).Position.CommunicationSign
                                data.Cells("dvgCOPinNameDO").Value = GridDataDO(iGridCount).Position.CommunicationName

                                If GridDataDO(iGridCount).Irrever Then
                                    If GridDataDO(iGridCount).Position.Value = 0 Then
                                        data.Visible = False
                                    End If
                                End If

                            Case 1      '--- 速度FB  　I/O設定(ユーザー設定画面)
                                data.Cells("dvgCOPinSignDO").Value = GridDataDO(iGridCount).Speed.CommunicationSign
                                data.Cells("dvgCOPinNameDO").Value = GridDataDO(iGridCount).Speed.CommunicationName

                                If GridDataDO(iGridCount).Irrever Then
                                    If GridDataDO(iGridCount).Speed.Value = 0 Then
                                        data.Visible = False
                                    End If
                                End If

                            Case 2      '--- トルクFB
                                data.Cells("dvgCOPinSignDO").Value = GridDataDO(iGridCount).Toruku.CommunicationSign
                                data.Cells("dvgCOPinNameDO").Value = GridDataDO(iGridCount).Toruku.CommunicationName

                                If GridDataDO(iGridCount).Irrever Then
                                    If GridDataDO(iGridCount).Toruku.Value = 0 Then
                                        data.Visible = False
                                    End If
                                End If

                            Case Else      '--- フルクローズ位置FB　
                                data.Cells("dvgCOPinSignDO").Value = GridDataDO(iGridCount).FullColse.CommunicationSign
                                data.Cells("dvgCOPinNameDO").Value = GridDataDO(iGridCount).FullColse.CommunicationName

                                If GridDataDO(iGridCount).Irrever Then
                                    If GridDataDO(iGridCount).FullColse.Value = 0 Then
                                        data.Visible = False
                                    End If
                                End If

                        End Select
                        data.Cells("dvgCOConnectorDO").Value = CType(GridDataDO(iGridCount).AssignConnector, String)

                        ' A row is hidden when its SetPinNo is positive and equals the PinNo of
                        ' any earlier row, so of two entries tied this way only the earlier one
                        ' stays visible. Row 0 is never hidden by this check, though the Irrever
                        ' rule above can still hide it.
                        If (GridDataDO(iGridCount).SetPinNo > 0) And (iGridCount > 0) Then
                            For i As Int16 = 0 To iGridCount - 1
                                If (GridDataDO(i).PinNo = GridDataDO(iGridCount).SetPinNo) Then
                                    dvgExpDataDO.Rows(iGridCount).Visible = False
                                    Exit For
                                End If
                            Next
                        End If

                    Next iGridCount

                    dvgExpDataDO.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle

                    ' Reached only on the fill path, after every row is set; the DO grid's final
                    ' result is whatever GetGridDODataSet reports.
                    GetGridDOData = GetGridDODataSet()


                End If
            End If
        End If        ' iSyoriFlg

    End Function

End Class
End Namespace
