' Loads the trouble-shooting tables from a spreadsheet-style definition file into four global
' arrays: not-rotation factors, life-assessment items, sub-CPU error entries and RTEX
' communication error items. CSV_GetTroubleShootingFactorData walks the file group by group and
' row by row, and hands each ordinary row to LoadGetTrblShoot together with the name of the
' current section. That name decides which array the row is appended to. Each array is paired with
' a count that is -1 while the array is empty, so the reset must run before any row is appended.
' CSV_GetBlockOperationData loads block-operation data through a flag on LoadF, so the file is
' read once per successful load.
Option Strict Off
Option Explicit On

Imports System.Text
Imports MFCFIO8.FileAccess
Imports MFCFIO8.FormatConversion
Imports MFCFIO8.TypeLibrary
Imports libForeign
Imports libFile
Imports libPprm
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports System
Imports Motor.Clonet.Calc
Imports Motor.Clonet
Imports Motor.Melbetec.Glb
Imports Motor.Melbetec.Uty
Namespace Project1
Partial Module CsvFil

    '--------------------------------------------------------------------------------
    '   ’f’fÝŽè‡“®¬Žü‚è—pæ“¾
    '--------------------------------------------------------------------------------
    Private Function CSV_GetTroubleShootingFactorData(ByRef FName As String, _
                                              Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Returns True only when the whole file has been walked without an exception. Every early
        ' Exit Function returns the default False, and the global tables may by then be reset or
        ' only partly filled.
        Dim RtCode As Boolean
        Dim GrDiscernment As String
        ' strEn ends the whole file when it is returned as a group name or read as a first field;
        ' strEn2 ends only the current group.
        Dim strEn As String = "CSV END"
        Dim strEn2 As String = "END"
        Dim Gring As String

        Dim Gr As String
        Dim GetItem() As String
        Dim IJ As Integer
        Dim objFld As Object = Nothing
        RtCode = False
        Try
            ' Cleared first so that the Err.Number checks below react only to errors raised during
            ' this load.
            Err.Clear()
            If Not My.Computer.FileSystem.FileExists(FName) Then
                ' When the given path does not exist, an alternative default path is tried, and
                ' the load stops only if that lookup also fails.
                If Glb0.GLB_ReGetDefFilePath(FName) = False Then
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If

            ' Declared As Object, so every call on the parser is late bound, which Option Strict
            ' Off allows. The Finally block closes and disposes it on every path once it exists.
            objFld = New XlsFieldParser
            With objFld
                If .XLSOpen(FName) = False Then Exit Function
                If .GetSheetNemeList = False Then Exit Function
                If Err.Number <> 0 Then
                    Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
                Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
                Cursor.Current = Cursors.WaitCursor

                ' Set to the single value handled below, so the Select always takes its first
                ' branch.
                GrDiscernment = "Trouble shooting Factor Data"
                If Err.Number <> 0 Then Exit Function
                Select Case GrDiscernment
                    Case "Trouble shooting Factor Data"
                        ' Each table is cut back to one placeholder element and its count is set
                        ' to -1. The first appended row raises the count to 0 and re-initialises
                        ' index 0, so the placeholder never remains as data once a row of that
                        ' kind has been read.
                        ReDim GLB_NotRotationFactor(0)
                        GLB_NotRotationFactor(0).Bangou = -1
                        GLB_NotRotationFactor(0).Koumoku = ""
                        GLB_NotRotationFactor(0).KanrenCtrlMode = ""
                        GLB_NotRotationFactor(0).Naiyou = ""
                        GLB_NotRotationFactor(0).Disp = False
                        GLB_NotRotationFactorCount = -1

                        ReDim GLB_LifeAssessmentInformation(0)
                        GLB_LifeAssessmentInformation(0).Name = ""
                        GLB_LifeAssessmentInformation(0).Size = 0
                        GLB_LifeAssessmentInformation(0).Format = ""
                        GLB_LifeAssessmentInformation(0).Scale = 1
                        GLB_LifeAssessmentInformation(0).Unit = ""
                        GLB_LifeAssessmentInformation(0).HanteiUmu = False
                        GLB_LifeAssessmentInformation(0).ChuuiValue = 0.0
                        GLB_LifeAssessmentInformation(0).KeikokuValue = 0.0
                        GLB_LifeAssessmentInformationCount = -1

                        ReDim GLB_SubCpuErrInfo(0)
                        GLB_SubCpuErrInfo(0).Bangou = -1
                        GLB_SubCpuErrInfo(0).Koumoku = ""
                        GLB_SubCpuErrInfo(0).Disp = False
                        GLB_SubCpuErrInfoCount = -1

                        ReDim GLB_RtexComErrInfo(0)
                        GLB_RtexComErrInfo(0).Name = ""
                        GLB_RtexComErrInfo(0).Size = 0
                        GLB_RtexComErrInfo(0).Format = ""
                        GLB_RtexComErrInfo(0).Scale = 1
                        GLB_RtexComErrInfo(0).Unit = ""
                        GLB_RtexComErrInfo(0).HanteiUmu = False
                        GLB_RtexComErrInfo(0).ChuuiValue = 0.0
                        GLB_RtexComErrInfo(0).KeikokuValue = 0.0
                        GLB_RtexComErrInfoCount = -1

                        ' Gring holds the state between the inner row loop and this group loop. ""
                        ' asks the parser for the next group name, "F" means a section header was
                        ' just read, "E" means a group ended, and "CE" means the end marker was
                        ' found in a row.
                        Gring = ""
                        Do

                            Select Case Gring
                                Case "F"
                                Case "CE"
                                    Exit Do
                                Case Else
                                    ' The loop ends only here, when the group name equals the end
                                    ' marker or Err is set. A row-level "CE" is turned back into
                                    ' "" further down, so the outer "CE" branch is not reached
                                    ' from the inner loop.
                                    GrDiscernment = .GetDataDiscernment()
                                    If Err.Number <> 0 Then Exit Do
                                    If GrDiscernment = strEn Then
                                        '●‚PŒÂ‚Ì‚P‰ñ•ª‚Ì‡“®¬‚Ì‚Ý
                                        Exit Do
                                    End If
                            End Select

                            Call FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GrDiscernment, 1)

                            ' Cleared so that markers from the previous group do not carry into
                            ' the row scan.
                            Gring = ""

                            'Ž²”Ô†
                            Do
                                ' Only the first field is tested against the markers. A row whose
                                ' first field matches none of them is data for the section named
                                ' in GrDiscernment.
                                GetItem = .ReadFields()
                                If GetItem(0) = strEn2 Then Gring = "E" '•s—v‘Î§ 2009/07/28
                                If GetItem(0) = strEn Then Gring = "CE"
                                If GetItem(0) = "NOT ROTATION FACTOR" Then Gring = "F"
                                If GetItem(0) = "LIFE ASSESSMENT" Then Gring = "F"
                                If GetItem(0) = "SUB CPU ERR INFO" Then Gring = "F"
                                If GetItem(0) = "RTEX_COM_ERROR" Then Gring = "F"
                                Select Case Gring
                                    Case "F" '“Ç‚ÝŽæ‚è‰Â
                                        ' The header row becomes the section name. The outer loop
                                        ' then logs it and resumes reading rows without asking the
                                        ' parser for a new group.
                                        GrDiscernment = GetItem(0)
                                        Exit Do
                                    Case "E", "CE"
                                        Exit Do

                                    Case Else
                                        '“Ç‚ÝŽæ‚è
                                        Call LoadGetTrblShoot(GetItem, IJ, GrDiscernment)

                                End Select
                            Loop While Err.Number = 0

                            ' After this the outer loop calls GetDataDiscernment again, and it
                            ' must return the end marker for the load to finish.
                            If Gring = "CE" Then Gring = ""

                        Loop
                        RtCode = True
                    Case Else
                        Exit Function
                End Select
            End With
        Catch ex As Exception
            ' Any exception from the parser or from indexing the row makes the load report
            ' failure, with the tables left as far as they got.
            RtCode = False
        Finally
            If IsNothing(objFld) = False Then
                objFld.Close()
                objFld.Dispose()
            End If
        End Try
        ' Reached after normal completion or a caught exception; the Exit Function paths return
        ' before this line.
        Cursor.Current = Cursors.Default
        Return RtCode
    End Function


    ''' <summary>
    ''' Appends the data in one row to the global table chosen by p_Type and sets i to the number of
    ''' fields in the row, or to 0 if the row is empty or an exception occurs. An unknown p_Type, or
    ''' Write = False, changes no table but still sets i to the field count.
    ''' </summary>
    Private Sub LoadGetTrblShoot(ByRef GetItem() As String, _
                                     ByRef i As Integer, _
                                     ByVal p_Type As String, _
                                        Optional ByRef Write As Boolean = True)
        Dim strWork As String
        Dim J As Integer
        Dim RtCnt As Integer = 0

        Try
            ' Exit Sub still runs the Finally block, so i becomes 0 for an empty row.
            If GetItem.Length <= 0 Then Exit Sub 'ƒ[ƒŒƒR[ƒh”‚ÌŽZo

            Dim LineMax As Integer = GetItem.Length
            If Write Then

                Select Case p_Type
                    Case "NOT ROTATION FACTOR"
                        ' A new record is started only for a numeric first field. Any other row
                        ' continues the last record. If no numbered row has come yet the index is
                        ' -1, the exception is caught below and i becomes 0.
                        If IsNumeric(GetItem(0)) Then
                            GLB_NotRotationFactorCount = GLB_NotRotationFactorCount + 1
                            ReDim Preserve GLB_NotRotationFactor(GLB_NotRotationFactorCount)
                            GLB_NotRotationFactor(GLB_NotRotationFactorCount).Bangou = -1
                            GLB_NotRotationFactor(GLB_NotRotationFactorCount).Koumoku = ""
                            GLB_NotRotationFactor(GLB_NotRotationFactorCount).KanrenCtrlMode = ""
                            GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou = ""
                            GLB_NotRotationFactor(GLB_NotRotationFactorCount).Disp = False
                        End If
                        ' Fields 0 to 2 are only written for numbered rows, and field 3 and any
                        ' later fields build Naiyou. For example "5","Overload","Pos","Check
                        ' load","wiring","" gives Bangou 5 and Naiyou "Check load,wiring",
                        ' stopping at the blank field.
                        For J = 0 To (LineMax - 1)
                            Select Case J
                                Case 0 'Bangou
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_NotRotationFactor(GLB_NotRotationFactorCount).Bangou = CInt(GetItem(J))
                                    End If
                                Case 1 'Koumoku
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_NotRotationFactor(GLB_NotRotationFactorCount).Koumoku = Trim(GetItem(J))
                                    End If
                                Case 2 'Kanren
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_NotRotationFactor(GLB_NotRotationFactorCount).KanrenCtrlMode = Trim(GetItem(J))
                                    End If
                                Case 3 'naiyou
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou = Trim(GetItem(J))
                                    Else
                                        ' On a continuation row, for example "","","","Reduce
                                        ' gain", the text is added on a new line of the previous
                                        ' record's Naiyou.
                                        GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou = GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou + vbNewLine + Trim(GetItem(J))
                                    End If
                                Case Else
                                    ' Extra fields are joined with commas until the first blank
                                    ' one. This holds for continuation rows as well, and those
                                    ' fields are trimmed only on the right.
                                    strWork = RTrim(GetItem(J))
                                    If strWork = "" Then Exit For

                                    GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou = GLB_NotRotationFactor(GLB_NotRotationFactorCount).Naiyou + "," + strWork

                            End Select 'naiyou
                        Next J

                    Case "LIFE ASSESSMENT"

                        ' Every row in this section adds a record, with no check of its first
                        ' field. Fields that are not numeric keep the defaults set just below.
                        GLB_LifeAssessmentInformationCount = GLB_LifeAssessmentInformationCount + 1
                        ReDim Preserve GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount)
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Name = ""
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Size = 0
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Format = ""
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Scale = 1
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Unit = ""
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).HanteiUmu = False
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).ChuuiValue = 0.0
                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).KeikokuValue = 0.0

                        For J = 0 To (LineMax - 1)
                            Select Case J
                                Case 0
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Name = Trim(GetItem(J))
                                Case 1
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    ' CInt rounds a value such as "2.5" to the nearest even
                                    ' number, giving 2.
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Size = CInt(GetItem(J))
                                Case 2
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Format = Trim(GetItem(J))
                                Case 3
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    ' Scale is read at field 3, before the thresholds at fields 6
                                    ' and 7 use it. If it is missing or not numeric it stays 1.
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Scale = CDbl(GetItem(J))
                                Case 4
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Unit = Trim(GetItem(J))
                                Case 5
                                    ' Only the text TRUE, in any case and with spaces around it
                                    ' allowed, sets the flag; any other text leaves it False.
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).HanteiUmu = CBool(IIf(Trim(GetItem(J)).ToUpper = "TRUE", True, False))
                                Case 6
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    ' Stored already scaled. For example, Scale "0.1" and a field
                                    ' of "800" store 80.
                                    GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).ChuuiValue = CDbl(GetItem(J)) * GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Scale
                                Case 7
                                    If IsNumeric(GetItem(J)) Then
                                        GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).KeikokuValue = CDbl(GetItem(J)) * GLB_LifeAssessmentInformation(GLB_LifeAssessmentInformationCount).Scale
                                    End If
                                Case Else
                                    ' Fields after the eighth are ignored.
                                    Exit For
                            End Select
                        Next J

                    Case "SUB CPU ERR INFO"
                        ' A record is added for every row. If the first field is not numeric,
                        ' Bangou stays -1 and Koumoku stays empty.
                        GLB_SubCpuErrInfoCount = GLB_SubCpuErrInfoCount + 1
                        ReDim Preserve GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount)
                        GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount).Bangou = -1
                        GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount).Koumoku = ""
                        GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount).Disp = False

                        For J = 0 To (LineMax - 1)
                            Select Case J
                                Case 0
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount).Bangou = CInt(GetItem(J))
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(0)) Then
                                        GLB_SubCpuErrInfo(GLB_SubCpuErrInfoCount).Koumoku = Trim(GetItem(J))
                                    End If
                                Case Else
                                    Exit For
                            End Select
                        Next J

                    Case "RTEX_COM_ERROR"
                        '“¯‚¶‚­RTEX_COM_ERRInfo‚ð‚·‚é

                        GLB_RtexComErrInfoCount = GLB_RtexComErrInfoCount + 1
                        ' Same field layout, defaults and scaling as the life-assessment records,
                        ' applied to the RTEX table.
                        ReDim Preserve GLB_RtexComErrInfo(GLB_RtexComErrInfoCount)
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Name = ""
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Size = 0
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Format = ""
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Scale = 1
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Unit = ""
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).HanteiUmu = False
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).ChuuiValue = 0.0
                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).KeikokuValue = 0.0

                        For J = 0 To (LineMax - 1)
                            Select Case J
                                Case 0
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Name = Trim(GetItem(J))
                                Case 1
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Size = CInt(GetItem(J))
                                Case 2
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Format = Trim(GetItem(J))
                                Case 3
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Scale = CDbl(GetItem(J))
                                Case 4
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Unit = Trim(GetItem(J))
                                Case 5
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).HanteiUmu = CBool(IIf(Trim(GetItem(J)).ToUpper = "TRUE", True, False))
                                Case 6
                                    If Not IsNumeric(GetItem(J)) Then Continue For
                                    GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).ChuuiValue = CDbl(GetItem(J)) * GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Scale
                                Case 7
                                    If IsNumeric(GetItem(J)) Then
                                        GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).KeikokuValue = CDbl(GetItem(J)) * GLB_RtexComErrInfo(GLB_RtexComErrInfoCount).Scale
                                    End If
                                Case Else
                                    Exit For
                            End Select
                        Next J
                End Select 'ƒOƒŒ[ƒvØ‚è‘Ö‚¦
            End If
            ' Set only when no exception occurred, so i reports the full field count for the
            ' caller.
            RtCnt = LineMax
        Catch ex As Exception
            RtCnt = 0
        Finally
            i = RtCnt
        End Try
    End Sub


    '--------------------------------------------------------------------------------
    ' 1<Aƒ`ƒƒPƒ^‰‰“]SW(0~3ƒOƒ‹[ƒv)‚ð“Ç‚Ý‚Ü‚·
    '       [“ü—Í]	ByVal	: ‚È‚µ
    '       [
    '       [•Ô’l]	=True   :¬Œ÷
    '       [	False   :—áŠOE¸”s
    '       [“à—e]	Œ»Ý‚Ì@	 
    '--------------------------------------------------------------------------------
    Public Function CSV_GetBlockOperationData() As Boolean
        ' Returns True at once when LoadF.BlockOperation is already set, without reading anything.
        Dim RtCode As Boolean
        Dim FName As String

        RtCode = False

        If LoadF.BlockOperation Then

            '‡“®¬‚O~‚R

        Else
            ' The file name comes from the default-file table entry for block operation, placed
            ' under ini\def and turned into a full path by UTY_AppDataFullPath.
            FName = "ini\def\" & GLB_GetDefFilePath(DefFilePrm.BlockOperation, True)
            FName = UTY_AppDataFullPath(FName)
            ' On failure the flag stays False, so the next call tries the load again; it is set
            ' only after a successful load.
            If CSV_GetBlockOperationFactorData(FName) = False Then Exit Function
            LoadF.BlockOperation = True
        End If

        RtCode = True
        CSV_GetBlockOperationData = RtCode
    End Function


End Module
End Namespace
