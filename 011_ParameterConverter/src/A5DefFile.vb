''' <summary>
''' Parses a sectioned, comma-separated definition file into parameter definitions and encoder
''' name/value pairs, then answers lookups on them. ReadFileStream passes each line to
''' read_file_line, whose static state changes on section marker lines and decides how the data
''' lines that follow are parsed into the two public lists. GetDefValue and
''' get_classification_para_nomax search the definition list through predicate methods that compare
''' each entry against the target fields. Each lookup must therefore store its targets in those
''' shared fields before it calls FindIndex or FindLastIndex.
''' </summary>
Public Class A5DefFile
    Public m_A5def_list As New List(Of A5Def)
    Public m_A5enc_list As New List(Of KeyValuePair(Of Integer, String))
    Private m_target_class_no As Integer
    Private m_target_param_no As Integer

    Public Structure A5Def
        Public classification_no As Integer
        Public param_no As Integer
        Public param_name As String
        Public param_value As Integer
    End Structure

    Public Function ReadFileStream(ByVal sr As FileIO.TextFieldParser) As Boolean
        ReadFileStream = True
        Try
            ' A failing line makes the result False, but reading continues, so every valid line is
            ' still stored. An exception stops the loop and shows its message.
            Do While Not sr.EndOfData
                Dim line_txt As String = sr.ReadLine()
                If read_file_line(line_txt) = False Then
                    ReadFileStream = False
                End If

            Loop

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ReadFileStream = False
        End Try


    End Function

    Private Enum READSTATUS
        NO_STATUS
        FILE_HEADER
        PARA_MENU
        ENCODER_COMBO
        DEF_END
    End Enum

    Private Function read_file_line(ByVal line_txt As String) As Boolean
        ' The section state is kept between calls for this instance and is not reset when a new
        ' read starts. It begins as FILE_HEADER, so data lines before the first section marker are
        ' ignored.
        Static r_read_status As READSTATUS = READSTATUS.FILE_HEADER

        read_file_line = True

        ' An empty line is skipped like a comment.
        If String.IsNullOrEmpty(line_txt) OrElse line_txt.First() = "#" Then
            Exit Function
        End If
        Dim txts() As String = Split(line_txt, ",")

        ' Markers match anywhere inside the first field, and earlier branches take precedence over
        ' later ones.
        If (InStr(txts(0), "PARTICULAR APPLICATION")) > 0 Then
            r_read_status = READSTATUS.PARA_MENU
        ElseIf (InStr(txts(0), "ENCODER COMBO")) > 0 Then
            r_read_status = READSTATUS.ENCODER_COMBO
        ElseIf (InStr(txts(0), "END")) > 0 Then
            ' A field containing "END" closes an open section by returning to NO_STATUS. This
            ' relies on enum order: PARA_MENU, ENCODER_COMBO and DEF_END are above FILE_HEADER,
            ' while NO_STATUS is below it.
            If r_read_status > READSTATUS.FILE_HEADER Then
                r_read_status = READSTATUS.NO_STATUS
            End If
        ElseIf (InStr(txts(0), "CSV END")) > 0 Then
            r_read_status = READSTATUS.DEF_END
        ElseIf (InStr(txts(0), "DEF END")) > 0 Then
            r_read_status = READSTATUS.DEF_END
        Else
            Select Case r_read_status
                Case READSTATUS.PARA_MENU
                    ' The first three fields must be numeric, and all fields from the fourth on
                    ' are joined back together, so names can contain commas. For example,
                    ' "3,12,100,Speed, max" gives class 3, parameter 12, value 100 and the name
                    ' "Speed, max" without trimming.
                    If txts.Length >= 4 AndAlso IsNumeric(txts(0)) = True AndAlso IsNumeric(txts(1)) = True AndAlso IsNumeric(txts(2)) Then
                        Dim work_txt As String = txts(3)
                        For i As Integer = 4 To (txts.Length - 1)
                            work_txt &= "," & txts(i)
                        Next

                        Dim para As A5Def
                        para.classification_no = txts(0)
                        para.param_no = txts(1)
                        para.param_value = txts(2)
                        para.param_name = work_txt
                        m_A5def_list.Add(para)

                    Else
                        read_file_line = False
                    End If
                Case READSTATUS.ENCODER_COMBO
                    ' Only the second and third fields are used: the trimmed name and the numeric
                    ' value. They are stored value-first, so "x, Enc A ,5" adds (5, "Enc A").
                    If txts.Length >= 3 AndAlso IsNumeric(txts(2)) Then
                        Dim name As String = Trim(txts(1))
                        Dim value As Integer = txts(2)

                        m_A5enc_list.Add(New KeyValuePair(Of Integer, String)(value, name))

                    Else
                        read_file_line = False
                    End If
                ' Lines in the header, closed or ended states are ignored and still count as
                ' successful.
                Case Else

            End Select
        End If

    End Function

    Private Function check_class_match(ByVal tmp_para As A5Def) As Boolean
        If tmp_para.classification_no = m_target_class_no Then

            Return True
        Else
            Return False
        End If

    End Function

    Private Function check_def_match(ByVal tmp_para As A5Def) As Boolean
        ' Both the class and the parameter number must equal the targets set by GetDefValue.
        If tmp_para.classification_no = m_target_class_no And tmp_para.param_no = m_target_param_no Then

            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns the index of the first matching definition, or -1. On a miss it sets value to 0 and
    ''' name to a resource text.
    ''' </summary>
    Public Function GetDefValue(ByVal class_no As Integer, ByVal para_no As Integer, ByRef value As Integer, ByRef name As String) As Integer

        Dim rtn_index As Integer

        m_target_class_no = class_no
        m_target_param_no = para_no
        rtn_index = m_A5def_list.FindIndex(AddressOf check_def_match)
        If rtn_index <> -1 Then
            value = m_A5def_list(rtn_index).param_value
            name = m_A5def_list(rtn_index).param_name
        Else
            value = 0
            name = My.Resources.A5ParamFile_GetParamValue_Nothing
        End If

        Return rtn_index
    End Function

    Public Function get_classification_para_nomax(ByVal class_no As Integer) As Integer
        Dim rtn_index As Integer
        Dim return_val As Integer


        m_target_class_no = class_no
        ' Returns the parameter number of the last entry for this class in file order, which is
        ' the largest only if the file lists parameters in ascending order. For example, entries
        ' 1, 5, 3 give 3, and a class with no entries gives -1.
        rtn_index = m_A5def_list.FindLastIndex(AddressOf check_class_match)
        If rtn_index <> -1 Then
            return_val = m_A5def_list(rtn_index).param_no
        Else
            return_val = -1
        End If

        Return return_val
    End Function
End Class
