' Parses a comma-separated parameter file into header text, version, model, CPU version, comment
' and a list of numbered parameters, then serves range-checked parameter values. ReadFileStream
' feeds each line to read_file_line, which keeps a section state between calls. Section keyword
' lines set that state, and the DATA lines after them are read according to it. PARA TYPE data
' attaches a type to a parameter already read from USER DATA, so that section must come after it.
' GetParamValue finds a parameter by number and checks it against limits from the application's
' A4DefFile.
Imports System.Collections.Generic
Imports System.Linq
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms

Public Class A4ParamFile

    Public m_file_path As String
    Public m_file_header As String
    Public m_file_version As String
    Public m_model_type As String
    Public m_model_name As String
    Public m_para_comment As String = ""
    Public m_cpu_ver As String
    ''' <summary>
    ''' Filled by USER DATA lines in file order; a parameter whose type gets set is moved to the
    ''' end.
    ''' </summary>
    Public m_param_list As New List(Of A4Param)
    ''' <summary>
    ''' Number matched by check_param_match; it must be set before each FindIndex call.
    ''' </summary>
    Private m_target_param_no As Integer

    Public Structure A4Param
        Public param_no As Integer
        Public param_name As String
        Public param_value As Integer
        Public para_type As Integer
    End Structure

    Private Enum READSTATUS
        NO_STATUS
        FILE_HEADER
        FILE_VERSION
        MODEL
        CPU_VER
        PARA_COMMENT
        USER_DATA
        PARA_TYPE
        DEF_END
    End Enum

    ''' <summary>
    ''' Returns False if any line is unrecognised, but keeps reading. An exception, such as from an
    ''' empty line or a non-numeric value, shows its message and ends the whole read.
    ''' </summary>
    Public Overloads Function ReadFileStream(sr As Microsoft.VisualBasic.FileIO.TextFieldParser) As Boolean
        Dim ret As Boolean = True
        Try
            While Not sr.EndOfData
                If Not read_file_line(sr.ReadLine()) Then
                    ret = False
                End If
            End While
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            ret = False
        End Try
        Return (ret)
    End Function

    Private Function read_file_line(line_txt As String) As Boolean
        Dim ret As Boolean = True
        ' Static, so the section persists across calls on this object, including a second read;
        ' only the first call starts in FILE_HEADER.
        Static st As READSTATUS = READSTATUS.FILE_HEADER

        ' Comment lines are kept as header text only before the first section keyword; later ones
        ' are dropped.
        If line_txt.First = "#" Then
            If st = READSTATUS.FILE_HEADER Then
                m_file_header += line_txt + vbCrLf
            End If
        Else
            Dim strs() = Split(line_txt, ",")
            Dim userDataName As String
            ' InStr matches substrings, so USER DATA and PARA TYPE must be tested before the plain
            ' DATA test, and DEF END before END.
            If InStr(strs(0), "FILE VERSION") > 0 Then
                st = READSTATUS.FILE_VERSION
            ElseIf InStr(strs(0), "MODEL") > 0 Then
                st = READSTATUS.MODEL
            ElseIf InStr(strs(0), "PARA COMMENT") > 0 Then
                st = READSTATUS.PARA_COMMENT
            ElseIf InStr(strs(0), "CPU VER") > 0 Then
                st = READSTATUS.CPU_VER
            ElseIf InStr(strs(0), "USER DATA") > 0 Then
                st = READSTATUS.USER_DATA
            ElseIf InStr(strs(0), "PARA TYPE") > 0 Then
                st = READSTATUS.PARA_TYPE
            ElseIf InStr(strs(0), "DATA") > 0 Then
                ' Spaces are removed from data except in comment and model sections, whose values
                ' may contain them.
                If Not (st = READSTATUS.PARA_COMMENT) And Not (st = READSTATUS.MODEL) Then
                    line_txt = line_txt.Replace(" ", "")
                End If
                strs = Split(line_txt, ",")
                Select Case st
                    Case READSTATUS.FILE_VERSION
                        If Not strs.Length >= 3 Then
                            Exit Select
                        End If
                        m_file_version = strs(2)
                    Case READSTATUS.MODEL
                        If Not strs.Length >= 4 Then
                            Exit Select
                        End If
                        m_model_type = strs(2)
                        m_model_name = strs(3)
                    Case READSTATUS.PARA_COMMENT
                        If strs.Length >= 3 AndAlso strs(2) <> "" Then
                            m_para_comment += strs(2) + vbCrLf
                        End If
                    Case READSTATUS.CPU_VER
                        If Not strs.Length >= 2 Then
                            Exit Select
                        End If
                        m_cpu_ver = strs(1)
                    Case READSTATUS.USER_DATA
                        If Not strs.Length >= 4 Then
                            Exit Select
                        End If

                        ' The name is rejoined from field 3 onward because it may itself contain
                        ' commas.
                        userDataName = strs(3)
                        For i = 4 To strs.Length - 1
                            userDataName += "," & strs(i)
                        Next
                        Dim param As New A4Param

                        ' The number is hex with an optional 0x prefix, e.g. "0x1A" becomes
                        ' "&H1A", giving 26; the value in field 2 is decimal.
                        strs(1) = strs(1).Replace("0x", "")
                        param.param_no = CInt(Val("&H" + strs(1)))
                        param.param_value = CInt(strs(2))
                        param.param_name = userDataName

                        m_param_list.Add(param)
                    Case READSTATUS.PARA_TYPE
                        If Not strs.Length >= 3 Then
                            Exit Select
                        End If

                        ' Here the number is read as decimal with CInt.
                        m_target_param_no = CInt(strs(1))
                        Dim index As Integer = m_param_list.FindIndex(AddressOf check_param_match)
                        If index = -1 Then
                            Exit Select
                        End If
                        Try
                            ' A4Param is a structure, so a copy is changed and written back by
                            ' removing the old entry and appending it. A non-numeric type throws
                            ' before RemoveAt, leaving the list unchanged.
                            Dim tmp_a4 As A4Param = m_param_list.Item(index)
                            tmp_a4.para_type = CInt(strs(2))

                            m_param_list.RemoveAt(index)
                            m_param_list.Add(tmp_a4)
                        Catch ex As Exception
                        End Try
                End Select
            ElseIf InStr(strs(0), "DEF END") > 0 Then
                st = READSTATUS.DEF_END
            ElseIf InStr(strs(0), "END") > 0 Then
                st = READSTATUS.NO_STATUS
            Else
                ret = False
            End If
        End If
        Return (ret)
    End Function

    ''' <summary>
    ''' With duplicate numbers, FindIndex returns the earliest matching entry.
    ''' </summary>
    Private Function check_param_match(tmp_para As A4Param) As Boolean
        Dim ret = False

        If tmp_para.param_no = m_target_param_no Then
            ret = True
        Else
            ret = False
        End If

        Return (ret)
    End Function

    Public Function GetParamValue(para_no As Integer) As Integer
        Dim param_value As Integer
        Dim ret As Boolean
        Dim a4_def As A4DefFile = My.Application.m_a4_def_file
        Dim min_val As Integer
        Dim max_val As Integer

        m_target_param_no = para_no
        Dim index As Integer = m_param_list.FindIndex(AddressOf check_param_match)
        If index = -1 Then
            ' The message shows the number as two hex digits, e.g. 10 as "0A".
            Throw New ApplicationException(Replace(My.Resources.A4ParamFile_GetParamValue_NotFound, "%NO%", para_no.ToString("X2")))
        End If

        param_value = m_param_list(index).param_value

        ret = a4_def.GetParamLimit(para_no, min_val, max_val)
        ' And does not short-circuit; a failed limit lookup or a value outside the inclusive
        ' min..max range throws.
        If Not (ret And param_value >= min_val And param_value <= max_val) Then
            Throw New ApplicationException(Replace(My.Resources.A4ParamFile_GetParamValue_Difference, "%NO%", para_no.ToString("X2")))
        End If
        Return param_value
    End Function
End Class
