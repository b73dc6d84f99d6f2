' Reads section headers from a CSV condition or data file and decides, from global skip and
' loading flags, whether each tagged section should be loaded and into which slot.
' CSVFIL_GetMasterComment and CSVFIL_GetDiscernment pull lines through a field parser, log what
' they skip, and hand back the line or tag that stopped them. The Check*String functions share one
' convention: -1 means "not this tag, or suppressed", 0 means the main graph, and 1 to MaxDataIX
' means a numbered reference slot. When reference waves are being loaded, CheckWaveStatusString
' with "NUM" must run first, because it picks the WGD.GLB_WaveMCRef slot that the later status
' tags and CheckWaveDataString then reuse.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Text

Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' sr is late-bound, so it only needs EndOfData and ReadFields. Lines are read until one starts
    ''' with a known section keyword, and that line is returned joined with a trailing comma after
    ''' each field ("WAVE COMMENT,abc" gives "WAVE COMMENT,abc,"). strPara keeps that line's fields
    ''' so the caller can inspect strPara(0).
    ''' </summary>
    Private Function CSVFIL_GetMasterComment(ByRef sr As Object, ByRef strPara() As String) As String
        Dim str1 As String
        Dim str2 As String
        Dim sb As New System.Text.StringBuilder

        CSVFIL_GetMasterComment = ""
        str2 = ""

        Do While True
            ' At end of data the last joined line is returned. Only when nothing was collected is
            ' strPara reset to one empty element, so callers can still index strPara(0).
            If sr.EndOfData Then                '書換
                If str2 = "" Then
                    ReDim strPara(0)
                    strPara(0) = str2
                End If
                CSVFIL_GetMasterComment = str2
                Exit Do
            End If

            ' The builder is reused, so it is cleared before each line to stop fields from
            ' accumulating across lines.
            sb.Length = 0

            strPara = sr.ReadFields             '1行読込み
            '一行をコンマ区切りで読み込み
            For Each str1 In strPara
                sb.Append(str1)
                sb.Append(",")
            Next
            str2 = sb.ToString

            ' Any line with at least one field leaves at least a trailing comma, so only a line
            ' with no fields at all is skipped here without logging.
            If Trim(str2) <> "" Then
                ' Comment lines are logged and reading continues with the next line.
                If Left(strPara(0), 1) = "#" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Comment").ToString & str2, 1)
                ElseIf strPara(0) = "CSV END" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "PARA COMMENT" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "WAVE COMMENT" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "FREQ COMMENT" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "OBJM COMMENT" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "FITG COMMENT" Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "MODEL" Then              'V1.5.4.2
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "CPU VER" Then            'V1.5.5.0.#00
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                ElseIf strPara(0) = "CPU VER EXT" Then        'V1.5.5.0.#00
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Cmd").ToString & str2, 1)
                    Exit Do
                Else
                    ' Unrecognised first fields are logged as unknown and skipped; only the listed
                    ' keywords end the scan.
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetCmd_Unknown").ToString & str2, 1)
                End If
            End If
        Loop
        CSVFIL_GetMasterComment = str2
    End Function

    ''' <summary>
    ''' Matches "WAVE GRAPH &lt;rmstr&gt;" (result 0) or "WAVE REF&lt;nn&gt; GRAPH &lt;rmstr&gt;"
    ''' (result nn). While reference waves are loading, both cases are suppressed to -1.
    ''' </summary>
    Private Function CheckWaveParaString(ByVal strPara As String, ByVal rmstr As String) As Short
        CheckWaveParaString = -1
        If strPara = "WAVE GRAPH " & rmstr Then
            If Not GLB_DEFFIL_SkipWavCnd Then
                If Not GLB_DEFFIL_WavRefLoading Then
                    CheckWaveParaString = 0
                End If
            End If
        Else
            For ix1 As Short = 1 To MaxDataIX
                ' Format pads the slot to two digits, so with rmstr "X" slot 3 matches "WAVE REF03
                ' GRAPH X".
                If strPara = "WAVE REF" & Format(ix1, "00") & " GRAPH " & rmstr Then
                    If Not GLB_DEFFIL_SkipWavRefDat AndAlso Not GLB_DEFFIL_WavRefLoading Then
                        CheckWaveParaString = ix1
                    End If
                    ' The loop stops at the first matching slot even when the skip flags suppress
                    ' it, so a suppressed tag still returns -1.
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' In reference-loading mode the main status tags are redirected into WGD.GLB_WaveMCRef slots
    ''' (result index+1), not loaded as the main graph (result 0).
    ''' </summary>
    Private Function CheckWaveStatusString(ByVal strPara As String, ByVal rmstr As String) As Short
        CheckWaveStatusString = -1
        If strPara = "WAVE GRAPH STATUS " & rmstr Then
            If Not GLB_DEFFIL_SkipWavDat Then
                If GLB_DEFFIL_WavRefLoading Then      '参照波形のファイル読込処理はスキップ
                    Select Case rmstr
                        Case "NUM"
                            ' Picks the first entry with SokuteiNum 0. For example, if entries 0
                            ' and 1 are in use and entry 2 is free, LastUseIndex becomes 2 and the
                            ' result is 3. If no entry is free, the result stays -1 and
                            ' LastUseIndex is left unchanged.
                            For ix1 As Short = LBound(WGD.GLB_WaveMCRef) To UBound(WGD.GLB_WaveMCRef)
                                If WGD.GLB_WaveMCRef(ix1).SokuteiNum = 0 Then
                                    WGD.GLB_WaveMCRef_LastUseIndex = ix1
                                    CheckWaveStatusString = CShort(ix1 + 1)
                                    Exit For
                                End If
                            Next
                            ' Leaves early so that NUM's own result is not overwritten by the
                            ' shared LastUseIndex assignment below.
                            Exit Function
                        Case "SIGNALNO"
                        Case "DISP"
                        Case "COLOR"
                        Case "BOLD"
                        Case Else
                            ' Status names not listed here are ignored (-1) while reference waves
                            ' load.
                            Exit Function
                    End Select
                    ' SIGNALNO, DISP, COLOR and BOLD reuse the slot chosen by the most recent NUM
                    ' tag.
                    CheckWaveStatusString = WGD.GLB_WaveMCRef_LastUseIndex + 1
                Else
                    CheckWaveStatusString = 0
                End If
            End If
        Else
            For ix1 As Short = 1 To MaxDataIX
                If strPara = "WAVE REF" & Format(ix1, "00") & " GRAPH STATUS " & rmstr Then
                    If Not GLB_DEFFIL_SkipWavRefDat AndAlso Not GLB_DEFFIL_WavRefLoading Then
                        CheckWaveStatusString = ix1
                    End If
                    Exit For
                End If
            Next
        End If
    End Function

    Private Function CheckWaveDataString(ByVal strPara As String) As Short
        CheckWaveDataString = -1
        If strPara = "WAVE GRAPH DATA" Then
            If Not GLB_DEFFIL_SkipWavDat Then
                If GLB_DEFFIL_WavRefLoading Then      '参照波形のファイル読込処理はスキップ
                    ' Wave data goes into the same reference slot that the preceding NUM status
                    ' tag selected.
                    CheckWaveDataString = WGD.GLB_WaveMCRef_LastUseIndex + 1
                Else
                    CheckWaveDataString = 0
                End If
            End If
        Else
            For ix1 As Short = 1 To MaxDataIX
                If strPara = "WAVE REF" & Format(ix1, "00") & " GRAPH DATA" Then
                    If Not GLB_DEFFIL_SkipWavRefDat AndAlso Not GLB_DEFFIL_WavRefLoading Then
                        CheckWaveDataString = ix1
                    End If
                    Exit For
                End If
            Next
        End If
    End Function

    Private Function CheckFreqGraphConditionString(ByVal strPara As String) As Short
        CheckFreqGraphConditionString = -1
        If strPara = "FREQ GRAPH CONDITION" Then
            If GLB_DEFFIL_SkipFrqCnd = False Then
                CheckFreqGraphConditionString = 0
            End If
        End If
    End Function

    Private Function CheckFreqGraphConditionV35String(ByVal strPara As String) As Short
        CheckFreqGraphConditionV35String = -1
        If strPara = "FREQ GRAPH CONDITION V3.5" Then
            If GLB_DEFFIL_SkipFrqCnd = False Then
                CheckFreqGraphConditionV35String = 0
            End If
        End If

    End Function

    Private Function CheckFreqGraphViewString(ByVal strPara As String) As Short
        CheckFreqGraphViewString = -1
        If strPara = "FREQ GRAPH VIEW" Then
            If GLB_DEFFIL_SkipFrqViw = False Then
                CheckFreqGraphViewString = 0
            End If
        End If
    End Function

    Private Function CheckFreqGraphStatString(ByVal strPara As String) As Short
        CheckFreqGraphStatString = -1
        If strPara = "FREQ GRAPH STAT" Then
            ' Returns 0 unless both the measured and the reference frequency data are skipped,
            ' because this block serves both.
            If Not (GLB_DEFFIL_SkipFrqDat And GLB_DEFFIL_SkipFrqRefDat) Then
                CheckFreqGraphStatString = 0
            End If
        End If
    End Function

    ''' <summary>
    ''' 0 selects the measured frequency data and 1 the reference curve; each can be skipped
    ''' independently.
    ''' </summary>
    Private Function CheckFreqDataString(ByVal strPara As String) As Short
        CheckFreqDataString = -1
        If strPara = "FREQ GRAPH DATA" Then
            If Not GLB_DEFFIL_SkipFrqDat Then
                CheckFreqDataString = 0
            End If
        ElseIf strPara = "FREQ GRAPH REF" Then
            If Not GLB_DEFFIL_SkipFrqRefDat Then
                CheckFreqDataString = 1
            End If
        End If
    End Function

    Private Function CheckFftDataString(ByVal strPara As String) As Short
        CheckFftDataString = -1
        Dim ix1 As Integer
        ix1 = -1

        If strPara = "FFT GRAPH DATA" Then
        ElseIf strPara = "FFT GRAPH REF" Then
        End If
    End Function

    ''' <summary>
    ''' Used for reference checking: only the main wave tag matches, and the normal skip and loading
    ''' flags are ignored.
    ''' </summary>
    Private Function CheckWaveParaString_ForCheckReference(ByVal strPara As String, ByVal rmstr As String) As Short
        CheckWaveParaString_ForCheckReference = -1
        If strPara = "WAVE GRAPH " & rmstr AndAlso GLB_DEFFIL_WavDatCheckReference Then
            CheckWaveParaString_ForCheckReference = 0
        End If
    End Function

    ''' <summary>
    ''' A "0x"/"0X" prefix is rewritten as a VB hex literal, so "0x1F" becomes "&amp;H1F" and Val
    ''' gives 31. Other text must pass IsNumeric; otherwise it is logged and 0 is returned.
    ''' </summary>
    Public Function CSVFIL_GetVal(ByRef sr As String) As Object
        Dim strVal As String, ans As Object
        strVal = sr : ans = 0
        Select Case Left(strVal, 2)
            Case "0x", "0X"
                strVal = "&H" & Mid(strVal, 3) : ans = Val(strVal)
            Case Else
                If IsNumeric(strVal) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetVal_Unknown").ToString & strVal, 1)
                Else
                    ans = Val(strVal)
                End If
        End Select
        CSVFIL_GetVal = ans
    End Function

    ''' <summary>
    ''' Splits on every comma and trims each piece, so "a , b,,c" gives {"a","b","","c"}; empty
    ''' fields are kept.
    ''' </summary>
    Public Function CSVFIL_GetStr(ByRef sr As String) As String()
        Dim asp() As String
        Dim six As Integer
        asp = Split(sr, ",")
        For six = 0 To asp.Length - 1
            asp(six) = Trim(asp(six))
        Next
        CSVFIL_GetStr = asp
    End Function

    ''' <summary>
    ''' Reads one line. The trimmed first field is returned as the group tag unless the line is a
    ''' comment or the field is T, N or D; in those cases the whole joined line is returned instead
    ''' (for example "T,1" gives "T,1,").
    ''' </summary>
    Public Function CSVFIL_GetDiscernment(ByRef sr As TextFieldParser, ByRef strBlockVersionFile As String) As String
        Dim asp() As String, str1 As String
        CSVFIL_GetDiscernment = ""
        ' At end of data the result is "" and strBlockVersionFile keeps its previous value.
        If sr.EndOfData Then
            Exit Function
        Else
            Dim sb As New System.Text.StringBuilder

            sb.Length = 0

            asp = sr.ReadFields

            '一行をコンマ区切りで読み込み
            For Each str1 In asp
                sb.Append(str1)
                sb.Append(",")
            Next
            CSVFIL_GetDiscernment = sb.ToString

            If Left(Trim(asp(0)), 1) <> "#" Then      '空白トリム後の文字列の先頭が「#」でない場合
                'シングル固有の区別を忌避
                Select Case Trim(asp(0))
                    Case "T", "N", "D"
                        '未定義
                    Case Else
                        CSVFIL_GetDiscernment = Trim(asp(0))
                End Select
                If Trim(asp(0)) = "ObjectMonitor" Then
                    ' An ObjectMonitor line carries its block version in the second field, which
                    ' is passed back through the ByRef argument.
                    strBlockVersionFile = Trim(asp(1))
                End If
            End If
            CSVFIL_GetDiscernment = Trim(CSVFIL_GetDiscernment)
        End If
    End Function

    ''' <summary>
    ''' Reads the next line via CSVFIL_GetDiscernment and logs the resulting group tag before
    ''' returning it.
    ''' </summary>
    Public Function CSVFIL_GetDataDiscernment(ByRef sr As TextFieldParser, _
                                              ByRef strBlockVersionFile As String, _
                                              Optional ByRef Write As Boolean = True) As String
        Dim s As String
        If Write Then
            s = CSVFIL_GetDiscernment(sr, strBlockVersionFile)
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & s, 1)
        Else
            s = CSVFIL_GetDiscernment(sr, strBlockVersionFile)
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & s, 1)
        End If

        CSVFIL_GetDataDiscernment = s
    End Function

    'オマカセ用
    Public Function CSVFIL_CheckOmakaseCondFile(ByRef FName As String) As Boolean
        For i As Integer = 0 To GLB_OmakaseBtnCount - 1
            If FName = GLB_OmakaseBtn(i) Then
                Return True
            End If
        Next
        Return False
    End Function

End Module
End Namespace
