' Keeps the parameter grid in step with files, the drive and the printer; GLB_user_use marks which
' class/number cells are in use and GLB_user_data holds their values. Load paths clear part or all
' of the grid, fill it from a file, then call PMT_SetUserUse to switch cells on from GLB_ParaMenu
' and PMT_SetStat to record where the values came from. Picker-based loads snapshot CPU version
' and motor model and restore them on cancel or failure. PMT_SetValue clamps edits to each entry's
' min/max and refuses entries with certain attribute bits, while the PMT_ChkExtent functions
' report the first stored value out of range. The three print paths each set up module-level table
' layouts, attach one PrintPage handler to pdoc and print; the handlers share
' prinPage/prinEndPage, and the full list also carries its resume position between pages in
' m_IX/m_IY.
Option Strict Off
Option Explicit On
Namespace Project1
Module pmt_Renamed
    ''' <summary>
    ''' Row counts for PT1Data..PT4Data read by PMT_PrintPage01; PMT_Print01 caps PT1DataCount and
    ''' PT2DataCount at 10 in place, and a PT4DataCount of zero or less limits the alarm printout to
    ''' one page.
    ''' </summary>
    Public PT1DataCount As Short
    Public PT2DataCount As Short
    Public PT3DataCount As Short
    Public PT4DataCount As Short

    ''' <summary>
    ''' VB upper bounds are inclusive, so PT1Data and PT2Data each hold 129 rows of 2 columns,
    ''' PT3Data 15 rows of 4 columns and PT4Data 81 rows of 6 columns; each matching count must stay
    ''' within those rows or the print loop indexes past the array.
    ''' </summary>
    Public PT1Data(128, 1) As String
    Public PT2Data(128, 1) As String
    Public PT3Data(14, 3) As String
    Public PT4Data(80, 5) As String

    ''' <summary>
    ''' Layout set up by PMT_Print and PMT_Print00 and drawn by their PrintPage handlers; it lives
    ''' at module level because what is set up before pdoc.Print() must still be there when the
    ''' handler runs for each page.
    ''' </summary>
    Dim PT As PrtTbl.TypePrtTbl

    ''' <summary>
    ''' Layouts for the title line, comment block, date/model block and page number; each PMT_Print*
    ''' setup routine calls Initialize and sets them again, so values left by an earlier printout do
    ''' not carry over.
    ''' </summary>
    Dim TT As PrtTbl.TypePrtTbl
    Dim CT As PrtTbl.TypePrtTbl
    Dim TTDate As PrtTbl.TypePrtTbl
    Dim CTPage As PrtTbl.TypePrtTbl
    ''' <summary>
    ''' Layouts for the alarm printout: TT1..TT4 each hold one line of text and PT1..PT4 the tables
    ''' drawn 10 units below them; PMT_PrintPage01 moves TT2/PT2 and TT3/PT3 while drawing, which is
    ''' why PMT_Print01 resets their Top each run.
    ''' </summary>
    Dim TT1 As PrtTbl.TypePrtTbl
    Dim TT2 As PrtTbl.TypePrtTbl
    Dim TT3 As PrtTbl.TypePrtTbl
    Dim TT4 As PrtTbl.TypePrtTbl
    Dim PT1 As PrtTbl.TypePrtTbl
    Dim PT2 As PrtTbl.TypePrtTbl
    Dim PT3 As PrtTbl.TypePrtTbl
    Dim PT4 As PrtTbl.TypePrtTbl

    ''' <summary>
    ''' Paging state shared between the setup routines and the PrintPage handlers: prinPage is the
    ''' zero-based page being drawn and prinEndPage the last page index. Each handler sets
    ''' HasMorePages until prinPage reaches prinEndPage.
    ''' </summary>
    Private prinStartPage As Short = 0
    Private prinEndPage As Short = 0
    Private prinPage As Short = 0
    ''' <summary>
    ''' Set by PMT_Print to "PMT_Print_NoTest" or "PMT_Print_CompTest"; pdoc_PrintPage continues to
    ''' a next page only in the first mode, and the other mode prints one page per job.
    ''' </summary>
    Private prinMode As String = ""

    ''' <summary>
    ''' Rows per printed page for the parameter lists; page counts round up, so 73 rows make 73 \ 36
    ''' = 2 full pages plus one for the last row, 3 pages.
    ''' </summary>
    Const intPrintMaxRow As Integer = 36

    ''' <summary>
    ''' Date text shown after the model name in printouts; it is set just before printing from the
    ''' file's update date, or from the current time when that is empty.
    ''' </summary>
    Private m_DateTime As String

    ''' <summary>
    ''' Resume position for the full parameter list: class in m_IX, number in m_IY. PMT_Print00
    ''' zeroes them, and pdoc_PrintPage00 hands copies to PMT_PrintPage00 and stores back where the
    ''' next page must start.
    ''' </summary>
    Private m_IX As Integer
    Private m_IY As Integer


    ''' <summary>
    ''' GLB_Full and GLB_Full2 models save through DefFil.FIL_SavePara with the display name and
    ''' encoding flag; every other model saves through IHX_Save, which takes only the file name. The
    ''' chosen saver's result is returned as is.
    ''' </summary>
    Function PMT_Save(ByRef FName As String, ByRef Model As Short, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        Select Case Model
            Case GLB_Full, GLB_Full2
                PMT_Save = DefFil.FIL_SavePara(FName, DispName, EncordChange)
            Case Else
                PMT_Save = IHX_Save(FName)
        End Select
    End Function

    Function PMT_SaveSelect(ByRef FName As String, ByRef Model As Short, ByRef DispName As String, ByRef EncordChange As Boolean) As Boolean
        ' With On Error Resume Next, a runtime error in the saver does not propagate; the failing
        ' statement is skipped and execution goes on. For models other than GLB_Full/GLB_Full2
        ' nothing is assigned, so the function returns False.
        On Error Resume Next

        Select Case Model
            Case GLB_Full, GLB_Full2
                PMT_SaveSelect = DefFil.FIL_SaveParaSelect(FName, DispName, EncordChange)
            Case Else
        End Select

        Void = UTY_ErrBox(rm.GetString("DEFFIL_DEFFIL_FIL_SaveParaSelect_Write").ToString)

    End Function

    'パラメータのプッシュ
    Sub PMT_Push(ByRef idx As Integer)
        ' Copies every cell of GLB_user_data, classes 0..76 and numbers 0..256, into the single
        ' GLB_UserDataPool; only the two receive flags are stored per idx slot.
        Dim n As Integer, m As Integer

        ' 76 * 256 = 19456.
        GLB_MaxItem = 76 * 256
        For n = 0 To 76
            ' &H100 is 256 and the bound is inclusive, giving 257 numbers per class, the same span
            ' as the 0 To 256 loops elsewhere in this module.
            For m = 0 To &H100
                GLB_UserDataPool(n, m) = GLB_user_data(n, m)
            Next
        Next

        ' PMT_Pop reads these flags back from the same idx, so a push and its pop must pass the
        ' same index.
        GLB_RecvByAxisPool(idx) = GLB_RecvByAxis
        GLB_RecvByPagePool(idx) = GLB_RecvByPage

    End Sub

    'パラメータのポップ
    Sub PMT_Pop(ByRef idx As Integer)
        ' Reverse of PMT_Push: restores the whole grid from GLB_UserDataPool and the two receive
        ' flags from slot idx, overwriting whatever the grid holds now.
        Dim n As Integer, m As Integer

        GLB_MaxItem = 76 * 256
        For n = 0 To 76
            For m = 0 To &H100
                GLB_user_data(n, m) = GLB_UserDataPool(n, m)
            Next
        Next

        GLB_RecvByAxis = GLB_RecvByAxisPool(idx)
        GLB_RecvByPage = GLB_RecvByPagePool(idx)

    End Sub


    ''' <summary>
    ''' Marks which grid cells are in use, driven by GLB_ParaMenu entries. Each menu entry at (cls,
    ''' no) names its target cell through assortment and no, so the cell changed can differ from the
    ''' menu slot read. Online, an entry whose Attrib has ATR_NOT_USE set is switched off, and an
    ''' unused one is switched on and given default_date. Offline, nothing is switched off, and an
    ''' unused cell is switched on with its default only when Attrib is not -1. Cells already in use
    ''' keep their values in both modes.
    ''' </summary>
    Sub PMT_SetUserUse(ByVal fOnline As Boolean)
        Dim cls As Integer, no As Integer
        Dim clsStart As Integer, clsEnd As Integer

        ' With GLB_ReadFile set, only menu class 18, slots 67 to 104, are visited; otherwise the
        ' whole menu, 0..76 by 0..256, is.
        If GLB_ReadFile Then
            For cls = 18 To 18
                For no = 67 To 104
                    ' Target cell of this menu entry; assortment and no are converted with CInt,
                    ' so they must hold numbers within the grid bounds.
                    clsStart = CInt(GLB_ParaMenu(cls, no).assortment)
                    clsEnd = CInt(GLB_ParaMenu(cls, no).no)
                    If fOnline Then
                        If (GLB_ParaMenu(cls, no).Attrib And ATR_NOT_USE) Then
                            GLB_user_use(clsStart, clsEnd) = False
                        ElseIf GLB_user_use(clsStart, clsEnd) = False Then
                            GLB_user_use(clsStart, clsEnd) = True
                            ' The default comes from the menu entry at the target cell (clsStart,
                            ' clsEnd), not from the slot (cls, no) whose attribute was tested.
                            GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                        End If
                    Else
                        If GLB_user_use(clsStart, clsEnd) = False Then
                            If GLB_ParaMenu(cls, no).Attrib <> -1 Then
                                GLB_user_use(clsStart, clsEnd) = True
                                GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                            End If
                        End If
                    End If
                Next
            Next
        Else

            For cls = 0 To 76
                For no = 0 To 256
                    clsStart = CInt(GLB_ParaMenu(cls, no).assortment)
                    clsEnd = CInt(GLB_ParaMenu(cls, no).no)

                    ' For GLB_Full2, target cells of class 18, numbers 67 to 104, are left exactly
                    ' as they are in both modes; a menu entry pointing at (18, 70), for example,
                    ' is passed over.
                    If (GLB_Model = GLB_Full2 And (clsStart = 18 And clsEnd >= 67 And clsEnd <= 104)) Then
                        'FDA仕様時は、常にui_nap_user_use = False, 数値を-1としておく
                    Else
                        If fOnline Then
                            If (GLB_ParaMenu(cls, no).Attrib And ATR_NOT_USE) Then
                                GLB_user_use(clsStart, clsEnd) = False
                            ElseIf GLB_user_use(clsStart, clsEnd) = False Then
                                GLB_user_use(clsStart, clsEnd) = True
                                GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                            End If
                        Else
                            If GLB_user_use(clsStart, clsEnd) = False Then
                                If GLB_ParaMenu(cls, no).Attrib <> -1 Then
                                    GLB_user_use(clsStart, clsEnd) = True
                                    GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End If


    End Sub
    ''' <summary>
    ''' Same online/offline rules as the other overload, but applied only to the entries in Paras,
    ''' and the attribute tested is that of GLB_ParaMenu at the target cell. Online it tests bit 128
    ''' (&amp;H80, eAtr.ID_ReserveP01), where the other overload tests ATR_NOT_USE. An empty array
    ''' changes nothing.
    ''' </summary>
    Sub PMT_SetUserUse(ByVal Paras() As Para, ByVal fOnline As Boolean)
        Dim No As Integer
        Dim clsStart As Integer, clsEnd As Integer

        For No = 0 To Paras.Length - 1
            clsStart = CInt(Paras(No).assortment)
            clsEnd = CInt(Paras(No).no)

            If fOnline Then
                If (PMT_ChkAtr(clsStart, clsEnd, 128)) Then
                    GLB_user_use(clsStart, clsEnd) = False
                ElseIf GLB_user_use(clsStart, clsEnd) = False Then
                    GLB_user_use(clsStart, clsEnd) = True
                    GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                End If
            Else
                If GLB_user_use(clsStart, clsEnd) = False Then
                    If GLB_ParaMenu(clsStart, clsEnd).Attrib <> -1 Then
                        GLB_user_use(clsStart, clsEnd) = True
                        GLB_user_data(clsStart, clsEnd) = GLB_ParaMenu(clsStart, clsEnd).default_date
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads a parameter file into the grid and returns True on success; an empty name returns
    ''' False at once. GLB_Full/GLB_Full2 models first mark every cell unused with value -1, so
    ''' nothing from a previous load survives, then choose the reader by extension. Other models go
    ''' to IHX_Load without that reset.
    ''' </summary>
    Function PMT_Load(ByRef FName As String, ByRef Model As Short, Optional ByRef DispError As Boolean = True, Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim ext As String
        Dim clsStart As Integer, clsEnd As Integer

        FrmLog.log("PMT_Load:" & FName, 1)

        PMT_Load = False

        If FName = "" Then Exit Function

        Select Case Model
            Case GLB_Full, GLB_Full2
                For clsStart = 0 To 76
                    For clsEnd = 0 To 256
                        GLB_user_use(clsStart, clsEnd) = False
                        GLB_user_data(clsStart, clsEnd) = -1
                    Next
                Next

                ' 3 + "5".Length is 4, so the last four characters are compared: "C:\x\a.prm5"
                ' gives "prm5". A name such as "a.prw5" matches no case here; PMT_Load stays False
                ' and the error box appears when DispError is True.
                ext = Right(FName, 3 + "5".Length)

                Select Case ext
                    Case "prm5"
                        ' "prm5" and "csv5" go through the same tree loader with selector "D3" or
                        ' "D2"; this path passes True as the last argument, while PMT_Load_Para
                        ' passes False.
                        PMT_Load = CsvFil.FIL_LoadTree(FName, "D3", 0, True)
                    Case "csv5"
                        PMT_Load = CsvFil.FIL_LoadTree(FName, "D2", 0, True)
                    Case Else
                End Select

                ' For these models a failed read is reported only when DispError is True;
                ' LoadParaS passes False, so its failures show no message.
                If Not PMT_Load And DispError Then
                    MsgBox(rm.GetString("ReadingFailed").ToString, , rm.GetString("ReadParameter").ToString) 'リード不可能
                End If

            Case Else
                If IHX_Load(FName) Then PMT_Load = True
        End Select

    End Function
    ''' <summary>
    ''' Variant of PMT_Load for files picked by the user. Unlike PMT_Load it resets only part of the
    ''' grid, also accepts "prw5" with selector "D4", updates GLB_ChangeVerPrExist afterwards and,
    ''' when PTM is 0, checks the frame type against GLB_KiSyuMei2.
    ''' </summary>
    Function PMT_Load_Para(ByRef FName As String, ByRef Model As Short, Optional ByRef DispError As Boolean = True, Optional ByRef EncordChange As Boolean = False) As Boolean

        Dim ext As String
        Dim clsStart As Integer, clsEnd As Integer

        FrmLog.log("PMT_Load:" & FName, 1)

        PMT_Load_Para = False
        If FName = "" Then Exit Function

        Select Case Model
            Case GLB_Full, GLB_Full2
                '-----　設定値の初期化　-----

                If GLB_ReadFile = True Then
                    'FDA仕様時は、常にui_nap_user_use = False, 数値を-1としておく
                    clsStart = 18
                    ' With GLB_ReadFile set, only class 18, numbers 67 to 104, are reset to unused
                    ' and -1; every other cell keeps its current value unless the file overwrites
                    ' it.
                    For clsEnd = 67 To 104
                        GLB_user_use(clsStart, clsEnd) = False
                        GLB_user_data(clsStart, clsEnd) = -1
                    Next
                Else
                    For clsStart = 0 To 76
                        For clsEnd = 0 To 256
                            ' Otherwise the full grid is reset, except that for GLB_Full2 the
                            ' class 18 block 67..104 keeps its state.
                            If (GLB_Model = GLB_Full2 And (clsStart = 18 And clsEnd >= 67 And clsEnd <= 104)) Then
                                'FDA仕様時は、常にui_nap_user_use = False, 数値を-1としておく
                            Else
                                GLB_user_use(clsStart, clsEnd) = False
                                GLB_user_data(clsStart, clsEnd) = -1
                            End If
                        Next
                    Next
                End If

                ' Same four-character extension test as in PMT_Load; "b.prw5" gives "prw5", which
                ' only this function accepts.
                ext = Right(FName, 3 + "5".Length)

                Select Case ext
                    Case "prw5"     '整定モード
                        PMT_Load_Para = CsvFil.FIL_LoadTree(FName, "D4", 0, False)
                    Case "prm5"
                        PMT_Load_Para = CsvFil.FIL_LoadTree(FName, "D3", 0, False)
                    Case "csv5"
                        PMT_Load_Para = CsvFil.FIL_LoadTree(FName, "D2", 0, False)
                    Case Else
                End Select

                '比較交換モード
                If GLB_ErrorChangeVersion.Disabled = False Then
                    ' Set from whether the cell named by GLB_ErrorChangeVersion is in use once
                    ' loading has run, even when the load returned False; while Disabled is True
                    ' the flag is left untouched.
                    If GLB_user_use(GLB_ErrorChangeVersion.Assort, GLB_ErrorChangeVersion.No) = False Then
                        GLB_ChangeVerPrExist = False
                    Else
                        GLB_ChangeVerPrExist = True
                    End If
                End If

                If Not PMT_Load_Para And DispError Then
                    MsgBox(rm.GetString("ReadingFailed").ToString, , rm.GetString("ReadParameter").ToString) 'リード不可能
                End If

            Case Else
                If IHX_Load(FName) Then PMT_Load_Para = True
        End Select

        ' Runs after either model branch, whatever the load result.
        If PTM = 0 Then
            'フレームとモーターのタイプ対応チェック
            DefFil.ChkMatchFrameType(GLB_KiSyuMei2, MatchFrameCtrl.Alarm)
        End If
    End Function
    ''' <summary>
    ''' Loads a base file FName.Ext, then numbered follow-on files FName00.Ext, FName01.Ext and so
    ''' on up to FNameFF.Ext, in that order, stopping at the first one that is missing or fails to
    ''' load. The return value reflects only the base file: True when it exists and loaded, even if
    ''' no follow-on file exists.
    ''' </summary>
    Public Function LoadParaS(ByRef FName As String, Optional ByRef Ext As String = "prm5", Optional ByRef EncordChange As Boolean = False) As Boolean
        Dim sts As Boolean
        Dim fn As String
        Dim i As Short

        sts = False
        fn = FName & "." & Ext
        ' AndAlso keeps PMT_Load from running when the base file is absent. EncordChange is passed
        ' only here; follow-on files use PMT_Load's default.
        If System.IO.File.Exists(fn) AndAlso PMT_Load(fn, GLB_Model, False, EncordChange) = True Then
            sts = True
            For i = 0 To 255
                ' Right("00" & Hex(i), 2) makes a two-digit hex suffix: i = 10 gives "0A", so
                ' FName "x" with Ext "prm5" yields "x0A.prm5".
                fn = FName & Right("00" & Hex(i), 2) & "." & Ext
                If Not System.IO.File.Exists(fn) Then Exit For
                If PMT_Load(fn, GLB_Model, False) = False Then Exit For
            Next
        End If

        Return sts
    End Function

    ''' <summary>
    ''' Loads defaults in three steps from paths built by UTY_AppDataFullPath under
    ''' ini\def\&lt;GLB_SeriesMei&gt;\. It reads the file named after the series, then the one named
    ''' Kisyu, then Kisyu plus UTY_VerFName. Only the series file decides the result; a missing
    ''' Kisyu file just warns, and the version file's result is ignored.
    ''' </summary>
    Function PMT_LoadDefaultPara(ByRef Kisyu As String, Optional ByRef ToReport As Boolean = True) As Boolean
        Dim Sts As Boolean
        Dim fn As String

        Sts = False
        fn = UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & GLB_SeriesMei)
        If LoadParaS(fn, "prm5", True) Then

            ' The warning needs both ToReport and GLB_WarnNoModelOnLoadPrm to be set.
            If (LoadParaS(UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & Kisyu), "prm5", True) = False) Then
                If ToReport AndAlso GLB_WarnNoModelOnLoadPrm Then
                    MsgBox(rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Nofile").ToString + GLB_SeriesMei + rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Read").ToString, , rm.GetString("pmt_pmt_PMT_LoadDefaultPara_Reading").ToString)
                End If
            End If

            Void = LoadParaS(UTY_AppDataFullPath("ini\def\" & GLB_SeriesMei & "\" & Kisyu & UTY_VerFName), "prm5", True)

            '接続中ですでにパラメータ画面が存在すればファイルからの読込とする
            If ComResume Then
                ' When ComResume is set and FrmPara is already loaded, the function returns True
                ' without calling PMT_SetStat, so the recorded parameter source stays as it was.
                If UTY_IsLoad("FrmPara") Then
                    PMT_LoadDefaultPara = True
                    Exit Function
                End If
            End If

            ' Otherwise the source becomes PSdefault, which also clears the sync and receive
            ' flags.
            PMT_SetStat(EnumParaSource.PSdefault)
            Sts = True
        End If

        PMT_LoadDefaultPara = Sts
    End Function
    ''' <summary>
    ''' Lets the user pick a parameter file and loads it. CPU version, extended version and motor
    ''' model are snapshotted first, and a cancel, a failed load or an exception puts them back. On
    ''' success the grid is switched on for offline use and the source is set to the chosen file.
    ''' Returns True only on success.
    ''' </summary>
    Function PMT_LoadSelectPara() As Boolean
        Dim wPrmFileName As String
        Dim CpuVer() As VerType                 'CPU バージョン
        Dim CpuVerExt() As VerTypeExt
        Dim MotModel As MotType
        Dim i As Integer

        PMT_LoadSelectPara = False

        GLB_RangeOut_LOCK = False

        ' Clears comment slots 0..19 of row 0 in both arrays; PMT_PrintPage00 prints slots 0..4 of
        ' GLB_Comment.
        For i = 0 To 19
            GLB_Comment_Back(0, i) = ""
            GLB_Comment(0, i) = ""
        Next

        Try
            ' The snapshot is taken before the picker appears, since the steps below reset these
            ' globals before the file is read.
            CpuVer = GLB_CpuVer.Clone

            CpuVerExt = GLB_CpuVerExt.Clone

            MotModel = GLB_MotModel.Clone
            With New FrmPrmSel
                ' An empty string from Exec is treated as a cancel below.
                wPrmFileName = .Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
                .Dispose()
            End With

            'キャンセルの時
            If wPrmFileName = "" Then
                GLB_CpuVer = CpuVer.Clone

                GLB_CpuVerExt = CpuVerExt.Clone

                GLB_MotModel = MotModel.Clone
                Exit Function
            End If

            ' Clears versions 0..2, the extended versions 0..GLB_CpuVerExtCount inclusive and the
            ' motor model before the master data and the file are read.
            For i = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next

            For i = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next

            GLB_MotModel.Initialize()
            GLB_RangeOut = False
            ' If the master data cannot be read, the function returns False at this point.
            If CSV_GetMasterData(True, False, 0, True, False) = False Then Exit Function

            '----- パラメータのロード -----
            If PMT_Load_Para(wPrmFileName, GLB_Model) = False Then
                'パラメータのロードに失敗して元に戻す
                GLB_CpuVer = CpuVer.Clone

                GLB_CpuVerExt = CpuVerExt.Clone

                GLB_MotModel = MotModel.Clone
                GLB_RangeOut = False
                'ここで異常終了してはいけない
            Else

                '----- モードを切り替える -----
                PMT_SetUserUse(False)

                'タイトル変更？
                Call PMT_SetStat(EnumParaSource.PSfile, "", wPrmFileName)

                PMT_LoadSelectPara = True
            End If

        Catch ex As Exception
            ' Any exception puts the three snapshots back and returns False.
            PMT_LoadSelectPara = False
            GLB_CpuVer = CpuVer.Clone

            GLB_CpuVerExt = CpuVerExt.Clone

            GLB_MotModel = MotModel.Clone
        End Try
    End Function

    ''' <summary>
    ''' Same flow as PMT_LoadSelectPara, plus GLB_RtexComFileName: it is cleared first and, after a
    ''' successful load, holds the chosen file's name without its folder. PMT_SetStat shows that
    ''' name while GLB_RtexComFlg is True.
    ''' </summary>
    Function PMT_LoadSelectPara_RTEX() As Boolean
        Dim wPrmFileName As String
        Dim CpuVer() As VerType                 'CPU バージョン
        Dim CpuVerExt() As VerTypeExt
        Dim MotModel As MotType
        Dim i As Integer

        PMT_LoadSelectPara_RTEX = False

        'レンジアウト状態をクリア
        GLB_RangeOut_LOCK = False

        GLB_RtexComFileName = ""

        For i = 0 To 19
            GLB_Comment_Back(0, i) = ""
            GLB_Comment(0, i) = ""
        Next

        Try
            CpuVer = GLB_CpuVer.Clone

            CpuVerExt = GLB_CpuVerExt.Clone

            MotModel = GLB_MotModel.Clone
            With New FrmPrmSel
                wPrmFileName = .Exec("prm", "prm", "パラメータファイル", PrmSelDefault.MyDocu)
                .Dispose()
            End With

            'キャンセルの時
            If wPrmFileName = "" Then
                GLB_CpuVer = CpuVer.Clone

                GLB_CpuVerExt = CpuVerExt.Clone

                GLB_MotModel = MotModel.Clone
                Exit Function
            End If

            For i = 0 To 2
                GLB_CpuVer(i).Initialize()
            Next

            For i = 0 To GLB_CpuVerExtCount
                GLB_CpuVerExt(i).Initialize()
            Next

            GLB_MotModel.Initialize()
            GLB_RangeOut = False
            If CSV_GetMasterData(True, False, 0, True, False) = False Then
                Exit Function
            End If

            '----- パラメータのロード -----
            If PMT_Load_Para(wPrmFileName, GLB_Model) = False Then
                'パラメータのロードに失敗して元に戻す
                GLB_CpuVer = CpuVer.Clone

                GLB_CpuVerExt = CpuVerExt.Clone

                GLB_MotModel = MotModel.Clone
                GLB_RangeOut = False
                'ここで異常終了してはいけない
            Else

                'RTEXのファイル名退避
                GLB_RtexComFileName = My.Computer.FileSystem.GetFileInfo(wPrmFileName).Name

                '----- モードを切り替える -----
                PMT_SetUserUse(False)

                'タイトル変更？
                Call PMT_SetStat(EnumParaSource.PSfile, "", wPrmFileName)

                PMT_LoadSelectPara_RTEX = True

            End If

        Catch ex As Exception
            PMT_LoadSelectPara_RTEX = False
            GLB_CpuVer = CpuVer.Clone

            GLB_CpuVerExt = CpuVerExt.Clone

            GLB_MotModel = MotModel.Clone
        End Try
    End Function

    'オンライン中にonline paraをファームから読む
    Sub PMT_ReadParam()
        ' Reads parameters from the drive while online, in three transfers. The user block starts
        ' at 0 with count 15 and the system block at 16 with count &H1F (31). The last starts at
        ' &H20 with count &H4C (76), through the system receiver above user level 1 and the user
        ' receiver otherwise. Nothing happens unless MSD_check passes. A failed transfer only
        ' shows a message, and the later steps still run.
        Dim Sts As Boolean
        Dim Sct As Short
        Dim Cnt As Short

        '通信チェック -----
        If MSD_check(True, rm.GetString("ParameterReception").ToString) Then 'パラメータ受信

            '----- ユーザーパラメータを受信 -----
            Sts = False
            Sct = 0
            Cnt = 15
            If MSD_RecvUserPara(Sct, Cnt, False, True) Then
                Sts = True
            Else
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, , rm.GetString("ParameterReception").ToString) 'ビット16ユーザーパラメータ受信失敗
            End If

            '----- システムパラメータを受信 -----
            Sts = False
            Sct = 16
            Cnt = &H1F
            If MSD_RecvSystemPara(Sct, Cnt, True) Then
                Sts = True
            Else
                MsgBox(rm.GetString("bit16SysParaFailed").ToString, , rm.GetString("ParameterReception").ToString) 'ビット16システムパラメータ受信失敗
            End If

            If GLB_UserLevel > 1 Then
                Sct = &H20
                Cnt = &H4C
                Sts = MSD_RecvSystemPara(Sct, Cnt, True)
            Else
                Sct = &H20
                Cnt = &H4C
                Sts = MSD_RecvUserPara(Sct, Cnt, False, True)
            End If


            ' Only the third transfer's result is tested here; the first two were reported as each
            ' one finished.
            If Sts = False Then
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, , rm.GetString("ParameterReception").ToString) 'ビット16ユーザーパラメータ受信失敗
            End If

            '受信するとモードが変わる
            'オンラインモードにする
            Call PMT_SetStat(EnumParaSource.psdriver)
            ' Runs after the transfers, so cells still unused are switched on with defaults and
            ' ATR_NOT_USE entries switched off.
            PMT_SetUserUse(True)

        End If


    End Sub

    ''' <summary>
    ''' Records where the grid's values came from and sets the status text, status file label,
    ''' update date, both sync flags and both receive flags to match. It ends by refreshing
    ''' FrmPara's source display when that form is loaded. A non-empty msg replaces whatever status
    ''' text the case chose.
    ''' </summary>
    Sub PMT_SetStat(ByRef SourceType As EnumParaSource, Optional ByRef msg As String = "", Optional ByRef FName As String = "")
        GLB_ParaSource = SourceType
        Select Case SourceType
            Case EnumParaSource.PSdefault
                GLB_UserDataStat = rm.GetString("ModPop_ModPop_POP_SetStat_Def").ToString 'デフォルトパラメータ
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
                ' Without communication the label uses GLB_KiSyuMei: a model "ABC" gives
                ' "ABC.prm5(" followed by the default text and ")".
                If GLB_CommType = EnumCommType.notuse Then
                    GLB_UserDataStatFile = GLB_KiSyuMei & ".prm5(" & rm.GetString("ModPop_ModPop_POP_SetStat_Def").ToString & ")"
                Else
                    GLB_UserDataStatFile = "Default.prm5(" & rm.GetString("ModPop_ModPop_POP_SetStat_Def").ToString & ")"
                End If
                GLB_UserDataStatFileUpdateDate = ""
                GLB_RecvByAxis = False
                GLB_RecvByPage = False


            Case EnumParaSource.PSfile
                ' While GLB_RtexComFlg is True the label shows GLB_RtexComFileName, stored by
                ' PMT_LoadSelectPara_RTEX, and FName is not used.
                If GLB_RtexComFlg = True Then
                    GLB_UserDataStat = rm.GetString("ModPop_ModPop_POP_SetStat_FromRTEX")
                    GLB_UserDataStatFile = GLB_RtexComFileName & "(" & rm.GetString("ModPop_ModPop_POP_SetStat_FromRTEX") & ")"
                    GLB_UserDataStatFileUpdateDate = ""
                Else
                    GLB_UserDataStat = rm.GetString("ModPop_ModPop_POP_SetStat_FromFile").ToString 'ファイルからのパラメータ
                    ' A name containing a backslash is treated as a path, and the file's name and
                    ' last write time are shown. A bare name, including the empty string passed by
                    ' PMT_SetRTEXtoPara, is shown as given with no date.
                    If (InStr(FName, "\") > 0) Then
                        Dim fInfo As System.IO.FileInfo = My.Computer.FileSystem.GetFileInfo(FName)
                        GLB_UserDataStatFile = fInfo.Name
                        GLB_UserDataStatFileUpdateDate = Format(fInfo.LastWriteTime, rm.GetString("FileUpdateDateFormat"))
                    Else
                        If (InStr(FName, ".prw5") > 0) Or (InStr(FName, ".prm5") > 0) Or (InStr(FName, ".wgp5") > 0) Or (InStr(FName, ".wgp6") > 0) Or (InStr(FName, ".fcp5") > 0) Then
                            GLB_UserDataStatFile = FName
                        Else
                            GLB_UserDataStatFile = FName
                        End If
                        GLB_UserDataStatFileUpdateDate = ""
                    End If
                End If
                GLB_ParaSync = False
                GLB_ParaSyncSys = False
                GLB_RecvByAxis = False
                GLB_RecvByPage = False

            ' Values received from the drive count as in sync, and the label becomes the model
            ' name and the serial number separated by a space.
            Case EnumParaSource.psdriver
                GLB_UserDataStat = rm.GetString("ModPop_ModPop_POP_SetStat_FromAMP").ToString 'ドライブからのパラメータ
                GLB_ParaSync = True
                GLB_ParaSyncSys = True
                GLB_UserDataStatFile = GLB_KiSyuMei & " " & GLB_SerialNo
                GLB_UserDataStatFileUpdateDate = ""
                GLB_RecvByAxis = True
                GLB_RecvByPage = True


            ' PSError only clears the sync flags; status text, label and receive flags stay as
            ' they were.
            Case EnumParaSource.PSError
                GLB_ParaSync = False
                GLB_ParaSyncSys = False

            Case Else
        End Select

        If msg <> "" Then
            GLB_UserDataStat = msg
        End If

        If UTY_IsLoad("FrmPara") Then
            FrmPara.DispDataSource()
        End If
    End Sub

    ''' <summary>
    ''' Re-establishes the grid after an RTEX exchange. When PTM is non-zero it receives all
    ''' parameters from the drive and marks the drive as source. Otherwise it re-reads master data
    ''' and marks a file source with no name. GLB_RtexComFlg is cleared in Finally on every path,
    ''' after the PSfile call has already used it to pick the RTEX label.
    ''' </summary>
    Function PMT_SetRTEXtoPara() As Boolean

        Try

            PMT_SetRTEXtoPara = False

            If PTM <> 0 Then
                If MSD_RecvPara(True) = False Then Exit Function

                PMT_SetUserUse(True)

                Call PMT_SetStat(EnumParaSource.psdriver)
                GLB_RangeOut = False
            Else
                ' If the master data read fails, the function returns False.
                If CSV_GetMasterData(True, False, 0, True, False) = False Then
                    Exit Function
                End If

                PMT_SetUserUse(False)
                Call PMT_SetStat(EnumParaSource.PSfile)
                GLB_RangeOut = False
            End If

            PMT_SetRTEXtoPara = True

        Catch ex As Exception
            PMT_SetRTEXtoPara = False

        Finally
            GLB_RtexComFlg = False

        End Try


    End Function

    ''' <summary>
    ''' Splits a packed parameter number into class (high byte) and number (low byte): &amp;H0312
    ''' gives class 3, number &amp;H12 = 18. Bits above &amp;HFFFF are dropped by the masks.
    ''' </summary>
    Function PMT_SetValue(ByVal No As Integer, ByVal Data As Double) As Integer
        Dim SortNo As Short
        Dim PrmNo As Short

        SortNo = (No And &HFF00) \ 256
        PrmNo = No And &HFF

        PMT_SetValue = PMT_SetValue(SortNo, PrmNo, Data)
    End Function

    ''' <summary>
    ''' Stores Data into the cell, clamped to the entry's min_data..max_data, and returns the stored
    ''' value. Entries with attribute bit 8 (readonly_id) are refused below user level 2, and
    ''' entries with bit &amp;H80 or &amp;H100 (mask 384) are always refused; a refusal returns the
    ''' current value unchanged. For min 0 and max 100, Data 150 stores and returns 100, and -5
    ''' stores 0.
    ''' </summary>
    Function PMT_SetValue(ByVal a_SortNo As Integer, ByVal a_PrmNo As Integer, ByVal Data As Double) As Integer
        If PMT_ChkAtr(a_SortNo, a_PrmNo, 8) Then
            If GLB_UserLevel < 2 Then
                PMT_SetValue = GLB_user_data(a_SortNo, a_PrmNo)
                Exit Function
            End If
        End If

        If PMT_ChkAtr(a_SortNo, a_PrmNo, 384) Then
            PMT_SetValue = GLB_user_data(a_SortNo, a_PrmNo)
            Exit Function
        End If

        If Data < GLB_ParaMenu(a_SortNo, a_PrmNo).min_data Then
            GLB_user_data(a_SortNo, a_PrmNo) = GLB_ParaMenu(a_SortNo, a_PrmNo).min_data
        ElseIf Data > GLB_ParaMenu(a_SortNo, a_PrmNo).max_data Then
            GLB_user_data(a_SortNo, a_PrmNo) = GLB_ParaMenu(a_SortNo, a_PrmNo).max_data
        Else
            GLB_user_data(a_SortNo, a_PrmNo) = Data
        End If

        PMT_SetValue = GLB_user_data(a_SortNo, a_PrmNo)

    End Function
    ''' <summary>
    ''' Checks classes 0..15, numbers 0..255, for cells that are in use and lack attribute bit 8.
    ''' The first value below min_data or above max_data shows a message with the entry's name,
    ''' class and number and returns False; True means none was found.
    ''' </summary>
    Function PMT_ChkExtentUsr() As Boolean
        Dim class1 As Integer, no As Integer
        Dim Edge As Integer

        Edge = &HFF

        PMT_ChkExtentUsr = False

        For class1 = &H0 To &HF
            For no = &H0 To Edge
                If PMT_ChkAtr(class1, no, 8) = False Then
                    If GLB_user_use(class1, no) Then
                        If GLB_user_data(class1, no) < GLB_ParaMenu(class1, no).min_data Then
                            ' %NAME%, %CLASS% and %NO% in the message text are replaced in turn,
                            ' with class and number written in decimal.
                            MsgBox(Replace(Replace(Replace(rm.GetString("TooSmall").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                            Exit Function
                        End If
                        If GLB_user_data(class1, no) > GLB_ParaMenu(class1, no).max_data Then
                            MsgBox(Replace(Replace(Replace(rm.GetString("TooLarge").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                            Exit Function
                        End If
                    End If
                End If
            Next
        Next

        PMT_ChkExtentUsr = True
    End Function
    ''' <summary>
    ''' Same check over classes &amp;H10..&amp;H1F (16..31), but only for cells whose attribute has
    ''' bit 8 set, the opposite filter to PMT_ChkExtentUsr.
    ''' </summary>
    Function PMT_ChkExtentSys() As Boolean
        Dim class1 As Integer, no As Integer
        Dim Edge As Integer

        Edge = &HFF

        PMT_ChkExtentSys = False

        For class1 = &H10 To &H1F
            For no = &H0 To Edge
                If PMT_ChkAtr(class1, no, 8) Then
                    If GLB_user_use(class1, no) Then
                        If GLB_user_data(class1, no) < GLB_ParaMenu(class1, no).min_data Then
                            MsgBox(Replace(Replace(Replace(rm.GetString("TooSmall").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                            Exit Function
                        End If
                        If GLB_user_data(class1, no) > GLB_ParaMenu(class1, no).max_data Then
                            MsgBox(Replace(Replace(Replace(rm.GetString("TooLarge").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                            Exit Function
                        End If
                    End If
                End If
            Next
        Next

        PMT_ChkExtentSys = True
    End Function
    ''' <summary>
    ''' Same check over classes &amp;H20..&amp;H4C (32..76) with no attribute filter, so every
    ''' in-use cell there is tested.
    ''' </summary>
    Function PMT_ChkExtentGp() As Boolean
        Dim class1 As Integer, no As Integer
        Dim Edge As Integer

        Edge = &HFF

        PMT_ChkExtentGp = False

        For class1 = &H20 To &H4C
            For no = &H0 To Edge
                If GLB_user_use(class1, no) Then
                    If GLB_user_data(class1, no) < GLB_ParaMenu(class1, no).min_data Then
                        MsgBox(Replace(Replace(Replace(rm.GetString("TooSmall").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                        Exit Function
                    End If
                    If GLB_user_data(class1, no) > GLB_ParaMenu(class1, no).max_data Then
                        MsgBox(Replace(Replace(Replace(rm.GetString("TooLarge").ToString, "%NAME%", Trim(GLB_ParaMenu(class1, no).Name)), "%CLASS%", class1), "%NO%", no), , rm.GetString("ParamGLB_ParaYBit").ToString)
                        Exit Function
                    End If
                End If
            Next
        Next

        PMT_ChkExtentGp = True
    End Function
    ''' <summary>
    ''' Sums cell values over packed numbers s_no up to e_no - 1, where number i means class i \ 256
    ''' and number i Mod 256, keeping the low 16 bits after each addition. The 16-bit total comes
    ''' back as a signed value; an empty range, with e_no not above s_no, gives 0.
    ''' </summary>
    Function PMT_CalChkSum(ByRef s_no, ByRef e_no) As Integer
        Dim sum As Integer
        Dim i As Short

        sum = 0
        For i = s_no To e_no - 1
            sum = (sum + GLB_user_data(i \ 256, i Mod 256)) And &HFFFF
        Next
        ' Bit 15 set means the total reads as negative: &HFFFE (65534) becomes 65534 - 65536 = -2,
        ' while &H7FFF stays 32767.
        If sum And &H8000S Then
            PMT_CalChkSum = Int(sum - 65536)
        Else
            PMT_CalChkSum = Int(sum)
        End If

    End Function
    'パラメータ属性(Attrib)のビット
    Public Enum eAtr As Short
        ''' <summary>
        ''' Bit values tested through PMT_ChkAtr: 8 is the bit PMT_SetValue and the extent checks
        ''' use, and &amp;H80 with &amp;H100 make up the 384 mask that PMT_SetValue always refuses.
        ''' </summary>
        readonly_id = &H8S          '監視専用パラメータ
        ID_UserDataDisp = &H10S     'リセットで反映するパラメータ
        ID_ReserveP01 = &H80S       '前回値未読込反映型パラメータ
        ID_INVALID = &H100S         'その他制御不能パラメータ
    End Enum
    ''' <summary>
    ''' True when any of the bits in bit is set in the attribute of packed parameter No; No =
    ''' &amp;H1005 with bit 8 reads GLB_ParaMenu(16, 5).Attrib. Calls with three arguments go to the
    ''' class/number overload below.
    ''' </summary>
    Function PMT_ChkAtr(ByVal No As Integer, ByVal bit As Short) As Boolean
        Dim SortNo As Short
        Dim PrmNo As Short

        SortNo = (No And &HFF00) \ 256
        PrmNo = No And &HFF

        If GLB_ParaMenu(SortNo, PrmNo).Attrib And bit Then
            PMT_ChkAtr = True
        Else
            PMT_ChkAtr = False
        End If
    End Function

    Function PMT_ChkAtr(ByVal SortNo As Short, ByVal PrmNo As Short, ByVal bit As Short) As Boolean

        If GLB_ParaMenu(SortNo, PrmNo).Attrib And bit Then
            PMT_ChkAtr = True
        Else
            PMT_ChkAtr = False
        End If
    End Function

    ''' <summary>
    ''' Same test on the Type field instead of Attrib, for a packed number held in a Short.
    ''' </summary>
    Function PMT_ChkTyp(ByVal No As Short, ByVal bit As Short) As Boolean

        If GLB_ParaMenu((No And &HFF00) \ 256, No And &HFF).Type And bit Then
            PMT_ChkTyp = True
        Else
            PMT_ChkTyp = False
        End If
    End Function

    ''' <summary>
    ''' Prints the 16-bit list from GlbPop.GLB_PopParam16 for pages Kara to Made through
    ''' pdoc_PrintPage, which draws with PT only. The handler is attached for this run and removed
    ''' in Finally, and Landscape is forced off and then put back, so other print paths keep their
    ''' own handlers and orientation.
    ''' </summary>
    Private Sub PMT_Print(ByRef Kara As Short, ByRef Made As Short)

        Dim wP As Short
        Dim Portrait As Short

        AddHandler pdoc.PrintPage, AddressOf pdoc_PrintPage

        ' Landscape is a Boolean held in a Short here: True is stored as -1 and converts back to
        ' True when restored.
        Portrait = pdoc.DefaultPageSettings.Landscape
        '縦方向にする
        pdoc.DefaultPageSettings.Landscape = False

        PT.Initialize()
        PT.WakuCol = 0
        PT.Top = 200
        PT.LEFT_Renamed = 5

        PT.LineHeight = 25
        PT.ColumCount = 3
        PT.GapWidth = 4
        PT.ColumPosition(0) = 0
        PT.ColumPosition(1) = 60
        PT.ColumPosition(2) = 350
        PT.ColumPosition(3) = 430

        PT.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_Number").ToString
        PT.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_16Para").ToString
        PT.ColumHeader(2) = rm.GetString("pmt_pmt_PMT_Print_Setting").ToString

        PT.ColumAlign(0) = PT_CENTER
        PT.ColumAlign(1) = PT_LEFT
        PT.ColumAlign(2) = PT_RIGHT
        PT.FontName = MiddleFont(False).Name

        TT.Initialize()
        TT.WakuCol = 0
        TT.Top = 50
        TT.LEFT_Renamed = 0

        TT.LineHeight = 100
        TT.ColumCount = 1
        TT.GapWidth = 4
        TT.ColumPosition(0) = 100
        TT.ColumPosition(1) = 900
        TT.ColumPosition(2) = 1000
        TT.FontName = MiddleFont(False).Name

        CT.Initialize()
        CT.WakuCol = 0
        CT.Top = 1070
        CT.LEFT_Renamed = 0

        CT.LineHeight = 30
        CT.ColumCount = 1
        CT.GapWidth = 4
        CT.ColumPosition(0) = 100
        CT.ColumPosition(1) = 900
        CT.ColumPosition(2) = 1000
        CT.FontName = MiddleFont(False).Name

        prinStartPage = Kara
        prinEndPage = Made
        prinPage = 0

        prinMode = ""

        Try

            ' In mode 1 a single print job covers pages from prinPage 0 through Made, driven by
            ' HasMorePages. In any other mode each page from Kara to Made is its own job, with
            ' prinPage set before each Print call and the handler ending the job after one page.
            If GLB_PrintMode = 1 Then
                prinMode = "PMT_Print_NoTest"
                pdoc.Print()
            Else
                prinMode = "PMT_Print_CompTest"
                For wP = Kara To Made
                    prinPage = wP

                    pdoc.Print()
                Next
            End If
        Catch ex As Exception
            Call MsgBox(ex.ToString, , rm.GetString("pmt_pmt_PMT_Print_PrintFail").ToString) 'プリント失敗
        Finally
            pdoc.DefaultPageSettings.Landscape = Portrait
            RemoveHandler pdoc.PrintPage, AddressOf pdoc_PrintPage
        End Try

    End Sub
    ''' <summary>
    ''' Chooses pages from the item count: up to 64 gives page 0, up to 128 pages 0..1, up to 192
    ''' pages 0..2 and up to 256 pages 0..3. Mode 1 prints the range as one job; otherwise each page
    ''' is a separate call, so Item = 100 prints page 0 and then page 1. In mode 1 a count above 256
    ''' prints nothing.
    ''' </summary>
    Sub PMT_PrintParam(ByRef Item As Short)
        Dim wKara As Short
        Dim wMade As Short

        If GLB_PrintMode = 1 Then
            If Item <= 64 Then
                wKara = 0
                wMade = 0
                PMT_Print(wKara, wMade)
            ElseIf Item <= 128 Then
                wKara = 0
                wMade = 1
                PMT_Print(wKara, wMade)
            ElseIf Item <= 192 Then
                wKara = 0
                wMade = 2
                PMT_Print(wKara, wMade)
            ElseIf Item <= 256 Then
                wKara = 0
                wMade = 3
                PMT_Print(wKara, wMade)
            End If
        Else
            wKara = 0
            wMade = 0
            PMT_Print(wKara, wMade)
            If Item > 64 Then
                wKara = 1
                wMade = 1
                PMT_Print(wKara, wMade)
                If Item > 128 Then
                    wKara = 2
                    wMade = 2
                    PMT_Print(wKara, wMade)
                    If Item > 192 Then
                        wKara = 3
                        wMade = 3
                        PMT_Print(wKara, wMade)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints the full parameter list in portrait through pdoc_PrintPage00 for pages P_From..P_To:
    ''' title, model and date, source, a comment block, page number and the parameter table. Zeroing
    ''' m_IX and m_IY makes the first page start at class 0, number 0.
    ''' </summary>
    Private Sub PMT_Print00(ByRef P_From As Short, ByRef P_To As Short)
        Dim Portrait As Short

        AddHandler pdoc.PrintPage, AddressOf pdoc_PrintPage00

        Portrait = pdoc.DefaultPageSettings.Landscape
        '縦方向にする
        pdoc.DefaultPageSettings.Landscape = False

        TT.Initialize()
        TT.WakuCol = 0
        TT.Top = 5
        TT.LEFT_Renamed = 20

        TT.LineHeight = 100
        TT.ColumCount = 1
        TT.GapWidth = 4
        TT.ColumPosition(0) = 100
        TT.ColumPosition(1) = 900
        TT.ColumPosition(2) = 1000
        TT.FontName = MiddleFont(False).Name
        TT.FontStyle = System.Drawing.FontStyle.Underline

        TTDate.Initialize()
        TTDate.WakuCol = 0
        TTDate.Top = 70
        TTDate.LEFT_Renamed = 80

        TTDate.LineHeight = 25
        TTDate.ColumCount = 2
        TTDate.GapWidth = 4
        TTDate.ColumPosition(0) = 0
        TTDate.ColumPosition(1) = 250
        TTDate.ColumPosition(2) = 1000
        TTDate.FontName = MiddleFont(False).Name

        PT.Initialize()
        PT.WakuCol = 0
        ' The table starts at 125, below the date block at 70 and above the comment block at 1060
        ' and the page number at 1204.
        PT.Top = 125
        PT.LEFT_Renamed = 80

        PT.LineHeight = 25
        PT.ColumCount = 4
        PT.GapWidth = 4
        PT.ColumPosition(0) = 0
        PT.ColumPosition(1) = 70
        PT.ColumPosition(2) = 140
        PT.ColumPosition(3) = 700
        PT.ColumPosition(4) = 840

        PT.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_Group").ToString
        PT.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_Number").ToString
        PT.ColumHeader(2) = rm.GetString("pmt_pmt_PMT_Print_Para").ToString
        PT.ColumHeader(3) = rm.GetString("pmt_pmt_PMT_Print_Setting").ToString

        PT.ColumAlign(0) = PT_CENTER
        PT.ColumAlign(1) = PT_CENTER
        PT.ColumAlign(2) = PT_LEFT
        PT.ColumAlign(3) = PT_RIGHT
        PT.FontName = MiddleFont(False).Name

        CT.Initialize()
        CT.WakuCol = 0
        CT.Top = 1060
        CT.LEFT_Renamed = 80

        CT.LineHeight = 18
        CT.ColumCount = 1
        CT.GapWidth = 4
        CT.ColumPosition(0) = 0
        CT.ColumPosition(1) = 840
        CT.FontName = MiddleFont(False).Name

        CTPage.Initialize()
        CTPage.WakuCol = 0
        CTPage.Top = 1204
        CTPage.LEFT_Renamed = 25

        CTPage.LineHeight = 18
        CTPage.ColumCount = 2
        CTPage.GapWidth = 4
        CTPage.ColumPosition(0) = 0
        CTPage.ColumPosition(1) = 140
        CTPage.ColumPosition(2) = 840
        CTPage.FontName = MiddleFont(False).Name

        prinStartPage = P_From
        prinEndPage = P_To
        prinPage = 0

        prinMode = ""

        m_IX = 0
        m_IY = 0

        Try

            pdoc.Print()
        Catch ex As Exception
            Call MsgBox(ex.ToString, , rm.GetString("pmt_pmt_PMT_Print_PrintFail").ToString) 'プリント失敗
        Finally
            pdoc.DefaultPageSettings.Landscape = Portrait
            RemoveHandler pdoc.PrintPage, AddressOf pdoc_PrintPage00
        End Try

    End Sub
    ''' <summary>
    ''' Counts the in-use cells that will be printed, turns that count into a number of pages and
    ''' starts printing. Classes 0..15 always count; classes 16..76 count only at user level 2 or
    ''' above, matching where PMT_PrintPage00 stops for lower levels. With no cell in use it shows a
    ''' message and prints nothing.
    ''' </summary>
    Public Sub PMT_PrintParam00()
        Dim P_From As Short
        Dim P_To As Short
        Dim cls As Integer
        Dim no As Integer
        Dim prn As Integer
        Dim prnpage As Integer

        prn = 0
        For cls = 0 To 15
            For no = 0 To &HFF
                If GLB_user_use(cls, no) Then
                    prn = prn + 1
                End If
            Next
        Next

        If GLB_UserLevel >= 2 Then
            For cls = 16 To 31
                For no = 0 To &HFF
                    If GLB_user_use(cls, no) Then
                        prn = prn + 1
                    End If
                Next
            Next

            For cls = 32 To 76
                For no = 0 To &HFF
                    If GLB_user_use(cls, no) Then
                        prn = prn + 1
                    End If
                Next
            Next
        End If

        If prn = 0 Then
            MsgBox(rm.GetString("pmt_pmt_PMT_Print_NoData").ToString)
            Exit Sub
        End If
        ' Ceiling division by intPrintMaxRow: 80 cells give 80 \ 36 = 2 with remainder 8, so 3
        ' pages and P_To = 2.
        prnpage = prn \ intPrintMaxRow
        If prn Mod intPrintMaxRow > 0 Then
            prnpage = prnpage + 1
        End If

        ' IIf evaluates both branches, so the current time is formatted even when the file date is
        ' used.
        m_DateTime = CStr(IIf(GLB_UserDataStatFileUpdateDate = "", Format(Now, rm.GetString("FileUpdateDateFormat")), GLB_UserDataStatFileUpdateDate))
        P_From = 0
        P_To = prnpage - 1

        PMT_Print00(P_From, P_To)
    End Sub

    ''' <summary>
    ''' Sets up the alarm printout and prints it through pdoc_PrintPage01. Page 0 holds the current
    ''' errors, current warnings and error history; a page 1 with the PT4Data table follows only
    ''' when PT4DataCount is above zero.
    ''' </summary>
    Private Sub PMT_Print01()
        Dim Portrait As Short

        AddHandler pdoc.PrintPage, AddressOf pdoc_PrintPage01

        Portrait = pdoc.DefaultPageSettings.Landscape
        '縦方向にする
        pdoc.DefaultPageSettings.Landscape = False

        TT.Initialize()
        TT.WakuCol = 0
        TT.Top = 5
        TT.LEFT_Renamed = 20

        TT.LineHeight = 100
        TT.ColumCount = 1
        TT.GapWidth = 4
        TT.ColumPosition(0) = 100
        TT.ColumPosition(1) = 900
        TT.ColumPosition(2) = 1000
        TT.FontName = MiddleFont(False).Name
        TT.FontStyle = System.Drawing.FontStyle.Underline

        TTDate.Initialize()
        TTDate.WakuCol = 0
        TTDate.Top = 70
        TTDate.LEFT_Renamed = 80

        TTDate.LineHeight = 25
        TTDate.ColumCount = 2
        TTDate.GapWidth = 4
        TTDate.ColumPosition(0) = 0
        TTDate.ColumPosition(1) = 250
        TTDate.ColumPosition(2) = 1000
        TTDate.FontName = MiddleFont(False).Name

        TT1.Initialize()
        TT1.WakuCol = 0
        TT1.Top = 140
        TT1.LEFT_Renamed = 80

        TT1.LineHeight = 0
        TT1.ColumCount = 1
        TT1.GapWidth = 4
        TT1.ColumPosition(0) = 0
        TT1.FontName = MiddleFont(False).Name

        TT2.Initialize()
        TT2.WakuCol = 0
        TT2.Top = 140
        TT2.LEFT_Renamed = 80

        TT2.LineHeight = 0
        TT2.ColumCount = 1
        TT2.GapWidth = 4
        TT2.ColumPosition(0) = 0
        TT2.FontName = MiddleFont(False).Name

        TT3.Initialize()
        TT3.WakuCol = 0
        TT3.Top = 140
        TT3.LEFT_Renamed = 80

        TT3.LineHeight = 0
        TT3.ColumCount = 1
        TT3.GapWidth = 4
        TT3.ColumPosition(0) = 0
        TT3.FontName = MiddleFont(False).Name

        TT4.Initialize()
        TT4.WakuCol = 0
        TT4.Top = 140
        TT4.LEFT_Renamed = 80

        TT4.LineHeight = 0
        TT4.ColumCount = 1
        TT4.GapWidth = 4
        TT4.ColumPosition(0) = 0
        TT4.FontName = MiddleFont(False).Name

        PT1.Initialize()
        PT1.WakuCol = 0
        ' Each table starts 10 below its heading line; PMT_PrintPage01 shifts heading and table by
        ' the same amount, keeping that gap.
        PT1.Top = CShort(TT1.Top + 10)
        PT1.LEFT_Renamed = 80

        PT1.LineHeight = 25
        PT1.ColumCount = 2
        PT1.GapWidth = 4
        PT1.ColumPosition(0) = 0
        PT1.ColumPosition(1) = 640
        PT1.ColumPosition(2) = 840

        PT1.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_ProtectFunction").ToString
        PT1.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_ErrorCD").ToString
        PT1.ColumAlign(0) = PT_LEFT
        PT1.ColumAlign(1) = PT_LEFT
        PT1.FontName = MiddleFont(False).Name

        PT2.Initialize()
        PT2.WakuCol = 0
        PT2.Top = CShort(TT2.Top + 10)
        PT2.LEFT_Renamed = 80

        PT2.LineHeight = 25
        PT2.ColumCount = 2
        PT2.GapWidth = 4
        PT2.ColumPosition(0) = 0
        PT2.ColumPosition(1) = 640
        PT2.ColumPosition(2) = 840

        PT2.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_ProtectFunction").ToString
        PT2.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_ErrorCD").ToString
        PT2.ColumAlign(0) = PT_LEFT
        PT2.ColumAlign(1) = PT_LEFT
        PT2.FontName = MiddleFont(False).Name

        PT3.Initialize()
        PT3.WakuCol = 0
        PT3.Top = CShort(TT3.Top + 10)
        PT3.LEFT_Renamed = 80

        PT3.LineHeight = 25
        PT3.ColumCount = 4
        PT3.GapWidth = 4
        PT3.ColumPosition(0) = 0
        PT3.ColumPosition(1) = 100
        PT3.ColumPosition(2) = 540
        PT3.ColumPosition(3) = 640
        PT3.ColumPosition(4) = 840

        PT3.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_Hist").ToString
        PT3.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_ProtectFunction").ToString
        PT3.ColumHeader(2) = rm.GetString("pmt_pmt_PMT_Print_ErrorCD").ToString
        PT3.ColumHeader(3) = rm.GetString("pmt_pmt_PMT_Print_PowerOnTimeh").ToString

        PT3.ColumAlign(0) = PT_LEFT
        PT3.ColumAlign(1) = PT_LEFT
        PT3.ColumAlign(2) = PT_LEFT
        PT3.ColumAlign(3) = PT_LEFT

        PT3.FontName = MiddleFont(False).Name

        PT4.Initialize()
        PT4.WakuCol = 0
        PT4.Top = CShort(TT4.Top + 10)
        PT4.LEFT_Renamed = 80

        PT4.LineHeight = 25
        PT4.ColumCount = 6
        PT4.GapWidth = 4
        PT4.ColumPosition(0) = 0
        PT4.ColumPosition(1) = 340
        PT4.ColumPosition(2) = 440
        PT4.ColumPosition(3) = 540
        PT4.ColumPosition(4) = 640
        PT4.ColumPosition(5) = 740
        PT4.ColumPosition(6) = 840

        PT4.ColumHeader(0) = rm.GetString("pmt_pmt_PMT_Print_Name").ToString
        PT4.ColumHeader(1) = rm.GetString("pmt_pmt_PMT_Print_Now")
        PT4.ColumHeader(2) = rm.GetString("pmt_pmt_PMT_Print_OnceAhead").ToString
        PT4.ColumHeader(3) = rm.GetString("pmt_pmt_PMT_Print_TwiceAhead").ToString
        PT4.ColumHeader(4) = rm.GetString("pmt_pmt_PMT_Print_ThreeAhead").ToString
        PT4.ColumHeader(5) = rm.GetString("pmt_pmt_PMT_Print_Unit").ToString

        PT4.ColumAlign(0) = PT_LEFT
        PT4.ColumAlign(1) = PT_LEFT
        PT4.ColumAlign(2) = PT_LEFT
        PT4.ColumAlign(3) = PT_LEFT
        PT4.ColumAlign(4) = PT_LEFT
        PT4.ColumAlign(5) = PT_LEFT

        PT4.FontName = MiddleFont(False).Name

        CTPage.Initialize()
        CTPage.WakuCol = 0
        CTPage.Top = 1204
        CTPage.LEFT_Renamed = 25

        CTPage.LineHeight = 18
        CTPage.ColumCount = 2
        CTPage.GapWidth = 4
        CTPage.ColumPosition(0) = 0
        CTPage.ColumPosition(1) = 140
        CTPage.ColumPosition(2) = 840
        CTPage.FontName = MiddleFont(False).Name

        ' Caps the current error and warning lists at 10 rows; the public counts themselves
        ' change, not a copy.
        If PT1DataCount > 10 Then
            PT1DataCount = 10
        End If
        If PT2DataCount > 10 Then
            PT2DataCount = 10
        End If

        ' prinEndPage 0 gives a single page, and 1 gives two.
        If PT4DataCount <= 0 Then
            prinEndPage = 0
        Else
            prinEndPage = 1
        End If

        prinStartPage = 0
        prinPage = 0

        prinMode = ""

        m_IX = 0
        m_IY = 0

        Try

            pdoc.Print()
        Catch ex As Exception
            Call MsgBox(ex.ToString, , rm.GetString("pmt_pmt_PMT_Print_PrintFail").ToString) 'プリント失敗
        Finally
            pdoc.DefaultPageSettings.Landscape = Portrait
            RemoveHandler pdoc.PrintPage, AddressOf pdoc_PrintPage01
        End Try

    End Sub
    ''' <summary>
    ''' Fixes the date text before the alarm list prints, from the file update date or the current
    ''' time.
    ''' </summary>
    Public Sub PMT_PrintParam01()
        m_DateTime = CStr(IIf(GLB_UserDataStatFileUpdateDate = "", Format(Now, rm.GetString("FileUpdateDateFormat")), GLB_UserDataStatFileUpdateDate))
        PMT_Print01()
    End Sub

    ' PMT_Print のページ：16 ビット位置決めパラメータ（名前のある項目）を 1 ページ intPrintMaxRow 行ずつ印刷
    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        ' Draws one page of named 16-bit entries. Entries with an empty Name are passed over, the
        ' first prinPage * 36 named ones are skipped, and up to 36 are drawn with their array
        ' index in hex, name and value. For prinPage 1 the 37th named entry is the first row.
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim cnt As Integer = 0
        Dim skip As Integer = prinPage * intPrintMaxRow

        PrtTbl.PRTTBL_Init(ev, PT)
        PRTTBL_Header(g, PT, 0)
        For i As Integer = 0 To UBound(GlbPop.GLB_PopParam16)
            If GlbPop.GLB_PopParam16(i).Name = "" Then Continue For
            If skip > 0 Then skip -= 1 : Continue For
            PT.ColumContent(0) = UTY_Hex2(i)
            PT.ColumContent(1) = PRTTBL_OmitText(g, PT, 1, GlbPop.GLB_PopParam16(i).Name)
            PT.ColumContent(2) = Str(GlbPop.GLB_PopParam16(i).Value)
            cnt += 1
            PRTTBL_line(g, PT, cnt)
            If cnt = intPrintMaxRow Then Exit For
        Next
        PRTTBL_Futa(g, PT, cnt + 1)

        ' Only "PMT_Print_NoTest" continues within the same job; in the other mode each Print call
        ' from PMT_Print draws exactly one page.
        If prinMode = "PMT_Print_NoTest" AndAlso prinPage < prinEndPage Then
            prinPage = prinPage + 1
            ev.HasMorePages = True
        Else
            ev.HasMorePages = False
        End If
    End Sub
    ''' <summary>
    ''' Per-page handler for the full list. The layouts are initialised on every page and their font
    ''' sizes set afterwards. The page is drawn from the resume cursor, and the advanced cursor is
    ''' saved back to m_IX and m_IY for the next page.
    ''' </summary>
    Private Sub pdoc_PrintPage00(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim IX As Short
        Dim IY As Short
        Dim prnNum As Integer

        '描画オブジェクトの作成
        PrtTbl.PRTTBL_Init(ev, TT)

        PrtTbl.PRTTBL_Init(ev, PT)

        PrtTbl.PRTTBL_Init(ev, CT)

        PrtTbl.PRTTBL_Init(ev, CTPage)

        PrtTbl.PRTTBL_Init(ev, TTDate)


        TT.FontSize = 255
        PT.FontSize = 111
        CT.FontSize = 128
        CTPage.FontSize = 128
        TTDate.FontSize = 165
        IX = CShort(m_IX)
        IY = CShort(m_IY)

        PMT_PrintPage00(ev.Graphics, prinPage, IX, IY)

        ' Below user level 2 the job ends once the cursor passes &HFFF, class 15 number 255: a
        ' cursor at class 16 number 0 gives 16 * 256 = 4096 and stops, even before prinEndPage.
        If GLB_UserLevel < 2 Then
            prnNum = CInt(IX) * 256 + CInt(IY)
            If prnNum > &HFFF Then
                ev.HasMorePages = False
                Exit Sub
            End If
        End If


        If prinPage >= prinEndPage Then
            ev.HasMorePages = False
        Else
            prinPage = prinPage + 1
            ev.HasMorePages = True
        End If

        m_IX = IX
        m_IY = IY

    End Sub
    ''' <summary>
    ''' Draws one page: comment block, page number, title, model and date, then the drive serial
    ''' number or the source file label, and up to intPrintMaxRow parameter rows. The scan starts at
    ''' class p_IX number p_IY, runs up to class &amp;H4C number &amp;HFF and prints each in-use
    ''' cell. On return p_IX and p_IY hold where the next page starts.
    ''' </summary>
    Private Sub PMT_PrintPage00(ByRef g As System.Drawing.Graphics, ByRef Page As Short, ByRef p_IX As Short, ByRef p_IY As Short)
        Dim wP As Integer
        Dim IX As Integer
        Dim IY As Integer
        Dim prnNum As Integer
        Dim p_KiSyuMei As String

        Dim Sini As String

        'タイトル
        PRTTBL_Header(g, CT, 0)

        CT.ColumContent(0) = rm.GetString("Comment").ToString
        PT_SymbolL(g, CT, 0, 0)


        PRTTBL_Futa(g, CT, 1)

        ' Five comment lines, GLB_Comment(0, 0) to (0, 4), are drawn under the comment heading.
        For wP = 0 To 4
            If wP <= 19 Then
                CT.ColumContent(0) = PrtTbl.PRTTBL_OmitText(g, CT, 0, GLB_Comment(0, wP))
            Else
                CT.ColumContent(0) = ""
            End If
            PRTTBL_Vert(g, CT, wP + 1)
            PT_SymbolL(g, CT, 0, wP + 1)
        Next
        PRTTBL_Futa(g, CT, wP + 1)

        'ページ
        CTPage.ColumContent(1) = Format(Page + 1, "####0")
        PT_SymbolC(g, CTPage, 1, 0)

        Sini = ""

        Sini = rm.GetString("pmt_pmt_PMT_PrintPage_PramList").ToString

        TT.ColumContent(0) = Sini
        PT_SymbolC(g, TT, 0, 0)

        '日付
        TTDate.ColumContent(0) = rm.GetString("ModelName") + " / " + rm.GetString("pmt_pmt_PMT_Print_PrintDateColon")
        PT_SymbolL(g, TTDate, 0, 0)
        If GLB_CommType = EnumCommType.notuse Then
            p_KiSyuMei = UTY_AstToNul(GLB_KiSyuMei2)
        Else
            p_KiSyuMei = UTY_AstToNul(GLB_KiSyuMei)
        End If
        TTDate.ColumContent(1) = UTY_AstToNul(p_KiSyuMei) + " / " + m_DateTime
        PT_SymbolL(g, TTDate, 1, 0)

        ' A drive source prints the serial number; any other source prints the status file label
        ' set by PMT_SetStat.
        If GLB_ParaSource = EnumParaSource.psdriver Then
            TTDate.ColumContent(0) = rm.GetString("pmt_pmt_PMT_Print_SerialNoColon")
            PT_SymbolL(g, TTDate, 0, 1)

            TTDate.ColumContent(1) = UTY_AstToNul(GLB_SerialNo)
            PT_SymbolL(g, TTDate, 1, 1)
        Else
            TTDate.ColumContent(0) = rm.GetString("FileNameColon")
            PT_SymbolL(g, TTDate, 0, 1)

            TTDate.ColumContent(1) = UTY_AstToNul(GLB_UserDataStatFile)
            PT_SymbolL(g, TTDate, 1, 1)
        End If

        PRTTBL_Header(g, PT, 0)
        Dim cnt As Integer
        Dim maxCnt As Integer

        cnt = 0
        maxCnt = 35

        ' Wraps the whole scan. It is left by Exit While when the page fills, or once the scan
        ' ends and the rest of the page has been padded with blank rows up to 36.
        While cnt <= maxCnt
            For IX = p_IX To &H4C
                For IY = p_IY To &HFF


                    ' Packed number of the cursor cell; v1 and v2 below split it back into IX and
                    ' IY to fetch the menu entry.
                    prnNum = IX * 256 + IY
                    If GLB_UserLevel < 2 Then
                        ' &HF00 + &HFF is &HFFF, the last number of class 15. Below user level 2
                        ' the first cursor past it pads the page with blank rows, moves the cursor
                        ' to the next class and returns.
                        If prnNum > &HF00 + &HFF Then

                            If cnt < intPrintMaxRow Then
                                Do
                                    PT.ColumContent(0) = ""
                                    PT.ColumContent(1) = ""
                                    PT.ColumContent(2) = ""
                                    PT.ColumContent(3) = ""

                                    cnt = cnt + 1
                                    PRTTBL_line(g, PT, cnt)

                                Loop Until cnt = intPrintMaxRow

                                IY = 0
                                IX = IX + 1
                            End If

                            PRTTBL_Futa(g, PT, cnt + 1)
                            p_IX = IX
                            p_IY = IY

                            Exit Sub
                        End If
                    End If


                    Dim v1 As Integer
                    Dim v2 As Integer
                    Dim p As Para

                    v1 = prnNum \ 256
                    v2 = prnNum Mod 256

                    p = GLB_ParaMenu(v1, v2)

                    ' The row is drawn when the cursor cell is in use, but its class, number, name
                    ' and value come from the menu entry's own assortment and no.
                    If GLB_user_use(IX, IY) Then
                        PT.ColumContent(0) = Format(CInt(p.assortment), "00")
                        PT.ColumContent(1) = Format(CInt(p.no), "000")
                        PT.ColumContent(2) = PRTTBL_OmitText(g, PT, 2, p.Name)
                        ' Shows default_date first and replaces it with the stored value when the
                        ' entry's target cell is in use.
                        PT.ColumContent(3) = Str(p.default_date)

                        If GLB_user_use(CInt(p.assortment), CInt(p.no)) Then
                            PT.ColumContent(3) = Str(GLB_user_data(CInt(p.assortment), CInt(p.no)))
                        End If

                        cnt = cnt + 1
                        PRTTBL_line(g, PT, cnt)

                        ' On a full page the cursor moves past the printed cell: from class 2
                        ' number &HFF the next page begins at class 3 number 0, and from class 2
                        ' number 5 at class 2 number 6.
                        If cnt = intPrintMaxRow Then
                            If IY = &HFF Then
                                IY = 0
                                IX = IX + 1
                            Else
                                IY = IY + 1
                            End If
                            Exit While
                        End If
                    End If
                Next
                ' After the first class, the scan starts each class at number 0 again.
                p_IY = 0

            Next 'IX

            ' When the scan runs out before the page fills, the remaining rows are drawn blank so
            ' the table keeps its full height. The cursor then lies past the last class, so any
            ' later page shows only blank rows.
            If cnt < intPrintMaxRow Then
                Do
                    PT.ColumContent(0) = ""
                    PT.ColumContent(1) = ""
                    PT.ColumContent(2) = ""
                    PT.ColumContent(3) = ""

                    cnt = cnt + 1
                    PRTTBL_line(g, PT, cnt)

                Loop Until cnt = intPrintMaxRow

                IY = 0
                IX = IX + 1
            End If
        End While
        PRTTBL_Futa(g, PT, cnt + 1)
        p_IX = IX
        p_IY = IY
    End Sub

    ''' <summary>
    ''' Per-page handler for the alarm printout: initialises the layouts and sets their font sizes,
    ''' draws through PMT_PrintPage01, and continues until prinPage reaches prinEndPage.
    ''' </summary>
    Private Sub pdoc_PrintPage01(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        '描画オブジェクトの作成
        PrtTbl.PRTTBL_Init(ev, TT)
        TT.FontSize = 255

        PrtTbl.PRTTBL_Init(ev, TT1)
        PrtTbl.PRTTBL_Init(ev, TT2)
        PrtTbl.PRTTBL_Init(ev, TT3)
        PrtTbl.PRTTBL_Init(ev, TT4)

        TT1.FontSize = 200
        TT2.FontSize = 200
        TT3.FontSize = 200
        TT4.FontSize = 200

        PrtTbl.PRTTBL_Init(ev, PT1)
        PrtTbl.PRTTBL_Init(ev, PT2)
        PrtTbl.PRTTBL_Init(ev, PT3)
        PrtTbl.PRTTBL_Init(ev, PT4)

        PT1.FontSize = 111
        PT2.FontSize = 111
        PT3.FontSize = 111
        PT4.FontSize = 111

        '日付
        PrtTbl.PRTTBL_Init(ev, TTDate)

        PrtTbl.PRTTBL_Init(ev, CTPage)

        TTDate.FontSize = 165

        CTPage.FontSize = 128

        Dim IX As Short
        Dim IY As Short

        IX = CShort(m_IX)
        IY = CShort(m_IY)

        PMT_PrintPage01(ev.Graphics, prinPage, IX, IY)

        If prinPage >= prinEndPage Then
            ev.HasMorePages = False
            Exit Sub
        Else
            prinPage = prinPage + 1
            ev.HasMorePages = True
        End If


    End Sub
    ''' <summary>
    ''' Draws the title, model and date, then the serial number when PTM is non-zero or the file
    ''' label otherwise, and the page number. When PTM is non-zero, the start page holds the current
    ''' error list (PT1Data) and warning list (PT2Data) before the error history (PT3Data). Any
    ''' other page holds the PT4Data table.
    ''' </summary>
    Private Sub PMT_PrintPage01(ByRef g As System.Drawing.Graphics, ByRef Page As Short, ByRef p_IX As Short, ByRef p_IY As Short)
        Dim i As Integer
        Dim Sini As String
        Dim p_KiSyuMei As String
        Dim wOfs As Short

        'タイトル
        Sini = rm.GetString("pmt_pmt_PMT_PrintPage_AlarmList")

        TT.ColumContent(0) = Sini
        PT_SymbolC(g, TT, 0, 0)
        '日付
        TTDate.ColumContent(0) = rm.GetString("ModelName") + " / " + rm.GetString("pmt_pmt_PMT_Print_PrintDateColon")
        PT_SymbolL(g, TTDate, 0, 0)
        If GLB_CommType = EnumCommType.notuse Then
            p_KiSyuMei = UTY_AstToNul(GLB_KiSyuMei2)
        Else
            p_KiSyuMei = UTY_AstToNul(GLB_KiSyuMei)
        End If
        TTDate.ColumContent(1) = UTY_AstToNul(p_KiSyuMei) + " / " + m_DateTime
        PT_SymbolL(g, TTDate, 1, 0)

        If PTM Then
            TTDate.ColumContent(0) = rm.GetString("pmt_pmt_PMT_Print_SerialNoColon")
            PT_SymbolL(g, TTDate, 0, 1)

            TTDate.ColumContent(1) = UTY_AstToNul(GLB_SerialNo)
            PT_SymbolL(g, TTDate, 1, 1)
        Else
            TTDate.ColumContent(0) = rm.GetString("FileNameColon")
            PT_SymbolL(g, TTDate, 0, 1)

            TTDate.ColumContent(1) = UTY_AstToNul(GLB_UserDataStatFile)
            PT_SymbolL(g, TTDate, 1, 1)
        End If
        'ページ
        CTPage.ColumContent(1) = Format(Page + 1, "###0")
        PT_SymbolC(g, CTPage, 1, 0)

        ' The start page is prinStartPage, which PMT_Print01 sets to 0.
        If prinPage = prinStartPage Then
            If PTM Then
                Sini = rm.GetString("pmt_pmt_PMT_Print_NowHappendError").ToString
                TT1.ColumContent(0) = Sini
                TT1.ColumAlign(0) = PT_LEFT
                PT_SymbolL(g, TT1, 0, 0)

                PRTTBL_Header(g, PT1, 0)

                For i = 0 To PT1DataCount - 1
                    PT1.ColumContent(0) = PRTTBL_OmitText(g, PT1, 0, PT1Data(i, 0))
                    PT1.ColumContent(1) = PT1Data(i, 1)

                    PRTTBL_line(g, PT1, i + 1)
                Next i
                PRTTBL_Futa(g, PT1, i + 1)

                'TT2
                wOfs = TT2.Top - (TT1.Top + (PT1DataCount + 1) * PT1.LineHeight + 20 + 10)

                ' wOfs is the heading's current Top minus its target: 30 below the previous
                ' heading, plus one 25-unit row per entry and one for the header. With TT1 and TT2
                ' both at 140 and 3 errors, wOfs = 140 - (140 + 4 * 25 + 30) = -130, so TT2 moves
                ' to 270 and PT2 to 280.
                TT2.Top -= wOfs
                PT2.Top -= wOfs

                Sini = rm.GetString("pmt_pmt_PMT_Print_NowHappendWarning").ToString
                TT2.ColumContent(0) = Sini
                TT2.ColumAlign(0) = PT_LEFT
                PT_SymbolL(g, TT2, 0, 0)

                PRTTBL_Header(g, PT2, 0)

                For i = 0 To PT2DataCount - 1
                    PT2.ColumContent(0) = PRTTBL_OmitText(g, PT2, 0, PT2Data(i, 0))
                    PT2.ColumContent(1) = PT2Data(i, 1)

                    PRTTBL_line(g, PT2, i + 1)
                Next i
                PRTTBL_Futa(g, PT2, i + 1)

                'TT3
                wOfs = TT3.Top - (TT2.Top + (PT2DataCount + 1) * PT2.LineHeight + 20 + 10)

                ' With 2 warnings and TT2 at 270, wOfs = 140 - (270 + 3 * 25 + 30) = -235, placing
                ' TT3 at 375 and PT3 at 385. When PTM is 0 no shift happens and the history prints
                ' at 140.
                TT3.Top -= wOfs
                PT3.Top -= wOfs

            End If
            Sini = rm.GetString("pmt_pmt_PMT_Print_PastErrorHistory").ToString
            TT3.ColumContent(0) = Sini
            TT3.ColumAlign(0) = PT_LEFT
            PT_SymbolL(g, TT3, 0, 0)

            PRTTBL_Header(g, PT3, 0)

            ' All PT3DataCount rows go on this page; there is no page break inside the history.
            For i = 0 To PT3DataCount - 1
                PT3.ColumContent(0) = PT3Data(i, 0)
                PT3.ColumContent(1) = PRTTBL_OmitText(g, PT3, 1, PT3Data(i, 1))
                PT3.ColumContent(2) = PT3Data(i, 2)
                PT3.ColumContent(3) = PT3Data(i, 3)

                PRTTBL_line(g, PT3, i + 1)
            Next i
            PRTTBL_Futa(g, PT3, i + 1)

        Else
            Sini = rm.GetString("pmt_pmt_PMT_Print_ErrorInformation").ToString
            TT4.ColumContent(0) = Sini
            TT4.ColumAlign(0) = PT_LEFT
            PT_SymbolL(g, TT4, 0, 0)

            PRTTBL_Header(g, PT4, 0)

            ' The whole PT4Data table is drawn on this page, with no continuation to a further
            ' page.
            For i = 0 To PT4DataCount - 1
                PT4.ColumContent(0) = PRTTBL_OmitText(g, PT4, 0, PT4Data(i, 0))
                PT4.ColumContent(1) = PT4Data(i, 1)
                PT4.ColumContent(2) = PT4Data(i, 2)
                PT4.ColumContent(3) = PT4Data(i, 3)
                PT4.ColumContent(4) = PT4Data(i, 4)
                PT4.ColumContent(5) = PRTTBL_OmitText(g, PT4, 5, PT4Data(i, 5))

                PRTTBL_line(g, PT4, i + 1)
            Next i
            PRTTBL_Futa(g, PT4, i + 1)
        End If

    End Sub

End Module
End Namespace
