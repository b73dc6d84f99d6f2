' Writes sections of a CSV export through a StreamWriterEx. FIL_PutCsv prints a separator line,
' then loops over each index from NoFrom to NoTo and uses the section name to pick a writer, which
' prints one or more rows built from shared GLB_ globals. Those globals must be filled before
' export, because the writers only read them. Most writers pad their rows with commas to a fixed
' field count, so rows line up in a spreadsheet.
Option Strict Off
Option Explicit On

Imports System.Text
Namespace Project1
Partial Module DefFil

	''' <summary>
	''' The same Groupe is used for every index in the range. A name with no matching Case writes
	''' nothing for that index, but the DoEvents counter still advances. The comment, CPU, model and
	''' motor writers below ignore i, so a range longer than one index repeats their lines.
	''' </summary>
	Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef Groupe As String, _
                                 ByRef NoFrom As Short, ByRef NoTo As Short, ByRef EncordChange As Boolean)

        ' Short and never initialised, so it starts at zero as the existing loop comment assumes.
        Dim ii As Short
        Dim i As Short

        sw.PrintLine("#----------------------------------------------")


		' ii starts at zero, so GLB_SelretiaDoEvents runs on the 11th pass and then every 11 passes,
		' keeping the form responsive during long exports.
		For i = NoFrom To NoTo
            ii = ii + 1
			If 10 < ii Then
				ii = 0
				GLB_SelretiaDoEvents()
			End If

			Select Case Groupe
                Case "STEP COMMENT"
                    PutCOMMENT_CSV(sw, i, 3)
                Case "FREQ COMMENT"
                    PutCOMMENT_CSV(sw, i, 2)
                Case "PARA COMMENT"
                    PutCOMMENT_CSV(sw, i, 0)
                Case "WAVE COMMENT"
                    PutCOMMENT_CSV(sw, i, 1)
                Case "OBJM COMMENT"
                    PutCOMMENT_CSV(sw, i, 4)
                Case "CPU VER"
                    PutCPUVER_CSV(sw, i)
                Case "MODEL"
                    PutMODEL_CSV(sw, i)
                Case "MOTOR MODEL"
                    PutMOTORMODEL_CSV(sw, i)
                Case "WAVE GRAPH DATA"
                    PutWAVEGRAPHDATAVER5_CSV(sw, i)
                Case "WAVE REF01 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 0)
                Case "WAVE REF02 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 1)
                Case "WAVE REF03 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 2)
                Case "WAVE REF04 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 3)
                Case "WAVE REF05 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 4)
                Case "WAVE REF06 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 5)
                Case "WAVE REF07 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 6)
                Case "WAVE REF08 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 7)
                Case "WAVE REF09 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 8)
                Case "WAVE REF10 GRAPH DATA"
                    '2014.01.30
                    PutWAVEREFGRAPHDATAVER5_CSV(sw, i, 9)
                Case "FREQ GRAPH DATA"
                    PutFREQGRAPHDATA_CSV(sw, i)
                Case "FREQ GRAPH REF"
                    PutFREQGRAPHREF_CSV(sw, i)
                Case "FFT GRAPH DATA"
                    PutFFTGRAPHDATA_CSV(sw, i)
                Case "FFT GRAPH REF"
                    PutFFTGRAPHREF_CSV(sw, i)
                Case "PARA DATA"
                    ' PARA DATA is the only section that receives EncordChange.
                    PutPARADATA_CSV(sw, i, EncordChange)
                Case "WAVE GRAPH CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_CSV(sw, i)
                Case "WAVE REF01 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 0)
                Case "WAVE REF02 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 1)
                Case "WAVE REF03 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 2)
                Case "WAVE REF04 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 3)
                Case "WAVE REF05 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 4)
                Case "WAVE REF06 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 5)
                Case "WAVE REF07 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 6)
                Case "WAVE REF08 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 7)
                Case "WAVE REF09 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 8)
                Case "WAVE REF10 CONDITION"
                    PutWAVEGRAPHCONDITIONVER5_REF_CSV(sw, i, 9)
                Case "WAVE GRAPH STATUS"
                    PutWAVEGRAPHSTATUSVER5_CSV(sw, i)
                Case "WAVE REF01 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 0)
                Case "WAVE REF02 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 1)
                Case "WAVE REF03 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 2)
                Case "WAVE REF04 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 3)
                Case "WAVE REF05 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 4)
                Case "WAVE REF06 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 5)
                Case "WAVE REF07 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 6)
                Case "WAVE REF08 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 7)
                Case "WAVE REF09 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 8)
                Case "WAVE REF10 GRAPH STATUS"
                    PutWAVEREFGRAPHSTATUSVER5_CSV(sw, i, 9)
                Case "FREQ GRAPH CONDITION"
                    PutFREQGRAPHCONDITION_CSV(sw, i)
                Case "FREQ GRAPH VIEW"
                    PutFREQGRAPHVIEW_CSV(sw, i)

                    '2015.04.30
                Case "FREQ GRAPH STAT"
                    PutFREQGRAPHSTAT_CSV(sw, i)
                    '2015.04.30

                    '2016.04.19
                Case "FREQ GRAPH CONDITION V3.5"
                    PutFREQGRAPHCONDITION_V35_CSV(sw, i)
                    '2016.04.19

                Case "OBJECT EXTRACTION"
                    Call Put_OBJECT_CSV(sw, i)

            End Select
		Next i

		' Runs once after the loop, even when NoFrom exceeds NoTo and no rows were written.
		CtUpPbar(0)

	End Sub

    ''' <summary>
    ''' Builds one row: the section label followed by the 20 GLB_Comment entries for row pPVT_Typ,
    ''' joined by commas. Any type outside 0 to 3 returns without writing.
    ''' </summary>
    Private Sub PutCOMMENT_CSV(ByRef sw As StreamWriterEx, ByRef i As Short, ByVal pPVT_Typ As Short)
        Dim WordLen As Integer = 5
        Const ComentCount As Short = 20

        Dim s As String = ""
        Dim ss As String

        Select Case pPVT_Typ
            Case 0
                s = "PARA COMMENT"
            Case 1
                s = "WAVE COMMENT"
            Case 2
                s = "FREQ COMMENT"
            Case 3
                s = "STEP COMMENT"
            Case Else
                Exit Sub
        End Select

        ss = ""
        ' A comma is only added once ss is non-empty, so leading empty comments add no separator.
        ' For example, entries "", "", "x" give just "x".
        For ii As Integer = 0 To ComentCount - 1
            If ss <> "" Then
                ss = ss & ","
            End If
            ss = ss & GLB_Comment(pPVT_Typ, ii)
        Next

        ' With WordLen 5 and 21 label-plus-comment fields, l is 5 - 21 = -16 and is clamped to 0,
        ' so no padding is appended.
        Dim l As Short = WordLen - (ComentCount + 1)
        If l <= 0 Then l = 0

        '-----2013.09.16
        sw.PrintLine(s & "," & ss & "".PadRight(l, CChar(",")))
        '-----2013.09.16

    End Sub

    ''' <summary>
    ''' Writes one CPU VER row with three version slots of two fields each, then a trailing comma.
    ''' That makes eight fields, for example "CPU VER,a,b,,,c,d,".
    ''' </summary>
    Private Sub PutCPUVER_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim sb1 As New StringBuilder

        sb1.Append("CPU VER")
        For ii As Integer = 0 To 2
            '2016.03.25
            If GLB_CpuVer(ii).Active And (Not (GLB_CpuVer(ii).major = 0 And GLB_CpuVer(ii).minor = 0)) Then
                sb1.Append(",")
                sb1.Append(UTY_0xHex2(GLB_CpuVer(ii).major))
                sb1.Append(",")
                sb1.Append(UTY_0xHex2(GLB_CpuVer(ii).minor))
            Else
                sb1.Append(",,")
            End If
        Next
        '-----2013.09.16
        sb1.Append(",")
        sw.PrintLine(sb1.ToString)
        '-----2013.09.16

        '2018.02.22
        If GLB_Model = 26 Then
            Dim sb2 As New StringBuilder
            For ii As Integer = 0 To GLB_CpuVerExtCount
                If GLB_CpuVerExt(ii).Active And Not (GLB_CpuVerExt(ii).Version = "" And GLB_CpuVerExt(ii).Revision = "") Then
                    ' Clearing Length reuses the same builder for each row instead of allocating a
                    ' new one.
                    sb2.Length = 0
                    sb2.Append("CPU VER EXT")
                    sb2.Append(",")
                    ' The index is written as a decimal number, so a reader can match each row to
                    ' its slot. A row for an active slot holds five fields: label, index, version,
                    ' revision and a trailing empty field.
                    sb2.Append(ii)
                    sb2.Append(",")
                    sb2.Append(GLB_CpuVerExt(ii).Version)
                    sb2.Append(",")
                    sb2.Append(GLB_CpuVerExt(ii).Revision)
                    sb2.Append(",")
                    sw.PrintLine(sb2.ToString)
                Else
                    sb2.Length = 0
                    sb2.Append("CPU VER EXT")
                    ' A blank slot keeps the five-field shape ("CPU VER EXT,,,,") but drops the
                    ' index.
                    sb2.Append(",,,,")
                    sw.PrintLine(sb2.ToString)
                End If
            Next
        End If
        '2018.02.22
    End Sub

    Private Sub PutMODEL_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim WordLen As Integer = 5

		' l is 5 - 4 = 1, so one comma follows the serial number. This gives five fields,
		' "MODEL,series,kind,serial,".
		Dim l As Short = WordLen - 4
        ' Checks WordLen - 4 directly instead of l; with WordLen fixed at 5 it never fires.
        If WordLen - 4 <= 0 Then l = 0
        sw.PrintLine("MODEL," & GLB_SeriesMei & "," & GLB_KiSyuMei & "," & GLB_SerialNo & "".PadRight(l, CChar(",")))
    End Sub

    Private Sub PutMOTORMODEL_CSV(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim WordLen As Integer = 5

        ' When the motor model is active, l = 5 - 3 = 2, which gives "MOTOR MODEL,model,serial,,".
        ' When it is inactive, the label is padded with four commas. Both forms have five fields.
        If GLB_MotModel.Active = True Then
            Dim l As Short = WordLen - 3

            sw.PrintLine("MOTOR MODEL" & "," & GLB_MotModel.Model & "," & GLB_MotSerialNo & "".PadRight(l, CChar(",")))
            ' The encoder note starts with "#" and is written only for an active motor model with
            ' a non-empty encoder name. It is padded with four commas to keep five fields.
            If GLB_DefEncName <> "" Then
                sw.PrintLine("#" & GLB_DefEncName & "(" & GLB_DefEncPpr & ")" & "".PadRight(WordLen - 1, CChar(",")))
            End If
        Else
            sw.PrintLine("MOTOR MODEL" & "".PadRight(WordLen - 1, CChar(",")))
        End If

        ' The scale note does not depend on GLB_MotModel.Active, so it can follow either form of
        ' the MOTOR MODEL row. It needs scaling to be enabled and a non-empty scale name.
        If GLB_DefScaleEnabled Then
            If GLB_DefScaleName <> "" Then
                sw.PrintLine("#" & GLB_DefScaleName & "(" & GLB_DefScaleID & ")" & "".PadRight(WordLen - 1, CChar(",")))
            End If
        End If

    End Sub

End Module
End Namespace
