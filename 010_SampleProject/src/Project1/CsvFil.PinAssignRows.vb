' Turns one CSV record that has already been split into fields into entries of shared module-level
' pin and signal tables, and the section name passed in picks the table. Most sections append one
' element with ReDim Preserve and then bump the matching counter, so each counter always holds the
' next free index. Slash-packed assign rows can append several elements, while the DI/DO selection
' sections fill a two-dimensional table addressed by pin number. Some sections feed others: DI/DO
' assignments are copied into the physical-signal table, scale rows into the amplifier tables, and
' the POS IN/OUT EXCEPTION rows write parameter numbers back onto pin assignments loaded earlier.
' The number of fields, or 0 on any failure, goes back to the caller through the ByRef position
' argument.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Text


Namespace Project1
Partial Module CsvFil

    'レコード分解(LoadGetData用）ピン情報
    Private Sub LoadGetPinData(ByRef GetItem() As String, ByRef i As Integer, ByVal p_Type As String)
        '説明   :CSVデータから情報を取り出す
        '引数   :ByRef GetItem() As String　値格納領域
        '引数   :ByRef I As Integer 　配列取り出し位置
        '引数   :ByVal p_Type As String 　情報種別
        '戻り値 :なし

        Dim rc As Integer
        ' Highest field index, used as the loop bound by most sections. PIN DI/DO SELECTION reuse
        ' it as scratch for converted values, and POS IN/OUT EXCEPTION overwrite it with the last
        ' index of GLB_PinAssign.
        Dim ii As Integer
        ' Field index inside each section's loop; the Select on it maps a column position to a
        ' property.
        Dim n As Integer
        ' Number of fields in the record; it is also the success value handed back through i.
        Dim l As Integer
        ' Position within the slash-separated parts of fields 0 and 3 in the expanding sections.
        Dim index As Integer

        ' Column of the pin being filled in PIN DI/DO SELECTION, or -1 after a non-numeric pin. It
        ' starts at 0 on every call, because locals are reset each time the method runs.
        Dim work As Integer
        ' Slot index 0 to 2 in the selection tables, and the search index into GLB_PinAssign in
        ' the exception sections.
        Dim j As Integer
        ' One element per slash-separated pin number taken from field 0.
        Dim FP2Get() As String      'CSV分割文字列(*/*)
        ' One element per slash-separated set-pin number taken from field 3; elements pair with
        ' FP2Get by index.
        Dim FP2Set() As String      'CSV分割文字列(*/*)

        ' Loop limits for walking both split lists together: the start comes from the field-0
        ' parts and the end from the field-3 parts.
        Dim Get_strPosit3 As Integer
        Dim Set_strPosit3 As Integer

        ' rc becomes the field count only when the whole record is handled. Any early exit or
        ' exception leaves it at 0, and the Finally block hands it back through i.
        rc = 0
        Try
            '値が設定されている場合処理する
            l = GetItem.Length
            ' Exit Sub inside Try still runs Finally, so an empty record sets i to 0. A Nothing
            ' array makes .Length throw, and the Catch also turns that into 0.
            If l <= 0 Then Exit Sub
            ' Sections that read a field list loop from 0 to this index, so columns beyond a
            ' section's known cases are ignored and missing trailing columns leave their defaults.
            ii = l - 1
            '内部パラメータ取り出し
            Select Case p_Type
                ' Header lines are positional. The value always comes from field 1, and the
                ' property it fills depends only on how many PIN INFOMATION lines came before it,
                ' so the file order of these lines defines their meaning. Example: the third such
                ' line (counter 2) sets SpeedTitle.
                Case "PIN INFOMATION"
                    ' A line with only the section field assigns nothing, but it still counts
                    ' toward the position of the lines after it.
                    If l >= 2 Then
                        Select Case GLB_PinInfomationCount
                            Case 0
                                ' Flags are parsed without regard to case after trimming, so
                                ' "true" or " TRUE " give True. Any other text, including "1" or
                                ' an empty field, gives False.
                                If Trim(GetItem(1)).ToUpper() = "TRUE" Then
                                    GLB_PinInfomation.SelOut = True
                                Else
                                    GLB_PinInfomation.SelOut = False
                                End If
                            Case 1
                                GLB_PinInfomation.PositionTitle = Trim(GetItem(1))
                            Case 2
                                GLB_PinInfomation.SpeedTitle = Trim(GetItem(1))
                            Case 3
                                GLB_PinInfomation.TorukuTitle = Trim(GetItem(1))
                            Case 4
                                ' Counters 4 to 7 fill ControlName0 to ControlName3, and counters
                                ' 10 and 11 fill ControlName4 and ControlName5, with other
                                ' settings in between. Inserting a line in the file shifts every
                                ' later control name.
                                GLB_PinInfomation.ControlName0 = Trim(GetItem(1))
                            Case 5
                                GLB_PinInfomation.ControlName1 = Trim(GetItem(1))
                            Case 6
                                GLB_PinInfomation.ControlName2 = Trim(GetItem(1))
                            Case 7
                                GLB_PinInfomation.ControlName3 = Trim(GetItem(1))
                            Case 8
                                If Trim(GetItem(1)).ToUpper() = "TRUE" Then
                                    GLB_PinInfomation.ZphaseShift = True
                                Else
                                    GLB_PinInfomation.ZphaseShift = False
                                End If
                            Case 9
                                ' IsNumeric accepts decimals, and CType then rounds to the nearest
                                ' even integer, so "2.5" becomes 2. Non-numeric text leaves the
                                ' previous CriteriaPinNo unchanged.
                                If IsNumeric(GetItem(1)) Then
                                    GLB_PinInfomation.CriteriaPinNo = CType(GetItem(1), Integer)
                                End If
                            Case 10
                                GLB_PinInfomation.ControlName4 = Trim(GetItem(1))
                            Case 11
                                GLB_PinInfomation.ControlName5 = Trim(GetItem(1))
                            Case 12
                                If Trim(GetItem(1)).ToUpper() = "TRUE" Then
                                    GLB_PinInfomation.HomeOffset = True
                                Else
                                    GLB_PinInfomation.HomeOffset = False
                                End If
                        End Select
                    End If
                    ' The counter advances for every line of this section, including short lines
                    ' and lines past the thirteenth, which assign nothing. This method never
                    ' resets it, so a second load continues from where the first stopped.
                    GLB_PinInfomationCount = GLB_PinInfomationCount + 1
                Case "PIN CONVERSION"
                    ' Grows the array by one and resets the new slot. Indexing by the counter
                    ' keeps the counter equal to the number of filled entries, and the array one
                    ' element longer than it was before.
                    ReDim Preserve GLB_PinConversion(GLB_PinConversionCount)
                    GLB_PinConversion(GLB_PinConversionCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                ' Field 0 is the actual pin and field 1 the pin number to send. A
                                ' missing or non-numeric field keeps the value set by Initialize.
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinConversion(GLB_PinConversionCount).RealPin = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinConversion(GLB_PinConversionCount).SendPin = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    GLB_PinConversionCount = GLB_PinConversionCount + 1
                ' The field layout here is shared by LOGICAL SIGNAL, SIGNAL CONVERSION and both
                ' assign sections: 0 pin, 1 kind, 2 "OK" flag, 3 set pin, 4 point code, and 5 to
                ' 12 sign/name pairs for Position, Speed, Toruku and FullColse.
                Case "EXT SIGNAL"
                    ReDim Preserve GLB_ExtSignal(GLB_ExtSignalCount)
                    GLB_ExtSignal(GLB_ExtSignalCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtSignal(GLB_ExtSignalCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                ' The kind is stored trimmed. Later tests compare it exactly, with
                                ' case, against values such as "DI" and "DO".
                                GLB_ExtSignal(GLB_ExtSignalCount).CommunicationKind = Trim(GetItem(n))
                            Case 2
                                ' Only the exact trimmed text "OK", with case, sets Irrever. Any
                                ' other value leaves the Initialize default rather than forcing
                                ' False.
                                If Trim(GetItem(n)) = "OK" Then
                                    GLB_ExtSignal(GLB_ExtSignalCount).Irrever = True
                                End If
                            Case 3
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtSignal(GLB_ExtSignalCount).SetPinNo = CType(GetItem(n), Integer)
                                End If
                            Case 4
                                ' Only the codes "0", "1" and "2" are accepted. Any other text
                                ' keeps the Point value set by Initialize.
                                Select Case (Trim(GetItem(n)))
                                    Case "0"
                                        GLB_ExtSignal(GLB_ExtSignalCount).Point = 0
                                    Case "1"
                                        GLB_ExtSignal(GLB_ExtSignalCount).Point = 1
                                    Case "2"
                                        GLB_ExtSignal(GLB_ExtSignalCount).Point = 2
                                End Select
                            Case 5
                                ' Each pair is stored as a sign followed by its display name, both
                                ' trimmed. A record that ends early leaves the remaining pairs at
                                ' their Initialize values.
                                GLB_ExtSignal(GLB_ExtSignalCount).Position.CommunicationSign = Trim(GetItem(n))
                            Case 6
                                GLB_ExtSignal(GLB_ExtSignalCount).Position.CommunicationName = Trim(GetItem(n))
                            Case 7
                                GLB_ExtSignal(GLB_ExtSignalCount).Speed.CommunicationSign = Trim(GetItem(n))
                            Case 8
                                GLB_ExtSignal(GLB_ExtSignalCount).Speed.CommunicationName = Trim(GetItem(n))
                            Case 9
                                GLB_ExtSignal(GLB_ExtSignalCount).Toruku.CommunicationSign = Trim(GetItem(n))
                            Case 10
                                GLB_ExtSignal(GLB_ExtSignalCount).Toruku.CommunicationName = Trim(GetItem(n))
                            Case 11
                                GLB_ExtSignal(GLB_ExtSignalCount).FullColse.CommunicationSign = Trim(GetItem(n))
                            Case 12
                                GLB_ExtSignal(GLB_ExtSignalCount).FullColse.CommunicationName = Trim(GetItem(n))
                        End Select
                    Next
                    ' An entry counts as set only when its kind field is not blank. Otherwise
                    ' NoSetFlg keeps the value Initialize gave it.
                    If Trim(GLB_ExtSignal(GLB_ExtSignalCount).CommunicationKind) <> "" Then
                        GLB_ExtSignal(GLB_ExtSignalCount).NoSetFlg = False
                    End If
                    GLB_ExtSignalCount = GLB_ExtSignalCount + 1
                ' Fields 0 and 3 may each pack several pin numbers as "a/b/c", and each slash part
                ' becomes its own assignment row sharing fields 1, 2 and 4 to 12. Example: "3/4"
                ' with "13/14" gives rows 3→13 and 4→14. A record with fewer than four fields
                ' throws on GetItem(3), and the Catch then returns 0.
                Case "CN5 PIN ASSIGN"
                    FP2Get = Split(GetItem(0), "/") 'SETデータ分割
                    FP2Set = Split(GetItem(3), "/") 'SETデータ分割
                    ' Split always returns at least one element, so an empty field 0 gives one
                    ' empty part and the loop below adds no rows.
                    Get_strPosit3 = LBound(FP2Get)
                    ' The loop runs to the last part of field 3. Extra parts in field 0 are not
                    ' read. If field 3 has more parts than field 0, indexing FP2Get throws and the
                    ' record returns 0.
                    Set_strPosit3 = UBound(FP2Set)
                    For index = Get_strPosit3 To Set_strPosit3
                        ' An empty part, such as one left by a trailing slash, ends the expansion,
                        ' and any parts after it are dropped.
                        If FP2Get(index) = "" Then Exit For
                        ' Writes the single part back into the caller's array so the shared field
                        ' loop below reads it like a plain record. After the call, fields 0 and 3
                        ' hold the last parts processed instead of the original slash lists.
                        GetItem(0) = FP2Get(index)
                        GetItem(3) = FP2Set(index)
                        '内部パラメータ設定
                        ReDim Preserve GLB_PinAssign(GLB_PinAssignCount)
                        GLB_PinAssign(GLB_PinAssignCount).Initialize()
                        ' Sub-point codes start at -1, so a record shorter than five fields leaves
                        ' them marked as unset. When field 4 is present they are overwritten
                        ' below.
                        GLB_PinAssign(GLB_PinAssignCount).Position.Point = -1          '2010/04/06
                        GLB_PinAssign(GLB_PinAssignCount).Speed.Point = -1          '2010/04/06
                        GLB_PinAssign(GLB_PinAssignCount).Toruku.Point = -1          '2010/04/06
                        For n = 0 To ii
                            Select Case n
                                Case 0
                                    If IsNumeric(GetItem(n)) Then
                                        GLB_PinAssign(GLB_PinAssignCount).PinNo = CType(GetItem(n), Integer)
                                        ' The display form is the trimmed text padded with zeros
                                        ' to two characters: "5" becomes "05", while "12" and
                                        ' "123" stay as they are. It is set only when the numeric
                                        ' test passes, in step with PinNo.
                                        GLB_PinAssign(GLB_PinAssignCount).DispPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 1
                                    GLB_PinAssign(GLB_PinAssignCount).CommunicationKind = Trim(GetItem(n))
                                Case 2
                                    If Trim(GetItem(n)) = "OK" Then
                                        GLB_PinAssign(GLB_PinAssignCount).Irrever = True
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(n)) Then
                                        ' The set pin keeps the same pairing of number and padded
                                        ' display text as the pin in field 0.
                                        GLB_PinAssign(GLB_PinAssignCount).SetPinNo = CType(GetItem(n), Integer)
                                        GLB_PinAssign(GLB_PinAssignCount).DispSetPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 4
                                    Select Case (Trim(GetItem(n)))
                                        Case "0"
                                            GLB_PinAssign(GLB_PinAssignCount).Point = 0
                                        Case "1"
                                            GLB_PinAssign(GLB_PinAssignCount).Point = 1
                                        Case "2"
                                            GLB_PinAssign(GLB_PinAssignCount).Point = 2
                                    End Select
                                    ' All four sub-points copy the row's Point whether or not
                                    ' field 4 held a valid code. An unrecognised code therefore
                                    ' spreads the Initialize value instead of keeping -1.
                                    ' FullColse.Point is not preset to -1 above, so a short record
                                    ' leaves it at its Initialize value.
                                    GLB_PinAssign(GLB_PinAssignCount).Position.Point = GLB_PinAssign(GLB_PinAssignCount).Point     '#######02
                                    GLB_PinAssign(GLB_PinAssignCount).Speed.Point = GLB_PinAssign(GLB_PinAssignCount).Point         '#######02
                                    GLB_PinAssign(GLB_PinAssignCount).Toruku.Point = GLB_PinAssign(GLB_PinAssignCount).Point          '#######02
                                    GLB_PinAssign(GLB_PinAssignCount).FullColse.Point = GLB_PinAssign(GLB_PinAssignCount).Point          '#######02
                                Case 5
                                    GLB_PinAssign(GLB_PinAssignCount).Position.CommunicationSign = Trim(GetItem(n))
                                Case 6
                                    GLB_PinAssign(GLB_PinAssignCount).Position.CommunicationName = Trim(GetItem(n))
                                Case 7
                                    GLB_PinAssign(GLB_PinAssignCount).Speed.CommunicationSign = Trim(GetItem(n))
                                Case 8
                                    GLB_PinAssign(GLB_PinAssignCount).Speed.CommunicationName = Trim(GetItem(n))
                                Case 9
                                    GLB_PinAssign(GLB_PinAssignCount).Toruku.CommunicationSign = Trim(GetItem(n))
                                Case 10
                                    GLB_PinAssign(GLB_PinAssignCount).Toruku.CommunicationName = Trim(GetItem(n))
                                Case 11
                                    GLB_PinAssign(GLB_PinAssignCount).FullColse.CommunicationSign = Trim(GetItem(n))
                                Case 12
                                    GLB_PinAssign(GLB_PinAssignCount).FullColse.CommunicationName = Trim(GetItem(n))
                            End Select
                        Next
                        ' Same rule as the other signal sections: a non-blank kind marks the row
                        ' as set.
                        If Trim(GLB_PinAssign(GLB_PinAssignCount).CommunicationKind) <> "" Then
                            GLB_PinAssign(GLB_PinAssignCount).NoSetFlg = False
                        End If
                        ' Only the kinds "DI" and "DO", matched exactly with case, are copied into
                        ' GLB_PhysicalSignal. The copy takes the pin numbers, display forms, kind
                        ' and the sign/name pairs, but not Irrever or any Point value.
                        If (GLB_PinAssign(GLB_PinAssignCount).CommunicationKind = "DI") Or (GLB_PinAssign(GLB_PinAssignCount).CommunicationKind = "DO") Then
                            ReDim Preserve GLB_PhysicalSignal(GLB_PhysicalSignalCount)
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Initialize()
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).PinNo = GLB_PinAssign(GLB_PinAssignCount).PinNo
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).DispPinNo = GLB_PinAssign(GLB_PinAssignCount).DispPinNo
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).CommunicationKind = GLB_PinAssign(GLB_PinAssignCount).CommunicationKind
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).SetPinNo = GLB_PinAssign(GLB_PinAssignCount).SetPinNo
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).DispSetPinNo = GLB_PinAssign(GLB_PinAssignCount).DispSetPinNo
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Position.CommunicationSign = GLB_PinAssign(GLB_PinAssignCount).Position.CommunicationSign
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Position.CommunicationName = GLB_PinAssign(GLB_PinAssignCount).Position.CommunicationName
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Speed.CommunicationSign = GLB_PinAssign(GLB_PinAssignCount).Speed.CommunicationSign
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Speed.CommunicationName = GLB_PinAssign(GLB_PinAssignCount).Speed.CommunicationName
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Toruku.CommunicationSign = GLB_PinAssign(GLB_PinAssignCount).Toruku.CommunicationSign
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Toruku.CommunicationName = GLB_PinAssign(GLB_PinAssignCount).Toruku.CommunicationName
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).FullColse.CommunicationSign = GLB_PinAssign(GLB_PinAssignCount).FullColse.CommunicationSign
                            GLB_PhysicalSignal(GLB_PhysicalSignalCount).FullColse.CommunicationName = GLB_PinAssign(GLB_PinAssignCount).FullColse.CommunicationName
                            ' The physical-signal counter advances only for DI/DO rows, so its
                            ' indices do not line up with GLB_PinAssign indices.
                            GLB_PhysicalSignalCount = GLB_PhysicalSignalCount + 1
                        End If
                        ' Incremented once per slash part, so one CSV line can add several assign
                        ' rows.
                        GLB_PinAssignCount = GLB_PinAssignCount + 1
                    Next
                ' Uses the same slash expansion and field layout as CN5 PIN ASSIGN. These rows
                ' keep the Initialize sub-point values, do not copy Point into them, and are not
                ' copied into GLB_PhysicalSignal.
                Case "CN8 PIN ASSIGN"
                    FP2Get = Split(GetItem(0), "/") 'SETデータ分割
                    FP2Set = Split(GetItem(3), "/") 'SETデータ分割
                    Get_strPosit3 = LBound(FP2Get)
                    Set_strPosit3 = UBound(FP2Set)
                    For index = Get_strPosit3 To Set_strPosit3
                        ' As in the CN5 section, an empty part stops the expansion, and the loop
                        ' end comes from the field-3 parts.
                        If FP2Get(index) = "" Then Exit For
                        GetItem(0) = FP2Get(index)
                        GetItem(3) = FP2Set(index)
                        '内部パラメータ設定
                        ReDim Preserve GLB_CN8_PinAssign(GLB_CN8_PinAssignCount)
                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Initialize()
                        For n = 0 To ii
                            Select Case n
                                Case 0
                                    If IsNumeric(GetItem(n)) Then
                                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).PinNo = CType(GetItem(n), Integer)
                                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).DispPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 1
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).CommunicationKind = Trim(GetItem(n))
                                Case 2
                                    If Trim(GetItem(n)) = "OK" Then
                                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Irrever = True
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(n)) Then
                                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).SetPinNo = CType(GetItem(n), Integer)
                                        GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).DispSetPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 4
                                    Select Case (Trim(GetItem(n)))
                                        Case "0"
                                            GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Point = 0
                                        Case "1"
                                            GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Point = 1
                                        Case "2"
                                            GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Point = 2
                                    End Select
                                Case 5
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Position.CommunicationSign = Trim(GetItem(n))
                                Case 6
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Position.CommunicationName = Trim(GetItem(n))
                                Case 7
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Speed.CommunicationSign = Trim(GetItem(n))
                                Case 8
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Speed.CommunicationName = Trim(GetItem(n))
                                Case 9
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Toruku.CommunicationSign = Trim(GetItem(n))
                                Case 10
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Toruku.CommunicationName = Trim(GetItem(n))
                                Case 11
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).FullColse.CommunicationSign = Trim(GetItem(n))
                                Case 12
                                    GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).FullColse.CommunicationName = Trim(GetItem(n))
                            End Select
                        Next
                        If Trim(GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).CommunicationKind) <> "" Then
                            GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).NoSetFlg = False
                        End If
                        GLB_CN8_PinAssignCount = GLB_CN8_PinAssignCount + 1
                    Next
                ' A two-column lookup: field 0 is a numeric pin, and field 1 is display text kept
                ' trimmed but without zero padding.
                Case "CN5 PIN CONVERSION"                           '05-26
                    ReDim Preserve GLB_PinAssign_Conv(GLB_PinAssign_ConvCount)
                    GLB_PinAssign_Conv(GLB_PinAssign_ConvCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinAssign_Conv(GLB_PinAssign_ConvCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_PinAssign_Conv(GLB_PinAssign_ConvCount).DispPinNo = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_PinAssign_ConvCount = GLB_PinAssign_ConvCount + 1
                ' Same two-column lookup as the CN5 table, stored in its own array and counter.
                Case "CN8 PIN CONVERSION"                           '05-26
                    ReDim Preserve GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount)
                    GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount).DispPinNo = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_CN8_PinAssign_ConvCount = GLB_CN8_PinAssign_ConvCount + 1
                ' A one-row version of the assign layout, with no slash expansion and no padded
                ' display numbers.
                Case "LOGICAL SIGNAL"
                    ReDim Preserve GLB_LogicalSignal(GLB_LogicalSignalCount)
                    GLB_LogicalSignal(GLB_LogicalSignalCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_LogicalSignal(GLB_LogicalSignalCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_LogicalSignal(GLB_LogicalSignalCount).CommunicationKind = Trim(GetItem(n))
                            Case 2
                                If Trim(GetItem(n)) = "OK" Then
                                    GLB_LogicalSignal(GLB_LogicalSignalCount).Irrever = True
                                End If
                            Case 3
                                If IsNumeric(GetItem(n)) Then
                                    GLB_LogicalSignal(GLB_LogicalSignalCount).SetPinNo = CType(GetItem(n), Integer)
                                End If
                            Case 4
                                Select Case (Trim(GetItem(n)))
                                    Case "0"
                                        GLB_LogicalSignal(GLB_LogicalSignalCount).Point = 0
                                    Case "1"
                                        GLB_LogicalSignal(GLB_LogicalSignalCount).Point = 1
                                    Case "2"
                                        GLB_LogicalSignal(GLB_LogicalSignalCount).Point = 2
                                End Select
                            Case 5
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Position.CommunicationSign = Trim(GetItem(n))
                            Case 6
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Position.CommunicationName = Trim(GetItem(n))
                            Case 7
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Speed.CommunicationSign = Trim(GetItem(n))
                            Case 8
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Speed.CommunicationName = Trim(GetItem(n))
                            Case 9
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Toruku.CommunicationSign = Trim(GetItem(n))
                            Case 10
                                GLB_LogicalSignal(GLB_LogicalSignalCount).Toruku.CommunicationName = Trim(GetItem(n))
                            Case 11
                                GLB_LogicalSignal(GLB_LogicalSignalCount).FullColse.CommunicationSign = Trim(GetItem(n))
                            Case 12
                                GLB_LogicalSignal(GLB_LogicalSignalCount).FullColse.CommunicationName = Trim(GetItem(n))
                        End Select
                    Next
                    ' A non-blank kind marks the logical signal as set; a blank one keeps the
                    ' Initialize flag.
                    If Trim(GLB_LogicalSignal(GLB_LogicalSignalCount).CommunicationKind) <> "" Then
                        GLB_LogicalSignal(GLB_LogicalSignalCount).NoSetFlg = False
                    End If
                    GLB_LogicalSignalCount = GLB_LogicalSignalCount + 1
                ' Field 0 is a sign and field 1 any numeric Point, not limited to the codes 0 to 2
                ' used by the signal sections.
                Case "PIN CONTACT"
                    ReDim Preserve GLB_PinContact(GLB_PinContactCount)
                    GLB_PinContact(GLB_PinContactCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                GLB_PinContact(GLB_PinContactCount).CommunicationSign = Trim(GetItem(n))
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinContact(GLB_PinContactCount).Point = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    GLB_PinContactCount = GLB_PinContactCount + 1
                ' Keeps only the trimmed first field as a plain string, with no structure; the
                ' slot is set to empty first so the new element never stays Nothing.
                Case "PIN SAME SIGN"
                    ReDim Preserve GLB_PinSameSign(GLB_PinSameSignCount)
                    GLB_PinSameSign(GLB_PinSameSignCount) = ""
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                GLB_PinSameSign(GLB_PinSameSignCount) = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_PinSameSignCount = GLB_PinSameSignCount + 1
                ' Field 0 names the sign, and each later field that is not blank is appended to
                ' OutSign in order. Example: "S,A,,B" gives OutSign A then B.
                Case "PIN OVERLAP"
                    ReDim Preserve GLB_PinOverlap(GLB_PinOverlapCount)
                    GLB_PinOverlap(GLB_PinOverlapCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                GLB_PinOverlap(GLB_PinOverlapCount).CommunicationSign = Trim(GetItem(n))
                            Case Else
                                If Trim(GetItem(n)) <> "" Then
                                    GLB_PinOverlap(GLB_PinOverlapCount).OutSign.Add(Trim(GetItem(n)))
                                End If
                        End Select
                    Next
                    GLB_PinOverlapCount = GLB_PinOverlapCount + 1
                ' Numeric pin in field 0 and numeric Point in field 1; either one keeps its
                ' Initialize value when missing or not numeric.
                Case "PIN JUNCTION"
                    ReDim Preserve GLB_PinJunction(GLB_PinJunctionCount)
                    GLB_PinJunction(GLB_PinJunctionCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinJunction(GLB_PinJunctionCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinJunction(GLB_PinJunctionCount).Point = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    GLB_PinJunctionCount = GLB_PinJunctionCount + 1
                ' Pairs a numeric pin (field 0) with a trimmed sign (field 1) and appends one row
                ' per record.
                Case "PIN INHIBITION"
                    ReDim Preserve GLB_PinInhibition(GLB_PinInhibitionCount)
                    GLB_PinInhibition(GLB_PinInhibitionCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinInhibition(GLB_PinInhibitionCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_PinInhibition(GLB_PinInhibitionCount).CommunicationSign = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_PinInhibitionCount = GLB_PinInhibitionCount + 1
                ' Same two-field shape as PIN INHIBITION, kept in its own table.
                Case "PIN SAME SET"
                    ReDim Preserve GLB_PinSameSet(GLB_PinSameSetCount)
                    GLB_PinSameSet(GLB_PinSameSetCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinSameSet(GLB_PinSameSetCount).PinNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_PinSameSet(GLB_PinSameSetCount).CommunicationSign = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_PinSameSetCount = GLB_PinSameSetCount + 1
                ' Fills a three-row table indexed by (slot, pin). Field 0 is the pin number and
                ' picks the column, fields 1 to 3 fill slots 0 to 2, and fields 4 and 5 give
                ' ValueA and ValueB shared by all three slots. Nothing is appended per record, so
                ' a later record for the same pin overwrites whatever fields it carries.
                Case "PIN DI SELECTION"
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    work = CType(GetItem(n), Integer)
                                    ' The table only grows. A pin above the current maximum widens
                                    ' the second dimension, which is the only one ReDim Preserve
                                    ' can change, and resets that column to CommandNo -1 and an
                                    ' empty sign. Example: maximum 5 and pin 8 give bounds (2, 8);
                                    ' column 8 is reset, and columns 6 and 7 are not touched by
                                    ' this loop.
                                    If work > GLB_PinDiSelectionPinCount Then
                                        '初期化(コピーする)
                                        ReDim Preserve GLB_PinDiSelection(2, work)
                                        '初期化（処理）
                                        For j = 0 To 2
                                            GLB_PinDiSelection(j, work).CommandNo = -1
                                            GLB_PinDiSelection(j, work).CommunicationSign = ""
                                        Next
                                        GLB_PinDiSelectionPinCount = work
                                    End If
                                Else
                                    ' -1 marks a non-numeric pin, so fields 1 to 5 of this record
                                    ' are skipped.
                                    work = -1
                                End If
                            Case 1, 2, 3
                                ' Pin 0 is a special case: its three slots always get CommandNo 0
                                ' and the text rm returns for the key shown, whatever fields 1 to
                                ' 3 hold.
                                If work = 0 Then
                                    GLB_PinDiSelection(n - 1, work).CommandNo = 0
                                    GLB_PinDiSelection(n - 1, work).CommunicationSign = rm.GetString("FrmAssign_FrmAssign_m_InvalidatyCode")
                                ElseIf work > -1 AndAlso work <= GLB_PinDiSelectionPinCount Then
                                    ' Otherwise the slot stores the pin number itself as CommandNo
                                    ' and the trimmed field as its sign. Negative pins fail the
                                    ' range test and are ignored.
                                    GLB_PinDiSelection(n - 1, work).CommandNo = CType(GetItem(0), Integer)
                                    GLB_PinDiSelection(n - 1, work).CommunicationSign = Trim(GetItem(n))
                                End If
                            Case 4
                                If work > -1 AndAlso work <= GLB_PinDiSelectionPinCount Then
                                    ' ii is reused for the converted value. The For loop's end was
                                    ' fixed when the loop began, so this does not change how many
                                    ' fields are read.
                                    ii = CSVFIL_GetVal(GetItem(n))
                                    GLB_PinDiSelection(0, work).ValueA = ii
                                    GLB_PinDiSelection(1, work).ValueA = ii
                                    GLB_PinDiSelection(2, work).ValueA = ii
                                End If
                            Case 5
                                If work > -1 AndAlso work <= GLB_PinDiSelectionPinCount Then
                                    ii = CSVFIL_GetVal(GetItem(n))
                                    GLB_PinDiSelection(0, work).ValueB = ii
                                    GLB_PinDiSelection(1, work).ValueB = ii
                                    GLB_PinDiSelection(2, work).ValueB = ii
                                End If
                        End Select
                    Next
                ' Appended once per record without Initialize, so the defaults are set here: an
                ' empty sign, and pin -1 when field 1 is missing or not numeric.
                Case "PIN DI EXCEPTION"
                    ReDim Preserve GLB_PinDiException(GLB_PinDiExceptionPinCount)
                    GLB_PinDiException(GLB_PinDiExceptionPinCount).CommunicationSign = ""
                    GLB_PinDiException(GLB_PinDiExceptionPinCount).PinNo = -1
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                GLB_PinDiException(GLB_PinDiExceptionPinCount).CommunicationSign = Trim(GetItem(n))
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_PinDiException(GLB_PinDiExceptionPinCount).PinNo = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    GLB_PinDiExceptionPinCount = GLB_PinDiExceptionPinCount + 1
                ' Same column scheme as PIN DI SELECTION, with a single shared Value from field 4
                ' instead of ValueA and ValueB. Fields past 4 are ignored.
                Case "PIN DO SELECTION"
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    work = CType(GetItem(n), Integer)
                                    ' The column is widened only for a pin above the current
                                    ' maximum, and only the new column is reset to CommandNo -1.
                                    If work > GLB_PinDoSelectionPinCount Then
                                        '初期化(コピーする)
                                        ReDim Preserve GLB_PinDoSelection(2, work)
                                        '初期化（処理）
                                        For j = 0 To 2
                                            GLB_PinDoSelection(j, work).CommandNo = -1
                                            GLB_PinDoSelection(j, work).CommunicationSign = ""
                                        Next
                                        GLB_PinDoSelectionPinCount = work
                                    End If
                                Else
                                    work = -1
                                End If
                            Case 1, 2, 3
                                If work = 0 Then
                                    GLB_PinDoSelection(n - 1, work).CommandNo = 0
                                    GLB_PinDoSelection(n - 1, work).CommunicationSign = rm.GetString("FrmAssign_FrmAssign_m_InvalidatyCode")
                                ElseIf work > -1 AndAlso work <= GLB_PinDoSelectionPinCount Then
                                    GLB_PinDoSelection(n - 1, work).CommandNo = CType(GetItem(0), Integer)
                                    GLB_PinDoSelection(n - 1, work).CommunicationSign = Trim(GetItem(n))
                                End If
                            Case 4
                                If work > -1 AndAlso work <= GLB_PinDoSelectionPinCount Then
                                    ii = CSVFIL_GetVal(GetItem(n))
                                    GLB_PinDoSelection(0, work).Value = ii
                                    GLB_PinDoSelection(1, work).Value = ii
                                    GLB_PinDoSelection(2, work).Value = ii
                                End If
                        End Select
                    Next
                ' Pairs a sign (field 0) with a display name (field 1); both are set to empty
                ' first so a short record leaves them blank.
                Case "PIN NAME SELECTION"
                    ReDim Preserve GLB_PinNameSelection(GLB_PinNameSelectionPinCount)
                    GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationSign = ""
                    GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationName = ""
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationSign = Trim(GetItem(n))
                            Case 1
                                GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationName = Trim(GetItem(n))
                        End Select
                    Next
                    GLB_PinNameSelectionPinCount = GLB_PinNameSelectionPinCount + 1     '2008/06/09  Ｖ2.9.2
                ' Fields: 0 variable number, 1 variable name, 2 signal name, 3 unit, 4 size, 5
                ' scale as a Double, 6 display division, 7 display order.
                Case "SCALE SELECTION"
                    ReDim Preserve GLB_ScaleSelection(GLB_ScaleSelectionCount)
                    GLB_ScaleSelection(GLB_ScaleSelectionCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ScaleSelection(GLB_ScaleSelectionCount).HensuNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_ScaleSelection(GLB_ScaleSelectionCount).HensuName = Trim(GetItem(n))
                            Case 2
                                GLB_ScaleSelection(GLB_ScaleSelectionCount).ShingoName = Trim(GetItem(n))
                            Case 3
                                GLB_ScaleSelection(GLB_ScaleSelectionCount).Unit = Trim(GetItem(n))
                            Case 4
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ScaleSelection(GLB_ScaleSelectionCount).Size = CType(GetItem(n), Integer)
                                End If
                            Case 5
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ScaleSelection(GLB_ScaleSelectionCount).Scale = CType(GetItem(n), Double)
                                End If
                            Case 6
                                GLB_ScaleSelection(GLB_ScaleSelectionCount).DispDivision = Trim(GetItem(n))
                            Case 7
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ScaleSelection(GLB_ScaleSelectionCount).DispOrder = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    '           ROUND(1 エラー解消(外部スケールセレクション)ここから
                    With GLB_Amplifier(GLB_ScaleSelectionCount)
                        ' Copies the row into GLB_Amplifier at the same index. This method never
                        ' resizes that array, so it must already reach this index, or the access
                        ' throws and the record returns 0.
                        .Name = GLB_ScaleSelection(GLB_ScaleSelectionCount).HensuName
                        ' Square brackets are removed from the unit, so "[mm]" becomes "mm"; the
                        ' selection row keeps the bracketed form.
                        .Unit = Replace(Replace(GLB_ScaleSelection(GLB_ScaleSelectionCount).Unit, "[", ""), "]", "")
                        .Size = GLB_ScaleSelection(GLB_ScaleSelectionCount).Size
                        .Scale = GLB_ScaleSelection(GLB_ScaleSelectionCount).Scale
                    End With
                    '           ROUND(1 エラー解消(外部スケールセレクション)ここまで
                    GLB_ScaleSelectionCount = GLB_ScaleSelectionCount + 1
                ' Same layout and bracket stripping as SCALE SELECTION, copied into
                ' GLB_ExtAmplifier under the same sizing rule.
                Case "EXT SCALE SELECTION"
                    ReDim Preserve GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount)
                    GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Initialize()
                    For n = 0 To ii
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).HensuNo = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).HensuName = Trim(GetItem(n))
                            Case 2
                                GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).ShingoName = Trim(GetItem(n))
                            Case 3
                                GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Unit = Trim(GetItem(n))
                            Case 4
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Size = CType(GetItem(n), Integer)
                                End If
                            Case 5
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Scale = CType(GetItem(n), Double)
                                End If
                            Case 6
                                GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).DispDivision = Trim(GetItem(n))
                            Case 7
                                If IsNumeric(GetItem(n)) Then
                                    GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).DispOrder = CType(GetItem(n), Integer)
                                End If
                        End Select
                    Next
                    '           ROUND(1 エラー解消(外部スケールセレクション)ここから
                    With GLB_ExtAmplifier(GLB_ExtScaleSelectionCount)
                        .Name = GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).HensuName
                        .Unit = Replace(Replace(GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Unit, "[", ""), "]", "")
                        .Size = GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Size
                        .Scale = GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Scale
                    End With
                    '           ROUND(1 エラー解消(外部スケールセレクション)ここまで
                    GLB_ExtScaleSelectionCount = GLB_ExtScaleSelectionCount + 1
                Case "POS IN EXCEPTION"
                    ' ii now holds the last index of GLB_PinAssign, so CN5 PIN ASSIGN lines must
                    ' be read before these for any pin to match. If that array was never created,
                    ' .Length throws and the record returns 0. Fields: 0 parameter kind, 1
                    ' parameter number, 2 to 9 up to eight pin numbers.
                    ii = GLB_PinAssign.Length - 1
                    For n = 0 To l - 1
                        Select Case n
                            Case 0
                                ' Field 0 must be numeric, because only then is a slot appended
                                ' for the writes to GLB_InPointCount that follow.
                                If IsNumeric(GetItem(n)) Then
                                    ReDim Preserve GLB_InPoint(GLB_InPointCount)
                                    GLB_InPoint(GLB_InPointCount).ParamAssortment = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_InPoint(GLB_InPointCount).ParamNo = CType(GetItem(n), Integer)
                                End If
                            Case 2 To 9
                                If IsNumeric(GetItem(n)) Then
                                    ' The pin list grows one element at a time as fields are read,
                                    ' so its length equals the number of leading numeric pin
                                    ' fields.
                                    ReDim Preserve GLB_InPoint(GLB_InPointCount).PinNo(n - 2)
                                    GLB_InPoint(GLB_InPointCount).PinNo(n - 2) = CType(GetItem(n), Integer)
                                    For j = 0 To ii
                                        ' Each pin writes its parameter kind and number onto the
                                        ' first DI/DO assignment with the same PinNo. Later
                                        ' assignments with that pin are left as they were.
                                        If (GLB_PinAssign(j).CommunicationKind = "DI") Or (GLB_PinAssign(j).CommunicationKind = "DO") Then
                                            If GLB_InPoint(GLB_InPointCount).PinNo(n - 2) = GLB_PinAssign(j).PinNo Then
                                                GLB_PinAssign(j).ParamAssortment = GLB_InPoint(GLB_InPointCount).ParamAssortment
                                                GLB_PinAssign(j).ParamNo = GLB_InPoint(GLB_InPointCount).ParamNo
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Else
                                    ' The first non-numeric pin field ends the record's pin list,
                                    ' and fields past 9 are never read.
                                    Exit For
                                End If
                        End Select
                    Next
                    ' Counted even when no assignment matched.
                    GLB_InPointCount = GLB_InPointCount + 1
                Case "POS OUT EXCEPTION"
                    ' Same as POS IN EXCEPTION but recorded in GLB_OutPoint. Both sections write
                    ' the same ParamAssortment and ParamNo fields of GLB_PinAssign, so for a pin
                    ' listed in both, the line read last wins.
                    ii = GLB_PinAssign.Length - 1
                    For n = 0 To l - 1
                        Select Case n
                            Case 0
                                If IsNumeric(GetItem(n)) Then
                                    ReDim Preserve GLB_OutPoint(GLB_OutPointCount)
                                    GLB_OutPoint(GLB_OutPointCount).ParamAssortment = CType(GetItem(n), Integer)
                                End If
                            Case 1
                                If IsNumeric(GetItem(n)) Then
                                    GLB_OutPoint(GLB_OutPointCount).ParamNo = CType(GetItem(n), Integer)
                                End If
                            Case 2 To 9
                                If IsNumeric(GetItem(n)) Then
                                    ReDim Preserve GLB_OutPoint(GLB_OutPointCount).PinNo(n - 2)
                                    GLB_OutPoint(GLB_OutPointCount).PinNo(n - 2) = CType(GetItem(n), Integer)
                                    For j = 0 To ii
                                        If (GLB_PinAssign(j).CommunicationKind = "DI") Or (GLB_PinAssign(j).CommunicationKind = "DO") Then
                                            If GLB_OutPoint(GLB_OutPointCount).PinNo(n - 2) = GLB_PinAssign(j).PinNo Then
                                                GLB_PinAssign(j).ParamAssortment = GLB_OutPoint(GLB_OutPointCount).ParamAssortment
                                                GLB_PinAssign(j).ParamNo = GLB_OutPoint(GLB_OutPointCount).ParamNo
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Else
                                    Exit For
                                End If
                        End Select
                    Next
                    GLB_OutPointCount = GLB_OutPointCount + 1
                ' Same slash expansion, -1 starting sub-points and copying of Point as CN5 PIN
                ' ASSIGN, stored in GLB_SignalConv and not copied into the physical-signal table.
                Case "SIGNAL CONVERSION"
                    FP2Get = Split(GetItem(0), "/") 'SETデータ分割
                    FP2Set = Split(GetItem(3), "/") 'SETデータ分割
                    Get_strPosit3 = LBound(FP2Get)
                    Set_strPosit3 = UBound(FP2Set)
                    For index = Get_strPosit3 To Set_strPosit3
                        If FP2Get(index) = "" Then Exit For
                        GetItem(0) = FP2Get(index)
                        GetItem(3) = FP2Set(index)
                        '内部パラメータ設定
                        ReDim Preserve GLB_SignalConv(GLB_SignalConvCount)
                        GLB_SignalConv(GLB_SignalConvCount).Initialize()
                        GLB_SignalConv(GLB_SignalConvCount).Position.Point = -1          '2010/04/06
                        GLB_SignalConv(GLB_SignalConvCount).Speed.Point = -1          '2010/04/06
                        GLB_SignalConv(GLB_SignalConvCount).Toruku.Point = -1          '2010/04/06
                        For n = 0 To ii
                            Select Case n
                                Case 0
                                    If IsNumeric(GetItem(n)) Then
                                        GLB_SignalConv(GLB_SignalConvCount).PinNo = CType(GetItem(n), Integer)
                                        ' Padding matches the assign sections, so "7" is shown as
                                        ' "07".
                                        GLB_SignalConv(GLB_SignalConvCount).DispPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 1
                                    GLB_SignalConv(GLB_SignalConvCount).CommunicationKind = Trim(GetItem(n))
                                Case 2
                                    If Trim(GetItem(n)) = "OK" Then
                                        GLB_SignalConv(GLB_SignalConvCount).Irrever = True
                                    End If
                                Case 3
                                    If IsNumeric(GetItem(n)) Then
                                        GLB_SignalConv(GLB_SignalConvCount).SetPinNo = CType(GetItem(n), Integer)
                                        GLB_SignalConv(GLB_SignalConvCount).DispSetPinNo = Trim(GetItem(n)).PadLeft(2, "0"c)
                                    End If
                                Case 4
                                    Select Case (Trim(GetItem(n)))
                                        Case "0"
                                            GLB_SignalConv(GLB_SignalConvCount).Point = 0
                                        Case "1"
                                            GLB_SignalConv(GLB_SignalConvCount).Point = 1
                                        Case "2"
                                            GLB_SignalConv(GLB_SignalConvCount).Point = 2
                                    End Select
                                    GLB_SignalConv(GLB_SignalConvCount).Position.Point = GLB_SignalConv(GLB_SignalConvCount).Point     '#######02
                                    GLB_SignalConv(GLB_SignalConvCount).Speed.Point = GLB_SignalConv(GLB_SignalConvCount).Point         '#######02
                                    GLB_SignalConv(GLB_SignalConvCount).Toruku.Point = GLB_SignalConv(GLB_SignalConvCount).Point          '#######02
                                    GLB_SignalConv(GLB_SignalConvCount).FullColse.Point = GLB_SignalConv(GLB_SignalConvCount).Point          '#######02
                                Case 5
                                    GLB_SignalConv(GLB_SignalConvCount).Position.CommunicationSign = Trim(GetItem(n))
                                Case 6
                                    GLB_SignalConv(GLB_SignalConvCount).Position.CommunicationName = Trim(GetItem(n))
                                Case 7
                                    GLB_SignalConv(GLB_SignalConvCount).Speed.CommunicationSign = Trim(GetItem(n))
                                Case 8
                                    GLB_SignalConv(GLB_SignalConvCount).Speed.CommunicationName = Trim(GetItem(n))
                                Case 9
                                    GLB_SignalConv(GLB_SignalConvCount).Toruku.CommunicationSign = Trim(GetItem(n))
                                Case 10
                                    GLB_SignalConv(GLB_SignalConvCount).Toruku.CommunicationName = Trim(GetItem(n))
                                Case 11
                                    GLB_SignalConv(GLB_SignalConvCount).FullColse.CommunicationSign = Trim(GetItem(n))
                                Case 12
                                    GLB_SignalConv(GLB_SignalConvCount).FullColse.CommunicationName = Trim(GetItem(n))
                            End Select
                        Next
                        ' A non-blank kind marks each expanded conversion row as set.
                        If Trim(GLB_SignalConv(GLB_SignalConvCount).CommunicationKind) <> "" Then
                            GLB_SignalConv(GLB_SignalConvCount).NoSetFlg = False
                        End If
                        GLB_SignalConvCount = GLB_SignalConvCount + 1
                    Next
            End Select
            ' Reached only when the whole section was handled. The caller gets back the field
            ' count, for example 13 for a full assign record, including for section names no Case
            ' matches.
            rc = l
        Catch ex As Exception
            ' Any exception (a missing field, a failed conversion, or an index past an array end)
            ' is dropped and reported as 0. Entries already appended and counters already advanced
            ' for this record are not rolled back.
            rc = 0
        Finally
            ' i is written on every path, including the early Exit Sub and the Catch.
            i = rc
        End Try

    End Sub

End Module
End Namespace
