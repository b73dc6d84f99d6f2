' Loads a pin assignment settings file, either an Excel workbook or a CSV text file, into the
' global pin tables, then derives display pin numbers and a merged press table from them.
' FIL_LoadPinAssign opens the file and clears every global table to a count of zero with one
' placeholder element. It then walks the records group by group, handing each data row to
' LoadGetPinData along with the name of the group it sits in. For CSV input, records come through
' GetDiscernmentPinAssign, which skips comment and blank lines and reports end of file or a read
' failure as "CSV END". After loading, PinAssignConversion and InitAssignConversion copy display
' numbers from the conversion tables onto the pin and physical signal tables, so they depend on
' the tables the load has just filled.
Imports Project1.GLB15

Namespace Project1
Partial Module CsvFil
    '-------------------------------------------------------------------------------
    '	機能:ピンアサイン設定CSVファイル読み込み
    '	引数:
    '       ByRef FName As String   : ファイル名(フルパス)
    '	戻値:True=読込正常、False=読込失敗
    '-------------------------------------------------------------------------------
    Private Function FIL_LoadPinAssign(ByRef FName As String) As Boolean

        Dim sRecord As String
        Dim Group As String
        Dim Data() As String
        Dim i As Integer
        Dim fileType As ExcelFileType
        Dim sr As Object = Nothing


        ' The result stays False on every early exit and becomes True only after the whole file
        ' has been read and the derived tables built; an exception caught below also yields False.
        FIL_LoadPinAssign = False

        Try

            ' Clears the Err object so that the Err.Number checks further down react only to
            ' errors raised during this load.
            Err.Clear()
            'ファイルが存在していない場合
            If Not My.Computer.FileSystem.FileExists(FName) Then
                ' When the given path does not exist, the load continues only if
                ' GLB_ReGetDefFilePath, which receives FName by reference, returns True; otherwise
                ' the missing file is logged and False is returned.
                If Not Glb0.GLB_ReGetDefFilePath(FName) Then
                    'ログへの書き込み
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)  '...nothing files message
                    Exit Function
                End If
            End If

            'ファイルの種類を取得
            If uty.UTY_CheckXlsExtension(FName) Then
                ' The extension check alone chooses the reader; any name that
                ' UTY_CheckXlsExtension rejects is read as delimited text.
                fileType = ExcelFileType.Xls
            Else
                fileType = ExcelFileType.Csv
            End If


            If fileType = ExcelFileType.Xls Then
                ' sr is declared as Object so one variable can hold either reader, and calls such
                ' as ReadFields, Close and Dispose are resolved at run time.
                sr = New XlsFieldParser()
                ' A failure to open the workbook or to list its sheets returns False before any
                ' global table is touched.
                If sr.XLSOpen(FName) = False Then
                    Exit Function
                End If
                If sr.GetSheetNemeList() = False Then
                    Exit Function
                End If
            Else
                ' CSV text is decoded with the encoding named by the EncordName resource string.
                sr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            End If

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)  '...nothing files message
                Exit Function
            End If
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)  '...loading ... files message

            'カーソル（砂時計）
            Cursor.Current = Cursors.WaitCursor

            ' The first CSV record after comments must be the PinData marker, and any other file
            ' is refused. The cursor is restored before that exit, because Exit Function inside
            ' Try skips the reset after End Try. Excel input gets no marker check.
            If fileType = ExcelFileType.Xls Then
                Group = "PinData"
            Else
                Data = GetDiscernmentPinAssign(sr)
                If Data(0) <> "PinData" Then
                    Cursor.Current = Cursors.Default
                    Exit Function
                End If
                Group = Data(0)
            End If
            If Err.Number <> 0 Then
                Exit Function
            End If

            'ピンアサイン データをクリア
            GLB0.GLB_OutPointCount = 0
            ' Each table is reset to count zero with a single placeholder element at index 0. For
            ' the two point tables, the placeholder carries -1 as parameter kind and number, and
            ' its PinNo array gets one element.
            ReDim GLB_OutPoint(GLB_OutPointCount)
            GLB_OutPoint(GLB_OutPointCount).ParamAssortment = -1
            GLB_OutPoint(GLB_OutPointCount).ParamNo = -1
            ReDim GLB_OutPoint(GLB_OutPointCount).PinNo(0)
            GLB0.GLB_InPointCount = 0
            ReDim GLB_InPoint(GLB_InPointCount)
            GLB_InPoint(GLB_InPointCount).ParamAssortment = -1
            GLB_InPoint(GLB_InPointCount).ParamNo = -1
            ReDim GLB_InPoint(GLB_InPointCount).PinNo(0)
            GLB0.GLB_ScaleSelectionCount = 0
            ReDim GLB_ScaleSelection(GLB_ScaleSelectionCount)
            GLB_ScaleSelection(GLB_ScaleSelectionCount).Initialize()
            GLB0.GLB_ExtScaleSelectionCount = 0
            ReDim GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount)
            GLB_ExtScaleSelection(GLB_ExtScaleSelectionCount).Initialize()
            GLB0.GLB_PinNameSelectionPinCount = 0
            ReDim GLB_PinNameSelection(GLB_PinNameSelectionPinCount)
            GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationSign = ""
            GLB_PinNameSelection(GLB_PinNameSelectionPinCount).CommunicationName = ""
            GLB0.GLB_PinDoSelectionPinCount = 0
            ' The DO and DI selection tables are two-dimensional, with rows 0 to 2 per pin column;
            ' each of the three placeholder cells gets CommandNo -1 and zero values.
            ReDim GLB_PinDoSelection(2, GLB_PinDoSelectionPinCount)
            For i = 0 To 2
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).CommandNo = -1
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).CommunicationSign = ""
                GLB_PinDoSelection(i, GLB_PinDoSelectionPinCount).Value = 0
            Next i
            GLB0.GLB_PinDiExceptionPinCount = 0
            ReDim GLB_PinDiException(GLB_PinDiExceptionPinCount)
            GLB_PinDiException(GLB_PinDiExceptionPinCount).Initialize()
            GLB0.GLB_PinDiSelectionPinCount = 0
            ReDim GLB_PinDiSelection(2, GLB_PinDiSelectionPinCount)
            For i = 0 To 2
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).CommandNo = -1
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).CommunicationSign = ""
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).ValueA = 0
                GLB_PinDiSelection(i, GLB_PinDiSelectionPinCount).ValueB = 0
            Next i

            GLB0.GLB_PinContactCount = 0
            ReDim GLB_PinContact(GLB_PinContactCount)
            GLB_PinContact(GLB_PinContactCount).Initialize()
            GLB0.GLB_PinSameSignCount = 0
            ReDim GLB_PinSameSign(GLB_PinSameSignCount)
            GLB_PinSameSign(GLB_PinSameSignCount) = ""
            GLB0.GLB_PinOverlapCount = 0
            ReDim GLB_PinOverlap(GLB_PinOverlapCount)
            GLB_PinOverlap(GLB_PinOverlapCount).Initialize()
            GLB0.GLB_PinJunctionCount = 0
            ReDim GLB_PinJunction(GLB_PinJunctionCount)
            GLB_PinJunction(GLB_PinJunctionCount).Initialize()
            GLB0.GLB_PinInhibitionCount = 0
            ReDim GLB_PinInhibition(GLB_PinInhibitionCount)
            GLB_PinInhibition(GLB_PinInhibitionCount).Initialize()
            GLB0.GLB_PinSameSetCount = 0
            ReDim GLB_PinSameSet(GLB_PinSameSetCount)
            GLB_PinSameSet(GLB_PinSameSetCount).Initialize()
            GLB0.GLB_PhysicalSignalCount = 0
            ReDim GLB_PhysicalSignal(GLB_PhysicalSignalCount)
            GLB_PhysicalSignal(GLB_PhysicalSignalCount).Initialize()
            GLB0.GLB_LogicalSignalCount = 0
            ReDim GLB_LogicalSignal(GLB_LogicalSignalCount)
            GLB_LogicalSignal(GLB_LogicalSignalCount).Initialize()
            GLB0.GLB_PinAssignCount = 0
            ReDim GLB_PinAssign(GLB_PinAssignCount)
            GLB_PinAssign(GLB_PinAssignCount).Initialize()
            GLB0.GLB_CN8_PinAssignCount = 0
            ReDim GLB_CN8_PinAssign(GLB_CN8_PinAssignCount)
            GLB_CN8_PinAssign(GLB_CN8_PinAssignCount).Initialize()
            GLB0.GLB_PinAssign_ConvCount = 0
            ReDim GLB_PinAssign_Conv(GLB_PinAssign_ConvCount)
            GLB_PinAssign_Conv(GLB_PinAssign_ConvCount).Initialize()
            GLB0.GLB_CN8_PinAssign_ConvCount = 0
            ReDim GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount)
            GLB_CN8_PinAssign_Conv(GLB_CN8_PinAssign_ConvCount).Initialize()
            GLB0.GLB_ExtSignalCount = 0
            ReDim GLB_ExtSignal(GLB_ExtSignalCount)
            GLB_ExtSignal.Initialize()
            GLB0.GLB_PinInfomationCount = 0
            GLB_PinInfomation.Initialize()
            GLB0.GLB_PinConversionCount = 0
            ReDim GLB_PinConversion(GLB_PinConversionCount)
            GLB_PinConversion(GLB_PinConversionCount).Initialize()

            GLB0.GLB_SignalConvCount = 0
            ReDim GLB_SignalConv(GLB_SignalConvCount)
            GLB_SignalConv.Initialize()

            ' Gives the press table a single placeholder slot; it is rebuilt to the full pin count
            ' after loading when signal conversions exist.
            ReDim GLB_PinAssign_Press(GLB_SignalConvCount)
            GLB_PinAssign_Press.Initialize()

            ' sRecord carries state between the two loops. Empty or "E" means the next group
            ' header must be read, "F" means the inner loop already met the next header and stored
            ' it in Group, and "CE" means the input ended. Example: PIN CONTACT, a, b, PIN
            ' OVERLAP, c, END loads a and b under PIN CONTACT (state F), then c under PIN OVERLAP
            ' (state E).
            sRecord = ""
            While True

                ' With state F the header is already in Group, so no record is read here.
                If sRecord <> "F" Then

                    If sRecord = "CE" Then
                        Exit While
                    End If

                    'データの取得
                    If fileType = ExcelFileType.Xls Then
                        ' Excel input asks the parser for the group name; CSV input takes the
                        ' first field of the next non-comment line, so any further fields on a
                        ' header line are ignored.
                        Group = CStr(sr.GetDataDiscernment())
                    Else
                        Data = GetDiscernmentPinAssign(sr)
                        Group = Data(0)
                    End If
                    ' A "CSV END" in place of a group header ends the load normally, as does an
                    ' error recorded in the Err object.
                    If Err.Number <> 0 OrElse Group = "CSV END" Then
                        Exit While
                    End If
                End If

                '作業用ログ
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & Group, 1)  '...data discernment

                ' Cleared before the group's rows so that the state afterwards reflects only how
                ' this group ended.
                sRecord = ""
                ' Reads rows until an END, a CSV END or a new header appears, and also stops once
                ' the Err object records an error.
                Do     'グループ内(非終端)

                    If fileType = ExcelFileType.Xls Then
                        Data = sr.ReadFields()
                    Else
                        Data = GetDiscernmentPinAssign(sr)
                    End If
                    ' The first field alone decides a row's role. The names listed below act as
                    ' group headers even when found mid-group, so a group needs no END line before
                    ' the next header.
                    Select Case Data(0)      'グループの切り分け処理

                        Case "END"          'グループ終端

                            sRecord = "E"
                            Exit Do

                        Case "CSV END"       'CSVファイル終端

                            sRecord = "CE"
                            Exit Do

                            'ピンアサイン設定CSVファイル
                        Case "POS OUT EXCEPTION", _
                             "POS IN EXCEPTION", _
                             "SCALE SELECTION", _
                             "EXT SCALE SELECTION", _
                             "PIN NAME SELECTION", _
                             "PIN DO SELECTION", _
                             "PIN DI EXCEPTION", _
                             "PIN DI SELECTION", _
                             "PIN CONTACT", _
                             "PIN SAME SIGN", _
                             "PIN OVERLAP", _
                             "PIN JUNCTION", _
                             "PIN INHIBITION", _
                             "PIN SAME SET", _
                             "LOGICAL SIGNAL", _
                             "CN8 PIN ASSIGN", _
                             "CN5 PIN ASSIGN", _
                             "EXT SIGNAL", _
                             "PIN INFOMATION", _
                             "PIN CONVERSION", _
                             "SIGNAL CONVERSION"

                            ' Stores the new header so the outer loop starts that group without
                            ' reading another line.
                            sRecord = "F"
                            Group = Data(0)
                            Exit Do

                        ' Every other first field is treated as a data row, including an empty one
                        ' from a line such as ",,5". The whole row is passed to LoadGetPinData
                        ' with the current group name.
                        Case Else

                            'データの取得
                            Call LoadGetPinData(Data, 0, Group)

                    End Select

                Loop While Err.Number = 0

                ' For Excel input, a "CSV END" from ReadFields does not end the load. The state is
                ' cleared so the outer loop calls GetDataDiscernment again, and only a "CSV END"
                ' or an error from that call stops it.
                If fileType = ExcelFileType.Xls Then
                    If sRecord = "CE" Then
                        sRecord = ""
                    End If
                End If

            End While

            ' Display numbers are mapped only when a conversion table was loaded. The main table
            ' feeds both the pin assignment and the physical signal tables, while the CN8 table is
            ' converted from its own conversion data.
            If GLB_PinAssign_ConvCount > 0 Then
                'ピンアサイン_変換テーブル設定の設定
                Call PinAssignConversion(GLB_PinAssign, GLB_PinAssign_Conv)
                'init_ピンアサイン_変換テーブル設定の設定
                Call InitAssignConversion(GLB_PhysicalSignal, GLB_PinAssign_Conv)

            End If
            If GLB_CN8_PinAssign_ConvCount > 0 Then
                'CN8ピンアサイン_変換テーブル設定の設定
                Call PinAssignConversion(GLB_CN8_PinAssign, GLB_CN8_PinAssign_Conv)
            End If

            'ピンアサイン_変換テーブル設定から信号_実状態モニタの設定
            If GLB_SignalConvCount > 0 Then
                ' Walks the pin assignments and signal conversions together: each pin takes the
                ' next unused signal conversion if its PinNo matches, otherwise its own entry.
                ' Example: pins 1, 2, 3 with a conversion for 2 give pin 1, conversion 2, pin 3.
                ' Matches require conversions in pin order; with conversions 3, 2, the one for 2
                ' is never reached.
                Dim scnt As Integer = 0
                Dim pcnt As Integer = GLB_PinAssignCount - 1
                ' pcnt is the last index, so the table gets exactly GLB_PinAssignCount entries; a
                ' count of zero leaves it empty.
                ReDim GLB_PinAssign_Press(pcnt)
                For i = 0 To pcnt
                    If scnt < GLB_SignalConvCount Then
                        If GLB_PinAssign(i).PinNo = GLB_SignalConv(scnt).PinNo Then
                            GLB_PinAssign_Press(i).Copy(GLB_SignalConv(scnt))
                            scnt += 1          'インクリメント
                            Continue For
                        End If
                    End If
                    GLB_PinAssign_Press(i).Copy(GLB_PinAssign(i))
                Next i
            End If

            FIL_LoadPinAssign = True
        Catch ex As Exception
            ' Any exception during opening, parsing or conversion ends the load with False, and
            ' tables already cleared or partly filled stay as they are.
            FIL_LoadPinAssign = False
        Finally
            ' Runs on every exit from the Try, including the Exit Function paths, so whichever
            ' reader was created is closed and disposed.
            If Not IsNothing(sr) Then
                sr.Close()
                sr.Dispose()
            End If
        End Try

        '砂時計をもとに
        Cursor.Current = Cursors.Default

    End Function
    ''' <summary>
    ''' For each base entry, DispPinNo is copied from the first conversion entry with the same PinNo
    ''' and a non-empty DispPinNo; DispSetPinNo is filled the same way from SetPinNo. Entries
    ''' without a match keep their current display values. BaseItem is changed in place, and
    ''' ConvItem is only read.
    ''' </summary>
    Private Sub PinAssignConversion(ByRef BaseItem() As GLB0.PinAssign, ByVal ConvItem() As GLB0.PinAssign_Conv)
        Dim REntryCnt As Integer
        Dim CEntryCnt As Integer
        Dim idx As Integer
        Dim cidx As Integer

        Dim bPinNo As Integer
        Dim bSetPinNo As Integer
        Dim bchk As Boolean

        Dim bSetcheck As Boolean


        ' Bounds come from the array lengths, not the global counts, so every element including
        ' index 0 is processed.
        REntryCnt = BaseItem.Length - 1
        CEntryCnt = ConvItem.Length - 1

        For idx = 0 To REntryCnt
            bPinNo = BaseItem(idx).PinNo
            bSetPinNo = BaseItem(idx).SetPinNo
            bchk = False
            ' A SetPinNo of -1 marks the set-pin lookup as already done, so DispSetPinNo is left
            ' untouched for that entry.
            If bSetPinNo = -1 Then
                bSetcheck = True
            Else
                bSetcheck = False
            End If

            For cidx = 0 To CEntryCnt
                If bchk = False Then
                    ' Example: PinNo 5 against conversions {5, ""} and {5, "A5"} skips the first,
                    ' whose display text is empty, and takes "A5".
                    If bPinNo = ConvItem(cidx).PinNo And ConvItem(cidx).DispPinNo <> "" Then
                        '変換用の番号が設定されている場合
                        BaseItem(idx).DispPinNo = ConvItem(cidx).DispPinNo
                        bchk = True
                    End If
                End If
                If bSetcheck = False Then
                    If bSetPinNo = ConvItem(cidx).PinNo And ConvItem(cidx).DispPinNo <> "" Then
                        '変換用の番号が設定されている場合
                        BaseItem(idx).DispSetPinNo = ConvItem(cidx).DispPinNo
                        bSetcheck = True
                    End If
                End If
                ' The scan stops once both lookups are satisfied, so later conversion entries with
                ' the same PinNo are ignored.
                If bchk = True And bSetcheck = True Then
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Applies the same lookup as PinAssignConversion to InitAssign entries, here the physical
    ''' signal table, filling DispPinNo and DispSetPinNo from the main conversion table.
    ''' </summary>
    Private Sub InitAssignConversion(ByRef BaseItem() As GLB0.InitAssign, ByVal ConvItem() As GLB0.PinAssign_Conv)
        Dim REntryCnt As Integer
        Dim CEntryCnt As Integer
        Dim idx As Integer
        Dim cidx As Integer

        Dim bPinNo As Integer
        Dim bSetPinNo As Integer
        Dim bchk As Boolean

        Dim bSetcheck As Boolean


        REntryCnt = BaseItem.Length - 1
        CEntryCnt = ConvItem.Length - 1

        For idx = 0 To REntryCnt
            bPinNo = BaseItem(idx).PinNo
            bSetPinNo = BaseItem(idx).SetPinNo
            bchk = False
            ' -1 again means there is no set pin to look up.
            If bSetPinNo = -1 Then
                bSetcheck = True
            Else
                bSetcheck = False
            End If

            For cidx = 0 To CEntryCnt
                If bchk = False Then
                    If bPinNo = ConvItem(cidx).PinNo And ConvItem(cidx).DispPinNo <> "" Then
                        '変換用の番号が設定されている場合
                        BaseItem(idx).DispPinNo = ConvItem(cidx).DispPinNo
                        bchk = True
                    End If
                End If
                If bSetcheck = False Then
                    If bSetPinNo = ConvItem(cidx).PinNo And ConvItem(cidx).DispPinNo <> "" Then
                        '変換用の番号が設定されている場合
                        BaseItem(idx).DispSetPinNo = ConvItem(cidx).DispPinNo
                        bSetcheck = True
                    End If
                End If
                If bchk = True And bSetcheck = True Then
                    Exit For
                End If
            Next
        Next
    End Sub
    '-------------------------------------------------------------------------------
    '	機能:グループ識別用データを取得
    '	引数:
    '       ByRef  sr As StreamReaderEx    : ストリームオブジェクト
    '	戻値:識別用データ（終端またはエラーの場合"CSV END"が返る）
    '-------------------------------------------------------------------------------
    Private Function GetDiscernmentPinAssign(ByRef sr As StreamReaderEx) As String()
        ' Returns all comma-split fields of the next non-comment line, with only the first field
        ' trimmed. Lines whose first field starts with "#", and blank lines, are skipped.
        Dim stRec() As String

        ' Any exception while reading is turned into the "CSV END" marker by the Catch, so callers
        ' treat a read failure like the end of the file.
        Try
            'コメント行を読み飛ばしてグループ識別用データを読み込む
            If sr.getEof() Then
                ' At end of file a one-element array is returned, so callers can always read index
                ' 0.
                ReDim stRec(0)
                stRec(0) = "CSV END"
                Return stRec
            End If
            While True
                ' Split on an empty line yields one empty field, which the check below skips like
                ' a comment; a line of only commas has several fields and is returned as data.
                stRec = Split(sr.LineInput, ",")
                ' Only the first field is trimmed, so "  # note" counts as a comment and " END "
                ' matches END, while the other fields keep their spaces.
                stRec(0) = Trim(stRec(0))    'トリム
                '最初の文字がコメントの場合
                If stRec(0).StartsWith("#") OrElse (stRec.Length = 1 AndAlso stRec(0) = "") Then
                    'ファイルを最後まで読み込んでいない場合
                    If sr.getEof() = False Then
                        Continue While
                    End If
                    'ファイルを最後まで読み込んだ場合
                    '終端情報を返す
                    ReDim stRec(0)
                    stRec(0) = "CSV END"
                End If
                Exit While
            End While

        Catch ex As Exception
            '終端情報を返す
            ReDim stRec(0)
            stRec(0) = "CSV END"
        End Try
        Return stRec
    End Function


End Module
End Namespace
