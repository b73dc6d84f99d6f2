' Writes waveform check conditions to a CSV file, with one variant that includes the model,
' comment, CPU and motor sections and one that starts at the graph version. Both save functions
' set the file version, open the file through FIL_OpenCsv, write each named section through
' FIL_PutCsv in a fixed order, then finish through FIL_CloseCsv. Errors are not raised: On Error
' Resume Next lets the steps run on, and UTY_ErrBox is checked after opening and after closing,
' returning False if it reports a problem. FIL_OpenCsv resets the module-level progress counters
' that CtUpPbar keeps.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text

Namespace Project1
Partial Module DefFil

#Region "Waveform check information save"

    'Waveform check information save (version 5)
    Function FIL_SaveWaveCond(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean

        On Error Resume Next

        Dim sw As StreamWriterEx
        Const PVarMax As Short = 15

        ' The version is set before the file name is checked, so it changes even when nothing is
        ' saved.
        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5

        FIL_SaveWaveCond = False
        ' An empty file name returns False without creating a file.
        If FName = "" Then Exit Function
        sw = FIL_OpenCsv(FName, DispName, PVarMax)
        ' A True result from UTY_ErrBox ends the save here, so the function returns the False set
        ' above.
        If uty.UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Open").ToString) Then Exit Function

        ' The sections are written in this order, which is the order they appear in the file.
        Call FIL_PutCsv(sw, "MODEL", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE COMMENT", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "CPU VER", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "MOTOR MODEL", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE GRAPH VERSION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE GRAPH CONDITION", 0, 0, EncordChange)

        Call FIL_PutCsv(sw, "WAVE REF01 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF02 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF03 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF04 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF05 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF06 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF07 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF08 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF09 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF10 CONDITION", 0, 0, EncordChange)


        Call FIL_CloseCsv(sw)
        ' The second error check comes after closing, so failures while writing or closing make
        ' the function return False.
        If uty.UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Write").ToString) Then Exit Function

        FIL_SaveWaveCond = True

    End Function

    'Waveform check information save (version 5)
    Function FIL_SaveWaveCondUser(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean

        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer5

        On Error Resume Next

        Dim sw As StreamWriterEx
        ' The step count is smaller than in FIL_SaveWaveCond because the first four sections are
        ' not written.
        Const PVarMax As Short = 12

        FIL_SaveWaveCondUser = False
        If FName = "" Then Exit Function
        sw = FIL_OpenCsv(FName, DispName, PVarMax)
        If uty.UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Open").ToString) Then Exit Function

        Call FIL_PutCsv(sw, "WAVE GRAPH VERSION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE GRAPH CONDITION", 0, 0, EncordChange)

        Call FIL_PutCsv(sw, "WAVE REF01 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF02 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF03 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF04 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF05 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF06 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF07 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF08 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF09 CONDITION", 0, 0, EncordChange)
        Call FIL_PutCsv(sw, "WAVE REF10 CONDITION", 0, 0, EncordChange)

        Call FIL_CloseCsv(sw)
        If uty.UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_FIL_SaveWaveCond_Write").ToString) Then Exit Function

        FIL_SaveWaveCondUser = True

    End Function


    Private Function FIL_OpenCsv(ByRef FName As String, ByRef DispName As String, ByRef PVarMax As Short, Optional ByVal pMsg As String = "") As StreamWriterEx

        ' Every header row is padded to this many comma-separated fields.
        Const ColCnt As Integer = 5

        Dim colSts As Integer
        Dim ColData As String()

        Err.Clear()
        On Error Resume Next

        Dim sw As StreamWriterEx
        sw = New StreamWriterEx(FName, False, UnicodeEncoding.GetEncoding(rm.GetString("EncordName").ToString))


        ' If the writer cannot be created, the failure is logged and no header is written. The
        ' caller's UTY_ErrBox check decides whether to stop.
        If Err.Number Then

            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & FName & ".", 1)
            Return sw

        End If

        If pMsg <> "" Then
            Panaterm.UpdStatFix(pMsg)
        Else
            Panaterm.UpdStatFix(rm.GetString("DEFFIL_DEFFIL_FIL_PutDef_FileWrite").ToString & FName)
        End If
        ' This resets the progress counter, sets its maximum to PVarMax and advances it to the
        ' first step.
        CtUpPbar(PVarMax)
        ColData = Split(DispName, ",") 'Column name capacity calculation
        colSts = ColData.Length
        ' The padding fills the row up to ColCnt fields. For example, DispName "A,B" splits into 2
        ' parts, so 3 commas are added, giving "A,B,,,".
        sw.PrintLine(DispName & "".PadRight(ColCnt - colSts, ","c)) 'Model name
        sw.PrintLine("#" & "".PadRight(ColCnt - 1, ","c)) 'CSV comment line (blank)
        ' For en-US and ja-JP the comment line holds the file name from a resource text. For any
        ' other culture it repeats DispName.
        If Globalization.CultureInfo.CurrentCulture.Name = "en-US" Then
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & FName & ")" & "".PadRight(ColCnt - 1, ","c)) 'CSV comment line
        ElseIf Globalization.CultureInfo.CurrentCulture.Name = "ja-JP" Then
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & FName & ")" & "".PadRight(ColCnt - 1, ","c)) 'CSV comment line
        Else

            sw.PrintLine("#" & DispName & "".PadRight(ColCnt - 1, ","c)) 'CSV comment line

        End If
        ' The timestamp uses a fixed pattern with JPNCulture, so its form does not depend on the
        ' user's culture.
        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString & Now.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture) & "".PadRight(ColCnt - 1, ","c)) 'CSV comment line
        sw.PrintLine("#" & "".PadRight(ColCnt - 1, ","c)) 'CSV Comment line (blank)

        Return sw

    End Function

    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, Optional ByVal pMsg As String = "")

        ' The value 5 is passed to CsvFil.FIL_CloseCsv, the file version used by both save
        ' functions.
        CsvFil.FIL_CloseCsv(sw, 5) 'Save file is always version 5
        If pMsg <> "" Then
            Panaterm.UpdStat(pMsg)
        Else
            Panaterm.UpdStat(rm.GetString("FileWritingCompleted").ToString)
        End If
        ' Setting the bar to 1 of 1 shows it as full, whatever count CtUpPbar had reached.
        Panaterm.UpdPbar(1, 1)
    End Sub

    ''' <summary>
    ''' These counters persist between calls, so each call to CtUpPbar continues from the last one
    ''' until a new maximum resets it.
    ''' </summary>
    Private PbarCtr As Short 'ProgressBar Counter
    Private PbarMax As Short 'ProgressBar Maximum

    Private Sub CtUpPbar(Optional ByRef set_max As Short = 0)

        ' A positive set_max starts a new run. With the default of 0 the call only advances the
        ' counter.
        If set_max > 0 Then
            PbarCtr = 0
            PbarMax = set_max
        End If

        ' The counter stops at the maximum. With PbarMax 12, the twelfth call and any later ones
        ' all leave it at 12.
        If PbarCtr < PbarMax Then
            PbarCtr += CShort(1)
        End If

        Panaterm.UpdPbarFix(PbarCtr, PbarMax)

    End Sub
#End Region

End Module
End Namespace
