' Reads definition workbooks and turns their rows into global tables for gantry settings and motor
' auto-setup parameters. The gantry routine parses one already-split row at a time into the Glb0
' gantry arrays, selected by a section name passed in by its caller. The two motor auto-setup
' readers open the workbook through XlsFieldParser and run the same group loop: GetDataDiscernment
' names a group, ReadFields returns its rows, an "END" row closes the group, "CSV END" finishes
' the file, and certain first-column names start a new group directly. Parameter rows are handed
' on to LoadGetMotorAutoSetup, while the "other" rows are stored straight into GLB_MasOtherPara.
' Failures are written to FrmLog and reported as False rather than thrown.
Imports System.IO
Imports System.Text

Namespace Project1
Partial Module CsvFil

    '[ID: 1312-03]
    '[Ver. : 4.7.15.0]
    '2016.04.11	
#Disable Warning BC42105 ' 関数が、すべてのコード パスに対して値を返しません
#Disable Warning BC42105 ' 関数が、すべてのコード パスに対して値を返しません
    '------------------------------------------------------------------------------
    '	データ取り込み
    '------------------------------------------------------------------------------
    Private Sub LoadGetObjData_Gantry(ByRef GetItem() As String, ByRef i As Integer, p_Type As String)
        Dim Lp As Integer
        Dim j As Integer
        Try
            ' Lp is the last field index, so a short row simply ends the column loop early.
            Lp = GetItem.Length - 1

            ' p_Type is the section name the caller is currently reading; rows from any other
            ' section are ignored.
            Select Case p_Type
                Case "GANTRY SET"
                    '**** 説明 ****
                    'Item 0: Main Index 
                    'Item 1: Sub Index 
                    'Item 2: アイテム名
                    'Item 3～n: 入力値

                    Dim Mi As Integer
                    ' The array grows by one slot at the index equal to the current count, so the
                    ' count always equals the number of finished rows. If an earlier row threw
                    ' before the count advanced, that same slot is reused.
                    ReDim Preserve Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2)
                    ' Mi counts the completed No/Value pairs and is the next free index in Input.
                    Mi = 0

                    Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Initialize()

                    For j = 0 To Lp
                        Select Case j
                            Case 0
                                'Main Index
                                Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).MainIndex = Trim(GetItem(j))
                            Case 1
                                'Sub Index
                                Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).SubIndex = Trim(GetItem(j))
                            Case 2
                                'Item Name
                                Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Name = Trim(GetItem(j))
                            ' Only COMBO rows go on to read choice pairs; any other value marks
                            ' the row as a spin input and stops, leaving Input untouched.
                            Case 3
                                'Input Type
                                If Trim(GetItem(j)) = "COMBO" Then
                                    Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).InputType = Glb0.Para_InputType.Combo
                                Else
                                    Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).InputType = Glb0.Para_InputType.Spin
                                    'No,Value
                                    Exit For
                                End If

                            Case Else
                                ' From field 4 onward, fields alternate between No (even index)
                                ' and Value (odd index). For example, fields 4..7 of
                                ' "0","Low","1","High" give Input(0) with No 0 and Name "0:Low",
                                ' and Input(1) with No 1 and Name "1:High".
                                If j Mod 2 = 0 Then
                                    'No
                                    If GetItem(j) = "" Then Exit For

                                    ' A blank or non-numeric No ends the choice list. Pairs that
                                    ' were already completed are kept.
                                    If IsNumeric(GetItem(j)) Then
                                        ReDim Preserve Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Input(Mi)
                                        Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Input(Mi).No = CInt(GetItem(j))
                                        ' Name starts as the No text, and the following Value
                                        ' field appends ":" and its text.
                                        Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Input(Mi).Name = GetItem(j)
                                    Else
                                        Exit For
                                    End If
                                Else
                                    'Value
                                    Glb0.GLB_GANTRY_Set2(Glb0.GLB_GANTRY_Set_Count2).Input(Mi).Name += ":" & GetItem(j)
                                    ' Mi advances only after a Value field. A No with no Value
                                    ' after it therefore leaves an entry whose Name is just the
                                    ' number.
                                    Mi += 1
                                End If
                        End Select
                    Next

                    ' The count advances, and i (passed ByRef) hands the new count back to the
                    ' caller, only when the row was parsed without an exception.
                    Glb0.GLB_GANTRY_Set_Count2 += 1
                    i = Glb0.GLB_GANTRY_Set_Count2

                Case "GANTRY INFORMATION"
                    '**** 説明 ****
                    'Item 0: Data Type
                    'Item 1: 表示位置(0:入力欄と同じ, 1:Format File Name の下部)

                    For j = 0 To Lp
                        Select Case j
                            ' Only the second field, the display position, is used; the data type
                            ' in the first field is ignored.
                            Case 1
                                'Display Type
                                Glb0.GLB_GANTRY_Validtype = XlsFil.XLSFIL_GetVal(GetItem(j))

                        End Select
                    Next

            End Select
        Catch ex As Exception
            '	読込ミス時の操作
        End Try
    End Sub
    '-----------------------------------------------------------------------------
    '	Motor auto setup parameter's setting file load.
    '-----------------------------------------------------------------------------
    Public Function CSV_GetMotorAutoSetupData(ByRef FName As String) As Boolean
        CSV_GetMotorAutoSetupData = False
        ' The workbook is loaded once per flag. A failed load leaves the flag False so that the
        ' next call tries again, and once the flag is set the function returns True without
        ' reading the file.
        If Glb0.LoadF.MotorAutoSetup = False Then
            ' The path is ini\def\<FName>.XLS, resolved by Uty.UTY_AppDataFullPath.
            Dim D_Name As String = Uty.UTY_AppDataFullPath("ini\def\" & FName & ".XLS").ToString
            If CSV_GetMotorAutoSetupParamData(D_Name) = False Then Exit Function
            Glb0.LoadF.MotorAutoSetup = True
        End If
        CSV_GetMotorAutoSetupData = True
    End Function
    '-----------------------------------------------------------------------------
    '	Motor auto setup パラメータデータをCSVから読み込む
    '   Input:
    '       FName   ファイル名
    '       EncordChange    エンコードシリーズの場合True
    '-----------------------------------------------------------------------------
    Private Function CSV_GetMotorAutoSetupParamData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim GetDataString As String = String.Empty
        Dim startformanual As String
        Dim EndString As String = "CSV END"
        Dim StartString As String = "END"
        Dim CFile As Object = Nothing

        Dim Num As Integer

        CSV_GetMotorAutoSetupParamData = False

        '********************************************************************************************************************************
        '　処理内容　:　制御パラメータ設定ファイル（Auto setup parameter's file）をCSVから読み込む
        '	取込過程　:　パラメータ略称
        '********************************************************************************************************************************
        Try
            Err.Clear()

            ' When the file is missing, GLB_ReGetDefFilePath is asked about the same ByRef name.
            ' Only if that also fails is the failure logged and False returned.
            If My.Computer.FileSystem.FileExists(FName) = False Then
                If GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If

            ' CFile is declared As Object, so XLSOpen, GetSheetNemeList, GetDataDiscernment,
            ' ReadFields, Close and Dispose are late-bound calls resolved at run time.
            CFile = New XlsFieldParser

            ' Both opening the workbook and listing its sheets must succeed before any rows are
            ' read.
            If CFile.XLSOpen(FName) = False Then Exit Function
            If CFile.GetSheetNemeList = False Then Exit Function

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            Else
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            End If

            ' The wait cursor is set only after the file is open; every early exit above returns
            ' before this line.
            Cursor.Current = Cursors.WaitCursor

            ' The tables are cleared first so that a reload replaces the previous contents instead
            ' of appending to them.
            GLB_MotorAutoSetupParameter = New List(Of ModMotorAutoSetup.MotorAutoPara)   '制御パラメータの初期化
            ReDim GLB_MotorSeries(0)                           '系列データの初期化
            GLB_MotorSeries(0).Initialize()
            ' The counts are set to -1 while a single initialized slot exists, so the tables hold
            ' no valid entries yet.
            GLB_MotorSeries_Count = -1
            ReDim GLB_MotorRep(0)                           '系列データの初期化
            GLB_MotorRep(0).Initialize()
            GLB_MotorRep_Count = -1
            ' startformanual drives the loop. "" means normal reading, "F" means a marker row was
            ' just read and names the next group, "E" means an END row closed the group, and "CE"
            ' means the CSV END row was met.
            startformanual = ""

            Do
                ' After "F", the group name is already in GetDataString from the marker row, so
                ' GetDataDiscernment is skipped. Otherwise the next group name is fetched, and
                ' "CSV END" stops the whole read.
                If startformanual <> "F" Then
                    If startformanual = "CE" Then
                        Exit Do
                    End If
                    GetDataString = CFile.GetDataDiscernment
                    If Err.Number Then Exit Do
                    If GetDataString = EndString Then Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GetDataString, 1)

                startformanual = ""
                '-- 複数項目の処理を行う
                Do
                    ' The first field of each row is checked against the separators and marker
                    ' names before the row is used as data.
                    Dim GetItem() As String = CFile.ReadFields

                    '-- セパレートコードのチェック
                    If GetItem(0) = StartString Then
                        startformanual = "E"
                    End If

                    If GetItem(0) = EndString Then
                        startformanual = "CE"
                    End If

                    '-- 項目名のチェック
                    If GetItem(0) = "LinearSeriesName" Then
                        startformanual = "F"
                    End If

                    If GetItem(0) = "Parameters" Then
                        startformanual = "F"
                    End If

                    If GetItem(0) = "Parameters3" Then
                        startformanual = "F"
                    End If

                    ' Marker and separator rows only steer the loop; they are never passed to
                    ' LoadGetMotorAutoSetup.
                    Select Case startformanual
                        Case "F"
                            GetDataString = GetItem(0)
                            Exit Do
                        Case "E", "CE"
                            Exit Do
                    End Select

                    ' Every other row goes to LoadGetMotorAutoSetup together with the current
                    ' group name, so how a row is read depends on the group or marker that
                    ' preceded it.
                    LoadGetMotorAutoSetup(GetItem, Num, GetDataString, True)

                    If Err.Number Then
                        Exit Do
                    End If
                Loop
                ' "CE" is cleared here, so the next outer pass calls GetDataDiscernment again and
                ' ends the read when that returns "CSV END".
                If startformanual = "CE" Then startformanual = ""
            Loop

            ' True is reached only when the loop ends without an exception.
            CSV_GetMotorAutoSetupParamData = True

        Catch ex As Exception
            ' Any exception from the parser or from the row handler makes the load fail. The
            ' tables cleared above keep whatever rows were already stored.
            CSV_GetMotorAutoSetupParamData = False
        Finally
            '-- FEA IO CLOSE
            If IsNothing(CFile) = False Then
                ' Finally also runs on the early Exit Function paths, so the parser is closed on
                ' every path once it has been created.
                CFile.Close()
                CFile.Dispose()
            End If
        End Try

        Cursor.Current = Cursors.Default

    End Function
    '-----------------------------------------------------------------------------
    '	Motor auto setup その他パラメータデータをCSVから読み込む
    '-----------------------------------------------------------------------------
    Private Function CSV_GetMotorAutoSetupOtherParamData(ByRef TSeries As String, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' The path is ini\def\<TSeries>\ plus the language prefix from resources plus the
        ' definition file name for ParameterValue.
        Dim FName As String = Uty.UTY_AppDataFullPath("ini\def\" & TSeries & "\" & rm.GetString("defFileLanguage").ToString & GLB_GetDefFileName(Glb0.DefFilePrm.ParameterValue, True))
        Dim EndString As String = "CSV END"
        Dim StartString As String = "END"
        Dim CFile As Object = Nothing
        Dim GetDataString As String = String.Empty

        Dim startformanual As String = ""
        Dim Num As Integer

        Dim i As Integer
        CSV_GetMotorAutoSetupOtherParamData = False

        '********************************************************************************************************************************
        ReDim GLB_MasOtherPara(0)
        ' The table is reset before the Try, so it is left empty even when the file is missing or
        ' cannot be opened.
        GLB_MasOtherPara_Count = -1

        Try
            Err.Clear()

            If My.Computer.FileSystem.FileExists(FName) = False Then
                If GLB_ReGetDefFilePath(FName) = False Then
                    FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                    Exit Function
                End If
            End If

            CFile = New XlsFieldParser

            If CFile.XLSOpen(FName) = False Then Exit Function
            If CFile.GetSheetNemeList = False Then Exit Function

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                Exit Function
            Else
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            End If

            Cursor.Current = Cursors.WaitCursor

            If Err.Number Then

                Exit Function
            End If

            Do
                ' This loop follows the same group rules as CSV_GetMotorAutoSetupParamData, with
                ' "ParameterValue" as the only marker name.
                If startformanual <> "F" Then
                    If startformanual = "CE" Then
                        Exit Do
                    End If
                    GetDataString = CFile.GetDataDiscernment
                    If Err.Number Then Exit Do
                    If GetDataString = EndString Then Exit Do
                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & GetDataString, 1)

                startformanual = ""
                '-- 複数項目の処理を行う
                Do
                    Dim GetItem() As String = CFile.ReadFields

                    '-- セパレートコードのチェック
                    If GetItem(0) = StartString Then
                        startformanual = "E"
                    End If

                    If GetItem(0) = EndString Then
                        startformanual = "CE"
                    End If

                    '-- 項目名のチェック
                    If GetItem(0) = "ParameterValue" Then
                        ' The group name is only logged here; every data row is stored in the same
                        ' table whatever group it belongs to.
                        startformanual = "F"
                    End If

                    Select Case startformanual
                        Case "F"
                            GetDataString = GetItem(0)
                            Exit Do
                        Case "E", "CE"
                            Exit Do
                    End Select

                    'PARAMETERデータの登録
                    GLB_MasOtherPara_Count += 1
                    ReDim Preserve GLB_MasOtherPara(GLB_MasOtherPara_Count)
                    ' These defaults stay in place for any column that is missing, blank or
                    ' non-numeric in the row.
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).Attrib = -1
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).max_data = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).min_data = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).Type = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).default_date = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).Message = ""
                    ' Visual Basic names are case-insensitive, so this is the same counter as on
                    ' the surrounding lines.
                    GLB_MasOtherPara(GLB_MasOtheRpara_Count).assortment = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).no = 0
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).InputType = Glb0.Para_InputType.Spin
                    ReDim GLB_MasOtherPara(GLB_MasOtherPara_Count).Input(0)
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).Input(0) = ""
                    'No,Value
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).IncreaseValue = "1"          'IncreaseValue
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).DecimalPlaces = "0"          'DecimalPlaces
                    GLB_MasOtherPara(GLB_MasOtherPara_Count).Unit = "---"

                    With GLB_MasOtherPara(GLB_MasOtherPara_Count)
                        ' Columns 0 to 11 are fixed fields; column 12 onward holds the combo
                        ' choice strings.
                        For i = 0 To GetItem.Length - 1
                            Select Case i
                                Case 0
                                    ' Numeric columns are taken only when IsNumeric accepts them.
                                    ' CInt rounds fractional text to the nearest even integer, so
                                    ' "2.5" becomes 2.
                                    If IsNumeric(GetItem(i)) Then
                                        .assortment = CInt(GetItem(i))    'Assortment
                                    End If
                                Case 1
                                    If IsNumeric(GetItem(i)) Then
                                        .no = CInt(GetItem(i))    'No
                                    End If
                                Case 2
                                    .Name = Trim(GetItem(i))       'Name
                                Case 3
                                    If IsNumeric(GetItem(i)) Then
                                        .max_data = CInt(GetItem(i))      'MaxData
                                    End If
                                Case 4
                                    If IsNumeric(GetItem(i)) Then
                                        .min_data = CInt(GetItem(i))      'MinData
                                    End If
                                Case 5
                                    If IsNumeric(GetItem(i)) Then
                                        .default_date = CInt(GetItem(i))  'DefaultData
                                    End If
                                Case 6
                                    If IsNumeric(GetItem(i)) Then
                                        .Attrib = CInt(GetItem(i))         'Attrib
                                    End If
                                Case 7
                                    If IsNumeric(GetItem(i)) Then
                                        .Type = CInt(GetItem(i))          'Type
                                    End If
                                Case 8
                                    If Trim(GetItem(i)) = "COMBO" Then
                                        .InputType = Glb0.Para_InputType.Combo    'InputType
                                    Else
                                        .InputType = Glb0.Para_InputType.Spin
                                    End If
                                Case 9
                                    ' A blank increment or decimal-places cell keeps the defaults
                                    ' "1" and "0".
                                    If Trim(GetItem(i)) = "" Then Exit Select
                                    .IncreaseValue = Trim(GetItem(i))    '' UP, DOWN ARROW KEY øºÝ
                                Case 10
                                    If Trim(GetItem(i)) = "" Then Exit Select
                                    .DecimalPlaces = Trim(GetItem(i))    '' PRMN, PRMR, PRMT_SHF_N Å“_“_“_¼®³
                                Case 11
                                    ' Column 8 is processed earlier in the same loop, so combo
                                    ' rows keep the unit "---".
                                    If .InputType = Glb0.Para_InputType.Combo Then Exit Select
                                    .Unit = Trim(GetItem(i))    'PARAMETERÃ°Ù 
                                Case Else
                                    ' Choices are read from column 12 up to the first blank cell.
                                    ' For example, a 14-field row fills Input(0) and Input(1),
                                    ' replacing the single empty default entry.
                                    If Trim(GetItem(i)) = "" Then
                                        Exit For
                                    End If
                                    ReDim Preserve .Input(i - 12)
                                    .Input(i - 12) = GetItem(i)
                            End Select
                        Next
                    End With
                    ' The Err state is checked after each row; a set error number ends the current
                    ' group.
                    If Err.Number Then
                        Exit Do
                    End If
                Loop

                ' As in the parameter reader, "CE" is cleared so that the next GetDataDiscernment
                ' call decides whether the file ends.
                If startformanual = "CE" Then startformanual = ""
            Loop


            '********************************************************************************************************************************
            CSV_GetMotorAutoSetupOtherParamData = True

        Catch ex As Exception
            ' An exception leaves the rows already stored in GLB_MasOtherPara in place and reports
            ' failure.
            CSV_GetMotorAutoSetupOtherParamData = False
        Finally
            '-- FEA IO CLOSE
            If IsNothing(CFile) = False Then
                CFile.Close()
                CFile.Dispose()
            End If
        End Try


        ' The cursor is restored after the Try block, including after a caught exception.
        Cursor.Current = Cursors.Default

    End Function
#Enable Warning BC42105 ' 関数が、すべてのコード パスに対して値を返しません
#Enable Warning BC42105 ' 関数が、すべてのコード パスに対して値を返しません

End Module
End Namespace
