' Reads the comment sections of saved data files into the shared comment table, checks a file's
' series name against the one currently in use, and saves string lists and the frequency smoothing
' setting as CSV. Each per-type loader checks for an empty name and, for some types, the file
' extension, then calls FIL_CSVLoadNameComment and turns a failure into a message box.
' GetFileComment chooses the loader by extension. Before loading, it moves the live GLB_Comment
' table into GLB_Comment_Back; afterwards it moves it back, so a lookup leaves the caller's
' comments as they were. Fil_SerieseCheck and Fil_ConditionCheck build on these lookups and show
' an error message when the read fails.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module DefFil

    '****************************************************************
    '      名称 : FIL_LoadWaveCondComment
    '      機能 : Waveファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadWaveCondComment(ByRef FName As String, Optional ByVal ErrDisp As Boolean = True) As Boolean

        Dim ReData As Boolean

        ' The wave file version is set before the name is checked, so even an empty or rejected
        ' name leaves PVT_WavVersion at DatVer2.
        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2

        FIL_LoadWaveCondComment = False

        ' An empty name shows no message and returns False, the value set just above.
        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            ' The check is case-insensitive, so "A.WGC5" is accepted, but only the last five
            ' characters are compared; any name ending in ".wgc5" or ".wgc6" passes.
            If (LCase(Right(FName, 5)) <> ".wgc5") And (LCase(Right(FName, 5)) <> ".wgc6") Then
                '---ファイルが異なるため、読込みエラー
                If ErrDisp Then
                    ' ErrDisp = False lets a caller try a file quietly and handle the False result
                    ' itself.
                    MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_Read").ToString)
                End If
            Else
                '---ファイル読込み処理
                ReData = FIL_CSVLoadNameComment(FName, False, True)
                If ReData = False Then
                    '---読込みエラー
                    If ErrDisp Then
                        MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_Read").ToString)
                    End If
                Else
                    ' True means only that the CSV comment reader reported success; the comments
                    ' are then in the shared table, not returned.
                    FIL_LoadWaveCondComment = True
                End If
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadWaveDataComment
    '      機能 : Waveファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadWaveDataComment(ByRef FName As String, Optional ByVal ErrDisp As Boolean = True) As Boolean

        Dim ReData As Boolean

        ' This loader does no extension check of its own; GetFileComment sends it only names
        ' ending in ".wgd5" or ".wgd6".
        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2

        FIL_LoadWaveDataComment = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            '---ファイル読込み処理
            ReData = FIL_CSVLoadNameComment(FName, False, True)
            ' A failed read shows the message with the wave-data title only when ErrDisp is True.
            If ReData = False Then
                '---読込みエラー
                If ErrDisp Then
                    MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveData_read").ToString)
                End If
            Else
                FIL_LoadWaveDataComment = True
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadWaveDataParaComment
    '      機能 : Waveファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadWaveDataParaComment(ByRef FName As String, Optional ByVal ErrDisp As Boolean = True) As Boolean

        Dim ReData As Boolean

        PVT_WavVersion = EnumWaveFileVersion.GCTONE_DatVer2

        FIL_LoadWaveDataParaComment = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            ' Parameter-type wave files (".wgp5"/".wgp6") are the only ones read with True as the
            ' second argument of FIL_CSVLoadNameComment.
            If (LCase(Right(FName, 5)) <> ".wgp5") And (LCase(Right(FName, 5)) <> ".wgp6") Then
                '---ファイルが異なるため、読込みエラー
                If ErrDisp Then
                    MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
                End If
            Else
                '---ファイル読込み処理
                ReData = FIL_CSVLoadNameComment(FName, True, True)
                If ReData = False Then
                    '---読込みエラー
                    If ErrDisp Then
                        MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveDataPara_Read").ToString)
                    End If
                Else
                    FIL_LoadWaveDataParaComment = True
                End If
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadFreqComment
    '      機能 : Freqファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadFreqComment(ByRef FName As String) As Boolean

        Dim ReData As Boolean

        ' The frequency, parameter and object loaders take no ErrDisp flag, so a failed read
        ' always shows a message box.
        FIL_LoadFreqComment = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            '---ファイル読込み処理
            ReData = FIL_CSVLoadNameComment(FName, False, True)
            If ReData = False Then
                '---読込みエラー
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadFreq_Read").ToString)
            Else
                FIL_LoadFreqComment = True
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadParaComment
    '      機能 : パラメータファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadParaComment(ByRef FName As String) As Boolean

        Dim ReData As Boolean

        FIL_LoadParaComment = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            '---ファイル読込み処理
            ReData = FIL_CSVLoadNameComment(FName, False, True)
            If ReData = False Then
                '---読込みエラー
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadPara_Read").ToString)
            Else
                FIL_LoadParaComment = True
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadObjComment
    '      機能 : 外部定数オブジェクトファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadObjComment(ByRef FName As String) As Boolean

        Dim ReData As Boolean

        FIL_LoadObjComment = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            '---ファイル読込み処理
            ReData = FIL_CSVLoadNameComment(FName, False, True)
            ' The object file's read error uses the same title string as the parameter file.
            If ReData = False Then
                '---読込みエラー
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadPara_Read").ToString)
            Else
                FIL_LoadObjComment = True
            End If
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadNameComment
    '      機能 : ファイル条件のコメント読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Function FIL_LoadNameComment(ByRef FName As String, Optional ByRef EndByError As Boolean = False, Optional ByRef EncordChange As Boolean = False) As Boolean
        ' Reads a comment file group by group. A group header is followed by its maximum data
        ' number, then by DATA entries until END or another command. Each entry is handed to the
        ' Get...COMMENT reader for that group.
        Dim Buf As String
        Dim Data As Short
        Dim aDatNo As Short
        Dim PrgMax As Short
        Dim Cmd As String
        Dim ReWriteWid As Short
        Dim ssr As StreamReaderEx

        ' Cmd starts empty so that an error before the first command read does not leave it unset.
        Cmd = ""
        FIL_LoadNameComment = False
        Err.Clear()
        ' From here on, errors do not throw; every step tests Err.Number to decide whether to
        ' continue or leave a loop.
        On Error Resume Next
        ' A missing file is logged and returns False, with no message box.
        If My.Computer.FileSystem.FileExists(FName) = False Then
            FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString & FName, 4)
            FIL_LoadNameComment = False
        Else
            ' EncordChange chooses the encoding named in the resource "EncordName"; otherwise the
            ' file is read as UTF-16.
            If EncordChange Then
                ssr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                ssr = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))
            End If
            If Err.Number Then
                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_NG").ToString & FName, 4)
            Else
                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_OK").ToString & FName, 4)
                ' ReWriteWid sets how often the status bar and progress bar are refreshed: after
                ' every 31 DATA entries, because Data is reset only when it passes 30.
                ReWriteWid = 30
                Cursor.Current = Cursors.WaitCursor
                '******* Read Comment Data
                Do While 1
                    Buf = DEFFIL_GetStr(ssr)
                    ' Only the four COMMENT headers and "DEF END" are recognised; any other line
                    ' is skipped with Continue Do while no error is pending.
                    Select Case Buf
                        Case "PARA COMMENT"
                            PrgMax = DEFFIL_GetVal(ssr)
                            Exit Select
                        Case "WAVE COMMENT"
                            PrgMax = DEFFIL_GetVal(ssr)
                            Exit Select
                        Case "FREQ COMMENT"
                            PrgMax = DEFFIL_GetVal(ssr)
                            Exit Select
                        Case "STEP COMMENT"
                            PrgMax = DEFFIL_GetVal(ssr)
                            Exit Select
                        Case "DEF END"
                        ' "DEF END" falls through to the checks below, so it is logged as a group
                        ' and then ends the outer loop.
                        Case Else
                            ' If a read error is set on an unrecognised line, control falls
                            ' through so the Err test below leaves the loop instead of retrying
                            ' forever.
                            If Err.Number = 0 Then Continue Do
                    End Select
                    ' Here the outer loop ends either at "DEF END" or when a read sets Err.
                    If Err.Number Then Exit Do
                    FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_DataGroup").ToString & Buf, 1)
                    If Buf = "DEF END" Then Exit Do

                    ' Reads the entries of one group. END or any other command that is not DATA
                    ' ends the group, and the outer loop then looks for the next header.
                    Do
                        Cmd = DEFFIL_GetCmd(ssr)
                        If Err.Number Then Exit Do
                        ' The command that ends the group has already been consumed, so the outer
                        ' loop continues from the line after it.
                        If Cmd = "END" Then
                            Exit Do
                        ElseIf Cmd <> "DATA" Then
                            Exit Do
                        End If
                        aDatNo = DEFFIL_GetVal(ssr)
                        ' Data is not reset between groups. For example, the 31st entry of the
                        ' file makes Data 31 and triggers a refresh, even if those entries come
                        ' from two groups.
                        Data += 1
                        If Data > ReWriteWid Then
                            Data = 0
                            Panaterm.UpdStat(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_File").ToString & FName & rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Read").ToString & Buf & ":" & CStr(aDatNo))
                            ' PrgMax comes from the value after the current group's header, so the
                            ' progress bar is scaled per group.
                            Panaterm.UpdPbar(aDatNo, PrgMax)
                            ' Lets the UI process events so the status text is repainted during a
                            ' long read.
                            Call GLB_SelretiaDoEvents()
                        End If
                        If Err.Number Then Exit Do
                        ' The entry is parsed by the reader that matches the group header saved in
                        ' Buf. The True argument is passed to every reader.
                        Select Case Buf
                            Case "PARA COMMENT"
                                GetPARACOMMENT(ssr, aDatNo, True)
                                Exit Select
                            Case "WAVE COMMENT"
                                GetWAVECOMMENT(ssr, aDatNo, True)
                                Exit Select
                            Case "FREQ COMMENT"
                                GetFREQCOMMENT(ssr, aDatNo, True)
                                Exit Select
                            Case "STEP COMMENT"
                                GetSTEPCOMMENT(ssr, aDatNo, True)
                                Exit Select
                            Case Else
                                FrmLog.log(rm.GetString("DEFFIL_DEFFIL_FIL_LoadName_Error").ToString & Buf, 1)
                        End Select
                    Loop Until Err.Number
                Loop

                ' The stream is closed on every path that opened it, including when the loops
                ' ended on an error.
                ssr.Close()
                ssr.Dispose()
                Cursor.Current = Cursors.Default
                ' Once the file has opened, True is returned whatever ended the loops.
                FIL_LoadNameComment = True
            End If
        End If

    End Function

    '****************************************************************
    '      名称 : GetFileComment
    '      機能 : ファイルのコメント情報の取得
    '      返り値 : 
    '      変更 : 
    '      コメント :
    '****************************************************************
    Public Function GetFileComment(ByVal FName As String, ByRef PVT_Model As String, ByRef PVT_Kisyu As String, ByRef PVT_Comment As String) As Boolean

        ' PVT_ReadPath chooses which row of GLB_Comment GetParaKey reads the comment from.
        Dim ReData As Boolean, PVT_ReadPath As String


        '***** ファイルのコメント情報の取得
        PVT_Model = ""
        ' The outputs are cleared first, so a failed lookup returns empty strings rather than
        ' values from the caller.
        PVT_Kisyu = ""
        PVT_Comment = ""

        ' Saves the live comment table in GLB_Comment_Back and clears GLB_Comment, so the loader
        ' below fills an empty table.
        Call ShelterParaComment(GLB_Comment, GLB_Comment_Back)

        '--------------------------------------------------------------automatic
        Select Case Microsoft.VisualBasic.Right(FName, 5)
            ' Select Case compares the extension exactly, with upper and lower case kept distinct.
            ' For example, ".WGC5" does not match here and goes to Case Else.
            Case ".wgc5", ".wgc6"
                ReData = FIL_LoadWaveCondComment(FName)
                PVT_ReadPath = "wgd"
            Case ".wgd5", ".wgd6"
                ReData = FIL_LoadWaveDataComment(FName)
                PVT_ReadPath = "wgd"
            Case ".wgp5", ".wgp6"
                ReData = FIL_LoadWaveDataParaComment(FName)
                PVT_ReadPath = "wgd"
            Case ".fcc5", ".fcd5", ".fcp5"
                ReData = FIL_LoadFreqComment(FName)
                PVT_ReadPath = "idt"
            Case ".prm5"
                ReData = FIL_LoadParaComment(FName)
                PVT_ReadPath = "prm"
            Case ".obj5"
                ReData = FIL_LoadObjComment(FName)
                PVT_ReadPath = "obj"
            ' An unknown extension is read through FIL_LoadTree, and its result is not checked;
            ' ReData is forced to True and the "prm" row is used.
            Case Else
                ReData = True
                Call FIL_LoadTree(FName, "D2", 0, True)
                PVT_ReadPath = "prm"
        End Select

        '---------------------------------------------automat
        '---ファイル読込み処理

        If ReData = False Then
            GetFileComment = False
        Else
            ' The model and machine names come from GLB_SeriesMei2 and GLB_KiSyuMei2, as left by
            ' the load above, not from the comment table itself.
            GetFileComment = GetParaKey(PVT_Model, PVT_Kisyu, PVT_Comment, PVT_ReadPath)
        End If
        ' Restores the caller's table from GLB_Comment_Back. This runs on success and on failure,
        ' and the comments just loaded are discarded.
        Call ShelterParaComment(GLB_Comment_Back, GLB_Comment)

    End Function


    '****************************************************************
    '      機能 : プログラムヘッダーのコメントの更新
    '      変更 :     
    '      コメント :
    '**************************************************************
    Private Function GetParaKey(ByRef PVT_Model As String, ByRef PVT_Kisyu As String, ByRef PVT_Comment As String, ByRef PVT_Path As String) As Boolean
        Dim PVT_index As Integer

        GetParaKey = False
        ' If the first cell of the table holds the error-file text from the resources, the load is
        ' treated as failed and False is returned with the outputs unchanged.
        If GLB_Comment(0, 0) <> rm.GetString("FrmPrmSel_FrmPrmSel_ErrFile").ToString Then

            ' Maps the file kind to a table row: prm 0, wgd 1, idt 2, ncp 3, obj 4. Any other
            ' value falls back to row 0.
            Select Case PVT_Path
                Case "prm"
                    PVT_index = 0
                Case "wgd"
                    PVT_index = 1
                Case "idt"
                    PVT_index = 2
                Case "ncp"
                    PVT_index = 3
                Case "obj"
                    PVT_index = 4
                Case Else
                    PVT_index = 0
            End Select

            ' Only column 0 of the chosen row is returned as the comment.
            PVT_Comment = GLB_Comment(PVT_index, 0)
            PVT_Model = GLB_SeriesMei2
            PVT_Kisyu = GLB_KiSyuMei2
            GetParaKey = True
        End If

    End Function
    '****************************************************************
    '      機能 : プログラムコメントの入れ替え
    '      変更 :     
    '      コメント :
    '**************************************************************
    Private Sub ShelterParaComment(ByVal FromData As String(,), ByVal ToData As String(,))
        Dim PVT_i As Integer, PVT_j As Integer
        ' Copies a fixed 7 by 20 block, rows 0 to 6 and columns 0 to 19, and clears each source
        ' cell after copying. Arrays are reference types, so ByVal still changes the caller's
        ' arrays, and both must be at least that size.
        For PVT_i = 0 To 6
            For PVT_j = 0 To 19
                ToData(PVT_i, PVT_j) = FromData(PVT_i, PVT_j)
                FromData(PVT_i, PVT_j) = Nothing
            Next
        Next
    End Sub
    '****************************************************************
    '      名称 : Fil_SerieseCheck
    '      機能 : パラメータシリーズ名をチェック
    '      返り値 : OK = True 
    '      変更 : 
    '      コメント :
    '****************************************************************
    Public Function Fil_SerieseCheck(ByRef FName As String) As Boolean
        Dim ReData As Boolean
        Dim Model As String
        Dim Kisyu As String
        Dim Comment As String

        Model = ""
        Kisyu = ""
        Comment = ""

        'シリーズチェック
        '============================
        ReData = GetFileComment(FName, Model, Kisyu, Comment)
        If ReData = False Then
            ''---読込みエラー
            MsgBox(rm.GetString("ReadingFailed"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
        Else
            ' A file whose model name is empty passes the series check without a prompt.
            If Model <> "" Then
                If Model = GLB_SeriesMei Then
                    ''---正常なはず
                Else
                    'エラーの場合回復本当？
                    ComResume = False
                    ' When the file's series differs from GLB_SeriesMei, the user confirms.
                    ' Declining returns False.
                    If Not UTY_Sure(rm.GetString("FrmMonitor_FrmMonitor_FileSeriesNG").ToString, "よろしいですか？") Then
                        ReData = False
                    Else
                        ' ComResume is cleared before the prompt, so only a True set during the
                        ' prompt's call path shows the resume error, not one left from earlier.
                        If ComResume Then
                            If GLB_CommType = EnumCommType.usewifi Then
                                MsgBox(rm.GetString("CommunicationResumeError_Wifi"))
                            Else
                                MsgBox(rm.GetString("CommunicationResumeError"))
                            End If
                            ReData = False
                        End If
                    End If
                End If
            End If
        End If

        ' True means the file was read and its series either matched, was empty, or was accepted
        ' by the user.
        Fil_SerieseCheck = ReData

    End Function

    '****************************************************************
    '      名称 : Fil_ConditionCheck
    '      機能 : データ群ファイルのチェック
    '      返り値 : OK = True 
    '      変更 : 
    '      コメント :
    '****************************************************************
    Public Function Fil_ConditionCheck(ByRef FName As String) As Boolean
        Dim ReData As Boolean
        'データ群チェック
        '============================
        ReData = GetFileCondition(FName)
        If ReData = False Then
            ''---読込みエラー
            MsgBox(rm.GetString("ReadingFailed"), MsgBoxStyle.OkOnly, rm.GetString("ReadError"))
        End If

        ' Returns the result of GetFileCondition unchanged; the message box has already been shown
        ' on failure.
        Fil_ConditionCheck = ReData

    End Function

    '****************************************************************
    '      名称 : GetFileCondition
    '      機能 : データ群ファイルのチェック
    '      返り値 : OK = True 
    '      変更 : 
    '      コメント : 
    '****************************************************************
    Public Function GetFileCondition(ByVal FName As String) As Boolean
        Dim ReData As Boolean

        '***** データ群ファイルの取得

        '--------------------------------------------------------------automatic
        Select Case Microsoft.VisualBasic.Right(FName, 5)
            ' All known non-frequency extensions return False here. Only the frequency types are
            ' actually read, and unknown extensions return True without being read.
            Case ".wgc5", ".wgc6"
                ReData = False
            Case ".wgd5", ".wgd6"
                ReData = False
            Case ".wgp5", ".wgp6"
                ReData = False
            Case ".fcc5", ".fcd5", ".fcp5"
                ReData = FIL_LoadFreqCondition(FName)
            Case ".prm5"
                ReData = False
            Case ".obj5"
                ReData = False
            Case Else
                ReData = True
        End Select

        '---------------------------------------------automat
        '---ファイル読込み処理

        If ReData = False Then
            ' The result is always ReData itself.
            GetFileCondition = False
        Else
            GetFileCondition = True
        End If

    End Function
    '****************************************************************
    '      名称 : FIL_LoadFreqCondition
    '      機能 : Freqファイル条件の読込み
    '      返り値 : 成功 = True 
    '      変更 :
    '      コメント :
    '****************************************************************
    Public Function FIL_LoadFreqCondition(ByRef FName As String) As Boolean

        Dim ReData As Boolean

        FIL_LoadFreqCondition = False

        If FName = "" Then
            ''---ファイル未選択   Nothing
        Else
            '---ファイル読込み処理
            ReData = FIL_CSVLoadNameCondition(FName, False, True)
            ' The frequency condition file is read through FIL_CSVLoadNameCondition with the same
            ' argument pattern as the comment loaders, and a failure always shows a message.
            If ReData = False Then
                '---読込みエラー
                MsgBox(rm.GetString("ReadingFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("DEFFIL_DEFFIL_FIL_LoadFreq_Read").ToString)
            Else
                FIL_LoadFreqCondition = True
            End If
        End If

    End Function


    '**********************************************************************************************************************************************************
    '
    '               SPECIAL FILE
    '
    '**********************************************************************************************************************************************************

    '****************************************************************
    '      名称 : FIL_SaveStringList
    '      機能 : List[string]の保存
    '      返り値 : OK = TRUE
    '      変更 :
    '      コメント : 
    '****************************************************************
    Function FIL_SaveStringList(ByRef FName As String, ByRef DispName As String, ByRef Header As String(), ByRef DataList As String()) As Boolean

        Dim Cmd As String, i As Integer
        Dim filno As StreamWriterEx

        ' Cmd holds the text of the current stage, open or write, so the error message in Catch
        ' says where the save failed.
        Cmd = ""
        FIL_SaveStringList = False
        Try
            ' An empty DataList returns False before any file is opened. A Nothing DataList or
            ' Header throws and is reported through Catch.
            If DataList.Length <= 0 Then
                Exit Function
            End If
            Cmd = rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Open")
            ' Header lines are written first, then DataList(0) framed by two separator lines, then
            ' the remaining entries in order.
            filno = FIL_OpenCsv(FName, DispName, 4, "")
            Cursor.Current = Cursors.WaitCursor

            Cmd = rm.GetString("DEFFIL_DEFFIL_FIL_SavePara_Write")
            For i = 0 To (Header.Length - 1)
                filno.PrintLine(Header(i))
            Next
            filno.PrintLine("#----------------------------------------------")
            filno.PrintLine(DataList(0))
            filno.PrintLine("#----------------------------------------------")
            '最後の空の改行を削除
            For i = 1 To (DataList.Length - 1)
                filno.PrintLine(DataList(i))
            Next

            Call FIL_CloseCsv(filno, "")
            FIL_SaveStringList = True

        Catch ex As Exception
            ' filno is Nothing if opening failed, so close is tried only on a stream that exists.
            If filno IsNot Nothing Then
                ' A failure while closing is swallowed so that the original error message is still
                ' shown.
                Try
                    Call FIL_CloseCsv(filno, "")
                Catch
                End Try
            End If
            MsgBox(Cmd & " : " & ErrorToString(), MsgBoxStyle.OkOnly, rm.GetString("uty_uty_UTY_UTY_ErrBox_error").ToString)
            FIL_SaveStringList = False
        Finally
            ' Finally restores the cursor on every path, including the early exit for an empty
            ' list.
            Cursor.Current = Cursors.Default
        End Try

    End Function
    '****************************************************************
    '      名称 : FUNC(FIL_SaveFrequencySetting) 
    '      機能 : 周波数設定の保存
    '      返り値 : 成功 = True
    '      変更 :
    '      コメント :
    '****************************************************************
    Public Function FIL_SaveFrequencySetting(ByVal Path As String, ByRef Smoothing As Integer) As Boolean
        Dim filno As StreamWriterEx, DispName As String
        Dim Data As String

        FIL_SaveFrequencySetting = False

        ' Errors are handled through Err and UTY_ErrBox rather than exceptions; each UTY_ErrBox
        ' call gets the text of the stage being checked.
        On Error Resume Next
        ' An empty path returns False without opening a file or showing a message.
        If Path = "" Then Exit Function
        DispName = "Frequency setting"

        filno = FIL_OpenCsv(Path, DispName, 12, "")
        Data = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Open").ToString
        ' If opening failed, the function returns False before anything is written.
        If UTY_ErrBox(Data) Then Exit Function
        Call CSV_Write_FrqSmoothing(filno, Smoothing)
        Data = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
        ' The close clears Err, so a write error is checked before it.
        Dim WrFailed As Boolean = UTY_ErrBox(Data)

        FIL_CloseCsv(filno, "")
        ' Either a write error found before the close or an error from the close itself makes the
        ' result False.
        If WrFailed OrElse UTY_ErrBox(Data) Then Exit Function

        FIL_SaveFrequencySetting = True

    End Function
    '****************************************************************
    '      名称 : CSV_Write_FrqSmoothing
    '      機能 : 周波数スムージング設定の書込み
    '      返り値 : 
    '      変更 : 
    '      コメント : 
    '****************************************************************
    Private Sub CSV_Write_FrqSmoothing(ByRef sw As StreamWriterEx, ByRef Smoothing As Integer)
        On Error Resume Next
        Dim Hedder As Short
        ' Hedder is the number of trailing commas padded after the value. For example, Smoothing =
        ' 3 writes "FREQ SMOOTHING,3,,".
        Hedder = 2
        sw.PrintLine("#-----------------------------------------------------")
        sw.PrintLine("# " & rm.GetString("DEFFIL_DEFFIL_PutFREQGRAPHVIEW_Smoothing"))
        sw.PrintLine("#-----------------------------------------------------")
        ' The first three lines start with "#" and hold the heading text; the setting itself is on
        ' this one line.
        sw.PrintLine("FREQ SMOOTHING," & CStr(Smoothing) & "".PadRight(Hedder, ","c))
        ' Write errors are passed over by Resume Next; the last one stays in Err for the caller's
        ' check.
    End Sub


End Module
End Namespace
