' Reads a monitor settings CSV file into the shared setting records held in Glb0.
' CSV_GetMonAssignData opens the file and checks its identification line. It then alternates
' between block headers and data rows, which GetDiscernment supplies: that function skips lines
' starting with '#', returns a recognized header token alone or any other line whole, and returns
' "CSV END" at end of file or on error. Data rows go to GetData, which fills the monitor selection
' record. GetData2 handles pin-assignment, logical-signal and CN8 rows, turning each signal sign
' into a display name through GLB_PinNameSelection. GetVal turns decimal or 0x-prefixed hex text
' into an Integer.
Option Strict Off
Option Explicit On

Imports System.EventArgs
Imports Gantry
Imports VB = Microsoft.VisualBasic

Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

#Region "CSVデータクラス・定数"
    'CSVデータ識別

#End Region

#Region "読込データの書式別転送処理"
    ''' <summary>
    ''' Parses one comma-split row of an m_Assign, m_Logical or m_CN8_Assign block into
    ''' GLB_PinAssign, GLB_LogicalSignal or GLB_CN8_PinAssign; any other p_Type stores nothing.
    ''' Column 0 is a pin number that picks the array entry by PinNo, column 1 must be an accepted
    ''' code, and columns 5, 7 and 9 carry the Position, Speed and Toruku signs. On return i holds
    ''' the row's column count, or 0 if the row was empty or an exception occurred.
    ''' </summary>
    Private Sub GetData2(ByRef GetItem() As String, ByRef i As Integer, _
                         ByVal p_Type As String, _
                         Optional ByRef Write As Boolean = True)

        Dim j As Integer
        ' Stays -1 until column 1 finds a matching PinNo. Columns are visited in ascending order,
        ' so a row that fails that lookup leaves before columns 5, 7 or 9 would index the array
        ' with num.
        Dim num As Integer = -1

        ' Copied into i in Finally, so every exit path sets i, including the early Exit Sub and
        ' the Catch.
        Dim completeCount As Integer = 0
        Try
            ' Exit Sub inside Try still runs Finally, so an empty row reports i = 0.
            If GetItem.Length <= 0 Then Exit Sub
            Dim colMax As Integer = GetItem.Length
            Dim k, Temp2, Temp4 As Integer
            Dim Temp1(), Temp5() As String
            ' With Write False nothing is stored, but i still receives the full column count.
            If Write = True Then    '本当に書き込みするか

                Select Case p_Type
                    Case m_Assign
                        ' Columns 0 and 3 may each list several values separated by "/". For
                        ' example, "3/4" in column 0 with "a/b" in column 3 gives two passes, pin
                        ' 3 with a and pin 4 with b, each through the same column loop.
                        Temp1 = VB.Split(GetItem(0), "/")
                        Temp5 = VB.Split(GetItem(3), "/")

                        Dim nameCount As Integer = Glb0.GLB_PinNameSelection.Length - 1

                        'qq : Switch文がない場合,For文を抜けるのに数を多くしすればよい
                        '     Pin02からPin37までを事前に欄を作成してるので実際に必要な数がないとバグる
                        For Temp2 = LBound(Temp1) To UBound(Temp5) '複数ピン対応  Length
                            ' The pass count comes from UBound of the column-3 pieces. An empty
                            ' column-0 piece, such as the one after a trailing "/", ends the row.
                            ' If column 3 has more pieces than column 0, the indexing throws and
                            ' the Catch sets i to 0.
                            If Temp1(Temp2) = "" Then GoTo GetData2Exit
                            ' The current pieces are written back into the row array, so the
                            ' column loop reads them as ordinary columns; the caller's array holds
                            ' the last pieces afterwards.
                            GetItem(0) = Temp1(Temp2)
                            GetItem(3) = Temp5(Temp2)

                            For k = 0 To colMax - 1    ' Col
                                ' Columns 2, 3, 4, 6, 8 and 10 to 14 are accepted without effect,
                                ' and any column from 15 on stops the loop.
                                Select Case k
                                    Case 2, 3, 4
                                    Case 6, 8
                                    Case 10 To 14
                                    Case 0
                                        ' Exit For leaves only the column loop, so a non-numeric
                                        ' pin in one "/" piece skips that pass while the next
                                        ' piece is still tried.
                                        If IsNumeric(GetItem(k)) = False Then Exit For
                                    Case 1
                                        ' And evaluates both sides; the row passes only when
                                        ' column 1 equals either of the two codes.
                                        If Trim(GetItem(k)) <> m_InpCode1 And _
                                                Trim(GetItem(k)) <> m_ExpCode1 Then Exit For

                                        For j = LBound(Glb0.GLB_PinAssign) To UBound(Glb0.GLB_PinAssign)
                                            ' Int converts the text to a number and floors it, so
                                            ' "12.7" matches PinNo 12; the first matching entry is
                                            ' used.
                                            If Int(GetItem(0)) = Glb0.GLB_PinAssign(j).PinNo Then
                                                num = j
                                                Exit For
                                            End If
                                        Next
                                        If num = -1 Then Exit For
                                    Case 5
                                        Glb0.GLB_PinAssign(num).Position.CommunicationSign = Trim(GetItem(k))
                                        ' Scans the whole GLB_PinNameSelection list without
                                        ' stopping, so with duplicate signs the last match sets
                                        ' the name; if no sign matches, CommunicationName keeps
                                        ' its earlier value.
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_PinAssign(num).Position.CommunicationSign Then
                                                Glb0.GLB_PinAssign(num).Position.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next
                                        ' FullColse takes the same sign and name as Position, so
                                        ' column 5 sets both.
                                        Glb0.GLB_PinAssign(num).FullColse.CommunicationSign = Glb0.GLB_PinAssign(num).Position.CommunicationSign
                                        Glb0.GLB_PinAssign(num).FullColse.CommunicationName = Glb0.GLB_PinAssign(num).Position.CommunicationName
                                    Case 7
                                        Glb0.GLB_PinAssign(num).Speed.CommunicationSign = Trim(GetItem(k))
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_PinAssign(num).Speed.CommunicationSign Then
                                                Glb0.GLB_PinAssign(num).Speed.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next
                                    Case 9
                                        Glb0.GLB_PinAssign(num).Toruku.CommunicationSign = Trim(GetItem(k))
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_PinAssign(num).Toruku.CommunicationSign Then
                                                Glb0.GLB_PinAssign(num).Toruku.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next

                                    Case Else   ' Col
                                        Exit For
                                End Select
                            Next
                        Next


                    ' Logical-signal rows carry a single pin with no "/" splitting. Any failed
                    ' check jumps straight to GetData2Exit, and the accepted codes are m_InpCode4
                    ' and m_ExpCode4.
                    Case m_Logical
                        Dim nameCount As Integer = Glb0.GLB_PinNameSelection.Length - 1
                        For k = 0 To colMax - 1 ' Col
                            Select Case k
                                Case 2, 3, 4
                                Case 6, 8
                                Case 10 To 14
                                Case 0
                                    If IsNumeric(GetItem(k)) = False Then GoTo GetData2Exit
                                Case 1
                                    If Trim(GetItem(k)) <> m_InpCode4 And Trim(GetItem(k)) <> m_ExpCode4 Then GoTo GetData2Exit

                                    For j = LBound(Glb0.GLB_LogicalSignal) To UBound(Glb0.GLB_LogicalSignal)
                                        If Int(GetItem(0)) = Glb0.GLB_LogicalSignal(j).PinNo Then
                                            num = j
                                            Exit For
                                        End If
                                    Next
                                    If num = -1 Then GoTo GetData2Exit
                                Case 5
                                    Glb0.GLB_LogicalSignal(num).Position.CommunicationSign = Trim(GetItem(k))
                                    For Temp4 = 0 To nameCount
                                        If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_LogicalSignal(num).Position.CommunicationSign Then
                                            Glb0.GLB_LogicalSignal(num).Position.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                        End If
                                    Next
                                    Glb0.GLB_LogicalSignal(num).FullColse.CommunicationSign = Glb0.GLB_LogicalSignal(num).Position.CommunicationSign
                                    Glb0.GLB_LogicalSignal(num).FullColse.CommunicationName = Glb0.GLB_LogicalSignal(num).Position.CommunicationName

                                Case 7
                                    Glb0.GLB_LogicalSignal(num).Speed.CommunicationSign = Trim(GetItem(k))
                                    For Temp4 = 0 To nameCount
                                        If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_LogicalSignal(num).Speed.CommunicationSign Then
                                            Glb0.GLB_LogicalSignal(num).Speed.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                        End If
                                    Next
                                Case 9
                                    Glb0.GLB_LogicalSignal(num).Toruku.CommunicationSign = Trim(GetItem(k))
                                    For Temp4 = 0 To nameCount
                                        If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_LogicalSignal(num).Toruku.CommunicationSign Then
                                            Glb0.GLB_LogicalSignal(num).Toruku.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                        End If
                                    Next
                                Case Else   ' Col
                                    GoTo GetData2Exit
                            End Select
                        Next

                    ' Same column layout and "/" splitting as m_Assign, but it writes
                    ' GLB_CN8_PinAssign. An empty pin piece leaves the piece loop with Exit For
                    ' instead of a GoTo, with the same result for the row.
                    Case m_CN8_Assign
                        Temp1 = VB.Split(GetItem(0), "/")
                        Temp5 = VB.Split(GetItem(3), "/")

                        Dim nameCount As Integer = Glb0.GLB_PinNameSelection.Length - 1

                        For Temp2 = LBound(Temp1) To UBound(Temp5) '複数ピン対応  Length
                            If Temp1(Temp2) = "" Then Exit For
                            GetItem(0) = Temp1(Temp2)
                            GetItem(3) = Temp5(Temp2)
                            For k = 0 To colMax - 1    ' Col
                                Select Case k
                                    Case 2, 3, 4
                                    Case 6, 8
                                    Case 10 To 14
                                    Case 0
                                        If IsNumeric(GetItem(k)) = False Then Exit For
                                    Case 1
                                        If Trim(GetItem(k)) <> m_InpCode1 And _
                                                Trim(GetItem(k)) <> m_ExpCode1 Then Exit For

                                        For j = LBound(Glb0.GLB_CN8_PinAssign) To UBound(Glb0.GLB_CN8_PinAssign)
                                            If Int(GetItem(0)) = Glb0.GLB_CN8_PinAssign(j).PinNo Then
                                                num = j
                                                Exit For
                                            End If
                                        Next
                                        If num = -1 Then Exit For
                                    Case 5
                                        Glb0.GLB_CN8_PinAssign(num).Position.CommunicationSign = Trim(GetItem(k))
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_CN8_PinAssign(num).Position.CommunicationSign Then
                                                Glb0.GLB_CN8_PinAssign(num).Position.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next
                                        Glb0.GLB_CN8_PinAssign(num).FullColse.CommunicationSign = Glb0.GLB_CN8_PinAssign(num).Position.CommunicationSign
                                        Glb0.GLB_CN8_PinAssign(num).FullColse.CommunicationName = Glb0.GLB_CN8_PinAssign(num).Position.CommunicationName
                                    Case 7
                                        Glb0.GLB_CN8_PinAssign(num).Speed.CommunicationSign = Trim(GetItem(k))
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_CN8_PinAssign(num).Speed.CommunicationSign Then
                                                Glb0.GLB_CN8_PinAssign(num).Speed.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next
                                    Case 9
                                        Glb0.GLB_CN8_PinAssign(num).Toruku.CommunicationSign = Trim(GetItem(k))
                                        For Temp4 = 0 To nameCount
                                            If Glb0.GLB_PinNameSelection(Temp4).CommunicationSign = Glb0.GLB_CN8_PinAssign(num).Toruku.CommunicationSign Then
                                                Glb0.GLB_CN8_PinAssign(num).Toruku.CommunicationName = Glb0.GLB_PinNameSelection(Temp4).CommunicationName
                                            End If
                                        Next

                                    Case Else   ' Col
                                        Exit For
                                End Select
                            Next
                        Next

                End Select
' The label sits inside the Write branch, ahead of the completeCount assignment, so rejected rows
' still report the full column count.
GetData2Exit:
            End If
            completeCount = colMax
            Exit Sub

        Catch ex As Exception
            ' Values stored before the exception stay in the Glb0 arrays; only i shows the
            ' failure.
            completeCount = 0
        Finally
            i = completeCount
        End Try
    End Sub

    '読込データの書式別転送処理
    Private Sub GetData(ByRef GetItem() As String, _
                        ByRef i As Integer, _
                        ByVal p_Type As String, _
                        Optional ByRef Write As Boolean = True)

        ' Only m_MonitorSelection rows are stored: column 1 is the speed and columns 2 to 4 are
        ' the three signal names, while column 0 holds the block label and is ignored. i follows
        ' the same rules as in GetData2.
        Dim k As Integer

        Dim completeCount As Integer = 0
        Try
            If GetItem.Length <= 0 Then Exit Sub
            Dim colMax As Integer = GetItem.Length
            If Write = True Then    '本当に書き込みするか
                Select Case p_Type
                    Case m_MonitorSelection
                        ' Defaults are reset on every call, so each row replaces the last. A row
                        ' "x,5,A" leaves Speed 5, ShingoName1 "A", and the other two names at the
                        ' resource's no-select text.
                        Glb0.GLB_MonitorSelection.Speed = 1
                        Glb0.GLB_MonitorSelection.ShingoName1 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                        Glb0.GLB_MonitorSelection.ShingoName2 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
                        Glb0.GLB_MonitorSelection.ShingoName3 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString

                        For k = 0 To colMax - 1    ' Col
                            Select Case k
                                Case 0
                                Case 1
                                    ' A non-numeric speed is skipped and leaves Speed at 1, while
                                    ' the later name columns still apply; CInt rounds halves to
                                    ' even, so "2.5" gives 2.
                                    If IsNumeric(GetItem(k)) = False Then Continue For
                                    Glb0.GLB_MonitorSelection.Speed = CInt(GetItem(k))
                                Case 2
                                    Glb0.GLB_MonitorSelection.ShingoName1 = Trim(GetItem(k))
                                Case 3
                                    Glb0.GLB_MonitorSelection.ShingoName2 = Trim(GetItem(k))
                                Case 4
                                    Glb0.GLB_MonitorSelection.ShingoName3 = Trim(GetItem(k))
                                Case Else   ' Col
                                    Exit For
                            End Select
                        Next
                End Select
            End If
            completeCount = colMax
            Exit Sub

        Catch ex As Exception
            completeCount = 0
        Finally
            i = completeCount
        End Try
    End Sub

    ''' <summary>
    ''' Returns True after reading up to "CSV END". It returns False if the file is missing, the
    ''' reader reports an error, the first identifier is not m_MonFileIndex, or an exception occurs.
    ''' </summary>
    Private Function CSV_GetMonAssignData(ByRef FName As String, _
                                       Optional ByRef EncordChange As Boolean = False) As Boolean

        Dim iRc As Boolean = False
        Dim GetItem As String
        Dim GetItem2() As String
        Dim strGroup As String = "CSV END"
        Dim strEND As String = "END"
        Dim readlineCount As Integer
        Dim r As StreamReaderEx = Nothing

        Try
            Dim MsgItem(1) As String
            ' Clearing Err first means the Err.Number checks below reflect only this function's
            ' own calls.
            Err.Clear()
            With My.Computer.FileSystem
                If .FileExists(FName) = False Then
                    MsgItem(0) = rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName
                    FrmLog.log(MsgItem(0), FrmLog.enumLogKind.ForSystem)
                    Return iRc
                Else
                    ' The encoding name comes from the resource "EncordName" when EncordChange is
                    ' True; otherwise the file is read as UTF-16.
                    If EncordChange = True Then
                        r = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
                    Else
                        r = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))
                    End If

                    If Err.Number <> 0 Then
                        MsgItem(0) = rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName
                        FrmLog.log(MsgItem(0), FrmLog.enumLogKind.ForSystem)
                        Return iRc
                    Else
                        MsgItem(0) = rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName
                        FrmLog.log(MsgItem(0), FrmLog.enumLogKind.ForSystem)
                    End If

                End If
            End With
            Windows.Forms.Cursor.Current = Windows.Forms.Cursors.WaitCursor
            ' The first non-comment line must be the file identifier; an empty file yields "CSV
            ' END" here, so it also ends with False.
            GetItem = GetDiscernment(r)
            If Err.Number <> 0 Then GoTo CsvGetDataExit
            If GetItem <> m_MonFileIndex Then
                GoTo CsvGetDataExit
            End If

            ' Set before parsing, so a file with no monitor selection block still leaves these
            ' defaults.
            Glb0.GLB_MonitorSelection.Speed = 1
            Glb0.GLB_MonitorSelection.ShingoName1 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
            Glb0.GLB_MonitorSelection.ShingoName2 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
            Glb0.GLB_MonitorSelection.ShingoName3 = rm.GetString("FrmMonitor_FrmMonitor_NoSelect").ToString
            Dim s As String = ""

            ' s records why the inner loop stopped: "" or "E" means read the next header, "F"
            ' means the inner loop already read a monitor selection header into GetItem, and "CE"
            ' ends the file. For example, header m_MonitorSelection, row "x,5,A,B,C", "END", "CSV
            ' END" stores Speed 5 with names A, B, C and then exits.
            While 1
                'データ読込時のシンプル速度向上。データブロック表題を識別してデータかエラー、さらにCSV読込の終端を識別
                '1.ヘッダ行、掛けたスペースを特定の値から読む。「F」、「CE」、「CSV END」の場合のみ行を抜ける。
                If s = "F" Then
                ElseIf s = "CE" Then
                    Exit While
                Else
                    GetItem = GetDiscernment(r)
                    If Err.Number <> 0 Then Exit While
                    ' When the file runs out, GetDiscernment returns "CSV END", which guarantees
                    ' the outer loop ends.
                    If GetItem = strGroup Then Exit While
                End If
                Dim MsgItem1 As String = rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GetItem
                FrmLog.log(MsgItem1, FrmLog.enumLogKind.ForCSV)
                s = ""
                '2.ヘッダ以外かデータのカラム長さを特定。配列でなく一列を呼ぶので１だけ格納の配列
                While 1
                    ' Data lines come back whole from GetDiscernment, so the split recovers their
                    ' columns; a header line gives a one-element array holding its token.
                    GetItem2 = VB.Split(GetDiscernment(r), ",")

                    '3.ヘッダの種類を(s)に格納：データ列なら「" "」、終了列なら「"E"」、次回のデータ領域の始まりに入れるファイル終端コードでもある「"CE"」
                    If GetItem2(0) = strEND Then
                        s = "E"
                    End If
                    If GetItem2(0) = strGroup Then
                        s = "CE"
                    End If
                    If GetItem2(0) = m_MonitorSelection Then
                        s = "F"
                    End If

                    'sがFなら表題を格納して次のデータブロックへ
                    If s = "F" Then
                        GetItem = GetItem2(0)
                        Exit While
                        'sが終端なら、次へ(次回のデータブロック)
                    ElseIf s = "E" OrElse s = "CE" Then
                        Exit While
                    End If

                    'sが何でもないならデータ行として格納
                    GetData(GetItem2, readlineCount, GetItem)
                    ' Each row goes to GetData with the current header as p_Type. Rows under
                    ' headers other than m_MonitorSelection pass through without being stored.
                    If Err.Number <> 0 Then
                        Exit While
                    End If
                End While
            End While
            ' Reached only after "CSV END" or an Err stop ends the outer loop.
            iRc = True
            GoTo CsvGetDataExit

        Catch ex As Exception
            iRc = False
        Finally
            ' Finally runs even on the GoTo jumps out of the Try, so the reader is always closed
            ' once opened.
            If IsNothing(r) = False Then
                r.Close() : r.Dispose()
            End If
        End Try
CsvGetDataExit:
        ' Restores the cursor on every path after the wait cursor was set; the earlier Return
        ' paths exit before the cursor changes.
        Cursor.Current = System.Windows.Forms.Cursors.Default
LableExit:
        Return iRc
    End Function

    ''' <summary>
    ''' Reads lines until it finds one that is not a '#' comment. For a recognized header, "END",
    ''' "CSV END" or a bracketed section name it returns the trimmed first column; otherwise it
    ''' returns the whole trimmed line as data. End of file or an exception yields "CSV END".
    ''' </summary>
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String
        Dim returnIndex As String = ""

        Try
            '識別コード
            If sr.getEof Then
                returnIndex = "CSV END"
                GoTo Exit_line
            End If

            Do
                returnIndex = sr.LineInput

                Dim indexLine() As String = VB.Split(returnIndex, ",")
                ' A line whose first column starts with "#" is skipped, even after leading spaces
                ' are trimmed.
                If VB.Left(Trim(indexLine(0)), 1) = "#" Then Continue Do

                Select Case Trim(indexLine(0))
                    Case m_MonFileIndex, _
                         m_PinFileIndex, _
                         m_Assign, _
                         m_DiSelection, m_DiException, m_DoSelection, m_NameSelection, m_ScaleSelection, _
                         m_MonitorSelection, _
                         m_PosInException, m_PosInLogicException, m_PosOutException
                        returnIndex = Trim(indexLine(0))
                        GoTo Exit_line

                    Case "CSV END"
                        returnIndex = Trim(indexLine(0))
                        GoTo Exit_line

                    Case "END"
                        returnIndex = Trim(indexLine(0))
                        GoTo Exit_line

                        '共通関係
                    Case "[Disp Setting]", "[Monitor Disp Header]", "[Status Disp Header]"
                        returnIndex = Trim(indexLine(0))
                        GoTo Exit_line

                    ' Unrecognized first columns mark a data line; returnIndex still holds the
                    ' full line, so callers receive every column.
                    Case Else
                        GoTo Exit_line

                End Select
            Loop Until sr.getEof
            ' Reached only when the file ends while skipping comment lines.
            returnIndex = "CSV END"

Exit_line:

        Catch ex As Exception
            ' Turning errors into "CSV END" lets the caller's read loops finish instead of looping
            ' on a failed reader.
            returnIndex = "CSV END"

        End Try

        ' The trim applies to whole data lines too, removing outer spaces but not the spaces
        ' inside columns.
        GetDiscernment = Trim(returnIndex)
    End Function

#End Region

    ''' <summary>
    ''' Text longer than two characters that starts with "0x" or "0X" is rewritten as "&amp;H" hex,
    ''' so "0x1F" gives 31 and "12" gives 12. Non-numeric text, including a bare "0x", is logged as
    ''' an alarm and returns 0. Val's Double result is converted implicitly, so "3.7" becomes 4.
    ''' </summary>
    Public Function GetVal(ByVal S As String) As Integer
        Dim w As Integer
        Dim hex As Boolean

        w = 0
        hex = False
        If Len(S) > 2 Then
            Select Case VB.Left(S, 2)
                Case "0x", "0X"
                    hex = True
            End Select
        End If
        If hex Then
            S = "&H" & Mid(S, 3)
        End If
        If IsNumeric(S) = False Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown").ToString & S, FrmLog.enumLogKind.ForALARM)
        Else
            w = Val(S)
        End If
        GetVal = w
    End Function

End Class
End Namespace
