' Builds and refreshes two monitor grids on the form: one for outputs matching m_ExpCode1
' (GridDataDO, shown in dvgExpDataDO) and one for logical inputs matching m_InpCode4 (GridDataLI
' plus optional GridDataEI, shown in dvgInpDataLI). Each list is built in two passes over global
' signal tables: the first counts matches to size the array, and the second copies fields into it.
' GetGridDODataSet then reads each output grid row's pin and connector, picks a bit from an
' amplifier status word, and colours the row. GetGridLIData resets the input grid layout, rebuilds
' both input lists, fills rows for the current g_Mode, and finishes with GetGridLIDataSet. The
' field cc and the flag LoadFlg carry the input grid's layout state from one call to the next.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form
#Region "変換対象モニタ用変数"
#End Region
#Region "定数定義"
    'モニター部の高さ

    '画面グリッド用定数
#End Region
#Region "モニター部グリッド表示用変数"
    '各グリッド用部品
    ''' <summary>
    ''' Holds the blank-row count from the last layout. Later calls, including ones with LoadFlg
    ''' True, compare the data count against it.
    ''' </summary>
    Private cc As Integer
#End Region


#Region "DO用データグリッドオブジェクト　取得"
    ''' <summary>
    ''' DO用データグリッドオブジェクト　取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>GLB_CtlDataオブジェクトをGridDataコレクションオブジェクトへ移す</remarks>
    Private Function GetGridDODataObject() As Boolean
        ' The result stays False when no pin matches or any step throws, and becomes True only
        ' after both passes finish.
        Dim w_Ret As Boolean = False
        Try
            Dim i As Integer
            Dim s As String
            ' w_Data starts at -1, so after counting it holds the highest index rather than the
            ' count. Three matches leave it at 2, which is the bound ReDim expects.
            Dim w_Data As Integer = -1
            Dim realLength As Integer

            '領域数を検索（可変配列用）
            If fPlay = True Then
                ' The counting pass picks one CN5 source. With fPlay set it uses physical signals
                ' and counts by kind alone, with no NoSetFlg filter. The fill pass below repeats
                ' the same source choice and filters; the two must stay in step, or the fill
                ' writes past the end of the array.
                realLength = Glb0.GLB_PhysicalSignal.Length - 1
                For i = 0 To realLength
                    If Glb0.GLB_PhysicalSignal(i).CommunicationKind = m_ExpCode1 Then
                        w_Data += 1
                    End If
                Next
            Else
                ' The press table is used only when GLB_SignalConvCount is positive and
                ' fPressEnable is False. Every other combination falls through to GLB_PinAssign.
                If Glb0.GLB_SignalConvCount > 0 AndAlso Not fPressEnable Then
                    Dim pinLength As Integer = Glb0.GLB_PinAssign_Press.Length - 1
                    For i = 0 To pinLength
                        If Glb0.GLB_PinAssign_Press(i).CommunicationKind = m_ExpCode1 AndAlso Not Glb0.GLB_PinAssign_Press(i).NoSetFlg Then
                            w_Data += 1
                        End If
                    Next
                Else
                    Dim pinLength As Integer = Glb0.GLB_PinAssign.Length - 1
                    For i = 0 To pinLength
                        If Glb0.GLB_PinAssign(i).CommunicationKind = m_ExpCode1 AndAlso Not Glb0.GLB_PinAssign(i).NoSetFlg Then
                            w_Data += 1
                        End If
                    Next
                End If
            End If
            ' CN8 pins are counted whatever fPlay is, and they are filled after all CN5 pins, so
            ' in GridDataDO they always follow the CN5 entries.
            For i = 0 To Glb0.GLB_CN8_PinAssign.Length - 1
                s = Glb0.GLB_CN8_PinAssign(i).CommunicationKind
                If s = m_ExpCode1 AndAlso Not Glb0.GLB_CN8_PinAssign(i).NoSetFlg Then
                    w_Data += 1
                End If
            Next

            ' When nothing matches, w_Data is still -1 and GridDataDO is neither resized nor
            ' cleared, so it keeps whatever an earlier call left in it.
            If w_Data >= 0 Then
                ' Example: 3 matching CN5 pins and 2 matching CN8 pins give w_Data 4 and a
                ' five-slot array with indices 0 to 4.
                ReDim GridDataDO(w_Data) '可変配列の再定義
                ' From here on, w_Data is reused as the write index into the new array.
                w_Data = 0
                ' Slot 0 is reset here. The pin-table branches also reset each slot just before
                ' filling it.
                GridDataDO(w_Data).Initialize()
                'CN5
                If fPlay = True Then
                    realLength = Glb0.GLB_PhysicalSignal.Length - 1
                    For i = 0 To realLength
                        s = Glb0.GLB_PhysicalSignal(i).CommunicationKind
                        If s = m_ExpCode1 Then
                            With GridDataDO(w_Data)
                                .PinNo = Glb0.GLB_PhysicalSignal(i).PinNo
                                .DispPinNo = Glb0.GLB_PhysicalSignal(i).DispPinNo
                                ' Physical-signal rows are written with NoSetFlg True, Irrever
                                ' False, Point 0 and all four values 0, whatever the source entry
                                ' holds.
                                .NoSetFlg = True
                                .CommunicationKind = Glb0.GLB_PhysicalSignal(i).CommunicationKind
                                .Irrever = False
                                .SetPinNo = Glb0.GLB_PhysicalSignal(i).SetPinNo
                                .DispSetPinNo = Glb0.GLB_PhysicalSignal(i).DispSetPinNo
                                .Point = 0
                                .Position.CommunicationSign = Glb0.GLB_PhysicalSignal(i).Position.CommunicationSign
                                .Position.CommunicationName = Glb0.GLB_PhysicalSignal(i).Position.CommunicationName
                                .Speed.CommunicationSign = Glb0.GLB_PhysicalSignal(i).Speed.CommunicationSign
                                .Speed.CommunicationName = Glb0.GLB_PhysicalSignal(i).Speed.CommunicationName
                                .Toruku.CommunicationSign = Glb0.GLB_PhysicalSignal(i).Toruku.CommunicationSign
                                .Toruku.CommunicationName = Glb0.GLB_PhysicalSignal(i).Toruku.CommunicationName
                                .FullColse.CommunicationSign = Glb0.GLB_PhysicalSignal(i).FullColse.CommunicationSign
                                .FullColse.CommunicationName = Glb0.GLB_PhysicalSignal(i).FullColse.CommunicationName
                                .Position.Value = 0
                                .Speed.Value = 0
                                .Toruku.Value = 0
                                .FullColse.Value = 0
                                ' This connector tag is what separates CN5 entries from CN8
                                ' entries in the list.
                                .AssignConnector = AssignConnector.CN5
                            End With
                            ' The index advances only after a match, so the filled slots stay
                            ' contiguous from 0.
                            w_Data += 1
                        End If
                    Next
                Else
                    If Glb0.GLB_SignalConvCount > 0 AndAlso Not fPressEnable Then
                        Dim pinLength As Integer = Glb0.GLB_PinAssign_Press.Length - 1
                        For i = 0 To pinLength
                            s = Glb0.GLB_PinAssign_Press(i).CommunicationKind
                            If s = m_ExpCode1 Then
                                ' The slot is reset only for set pins, and w_Data advances only
                                ' for set pins.
                                If Not Glb0.GLB_PinAssign_Press(i).NoSetFlg Then
                                    GridDataDO(w_Data).Initialize()
                                    With GridDataDO(w_Data)
                                        ' Unlike physical-signal rows, pin-table rows copy their
                                        ' own flags, point and all four values.
                                        .PinNo = Glb0.GLB_PinAssign_Press(i).PinNo
                                        .DispPinNo = Glb0.GLB_PinAssign_Press(i).DispPinNo
                                        .NoSetFlg = Glb0.GLB_PinAssign_Press(i).NoSetFlg
                                        .CommunicationKind = Glb0.GLB_PinAssign_Press(i).CommunicationKind
                                        .Irrever = Glb0.GLB_PinAssign_Press(i).Irrever
                                        .SetPinNo = Glb0.GLB_PinAssign_Press(i).SetPinNo
                                        .DispSetPinNo = Glb0.GLB_PinAssign_Press(i).DispSetPinNo
                                        .Point = Glb0.GLB_PinAssign_Press(i).Point
                                        .Position.CommunicationSign = Glb0.GLB_PinAssign_Press(i).Position.CommunicationSign
                                        .Position.CommunicationName = Glb0.GLB_PinAssign_Press(i).Position.CommunicationName
                                        .Speed.CommunicationSign = Glb0.GLB_PinAssign_Press(i).Speed.CommunicationSign
                                        .Speed.CommunicationName = Glb0.GLB_PinAssign_Press(i).Speed.CommunicationName
                                        .Toruku.CommunicationSign = Glb0.GLB_PinAssign_Press(i).Toruku.CommunicationSign
                                        .Toruku.CommunicationName = Glb0.GLB_PinAssign_Press(i).Toruku.CommunicationName
                                        .FullColse.CommunicationSign = Glb0.GLB_PinAssign_Press(i).FullColse.CommunicationSign
                                        .FullColse.CommunicationName = Glb0.GLB_PinAssign_Press(i).FullColse.CommunicationName
                                        .Position.Value = Glb0.GLB_PinAssign_Press(i).Position.Value
                                        .Speed.Value = Glb0.GLB_PinAssign_Press(i).Speed.Value
                                        .Toruku.Value = Glb0.GLB_PinAssign_Press(i).Toruku.Value
                                        .FullColse.Value = Glb0.GLB_PinAssign_Press(i).FullColse.Value
                                        .AssignConnector = AssignConnector.CN5
                                    End With
                                    w_Data += 1
                                End If
                            End If
                        Next
                    Else
                        Dim pinLength As Integer = Glb0.GLB_PinAssign.Length - 1
                        For i = 0 To pinLength
                            s = Glb0.GLB_PinAssign(i).CommunicationKind
                            If s = m_ExpCode1 Then
                                If Not Glb0.GLB_PinAssign(i).NoSetFlg Then
                                    GridDataDO(w_Data).Initialize()
                                    With GridDataDO(w_Data)
                                        .PinNo = Glb0.GLB_PinAssign(i).PinNo
                                        .DispPinNo = Glb0.GLB_PinAssign(i).DispPinNo
                                        .NoSetFlg = Glb0.GLB_PinAssign(i).NoSetFlg
                                        .CommunicationKind = Glb0.GLB_PinAssign(i).CommunicationKind
                                        .Irrever = Glb0.GLB_PinAssign(i).Irrever
                                        .SetPinNo = Glb0.GLB_PinAssign(i).SetPinNo
                                        .DispSetPinNo = Glb0.GLB_PinAssign(i).DispSetPinNo
                                        .Point = Glb0.GLB_PinAssign(i).Point
                                        .Position.CommunicationSign = Glb0.GLB_PinAssign(i).Position.CommunicationSign
                                        .Position.CommunicationName = Glb0.GLB_PinAssign(i).Position.CommunicationName
                                        .Speed.CommunicationSign = Glb0.GLB_PinAssign(i).Speed.CommunicationSign
                                        .Speed.CommunicationName = Glb0.GLB_PinAssign(i).Speed.CommunicationName
                                        .Toruku.CommunicationSign = Glb0.GLB_PinAssign(i).Toruku.CommunicationSign
                                        .Toruku.CommunicationName = Glb0.GLB_PinAssign(i).Toruku.CommunicationName
                                        .FullColse.CommunicationSign = Glb0.GLB_PinAssign(i).FullColse.CommunicationSign
                                        .FullColse.CommunicationName = Glb0.GLB_PinAssign(i).FullColse.CommunicationName
                                        .Position.Value = Glb0.GLB_PinAssign(i).Position.Value
                                        .Speed.Value = Glb0.GLB_PinAssign(i).Speed.Value
                                        .Toruku.Value = Glb0.GLB_PinAssign(i).Toruku.Value
                                        .FullColse.Value = Glb0.GLB_PinAssign(i).FullColse.Value
                                        .AssignConnector = AssignConnector.CN5
                                    End With
                                    w_Data += 1
                                End If
                            End If
                        Next
                    End If
                End If
                ' CN8 entries continue from the current w_Data, directly after the last CN5 entry.
                For i = 0 To Glb0.GLB_CN8_PinAssign.Length - 1
                    Dim strKind As String = Glb0.GLB_CN8_PinAssign(i).CommunicationKind
                    If strKind = m_ExpCode1 Then
                        If Not Glb0.GLB_CN8_PinAssign(i).NoSetFlg Then
                            GridDataDO(w_Data).Initialize()
                            With GridDataDO(w_Data)
                                .PinNo = Glb0.GLB_CN8_PinAssign(i).PinNo
                                .DispPinNo = Glb0.GLB_CN8_PinAssign(i).DispPinNo
                                .NoSetFlg = Glb0.GLB_CN8_PinAssign(i).NoSetFlg
                                .CommunicationKind = Glb0.GLB_CN8_PinAssign(i).CommunicationKind
                                .Irrever = Glb0.GLB_CN8_PinAssign(i).Irrever
                                .SetPinNo = Glb0.GLB_CN8_PinAssign(i).SetPinNo
                                .DispSetPinNo = Glb0.GLB_CN8_PinAssign(i).DispSetPinNo
                                .Point = Glb0.GLB_CN8_PinAssign(i).Point
                                .Position.CommunicationSign = Glb0.GLB_CN8_PinAssign(i).Position.CommunicationSign
                                .Position.CommunicationName = Glb0.GLB_CN8_PinAssign(i).Position.CommunicationName
                                .Speed.CommunicationSign = Glb0.GLB_CN8_PinAssign(i).Speed.CommunicationSign
                                .Speed.CommunicationName = Glb0.GLB_CN8_PinAssign(i).Speed.CommunicationName
                                .Toruku.CommunicationSign = Glb0.GLB_CN8_PinAssign(i).Toruku.CommunicationSign
                                .Toruku.CommunicationName = Glb0.GLB_CN8_PinAssign(i).Toruku.CommunicationName
                                .FullColse.CommunicationSign = Glb0.GLB_CN8_PinAssign(i).FullColse.CommunicationSign
                                .FullColse.CommunicationName = Glb0.GLB_CN8_PinAssign(i).FullColse.CommunicationName
                                ' CN8 rows get value 1 in all four modes. CN5 rows instead copy
                                ' their values or set them to zero.
                                .Position.Value = 1
                                .Speed.Value = 1
                                .Toruku.Value = 1
                                .FullColse.Value = 1
                                .AssignConnector = AssignConnector.CN8
                            End With
                            w_Data += 1
                        End If
                    End If
                Next
            Else
                ' The GoTo leaves the Try block and returns False without touching GridDataDO.
                GoTo ExitProc
            End If
            w_Ret = True
        Catch ex As Exception
            ' Any exception, such as an index past the bound when the two passes disagree, returns
            ' False and may leave GridDataDO partly filled.
            w_Ret = False
        End Try
ExitProc:
        GetGridDODataObject = w_Ret
        Exit Function

    End Function

#End Region
#Region "DO用データグリッド内容設定"
    ''' <summary>
    ''' DO用データグリッド内容設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>GridDataコレクションオブジェクトからグリッドの内容を出力</remarks>
    Private Function GetGridDODataSet() As Boolean
        Dim w_Ret As Boolean = False
        Dim i As Integer
        Try
            'グリッド行数設定
            For i = 0 To GridDataDO.Length - 1
                Dim dgr As DataGridViewRow = dvgExpDataDO.Rows(i)
                Dim w_LiInf As Long = 0
                Dim w_PinNoText As String = CStr(dgr.Cells("dvgCOPinNoDO").Value)
                ' The pin number is taken from the row's pin-number cell text and resolved against
                ' GridDataDO by GetGridParaPinNo.
                Dim w_PinNo As Integer = GetGridParaPinNo(w_PinNoText, GridDataDO)
                '指定コネクタにより処理分岐
                Select Case dgr.Cells("dvgCOConnectorDO").Value
                    Case AssignConnector.CN5     'CN5
                        ' Each amplifier word holds eight pins: pins 8k+1 to 8k+8 are in word
                        ' 26+k. Integer division alone would push pin 8k+8 into the next word, so
                        ' each case checks Mod 8 and steps back one word for multiples of 8.
                        ' Example: pin 16 gives 16 \ 8 = 2 and Mod 0, so word 27. Pin 17 gives 2
                        ' and Mod 1, so word 28.
                        Select Case w_PinNo \ 8
                            ' Pins 0 to 7 all read word 26.
                            Case 0 : w_LiInf = Glb0.GLB_Amplifier(26).Value
                            Case 1
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(27).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(26).Value
                                End If
                            Case 2
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(28).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(27).Value
                                End If
                            Case 3
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(29).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(28).Value
                                End If
                            Case 4
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(30).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(29).Value
                                End If
                            Case 5
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(31).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(30).Value
                                End If
                            Case 6
                                If w_PinNo Mod 8 > 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(32).Value
                                Else
                                    w_LiInf = Glb0.GLB_Amplifier(31).Value
                                End If
                            Case 7
                                ' In this range only pin 56 has a word. Pins 57 to 63 leave
                                ' w_LiInf at its starting value of 0.
                                If w_PinNo Mod 8 = 0 Then
                                    w_LiInf = Glb0.GLB_Amplifier(32).Value
                                End If
                            ' Above pin 56 w_LiInf stays 0, so such a pin always shows as off.
                            Case Else
                                w_LiInf = 0
                        End Select
                    Case Else     'CN8
                        ' Every CN8 pin reads the same word, so the bit tested depends only on the
                        ' pin number Mod 8.
                        w_LiInf = Glb0.GLB_Amplifier(33).Value
                End Select
                ' The connector cell is converted to a number and compared again. CN5 rows update
                ' both the check column and the pin-sign colour; other rows update only the
                ' pin-sign colour.
                If CDbl(dgr.Cells("dvgCOConnectorDO").Value.ToString) = AssignConnector.CN5 Then
                    ' The bit index is (pin Mod 8) - 1, or 7 when Mod 8 is 0, so pins 8k+1 to 8k+8
                    ' map to bits 0 to 7 of their word. Example: pin 10 gives Mod 2, so bit 1
                    ' (mask 2) of word 27.
                    If CStr(IIf((w_LiInf And (1 << (IIf(w_PinNo Mod 8 = 0, 7, w_PinNo Mod 8 - 1)))) = 0, "0", "1")) = "1" Then
                        ' The check cell is rose when the mode button text equals either
                        ' output-mode resource string, and control-styled otherwise. This is the
                        ' same in both branches, so only the sign colour and the check value
                        ' depend on the bit.
                        If TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut").ToString Or TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                            dgr.Cells("dvgCOChkDO").Style = m_CellStyle_Rose
                        Else
                            dgr.Cells("dvgCOChkDO").Style = m_CellStyle_Control
                        End If
                        dgr.Cells("dvgCOPinSignDO").Style = m_CellStyle_Red
                        ' The check value mirrors the bit: True when set, False when clear.
                        dgr.Cells("dvgCOChkDO").Value = True
                    Else
                        If TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPut").ToString Or TcmdMode.Text = GLB15.rm.GetString("FrmMonitor_FrmMonitor_ToolBer_OutPutStop").ToString Then
                            dgr.Cells("dvgCOChkDO").Style = m_CellStyle_Rose
                        Else
                            dgr.Cells("dvgCOChkDO").Style = m_CellStyle_Control
                        End If
                        dgr.Cells("dvgCOPinSignDO").Style = m_CellStyle_Rose
                        dgr.Cells("dvgCOChkDO").Value = False
                    End If
                Else
                    ' CN8 rows show the bit only through the pin-sign colour. Their check cell
                    ' keeps its style and value.
                    If CStr(IIf((w_LiInf And (1 << (IIf(w_PinNo Mod 8 = 0, 7, w_PinNo Mod 8 - 1)))) = 0, "0", "1")) = "1" Then
                        dgr.Cells("dvgCOPinSignDO").Style = m_CellStyle_Red
                    Else
                        dgr.Cells("dvgCOPinSignDO").Style = m_CellStyle_Rose
                    End If
                End If
            Next
            ' True means every row up to GridDataDO.Length was processed without an exception.
            w_Ret = True
        Catch ex As Exception
            w_Ret = False
        End Try
        GetGridDODataSet = w_Ret
        Exit Function

    End Function

#End Region
#Region "LI用データグリッド内容設定"
    ''' <summary>
    ''' LI用データグリッド内容設定
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>GridDataコレクションオブジェクトからグリッドの内容を出力</remarks>
    Private Function GetGridLIData(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim w_Ret As Boolean
        Dim i As Integer
        Dim j As Integer
        Dim w_Flg As Boolean = False
        ' With LoadFlg False, the grid is reset: it goes back to the base height, is disabled,
        ' gets one blank row, and is then padded with blank rows to fill its height.
        If LoadFlg = False Then
            With dvgInpDataLI
                .Height = m_BaseHeight
                .Enabled = False

                ' One row must exist before row 0's cells can be cleared.
                .RowCount = 1

                i = 0
                .Rows(i).Cells("dvgCIPinSignLI").Value = ""
                .Rows(i).Cells("dvgCIPinNoLI").Value = ""
                .Rows(i).Cells("dvgCIPinNameLI").Value = ""

                ' cc is the number of 20-pixel rows that fit, less one for the header when more
                ' than one fits. A height of 200 gives 10, then 9. It is kept in the field for the
                ' row-count comparison further down.
                cc = .Height \ 20
                If cc > 1 Then cc = cc - 1
                If cc > 0 Then
                    .RowCount = cc
                    .Rows(0).Selected = True
                End If
            End With
        End If
        ' With p_SyoriFlg False only the reset above runs, and the function returns False because
        ' w_Ret is never assigned.
        If p_SyoriFlg = True Then
            'データ設定部
            w_Ret = GetGridLIDataObject()  'リスト取得
            ' w_Ret reflects only the LI list. The EI result decides only whether EI rows are
            ' appended.
            w_Flg = GetGridEIDataObject()  'リスト取得
            i = 0
            ' If the LI build finds nothing, GridDataLI keeps what an earlier call left, and rows
            ' are still filled from it. Only a list that was never built skips the filling.
            If GridDataLI IsNot Nothing Then
                ' Rows are filled only when the first LI entry has a non-negative pin number.
                If GridDataLI(i).PinNo >= 0 Then
                    Dim w_DataCount As Integer
                    ' The row count includes EI entries only when GetGridEIDataObject succeeded.
                    If w_Flg = True Then
                        w_DataCount = GridDataLI.Length + GridDataEI.Length
                    Else
                        w_DataCount = GridDataLI.Length
                    End If

                    If LoadFlg = False Then
                        j = 0
                        With dvgInpDataLI
                            .Enabled = True
                            ' The row count is replaced whenever it differs from cc, the blank-row
                            ' count set by the reset above.
                            If w_DataCount > cc OrElse w_DataCount < cc Then
                                .RowCount = w_DataCount
                            End If
                            ' Header height matches the 20-pixel row size used to compute cc.
                            .ColumnHeadersHeight = 20
                            .ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
                            .DefaultCellStyle = m_DefaultCellStyle
                        End With

                        With dvgCIPinSignLI
                            .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LI_PinSignHeader").ToString
                            .MinimumWidth = 5
                            ' Widths 70, 35 and 157 are summed over the visible columns only. With
                            ' all three visible that is 262, and the grid width becomes 262 + 22 =
                            ' 284.
                            .Width = 70
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then
                                j += .Width
                            End If
                        End With

                        With dvgCIPinNoLI
                            .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LI_PinNoHeader").ToString
                            .MinimumWidth = 5
                            .Width = 35
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then
                                j += .Width
                            End If
                        End With

                        With dvgCIPinNameLI
                            .HeaderText = GLB15.rm.GetString("FrmMonitor_FrmMonitor_LI_PinNameHeader").ToString
                            .MinimumWidth = 5
                            .Width = 157
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            If .Visible = True Then
                                j += .Width
                            End If
                        End With
                        dvgInpDataLI.Width = j + 22
                    Else
                        With dvgInpDataLI
                            ' On a later refresh with LoadFlg True, layout and widths are left
                            ' alone. Rows are resized only when the data count has changed.
                            If w_DataCount <> .RowCount Then
                                .RowCount = w_DataCount
                            End If
                        End With
                    End If

                    Dim liLength As Integer = GridDataLI.Length - 1
                    For i = 0 To liLength
                        With dvgInpDataLI.Rows(i)
                            ' Pin numbers are shown at least two digits wide: 5 becomes "05" and
                            ' 12 stays "12".
                            .Cells("dvgCIPinNoLI").Value = CStr(GridDataLI(i).PinNo).PadLeft(2, "0"c)
                            ' g_Mode chooses which of the four signal sets supplies sign and name:
                            ' 0 Position, 1 Speed, 2 Toruku, and any other value FullColse.
                            Select Case g_Mode
                                Case 0
                                    .Cells("dvgCIPinSignLI").Value = GridDataLI(i).Position.CommunicationSign
                                    .Cells("dvgCIPinNameLI").Value = GridDataLI(i).Position.CommunicationName
                                Case 1
                                    .Cells("dvgCIPinSignLI").Value = GridDataLI(i).Speed.CommunicationSign
                                    .Cells("dvgCIPinNameLI").Value = GridDataLI(i).Speed.CommunicationName
                                Case 2
                                    .Cells("dvgCIPinSignLI").Value = GridDataLI(i).Toruku.CommunicationSign
                                    .Cells("dvgCIPinNameLI").Value = GridDataLI(i).Toruku.CommunicationName
                                Case Else
                                    .Cells("dvgCIPinSignLI").Value = GridDataLI(i).FullColse.CommunicationSign
                                    .Cells("dvgCIPinNameLI").Value = GridDataLI(i).FullColse.CommunicationName
                            End Select
                            ' A row whose sign is empty for the current mode is hidden, so the
                            ' same pin can show in one mode and not in another.
                            If .Cells("dvgCIPinSignLI").Value = "" Then
                                .Visible = False
                            Else
                                .Visible = True
                            End If
                        End With
                    Next i
                    If w_Flg = True Then
                        Dim DLength As Integer = GridDataEI.Length - 1
                        ' After the LI loop, i equals GridDataLI.Length, so bufI places the EI
                        ' rows after the LI rows. With four LI entries, the first EI entry goes to
                        ' grid row 4.
                        Dim bufI As Integer = i
                        For i = 0 To DLength
                            With dvgInpDataLI.Rows(i + bufI)
                                .Cells("dvgCIPinNoLI").Value = CStr(GridDataEI(i).PinNo).PadLeft(2, "0"c)
                                Select Case g_Mode
                                    Case 0
                                        .Cells("dvgCIPinSignLI").Value = GridDataEI(i).Position.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = GridDataEI(i).Position.CommunicationName
                                    Case 1
                                        .Cells("dvgCIPinSignLI").Value = GridDataEI(i).Speed.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = GridDataEI(i).Speed.CommunicationName
                                    Case 2
                                        .Cells("dvgCIPinSignLI").Value = GridDataEI(i).Toruku.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = GridDataEI(i).Toruku.CommunicationName
                                    Case Else
                                        .Cells("dvgCIPinSignLI").Value = GridDataEI(i).FullColse.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = GridDataEI(i).FullColse.CommunicationName
                                End Select
                                If .Cells("dvgCIPinSignLI").Value = "" Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            End With
                        Next i

                    End If
                    dvgInpDataLI.ColumnHeadersDefaultCellStyle = ColumnHeaderDefaultCellStyle
                    ' The result of GetGridLIDataSet replaces w_Ret, so the function reports the
                    ' outcome of this final step.
                    w_Ret = GetGridLIDataSet()

                End If
            End If
        End If
        GetGridLIData = w_Ret
    End Function


#End Region
#Region "LI用データグリッドオブジェクト　取得"
    ''' <summary>
    ''' LI用データグリッドオブジェクト　取得
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>GLB_CtlDataオブジェクトをGridDataコレクションオブジェクトへ移す</remarks>
    Private Function GetGridLIDataObject() As Boolean
        Dim w_Ret As Boolean = False
        Try
            Dim i As Integer
            ' w_Data starts at -1 so the counting pass ends on the highest index, the bound ReDim
            ' needs.
            Dim w_Data As Integer = -1

            '領域数を検索（可変配列用）
            For i = 0 To Glb0.GLB_LogicalSignal.Length - 1
                ' Only logical signals of kind m_InpCode4 that are not flagged NoSetFlg are
                ' counted. The fill loop applies the same two filters, so every write lands inside
                ' the array.
                If Glb0.GLB_LogicalSignal(i).CommunicationKind = m_InpCode4 AndAlso Not Glb0.GLB_LogicalSignal(i).NoSetFlg Then
                    w_Data += 1
                End If
            Next
            ' With no match, GridDataLI is left unchanged and the function returns False.
            If w_Data >= 0 Then
                ReDim GridDataLI(w_Data) '可変配列の再定義
                w_Data = 0
                GridDataLI(w_Data).Initialize()

                For i = 0 To Glb0.GLB_LogicalSignal.Length - 1
                    If Glb0.GLB_LogicalSignal(i).CommunicationKind = m_InpCode4 Then
                        ' Reset happens only for set entries; unset entries do not advance
                        ' w_Data.
                        If Not Glb0.GLB_LogicalSignal(i).NoSetFlg Then
                            GridDataLI(w_Data).Initialize()
                            With GridDataLI(w_Data)
                                ' Only pin numbers, flags, point and the four sign and name pairs
                                ' are copied. Display pin numbers and values are not copied from
                                ' the source.
                                .PinNo = Glb0.GLB_LogicalSignal(i).PinNo
                                .NoSetFlg = Glb0.GLB_LogicalSignal(i).NoSetFlg
                                .CommunicationKind = Glb0.GLB_LogicalSignal(i).CommunicationKind
                                .Irrever = Glb0.GLB_LogicalSignal(i).Irrever
                                .SetPinNo = Glb0.GLB_LogicalSignal(i).SetPinNo
                                .Point = Glb0.GLB_LogicalSignal(i).Point
                                .Position.CommunicationSign = Glb0.GLB_LogicalSignal(i).Position.CommunicationSign
                                .Position.CommunicationName = Glb0.GLB_LogicalSignal(i).Position.CommunicationName
                                .Speed.CommunicationSign = Glb0.GLB_LogicalSignal(i).Speed.CommunicationSign
                                .Speed.CommunicationName = Glb0.GLB_LogicalSignal(i).Speed.CommunicationName
                                .Toruku.CommunicationSign = Glb0.GLB_LogicalSignal(i).Toruku.CommunicationSign
                                .Toruku.CommunicationName = Glb0.GLB_LogicalSignal(i).Toruku.CommunicationName
                                .FullColse.CommunicationSign = Glb0.GLB_LogicalSignal(i).FullColse.CommunicationSign
                                .FullColse.CommunicationName = Glb0.GLB_LogicalSignal(i).FullColse.CommunicationName
                            End With
                            ' The write index advances only for copied entries, so the slots stay
                            ' contiguous.
                            w_Data += 1
                        End If
                    End If
                Next i
            Else
                GoTo ExitProc
            End If
            w_Ret = True
        Catch ex As Exception
            ' Any exception returns False and may leave GridDataLI partly filled.
            w_Ret = False
        End Try
ExitProc:
        GetGridLIDataObject = w_Ret
        Exit Function

    End Function


#End Region

End Class
End Namespace
