' Parses a text definition file line by line into two lists: parameter numbers with min/max limits
' taken from DATA lines in a PARA MENU section, and number/text pairs taken from lines in an
' ENCODER COMBO section. ReadFileStream feeds each line to read_file_line. read_file_line tracks
' the current section in a static local that persists between calls on the same object.
' GetParamLimit then finds limits by parameter number, passing the target to its search predicate
' through a private field.
Imports Microsoft.VisualBasic.FileIO

Public Class A4DefFile
    ''' <summary>
    ''' Filled only by read_file_line, in file order. Entries are never removed, so reading a second
    ''' file appends to the first.
    ''' </summary>
    Public m_A4def_list As List(Of A4Def) = New List(Of A4Def)
    Public m_A4enc_list As List(Of KeyValuePair(Of Integer, String)) = New List(Of KeyValuePair(Of Integer, String))

    Public Structure A4Def
        Dim param_no As Integer
        Dim param_min As Integer
        Dim param_max As Integer
    End Structure

    Private m_target_param_no As Integer

    Private Enum READSTATUS
        NO_STATUS = 0
        FILE_HEADER
        PARA_MENU
        ENCODER_COMBO
        DEF_END
    End Enum

    ''' <summary>
    ''' Reading continues after a bad line, so every valid line is still stored. The result is False
    ''' if any line failed or an exception ended the read; in that case the message is shown and
    ''' entries already added stay in the lists.
    ''' </summary>
    Public Function ReadFileStream(ByVal sr As TextFieldParser) As Boolean
        Dim ret As Boolean
        ret = True
        Try
            While Not sr.EndOfData
                Dim read_txt As String
                read_txt = sr.ReadLine()
                If (read_file_line(read_txt) = False) Then
                    ret = False
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ret = False
        End Try

        Return ret
    End Function

    Private Function read_file_line(line_txt As String) As Boolean
        Dim ret As Boolean = True
        ' Because it is Static, the section persists between lines and between reads on the same
        ' object, so a later file starts in whatever section the previous one ended in.
        Static stat As READSTATUS = READSTATUS.FILE_HEADER
        Dim outstr() As String

        ' An empty line is skipped and counts as success.
        If Not String.IsNullOrEmpty(line_txt) AndAlso line_txt.First() <> "#" Then
            outstr = Split(line_txt, ",")
            If InStr(outstr(0), "PARA MENU") > 0 Then
                stat = READSTATUS.PARA_MENU
            ElseIf InStr(outstr(0), "ENCODER COMBO") > 0 Then
                stat = READSTATUS.ENCODER_COMBO
            ElseIf InStr(outstr(0), "DATA") > 0 Then
                If stat = READSTATUS.PARA_MENU Then
                    ' Spaces and tabs are stripped before re-splitting, so "DATA, 12, a, 0, 500,
                    ' b, c" gives exactly 7 fields with param_no 12, min 0, max 500. Any other
                    ' field count, or a non-numeric field 1, 3 or 4, fails the line. A DATA line
                    ' outside PARA MENU is ignored and still counts as success.
                    line_txt = line_txt.Replace(" ", "")
                    line_txt = line_txt.Replace(vbTab, "")
                    outstr = Split(line_txt, ",")
                    If outstr.Length = 7 Then
                        If (IsNumeric(outstr(1)) And IsNumeric(outstr(3)) And IsNumeric(outstr(4))) Then

                            Dim strc As A4Def

                            strc.param_no = outstr(1)
                            strc.param_min = outstr(3)
                            strc.param_max = outstr(4)

                            m_A4def_list.Add(strc)

                        Else
                            ret = False
                        End If
                    Else
                        ret = False
                    End If
                End If
            ElseIf InStr(outstr(0), "END") > 0 Then
                ' An END seen while still in FILE_HEADER leaves the state unchanged. In any later
                ' section it returns to NO_STATUS, where plain lines are ignored.
                If stat > READSTATUS.FILE_HEADER Then
                    stat = READSTATUS.NO_STATUS
                End If
            ElseIf InStr(outstr(0), "DEF END") > 0 Then
                stat = READSTATUS.DEF_END
            Else
                Select Case stat
                    Case READSTATUS.ENCODER_COMBO
                        ' At least three fields with a numeric third are required, so "x, Name ,
                        ' 3" adds the pair (3, "Name").
                        If (outstr.Length >= 3) AndAlso IsNumeric(outstr(2)) Then
                            Dim tmp_txt As String
                            tmp_txt = Trim(outstr(1))

                            Dim tmp_no As Integer
                            tmp_no = outstr(2)

                            m_A4enc_list.Add(New KeyValuePair(Of Integer, String)(tmp_no, tmp_txt))

                        Else
                            ret = False
                        End If
                End Select


            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' FindIndex's predicate receives only the element, so the number to compare against comes from
    ''' m_target_param_no.
    ''' </summary>
    Private Function check_def_match(tmp_def As A4Def) As Boolean
        Dim ret As Boolean
        If tmp_def.param_no = m_target_param_no Then
            ret = True
        Else
            ret = False
        End If

        Return ret
    End Function

    Public Function GetParamLimit(para_no As Integer, ByRef min As Integer, ByRef max As Integer) As Boolean
        Dim ret As Boolean
        Dim idx As Integer

        ' This must be set before FindIndex runs, because check_def_match reads it.
        m_target_param_no = para_no

        idx = m_A4def_list.FindIndex(AddressOf check_def_match)

        ' With duplicate parameter numbers, the first entry read wins. When nothing matches, min
        ' and max are set to 0 and False is returned.
        If idx <> -1 Then
            ret = True
            min = m_A4def_list.Item(idx).param_min
            max = m_A4def_list.Item(idx).param_max
        Else
            ret = False
            min = 0
            max = 0
        End If

        Return ret

    End Function
End Class
