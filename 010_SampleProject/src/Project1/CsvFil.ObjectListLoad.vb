' Loads an object-list file into the shared Glb0 tables, reading either an Excel workbook or a
' delimited text file depending on the file extension. After checking the file and its header, it
' clears every table it fills. It then walks the rows group by group and hands each non-blank data
' row, with the current group name, to LoadGetObjData. A state string s links the inner row loop
' to the outer group loop and decides whether the next group name still has to be read or was
' already found. The reader is closed in Finally on each exit once it has been created.
Namespace Project1
Partial Module CsvFil

    ''' <summary>
    ''' Returns True only after the row loops run to completion. FName is ByRef, so
    ''' GLB_ReGetDefFilePath may replace it with another path, which is then used for opening and
    ''' logging.
    ''' </summary>
    Private Function FIL_CSVLoadObjList(ByRef FName As String) As Boolean
        Dim rcd As Object = Nothing
        Dim s As String
        Dim yLinPara() As String
        Dim sGroupName As String
        Dim ReadPinCount As Integer

        Dim FileType As ExcelFileType


        FIL_CSVLoadObjList = False                  'ｿﾌﾄﾘｾｯﾄﾃｽﾄ用
        Try
            Err.Clear()

            If Not My.Computer.FileSystem.FileExists(FName) Then
                If (False = Glb0.GLB_ReGetDefFilePath(FName)) Then
                    FrmLog.Log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                    Exit Function
                End If
            End If
            ' rcd is late-bound, so both readers are driven through the same calls. The Xls reader
            ' must open the file and list its sheets first, or the function returns False.
            If (uty.UTY_CheckXlsExtension(FName)) Then FileType = ExcelFileType.Xls Else FileType = ExcelFileType.Csv
            If (FileType = ExcelFileType.Xls) Then
                rcd = New XlsFieldParser()
                If (rcd.XLSOpen(FName) = False) Then
                    Exit Function
                End If
                If (rcd.GetSheetNemeList() = False) Then
                    Exit Function
                End If

            Else
                rcd = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString()))
            End If

            If (Err.Number <> 0) Then
                FrmLog.Log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString + FName, 4)
                Exit Function
            End If
            FrmLog.Log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)
            ' A text file's first row must start with ObjectData, or the load stops before any
            ' table is cleared. The Xls path has no such header check.
            If (FileType = ExcelFileType.Xls) Then
                sGroupName = "ObjectData"
            Else
                yLinPara = GetDiscernmentPinAssign(rcd)
                If yLinPara(0) <> "ObjectData" Then Exit Function
                sGroupName = yLinPara(0)
            End If

            If (Err.Number <> 0) Then
                Exit Function

            End If
            ' Every table that LoadGetObjData fills is emptied here, so entries from a previous
            ' load never mix with this file.
            Glb0.GLB_GP_ParaCount = 0
            ReDim Glb0.GLB_GP_Para(0)

            ovj_val = -1

            Glb0.GLB_GP_Para(0).Initialize()
            Glb0.GLB_PDS.Clear()
            Glb0.GLB_OBJ_Tree.Clear()
            Glb0.GLB_ESM_Count = 0
            ReDim Glb0.GLB_ESM(0)

            Glb0.GLB_UnitChange_Count = 0
            ReDim Glb0.GLB_UnitChange(0)

            Glb0.GLB_OBJ_HomeOffsetCount = 0
            ReDim Glb0.GLB_OBJ_HomeOffset(0)
            Glb0.GLB_GANTRY_Set_Count = 0
            ReDim Glb0.GLB_GANTRY_Set(0)
            s = ""
            ' Example for a text file: a row OBJECT VALUE sets s to F and sGroupName to OBJECT
            ' VALUE, so the next outer pass logs that group without reading a name row. Data rows
            ' follow until END sets s to E, after which a fresh group-name row is read. A row CSV
            ' END sets s to CE and ends the load.
            Do
                ' When s is F, the inner loop has already read the next section keyword into
                ' sGroupName. When s is CE, the end marker has been seen.
                If (s <> "F") Then
                    If (s = "CE") Then Exit Do
                    If (FileType = ExcelFileType.Xls) Then
                        sGroupName = rcd.GetDataDiscernment()
                    Else
                        yLinPara = GetDiscernmentPinAssign(rcd)
                        sGroupName = yLinPara(0)
                    End If
                    If (Err.Number <> 0) Then Exit Do
                    If (sGroupName = "CSV END") Then Exit Do

                End If
                FrmLog.Log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString + sGroupName, 1)
                s = ""
                Do
                    If (FileType = ExcelFileType.Xls) Then
                        yLinPara = rcd.ReadFields()
                    Else
                        yLinPara = GetDiscernmentPinAssign(rcd)
                    End If
                    ' Only the first column decides the row kind: end markers and section keywords
                    ' leave the inner loop, and anything else is treated as data.
                    Select Case yLinPara(0)
                        Case "CSV END"
                            s = "CE"
                            Exit Do
                        Case "OBJECT VALUE", "OBJECT TREE", "PDS STATE", "ESM STATE", "UNIT CHANGE", "HOME OFFSET SET", "GANTRY SET"
                            s = "F"
                            sGroupName = yLinPara(0)
                            Exit Do
                        Case "END"
                            s = "E"
                            Exit Do
                        Case Else
                            ' Rows with a blank first column are skipped. ReadPinCount is passed
                            ' ByRef and is never reset between groups.
                            If Trim(yLinPara(0)).Length > 0 Then
                                '        ┎---------------------------------------------------------------------------┒
                                '        ┃プログラム名  LoadData_CSVFilに組み込まれているSubCSVデータ(属性)ローダー　   ┃
                                '        ┃            入力(プログラム名)                             　                   ┃
                                '        ┃                                                                     　    ┃
                                '        ┃引数1:ByRef  yLinPara() As String　                                        　┃
                                '        ┃    SubCSVローダーでCSVファイル１行分の１列がyLinPara(0)になる。以降の列は┃
                                '        ┃    yLinPara(1),yLinPara(2)となります。                                  　 ┃
                                '        ┃引数1:ByRef  dwObjIndex As Integer                                 　   ┃
                                '        ┃    SubCSVローダーでは無いですが読込ファイルの行位置です。Group単位で共通で┃
                                '        ┃    値を書込みます。　　　            　　　　　　　　　　　　　　　　   ┃
                                '        ┃引数2:ByRef  sGroupName As String 　　　                         　　　　┃
                                '        ┃  CSV data ファイルの分類名を書き込む　　　　　　 　　                   　┃
                                '        ┖─────────────────────────────────────────────────────────┘
                                LoadGetObjData(yLinPara, ReadPinCount, sGroupName)
                            End If
                    End Select
                    If (Err.Number <> 0) Then Exit Do
                Loop
                ' For Xls, CSV END only ends the current block. Clearing s makes the outer loop
                ' call GetDataDiscernment again, so only that call returning CSV END, or an error,
                ' ends an Xls load.
                If (FileType = ExcelFileType.Xls) Then
                    If s = "CE" Then s = ""
                End If
            Loop
            FIL_CSVLoadObjList = True

        Catch exp As Exception

            Return False

        Finally

            ' Runs on early exits and exceptions too, closing and disposing whichever reader was
            ' created.
            If (IsNothing(rcd) = False) Then
                rcd.Close()
                rcd.Dispose()
            End If
        End Try
        ' Reached only when the loops finish without an Exit Function or exception, so it repeats
        ' the True already set after the loop.
        FIL_CSVLoadObjList = True

    End Function
End Module
End Namespace
