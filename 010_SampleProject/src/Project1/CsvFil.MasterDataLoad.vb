' Loads parameter definitions and user data from CSV-based files into shared tables held by Glb0,
' then builds per-parameter menu entries and user values from them. CSV_GetMasterData fills
' GLB_TreeParameter through FIL_LoadTree, resets and fills the 77×257 GLB_ParaMenu grid, and fills
' in caution message 7. It can then load user data and call CSV_GetUserData, which reads
' GLB_TreeData and depends on GLB_ParaMenu already being filled. The parallel path runs
' CSV_GetMasterDataParallel, then FIL_LoadTreeParallel, then LoadGetTreeModelParallel to read
' .prm5 files, and fills GLB_UserDataParallel. When the EncordName string is not "UTF-16", several
' loaders make a second English pass under the en-US UI culture and restore GLB15.culture
' afterwards, including in their Catch blocks.
Namespace Project1
Partial Module CsvFil
#Region "Rin"

    ''' <summary>
    ''' 各種ファイル取得
    ''' </summary>
    ''' <param name="p_ParaSet">パラメータ取得有り/無し</param>
    ''' <param name="p_UserSet">マスタデータ取得有り/無し</param>
    ''' <param name="p_Typ">機種指定(Glb.TYP_MNS3～)</param>
    ''' <param name="p_ZokuSet">レベル類データ有り/無し</param>
    ''' <returns>True:成功,False:失敗</returns>
    Function CSV_GetMasterData(ByVal p_ParaSet As Boolean, _
                               ByVal p_UserSet As Boolean, _
                               ByVal p_Typ As Short, _
                               ByVal p_ZokuSet As Boolean, _
                               ByVal p_OnlineDefault As Boolean) As Boolean

        ' The result starts as False. Each GoTo ABORT_LOAD and each caught exception skips the
        ' True assignment at the end, so all of these report failure.
        CSV_GetMasterData = False
        Try

            Dim sm1 As Integer
            Dim sm2 As Integer
            Dim st1 As Integer
            Dim st2 As String
            Dim st3 As Integer
            Dim st4 As Integer
            Dim st5 As Integer
            Dim Value As Integer
            Dim msg As String
            Dim RTN As Boolean
            Dim FName As String
            Dim data As String
            Dim g_PRM As Glb0.DefFilePrm
            Dim Chk As String
            Dim ChkAtr As Short

            ' Parameter block: loads the definition file, rebuilds GLB_ParaMenu and fills in
            ' caution message 7. When p_ParaSet is False it is skipped, and GLB_ParaMenu keeps its
            ' earlier contents, which the user-data block below relies on.
            If (p_ParaSet = True) Then
                ' The row count is reset before FIL_LoadTree with "P" is called. An empty
                ' GLB_TreeParameter after the load is treated as a failure.
                Glb0.GLB_TreeParameterYCount = 0
                g_PRM = Glb0.DefFilePrm.ParameterValue
                FName = Glb0.GLB_GetDefFilePath(g_PRM, False)
                If FIL_LoadTree(FName, "P", p_Typ, True) = False Then
                    GoTo ABORT_LOAD
                End If
                If (Glb0.GLB_TreeParameter.Length = 0) Then
                    GoTo ABORT_LOAD
                End If

                ' MaxParaIX and GLB_TreeParameterXCount both advance by one before the rows are
                ' read, and the new MaxParaIX column is cleared to "" for every row. Value is the
                ' last row index, so with YCount 300 the second bound is 299.
                MaxParaIX = MaxParaIX + 1
                Glb0.GLB_TreeParameterXCount = Glb0.GLB_TreeParameterXCount + 1
                Value = Glb0.GLB_TreeParameterYCount - 1
                ReDim Preserve Glb0.GLB_TreeParameter(MaxParaIX, Value)
                For Value = 0 To Glb0.GLB_TreeParameterYCount - 1
                    Glb0.GLB_TreeParameter(MaxParaIX, Value) = ""
                Next Value

                g_PRM = Glb0.DefFilePrm.ParameterMessage
                ' The message file path is relative ("ini\def\" plus the name given by
                ' GLB_GetDefFilePath with True) and is resolved by uty.UTY_AppDataFullPath. If
                ' this load fails, the whole call returns False.
                FName = "ini\def\" + Glb0.GLB_GetDefFilePath(g_PRM, True)

                Chk = uty.UTY_AppDataFullPath(FName)
                If FIL_CSVLoadName(Chk, True, True) = True Then

                    ' Makes an extra English pass only when the EncordName string is not "UTF-16".
                    ' The UI culture is en-US just for this call and is then restored. The result
                    ' of FIL_CSVLoadName_EN is ignored.
                    If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                        System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                        Call FIL_CSVLoadName_EN(Chk, True)
                        System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
                    End If
                Else
                    GoTo ABORT_LOAD
                End If

                ' Every cell from 0–76 by 0–256 is reset before the file is applied. Cells the
                ' file never names therefore keep the not-used name, a spin input with step "1",
                ' no decimals and unit "---". Cell (0,0) is named "NoData". assortment and no
                ' store the cell's own indices as text.
                For sm1 = 0 To 76
                    For sm2 = 0 To 256
                        Glb0.GLB_ParaMenu(sm1, sm2).Name = GLB15.rm.GetString("FrmPara_DispColorGrid_NotUse")
                        If sm1 = 0 And sm2 = 0 Then
                            Glb0.GLB_ParaMenu(sm1, sm2).Name = "NoData"
                        End If


                        ' Attrib and the limits are reset only with p_ZokuSet. Otherwise they keep
                        ' earlier values, which the Else branch below copies back into the tree
                        ' table.
                        If (p_ZokuSet) Then
                            Glb0.GLB_ParaMenu(sm1, sm2).Attrib = -1
                            Glb0.GLB_ParaMenu(sm1, sm2).max_data = 0
                            Glb0.GLB_ParaMenu(sm1, sm2).min_data = 0
                        End If
                        Glb0.GLB_ParaMenu(sm1, sm2).Type = 0
                        Glb0.GLB_ParaMenu(sm1, sm2).default_date = 0
                        Glb0.GLB_ParaMenu(sm1, sm2).Message = ""

                        Glb0.GLB_ParaMenu(sm1, sm2).assortment = CStr(sm1)

                        Glb0.GLB_ParaMenu(sm1, sm2).no = CStr(sm2)

                        Glb0.GLB_ParaMenu(sm1, sm2).InputType = Glb0.Para_InputType.Spin
                        ReDim Glb0.GLB_ParaMenu(sm1, sm2).Input(0)
                        Glb0.GLB_ParaMenu(sm1, sm2).Input(0) = "" 'Numeric Input
                        Glb0.GLB_ParaMenu(sm1, sm2).IncreaseValue = "1"
                        Glb0.GLB_ParaMenu(sm1, sm2).DecimalPlaces = "0" 'No Decimal Places
                        Glb0.GLB_ParaMenu(sm1, sm2).Unit = "---"
                    Next sm2
                Next sm1

                ' Columns 0 and 1 of each row give the grid cell, and rows with non-numeric or
                ' out-of-range positions are skipped. Columns read below: 2 name, 3 max, 4 min, 5
                ' default, 6 attribute, 7 type, 8 input kind, 9 step, 11 unit, and from 12 on the
                ' combo items.
                For st5 = 0 To Glb0.GLB_TreeParameterYCount - 1
                    If IsNumeric(Glb0.GLB_TreeParameter(0, st5)) And IsNumeric(Glb0.GLB_TreeParameter(1, st5)) Then
                        sm1 = CInt(Glb0.GLB_TreeParameter(0, st5))
                        sm2 = CInt(Glb0.GLB_TreeParameter(1, st5))
                        If (sm1 >= 0 And sm1 <= 76) And (sm2 >= 0 And sm2 <= 256) Then
                            Glb0.GLB_ParaMenu(sm1, sm2).Name = Glb0.GLB_TreeParameter(2, st5)
                            If (p_ZokuSet) Then
                                If IsNumeric(Glb0.GLB_TreeParameter(3, st5)) = True Then
                                    Glb0.GLB_ParaMenu(sm1, sm2).max_data = CInt(Glb0.GLB_TreeParameter(3, st5))
                                End If
                                If IsNumeric(Glb0.GLB_TreeParameter(4, st5)) = True Then
                                    Glb0.GLB_ParaMenu(sm1, sm2).min_data = CInt(Glb0.GLB_TreeParameter(4, st5))
                                End If
                                If IsNumeric(Glb0.GLB_TreeParameter(6, st5)) = True Then
                                    ' The attribute column may hold an unsigned 16-bit value. When
                                    ' it does not fit a Short, it is reinterpreted as signed:
                                    ' "40000" fails TryParse and becomes 40000 - 65536 = -25536,
                                    ' which keeps the same bits with &H8000 set.
                                    If Not Short.TryParse(Glb0.GLB_TreeParameter(6, st5), Glb0.GLB_ParaMenu(sm1, sm2).Attrib) Then
                                        Glb0.GLB_ParaMenu(sm1, sm2).Attrib = CShort(CType(Glb0.GLB_TreeParameter(6, st5), UShort) - 65536)
                                    End If

                                    ' This runs only when the attribute column is numeric. If a
                                    ' limit is outside the 16-bit range, such as max 100000 or min
                                    ' -40000, and bit &H8000 is clear, the bit is added to Attrib.
                                    If ((Glb0.GLB_ParaMenu(sm1, sm2).max_data > 32767 OrElse _
                                        Glb0.GLB_ParaMenu(sm1, sm2).min_data < -32768)) AndAlso _
                                       ((Glb0.GLB_ParaMenu(sm1, sm2).Attrib And &H8000S) = 0) Then

                                        Glb0.GLB_ParaMenu(sm1, sm2).Attrib = Glb0.GLB_ParaMenu(sm1, sm2).Attrib Or &H8000S 'データは32bitだがCSVは16bit
                                    End If
                                End If
                            Else
                                ' Without p_ZokuSet the copy goes the other way: the grid's
                                ' existing attribute and limits overwrite columns 6, 3 and 4 of
                                ' the tree row.
                                Glb0.GLB_TreeParameter(6, st5) = Glb0.GLB_ParaMenu(sm1, sm2).Attrib
                                Glb0.GLB_TreeParameter(3, st5) = Glb0.GLB_ParaMenu(sm1, sm2).max_data
                                Glb0.GLB_TreeParameter(4, st5) = Glb0.GLB_ParaMenu(sm1, sm2).min_data
                            End If
                            If IsNumeric(Glb0.GLB_TreeParameter(7, st5)) = True Then
                                Glb0.GLB_ParaMenu(sm1, sm2).Type = CShort(Glb0.GLB_TreeParameter(7, st5))
                            End If

                            If IsNumeric(Glb0.GLB_TreeParameter(5, st5)) = True Then
                                Glb0.GLB_ParaMenu(sm1, sm2).default_date = CInt(Glb0.GLB_TreeParameter(5, st5))
                            End If

                            data = Glb0.GLB_TreeParameter(8, st5)

                            ' For "COMBO", items are read from column 12 up to XCount-1 and
                            ' reading stops at the first empty cell. Items "A", "B" followed by ""
                            ' give Input(0)="A" and Input(1)="B". If column 12 is empty, Input
                            ' keeps the single "" set by the reset loop.
                            If data = "COMBO" Then
                                Glb0.GLB_ParaMenu(sm1, sm2).InputType = Glb0.Para_InputType.Combo
                                For st1 = 12 To Glb0.GLB_TreeParameterXCount - 1
                                    st2 = Glb0.GLB_TreeParameter(st1, st5)
                                    If (st2 = "") Then
                                        Exit For
                                    End If
                                    ReDim Preserve Glb0.GLB_ParaMenu(sm1, sm2).Input(st1 - 12)
                                    Glb0.GLB_ParaMenu(sm1, sm2).Input(st1 - 12) = st2
                                Next st1
                            Else
                                ' Any other input kind becomes a spin input, with the step from
                                ' column 9, decimal places from column MaxDataIX and the unit from
                                ' column 11.
                                Glb0.GLB_ParaMenu(sm1, sm2).InputType = Glb0.Para_InputType.Spin
                                Glb0.GLB_ParaMenu(sm1, sm2).IncreaseValue = Glb0.GLB_TreeParameter(9, st5) 'Numeric Input 
                                Glb0.GLB_ParaMenu(sm1, sm2).DecimalPlaces = Glb0.GLB_TreeParameter(MaxDataIX, st5) 'Message
                                Glb0.GLB_ParaMenu(sm1, sm2).Unit = Glb0.GLB_TreeParameter(11, st5)
                            End If
                            ' The message text comes from column GLB_TreeParameterXCount, using
                            ' its value after the increment above.
                            Glb0.GLB_ParaMenu(sm1, sm2).Message = Glb0.GLB_TreeParameter(Glb0.GLB_TreeParameterXCount, st5)
                        End If
                    End If
                Next st5

                'リソースエラー時ダイアログボタン数とリソース確認
                Glb0.GLB_Caution(7).msg = GLB15.rm.GetString("LoadGetAlartFromResources_Msg" & 7)
                ' ChkAtr combines bits 128 and 256 (384). For each of parameters 3-26, 6-58 and
                ' 6-21, if PMT_ChkAtr returns False the placeholder becomes the parameter name in
                ' parentheses; otherwise it is removed. This uses the names just loaded into
                ' GLB_ParaMenu.
                msg = Glb0.GLB_Caution(7).msg
                ChkAtr = 128 Or 256

                If pmt_Renamed.PMT_ChkAtr(3, 26, ChkAtr) = False Then
                    msg = Replace(msg, "%Pr3-26Name%", "(" + Glb0.GLB_ParaMenu(3, 26).Name + ")")
                Else
                    msg = Replace(msg, "%Pr3-26Name%", "")
                End If

                If pmt_Renamed.PMT_ChkAtr(6, 58, ChkAtr) = False Then
                    msg = Replace(msg, "%Pr6-58Name%", "(" + Glb0.GLB_ParaMenu(6, 58).Name + ")")
                Else
                    msg = Replace(msg, "%Pr6-58Name%", "")
                End If

                If pmt_Renamed.PMT_ChkAtr(6, 21, ChkAtr) = False Then
                    msg = Replace(msg, "%Pr6-21Name%", "(" + Glb0.GLB_ParaMenu(6, 21).Name + ")")
                Else
                    msg = Replace(msg, "%Pr6-21Name%", "")
                End If

                Glb0.GLB_Caution(7).msg = msg

            End If

            ' User-data block: loads the "D" tree from GLB_SeriesMei\Default in online-default
            ' mode, otherwise from GLB_SeriesMei\GLB_KiSyuMei. Because of AndAlso, CSV_GetUserData
            ' runs only after a successful load.
            If (p_UserSet = True) Then

                Glb0.GLB_TreeDataYCount = 0
                If (p_OnlineDefault) Then
                    FName = Glb0.GLB_SeriesMei & "\Default"
                    RTN = FIL_LoadTree(FName, "D", p_Typ, True)
                Else
                    FName = Glb0.GLB_SeriesMei & "\" & Glb0.GLB_KiSyuMei
                    RTN = FIL_LoadTree(FName, "D", p_Typ, True)
                End If

                If RTN AndAlso CSV_GetUserData() Then
                    ' OK
                Else
                    GoTo ABORT_LOAD
                End If

            End If

            CSV_GetMasterData = True

        Catch ex As Exception
            ' Restores the UI culture in case the exception was raised during an en-US pass. The
            ' result stays False.
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
        End Try

ABORT_LOAD:
    End Function

    ''' <summary>
    ''' Fills GLB_user_data and GLB_user_use from GLB_TreeData and corrects the values using the
    ''' GLB_ParaMenu limits and defaults, so GLB_ParaMenu must be filled first. It returns True only
    ''' when every loop completes; an empty GLB_TreeData or an exception gives False.
    ''' </summary>
    Private Function CSV_GetUserData() As Boolean

        CSV_GetUserData = False
        Try


            If (Glb0.GLB_TreeData.Length = 0) Then
                GoTo ABORT_LOAD
            End If


            Dim ix1 As Integer
            Dim ix2 As Integer
            ' Every cell starts as unused with the value -1. Cells the file never names are
            ' decided in the second pass below.
            For ix1 = 0 To 76
                For ix2 = 0 To 256
                    Glb0.GLB_user_use(ix1, ix2) = False
                    Glb0.GLB_user_data(ix1, ix2) = -1
                Next ix2
            Next ix1

            'G48きっかりデータ設定 
            Dim P_X As Integer
            Dim P_Y As Integer
            ' Each row is read as (x, y, value). Rows with non-numeric or out-of-range fields are
            ' ignored, and a later row for the same cell overwrites an earlier one.
            For ix1 = 0 To Glb0.GLB_TreeDataYCount - 1
                If IsNumeric(Glb0.GLB_TreeData(0, ix1)) And IsNumeric(Glb0.GLB_TreeData(1, ix1)) Then
                    P_X = CInt(Glb0.GLB_TreeData(0, ix1))
                    P_Y = CInt(Glb0.GLB_TreeData(1, ix1))
                    If (P_X >= 0 And P_X <= 76) And (P_Y >= 0 And P_Y <= 256) Then
                        If IsNumeric(Glb0.GLB_TreeData(2, ix1)) Then
                            Glb0.GLB_user_data(P_X, P_Y) = CInt(Glb0.GLB_TreeData(2, ix1))
                            Glb0.GLB_user_use(P_X, P_Y) = True
                        End If
                    End If
                End If
            Next ix1

            'G48おまかせデータ準備とレベル表示データを用いた修正
            For ix1 = 0 To 76
                For ix2 = 0 To 256

                    ' Cells supplied by the file are corrected here. Cells not in the file are
                    ' handled by the Else branch.
                    If Glb0.GLB_user_use(ix1, ix2) = True Then
                        '存在しない時の設定不要(G48Menu.vbで対処)

                        'レベル内設定（おまかせパラメータ用に範囲外データを対象内にする) 
                        If Glb0.GLB_ParaMenu(ix1, ix2).Attrib = &HFFFFS Then
                            Glb0.GLB_ParaMenu(ix1, ix2).max_data = Int32.MaxValue
                            Glb0.GLB_ParaMenu(ix1, ix2).min_data = Int32.MinValue
                        End If

                        ' When GLB_RangeOut is False or com.GLB_Port is nonzero, every supplied
                        ' value is clamped. Otherwise only cells for which PMT_ChkAtr with 8
                        ' returns True are clamped. With min 0 and max 100, 150 becomes 100 and -5
                        ' becomes 0.
                        If Glb0.GLB_RangeOut = False Or com.GLB_Port <> 0 Then 'ver1.04オフライン時範囲外データも修正
                            If IsNumeric(Glb0.GLB_user_data(ix1, ix2)) = False Then
                                Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).default_date
                            ElseIf Glb0.GLB_ParaMenu(ix1, ix2).min_data > Glb0.GLB_user_data(ix1, ix2) Then
                                Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).min_data
                            ElseIf Glb0.GLB_ParaMenu(ix1, ix2).max_data < Glb0.GLB_user_data(ix1, ix2) Then
                                Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).max_data
                            End If
                        Else
                            If pmt_Renamed.PMT_ChkAtr(ix1, ix2, 8) Then
                                If IsNumeric(Glb0.GLB_user_data(ix1, ix2)) = False Then
                                    Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).default_date
                                ElseIf Glb0.GLB_ParaMenu(ix1, ix2).min_data > Glb0.GLB_user_data(ix1, ix2) Then
                                    Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).min_data
                                ElseIf Glb0.GLB_ParaMenu(ix1, ix2).max_data < Glb0.GLB_user_data(ix1, ix2) Then
                                    Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).max_data
                                End If
                            End If
                        End If
                        If IsNumeric(Glb0.GLB_user_data(ix1, ix2)) = False Then
                            Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).default_date
                        End If
                    Else
                        ' A cell not in the file becomes used with its default_date, unless
                        ' PMT_ChkAtr with 128 returns True, in which case it stays unused at -1.
                        If pmt_Renamed.PMT_ChkAtr(ix1, ix2, 128) = False Then
                            Glb0.GLB_user_use(ix1, ix2) = True
                            Glb0.GLB_user_data(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).default_date
                        End If
                    End If
                Next ix2
            Next ix1

            CSV_GetUserData = True
            ' Exit Function skips the Return False under ABORT_LOAD, so success leaves here.
            Exit Function
        Catch ex As Exception
            CSV_GetUserData = False
        End Try
ABORT_LOAD:
        Return False
    End Function


    ''' <summary>
    ''' 並列接続用設定をscsファイルから読み込む
    ''' </summary>
    ''' <remarks>ver-1.08</remarks>
    Private Function LoadGetTreeModelParallel(ByRef FName As String) As Boolean

        ' Loads FName.prm5 and then its numbered companion files. The English pass can also make
        ' the result True.
        LoadGetTreeModelParallel = False

        Try

            Dim idx As Short
            Dim fil As String
            Dim once As Boolean
            Dim msg As Boolean
            fil = FName & ".prm5"
            once = False
            msg = True
            ' The result is True as soon as the base .prm5 file loads. The numbered files that
            ' follow do not change it.
            If FIL_CSVLoadName(fil, once, msg, 4) Then
                LoadGetTreeModelParallel = True
                For idx = 0 To 255
                    ' Numbered files follow the base file: FName00.prm5 up to FNameFF.prm5. Hex is
                    ' padded to two digits, so 10 gives "0A". Loading stops at the first file that
                    ' fails.
                    fil = FName & Right("00" & Hex(idx), 2) & ".prm5"
                    msg = False
                    once = True
                    If Not FIL_CSVLoadName(fil, msg, once, 4) Then
                        Exit For
                    End If
                Next idx
            End If

            ' The English pass repeats the same sequence with FIL_CSVLoadName_EN under en-US. The
            ' result is True if either pass loaded the base file.
            If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                fil = FName & ".prm5"
                once = False
                If FIL_CSVLoadName_EN(fil, once) Then
                    LoadGetTreeModelParallel = True
                    For idx = 0 To 255
                        fil = FName & Right("00" & Hex(idx), 2) & ".prm5"
                        once = False
                        If Not FIL_CSVLoadName_EN(fil, once) Then
                            Exit For
                        End If
                    Next idx
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            End If
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            ' The exception text is shown in a message box. The result keeps whatever value it had
            ' before the exception.
            MsgBox(ex.ToString)
        End Try


    End Function

    ''' <summary>
    ''' 並列接続用設定をscsファイルから読み込む
    ''' </summary>
    ''' <param name="FName">[IO]ファイル名(拡張子無し)</param>
    ''' <remarks>ver-1.08</remarks>
    Function FIL_LoadTreeParallel(ByRef FName As String) As Boolean

        ' A thin wrapper that passes FName ByRef through to LoadGetTreeModelParallel.
        FIL_LoadTreeParallel = LoadGetTreeModelParallel(FName)

    End Function

    ''' <summary>
    ''' 各種ファイル取得
    ''' </summary>
    ''' <param name="p_UserSet">マスタデータ取得有り/無し</param>
    ''' <returns>True:成功,False:失敗</returns>
    ''' <remarks> ver-1.08 </remarks>
    Public Function CSV_GetMasterDataParallel(ByVal p_UserPath As String, Optional p_UserSet As Boolean = True) As Boolean

        ' Fills GLB_UserDataParallel from the parallel .prm5 data. With p_UserSet False nothing is
        ' loaded and the result is True.
        CSV_GetMasterDataParallel = False
        Try

            If p_UserSet = True Then
                Glb0.GLB_TreeDataYCount = 0

                If FIL_LoadTreeParallel(p_UserPath) = False Then
                    GoTo ABORT_LOAD
                End If
                ' An empty GLB_TreeData after a successful load still counts as failure.
                If (Glb0.GLB_TreeData.Length = 0) Then
                    GoTo ABORT_LOAD
                End If


                Dim ix1 As Integer
                Dim ix2 As Integer
                For ix1 = 0 To 76
                    For ix2 = 0 To 256
                        ' Every cell starts at the default_date in GLB_ParaMenu, so that grid must
                        ' already be loaded. Unlike CSV_GetUserData, there are no use flags and no
                        ' clamping.
                        Glb0.GLB_UserDataParallel(ix1, ix2) = Glb0.GLB_ParaMenu(ix1, ix2).default_date
                    Next ix2
                Next ix1

                'G48きっかりデータ設定 
                Dim P_X As Integer
                Dim P_Y As Integer
                ' Rows are the same (x, y, value) triples as in CSV_GetUserData: invalid rows are
                ' skipped, and a later row overwrites an earlier one.
                For ix1 = 0 To Glb0.GLB_TreeDataYCount - 1
                    If IsNumeric(Glb0.GLB_TreeData(0, ix1)) And IsNumeric(Glb0.GLB_TreeData(1, ix1)) Then
                        P_X = CInt(Glb0.GLB_TreeData(0, ix1))
                        P_Y = CInt(Glb0.GLB_TreeData(1, ix1))
                        If (P_X >= 0 And P_X <= 76) And (P_Y >= 0 And P_Y <= 256) Then
                            If IsNumeric(Glb0.GLB_TreeData(2, ix1)) Then
                                Glb0.GLB_UserDataParallel(P_X, P_Y) = CInt(Glb0.GLB_TreeData(2, ix1))
                            End If
                        End If
                    End If
                Next ix1


            End If

            ' Exceptions are caught silently and leave the result False.
            CSV_GetMasterDataParallel = True

        Catch ex As Exception

        End Try

ABORT_LOAD:
    End Function

    ''' <summary>
    ''' 名前コード変換されていないオブジェクトファイルの読込
    ''' </summary>
    ''' <param name="p_UserPath"></param>
    ''' <remarks>ver1.14</remarks>
    Function CSV_GetObjectDataFromFile(ByVal p_UserPath As String) As Boolean

        CSV_GetObjectDataFromFile = False
        Try

            Dim fil As String
            Dim once As Boolean
            Dim msg As Boolean

            ' Loads p_UserPath.obj5. After a successful load, GLB_OBJ_FileData is set to a Clone
            ' of the GLB_GP_Para array, so the two arrays are distinct from then on.
            fil = p_UserPath + ".obj5"
            once = False
            msg = False
            If FIL_CSVLoadName(fil, once, msg, 4) = False Then
                GoTo ABORT_LOAD
            End If

            Glb0.GLB_OBJ_FileData = CType(Glb0.GLB_GP_Para.Clone, Glb0.ObjData())
            CSV_GetObjectDataFromFile = True

        Catch ex As Exception

        End Try

ABORT_LOAD:
    End Function

    ''' <summary>
    ''' 測定アイテムコメントセットデータファイルロード
    ''' </summary>
    ''' <param name="FName">[IO] ファイル名</param>
    ''' <returns>True:成功/False:失敗</returns>
    Function FIL_LoadGrpMsrItm(ByRef FName As String) As Boolean
        ' The same result is also stored in CSVFILEWaveGraphLoaded.
        FIL_LoadGrpMsrItm = LoadGetGrpMsrItm(FName)
        CSVFILEWaveGraphLoaded = FIL_LoadGrpMsrItm
    End Function

    ''' <summary>
    ''' 測定アイテムコメントセットデータファイルロード
    ''' </summary>
    ''' <param name="FName">[IO] ファイル名</param>
    ''' <returns>True:成功/False:失敗</returns>
    Private Function LoadGetGrpMsrItm(ByRef FName As String) As Boolean
        Dim fil As String = ""
        LoadGetGrpMsrItm = False
        Try
            '変数の初期化
            Glb0.GLB_CngMsrItmPara.Initialize()
            Glb0.GLB_DefMsrItmCount = 0
            Glb0.GLB_CngMsrItmCount = 0
            Glb0.GLB_GrpMsrItmCount = 0

            '定数の初期化(波形ｸﾞﾗﾌ設定テーブル取得に必要なパラメータ)
            fil = uty.UTY_AppDataFullPath("ini\def\" + FName)
            Glb0.GLB_SampleCyclDef = -1
            Glb0.GLB_SampleLimitDef = CType(255, Short)
            ReDim Glb2.GLB_HakeiCmb(10, 100)
            Glb0.GLB_Smoothing = -1
            Glb0.GLB_SigMaxBit = 64                             'csntをopen時に取得しているのでここでは不要 
            Glb0.GLB_SigMaxCh = 4
            Glb0.GLB_OmakaseBtnCount = 3
            ReDim Glb0.GLB_OmakaseBtn(Glb0.GLB_OmakaseBtnCount)

            If FIL_CSVLoadNameGrpMsrItm(fil, True, True) = True Then
                LoadGetGrpMsrItm = True
            End If

            ' The English pass resets the definition and change counts to 0 before reloading, so
            ' the counts come from that pass. The result is True if either pass loaded.
            If GLB15.rm.GetString("EncordName").ToString <> "UTF-16" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                Glb0.GLB_DefMsrItmCount = 0
                Glb0.GLB_CngMsrItmCount = 0
                fil = uty.UTY_AppDataFullPath("ini\def\" + FName)
                If FIL_CSVLoadNameGrpMsrItm_EN(fil, True) = True Then
                    LoadGetGrpMsrItm = True
                End If
                System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            End If
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            MsgBox(ex.ToString)
        End Try

        ' This runs after the Catch as well. On success, GLB_GrpMsrItm is rebuilt with one
        ' initialized, unselected entry per definition, filled by SetGrpMsrItmForDef. A count of 0
        ' gives ReDim(-1), which is an empty array.
        If LoadGetGrpMsrItm = True Then
            Glb0.GLB_GrpMsrItmCount = Glb0.GLB_DefMsrItmCount
            Dim idx2 As Integer
            ReDim Glb0.GLB_GrpMsrItm(Glb0.GLB_GrpMsrItmCount - 1)
            For idx2 = 0 To Glb0.GLB_GrpMsrItmCount - 1
                Glb0.GLB_GrpMsrItm(idx2).Initialize()
                Glb0.SetGrpMsrItmForDef(Glb0.GLB_DefMsrItm(idx2), Glb0.GLB_GrpMsrItm(idx2))
                Glb0.GLB_GrpMsrItm(idx2).Selected = False
            Next idx2

            Glb0.GLB_CngVerFlg = False
        End If
    End Function
#End Region
End Module
End Namespace
