' Saves object parameter lists and extraction lists as CSV files and loads them back.
' FIL_SaveObjList asks FIL_OpenObjCsv for a writer that already holds a padded header block, then
' appends one row per on-screen parameter. Extraction files are written through FIL_OpenCsv and
' FIL_PutCsv. They are read by FIL_LoadExtraction, which calls FIL_LoadObjectList; that in turn
' pulls rows through GetDiscernment and hands them to SetIndexExtraction, rebuilding the shared
' Glb0.ExtractionList and ExtractionListCount. FIL_CheckObjectCsv and FIL_ReadDefaultObj load
' .obj5 files through CsvFil.FIL_CSVLoadName and then update the block editor or object monitor
' status. The loaders clear com.ComResume before a step and abandon the result if it becomes set
' during that step.
Option Strict Off
Option Explicit On

Imports MotorAutoSetup.MotorAutoSetup
Imports System.Globalization
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Project1.GLB15

Namespace Project1
Partial Module DefFil
    ''
    '【機能】  オブジェクトのファイルセーブ
    '
    '【戻り値】true:操作成功 false:操作失敗
    '
    '【機能説明】
    '
    '【備考】
    '
#Disable Warning BC42301
    ''' <summary>
    ''' オブジェクトのファイルセーブ
    ''' </summary>
    ''' <param name="FName">[in]  セーブファイル名</param>
    ''' <param name="DispName">[in] 身替わりファイル名</param>
    ''' <param name="Header">[in] ヘッダー情報(0:コメント 1:変更履歴)</param>
    ''' <returns>true:操作成功 false:操作失敗</returns>
    Public Function FIL_SaveObjList(ByRef FName As String,
                                    ByRef DispName As String,
                                    ByRef Header() As String,
                                    ByRef DataList() As Glb0.ObjData,
                                    ByVal CommentFlg As Short) As Boolean
#Enable Warning BC42301
        ' msg holds the current stage (open, then write), so the error box in the Catch names the
        ' step that failed.
        Dim msg As String = ""

        FIL_SaveObjList = False
        Dim sw As StreamWriterEx = Nothing

        Try

            msg = rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Open")
            '　CSV書き込み用にオープン
            sw = FIL_OpenObjCsv(FName, DispName, 4, CommentFlg)

            '　カーソルセット
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            '　書き込み
            msg = rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Write")

            '　ヘッダー書き込み
            sw.PrintLine("#" & New String("-", 46))
            ' Header needs at least two entries. Index 0 and index 1 each get their own "#" line
            ' under a dashed separator.
            sw.PrintLine("#" & Header(0))
            sw.PrintLine("#" & New String("-", 46))
            sw.PrintLine("#" & Header(1))

            Dim wLine As String
            Dim wStr As String = ""
            Dim i As Integer

            '　画面上にあるGLB_GP_ParaCount項目分を繰り返し。(GLB_ParaMenuの中で項目を探すと遅い)
            '　ファイルには画面上にあるパラメータしか記録しない。
            For i = 0 To Glb0.GLB_GP_ParaCount - 1
                ' Bit &H80 of the menu entry's Attrib marks parameters that are left out of the
                ' file; only entries with the bit clear are written. The menu is indexed directly
                ' by each on-screen entry's Assort and No rather than searched.
                If (GLB_ParaMenu(GLB_GP_Para(i).Assort, GLB_GP_Para(i).No).Attrib And &H80) = 0 Then
                    '　表示用の値　VSはそのまま、それ以外は変換処理する
                    If Glb0.GLB_GP_Para(i).Type = "VS" Then
                        wStr = Glb0.GLB_GP_Para(i).Value
                    Else
                        ' Non-VS values go through UTY_ExchgDec, which is given the on-screen
                        ' index i, to get their display form; VS values are written exactly as
                        ' stored.
                        wStr = UTY_ExchgDec(Glb0.GLB_GP_Para(i).Value, i)
                    End If
                    ' Row layout is MainIndex,SubIndex,"Name",value,Assort,No: six fields, with
                    ' only the name quoted.
                    wLine = GLB_GP_Para(i).MainIndex & "," &
                            GLB_GP_Para(i).SubIndex & "," &
                            """" & GLB_GP_Para(i).Name & """," &
                            wStr & "," &
                            GLB_GP_Para(i).Assort.ToString & "," &
                            GLB_GP_Para(i).No.ToString
                    sw.PrintLine(wLine)
                End If
            Next

            ' The writer is closed with an empty message before True is returned.
            FIL_CloseCsv(sw, "")

            FIL_SaveObjList = True


        Catch ex As Exception
            ' The Catch closes a writer that was already opened, shows the stage message with the
            ' error text, and returns False.
            If sw IsNot Nothing Then sw.Close()
            MsgBox(msg + " : " + ErrorToString(), vbOKOnly, rm.GetString("uty_uty_UTY_UTY_ErrBox_error").ToString)
            FIL_SaveObjList = False
        Finally

            ' The default cursor is restored on both success and failure.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Function
    ''
    '【機能】  指定されたファイルに対してStreamWriterオブジェクト生成
    '
    '【戻り値】StreamWriterEx
    '
    '【機能説明】
    '
    '【備考】
    '
    ''' <summary>
    ''' 指定されたファイルに対してStreamWriterオブジェクト生成
    ''' </summary>
    ''' <param name="FName">[in] セーブファイル名</param>
    ''' <param name="DispName">[in] 身替わりファイル名</param>
    ''' <param name="ItemCount">[in] 項目数</param>
    ''' <returns>StreamWriterEx</returns>
    Private Function FIL_OpenObjCsv(ByRef FName As String, ByRef DispName As String, ByVal ItemCount As Integer, ByVal CommentFlg As Short) As StreamWriterEx

        Err.Clear()
        ' Errors here do not throw; Err is tested once, right after the writer is constructed. A
        ' failed open is logged and returns at once, with no header rows written.
        On Error Resume Next

        ' False means the file is overwritten rather than appended; the encoding name comes from
        ' the EncordName resource.
        Dim sw As New StreamWriterEx(FName, False, Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
        Dim j As Short

        ' エラー処理
        If Err.Number <> 0 Then
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & FName & ".", 1)
            Return sw
        End If

        '　項目名
        sw.PrintLine(DispName & "".PadRight((ItemCount - 1), ","c))

        ' The MODEL row already has four fields, so it is padded by ItemCount-4, clamped at 0.
        ' With ItemCount 4 it gets no extra commas.
        j = (ItemCount - 4)
        If (ItemCount - 4) <= 0 Then j = 0

        sw.PrintLine("MODEL," & Glb0.GLB_SeriesMei & "," & Glb0.GLB_KiSyuMei & "," & Glb0.GLB_SerialNo & "".PadRight(j, ","c))

        '　コメント行
        Dim sb As New Text.StringBuilder
        sb.Append("OBJM COMMENT")

        ' Twenty comment fields follow the tag. Only a CommentFlg of 4 or 6 fills them from that
        ' row of Glb0.GLB_Comment; any other value still writes all 20 commas, leaving the fields
        ' empty, so the row always has 21 fields before padding.
        For index = 0 To 19
            sb.Append(",")
            If CommentFlg = 4 Then
                sb.Append(Glb0.GLB_Comment(4, index))
            End If
            If CommentFlg = 6 Then
                sb.Append(Glb0.GLB_Comment(6, index))
            End If
        Next

        ' Padding is ItemCount-1-20, floored at 0; with 4 this is -17, so 0. The same j is passed
        ' on to PutCPUVER_CSV.
        j = (ItemCount - 1) - 20
        If j <= 0 Then j = 0
        sb.Append("".PadRight(j, ","c))

        sw.PrintLine(sb.ToString())
        PutCPUVER_CSV(sw, j)

        '　モーター機種
        If Glb0.GLB_MotModel.Active Then
            ' The motor row has three fields, so ItemCount-3 commas (1 for ItemCount 4) bring it
            ' to four columns.
            j = (ItemCount - 3)
            sw.PrintLine("MOTOR MODEL," & Glb0.GLB_MotModel.Model & "," & Glb0.GLB_MotSerialNo & "".PadRight(j, ","c))
            ' The encoder comment line is written only when an encoder name is set.
            If GlbVer.GLB_DefEncName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefEncName & "(" & GlbVer.GLB_DefEncPpr & ")" & "".PadRight((ItemCount - 1), ","c))
            End If
        Else
            sw.PrintLine("MOTOR MODEL" & "".PadRight((ItemCount - 1), ","c))
        End If

        ' The scale comment line needs both the enabled flag and a non-empty scale name.
        If GlbVer.GLB_DefScaleEnabled Then
            If GlbVer.GLB_DefScaleName <> "" Then
                sw.PrintLine("#" & GlbVer.GLB_DefScaleName & "(" & GlbVer.GLB_DefScaleID & ")" & "".PadRight((ItemCount - 1), ","c))
            End If
        End If
        '　コメント
        j = (ItemCount - 2)
        sw.PrintLine("#" & "".PadRight((ItemCount - 1), ","c))

        '　ファイル名 
        If CultureInfo.CurrentCulture.Name = "en-US" Then
            ' For en-US and ja-JP this line holds the resource label, the full path and ")". Any
            ' other culture writes DispName instead.
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & FName & ")" & "".PadRight((ItemCount - 1), ","c))
        ElseIf CultureInfo.CurrentCulture.Name = "ja-JP" Then
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & FName & ")" & "".PadRight((ItemCount - 1), ","c))
        Else
            sw.PrintLine("#" & DispName & "".PadRight((ItemCount - 1), ","c))
        End If

        '　日付
        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString & Now.ToString("yyyy/MM/dd HH:mm:ss", GLB15.JPNCulture) & "".PadRight((ItemCount - 1), ","c))

        ' The date row just above is formatted with GLB15.JPNCulture, so its layout does not
        ' follow the current culture. The writer is returned open, positioned after the header,
        ' and the caller writes data rows and closes it.
        Return sw

    End Function

    '■2020.08.04 エクストラクション項目
    Public Function FIL_SaveExtraction(ByVal Path As String, ByVal m_ObjExtraction As String, ByRef EncordChange As Boolean) As Boolean

        FIL_SaveExtraction = False
        '　エラー処理
        On Error Resume Next

        Dim sw As StreamWriterEx

        ' An empty path returns False without touching the disk; a missing folder is created first
        ' by chk_ObjFolder.
        If Path = "" Then Exit Function

        '　フォルダが無ければ、フォルダを作成
        If chk_ObjFolder(Path) = False Then
            Exit Function
        End If

        '　CSV書き込み用にオープン
        sw = FIL_OpenCsv(Path, m_ObjExtraction, 12, rm.GetString("DEFFIL_DEFFIL_FIL_SaveObjectSelect_Write"))

        '　書き込み
        Dim msg As String = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Open").ToString
        ' Under On Error Resume Next, failures set Err instead of throwing. UTY_ErrBox is
        ' consulted with a stage message after the open and write, and again after the close; the
        ' function returns False whenever it reports True.
        If UTY_ErrBox(msg) Then Exit Function
        FIL_PutCsv(sw, "OBJECT EXTRACTION", 0, 0, EncordChange)
        FIL_CloseCsv(sw, rm.GetString("ObjectSelectWritingCompleted"))

        msg = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
        If UTY_ErrBox(msg) Then Exit Function

        FIL_SaveExtraction = True

    End Function

    ''' <summary>
    ''' Writes the extraction block: an EXT OBJECT tag padded to three columns, then "#" explanation
    ''' lines, then one MainIndex,SubIndex,Assort,No row per element. FIL_LoadObjectList reads this
    ''' layout back: it skips the tag row, GetDiscernment drops the "#" rows, and SetIndexExtraction
    ''' parses the four-field rows.
    ''' </summary>
    Private Sub Put_OBJECT_CSV(ByRef sw As StreamWriterEx, ByVal i As Integer)
        On Error Resume Next

        Dim j As Short
        j = 2
        sw.PrintLine("EXT OBJECT" & "".PadRight(j, ","c))

        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_OBJ_ExtObjExplanation"))
        sw.PrintLine("#MainIndex,SubIndex,Assortment,No")

        sw.PrintLine("#" & New String("-", 46))
        ' j is reused as the loop index and runs over every element of ExtractionList by the
        ' array's length.
        For j = 0 To ExtractionList.Length - 1
            sw.PrintLine(ExtractionList(j).MainIndex & "," & ExtractionList(j).SubIndex & "," & ExtractionList(j).Assort.ToString & "," & ExtractionList(j).No.ToString)
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the directory part of FName already exists or is created here. A creation
    ''' failure shows an error box and returns False.
    ''' </summary>
    Private Function chk_ObjFolder(ByVal FName As String) As Boolean
        Dim tgtFolder As String
        chk_ObjFolder = False
        tgtFolder = IO.Path.GetDirectoryName(FName)

        ' ファイル先のフォルダを作成する
        If IO.Directory.Exists(tgtFolder) = False Then

            Try
                IO.Directory.CreateDirectory(tgtFolder)

            Catch ex As Exception
                MsgBox(rm.GetString("CopyInitError_Message"), MsgBoxStyle.OkOnly, rm.GetString("CopyInitError_Title").ToString)
                Exit Function
            End Try

        End If
        '　ここまで来ていればOK
        chk_ObjFolder = True
    End Function

    Public Function FIL_CheckObjectCsv(ByVal frmname As String, Optional ByVal CommentFlg As Short = 4) As Boolean

        FIL_CheckObjectCsv = False

        Try
            Dim fName As String = ""

            'ダイアログによるファイル名取得
            com.ComResume = False
            ' ComResume is cleared before the dialog opens. If it is set afterwards, communication
            ' resumed while the dialog was open, and the load is abandoned.
            fName = FIL_SelectFile("obj", "read", F_FILTER_OBJ)

            ' An empty name means the dialog was cancelled; the function returns False with no
            ' message.
            If fName = "" Then Exit Function

            If com.ComResume Then
                If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                    MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(rm.GetString("CommunicationResumeError"))
                End If
                Exit Function
            End If

            ' The comparison is exact and case-sensitive, so "a.OBJ5" is rejected.
            ' FIL_LoadExtraction, by contrast, lowercases its ".ods5" check.
            If IO.Path.GetExtension(fName) <> ".obj5" Then
                MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
                Exit Function
            End If

            If Fil_SerieseCheck(fName) = False Then Exit Function

            Dim init As Boolean = False
            Dim UseObjChk As Boolean = False
            ' CommentFlg (default 4) is passed through, choosing which comment slot the loader
            ' uses.
            If CsvFil.FIL_CSVLoadName(fName, init, UseObjChk, CommentFlg) Then

                Select Case frmname
                    Case "FrmBlkLoad", "FrmBlockEditor"
                        ' The status shows only the text after the last backslash:
                        ' "C:\data\a.obj5" gives "a.obj5". A name with no backslash gives
                        ' LastIndexOf -1, so the whole name is kept.
                        FrmBlockEditor.SetParameterStatus(BlkSet.toFile, fName.Substring(fName.LastIndexOf("\") + 1))
                    Case "FrmObjLoad", "FrmObjectMonitor"
                        FrmObjectMonitor.SetObjectStatus(ObjSet.toFile, fName.Substring(fName.LastIndexOf("\") + 1))
                    ' Unknown form names fall back to updating the object monitor.
                    Case Else
                        FrmObjectMonitor.SetObjectStatus(ObjSet.toFile, fName.Substring(fName.LastIndexOf("\") + 1))
                End Select


                FIL_CheckObjectCsv = True
            Else
                MsgBox(rm.GetString("ReadingFailed").ToString, vbOKOnly, rm.GetString("ReadError"))

                FIL_CheckObjectCsv = False
            End If

        Catch ex As Exception
            MsgBox(rm.GetString("ReadingFailed").ToString & " : " & ex.Message, vbOKOnly, rm.GetString("ReadError"))

        End Try

    End Function

    Public Function FIL_ReadDefaultObj(ByVal frmname As String) As Boolean
        Try

            FIL_ReadDefaultObj = False
            Dim series As String = ""
            Dim comment As String = ""
            Dim motorserno As String = ""
            ' Each series has its own default file at ini\def\<series>\DefaultObjectData.obj5
            ' under the application data path.
            Dim fName As String = UTY_AppDataFullPath("ini\def\" + GLB_SeriesMei + "\" + "DefaultObjectData.obj5")
            ' If GetFileComment reports False, the function stops without a message.
            If GetFileComment(fName, series, comment, motorserno) = False Then Exit Function

            ' The user is asked only when the file names a series that is non-empty and different
            ' from the current one; a file with no series loads without asking.
            If series <> "" AndAlso series <> GLB_SeriesMei Then
                com.ComResume = False
                If UTY_Sure(rm.GetString("FrmMonitor_FrmMonitor_FileSeriesNG").ToString, "よろしいですか？") = False Then Exit Function

                ' ComResume is checked after the confirmation prompt, since communication can
                ' resume while the prompt is open.
                If com.ComResume Then
                    If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                        MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                    Else
                        MsgBox(rm.GetString("CommunicationResumeError"))
                    End If
                    Exit Function
                End If

            End If

            Dim init As Boolean = False
            Dim UseObjChk As Boolean = False
            ' The default file is always loaded with comment slot 4.
            If CsvFil.FIL_CSVLoadName(fName, init, UseObjChk, 4) = False Then
                MsgBox(rm.GetString("ReadingFailed").ToString, vbOKOnly, rm.GetString("ReadError"))
                Exit Function
            End If

            Select Case frmname
                Case "FrmBlkLoad", "FrmBlockEditor"
                    ' The status is set to the default source with an empty name, because no
                    ' user-chosen file is involved.
                    FrmBlockEditor.SetParameterStatus(BlkSet.toDef, "")
                Case "FrmObjLoad", "FrmObjectMonitor"
                    FrmObjectMonitor.SetObjectStatus(ObjSet.toDef, "")
                Case Else
                    FrmObjectMonitor.SetObjectStatus(ObjSet.toDef, "")
            End Select


            FIL_ReadDefaultObj = True
        Catch ex As Exception
            MsgBox(rm.GetString("ReadingFailed").ToString & " : " & ex.Message, vbOKOnly, rm.GetString("ReadError"))

        End Try

    End Function

    '■2020.08.04 エクストラクション項目
    Public Function FIL_LoadExtraction(ByRef FName As String) As Boolean
        Dim Ret As Boolean
        FIL_LoadExtraction = False

        If FName = "" Then Exit Function
        '　拡張子が.ods5でない場合は、処理しない。

        If LCase(Right(FName, 5)) <> ".ods5" Then Exit Function

        com.ComResume = False
        Ret = FIL_LoadObjectList(FName)
        ' A communication resume during the load overrides success: Ret becomes False and a
        ' message is shown. The global list FIL_LoadObjectList has already rebuilt is left as it
        ' is.
        If com.ComResume Then
            If Glb0.GLB_CommType = Glb0.EnumCommType.usewifi Then
                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
            Else
                MsgBox(rm.GetString("CommunicationResumeError"))
            End If
            Ret = False
        ElseIf Not Ret Then
            MsgBox(rm.GetString("ReadingFailed").ToString, vbOKOnly, rm.GetString("ReadError"))
        End If


        If Ret Then FIL_LoadExtraction = True

    End Function

    Private Function FIL_LoadObjectList(ByRef FName As String) As Boolean
        Dim item() As String
        Dim sr As StreamReaderEx = Nothing

        FIL_LoadObjectList = False

        Try

            'ファイル存在チェック
            If Not My.Computer.FileSystem.FileExists(FName) Then
                ' A missing file is logged and returns False before the global list is touched.
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
                Exit Function
            End If

            '　CSVファイル読込（パラメータ、コメント記録用）
            sr = New StreamReaderEx(FName, Text.Encoding.GetEncoding(rm.GetString("EncordName")))
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString + FName, 4)

            '　カーソルセット
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            '　ObjectDataか？
            item = GetDiscernment(sr)
            ' The first non-comment row must begin with ObjectData. Otherwise Exit Try leaves
            ' through the Finally, returning False with the list unchanged.
            If item(0) <> "ObjectData" Then
                Exit Try
            End If


            ' The count is reset to 0 and the array to a single initialized slot; the first
            ' SetIndexExtraction call resizes to upper bound 0 and reuses that slot.
            Project1.Glb0.ExtractionListCount = 0
            ReDim Project1.Glb0.ExtractionList(0)   '　インデックスを０にする為
            Project1.Glb0.ExtractionList(0).Initialize()     '　Object初期化

            ' The loop ends only on CSV END or END. GetDiscernment returns CSV END at end of file
            ' or on any read error, so a file without an END row still finishes and returns True.
            Do
                '　項目の取得
                item = GetDiscernment(sr)

                Select Case item(0)
                    Case "CSV END", "END"
                        '　終了
                        Exit Do
                    ' EXT OBJECT tag rows are ignored; every other row is appended as an entry.
                    Case "EXT OBJECT"
                    Case Else

                        '　エクストラクションリストにセット
                        SetIndexExtraction(item)

                End Select

            Loop

            FIL_LoadObjectList = True
            Exit Try

        Catch ex As Exception
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG") + FName, 4)
        Finally
            ' The Finally closes the reader on every path and restores the cursor.
            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try


    End Function

    ''
    '【機能】ファイル識別　　
    '
    '【戻り値】: String()       カンマ区切り項目   
    '    MainIndex,SubIndex,NAME,表示値,Assort,No
    '【機能説明】
    '
    '【備考】
    '
    Private Function GetDiscernment(ByRef sr As StreamReaderEx) As String()

        Dim Item() As String
        Dim tmp As String

        Try

            ' Returns the comma-split fields of the next non-comment row; at end of file it
            ' returns the single element "CSV END".
            If sr.getEof Then
                ReDim Item(0)
                Item(0) = "CSV END"
                Return Item
            End If
            Do
                tmp = sr.LineInput()

                'ホームへ/ドライブでパラメータを読み込むと、備考が入ってしまう。備考が入らないようにする
                Item = Split(tmp, ",")

                tmp = Trim(Item(0))

                ' Only the trimmed first field decides how a row is handled, and a leading "#"
                ' skips it. A blank first field makes Substring throw, and the Catch turns that
                ' into CSV END, so reading stops at that row.
                If tmp.Substring(0, 1) <> "#" Then

                    ' END rows collapse to a single element. Other rows are returned as the full
                    ' Split, with their fields untrimmed.
                    If tmp = "CSV END" Or tmp = "END" Then
                        'CSV終了
                        ReDim Item(0)
                        Item(0) = tmp
                        Return Item
                    Else
                        Exit Do
                    End If

                End If

                ' Reaching end of file right after a comment row also yields CSV END.
                If sr.getEof Then
                    ReDim Item(0)
                    Item(0) = "CSV END"
                    Return Item
                End If
            Loop

        Catch ex As Exception
            ReDim Item(0)
            Item(0) = "CSV END"
        End Try

        Return Item

    End Function

    ''' <summary>
    ''' Appends one entry at index ExtractionListCount and then increments the count; each call
    ''' grows the array by one element with ReDim Preserve.
    ''' </summary>
    Public Sub SetIndexExtraction(ByRef GetItem() As String)
        Dim i As Integer
        Dim cnt As Integer

        cnt = GetItem.Length - 1
        ReDim Preserve Project1.Glb0.ExtractionList(Project1.Glb0.ExtractionListCount)

        Project1.Glb0.ExtractionList(Glb0.ExtractionListCount).Initialize()

        For i = 0 To cnt
            Select Case i
                Case 0
                    '　Index# GLB_MENUのMAININDEX項目
                    Project1.Glb0.ExtractionList(Project1.Glb0.ExtractionListCount).MainIndex = Trim(GetItem(i))
                Case 1
                    '　Index# GLB_MENUのSUBINDEX項目
                    Project1.Glb0.ExtractionList(Project1.Glb0.ExtractionListCount).SubIndex = Trim(GetItem(i))
                ' Assort and No are assigned only when numeric; otherwise they keep their
                ' Initialize values. Fields past the fourth are ignored, and missing fields keep
                ' defaults. Example: " 3, 1,2,15" gives MainIndex "3", SubIndex "1", Assort 2 and
                ' No 15, and the count goes from 0 to 1.
                Case 2
                    '　aasortment
                    If IsNumeric(GetItem(i)) Then Project1.Glb0.ExtractionList(Project1.Glb0.ExtractionListCount).Assort = GetItem(i)
                Case 3
                    'No
                    If IsNumeric(GetItem(i)) Then Project1.Glb0.ExtractionList(Project1.Glb0.ExtractionListCount).No = GetItem(i)

                Case Else
                    Exit For
            End Select
        Next

        ' The count advances even when some fields were non-numeric or missing.
        Project1.Glb0.ExtractionListCount += 1

    End Sub

End Module
End Namespace
