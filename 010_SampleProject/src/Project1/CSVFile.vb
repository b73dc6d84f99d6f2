' Imports the fields of one parsed CSV settings row into shared waveform and graph state, with one
' routine per kind of row. Each routine receives the row already split into a string array, skips
' element 0 as the row label and maps the fields from index 1 by position into globals such as
' GLB_WaveMC, GLB_WaveMC_ForCheckReference, WGDAT and GLB_Comment, or into FrmGraph settings. Each
' routine reports back through ByRef i: the array length after a normal run, or 0 when the row is
' empty or a conversion throws. Most routines store values only when no is 0, and with Write False
' they store nothing, although the comment and signal-number routines still clear their targets.
' Range, offset, time and signal-number import are bounded by a SokuteiNum value, so the matching
' count row must be read before them.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module CsvFil
    '≫
    ''' <summary>
    ''' コメント部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetCOMMENT(ByRef GetItem() As String, ByRef i As Short,
                       Optional ByRef Write As Boolean = True, Optional ByRef pPVT_Typ As Short = -1)
        ' Clears one comment row of GLB_Comment and then fills it from fields 1 to MaxTreeIX,
        ' shifting each field into slot mj - 1. Blank fields leave their slot empty. Example with
        ' MaxTreeIX 5 and GetItem {label,"A"," ","B"}: slots 0 to 4 are cleared, slot 0 = "A",
        ' slot 1 stays empty and slot 2 = "B". At mj 4 the index exceeds UBound 3, the loop ends
        ' and i becomes 4.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            ' An empty array leaves by Exit Sub, but Finally still runs, so i is set to 0.
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            ' -1 means use the current PVT_Typ. Because the parameter is ByRef, a variable passed
            ' by the caller is overwritten with that value.
            If pPVT_Typ = -1 Then
                pPVT_Typ = PVT_Typ
            End If
            ' The row is cleared even when Write is False, so a skipped comment row still erases
            ' the earlier comments.
            For mj = 0 To MaxTreeIX - 1
                GLB_Comment(pPVT_Typ, mj) = ""
            Next
            If Write Then
                ' The loop runs to Length, one past the last index. The UBound check below ends it
                ' before any read beyond the array.
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1 To MaxTreeIX
                            If mj > UBound(GetItem, 1) Then Exit For
                            If Trim(GetItem(mj)) <> "" Then GLB_Comment(pPVT_Typ, mj - 1) = Trim(GetItem(mj))
                    End Select
                Next mj
            End If
            ' This line is reached only without an exception, and i then reports the number of
            ' array elements consumed. The Catch path reports 0 instead.
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            ' Finally runs after Exit Sub as well as after Catch, so i takes k on every exit path:
            ' the length on success, and 0 on empty input or failure.
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' 測定日付のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveDate(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                            Optional ByRef Write As Boolean = True)
        ' Only field 1 is read, and only when no is 0. CDate turns it into the graph measurement
        ' date using the current culture's date format, and text that is not a date throws,
        ' leaving i at 0.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                ' With a one-element row, mj reaches 1 and GetItem(1) is out of range, so the
                ' exception path leaves i at 0.
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0 : GLB_GraphMesureDate = CDate(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' 測定数のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveNum(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                           Optional ByRef Write As Boolean = True)
        ' Field 1 is the measurement count. When no is 0 it is stored in GLB_WaveMC, and any other
        ' no stores it in GLB_WaveMCRef(no - 1), so no 2 writes element 1.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                ' CShort rounds half to even and throws on text or on values
                                ' outside -32768 to 32767. Either failure ends with i = 0.
                                Case 0 : GLB_WaveMC.SokuteiNum = CShort(GetItem(mj))
                                Case Else : GLB_WaveMCRef(no - 1).SokuteiNum = CShort(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' サンプリング周期設定部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSampling(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                Optional ByRef Write As Boolean = True)
        ' For no 0, three fields are read into FrmGraph: field 1 is the sample unit, field 2 the
        ' slider value and field 3 the maximum. Each is checked against the current GLB_SampleUnit
        ' or GLB_SampleLimit, and DiffReadSmpl records whether the file value was replaced.
        ' Setting Err.Number to 1 and leaving the loop skips the remaining fields, yet i still
        ' becomes the array length.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0
                                    ' Val returns 0 for text without a leading number, so an
                                    ' unreadable unit takes the zero branch below instead of
                                    ' throwing.
                                    FrmGraph.CsvReadSmpUnit = Val(GetItem(mj))
                                    ' When PTM is nonzero and the limit exceeds 255, a unit that
                                    ' differs from the current one is replaced by GLB_SampleUnit
                                    ' and Cycle is flagged. Example: a file unit of 2 with a
                                    ' current unit of 5 gives a unit of 5 and Cycle True.
                                    If PTM <> 0 AndAlso GLB_SampleLimit > 255 AndAlso FrmGraph.CsvReadSmpUnit <> GLB_SampleUnit Then
                                        FrmGraph.CsvReadSmpUnit = GLB_SampleUnit
                                        FrmGraph.DiffReadSmpl.Cycle = True
                                    Else
                                        ' A zero unit falls back to GLB_SampleUnit. When the graph
                                        ' form is active, this is also signalled through
                                        ' Err.Number and fields 2 and 3 are not read. Cycle is
                                        ' left unchanged on this path.
                                        If FrmGraph.CsvReadSmpUnit = 0 Then
                                            If FrmGraph.FrmGraphActive Then
                                                FrmGraph.CsvReadSmpUnit = GLB_SampleUnit
                                                Err.Number = 1
                                                Exit For
                                            Else
                                                FrmGraph.CsvReadSmpUnit = GLB_SampleUnit
                                            End If
                                        Else
                                            FrmGraph.DiffReadSmpl.Cycle = False
                                        End If
                                    End If
                            End Select
                        Case 2
                            Select Case no
                                Case 0
                                    ' Field 2 is checked against GLB_SampleLimit. Example with
                                    ' limit 255 and a file value of 300: a nonzero PTM gives 255
                                    ' and Time True, while PTM 0 keeps 300 and sets
                                    ' CsvReadSldSmpMax to 300.
                                    FrmGraph.CsvReadSldValue = CShort(GetItem(mj))
                                    If GLB_SampleLimit < FrmGraph.CsvReadSldValue Then
                                        If PTM <> 0 Then
                                            FrmGraph.CsvReadSldValue = GLB_SampleLimit
                                            FrmGraph.DiffReadSmpl.Time = True
                                        Else
                                            FrmGraph.CsvReadSldSmpMax = FrmGraph.CsvReadSldValue
                                            FrmGraph.DiffReadSmpl.Time = False
                                        End If
                                    Else
                                        ' A value below 1 stops the import when the form is
                                        ' active, clearing Cycle rather than Time. Otherwise the
                                        ' value becomes 1 and CsvReadSldSmpMax keeps its previous
                                        ' value.
                                        If FrmGraph.CsvReadSldValue < 1 Then
                                            If FrmGraph.FrmGraphActive Then
                                                FrmGraph.DiffReadSmpl.Cycle = False
                                                Err.Number = 1
                                                Exit For
                                            Else
                                                FrmGraph.CsvReadSldValue = 1
                                            End If
                                        Else
                                            FrmGraph.CsvReadSldSmpMax = GLB_SampleLimit
                                            FrmGraph.DiffReadSmpl.Time = False
                                        End If
                                    End If
                            End Select
                        Case 3
                            Select Case no
                                Case 0
                                    ' IsNumeric is tested before converting, so a non-numeric
                                    ' maximum goes to the else branch. A missing field 3 still
                                    ' throws on GetItem(3), because the index is not checked
                                    ' first.
                                    If IsNumeric(GetItem(mj)) Then
                                        ' With PTM nonzero, the file maximum is only compared and
                                        ' not stored: Limit is True when it exceeds
                                        ' GLB_SampleLimit.
                                        If PTM <> 0 Then
                                            If GLB_SampleLimit < CShort(GetItem(mj)) Then
                                                FrmGraph.DiffReadSmpl.Limit = True
                                            Else
                                                FrmGraph.DiffReadSmpl.Limit = False
                                            End If
                                        Else
                                            FrmGraph.CsvReadSldSmpMax = CShort(GetItem(mj))
                                            FrmGraph.DiffReadSmpl.Limit = False
                                        End If
                                    Else
                                        ' The fallback is the current limit, raised to at least
                                        ' the slider value from field 2. Example: limit 255 with
                                        ' slider 300 gives a maximum of 300.
                                        FrmGraph.CsvReadSldSmpMax = GLB_SampleLimit
                                        If FrmGraph.CsvReadSldSmpMax < FrmGraph.CsvReadSldValue Then
                                            FrmGraph.CsvReadSldSmpMax = FrmGraph.CsvReadSldValue
                                        End If
                                        FrmGraph.DiffReadSmpl.Limit = False
                                    End If
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' 測定数のインポート(RefData確認振れメータ表示用)
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveNum_ForCheckReference(ByRef GetItem() As String, ByRef i As Short,
                           Optional ByRef Write As Boolean = True)
        ' Works like GetWaveNum, but the count is stored in GLB_WaveMC_ForCheckReference whatever
        ' the caller passes. GetWaveSignalNo_ForCheckReference then uses that count as its bound.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            GLB_WaveMC_ForCheckReference.SokuteiNum = CShort(GetItem(mj))
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub

    '≫
    ''' <summary>
    ''' 信号No.のインポート(RefData確認振れメータ表示用)
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSignalNo_ForCheckReference(ByRef GetItem() As String, ByRef i As Short,
                           Optional ByRef Write As Boolean = True)
        Dim mj, mLast As Integer
        Dim k As Short
        Dim j As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length

            ' Every MesNo entry is reset to 0 and every MesReq flag to False before reading, even
            ' when Write is False, so signals absent from the row end up unrequested.
            For j = LBound(GLB_WaveMC_ForCheckReference.MesNo) To UBound(GLB_WaveMC_ForCheckReference.MesNo)
                GLB_WaveMC_ForCheckReference.MesNo(j) = 0
                GLB_WaveMC_ForCheckReference.MesReq(j) = False
            Next

            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        ' Field mj fills slot mj - 1, and the loop ends once mj passes SokuteiNum.
                        ' Example with SokuteiNum 2 and row {label,"3","7","9"}: MesNo(0) = 3 and
                        ' MesNo(1) = 7, both MesReq flags are True, and "9" is ignored. If
                        ' SokuteiNum exceeds the field count, reading past the array throws after
                        ' the earlier slots are filled, and i becomes 0.
                        Case LBound(GLB_WaveMC_ForCheckReference.MesNo) + 1 To UBound(GLB_WaveMC_ForCheckReference.MesNo) + 1
                            If mj > GLB_WaveMC_ForCheckReference.SokuteiNum Then Exit For
                            GLB_WaveMC_ForCheckReference.MesNo(mj - 1) = CShort(GetItem(mj))
                            GLB_WaveMC_ForCheckReference.MesReq(mj - 1) = True
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' サンプリング周期設定部のインポート(RefData確認振れメータ表示用)
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSampling_ForCheckReference(ByRef GetItem() As String, ByRef i As Short,
                                Optional ByRef Write As Boolean = True)
        ' Stores unit, time and limit directly, without the comparisons against current settings
        ' and the DiffReadSmpl flags of GetWaveSampling.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            ' Val yields 0 for non-numeric text instead of throwing, whereas field
                            ' 2 goes through CShort and does throw.
                            GLB_WaveMC_ForCheckReference.sample_unit = Val(GetItem(mj))
                        Case 2
                            GLB_WaveMC_ForCheckReference.sample_time = CShort(GetItem(mj))
                        Case 3
                            ' Unlike the other fields, field 3 is index-checked first. A row of
                            ' only three elements, or a non-numeric limit, therefore gives the
                            ' default 255 instead of an exception.
                            If mj <= UBound(GetItem, 1) AndAlso IsNumeric(GetItem(mj)) Then
                                GLB_WaveMC_ForCheckReference.sample_limit = CShort(GetItem(mj))
                            Else
                                GLB_WaveMC_ForCheckReference.sample_limit = 255
                            End If
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' トリガ設定部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveTrigerSet(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                 Optional ByRef Write As Boolean = True)
        ' Fields 1 to 3 are the trigger position, single trigger and condition, stored in
        ' GLB_WaveMC only when no is 0. Field 4, averaging, is read only when GLB_TrigAverageDisp
        ' is set.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_position = CShort(GetItem(mj))
                            End Select
                        Case 2
                            Select Case no
                                Case 0 : GLB_WaveMC.single_triger = CShort(GetItem(mj))
                            End Select
                        Case 3
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_condition = CShort(GetItem(mj))
                            End Select
                        Case 4
                            If GLB_TrigAverageDisp Then
                                Select Case no
                                    Case 0 : GLB_WaveMC.triger_averageing = CShort(GetItem(mj))
                                End Select
                            Else
                                ' With averaging display off, the value is set to 0 for any no and
                                ' field 4 is not read, so a row that lacks it does not throw here.
                                GLB_WaveMC.triger_averageing = 0
                            End If
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' トリガ設定サブ部のインポート(Ａ波形情報)
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込み用インデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSubSet_A(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                Optional ByRef Write As Boolean = True)
        ' Fields 1 to 5 map to the object, filter, level, slope and delay of trigger A in
        ' GLB_WaveMC, only when no is 0. Level uses CInt, so it accepts values beyond the Short
        ' range that the other fields reject. A field that fails to convert stops the import with
        ' the earlier fields already stored, and i = 0.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_object_A = CShort(GetItem(mj))
                            End Select
                        Case 2
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_filter_A = CShort(GetItem(mj))
                            End Select
                        Case 3
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_level_A = CInt(GetItem(mj))
                            End Select
                        Case 4
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_slope_A = CShort(GetItem(mj))
                            End Select
                        Case 5
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_delay_A = CShort(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' トリガ設定サブ部のインポート(Ｂ波形情報)
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込み用インデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSubSet_B(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                Optional ByRef Write As Boolean = True)
        ' Mirrors GetWaveSubSet_A field for field, writing the B trigger members instead.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_object_B = CShort(GetItem(mj))
                            End Select
                        Case 2
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_filter_B = CShort(GetItem(mj))
                            End Select
                        Case 3
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_level_B = CInt(GetItem(mj))
                            End Select
                        Case 4
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_slope_B = CShort(GetItem(mj))
                            End Select
                        Case 5
                            Select Case no
                                Case 0 : GLB_WaveMC.triger_delay_B = CShort(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' 範囲設定部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveRange(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                             Optional ByRef Write As Boolean = True)
        ' Each field from 1 onward sets the Y range of graph channel mj - 1 through
        ' FrmGraph.ChangeYRangeForDefFile. The loop stops once mj passes GLB_WaveMC.SokuteiNum, so
        ' the count must already be imported. Channels are addressed by position here, whereas
        ' GetWaveOffset maps through MesNo.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case LBound(GLB_WaveMC.MesNo) + 1 To UBound(GLB_WaveMC.MesNo) + 1
                            Select Case no
                                Case 0
                                    ' Example: with SokuteiNum 3 and five fields, channels 0, 1
                                    ' and 2 are set and field 4 ends the loop.
                                    If mj > GLB_WaveMC.SokuteiNum Then Exit For
                                    FrmGraph.ChangeYRangeForDefFile(CShort(mj - 1), CShort(GetItem(mj)))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' オフセット部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveOffset(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                              Optional ByRef Write As Boolean = True)
        ' Field mj is the offset of the signal whose number is GLB_WaveMC.MesNo(mj - 1), so MesNo
        ' must already hold the signal numbers. The count bound works as in GetWaveRange.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case LBound(GLB_WaveMC.MesNo) + 1 To UBound(GLB_WaveMC.MesNo) + 1
                            Select Case no
                                Case 0
                                    If mj > GLB_WaveMC.SokuteiNum Then Exit For
                                    ' The file value is negated for both the slider and the stored
                                    ' Value0. Example: field "1.5" with MesNo(0) = 4 sets
                                    ' SldYOff(4).Value and VScrValue(4).Value0 to -1.5.
                                    FrmGraph.SldYOff(GLB_WaveMC.MesNo(mj - 1)).Value = -CDbl(GetItem(mj))
                                    FrmGraph.VScrValue(GLB_WaveMC.MesNo(mj - 1)).Value0 = -CDbl(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' 時間軸設定部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込み用インデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveTime(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                            Optional ByRef Write As Boolean = True)
        ' Field 1 is the X offset and field 2 the X magnification, each copied into every WGDAT
        ' entry whose index is below GLB_WaveMC.SokuteiNum. Field 3 is the X position stored in
        ' GLB_GraphPositionX.
        Dim mj, mLast As Integer
        Dim mr As Short
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0
                                    For mr = LBound(WGDAT) To UBound(WGDAT)
                                        If mr < GLB_WaveMC.SokuteiNum Then
                                            ' The field is parsed as Double and then narrowed to
                                            ' Single, so very precise values lose digits. Example:
                                            ' SokuteiNum 3 with a WGDAT array starting at 0
                                            ' updates entries 0, 1 and 2.
                                            WGDAT(mr).OffX = CSng(CDbl(GetItem(mj)))
                                        End If
                                    Next
                            End Select
                        Case 2
                            Select Case no
                                Case 0
                                    For mr = LBound(WGDAT) To UBound(WGDAT)
                                        If mr < GLB_WaveMC.SokuteiNum Then
                                            WGDAT(mr).MultX = CSng(CDbl(GetItem(mj)))
                                            ' The global magnification keeps full Double
                                            ' precision. It is written only when at least one
                                            ' entry qualifies, so with SokuteiNum 0 it keeps its
                                            ' old value.
                                            GLB_GraphMagnificationX = CDbl(GetItem(mj))
                                        End If
                                    Next
                            End Select
                        Case 3
                            Select Case no
                                Case 0 : GLB_GraphPositionX = CInt(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
    '≫
    ''' <summary>
    ''' スムージング部のインポート
    ''' </summary>
    ''' <param name="GetItem">取込文字列配列</param>
    ''' <param name="i">取り込みインデックス</param>
    ''' <param name="no">1:Mc0 2:Mcn</param>
    ''' <param name="Write">メモリに書き込む場合:T/N:F</param>
    ''' <remarks>パラメータ実行する
    ''' </remarks>
    Private Sub GetWaveSmoothing(ByRef GetItem() As String, ByRef i As Short, ByRef no As Short,
                                 Optional ByRef Write As Boolean = True)
        ' Only field 1 is used. When no is 0, CInt turns it into GLB_Smoothing, and a text such as
        ' "2.5" rounds to 2 because CInt rounds half to even.
        Dim mj, mLast As Integer
        Dim k As Short
        k = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            mLast = GetItem.Length
            If Write Then
                For mj = 0 To mLast
                    Select Case mj
                        Case 0
                        Case 1
                            Select Case no
                                Case 0 : GLB_Smoothing = CInt(GetItem(mj))
                            End Select
                    End Select
                Next mj
            End If
            ' i still becomes the full array length although only one field was read, so the
            ' reported count covers the whole row.
            k = mLast
            Exit Sub
        Catch ex As Exception
            k = 0
        Finally
            i = k
        End Try
    End Sub
End Module
End Namespace
