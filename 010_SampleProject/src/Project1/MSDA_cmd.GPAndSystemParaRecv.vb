' Reads parameter values, limits and attributes from the connected device through COM_DriverAccess
' and stores them in the shared tables GLB_user_data, GLB_ParaMenu, GLB_user_use and GLB_GP_Para.
' The page-level and list-level routines choose which (page, number) pairs to read and pack them
' into batches of at most eight. Each batch goes to a worker that fills send_buf, issues one bulk
' request and decodes rcv_buf as consecutive 16-byte records. Requests go through the module-level
' send_buf, rcv_buf and d_axis/d_cmd/d_mode/d_N/d_RN, so these must be set just before each
' COM_DriverAccess call and rcv_buf read before the next one. When a bulk request is not accepted,
' MSDA_RecvGPPara2 and the Para() overload of MSDA_RecvSystemPara fall back to one request per
' parameter, while MSDA_RecvSystemParaMultiOnly returns a status instead.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module MSDA_cmd

    '半頁の全てのパラメータ値受信(パラメータメニュー値の利用)
    Public Function MSDA_RecvGPPara() As Boolean

        ' result stays False and is what every early exit returns; True is returned only after all
        ' batches have been read.
        Dim result As Boolean = False

        ' Two batches are built side by side: ParaX for Assort 0–15, read with Type 0, and ParaY
        ' for Assort 16–76, read with Type 1. Each holds up to eight indices into GLB_GP_Para.
        Dim ParaX(7) As Integer '送信用パラメータ配列
        Dim ParaY(7) As Integer '送信用パラメータ配列
        ' PX and PY hold the index of the last filled slot, so -1 means the batch is empty and 7
        ' means it is full.
        Dim PX As Integer = -1
        Dim PY As Integer = -1
        Dim ParaS() As Integer

        For i As Integer = 0 To GLB_GP_ParaCount - 1

            ''送受信スレッドが終了していれば、受信停止
            If com.PTM = 0 Then Return result

            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPPara_32_ReceivPage"))
            ' The progress total is count+1, so the bar stays short of full while this loop runs.
            Panaterm.UpdPbar(i, GLB_GP_ParaCount + 1)

            ' Entries whose Assort lies outside 0–76 match neither case and are not read at all.
            Select Case GLB_GP_Para(i).Assort
                Case 0 To 15
                    PX = PX + 1
                    ParaX(PX) = i
                    ' Example: the eighth entry with Assort 0–15 raises PX to 7, so ParaX(0..7) is
                    ' sent as a full batch and PX goes back to -1.
                    If PX = 7 Then '指定件数に達した場合、送信
                        If Not MSDA_RecvGPPara2(ParaX) Then Return result
                        PX = -1 'カウンタクリア
                        GLB_SelretiaDoEvents()
                    End If
                Case 16 To 31, 32 To 76
                    PY = PY + 1
                    ParaY(PY) = i
                    If PY = 7 Then '指定件数に達した場合、送信
                        If Not MSDA_RecvGPPara2(ParaY, 1) Then Return result
                        PY = -1 'カウンタクリア
                        GLB_SelretiaDoEvents()
                    End If
            End Select
        Next

        '未送信のパラメータが残っていれば、送信します
        If PX > -1 Then
            ' The leftover batch is copied into an array sized to the filled count, because
            ' MSDA_RecvGPPara2 uses UBound to decide which slots carry real entries and which get
            ' &HFF padding. Example: with three left over, PX is 2, ParaS gets three elements, and
            ' slots 3–7 are padded.
            ReDim ParaS(PX)
            Array.Copy(ParaX, ParaS, PX + 1)
            If Not MSDA_RecvGPPara2(ParaS) Then Return result
        End If
        ' ParaX is flushed before ParaY, so the Type 0 remainder is read first.
        If PY > -1 Then
            ReDim ParaS(PY)
            Array.Copy(ParaY, ParaS, PY + 1)
            If Not MSDA_RecvGPPara2(ParaS, 1) Then Return result
        End If

        Return True

    End Function

    ''' <summary>
    ''' Uses the same two-batch scheme as MSDA_RecvGPPara, but walks the GLB_GP_Para indices listed
    ''' in paraList, in list order; the list itself is only read.
    ''' </summary>
    Public Function MSDA_RecvGPParaSelect(ByRef paraList As List(Of Integer)) As Boolean

        Dim result As Boolean = False

        Dim ParaX(7) As Integer '送信用パラメータ配列
        Dim ParaY(7) As Integer '送信用パラメータ配列
        GLB_SelretiaDoEvents()
        Dim PX As Integer = -1
        Dim PY As Integer = -1
        Dim ParaS() As Integer

        For i As Integer = 0 To paraList.Count - 1

            ''送受信スレッドが終了していれば、受信停止
            If com.PTM = 0 Then Return result

            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPPara_32_ReceivPage"))
            ' Here the progress total is Count-1, not the Count+1 used in MSDA_RecvGPPara.
            Panaterm.UpdPbar(i, paraList.Count - 1)

            Select Case GLB_GP_Para(paraList(i)).Assort
                Case 0 To 15
                    PX = PX + 1
                    ' The batch stores the GLB_GP_Para index taken from the list, not the loop
                    ' position.
                    ParaX(PX) = paraList(i)
                    If PX = 7 Then '指定件数に達した場合、送信
                        If Not MSDA_RecvGPPara2(ParaX) Then Return result
                        PX = -1 'カウンタクリア
                    End If
                Case 16 To 31, 32 To 76
                    PY = PY + 1
                    ParaY(PY) = paraList(i)
                    If PY = 7 Then '指定件数に達した場合、送信
                        If Not MSDA_RecvGPPara2(ParaY, 1) Then Return result
                        PY = -1 'カウンタクリア
                    End If
            End Select
        Next

        '未送信のパラメータが残っていれば、送信します
        If PX > -1 Then
            ' Partial batches are trimmed as in MSDA_RecvGPPara, so UBound gives the real number
            ' of entries.
            ReDim ParaS(PX)
            Array.Copy(ParaX, ParaS, PX + 1)
            If Not MSDA_RecvGPPara2(ParaS) Then Return result
        End If
        If PY > -1 Then
            ReDim ParaS(PY)
            Array.Copy(ParaY, ParaS, PY + 1)
            If Not MSDA_RecvGPPara2(ParaS, 1) Then Return result
        End If

        Return True

    End Function

    ''' <summary>
    ''' Reads one batch of up to eight GLB_GP_Para entries whose indices are in Paras. The results
    ''' go both to the shared tables, keyed by page and number, and back into the GP entries.
    ''' </summary>
    Private Function MSDA_RecvGPPara2(ByRef Paras() As Integer,
                                      Optional ByVal Type As Integer = 0) As Boolean

        Dim result As Boolean = False

        ' Type 0 uses mode 7 for the batch and mode 6 for single reads; any other Type uses modes
        ' 10 and 9.
        If Type = 0 Then
            d_axis = GLB_axis_no
            d_cmd = 7
            d_mode = 7
            d_N = 16
            d_RN = 129
        Else
            d_axis = GLB_axis_no
            d_cmd = 7
            d_mode = 10
            d_N = 16
            d_RN = 129
        End If

        Dim rc As Short
        Dim ix As Short
        ' The request always carries eight (Assort, No) byte pairs, 16 bytes matching d_N. Slots
        ' past UBound(Paras) are filled with &HFF.
        For ix = 0 To 7
            If ix <= UBound(Paras) Then
                send_buf(2 * ix) = GLB_GP_Para(Paras(ix)).Assort
                send_buf(2 * ix + 1) = GLB_GP_Para(Paras(ix)).No
            Else
                send_buf(2 * ix) = &HFF
                send_buf(2 * ix + 1) = &HFF
            End If
        Next

        '送信要求
        rc = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)

        Dim a As Integer
        Dim n As Integer
        Dim p As Short
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive") & rc, 1)

        ' Under Option Strict Off, Not rc is a bitwise complement, so this fallback branch runs
        ' for every rc except -1 (True). Only a True reply is decoded as a bulk result below.
        If Not rc Then

            ' Fallback: each parameter is requested on its own with d_N 2. Its reply is decoded as
            ' one 16-byte record starting at the beginning of rcv_buf.
            For ix = 0 To UBound(Paras)
                If Type = 0 Then
                    d_axis = GLB_axis_no
                    d_cmd = 7
                    d_mode = 6
                    d_N = 2
                    d_RN = 17
                Else
                    d_axis = GLB_axis_no
                    d_cmd = 7
                    d_mode = 9
                    d_N = 2
                    d_RN = 17
                End If

                send_buf(0) = GLB_GP_Para(Paras(ix)).Assort
                send_buf(1) = GLB_GP_Para(Paras(ix)).No

                '送信要求
                rc = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)

                ' Not rc = 0 parses as Not (rc = 0), so any nonzero rc counts as a successful
                ' single read.
                If Not rc = 0 Then

                    p = 0
                    ' Page and number come from the reply, and all values are stored under them
                    ' rather than under the requested Assort/No.
                    a = rcv_buf(p)                  'Page No.
                    n = rcv_buf(p + 1)              'Address No.

                    ' Record layout from offset 0: a 2-byte page/number header, a 4-byte value, a
                    ' 4-byte minimum, a 4-byte maximum and a 2-byte attribute. Each multi-byte
                    ' field is passed to UTY_BtoL or UTY_BtoS highest offset first.
                    p = p + 2

                    '//データ[Ver]=rcv_buf[]
                    GLB_user_data(a, n) = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    ' Entries typed "VS" get their Value as text read by UTY_BufToStrEx starting
                    ' at p+3, with trailing spaces trimmed. All other types get the numeric value
                    ' in decimal.
                    If GLB_GP_Para(Paras(ix)).Type = "VS" Then
                        GLB_GP_Para(Paras(ix)).Value = UTY_BufToStrEx(rcv_buf, p + 3, 4).TrimEnd()
                    Else
                        GLB_GP_Para(Paras(ix)).Value = GLB_user_data(a, n).ToString
                    End If
                    p = p + 4

                    '//MIN[Ver]=rcv_buf[]
                    GLB_ParaMenu(a, n).min_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    ' GLB_ParaMenu limits are always updated, but they are copied to the GP entry
                    ' only for IsFromTree entries; other entries keep their own Min and Max.
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Min = GLB_ParaMenu(a, n).min_data
                    End If
                    p = p + 4

                    '//MAX[Ver]=rcv_buf[]
                    GLB_ParaMenu(a, n).max_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Max = GLB_ParaMenu(a, n).max_data
                    End If
                    p = p + 4

                    '//Attribute[Ver]=rcv_buf[]
                    GLB_ParaMenu(a, n).Attrib = UTY_BtoS(rcv_buf(p + 1), rcv_buf(p))
                    ' In this single-read path the attribute is copied to the GP entry for pages
                    ' 0–31 or for IsFromTree entries. The bulk path below uses a different rule.
                    If a <= 31 Then
                        GLB_GP_Para(Paras(ix)).Attrib = GLB_ParaMenu(a, n).Attrib
                    End If
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Attrib = GLB_ParaMenu(a, n).Attrib
                    End If
                    p = p + 2

                    ' The in-use flag is computed only after the value, limits and attribute of
                    ' (a, n) have been stored.
                    GLB_user_use(a, n) = Check_GLB_ParaMenu_NotUse(a, n)

                Else
                    ' A failed single read aborts the batch only if COM_Err(8) returns False.
                    ' Otherwise the entry is marked unreadable, with Value "-" and Attrib -1 in
                    ' both tables, and the loop continues.
                    If Not COM_Err(8) Then Return result

                    GLB_GP_Para(Paras(ix)).Value = "-"
                    GLB_GP_Para(Paras(ix)).Attrib = -1 '//2013.02.17
                    GLB_ParaMenu(GLB_GP_Para(Paras(ix)).Assort, GLB_GP_Para(Paras(ix)).No).Attrib = -1
                End If
            Next

        Else
            ' Bulk reply: eight consecutive 16-byte records (128 bytes) in request order, so
            ' record ix belongs to Paras(ix). Padded slots are skipped, which leaves p pointing at
            ' the next record to decode.
            p = 0
            For ix = 0 To 7

                If ix <= UBound(Paras) Then
                    a = rcv_buf(p)        'Page
                    n = rcv_buf(p + 1)       'No
                    p = p + 2

                    '//データ
                    GLB_user_data(a, n) = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    If GLB_GP_Para(Paras(ix)).Type = "VS" Then
                        GLB_GP_Para(Paras(ix)).Value = UTY_BufToStrEx(rcv_buf, p + 3, 4).TrimEnd()
                    Else
                        GLB_GP_Para(Paras(ix)).Value = GLB_user_data(a, n).ToString
                    End If
                    p = p + 4

                    '//MIN
                    GLB_ParaMenu(a, n).min_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Min = GLB_ParaMenu(a, n).min_data
                    End If
                    p = p + 4

                    '//MAX
                    GLB_ParaMenu(a, n).max_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Max = GLB_ParaMenu(a, n).max_data
                    End If
                    p = p + 4

                    '//Attribute
                    GLB_ParaMenu(a, n).Attrib = UTY_BtoS(rcv_buf(p + 1), rcv_buf(p))
                    If GLB_GP_Para(Paras(ix)).IsFromTree Then
                        GLB_GP_Para(Paras(ix)).Attrib = GLB_ParaMenu(a, n).Attrib
                    End If
                    ' Besides IsFromTree entries, an attribute of exactly &H80 is always copied to
                    ' the GP entry.
                    If GLB_ParaMenu(a, n).Attrib = &H80 Then
                        GLB_GP_Para(Paras(ix)).Attrib = GLB_ParaMenu(a, n).Attrib
                    End If
                    p = p + 2

                    GLB_user_use(a, n) = Check_GLB_ParaMenu_NotUse(a, n)
                End If

            Next
        End If

        ' Returns True even when some single reads failed, as long as COM_Err(8) allowed the loop
        ' to continue.
        Return True

    End Function

    ' データ受信と No.0 ～最大No.に対しての属性確認をとる関数
    Public Function MSDA_RecvSystemPara(ByRef PageFrom As Short, ByRef PageTo As Short, Optional ByVal fData As Boolean = True) As Boolean

        ' Walks pages PageFrom to PageTo and picks the numbers to read on each page. It reads them
        ' in batches of eight through the Para() overload of the same name. A negative PageTo
        ' returns False at once.
        Dim result As Boolean = False

        If PageTo < 0 Then
            Return result
        End If

        Dim Page As Short
        Dim No As Integer
        Dim NoMax As Integer

        Dim ParaR(7) As Para 'パラメータ受信用
        Dim p As Integer
        Dim ParaS() As Para
        For Page = PageFrom To PageTo
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemPara_32_ReceivPage").ToString)
            Panaterm.UpdPbar((Page - PageFrom) + 1, (PageTo - PageFrom) + 1)
            GLB_SelretiaDoEvents()

            p = -1
            ' A NoMax of -1 aborts only when COM_Err(128) returns False. Otherwise the page goes
            ' on with NoMax -1, so only entries that pass Check_GLB_ParaMenu_Attrib are read.
            NoMax = MSDA_RecvParaNoMax(Page)
            If (NoMax = -1) And
               (Not COM_Err(128)) Then
                Return result
            End If

            ' With GLB_ReadFile set, only numbers 67–104 are scanned; otherwise numbers 0–256 are
            ' scanned.
            If GLB_ReadFile Then
                '新ファイルの読込の場合、すべてのパラメータを取得する
                For No = 67 To 104
                    ' A number is read if Check_GLB_ParaMenu_Attrib accepts it or it lies below
                    ' NoMax. Otherwise its in-use flag is cleared without sending any request.
                    If (Check_GLB_ParaMenu_Attrib(Page, No)) OrElse (No < NoMax) Then
                        p += 1
                        ParaR(p).assortment = GLB_ParaMenu(Page, No).assortment
                        ParaR(p).no = GLB_ParaMenu(Page, No).no
                        If p = 7 Then '指定件数に達した場合、送信
                            If Not MSDA_RecvSystemPara(ParaR, fData) Then Return result
                            p = -1 'カウンタクリア
                        End If
                    Else
                        GLB_user_use(GLB_ParaMenu(Page, No).assortment, GLB_ParaMenu(Page, No).no) = False
                    End If
                Next
            Else
                For No = 0 To 256
                    ' Example: NoMax 20 with no attribute hits selects numbers 0–19. These are
                    ' sent as batches of 8 and 8, followed by a remainder of 4.
                    If Check_GLB_ParaMenu_Attrib(Page, No) OrElse (No < NoMax) Then
                        p = p + 1
                        ParaR(p).assortment = GLB_ParaMenu(Page, No).assortment
                        ParaR(p).no = GLB_ParaMenu(Page, No).no
                        If p = 7 Then
                            If Not MSDA_RecvSystemPara(ParaR, fData) Then Return result
                            p = -1
                        End If
                    Else
                        GLB_user_use(GLB_ParaMenu(Page, No).assortment, GLB_ParaMenu(Page, No).no) = False
                    End If
                Next
            End If

            '未送信が残っていれば、送信します
            If p > -1 Then
                ' The remainder is trimmed so the overload's UBound check pads the unused slots
                ' with &HFF.
                ReDim ParaS(p)
                Array.Copy(ParaR, ParaS, p + 1)
                If Not MSDA_RecvSystemPara(ParaS, fData) Then Return result
            End If

        Next

        ' The status text is cleared only after every page succeeds; an early return leaves the
        ' last status shown.
        Panaterm.UpdStat("")

        Return True

    End Function

    ''' <summary>
    ''' データ受信
    ''' </summary>
    ''' <param name="Paras">パラメータ配列</param>
    ''' <param name="fData">True=データを更新する(デフォルト)/False=属性などは更新しない</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MSDA_RecvSystemPara(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As Boolean

        ' Reads one batch of up to eight Para entries with a single mode 10 request. With fData
        ' False, GLB_user_data is left untouched, while the limits, attribute and in-use flag are
        ' still refreshed.
        Dim result As Boolean = False

        '受信要求
        d_axis = GLB_axis_no
        d_cmd = 7
        d_mode = 10
        d_N = 16
        d_RN = 129
        Dim rc As Short
        Dim ix As Short
        ' Eight (assortment, no) pairs are always sent, with &HFF padding past UBound(Paras).
        For ix = 0 To 7
            If ix <= UBound(Paras) Then
                send_buf(2 * ix) = Paras(ix).assortment
                send_buf(2 * ix + 1) = Paras(ix).no
            Else
                send_buf(2 * ix) = &HFF
                send_buf(2 * ix + 1) = &HFF
            End If
        Next
        rc = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)
        Dim a As Short
        Dim n As Short
        Dim p As Short
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & rc, 1)

        '//初期化
        p = 0
        ' Before decoding, every requested entry is reset: value 0 (only if fData is set), limits
        ' 0, Attrib &H80 Or &H8 (&H88) and in-use False. These defaults remain for any entry that
        ' the reply or the fallback does not overwrite.
        For ix = 0 To 7 '基本ご理解頂けていますよね？
            If ix <= UBound(Paras) Then
                If fData Then
                    GLB_user_data(Paras(ix).assortment, Paras(ix).no) = 0
                End If
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).min_data = 0
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).max_data = 0
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).Attrib = &H80 Or &H8
                GLB_user_use(Paras(ix).assortment, Paras(ix).no) = False
            End If
        Next

        ' As in MSDA_RecvGPPara2, any rc other than -1 leads to retrying each parameter separately
        ' through MSDA_RecvOneSysParaAtr.
        If Not rc Then

            '1ずつの送信に変更
            For ix = 0 To UBound(Paras)
                rc = CType(MSDA_RecvOneSysParaAtr(Paras(ix).assortment, Paras(ix).no, fData), Short)
                If rc = 0 Then
                    ' On a failed single read, COM_Err(8) decides whether to abort or continue.
                    ' Continuing restores the limits from Paras(ix) and sets Attrib -1 in both
                    ' GLB_ParaMenu and Paras(ix).
                    If Not COM_Err(8) Then Return result

                    GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).min_data = Paras(ix).min_data
                    GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).max_data = Paras(ix).max_data
                    GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).Attrib = -1
                    Paras(ix).Attrib = -1
                End If
            Next

        Else
            p = 0
            For ix = 0 To 7

                If ix <= UBound(Paras) Then
                    ' Records are decoded as in MSDA_RecvGPPara2: 16 bytes each, in request order,
                    ' and stored under the page and number echoed in each record.
                    a = rcv_buf(p)
                    n = rcv_buf(p + 1)
                    p = p + 2

                    If fData Then
                        GLB_user_data(a, n) = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    End If
                    p = p + 4
                    GLB_ParaMenu(a, n).min_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    p = p + 4
                    GLB_ParaMenu(a, n).max_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    p = p + 4
                    GLB_ParaMenu(a, n).Attrib = UTY_BtoS(rcv_buf(p + 1), rcv_buf(p))
                    p = p + 2

                    GLB_user_use(a, n) = Check_GLB_ParaMenu_NotUse(a, n)
                End If

            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' データ受信
    ''' </summary>
    ''' <param name="Paras">パラメータ配列</param>
    ''' <param name="fData">True=データを更新する(デフォルト)/False=属性などは更新しない</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MSDA_RecvSystemParaMultiOnly(ByRef Paras() As Para, Optional ByVal fData As Boolean = True) As ComResultStatus

        ' Makes a single bulk request with no per-parameter fallback and reports the outcome as a
        ' ComResultStatus instead of a Boolean.
        Dim rc As Short
        Dim ix As Short
        ' These locals shadow the module-level d_ fields used by the other routines, so this call
        ' leaves those fields unchanged.
        Dim d_axis As Short
        Dim d_cmd As Short
        Dim d_mode As Short
        Dim d_N As Short
        Dim d_RN As Short

        '受信要求
        Dim useFg As Boolean = True

        d_axis = GLB_axis_no
        d_cmd = 7
        d_mode = 10
        d_N = 16
        d_RN = 129
        For ix = 0 To 7
            If ix <= UBound(Paras) Then
                send_buf(2 * ix) = Paras(ix).assortment
                send_buf(2 * ix + 1) = Paras(ix).no
            Else
                send_buf(2 * ix) = &HFF
                send_buf(2 * ix + 1) = &HFF
            End If
        Next

        rc = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)

        ' COM_ErrExcept(144) is read immediately after the driver call. A nonzero value turns a
        ' failed request into stsNG_CmdErr instead of stsNG_ComErr.
        Dim cmdErr As Byte = CType(COM_ErrExcept(144), Byte)
        FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & rc, 1)

        '//初期化
        Dim p As Short = 0
        ' The reset runs before the rc check, so a failed request still leaves every requested
        ' entry holding the defaults.
        For ix = 0 To 7 '基本ご理解頂けていますよね？
            If ix <= UBound(Paras) Then
                If fData Then
                    GLB_user_data(Paras(ix).assortment, Paras(ix).no) = 0
                End If
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).min_data = 0
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).max_data = 0
                GLB_ParaMenu(Paras(ix).assortment, Paras(ix).no).Attrib = &H80 Or &H8
                GLB_user_use(Paras(ix).assortment, Paras(ix).no) = False
            End If
        Next

        Dim result As ComResultStatus
        ' The test of Not rc has the same bitwise meaning as in the other workers: only rc -1 is
        ' treated as a good reply.
        If Not rc Then
            If cmdErr <> 0 Then
                '実行できない応答を受けた場合
                result = ComResultStatus.stsNG_CmdErr
            Else
                '従来通り
                result = ComResultStatus.stsNG_ComErr
            End If
            Return result
        Else
            Dim a As Short
            Dim n As Short
            p = 0
            For ix = 0 To 7

                If ix <= UBound(Paras) Then
                    a = rcv_buf(p)
                    n = rcv_buf(p + 1)
                    p = p + 2

                    If fData Then
                        GLB_user_data(a, n) = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    End If
                    p = p + 4
                    GLB_ParaMenu(a, n).min_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    p = p + 4
                    GLB_ParaMenu(a, n).max_data = UTY_BtoL(rcv_buf(p + 3), rcv_buf(p + 2), rcv_buf(p + 1), rcv_buf(p))
                    p = p + 4
                    GLB_ParaMenu(a, n).Attrib = UTY_BtoS(rcv_buf(p + 1), rcv_buf(p))
                    p = p + 2

                    GLB_user_use(a, n) = Check_GLB_ParaMenu_NotUse(a, n)
                    ' useFg ends up False if any decoded entry is flagged not in use. That turns
                    ' an otherwise good reply into stsNG_CmdErr.
                    useFg = useFg And GLB_user_use(a, n)
                End If

            Next

            If Not useFg Then
                result = ComResultStatus.stsNG_CmdErr
            Else
                result = ComResultStatus.stsOk
            End If

        End If

        Return result

    End Function

    ''' <summary>
    ''' Reads every number below the page's MSDA_RecvParaNoMax result, with no attribute filter.
    ''' Each batch of eight goes, together with Axis, to the Para() overload of
    ''' MSDA_RecvUserParaData. Unlike MSDA_RecvSystemPara, there is no check for a negative PageTo.
    ''' </summary>
    Public Function MSDA_RecvUserParaData(ByRef PageFrom As Short, ByRef PageTo As Short, ByRef Axis As Short) As Boolean

        Dim result As Boolean = False
        Dim Page As Short
        Dim No As Integer
        Dim NoMax As Integer

        Dim ParaR(7) As Para 'パラメータ受信用
        Dim p As Integer
        Dim ParaS() As Para
        For Page = PageFrom To PageTo
            Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_32_Axis").ToString)
            Panaterm.UpdPbar((Page - PageFrom) + 1, (PageTo - PageFrom) + 1)
            GLB_SelretiaDoEvents()

            p = -1
            ' Because one is subtracted, a failed MSDA_RecvParaNoMax (-1) appears here as -2. If
            ' COM_Err(128) lets the page continue, the loop from 0 to -2 runs zero times and
            ' nothing is read. Example: a result of 10 gives NoMax 9, so numbers 0–9 are sent as a
            ' batch of 8 and then a batch of 2.
            NoMax = MSDA_RecvParaNoMax(Page) - 1 'NoMaxに0を設定している仕様上、-1する
            If (NoMax = -2) And
               (Not COM_Err(128)) Then
                Return result
            End If

            ' Each number on the page is taken in order, with no gaps.
            For No = 0 To NoMax
                p += 1
                ParaR(p).assortment = GLB_ParaMenu(Page, No).assortment
                ParaR(p).no = GLB_ParaMenu(Page, No).no
                If p = 7 Then '指定件数に達した場合、送信
                    If Not MSDA_RecvUserParaData(ParaR, Axis) Then Return result
                    p = -1 'カウンタクリア
                End If
            Next

            '未送信が残っていれば、送信します
            If p > -1 Then
                ' The remainder is trimmed to p+1 elements so that UBound in the batch routine
                ' matches the real count.
                ReDim ParaS(p)
                Array.Copy(ParaR, ParaS, p + 1)
                If Not MSDA_RecvUserParaData(ParaS, Axis) Then Return result
            End If

        Next

        ' The status text is cleared only when every page has been read without an abort.
        Panaterm.UpdStat("")

        Return True

    End Function

End Module
End Namespace
