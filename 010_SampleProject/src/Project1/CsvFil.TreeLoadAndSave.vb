' Reads tree and parameter definition files into global tables, and writes the current user
' parameters out as a comma-separated data file with a fixed header and footer. Loading goes from
' FIL_LoadTree or CSV_GetTreeData to LoadGetTreeModel, which reads a base file and then its
' numbered follow-on files. Saving goes from FIL_SaveDataFile to SaveDataFileModel, which must
' call FIL_OpenCsv, FIL_PutCsv and FIL_CloseCsv in that order on one writer. PVT_Typ is shared
' module state: both entry points set it before any other work, and FIL_OpenCsv uses it to pick
' the comment row for the header.
Imports System.Globalization
Imports System.IO
Imports System.Text

Namespace Project1
Partial Module CsvFil
#Region "初期設定"

#End Region

#Region "ファイル読み込み"

    ''' <summary>
    ''' ツリーモデルロード
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadGetTreeModel(ByRef FName As String, ByVal FKubun As String, Optional ByRef EndByError As Boolean = True) As Boolean
        Dim fname0 As String = ""
        Dim ix As Short

        ' Stays False if the base file fails to load or an exception is thrown before the first
        ' load succeeds.
        LoadGetTreeModel = False

        '初期化
        Try
            ' Only the row counter for the kind being loaded is zeroed, and this happens once
            ' before any file is read. "M" zeroes none.
            Select Case FKubun
                Case "T"
                    GLB_TreeViewYCount = 0
                Case "P"
                    GLB_TreeParameterYCount = 0
                Case "D", "D2", "D3", "D4"
                    GLB_TreeDataYCount = 0
            End Select

            'File名取得
            Select Case FKubun
                Case "T"
                    fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                Case "P"
                    fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                Case "M"
                    fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                Case "D"
                    fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".PRM5")
                Case "D2"
                    fname0 = FName
                Case "D3"
                    fname0 = FName
                Case "D4"
                    fname0 = FName
            End Select
            ' If the base file fails, the function exits at once with False, and neither the
            ' numbered files nor the culture-specific pass are tried.
            If FIL_CSVLoadName(fname0, EndByError, True, 4) Then
                LoadGetTreeModel = True

                '旧仕様対応 
                ix = 0
                ' Numbered follow-on files are read in order 00, 01 … FF, and the loop stops at
                ' the first one that fails to load. For example, if 00 and 01 exist and 02 does
                ' not, exactly two extra files are read. A failure here does not change the True
                ' result.
                Do
                    Select Case FKubun
                        Case "T"
                            ' Hex gives no leading zero, so "00" is prepended and two characters
                            ' are kept: ix = 10 gives Hex "A", then "00A", then "0A", so FName
                            ' "TREE" becomes TREE0A.XLS.
                            fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                        Case "P"
                            fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                        Case "M"
                            fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                        Case "D"
                            fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".PRM5")
                        Case "D2"
                            ' Removes the last five characters of the full path, which is the
                            ' length of ".CSV5", before adding the number. For example,
                            ' "C:\d\x.CSV5" becomes "C:\d\x" + "03" + ".CSV5" = "C:\d\x03.CSV5".
                            ' D3 and D4 strip the same five characters and append .PRM5 or .PRW5.
                            fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".CSV5"
                        Case "D3"
                            fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".PRM5"
                        Case "D4"
                            fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".PRW5"
                    End Select

                    If FIL_CSVLoadName(fname0, EndByError, True, 4) = False Then Exit Do
                    ix = ix + 1
                Loop Until ix > &HFF
            Else
                Exit Function
            End If
            '**************************************************
            '英語OSでの処理
            '**************************************************
            If rm.GetString("EncordName").ToString() <> "UTF-16" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                Select Case FKubun
                    Case "T"
                        fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                    Case "P"
                        fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                    Case "M"
                        fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".XLS")
                    Case "D"
                        fname0 = UTY_AppDataFullPath("ini\def\" & FName & ".PRM5")
                    Case "D2"
                        fname0 = FName
                    Case "D3"
                        fname0 = FName
                    Case "D4"
                        fname0 = FName
                End Select
                If FIL_CSVLoadName_EN(fname0, EndByError) Then
                    LoadGetTreeModel = True

                    '旧仕様対応 
                    ix = 0
                    Do
                        Select Case FKubun
                            Case "T"
                                fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                            Case "P"
                                fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                            Case "M"
                                fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".XLS")
                            Case "D"
                                fname0 = UTY_AppDataFullPath("ini\def\" & FName & Right("00" & Hex(ix), 2) & ".PRM5")
                            Case "D2"
                                fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".CSV5"
                            Case "D3"
                                fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".PRM5"
                            Case "D4"
                                fname0 = Left(FName, Len(FName) - 4 - "5".Length) & Right("00" & Hex(ix), 2) & ".PRW5"
                        End Select
                        If FIL_CSVLoadName_EN(fname0, EndByError) = False Then Exit Do
                        ix = ix + 1
                    Loop Until ix > &HFF

                End If
                ' Puts back the application's culture, so later resource lookups use the normal
                ' language.
                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            End If
            '**************************************************
        Catch ex As Exception
            ' The culture is also restored on failure, so an exception during the en-US pass does
            ' not leave the thread in English.
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            MsgBox(ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' データファイル読込
    ''' </summary>
    ''' <param name="FName">ファイル名</param>
    ''' <returns>[True]:正常
    ''' [False]:異常</returns>
    ''' <remarks></remarks>
    Public Function FIL_LoadTree(ByRef FName As String, ByVal FKubun As String, ByVal p_Typ As Short, Optional ByRef EndByError As Boolean = True) As Boolean
        ' Stored module-wide before loading, so code that runs later sees the caller's type.
        PVT_Typ = p_Typ
        FIL_LoadTree = LoadGetTreeModel(FName, FKubun, EndByError)
    End Function

    ''' <summary>
    ''' CSVファイルオープン
    ''' </summary>
    ''' <param name="FName">ファイル名</param>
    ''' <param name="DispName">表示データファイル名</param>
    ''' <returns>StreamWriter</returns>
    ''' <remarks></remarks>
    Private Function FIL_OpenCsv(ByRef FName As String, ByRef DispName As String, ByVal ItemCount As Integer) As StreamWriterEx
        Err.Clear()
        ' Errors do not stop the code. The Err.Number check right after the constructor is what
        ' detects a file that cannot be created.
        On Error Resume Next

        Dim sw As New StreamWriterEx(FName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString()))
        Dim addlen As Short
        Dim i As Integer

        ' If the file cannot be created, a log entry is written and the writer is returned without
        ' any header.
        If Err.Number <> 0 Then
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString() & FName & ".", 1)
            FIL_OpenCsv = sw
            Exit Function
        End If

        ' PadRight on an empty string gives n commas. With ItemCount = 4 the line is DispName
        ' followed by ",,,", which makes 4 fields.
        sw.PrintLine(DispName & "".PadRight(ItemCount - 1, ","))

        ' "MODEL" plus three values already fill 4 fields, so the padding is ItemCount - 4, and
        ' never less than zero.
        addlen = ItemCount - 4
        If ItemCount - 4 <= 0 Then
            addlen = 0
        End If
        sw.PrintLine("MODEL," & GLB_SeriesMei & "," & GLB_KiSyuMei & "," & GLB_SerialNo & "".PadRight(addlen, ","))

        Dim Comment As New StringBuilder

        Comment.Append("PARA COMMENT")
        ' There are always 20 comment cells, taken from the row chosen by PVT_Typ. The line
        ' therefore has 21 fields, and it is padded only when ItemCount is above 21.
        For i = 0 To 19
            Comment.Append(",")
            Comment.Append(GLB_Comment(PVT_Typ, i))
        Next

        addlen = ItemCount - 21
        If addlen <= 0 Then
            addlen = 0
        End If

        Comment.Append("".PadRight(addlen, ","))
        sw.PrintLine(Comment.ToString())

        Comment.Length = 0

        Comment.Append("CPU VER")

        ' Each of the three CPU slots takes two cells, major and minor. A slot that is inactive or
        ' reads 0.0 is written as two empty cells, so the columns stay in line.
        For i = 0 To 2
            If GLB_CpuVer(i).Active = True And Not (GLB_CpuVer(i).major = 0 And GLB_CpuVer(i).minor = 0) Then
                Comment.Append(",")
                Comment.Append(UTY_0xHex2(GLB_CpuVer(i).major))
                Comment.Append(",")
                Comment.Append(UTY_0xHex2(GLB_CpuVer(i).minor))
            Else
                Comment.Append(",,")
            End If
        Next i

        Comment.Append(",")
        sw.PrintLine(Comment.ToString())

        ' Only model 26 writes extension rows, one for each index from 0 up to and including
        ' GLB_CpuVerExtCount. An empty or inactive entry still writes a blank row, so the row
        ' count is fixed.
        If GLB_Model = 26 Then
            For i = 0 To GLB_CpuVerExtCount
                If GLB_CpuVerExt(i).Active = True And Not (GLB_CpuVerExt(i).Version = "" And GLB_CpuVerExt(i).Revision = "") Then
                    Comment.Length = 0
                    Comment.Append("CPU VER EXT")
                    Comment.Append(",")
                    Comment.Append(i)
                    Comment.Append(",")
                    Comment.Append(GLB_CpuVerExt(i).Version)
                    Comment.Append(",")
                    Comment.Append(GLB_CpuVerExt(i).Revision)
                    Comment.Append(",")
                    sw.PrintLine(Comment.ToString())
                Else
                    Comment.Length = 0
                    Comment.Append("CPU VER EXT")
                    Comment.Append(",,,,")
                    sw.PrintLine(Comment.ToString())
                End If
            Next i
        End If

        If GLB_MotModel.Active Then
            ' Div10に対して,Length-3で１個分長くPadする
            addlen = ItemCount - 3
            ' With ItemCount = 4, addlen is 1, which gives "MOTOR MODEL,model,serial," in 4
            ' fields.
            sw.PrintLine("MOTOR MODEL," & GLB_MotModel.Model & "," & GLB_MotSerialNo & "".PadRight(addlen, ","))

            If GlbVer.GLB_DefEncName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefEncName & "(" & GlbVer.GLB_DefEncPpr & ")" & "".PadRight(ItemCount - 1, ","))
            End If

        Else
            sw.PrintLine("MOTOR MODEL" & "".PadRight(ItemCount - 1, ","))
        End If
        ' ＳＩナビセット時のみ出力
        If GlbVer.GLB_DefScaleEnabled Then
            If GlbVer.GLB_DefScaleName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefScaleName & "(" & GlbVer.GLB_DefScaleID & ")" & "".PadRight(ItemCount - 1, ","))
            End If
        End If

        addlen = ItemCount - 2
        ' The flag is written as 1 or 0 from GLB_RangeOut, followed by ItemCount - 2 padding
        ' commas.
        sw.PrintLine("PARTICULAR APPLICATION," & IIf(GLB_RangeOut, "1", "0") & "".PadRight(addlen, ","))

        sw.PrintLine("#" & "".PadRight(ItemCount - 1, ","))
        ' en-US and ja-JP write the resource label with the real file path. Any other culture
        ' writes only DispName.
        Select Case CultureInfo.CurrentCulture.Name
            Case "en-US"
                sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString() & FName & ")" & "".PadRight(ItemCount - 1, ","))
            Case "ja-JP"
                sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString() & FName & ")" & "".PadRight(ItemCount - 1, ","))
            Case Else
                sw.PrintLine("#" & DispName & "".PadRight(ItemCount - 1, ","))
        End Select
        ' The date uses a fixed pattern with JPNCulture, so its format does not depend on the
        ' user's regional settings.
        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString() & Now.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture) & "".PadRight(ItemCount - 1, ","))

        sw.PrintLine("#" & "".PadRight(ItemCount - 1, ","))

        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_DataFileHeader").ToString(), "," & rm.GetString("CSVFIL_CSVFIL_FIL_DataFileHeader_Etc").ToString())

        FIL_OpenCsv = sw
    End Function

    ''' <summary>
    ''' CSVファイルクローズ
    ''' </summary>
    ''' <param name="sw">StreamWriter</param>
    ''' <remarks></remarks>
    Public Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, ByVal ItemCount As Integer)
        Dim i As Integer
        Dim addlen As Integer
        On Error Resume Next

        addlen = ItemCount - 3
        If addlen < 0 Then
            addlen = 0
        End If

        sw.PrintLine("#----------------------------------------------")
        ' The first footer row lists the product name, the version and the executable's last write
        ' time. One row follows for each entry in GLB_SettingFileList.
        sw.PrintLine("#" & Application.ProductName & ", " & Application.ProductVersion & ", " & File.GetLastWriteTime(Application.ExecutablePath) & "".PadRight(addlen, ","))

        For i = 0 To GLB_SettingFileListCount - 1
            sw.PrintLine("#" & GLB_SettingFileList(i).Name & ", " & GLB_SettingFileList(i).Version & ", " & GLB_SettingFileList(i).DateTime & "".PadRight(addlen, ","))
        Next

        addlen = ItemCount - 1
        If addlen < 0 Then
            addlen = 0
        End If

        sw.PrintLine("#" & "Created by Windows WELVAREX")
        sw.PrintLine("#----------------------------------------------")
        ' "CSV END" is padded to ItemCount fields and marks the end of the data.
        sw.PrintLine("CSV END" & "".PadRight(addlen, ","))
        sw.Close()
        sw.Dispose()
    End Sub

    ''' <summary>
    ''' CSVファイル書込み
    ''' </summary>
    ''' <param name="sw">StreamWriter</param>
    ''' <param name="Groupe">Groupe</param>
    ''' <param name="NoFrom">NoFrom</param>
    ''' <param name="NoTo">NoTo</param>
    ''' <remarks></remarks>
    Private Sub FIL_PutCsv(ByRef sw As StreamWriterEx, ByRef Groupe As String, ByRef NoFrom As Short, ByRef NoTo As Short, ByRef EncordChange As Boolean)
        Dim i As Short, ii As Short

        sw.PrintLine("#----------------------------------------------")
        For i = NoFrom To NoTo
            ii += 1
            If ii > MaxDataIX Then
                ii = 0
                Panaterm.UpdStat(rm.GetString("CSVFIL_CSVFIL_FIL_PutCsv_FileWrite").ToString() & Groupe & ":" & CStr(i))
                GLB_SelretiaDoEvents()
            End If

            Select Case Groupe
                Case "Data", "Wave form graphic"
                    Call PutDATA(sw, i)

            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Writes each parameter marked in use as "row,column,value" with its menu name as a trailing
    ''' comment. When GLB_WriteFile is set, only row 18, columns 67 to 104, is scanned. Otherwise
    ''' every row from 0 to 76 and column from 0 to 256 is scanned.
    ''' </summary>
    Private Sub PutDATA(ByRef sw As StreamWriterEx, ByRef i As Short)
        Dim k As Integer
        Dim j As Integer

        If GLB_WriteFile = True Then

            k = 18
            For j = 67 To 104
                If GLB_user_use(k, j) = True Then
                    sw.PrintLine(k & "," & j & "," & GLB_user_data(k, j), ",#" & GLB_ParaMenu(k, j).Name)
                End If
            Next j

        Else

            For k = 0 To 76
                For j = 0 To 256
                    If GLB_user_use(k, j) = True Then
                        sw.PrintLine(k & "," & j & "," & GLB_user_data(k, j), ",#" & GLB_ParaMenu(k, j).Name)
                    End If
                Next j

            Next k

        End If


    End Sub
#End Region

#Region "ファイル書込"
    ''' <summary>
    ''' データファイル書込
    ''' Format:全てTRUE
    ''' Model :現在値
    ''' </summary>
    ''' <param name="FName">ファイル名</param>
    ''' <returns>[True]:正常
    ''' [False]:異常</returns>
    ''' <remarks></remarks>
    Private Function SaveDataFileModel(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Dim sw As StreamWriterEx

        On Error Resume Next

        SaveDataFileModel = False
        sw = FIL_OpenCsv(FName, DispName, 4)

        If UTY_ErrBox(rm.GetString("CSVFIL_CSVFIL_SaveDataFileModel_Open").ToString) <> 0 Then Exit Function
        Cursor.Current = Cursors.WaitCursor

        ' The range 0 to 0 runs PutDATA once. DispName is passed as the group name, so data is
        ' written only when it is "Data" or "Wave form graphic".
        FIL_PutCsv(sw, DispName, 0, 0, True)

        FIL_CloseCsv(sw, 4)

        ' The cursor is reset before the error check, so it does not stay busy when the write
        ' fails.
        Cursor.Current = Cursors.Default
        If UTY_ErrBox(rm.GetString("CSVFIL_CSVFIL_SaveDataFileModel_Write").ToString) <> 0 Then Exit Function
        SaveDataFileModel = True
    End Function

    ''' <summary>
    ''' データファイル書込
    ''' </summary>
    ''' <param name="FName">ファイル名</param>
    ''' <returns>[True]:正常
    ''' [False]:異常</returns>
    ''' <remarks></remarks>
    Function FIL_SaveDataFile(ByRef FName As String, ByRef DispName As String, ByRef EncordChange As Boolean, ByVal p_Typ As Short) As Boolean

        On Error Resume Next

        ' Must be set before saving, because FIL_OpenCsv reads PVT_Typ to choose the header
        ' comment row.
        PVT_Typ = p_Typ

        FIL_SaveDataFile = SaveDataFileModel(FName, DispName, EncordChange)
        ' A second UTY_ErrBox call handles any error left after the save. Its result is discarded.
        Void = UTY_ErrBox(rm.GetString("CSVFIL_CSVFIL_SaveDataFileModel_Write").ToString)    'エラーを処理

    End Function

#End Region
#Region "ユーザポート一覧編集"
    ''' <summary>
    ''' ブロックデータファイル読込
    ''' </summary>
    ''' <returns>[True]:正常
    ''' [False]:異常</returns>
    ''' <remarks></remarks>
    Public Function CSV_GetTreeData(Optional ByVal p_TreeSet As Boolean = True, Optional p_Typ As Short = 0) As Boolean
        Try
            CSV_GetTreeData = False

            If p_TreeSet Then
                GLB_TreeViewYCount = 0

                If FIL_LoadTree(GLB_GetDefFilePath(Glb0.DefFilePrm.ParameterTree, False), "T", p_Typ) = False Then Exit Function
                If GLB_TreeView.Length = 0 Then
                    Exit Function
                End If
            End If
            Return True

        Catch ex As Exception
        End Try
    End Function

#End Region

End Module
End Namespace
