' Converts a parameter set read through an A4ParamFile into the A5Param list held by this class,
' writes that list to a UTF-16 text file of comma-separated lines, and fills a grid with one
' classification at a time. SetResolution stores the two encoder resolutions and their reduced
' ratio; SetData then copies the header fields, computes the gear, output and scale fractions into
' shared fields, runs the converters for classifications 0 to 6 in that order, and appends the
' remaining system entries. Each converter starts every entry from the default value and name
' supplied by My.Application.m_a5_def_file, overrides chosen entries with values derived from A4
' parameters, and sets param_difference where a value was transformed or reading failed. The ratio
' helpers scale by m_reso_numerator over m_reso_denominator and shrink fractions until they fit
' the GEAR, OUT and SCALE limits, so SetResolution has to run before SetData, and SaveFile writes
' the list in the order SetData built it.
Imports System.IO
Imports System.Text

Public Class A5ParamFile
    ''' <summary>
    ''' One output entry. param_difference is true when the value was derived rather than copied
    ''' unchanged, or when reading its A4 source threw; set_classification paints such rows yellow.
    ''' </summary>
    Structure A5Param
        Dim classification_no As Integer
        Dim param_no As Integer
        Dim param_name As String
        Dim param_value As Integer
        Dim param_difference As Boolean
    End Structure
    ''' <summary>
    ''' Read by SaveFile as the target path and embedded by SetData in m_file_header, so it must be
    ''' assigned before SetData for the header to show it.
    ''' </summary>
    Public m_file_path As String
    ''' <summary>
    ''' Copied from the A4ParamFile in SetData and written together on the MODEL line by SaveFile.
    ''' </summary>
    Private m_model_type, m_model_name As String
    ''' <summary>
    ''' Any CR LF pairs are replaced with commas in SetData, so the comment stays on the single PARA
    ''' COMMENT line and each former line becomes its own comma-separated field.
    ''' </summary>
    Private m_para_comment As String
    Private m_cpu_ver As String
    Private m_cpu2_ver As String
    Private m_motor_model As String
    ''' <summary>
    ''' Multi-line block of '#' lines built by SetData; it carries no trailing line break, which
    ''' SaveFile adds when writing it.
    ''' </summary>
    Private m_file_header As String
    ''' <summary>
    ''' Filled only by appending, in converter order, so all entries of one classification sit next
    ''' to each other; set_classification and get_classification_para_nomax depend on that.
    ''' </summary>
    Private m_param_list As New List(Of A5Param)

    ''' <summary>
    ''' Raw resolutions kept for the header text and as fallbacks: Calc_Electronic_Gear divides by
    ''' m_a4_resolution when the A4 numerator is zero, and the mode 6 branches use it when a gear
    ''' parameter is zero.
    ''' </summary>
    Private m_a4_resolution As Integer
    Private m_a5_resolution As Integer
    ''' <summary>
    ''' Reduced ratio a5 over a4 set by SetResolution. Both stay 0 until then, and whenever the two
    ''' are equal, including both 0, every ratio helper leaves its input unchanged.
    ''' </summary>
    Private m_reso_numerator As Integer
    Private m_reso_denominator As Integer
    ''' <summary>
    ''' -1 in these three means the gear fraction was not computed, either because both A4
    ''' numerators were zero or because reading failed; consumers only use them when they are 0 or
    ''' more.
    ''' </summary>
    Private m_gear1_numerator As Integer
    Private m_gear2_numerator As Integer
    Private m_gear_denominator As Integer
    ''' <summary>
    ''' Same -1 convention as the gear fields, set when reading A4 parameters 68 and 69 fails.
    ''' </summary>
    Private m_out_numerator As Integer
    Private m_out_denominator As Integer
    ''' <summary>
    ''' Same -1 convention, set when reading A4 parameters 120 to 122 fails.
    ''' </summary>
    Private m_scale_numerator As Integer
    Private m_scale_denominator As Integer

    ''' <summary>
    ''' Upper bounds that Calc_Reso_divide keeps each reduced numerator and denominator within, one
    ''' for each of the three fractions built in convert_electronic_gear.
    ''' </summary>
    Private Const GEAR_PARA_MAX As Integer = 1073741824
    Private Const OUT_PARA_MAX As Integer = 262144
    Private Const SCALE_PARA_MAX As Integer = 1048576

    ''' <summary>
    ''' Nothing here is caught, so an invalid m_file_path or an IO failure raises out of SaveFile.
    ''' Each line reopens the file to append, all in Encoding.Unicode so the whole file has one
    ''' encoding.
    ''' </summary>
    Public Sub SaveFile()

        Dim file_enc As Encoding = Encoding.Unicode
        Dim file_body As String

        file_body = "Data,,," & vbCrLf

        ' WriteAllText creates or truncates the file, so the appends that follow build a fresh
        ' file and drop any earlier content at the same path.
        File.WriteAllText(m_file_path, file_body, file_enc)

        file_body = "MODEL," & m_model_type & "," & m_model_name & "," & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        file_body = "PARA COMMENT," & m_para_comment & "," & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        ' SetData always leaves m_cpu2_ver empty, so after conversion the third field of this line
        ' is blank.
        file_body = "CPU VER," & m_cpu_ver & "," & m_cpu2_ver & "," & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        file_body = "MOTOR MODEL," & m_motor_model & "," & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        ' Written as a constant; no field feeds this line.
        file_body = "PARTICULAR APPLICATION,0,," & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        ' m_file_header ends without a line break, so one is added here before the column heading.
        file_body = m_file_header & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        file_body = "#assortment,no,value        ,memo" & vbCrLf &
                    "#----------------------------------------------" & vbCrLf

        File.AppendAllText(m_file_path, file_body, file_enc)

        ' Entries are written in list order: classifications 0 to 6 as built by the converters,
        ' then the copied system entries.
        For Each tmp_para As A5Param In m_param_list
            Dim param_value_str As String

            ' The classification, number and value go into one field group that is padded to a
            ' fixed width so the name column lines up.
            param_value_str = CStr(tmp_para.classification_no) & "," & CStr(tmp_para.param_no) & "," & CStr(tmp_para.param_value)
            ' Pads to at least 14 characters and never truncates; for example "0,1,0" (5
            ' characters) gets nine spaces, while "3,28,134217728" is already 14 characters and
            ' gets none.
            Do While param_value_str.Length < 14
                param_value_str &= " "
            Loop

            ' The full stored name is written; only the grid display drops its first character.
            file_body = param_value_str & "," & tmp_para.param_name & vbCrLf

            File.AppendAllText(m_file_path, file_body, file_enc)
        Next

        file_body = "#----------------------------------------------" & vbCrLf
        File.AppendAllText(m_file_path, file_body, file_enc)

        file_body = "CSV END,,," & vbCrLf
        File.AppendAllText(m_file_path, file_body, file_enc)

    End Sub
    ''' <summary>
    ''' Worked example: a4 10000 and a5 20000 give gcd 10000, so m_reso_numerator 2 and
    ''' m_reso_denominator 1. A zero for either resolution makes SearchGCD return 0 and the integer
    ''' division raises DivideByZeroException, which is not caught here.
    ''' </summary>
    Public Sub SetResolution(a4_resolution As Integer, a5_resolution As Integer)
        Dim gcd As Integer

        m_a4_resolution = a4_resolution
        m_a5_resolution = a5_resolution

        ' The Integer arguments widen to Long for SearchGCD; the result fits back into Integer
        ' because a common divisor is never larger than the smaller nonzero input.
        gcd = SearchGCD(a4_resolution, a5_resolution)

        m_reso_numerator = a5_resolution \ gcd
        m_reso_denominator = a4_resolution \ gcd

    End Sub
    ''' <summary>
    ''' Reads m_file_path, m_a4_resolution and m_a5_resolution while building the header, and the
    ''' converters use m_reso_numerator and m_reso_denominator, so the path and SetResolution must
    ''' come first. m_param_list is appended to and never cleared here, so each call adds another
    ''' full set of entries.
    ''' </summary>
    Public Sub SetData(a4_param_file As A4ParamFile)
        Dim user_para_index As Integer

        m_model_type = a4_param_file.m_model_type
        m_model_name = a4_param_file.m_model_name
        m_para_comment = a4_param_file.m_para_comment
        ' An empty comment is left as is; otherwise each CR LF becomes a comma so the comment
        ' cannot break the line structure of the saved file.
        If m_para_comment.Length > 0 Then
            m_para_comment = m_para_comment.Replace(vbCrLf, ",")
        End If
        m_cpu_ver = a4_param_file.m_cpu_ver
        ' The A4 file supplies only one CPU version, so the second is left blank.
        m_cpu2_ver = ""

        m_motor_model = ""

        ' The A4 file's own header is inserted verbatim directly before "#[this file]", so unless
        ' it ends with a line break the two share a line. The date uses Now in the current
        ' culture's format and the version comes from the running application.
        m_file_header = "#----------------------------------------------" & vbCrLf &
                        "#[A4 original file]" & vbCrLf &
                        a4_param_file.m_file_header &
                        "#[this file]" & vbCrLf &
                        "#" & m_file_path & vbCrLf &
                        "#DayTime:" & CStr(Now) & vbCrLf &
                        "#Version:" & My.Application.Info.Version.ToString() & vbCrLf &
                        "#Encoder:" & CStr(m_a4_resolution) & " -> " & CStr(m_a5_resolution) & vbCrLf &
                        "#" & vbCrLf &
                        "#----------------------------------------------"


        ' Must run before the converters: classifications 0, 3 and 5 read the gear, output and
        ' scale fields it fills.
        Call convert_electronic_gear(a4_param_file)

        ' Starts at -1 and is passed ByRef through all seven converters, each raising it to the
        ' largest value GetDefValue returned; the system step then copies m_A5def_list entries
        ' after that index.
        user_para_index = -1
        Call convert_classification0(a4_param_file, user_para_index)
        Call convert_classification1(a4_param_file, user_para_index)
        Call convert_classification2(a4_param_file, user_para_index)
        Call convert_classification3(a4_param_file, user_para_index)
        Call convert_classification4(a4_param_file, user_para_index)
        Call convert_classification5(a4_param_file, user_para_index)
        Call convert_classification6(a4_param_file, user_para_index)
        ' Appends every definition entry beyond the largest index the converters reported, with
        ' defaults and no conversion.
        Call convert_classification_system(user_para_index)
    End Sub
    ''' <summary>
    ''' Three independent Try blocks, so a failure in one fraction sets only that fraction's fields
    ''' to -1 and shows its message while the others are still computed.
    ''' </summary>
    Private Sub convert_electronic_gear(a4_param_file As A4ParamFile)
        Dim A4Pr48 As Integer
        Dim A4Pr4A As Integer
        Dim A4Pr4C As Integer
        Dim A4Pr4E As Integer
        Try
            ' A4 parameters 72 and 73 are the two gear numerators, 74 a left-shift count applied
            ' to both, and 75 the shared denominator, as used in the lines below.
            A4Pr48 = a4_param_file.GetParamValue(72)
            A4Pr4A = a4_param_file.GetParamValue(73)
            A4Pr4C = a4_param_file.GetParamValue(74)
            A4Pr4E = a4_param_file.GetParamValue(75)

            ' Both numerators zero means no gear fraction, marked with -1 so classification 0
            ' index 9 and classification 5 index 0 keep their defaults. VB's And evaluates both
            ' sides.
            If A4Pr48 = 0 And A4Pr4A = 0 Then
                m_gear1_numerator = -1
                m_gear2_numerator = -1
                m_gear_denominator = -1
            Else
                ' Example: 72 = 3 and 74 = 2 give 3 << 2 = 12. VB masks an Integer shift count to
                ' its low five bits and drops bits shifted out without raising an overflow.
                m_gear1_numerator = A4Pr48 << A4Pr4C
                m_gear2_numerator = A4Pr4A << A4Pr4C
                m_gear_denominator = A4Pr4E
                ' Scales both numerators by m_reso_numerator and the denominator by
                ' m_reso_denominator, then shrinks all three by a common divisor until each is
                ' within GEAR_PARA_MAX.
                Call Calc_Reso_divide(m_gear1_numerator, m_gear2_numerator, GEAR_PARA_MAX, m_gear_denominator, GEAR_PARA_MAX)
            End If


        Catch ex As Exception
            m_gear1_numerator = -1
            m_gear2_numerator = -1
            m_gear_denominator = -1

            MsgBox(ex.Message)
        End Try

        Try
            Dim A4Pr44 As Integer
            Dim A4Pr45 As Integer

            A4Pr44 = a4_param_file.GetParamValue(68)
            A4Pr45 = a4_param_file.GetParamValue(69)

            ' No zero check is made here; Calc_Reso_divide returns immediately when its first
            ' argument is zero, leaving both values as read.
            m_out_numerator = A4Pr44
            m_out_denominator = A4Pr45

            ' The denominator is passed in the first (numerator) slot, so it is m_out_denominator
            ' that is multiplied by m_reso_numerator and m_out_numerator by m_reso_denominator.
            ' Example with ratio 2/1: 1000 and 1000 become numerator 1000 and denominator 2000.
            Call Calc_Reso_divide(m_out_denominator, OUT_PARA_MAX, m_out_numerator, OUT_PARA_MAX)

        Catch ex As Exception
            m_out_numerator = -1
            m_out_denominator = -1

            MsgBox(ex.Message)

        End Try

        Try
            Dim A4PrA2 As Integer
            Dim A4PrA3 As Integer
            Dim A4PrA4 As Integer

            A4PrA2 = a4_param_file.GetParamValue(120)
            A4PrA3 = a4_param_file.GetParamValue(121)
            A4PrA4 = a4_param_file.GetParamValue(122)

            ' Same shift rule as the gear numerators: 120 shifted left by 121; 122 is taken as the
            ' denominator unchanged before scaling.
            m_scale_numerator = A4PrA2 << A4PrA3
            m_scale_denominator = A4PrA4

            ' Scales by the resolution ratio and keeps both parts within SCALE_PARA_MAX; a zero
            ' numerator leaves both values as read.
            Call Calc_Reso_divide(m_scale_numerator, SCALE_PARA_MAX, m_scale_denominator, SCALE_PARA_MAX)
        Catch ex As Exception
            m_scale_numerator = -1
            m_scale_denominator = -1

            MsgBox(ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' All seven converters follow this shape: ask the definition file for the last parameter
    ''' number of the class, stop if it is negative, and otherwise add exactly one entry for every
    ''' number from 0 to that last one, overriding some with converted A4 values. max_index is
    ''' raised to the largest GetDefValue result.
    ''' </summary>
    Private Sub convert_classification0(a4_param_file As A4ParamFile, ByRef max_index As Integer)
        ' A single structure reused for every entry: List.Add stores a copy, so later changes do
        ' not alter entries already added, and classification_no, set once below, carries into
        ' every copy.
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(0)
        ' A negative last index means the definition has nothing for this class, so no entries are
        ' added and max_index is left as it was.
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 0
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            ' tmp_val and tmp_name start as 0 and Nothing; whatever they hold after this call
            ' becomes the entry's default value and name, kept for every index the Select below
            ' does not handle.
            user_para_max = My.Application.m_a5_def_file.GetDefValue(0, param_index, tmp_val, tmp_name)

            ' The largest value seen across all classes ends up in SetData's user_para_index and
            ' decides where convert_classification_system starts copying.
            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            ' Reset on every pass because the reused structure still holds the previous entry's
            ' flag.
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                ' Indexes not listed keep the definition default and are not flagged.
                Select Case param_index
                    Case 1
                        tmp_para.param_value = a4_param_file.GetParamValue(2)
                    Case 2
                        Dim A4_Pr21 As Integer

                        A4_Pr21 = a4_param_file.GetParamValue(33)
                        ' Mapping of A4 parameter 33: 0 to 0, 1 to 3 to 2, 4 to 6 to 3 (flagged),
                        ' 7 to 1. Any other value falls through and leaves the default, unflagged.
                        Select Case A4_Pr21
                            Case 0
                                tmp_para.param_value = 0
                            Case 1, 2, 3
                                tmp_para.param_value = 2
                            Case 4, 5, 6
                                tmp_para.param_value = 3
                                tmp_para.param_difference = True

                            Case 7
                                tmp_para.param_value = 1
                        End Select
                    Case 3
                        Dim A4_Pr22 As Integer

                        A4_Pr22 = a4_param_file.GetParamValue(34)
                        ' Mapping of A4 parameter 34: 0 to 8 (flagged), 1 to 14 add 10 (for
                        ' example 5 becomes 15), 15 to 26; other values keep the default.
                        Select Case A4_Pr22
                            Case 0
                                tmp_para.param_value = 8
                                tmp_para.param_difference = True
                            Case 1 To 14
                                tmp_para.param_value = A4_Pr22 + 10
                            Case 15
                                tmp_para.param_value = 26

                        End Select
                    Case 4
                        tmp_para.param_value = a4_param_file.GetParamValue(32)
                    Case 5
                        tmp_para.param_value = a4_param_file.GetParamValue(64)
                    Case 6
                        tmp_para.param_value = a4_param_file.GetParamValue(65)
                    Case 7
                        tmp_para.param_value = a4_param_file.GetParamValue(66)
                    Case 8
                        tmp_para.param_value = 0
                        ' Stays 0 unless both gear numerators are zero and the mode read from A4
                        ' parameter 2 is not 6, in which case A4 parameter 75 is copied.
                        If a4_param_file.GetParamValue(72) = 0 And a4_param_file.GetParamValue(73) = 0 Then
                            If a4_param_file.GetParamValue(2) <> 6 Then
                                tmp_para.param_value = a4_param_file.GetParamValue(75)
                            End If
                        End If
                    Case 9
                        ' In mode 6 the raw A4 numerator is used without resolution scaling,
                        ' falling back to m_a4_resolution when it is zero; otherwise the scaled
                        ' m_gear1_numerator is used if it was computed. Flagged in every case.
                        If a4_param_file.GetParamValue(2) = 6 Then
                            Dim A4_Pr48 As Integer

                            A4_Pr48 = a4_param_file.GetParamValue(72)
                            If A4_Pr48 = 0 Then
                                tmp_para.param_value = m_a4_resolution
                            Else
                                tmp_para.param_value = A4_Pr48 << a4_param_file.GetParamValue(74)
                            End If
                        Else
                            If m_gear1_numerator >= 0 Then
                                tmp_para.param_value = m_gear1_numerator
                            End If
                        End If
                        tmp_para.param_difference = True
                    Case 10
                        ' Mode 6 copies A4 parameter 75 unscaled; otherwise the scaled
                        ' m_gear_denominator is used unless it is the -1 marker. Always flagged.
                        If a4_param_file.GetParamValue(2) = 6 Then
                            tmp_para.param_value = a4_param_file.GetParamValue(75)

                        Else
                            If m_gear_denominator >= 0 Then
                                tmp_para.param_value = m_gear_denominator
                            End If
                        End If
                        tmp_para.param_difference = True
                    Case 11
                        ' Mode 6 with A4 parameter 70 at 2 or more copies parameter 68 unscaled,
                        ' or 1 when parameter 69 is zero; otherwise the scaled m_out_numerator is
                        ' used unless it is -1.
                        If a4_param_file.GetParamValue(2) = 6 And a4_param_file.GetParamValue(70) >= 2 Then
                            If a4_param_file.GetParamValue(69) = 0 Then
                                tmp_para.param_value = 1
                            Else
                                tmp_para.param_value = a4_param_file.GetParamValue(68)
                            End If
                        Else
                            If m_out_numerator >= 0 Then
                                tmp_para.param_value = m_out_numerator
                            End If
                        End If
                        tmp_para.param_difference = True
                    Case 12
                        tmp_para.param_value = a4_param_file.GetParamValue(70)
                    Case 13
                        tmp_para.param_value = a4_param_file.GetParamValue(94)
                    Case 14
                        Dim A4Pr48, A4Pr4C As Integer
                        Dim A4Pr4E As Integer
                        Dim A4Pr70 As Integer

                        A4Pr48 = a4_param_file.GetParamValue(72)
                        A4Pr4C = a4_param_file.GetParamValue(74)

                        A4Pr4E = a4_param_file.GetParamValue(75)

                        ' Worked example: parameter 112 = 10 gives 2560; with 72 << 74 = 5000 and
                        ' 75 = 10000, Calc_Electronic_Gear yields 2560 × 10000 / 5000 = 5120,
                        ' capped at &H8000000. A zero denominator leaves 2560.
                        A4Pr70 = a4_param_file.GetParamValue(112) * 256

                        Call Calc_Electronic_Gear(A4Pr48 << A4Pr4C, A4Pr4E, A4Pr70, &H8000000)

                        tmp_para.param_value = A4Pr70
                        tmp_para.param_difference = True
                    Case 15
                        tmp_para.param_value = a4_param_file.GetParamValue(11)
                    Case 16
                        tmp_para.param_value = a4_param_file.GetParamValue(108)
                End Select

            Catch ex As Exception
                ' Reports the class and parameter number with the exception text; the entry is
                ' still added, keeping whatever value had been set before the throw, and is
                ' flagged.
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            ' Added whether or not conversion succeeded, so the list always holds one entry per
            ' number from 0 to the last index.
            m_param_list.Add(tmp_para)
        Next

    End Sub
    ''' <summary>
    ''' Same loop shape as convert_classification0; the overrides here depend mostly on the mode
    ''' read from A4 parameter 2.
    ''' </summary>
    Private Sub convert_classification1(a4_param_file As A4ParamFile, ByRef max_index As Integer)
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(1)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 1
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(1, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try

                Select Case param_index
                    Case 0
                        ' The A4 value is multiplied by 10, for example 25 becomes 250.
                        tmp_para.param_value = a4_param_file.GetParamValue(16) * 10
                    Case 1
                        tmp_para.param_value = a4_param_file.GetParamValue(17) * 10
                    Case 2
                        Dim A4Pr12 As Integer

                        A4Pr12 = a4_param_file.GetParamValue(18)

                        ' 999 becomes 9999 and every other value is multiplied by 10, for example
                        ' 300 becomes 3000.
                        tmp_para.param_value = 9999
                        If A4Pr12 <> 999 Then
                            tmp_para.param_value = A4Pr12 * 10
                        End If

                    Case 3
                        Dim A4Pr13 As Integer

                        ' Copied unchanged, but any nonzero value is flagged for attention.
                        A4Pr13 = a4_param_file.GetParamValue(19)
                        tmp_para.param_value = A4Pr13
                        If A4Pr13 <> 0 Then
                            tmp_para.param_difference = True
                        End If

                    Case 4
                        tmp_para.param_value = a4_param_file.GetParamValue(20)
                    Case 5
                        tmp_para.param_value = a4_param_file.GetParamValue(24) * 10
                    Case 6
                        tmp_para.param_value = a4_param_file.GetParamValue(25) * 10
                    Case 7
                        Dim A4Pr1A As Integer

                        A4Pr1A = a4_param_file.GetParamValue(26)

                        tmp_para.param_value = 9999
                        If A4Pr1A <> 999 Then
                            tmp_para.param_value = A4Pr1A * 10
                        End If

                    Case 8
                        Dim A4Pr1B As Integer

                        A4Pr1B = a4_param_file.GetParamValue(27)
                        tmp_para.param_value = A4Pr1B
                        If A4Pr1B <> 0 Then
                            tmp_para.param_difference = True
                        End If

                    Case 9
                        tmp_para.param_value = a4_param_file.GetParamValue(28)
                    Case 10
                        Dim A4Pr15 As Integer

                        A4Pr15 = a4_param_file.GetParamValue(21)

                        ' Clamped to 0..1000; out-of-range values are flagged, for example 1500
                        ' becomes 1000 and -5 becomes 0.
                        If A4Pr15 < 0 Then
                            tmp_para.param_value = 0
                            tmp_para.param_difference = True
                        ElseIf A4Pr15 > 1000 Then
                            tmp_para.param_value = 1000
                            tmp_para.param_difference = True
                        Else
                            tmp_para.param_value = A4Pr15
                        End If

                    Case 11
                        tmp_para.param_value = a4_param_file.GetParamValue(22)

                    Case 14
                        tmp_para.param_value = a4_param_file.GetParamValue(48)
                    Case 15
                        ' Only modes 0, 3, 4 and 6 take parameter 49 here; its value 3 is turned
                        ' into 0 and flagged. Any other mode gives 0 without a flag.
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 0, 3, 4, 6
                                Dim A4Pr31 As Integer

                                A4Pr31 = a4_param_file.GetParamValue(49)
                                If A4Pr31 = 3 Then
                                    tmp_para.param_value = 0
                                    tmp_para.param_difference = True
                                Else
                                    tmp_para.param_value = A4Pr31
                                End If
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 16
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 0, 3, 4, 6
                                Dim A4Pr32 As Integer

                                A4Pr32 = a4_param_file.GetParamValue(50)

                                ' Example: 30 × 1.666 = 49.98 rounds to 50, and 100 gives 166.6,
                                ' rounding to 167. The Double result is narrowed to Integer on
                                ' assignment.
                                tmp_para.param_value = Math.Round(A4Pr32 * 1.666, MidpointRounding.AwayFromZero)
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 17
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        ' In modes 0, 3 and 4, when parameter 49 is 6, parameter 51 is scaled by
                        ' the resolution ratio and capped at 20000 and flagged; otherwise, and in
                        ' mode 6, it is copied as read.
                        Select Case mode_A4pr02
                            Case 0, 3, 4
                                Dim A4Pr31 As Integer

                                A4Pr31 = a4_param_file.GetParamValue(49)
                                If A4Pr31 = 6 Then
                                    Dim A4Pr33 As Integer

                                    A4Pr33 = a4_param_file.GetParamValue(51)
                                    ' Example with ratio 2/1: 3000 becomes 6000 and 15000 becomes
                                    ' 30000, capped to 20000. With equal ratio parts the value
                                    ' stays unchanged.
                                    Call Calc_Reso_ratio(A4Pr33, 20000)
                                    tmp_para.param_value = A4Pr33
                                    tmp_para.param_difference = True
                                Else
                                    tmp_para.param_value = a4_param_file.GetParamValue(51)
                                End If
                            Case 6

                                tmp_para.param_value = a4_param_file.GetParamValue(51)

                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 18
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 0, 3, 4
                                Dim A4Pr31 As Integer

                                A4Pr31 = a4_param_file.GetParamValue(49)
                                If A4Pr31 = 6 Then
                                    Dim A4Pr34 As Integer

                                    A4Pr34 = a4_param_file.GetParamValue(52)
                                    Call Calc_Reso_ratio(A4Pr34, 20000)
                                    tmp_para.param_value = A4Pr34
                                    tmp_para.param_difference = True
                                Else
                                    tmp_para.param_value = a4_param_file.GetParamValue(52)
                                End If
                            Case 6

                                tmp_para.param_value = a4_param_file.GetParamValue(52)

                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 19
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 0, 3, 4, 6
                                Dim A4Pr35 As Integer

                                A4Pr35 = a4_param_file.GetParamValue(53)

                                tmp_para.param_value = Math.Round(A4Pr35 * 1.666, MidpointRounding.AwayFromZero)
                            Case Else
                                tmp_para.param_value = 0
                        End Select

                    Case 20
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        ' Indexes 20 to 23 read parameters 49 to 52 in modes 1 and 5 and
                        ' parameters 54 to 57 in mode 3; other modes give 0. A value of 3 at index
                        ' 20 becomes 0 and is flagged.
                        Select Case mode_A4pr02
                            Case 1, 5
                                Dim A4Pr31 As Integer

                                A4Pr31 = a4_param_file.GetParamValue(49)
                                tmp_para.param_value = A4Pr31
                                If A4Pr31 = 3 Then
                                    tmp_para.param_value = 0
                                    tmp_para.param_difference = True
                                End If
                            Case 3
                                Dim A4Pr36 As Integer

                                A4Pr36 = a4_param_file.GetParamValue(54)
                                tmp_para.param_value = A4Pr36
                                If A4Pr36 = 3 Then
                                    tmp_para.param_value = 0
                                    tmp_para.param_difference = True
                                End If
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 21
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 1, 5

                                Dim A4Pr32 As Integer

                                A4Pr32 = a4_param_file.GetParamValue(50)

                                tmp_para.param_value = Math.Round(A4Pr32 * 1.666, MidpointRounding.AwayFromZero)
                            Case 3

                                Dim A4Pr37 As Integer

                                A4Pr37 = a4_param_file.GetParamValue(55)

                                tmp_para.param_value = Math.Round(A4Pr37 * 1.666, MidpointRounding.AwayFromZero)
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 22
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 1, 5

                                Dim A4Pr33 As Integer

                                A4Pr33 = a4_param_file.GetParamValue(51)

                                tmp_para.param_value = A4Pr33
                            Case 3

                                Dim A4Pr38 As Integer

                                A4Pr38 = a4_param_file.GetParamValue(56)

                                tmp_para.param_value = A4Pr38
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 23
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 1, 5

                                Dim A4Pr34 As Integer

                                A4Pr34 = a4_param_file.GetParamValue(52)

                                tmp_para.param_value = A4Pr34
                            Case 3

                                Dim A4Pr39 As Integer

                                A4Pr39 = a4_param_file.GetParamValue(57)

                                tmp_para.param_value = A4Pr39
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 24
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        ' Indexes 24 to 27 read parameters 49 to 52 in mode 2 and parameters 54 to
                        ' 57 in modes 4 and 5, so mode 5 fills both groups from different sources.
                        ' A value of 3 becomes 0 and is flagged.
                        Select Case mode_A4pr02
                            Case 2

                                Dim A4Pr31 As Integer

                                A4Pr31 = a4_param_file.GetParamValue(49)
                                tmp_para.param_value = A4Pr31
                                If A4Pr31 = 3 Then
                                    tmp_para.param_value = 0
                                    tmp_para.param_difference = True
                                End If
                            Case 4, 5

                                Dim A4Pr36 As Integer

                                A4Pr36 = a4_param_file.GetParamValue(54)
                                tmp_para.param_value = A4Pr36
                                If A4Pr36 = 3 Then
                                    tmp_para.param_value = 0
                                    tmp_para.param_difference = True
                                End If
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 25
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 2

                                Dim A4Pr32 As Integer

                                A4Pr32 = a4_param_file.GetParamValue(50)

                                tmp_para.param_value = Math.Round(A4Pr32 * 1.666, MidpointRounding.AwayFromZero)
                            Case 4, 5

                                Dim A4Pr37 As Integer

                                A4Pr37 = a4_param_file.GetParamValue(55)

                                tmp_para.param_value = Math.Round(A4Pr37 * 1.666, MidpointRounding.AwayFromZero)
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 26
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 2

                                Dim A4Pr33 As Integer

                                A4Pr33 = a4_param_file.GetParamValue(51)

                                tmp_para.param_value = A4Pr33
                            Case 4, 5

                                Dim A4Pr38 As Integer

                                A4Pr38 = a4_param_file.GetParamValue(56)

                                tmp_para.param_value = A4Pr38
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                    Case 27
                        Dim mode_A4pr02 As Integer = a4_param_file.GetParamValue(2)

                        Select Case mode_A4pr02
                            Case 2

                                Dim A4Pr34 As Integer

                                A4Pr34 = a4_param_file.GetParamValue(52)

                                tmp_para.param_value = A4Pr34
                            Case 4, 5

                                Dim A4Pr39 As Integer

                                A4Pr39 = a4_param_file.GetParamValue(57)

                                tmp_para.param_value = A4Pr39
                            Case Else
                                tmp_para.param_value = 0
                        End Select
                End Select
            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next

    End Sub
    ''' <summary>
    ''' Same loop shape as convert_classification0. smooth_num has eight entries, indexed by the
    ''' value of A4 parameter 76 at index 22.
    ''' </summary>
    Private Sub convert_classification2(a4_param_file As A4ParamFile, ByRef max_index As Integer)

        Dim smooth_num() As Integer = New Integer(7) {0, 2, 6, 13, 26, 53, 106, 212}
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(2)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 2
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(2, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                Select Case param_index
                    Case 0
                        ' Mapping of A4 parameter 35: 0 to 4, 1 to 1, 2 to 0; other values keep
                        ' the default.
                        Select Case a4_param_file.GetParamValue(35)
                            Case 0
                                tmp_para.param_value = 4
                            Case 1
                                tmp_para.param_value = 1
                            Case 2
                                tmp_para.param_value = 0
                        End Select
                    Case 1
                        Dim A4Pr1C As Integer

                        A4Pr1C = a4_param_file.GetParamValue(29)
                        tmp_para.param_value = A4Pr1C

                        ' Values of 1500 or more become 5000; for example 1499 stays, 1500 becomes
                        ' 5000. Not flagged.
                        If A4Pr1C >= 1500 Then
                            tmp_para.param_value = 5000
                        End If
                    Case 2
                        tmp_para.param_value = a4_param_file.GetParamValue(30)
                    Case 4
                        Dim A4Pr28 As Integer

                        A4Pr28 = a4_param_file.GetParamValue(40)
                        tmp_para.param_value = A4Pr28

                        If A4Pr28 >= 1500 Then
                            tmp_para.param_value = 5000
                        End If
                    Case 5
                        tmp_para.param_value = a4_param_file.GetParamValue(41)
                    Case 6
                        tmp_para.param_value = a4_param_file.GetParamValue(42)
                    Case 7
                        Dim A4Pr23 As Integer

                        A4Pr23 = a4_param_file.GetParamValue(35)

                        ' Parameter 35 at 0 gives 5000; at 1 or 2 the value comes from
                        ' Convert_Adaptation_frequency; any other value keeps the default.
                        If A4Pr23 = 0 Then
                            tmp_para.param_value = 5000
                        ElseIf A4Pr23 = 1 Or A4Pr23 = 2 Then
                            Dim A4Pr2F As Integer
                            Dim A4Pr22 As Integer

                            A4Pr2F = a4_param_file.GetParamValue(47)

                            A4Pr22 = a4_param_file.GetParamValue(34)

                            tmp_para.param_value = Convert_Adaptation_frequency(A4Pr2F, A4Pr22)
                        End If

                    Case 13
                        Select Case a4_param_file.GetParamValue(36)
                            Case 0
                                tmp_para.param_value = 0
                            Case 1
                                tmp_para.param_value = 1
                            Case 2
                                tmp_para.param_value = 3
                        End Select
                    Case 14
                        Dim A4Pr2B As Integer

                        A4Pr2B = a4_param_file.GetParamValue(43)
                        ' Values below 100 become 0 without a flag; for example 99 gives 0 and 100
                        ' gives 100.
                        tmp_para.param_value = 0

                        If A4Pr2B >= 100 Then
                            tmp_para.param_value = A4Pr2B
                        End If


                    Case 15
                        Dim A4Pr2C As Integer

                        A4Pr2C = a4_param_file.GetParamValue(44)
                        tmp_para.param_value = A4Pr2C
                        ' Negative values are raised to 0 and flagged; others are copied.
                        If A4Pr2C < 0 Then
                            tmp_para.param_value = 0
                            tmp_para.param_difference = True
                        End If
                    Case 16
                        Dim A4Pr2D As Integer

                        A4Pr2D = a4_param_file.GetParamValue(45)
                        tmp_para.param_value = 0

                        If A4Pr2D >= 100 Then
                            tmp_para.param_value = A4Pr2D
                        End If

                    Case 17
                        Dim A4Pr2E As Integer

                        A4Pr2E = a4_param_file.GetParamValue(46)
                        tmp_para.param_value = A4Pr2E
                        If A4Pr2E < 0 Then
                            tmp_para.param_value = 0
                            tmp_para.param_difference = True
                        End If

                    Case 22
                        Dim A4pr4C As Integer

                        A4pr4C = a4_param_file.GetParamValue(76)
                        ' A parameter value outside 0..7 throws IndexOutOfRangeException before
                        ' assignment, so the catch leaves the default value and flags the entry.
                        ' Any nonzero index is flagged as well.
                        tmp_para.param_value = smooth_num(A4pr4C)
                        If A4pr4C <> 0 Then
                            tmp_para.param_difference = True
                        End If
                    Case 23
                        Dim A4pr4D As Integer


                        A4pr4D = a4_param_file.GetParamValue(77)
                        ' Same 1.666 scaling as classification 1, flagged whenever the source is
                        ' nonzero.
                        tmp_para.param_value = Math.Round(A4pr4D * 1.666, MidpointRounding.AwayFromZero)

                        If A4pr4D <> 0 Then
                            tmp_para.param_difference = True
                        End If

                End Select
            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next

    End Sub
    ''' <summary>
    ''' Same loop shape as convert_classification0; most indexes copy one A4 parameter unchanged.
    ''' </summary>
    Private Sub convert_classification3(a4_param_file As A4ParamFile, ByRef max_index As Integer)
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(3)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 3
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(3, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                Select Case param_index
                    Case 0
                        tmp_para.param_value = a4_param_file.GetParamValue(5)
                    Case 1
                        tmp_para.param_value = 0
                        ' Index 1 and index 15 both read A4 parameter 6: a value of 2 sets index 1
                        ' to 1, a value of 1 sets index 15 to 1, and any other value leaves both
                        ' at 0.
                        If a4_param_file.GetParamValue(6) = 2 Then
                            tmp_para.param_value = 1
                        End If
                    Case 2
                        tmp_para.param_value = a4_param_file.GetParamValue(80)
                    Case 3
                        tmp_para.param_value = a4_param_file.GetParamValue(81)
                    Case 4
                        tmp_para.param_value = a4_param_file.GetParamValue(83)
                    Case 5
                        tmp_para.param_value = a4_param_file.GetParamValue(84)
                    Case 6
                        tmp_para.param_value = a4_param_file.GetParamValue(85)
                    Case 7
                        tmp_para.param_value = a4_param_file.GetParamValue(86)
                    Case 8
                        tmp_para.param_value = a4_param_file.GetParamValue(116)
                    Case 9
                        tmp_para.param_value = a4_param_file.GetParamValue(117)
                    Case 10
                        tmp_para.param_value = a4_param_file.GetParamValue(118)
                    Case 11
                        tmp_para.param_value = a4_param_file.GetParamValue(119)
                    Case 12
                        tmp_para.param_value = a4_param_file.GetParamValue(88)
                    Case 13
                        tmp_para.param_value = a4_param_file.GetParamValue(89)
                    Case 14
                        tmp_para.param_value = a4_param_file.GetParamValue(90)
                    Case 15
                        tmp_para.param_value = 0
                        If a4_param_file.GetParamValue(6) = 1 Then
                            tmp_para.param_value = 1
                        End If
                    Case 17
                        tmp_para.param_value = a4_param_file.GetParamValue(91)
                    Case 19
                        tmp_para.param_value = a4_param_file.GetParamValue(92)
                    Case 20
                        tmp_para.param_value = a4_param_file.GetParamValue(93)
                    Case 21
                        ' Reads the same A4 parameter 86 as index 7.
                        tmp_para.param_value = a4_param_file.GetParamValue(86)
                    Case 24
                        ' Uses the scale fraction from convert_electronic_gear unless it is -1, in
                        ' which case the default stays; flagged either way.
                        If m_scale_numerator >= 0 Then
                            tmp_para.param_value = m_scale_numerator
                        End If
                        tmp_para.param_difference = True
                    Case 25
                        If m_scale_denominator >= 0 Then
                            tmp_para.param_value = m_scale_denominator
                        End If
                        tmp_para.param_difference = True
                    Case 26
                        tmp_para.param_value = a4_param_file.GetParamValue(124)
                    Case 28
                        Dim A4Pr48, A4Pr4C As Integer
                        Dim A4Pr4E As Integer
                        Dim A4Pr7b As Integer

                        A4Pr48 = a4_param_file.GetParamValue(72)
                        A4Pr4C = a4_param_file.GetParamValue(74)

                        A4Pr4E = a4_param_file.GetParamValue(75)

                        ' Same gear calculation as classification 0 index 14, but starting from
                        ' parameter 123 multiplied by 16 rather than parameter 112 by 256.
                        A4Pr7b = a4_param_file.GetParamValue(123) * 16

                        Call Calc_Electronic_Gear(A4Pr48 << A4Pr4C, A4Pr4E, A4Pr7b, &H8000000)

                        tmp_para.param_value = A4Pr7b
                        tmp_para.param_difference = True

                End Select
            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next

    End Sub
    ''' <summary>
    ''' Same loop shape as convert_classification0. The arrays are lookup tables indexed by A4
    ''' parameter values: the two rate and two point arrays have 9 entries read with parameters 9
    ''' and 10, A4_0208_ratio and A4_0208_time have 10 read with parameter 7, and the two
    ''' A4_020D_time arrays have 13 read with parameter 8. A value past the end throws, and the
    ''' catch keeps the default and flags the entry.
    ''' </summary>
    Private Sub convert_classification4(a4_param_file As A4ParamFile, ByRef max_index As Integer)

        '使用率
        Dim A4_020E_rate() As Integer = New Integer(8) {&H60606, &H70707, &H90909, &H90909, &H90909, &H90909, &H90909, &H90909, &H80808}
        Dim A4_020F_rate() As Integer = New Integer(8) {&H60606, &H70707, &HA0A0A, &HA0A0A, &HA0A0A, &HA0A0A, &HA0A0A, &HA0A0A, &H80808}
        '判定頻度
        Dim A4_0208_point() As Integer = New Integer(8) {0, 0, 0, 2, 1, 3, 4, 9, 0}
        Dim A4_020D_point() As Integer = New Integer(8) {0, 0, 0, 2, 1, 3, 4, 9, 0}
        '配分
        Dim A4_0208_ratio() As Integer = New Integer(9) {0, 0, 0, 0, 0, 2, 2, 2, 2, 2}
        '高速
        Dim A4_0208_time() As Integer = New Integer(9) {8, 31, 125, 500, 2000, 8, 31, 125, 500, 2000}
        '低速
        Dim A4_020D_time() As Integer = New Integer(12) {4, 6, 6, 6, 6, 6, 7, 7, 7, 7, 7, 4, 4}
        Dim A4_020D_time_radio() As Integer = New Integer(12) {33, 10, 42, 167, 667, 2667, 10, 42, 167, 667, 2667, 67, 133}

        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(4)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 4
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(4, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                Select Case param_index
                    ' Index 14 reads parameter 10 into A4_020F_rate while index 15 reads parameter
                    ' 9 into A4_020E_rate; indexes 40 and 41 use the same two parameters for the
                    ' point tables.
                    Case 14
                        Dim A4_rate As Integer

                        A4_rate = a4_param_file.GetParamValue(10)
                        tmp_para.param_value = A4_020F_rate(A4_rate)
                    Case 15
                        Dim A4_rate As Integer

                        A4_rate = a4_param_file.GetParamValue(9)
                        tmp_para.param_value = A4_020E_rate(A4_rate)
                    Case 16
                        Dim A4_time_radio As Integer

                        A4_time_radio = a4_param_file.GetParamValue(7)
                        ' Indexes 16 and 17 read parameter 7 into two parallel tables, and 18 and
                        ' 19 read parameter 8 into two; each is always flagged.
                        tmp_para.param_value = A4_0208_ratio(A4_time_radio)
                        tmp_para.param_difference = True
                    Case 17
                        Dim A4_time_radio As Integer

                        A4_time_radio = a4_param_file.GetParamValue(7)
                        tmp_para.param_value = A4_0208_time(A4_time_radio)
                        tmp_para.param_difference = True

                    Case 18
                        Dim A4_time_radio As Integer

                        A4_time_radio = a4_param_file.GetParamValue(8)
                        tmp_para.param_value = A4_020D_time(A4_time_radio)
                        tmp_para.param_difference = True

                    Case 19
                        Dim A4_time_radio As Integer

                        A4_time_radio = a4_param_file.GetParamValue(8)
                        tmp_para.param_value = A4_020D_time_radio(A4_time_radio)
                        tmp_para.param_difference = True

                    Case 22
                        Dim A4_pr7C As Integer

                        A4_pr7C = a4_param_file.GetParamValue(82)
                        tmp_para.param_value = A4_pr7C
                    Case 23
                        Dim A4_pr7C As Integer

                        A4_pr7C = a4_param_file.GetParamValue(87)
                        tmp_para.param_value = A4_pr7C
                    Case 24
                        Dim A4_pr7C As Integer

                        A4_pr7C = a4_param_file.GetParamValue(113)
                        tmp_para.param_value = A4_pr7C
                    Case 31
                        Dim A4_gear1ratio As Integer
                        Dim A4_gear2ratio As Integer
                        Dim A4_encoder As Integer
                        A4_gear1ratio = a4_param_file.GetParamValue(72)
                        ' The shift count from parameter 74 uses the same masking as the other
                        ' gear shifts before the encoder value is rescaled.
                        A4_gear1ratio <<= a4_param_file.GetParamValue(74)

                        A4_gear2ratio = a4_param_file.GetParamValue(75)

                        A4_encoder = a4_param_file.GetParamValue(96)

                        ' Scales parameter 96 by 75 over (72 << 74), caps it at &H40000, and
                        ' always flags it; a zero denominator leaves parameter 96 unchanged.
                        Call Calc_Electronic_Gear(A4_gear1ratio, A4_gear2ratio, A4_encoder,
                                                  &H40000)
                        tmp_para.param_value = A4_encoder
                        tmp_para.param_difference = True

                    Case 32
                        Dim A4_zlev1 As Integer

                        A4_zlev1 = a4_param_file.GetParamValue(99)
                        tmp_para.param_value = A4_zlev1
                    Case 34
                        Dim A4_zlev3 As Integer

                        ' Indexes 34 and 35 both copy A4 parameter 97.
                        A4_zlev3 = a4_param_file.GetParamValue(97)
                        tmp_para.param_value = A4_zlev3
                    Case 35
                        Dim A4_zlev3 As Integer

                        A4_zlev3 = a4_param_file.GetParamValue(97)
                        tmp_para.param_value = A4_zlev3
                    Case 36
                        Dim A4_zlev3 As Integer

                        A4_zlev3 = a4_param_file.GetParamValue(98)
                        tmp_para.param_value = A4_zlev3
                    Case 37
                        Dim A4_zlev3 As Integer

                        A4_zlev3 = a4_param_file.GetParamValue(106)
                        tmp_para.param_value = A4_zlev3
                    Case 38
                        Dim A4_zlev3 As Integer

                        A4_zlev3 = a4_param_file.GetParamValue(107)
                        tmp_para.param_value = A4_zlev3
                    Case 40
                        Dim A4_rate As Integer

                        A4_rate = a4_param_file.GetParamValue(9)
                        tmp_para.param_value = A4_0208_point(A4_rate)
                    Case 41
                        Dim A4_rate As Integer

                        A4_rate = a4_param_file.GetParamValue(10)
                        tmp_para.param_value = A4_020D_point(A4_rate)

                End Select
            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next

    End Sub
    ''' <summary>
    ''' Same loop shape as convert_classification0. A5_Pr1D has 18 entries, indexed by A4 parameter
    ''' 1 at index 28; a value outside 0..17 throws and is caught.
    ''' </summary>
    Private Sub convert_classification5(a4_param_file As A4ParamFile, ByRef max_index As Integer)
        Dim A5_Pr1D As Integer() = New Integer() {&H18, &H1, &H4, &H9, &HA, &HC, &H1C, &HD, &HE, &HF,
          &H10, &H5, &H6, &H19, &H8, &H20, &HB, &H11}
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(5)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 5
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(5, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                Select Case param_index
                    Case 0
                        ' Mirrors classification 0 index 9 for the second gear numerator: mode 6
                        ' uses parameter 73 shifted by 74, or m_a4_resolution when it is zero;
                        ' other modes use m_gear2_numerator unless it is -1.
                        If a4_param_file.GetParamValue(2) = 6 Then
                            Dim A4Pr49 As Integer

                            A4Pr49 = a4_param_file.GetParamValue(73)
                            If A4Pr49 = 0 Then
                                tmp_para.param_value = m_a4_resolution
                            Else
                                tmp_para.param_value = A4Pr49 << a4_param_file.GetParamValue(74)
                            End If
                        Else
                            If m_gear2_numerator >= 0 Then
                                tmp_para.param_value = m_gear2_numerator
                            End If
                        End If
                        tmp_para.param_difference = True
                    Case 3
                        ' Mirrors classification 0 index 11 for the output denominator: mode 6
                        ' with parameter 70 at 2 or more copies parameter 69, using 1 when it is
                        ' zero; otherwise m_out_denominator is used unless it is -1.
                        If a4_param_file.GetParamValue(2) = 6 And a4_param_file.GetParamValue(70) >= 2 Then
                            Dim A4Pr45 As Integer

                            A4Pr45 = a4_param_file.GetParamValue(69)
                            If A4Pr45 = 0 Then
                                tmp_para.param_value = 1
                            Else
                                tmp_para.param_value = A4Pr45
                            End If
                        Else
                            If m_out_denominator >= 0 Then
                                tmp_para.param_value = m_out_denominator
                            End If
                        End If
                        tmp_para.param_difference = True
                    Case 4
                        tmp_para.param_value = a4_param_file.GetParamValue(4)
                    Case 5
                        tmp_para.param_value = a4_param_file.GetParamValue(102)
                    Case 6
                        tmp_para.param_value = a4_param_file.GetParamValue(105)
                    Case 7
                        tmp_para.param_value = a4_param_file.GetParamValue(103)
                    Case 8
                        tmp_para.param_value = a4_param_file.GetParamValue(101)
                    Case 9
                        ' The A4 value is doubled, for example 40 becomes 80.
                        tmp_para.param_value = a4_param_file.GetParamValue(109) * 2
                    Case 10
                        tmp_para.param_value = a4_param_file.GetParamValue(104)
                    Case 11
                        tmp_para.param_value = a4_param_file.GetParamValue(110)
                    Case 12
                        tmp_para.param_value = a4_param_file.GetParamValue(114)
                    Case 13
                        tmp_para.param_value = a4_param_file.GetParamValue(115)
                    Case 14
                        tmp_para.param_value = a4_param_file.GetParamValue(38)
                    Case 17
                        ' Mapping of A4 parameter 78: 0 to 1, 1 to 3, 2 to 0; other values keep
                        ' the default.
                        Select Case a4_param_file.GetParamValue(78)
                            Case 0
                                tmp_para.param_value = 1
                            Case 1
                                tmp_para.param_value = 3
                            Case 2
                                tmp_para.param_value = 0
                        End Select
                    Case 18
                        tmp_para.param_value = a4_param_file.GetParamValue(67)
                    Case 21
                        tmp_para.param_value = a4_param_file.GetParamValue(3)
                    Case 22
                        tmp_para.param_value = a4_param_file.GetParamValue(95)
                    Case 28
                        Dim A4Pr01 As Integer

                        A4Pr01 = a4_param_file.GetParamValue(1)

                        tmp_para.param_value = A5_Pr1D(A4Pr01)
                    Case 29
                        tmp_para.param_value = a4_param_file.GetParamValue(12)
                    Case 30
                        tmp_para.param_value = a4_param_file.GetParamValue(13)
                    Case 31
                        tmp_para.param_value = a4_param_file.GetParamValue(0)
                    Case 35
                        tmp_para.param_value = a4_param_file.GetParamValue(14)
                End Select
            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next
    End Sub

    ''' <summary>
    ''' Same loop shape as convert_classification0, with only four indexes overridden.
    ''' </summary>
    Private Sub convert_classification6(a4_param_file As A4ParamFile, ByRef max_index As Integer)
        Dim tmp_para As New A5Param
        Dim last_param_index As Integer

        last_param_index = My.Application.m_a5_def_file.get_classification_para_nomax(6)
        If last_param_index < 0 Then
            Exit Sub
        End If

        tmp_para.classification_no = 6
        For param_index As Integer = 0 To last_param_index
            Dim tmp_val As Integer = 0
            Dim tmp_name As String = Nothing
            Dim user_para_max As Integer

            user_para_max = My.Application.m_a5_def_file.GetDefValue(6, param_index, tmp_val, tmp_name)

            If user_para_max > max_index Then
                max_index = user_para_max
            End If

            tmp_para.param_no = param_index
            tmp_para.param_name = tmp_name
            tmp_para.param_difference = False
            tmp_para.param_value = tmp_val
            Try
                Select Case param_index
                    Case 4
                        tmp_para.param_value = a4_param_file.GetParamValue(61)
                    Case 10
                        tmp_para.param_value = 0
                        ' Only a value of exactly 1 in parameter 39 gives 1; any other value gives
                        ' 0.
                        If a4_param_file.GetParamValue(39) = 1 Then
                            tmp_para.param_value = 1
                        End If
                    Case 21
                        tmp_para.param_value = a4_param_file.GetParamValue(71)
                    Case 31
                        ' Parameter 33 values 2, 3, 5 and 6 give 2 and every other value gives 1;
                        ' always flagged.
                        Select Case a4_param_file.GetParamValue(33)
                            Case 2, 3, 5, 6
                                tmp_para.param_value = 2
                            Case Else
                                tmp_para.param_value = 1
                        End Select
                        tmp_para.param_difference = True
                End Select

            Catch ex As Exception
                MsgBox(My.Resources.Header_Class & CStr(tmp_para.classification_no) & " " & My.Resources.Header_No & CStr(param_index) & vbCrLf &
                       ex.Message)
                tmp_para.param_difference = True
            End Try

            m_param_list.Add(tmp_para)
        Next
    End Sub

    ''' <summary>
    ''' Copies the definition entries after the last index the converters reported, with their
    ''' stored value and name and no flag. Example: a definition list of 200 entries with
    ''' last_user_param 149 copies entries 150 to 199. If last_user_param is at or past the end,
    ''' nothing is copied.
    ''' </summary>
    Private Sub convert_classification_system(last_user_param As Integer)
        Dim tmp_para As New A5Param

        For para_index = last_user_param + 1 To My.Application.m_a5_def_file.m_A5def_list.Count - 1
            tmp_para.classification_no = My.Application.m_a5_def_file.m_A5def_list(para_index).classification_no
            tmp_para.param_no = My.Application.m_a5_def_file.m_A5def_list(para_index).param_no
            tmp_para.param_value = My.Application.m_a5_def_file.m_A5def_list(para_index).param_value
            tmp_para.param_name = My.Application.m_a5_def_file.m_A5def_list(para_index).param_name
            tmp_para.param_difference = False

            m_param_list.Add(tmp_para)
        Next
    End Sub
    ''' <summary>
    ''' Rescales val by A4denominator over A4numerator, rounding half away from zero and capping at
    ''' max. Example: val 1000, numerator 5000, denominator 10000 gives 2000. The multiplication is
    ''' done in Long so it cannot overflow Integer first.
    ''' </summary>
    Private Sub Calc_Electronic_Gear(A4numerator As Integer, A4denominator As Integer, ByRef val As Integer, max As Integer)
        Dim calc_val_1 As Long
        Dim calc_val_2 As Decimal

        calc_val_1 = CLng(val) * CLng(A4denominator)
        If A4numerator = 0 Then
            ' A zero numerator means no gear, so the encoder resolution is used as divisor; if
            ' that is also zero the Decimal division raises DivideByZeroException, which the
            ' calling converter catches.
            calc_val_2 = calc_val_1 / CDec(m_a4_resolution)
        ElseIf A4denominator = 0 Then
            ' A zero denominator with a nonzero numerator leaves val exactly as passed in.
            Exit Sub
        Else
            calc_val_2 = calc_val_1 / CDec(A4numerator)
        End If
        calc_val_2 = Math.Round(calc_val_2, MidpointRounding.AwayFromZero)

        ' Only the upper limit is enforced; negative results are stored as computed.
        If calc_val_2 > max Then
            val = max
        Else
            val = CInt(calc_val_2)
        End If
    End Sub
    ''' <summary>
    ''' Returns 5000 unless Pr2F selects a positive table entry and Pr22 stays below the limit for
    ''' its band. The table has 65 entries for Pr2F 0 to 64; entries 0 to 4 and 60 to 64 are -1, so
    ''' only 5 to 59 can yield a table value.
    ''' </summary>
    Private Function Convert_Adaptation_frequency(Pr2F As Integer, Pr22 As Integer) As Integer
        Dim result As Integer

        result = 5000

        Dim param_table() As Integer = New Integer() {-1, -1, -1, -1, -1, 1482, 1426, 1372, 1319, 1269,
            1221, 1174, 1130, 1087, 1045, 1005, 967, 930,
            895, 861, 828, 796, 766, 737, 709, 682,
            656, 631, 607, 584, 562, 540, 520, 500,
            481, 462, 445, 428, 412, 396, 381, 366,
            352, 339, 326, 314, 302, 290, 279, 269,
            258, 248, 239, 230, 221, 213, 205, 197,
            189, 182, -1, -1, -1, -1, -1}

        ' Keeps the lookup inside the table so out-of-range inputs give 5000 instead of an index
        ' exception.
        If Pr2F < 0 Or Pr2F > 64 Then
            Return result
        End If

        Dim tmp_val As Integer = param_table(Pr2F)

        ' The -1 entries at both ends send those Pr2F values to the 5000 result.
        If tmp_val <= 0 Then
            Return result
        End If

        ' Higher Pr2F bands allow a smaller Pr22: 49 to 53 need Pr22 below 15, 54 to 58 below 14,
        ' and 59 below 13. Example: Pr2F 59 with Pr22 12 returns 182, with 13 returns 5000; Pr2F 5
        ' returns 1482 whatever Pr22 is.
        Select Case Pr2F
            Case 49 To 53
                If Pr22 >= 15 Then
                    Return result
                End If
            Case 54 To 58
                If Pr22 >= 14 Then
                    Return result
                End If
            Case 59
                If Pr22 >= 13 Then
                    Return result
                End If
        End Select

        result = tmp_val
        Return result

    End Function
    ''' <summary>
    ''' Euclid's algorithm on Long values; x and y are ByVal, so the caller's values are not
    ''' changed. Example: 12 and 8 give 12 Mod 8 = 4, then 8 Mod 4 = 0, so 4. Either input zero
    ''' returns 0, which the callers then divide by.
    ''' </summary>
    Private Function SearchGCD(x As Long, y As Long) As Long
        Dim ret_val As Long
        Dim tmp_val As Long

        If x = 0 Or y = 0 Then
            ret_val = 0
        Else
            Do
                tmp_val = x Mod y
                If tmp_val = 0 Then
                    ret_val = y
                    Exit Do
                End If

                x = y
                y = tmp_val
            Loop
        End If

        Return ret_val

    End Function

    ''' <summary>
    ''' Applies the resolution ratio to one fraction and fits it within the limits, returning the
    ''' divisor used (1 when nothing was scaled). Traced example with ratio 2/1, numerator 300001,
    ''' denominator 50000, both limits 262144: products 600002 and 100000, gcd 2 gives 300001/50000;
    ''' one loop pass multiplies the divisor by 2 to 4, giving 150001/25000 and returning 4.
    ''' </summary>
    Private Function Calc_Reso_divide(ByRef numerator As Integer, max_numerator As Integer, ByRef denominator As Integer, max_denominator As Integer) As Long
        Dim tmp_numerator As Long
        Dim tmp_denominator As Long
        Dim gcd As Long
        Dim calc_numerator As Decimal
        Dim calc_denominator As Decimal

        Calc_Reso_divide = 1
        ' Equal ratio parts, including both 0 before SetResolution, and a zero numerator leave
        ' both values unchanged and return 1.
        If m_reso_numerator = m_reso_denominator Then
            Exit Function
        ElseIf numerator = 0 Then
            Exit Function
        End If

        tmp_numerator = CLng(numerator) * CLng(m_reso_numerator)

        tmp_denominator = CLng(denominator) * CLng(m_reso_denominator)

        ' When the scaled values already fit they are stored as is, without reducing by a common
        ' divisor.
        If tmp_numerator <= max_numerator And tmp_denominator <= max_denominator Then
            numerator = CInt(tmp_numerator)
            denominator = CInt(tmp_denominator)
            Exit Function
        End If

        ' A zero denominator here makes SearchGCD return 0 and the Long integer division raise
        ' DivideByZeroException, which convert_electronic_gear catches and turns into -1 values.
        gcd = SearchGCD(tmp_numerator, tmp_denominator)
        calc_numerator = tmp_numerator \ gcd
        calc_denominator = tmp_denominator \ gcd

        ' Each pass multiplies the divisor by the larger of the two ceiling ratios, then
        ' recomputes both parts from the unreduced products with half-away-from-zero rounding, so
        ' precision is traded for range; rounding up can leave a part over its limit and cause
        ' another pass.
        Do While calc_numerator > max_numerator Or calc_denominator > max_denominator
            Dim tmp_calc_numerator As Decimal
            Dim tmp_calc_denominator As Decimal

            tmp_calc_numerator = Math.Ceiling(calc_numerator / max_numerator)
            tmp_calc_denominator = Math.Ceiling(calc_denominator / max_denominator)
            If tmp_calc_numerator >= tmp_calc_denominator Then
                gcd *= CLng(tmp_calc_numerator)
            Else
                gcd *= CLng(tmp_calc_denominator)
            End If

            calc_numerator = Math.Round(CDec(tmp_numerator) / CDec(gcd), MidpointRounding.AwayFromZero)
            calc_denominator = Math.Round(CDec(tmp_denominator) / CDec(gcd), MidpointRounding.AwayFromZero)
        Loop

        ' The fitted parts are written back through ByRef, and the total divisor is returned.
        numerator = CInt(calc_numerator)
        denominator = CInt(calc_denominator)
        Calc_Reso_divide = gcd

    End Function
    ''' <summary>
    ''' Three-part variant for two numerators sharing one denominator and one numerator limit.
    ''' Example with ratio 4/1, numerators 300000000 and 100000000, denominator 10000, limit
    ''' 1073741824: products 1200000000, 400000000 and 10000 exceed the limit; the common divisor
    ''' 10000 gives 120000, 40000 and 1, returned as 10000.
    ''' </summary>
    Private Function Calc_Reso_divide(ByRef numerator1 As Integer, ByRef numerator2 As Integer, max_numerator As Integer, ByRef denominator As Integer, max_denominator As Integer) As Long
        Dim tmp_numerator1 As Long
        Dim tmp_numerator2 As Long
        Dim tmp_denominator As Long
        Dim gcd As Long
        Dim calc_numerator1 As Decimal
        Dim calc_numerator2 As Decimal
        Dim calc_denominator As Decimal

        Calc_Reso_divide = 1

        ' When one numerator is zero the other is handled by the two-part overload, which also
        ' returns unchanged when the second is zero too; the zero numerator itself is left as is.
        If numerator1 = 0 Then
            Calc_Reso_divide = Calc_Reso_divide(numerator2, max_numerator, denominator, max_denominator)
            Exit Function
        ElseIf numerator2 = 0 Then
            Calc_Reso_divide = Calc_Reso_divide(numerator1, max_numerator, denominator, max_denominator)
            Exit Function
        End If

        ' Equal ratio parts leave all three values unchanged.
        If m_reso_numerator = m_reso_denominator Then
            Exit Function
        End If

        tmp_numerator1 = CLng(numerator1) * CLng(m_reso_numerator)

        tmp_numerator2 = CLng(numerator2) * CLng(m_reso_numerator)

        tmp_denominator = CLng(denominator) * CLng(m_reso_denominator)

        If tmp_numerator1 <= max_numerator And tmp_numerator2 <= max_numerator And tmp_denominator <= max_denominator Then
            numerator1 = CInt(tmp_numerator1)
            numerator2 = CInt(tmp_numerator2)
            denominator = CInt(tmp_denominator)
            Exit Function
        End If

        ' The divisor is reduced so it divides all three products: the gcd of each numerator with
        ' the denominator, then the gcd of those two when they differ.
        gcd = SearchGCD(tmp_numerator1, tmp_denominator)
        Dim gcd_2 As Long = SearchGCD(tmp_numerator2, tmp_denominator)
        If gcd <> gcd_2 Then
            gcd = SearchGCD(gcd, gcd_2)
        End If

        calc_numerator1 = tmp_numerator1 \ gcd
        calc_numerator2 = tmp_numerator2 \ gcd
        calc_denominator = tmp_denominator \ gcd

        ' As in the two-part overload, each pass multiplies the divisor by the largest of the
        ' three ceiling ratios, then recomputes all three from the unreduced products with
        ' rounding, keeping the two numerators in the same proportion.
        Do While calc_numerator1 > max_numerator Or calc_numerator2 > max_numerator Or calc_denominator > max_denominator
            Dim tmp_calc_numerator1 As Decimal
            Dim tmp_calc_numerator2 As Decimal
            Dim tmp_calc_denominator As Decimal

            tmp_calc_numerator1 = Math.Ceiling(calc_numerator1 / max_numerator)
            tmp_calc_numerator2 = Math.Ceiling(calc_numerator2 / max_numerator)
            tmp_calc_denominator = Math.Ceiling(calc_denominator / max_denominator)
            If tmp_calc_numerator1 >= tmp_calc_numerator2 Then
                If tmp_calc_numerator1 >= tmp_calc_denominator Then
                    gcd *= CLng(tmp_calc_numerator1)
                Else
                    gcd *= CLng(tmp_calc_denominator)
                End If
            Else
                If tmp_calc_numerator2 >= tmp_calc_denominator Then
                    gcd *= CLng(tmp_calc_numerator2)
                Else
                    gcd *= CLng(tmp_calc_denominator)
                End If
            End If

            calc_numerator1 = Math.Round(CDec(tmp_numerator1) / CDec(gcd), MidpointRounding.AwayFromZero)
            calc_numerator2 = Math.Round(CDec(tmp_numerator2) / CDec(gcd), MidpointRounding.AwayFromZero)
            calc_denominator = Math.Round(CDec(tmp_denominator) / CDec(gcd), MidpointRounding.AwayFromZero)
        Loop

        numerator1 = CInt(calc_numerator1)
        numerator2 = CInt(calc_numerator2)
        denominator = CInt(calc_denominator)
        Calc_Reso_divide = gcd

    End Function

    ''' <summary>
    ''' Multiplies val by the resolution ratio in Decimal, rounds half away from zero and caps at
    ''' max. Example with ratio 2/1 and max 20000: 3000 becomes 6000, 15000 becomes 20000. Equal
    ''' ratio parts leave val unchanged.
    ''' </summary>
    Private Sub Calc_Reso_ratio(ByRef val As Integer, max As Integer)
        Dim calc_val As Decimal

        If m_reso_numerator = m_reso_denominator Then
            Exit Sub
        End If

        calc_val = CDec(CLng(val) * CLng(m_reso_numerator)) / CDec(m_reso_denominator)
        calc_val = Math.Round(calc_val, MidpointRounding.AwayFromZero)

        If calc_val > max Then
            val = max
        Else
            val = CInt(calc_val)
        End If

    End Sub
    ''' <summary>
    ''' Class number read by check_class_match, which List.FindIndex and FindLastIndex call as their
    ''' predicate; both public methods below set it immediately before searching.
    ''' </summary>
    Private m_target_class_no As Integer

    Private Function check_class_match(tmp_para As A5Param) As Boolean

        If tmp_para.classification_no = m_target_class_no Then
            Return True
        End If

        Return False

    End Function


    ''' <summary>
    ''' Returns the param_no of the last entry in the class, not a count; for example a class
    ''' numbered 0 to 23 returns 23. Returns -1 when the class has no entries.
    ''' </summary>
    Public Function get_classification_para_nomax(class_no As Integer) As Integer
        Dim max_index As Integer
        Dim ret_val As Integer

        m_target_class_no = class_no
        max_index = m_param_list.FindLastIndex(AddressOf check_class_match)
        If max_index <> -1 Then
            ret_val = m_param_list(max_index).param_no
        Else
            ret_val = -1
        End If

        Return ret_val

    End Function
    ''' <summary>
    ''' Adds one grid row per list entry from the first to the last entry of the class; this relies
    ''' on the class's entries being adjacent, as the converters append them. The class must have at
    ''' least one entry, since otherwise both indexes are -1 and the list indexer throws. Rows are
    ''' written from index 0 while RowCount grows by one per entry, so the grid should start empty.
    ''' </summary>
    Public Sub set_classification(class_no As Integer, ByRef dsp As DataGridView)
        Dim first_index As Integer
        Dim last_index As Integer
        Dim dsp_index As Integer
        Dim dsp_style_diff As New DataGridViewCellStyle
        Dim dsp_style_same As New DataGridViewCellStyle

        m_target_class_no = class_no
        first_index = m_param_list.FindIndex(AddressOf check_class_match)
        last_index = m_param_list.FindLastIndex(AddressOf check_class_match)

        ' Two style objects shared by all rows of this call: black on yellow for flagged entries,
        ' black on white for the rest.
        dsp_style_diff.ForeColor = Color.Black
        dsp_style_diff.BackColor = Color.Yellow

        dsp_style_same.ForeColor = Color.Black
        dsp_style_same.BackColor = Color.White

        dsp_index = 0
        For func_index As Integer = first_index To last_index
            Dim s_data As String

            s_data = m_param_list(func_index).param_name

            dsp.RowCount += 1
            dsp.Rows(dsp_index).Cells("CtxtNo").Value = m_param_list(func_index).param_no
            ' The first character of the stored name is dropped for display only, so every name
            ' needs at least one character; SaveFile writes the name whole.
            dsp.Rows(dsp_index).Cells("CtxtName").Value = s_data.Substring(1)
            dsp.Rows(dsp_index).Cells("CtxtVal").Value = m_param_list(func_index).param_value
            If m_param_list(func_index).param_difference = True Then
                dsp.Rows(dsp_index).DefaultCellStyle = dsp_style_diff
            Else
                dsp.Rows(dsp_index).DefaultCellStyle = dsp_style_same
            End If

            dsp_index += 1
        Next

    End Sub

End Class
