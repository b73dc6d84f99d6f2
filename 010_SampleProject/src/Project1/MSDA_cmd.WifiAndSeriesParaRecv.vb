' Reads Wi-Fi settings and user/system parameter records from the device through COM_DriverAccess,
' using the shared module buffers send_buf and rcv_buf. Each routine fills send_buf with request
' pairs and sets the command, mode and length fields. It then calls the driver and decodes fixed
' positions of rcv_buf into a string or into the GLB_ parameter tables. MSDA_RecvSystemParaSeries
' walks parameter pages and groups up to eight selected parameters per request.
' MSDA_RecvUserParaSeries performs one bulk read of up to eight parameters and falls back to
' one-by-one reads. The decoding always reads rcv_buf right after the driver call that filled it.
Imports System.Text
Imports Project1.define
Imports Project1.com
Imports Project1.Form_Waveform
Imports Project1.MSDA_cmd


Namespace Project1
Partial Module MSDA_cmd


#Region "Wifi関連"
    ''' <summary>
    ''' WIFIパラメータのgetコマンドコード
    ''' </summary>
    Public Function MSDA_RecvWifiPara(ByVal Index As WifiParaIndex, ByRef WifiParaData As String) As Boolean

        Dim i As Short
        Dim ret As Short
        Dim buf As Short

        ' Every request slot starts as 255, so any pair a case does not set reads as FF FF, the
        ' same padding MSDA_RecvUserParaSeries uses for unused pairs.
        For Me_i As Integer = 0 To 100
            send_buf(Me_i) = 255
        Next

        ' These lengths are the same for every case. N = 16 covers eight two-byte request pairs
        ' and RN = 129 equals eight 16-byte records plus one, even when a case sends fewer pairs.
        m_d_axis = 0
        m_d_cmd = 7     '%CMD_UserParaProcess
        m_d_mode = 10
        m_d_N = 16
        m_d_RN = 129
        Select Case Index
            Case WifiParaIndex.idxSSID              '１０－３：　ＳＳＩＤ（暗号化条件）
                ' The SSID is requested as eight pairs, each being &H12 followed by a code from 69
                ' to 76.
                For i = 0 To 7
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 69 + i   '通信文字列が２ｂｙｔｅでないためSendDataの書き込みを1ｂｙｔｅ移動させる
                Next i
                ' A driver result of 0 leaves through Exit Function, so the function returns False
                ' and WifiParaData is left untouched.
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If

                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                Dim j As Integer
                Dim k As Integer

                j = -1
                ' The array starts with one zero byte and j = -1, so the first ReDim Preserve (j =
                ' 0) keeps its length at 1 and overwrites that byte. If no byte is collected, the
                ' array still holds the zero byte and is not Nothing.
                Dim Para_RcvText() = New Byte(0) {}

                Dim idx As Integer
                For idx = 0 To 7
                    ' Each answer is a 16-byte record at idx*16. It is used only when its first
                    ' byte is &H12 and its second byte echoes the requested code. The value bytes
                    ' sit at record offsets 2 to 5. For example, with idx = 3 the record starts at
                    ' 48, must echo 72, and supplies bytes 50 to 53.
                    If rcv_buf(CShort(idx * 16)) = &H12 And CInt(rcv_buf(CShort(idx * 16 + 1))) = idx + 69 Then
                        For k = 1 To 4

                            ' Zero bytes are skipped, so padding inside a record does not end up
                            ' in the SSID, which can be at most 32 characters.
                            If Not rcv_buf(CShort(idx * 16 + 1 + k)) = 0 Then
                                j = j + 1
                                ReDim Preserve Para_RcvText(j)
                                Para_RcvText(j) = rcv_buf(CShort(idx * 16 + 1 + k))

                            End If
                        Next
                    End If
                Next idx
                If Not Para_RcvText Is Nothing Then
                    WifiParaData = System.Text.Encoding.Default.GetString(Para_RcvText) 'SSIDの取得値がCRLF0まで取得されていることの対応 20140205Mod
                End If
            Case WifiParaIndex.idxPassWord          '１０－４：　パスワード
                ' The password uses codes 91 to 98 with the same record layout as the SSID.
                For i = 0 To 7
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 91 + i
                Next i
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If

                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                Dim j As Integer
                Dim k As Integer

                j = -1
                Dim Para_RcvText() = New Byte(0) {}

                Dim idx As Integer
                For idx = 0 To 7
                    If rcv_buf(CShort(idx * 16)) = &H12 And CInt(rcv_buf(CShort(idx * 16 + 1))) = idx + 91 Then
                        ' Unlike the SSID, zero bytes are kept here, so the result is always 32
                        ' bytes per fully matched set, padding included.
                        For k = 1 To 4
                            j = j + 1
                            ReDim Preserve Para_RcvText(j)
                            Para_RcvText(j) = rcv_buf(CShort(idx * 16 + 1 + k))
                        Next
                    End If
                Next idx
                If Not Para_RcvText Is Nothing Then
                    ' The raw bytes are also copied into DecyData_buf from index 0, so that buffer
                    ' must hold at least as many bytes as were collected.
                    buf = Para_RcvText.Length - 1
                    For i = 0 To buf
                        DecyData_buf(i) = Para_RcvText(i) '暗号化３２　取得値はASCIIコード
                    Next

                    WifiParaData = System.Text.Encoding.Default.GetString(Para_RcvText) 'ASCIIに変換
                End If
            Case WifiParaIndex.idxSpec              '１０－１：　規格（IEE CODE)
                ' Only one pair (code 67) is sent; the answer bytes at rcv_buf(2) and rcv_buf(3)
                ' are read without checking the echoed code.
                send_buf(0) = &H12
                send_buf(1) = 67

                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If


                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                ' Each of the two bytes is written out bit by bit, least significant first. For
                ' example, 5 becomes "10100000", giving 16 characters in total. They are appended
                ' to whatever the caller passed in, because WifiParaData is not cleared.
                Dim j As Short
                For j = 2 To 3
                    Dim tmp As Byte = rcv_buf(j)

                    For z As Short = 0 To 7
                        If (tmp And Math.Pow(2, z)) = Math.Pow(2, z) Then
                            WifiParaData = WifiParaData & "1"
                        Else
                            WifiParaData = WifiParaData & "0"
                        End If
                    Next
                Next
            Case WifiParaIndex.idxCountryCode       '１０－２：　対応国　（国CODE）
                send_buf(0) = &H12
                send_buf(1) = 103
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If


                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                Dim j As Byte = 0
                ' A value is produced only when the echoed code is 103. A raw 0 is reported as "1"
                ' and values 1 to 10 are reported as they are. For 11 or higher, or on an echo
                ' mismatch, WifiParaData stays unchanged but the function still returns True.
                If rcv_buf(0) = &H12 And rcv_buf(1) = 103 Then
                    j = rcv_buf(2)
                    If j = 0 Then
                        j = 1
                        WifiParaData = j.ToString
                    ElseIf j > 0 And j < &HB Then
                        WifiParaData = j.ToString
                    End If
                End If
            Case WifiParaIndex.idxSubNetmask        '１０－１０：　サブネットマスク
                For i = 0 To 3
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 83 + i   '通信文字列が２ｂｙｔｅでないためSendDataの書き込みを1ｂｙｔｅ移動させる
                Next i
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If


                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                For j As Integer = 2 To 5
                    If j = 5 Then
                        WifiParaData = WifiParaData + rcv_buf(j).ToString
                    Else
                        WifiParaData = WifiParaData + rcv_buf(j).ToString + "."
                    End If

                Next

            Case WifiParaIndex.idxGateway          '１０－１１：　ゲートウェイアドレス
                ' The gateway uses codes 87 to 90 and the same four-byte dotted decoding as the
                ' subnet mask.
                For i = 0 To 3
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 87 + i   '通信文字列が２ｂｙｔｅでないためSendDataの書き込みを1ｂｙｔｅ移動させる
                Next i
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If

                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                For j As Integer = 2 To 5
                    If j = 5 Then
                        WifiParaData = WifiParaData + rcv_buf(j).ToString
                    Else
                        WifiParaData = WifiParaData + rcv_buf(j).ToString + "."
                    End If
                Next
            Case WifiParaIndex.idxIPAddr           '１０－１２：　IPアドレス
                ' The IP address uses codes 79 to 82 and the same four-byte dotted decoding.
                For i = 0 To 3
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 79 + i   '通信文字列が２ｂｙｔｅでないためSendDataの書き込みを1ｂｙｔｅ移動させる
                Next i
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If


                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                For j As Integer = 2 To 5
                    If j = 5 Then
                        WifiParaData = WifiParaData + rcv_buf(j).ToString
                    Else
                        WifiParaData = WifiParaData + rcv_buf(j).ToString + "."
                    End If

                Next
            Case WifiParaIndex.idxNickName         '１０－１３：　ニックネーム
                ' The nickname uses two pairs (codes 77 and 78). The two answer records are
                ' decoded like the SSID, with zeros skipped, giving up to 8 characters.
                send_buf(0) = &H12
                send_buf(1) = 77
                send_buf(2) = &H12
                send_buf(3) = 78

                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If

                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                Dim j As Integer
                Dim k As Integer
                j = -1
                Dim Para_RcvText() = New Byte(0) {}

                Dim idx As Integer
                For idx = 0 To 1
                    If rcv_buf(CShort(idx * 16)) = &H12 And CInt(rcv_buf(CShort(idx * 16 + 1))) = idx + 77 Then
                        For k = 1 To 4

                            If Not rcv_buf(CShort(idx * 16 + 1 + k)) = 0 Then
                                j = j + 1
                                ReDim Preserve Para_RcvText(j)
                                Para_RcvText(j) = rcv_buf(CShort(idx * 16 + 1 + k))

                            End If
                        Next
                    End If
                Next idx
                If Not Para_RcvText Is Nothing Then
                    WifiParaData = System.Text.Encoding.Default.GetString(Para_RcvText) 'SSIDの取得値がCRLF0まで取得されていることの対応 20140205Mod
                End If
            Case WifiParaIndex.idxPinCode          '１０－５：　PINコード
                ' The PIN uses codes 99 to 102, giving four records of 4 bytes each. Zero bytes
                ' are kept, so up to 16 raw bytes are collected.
                For i = 0 To 3
                    send_buf(2 * i) = &H12
                    send_buf(2 * i + 1) = 99 + i
                Next i
                ret = COM_DriverAccess(m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN, -1, 0, 128)

                If ret = 0 Then
                    Exit Function
                End If

                Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

                Dim j As Integer
                Dim k As Integer

                j = -1
                Dim Para_RcvText() = New Byte(0) {}

                Dim idx As Integer
                For idx = 0 To 3
                    If rcv_buf(CShort(idx * 16)) = &H12 And CInt(rcv_buf(CShort(idx * 16 + 1))) = idx + 99 Then
                        For k = 1 To 4
                            j = j + 1
                            ReDim Preserve Para_RcvText(j)
                            Para_RcvText(j) = rcv_buf(CShort(idx * 16 + 1 + k))

                        Next
                    End If
                Next idx
                If Not Para_RcvText Is Nothing Then
                    ' ret is reused here as the last index for copying the raw bytes into
                    ' PinCode_buf.
                    ret = Para_RcvText.Length - 1
                    For i = 0 To ret
                        PinCode_buf(i) = Para_RcvText(i) 'PINコード　取得値はASCIIコード
                    Next

                    WifiParaData = System.Text.Encoding.Default.GetString(Para_RcvText) 'ASC2に変換
                    ' NUL characters are trimmed from both ends, which removes the record padding
                    ' that was kept above.
                    WifiParaData = WifiParaData.Trim(Chr(0))
                End If

        End Select
        ' This line is reached after a successful driver call, or when Index matches no case. In
        ' the second case nothing is sent and the function still returns True.
        MSDA_RecvWifiPara = True
Exit_MSDA_RecvWifiPara:
    End Function
#End Region

#Region "パラメータ取得共通関数 1('MSDA_RecvUserParaSeries'については上位レベルでエラーをハンドリングする)"
    ''' <summary>
    ''' Handles at most eight entries of Paras, because entries past index 7 are ignored. It returns
    ''' False only when a one-by-one read fails and COM_Err(8) returns False. Error reporting is
    ''' left to the caller.
    ''' </summary>
    Private Function MSDA_RecvUserParaSeries(ByRef Paras() As Glb0.Para) As Boolean

        Dim ret As Short
        Dim i As Short
        Dim assortment As Short
        Dim no As Short
        Dim ofs As Short

        ' These requests use the d_ fields, which are separate from the m_d_ fields used for the
        ' Wi-Fi reads.
        d_axis = GLB_axis_no
        d_cmd = 7     '%CMD_UserParaProcess
        d_mode = 7    '%USER_PARA_READ_SERIES
        d_N = 16
        d_RN = 129

        'SendDataの配列を設定
        For i = 0 To 7
            ' Each parameter becomes an (assortment, number) byte pair, and slots beyond the array
            ' are padded with FF FF.
            If i <= UBound(Paras) Then
                send_buf(2 * i) = CByte(Paras(i).assortment)
                send_buf(2 * i + 1) = CByte(Paras(i).no)
            Else
                send_buf(2 * i) = &HFF
                send_buf(2 * i + 1) = &HFF
            End If
        Next i

        ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)

        Call FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & ret, 1)

        ofs = 0

        ' Every requested parameter is reset first: data 0, min/max 0, Attrib 128 and marked
        ' unused. A parameter that no answer fills keeps these values.
        For i = 0 To 7
            If i <= UBound(Paras) Then
                '未定義のユーザーパラメータ初期化
                GLB_user_data(CInt(Paras(i).assortment), CInt(Paras(i).no)) = 0
                GLB_PrevUserData(GLB_axis_no, CInt(Paras(i).assortment), CInt(Paras(i).no)) = 0
                GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).min_data = 0
                GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).max_data = 0
                GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).Attrib = 128
                GLB_user_use(CInt(Paras(i).assortment), CInt(Paras(i).no)) = False
            End If
        Next i

        ' Not on a Short is bitwise and yields zero only for -1. The bulk decode below therefore
        ' runs only when ret is -1, and every other value, including 0, leads to one-by-one reads.
        If Not ret Then
            For i = 0 To UBound(Paras)

                d_axis = GLB_axis_no
                d_cmd = 7     '%CMD_UserParaProcess
                d_mode = 6    '%USER_PARA_READ
                ' A single pair is sent (N = 2) and one 16-byte record plus one (RN = 17) is
                ' expected.
                d_N = 2
                d_RN = 17

                send_buf(0) = CByte(Paras(i).assortment)
                send_buf(1) = CByte(Paras(i).no)

                ret = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 128)

                ' Any nonzero result counts as success here. The values are stored under the
                ' assortment and number echoed in the answer, not the requested ones.
                If ret Then
                    ofs = 0
                    assortment = rcv_buf(ofs)
                    no = rcv_buf(ofs + 1)
                    ofs = ofs + 2
                    ' The 4-byte fields are passed to UTY_BtoL with the highest offset first. The
                    ' record layout is: pair at 0 and 1, data at 2 to 5, min at 6 to 9, max at 10
                    ' to 13, Attrib at 14 and 15.
                    GLB_user_data(CInt(assortment), CInt(no)) = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    GLB_PrevUserData(GLB_axis_no, CInt(assortment), CInt(no)) = CInt(GLB_user_data(CInt(assortment), CInt(no)))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).min_data = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).max_data = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).Attrib = UTY_BtoS(rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 2
                    GLB_user_use(CInt(assortment), CInt(no)) = Check_GLB_ParaMenu_NotUse(assortment, no)

                Else
                    ' When COM_Err(8) returns False the function ends with False. Otherwise the
                    ' caller's min/max are used and Attrib is set to all bits on, in both the
                    ' table and Paras, which the caller sees through ByRef.
                    If Not COM_Err(8) Then Exit Function
                    GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).min_data = Paras(i).min_data
                    GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).max_data = Paras(i).max_data
                    GLB_ParaMenu(CInt(Paras(i).assortment), CInt(Paras(i).no)).Attrib = &HFFFFFFFF
                    Paras(i).Attrib = &HFFFFFFFF

                End If
            Next i
        Else

            ' ofs is not reset between records, so record i starts at 16*i. For example, record 2
            ' starts at 32, with data at 34 to 37, min 38 to 41, max 42 to 45 and Attrib 46 to 47.
            For i = 0 To 7
                If i <= UBound(Paras) Then
                    assortment = rcv_buf(ofs)
                    no = rcv_buf(ofs + 1)
                    ofs = ofs + 2
                    GLB_user_data(CInt(assortment), CInt(no)) = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    GLB_PrevUserData(GLB_axis_no, CInt(assortment), CInt(no)) = CInt(GLB_user_data(CInt(assortment), CInt(no)))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).min_data = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).max_data = UTY_BtoL(rcv_buf(ofs + 3), rcv_buf(ofs + 2), rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 4
                    GLB_ParaMenu(CInt(assortment), CInt(no)).Attrib = UTY_BtoS(rcv_buf(ofs + 1), rcv_buf(ofs))
                    ofs = ofs + 2
                    GLB_user_use(CInt(assortment), CInt(no)) = Check_GLB_ParaMenu_NotUse(assortment, no)
                End If
            Next i
        End If


        MSDA_RecvUserParaSeries = True
Exit_MSDA_RecvUserParaSeries:
    End Function
#End Region

#Region "パラメータ取得系 1"
    '****************************************************************************
    'システムパラメータ取得関数
    '****************************************************************************
    Public Function MSDA_RecvSystemParaSeries(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean

        ' The eight slots are reused for every batch without being cleared, so slots above idx may
        ' hold entries from an earlier batch.
        Dim WorkPara(7) As Glb0.Para
        Dim page As Short
        Dim i As Integer
        Dim idx As Integer
        Dim vmax As Integer

        ' A negative PageTo skips all work and returns False.
        If PageTo >= 0 Then

            For page = PageFrom To PageTo
                Call Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_32_Axis").ToString)
                ' The progress bar shows position within the range. For example, PageFrom = 2 and
                ' PageTo = 5 at page 3 gives (2, 4).
                Call Panaterm.UpdPbar(CShort(page - PageFrom + 1), CShort(PageTo - PageFrom + 1))
                Call GLB_SelretiaDoEvents()

                '新画面(取得値がInteger型の為、ここで定義しておく)
                idx = -1
                'ユーザパラメータの最大番号を取得
                vmax = MSDA_RecvParaNoMax(page)
                ' When the maximum number cannot be read and COM_Err(128) returns True, the loop
                ' continues with vmax = -1. Selection then depends on the attribute check alone.
                If vmax = -1 And Not COM_Err(128) Then GoTo Exit_MSDA_RecvSystemParaSeries
                For i = 0 To 256
                    '画面表示／非表示チェックを表示許可データに統一
                    If Check_GLB_ParaMenu_Attrib(page, CShort(i)) OrElse i < vmax Then
                        idx = idx + 1
                        WorkPara(idx).assortment = GLB_ParaMenu(page, i).assortment
                        WorkPara(idx).no = GLB_ParaMenu(page, i).no
                        WorkPara(idx).min_data = GLB_ParaMenu(page, i).min_data
                        WorkPara(idx).max_data = GLB_ParaMenu(page, i).max_data
                        WorkPara(idx).Attrib = GLB_ParaMenu(page, i).Attrib
                        ' A full batch of eight is sent through the MSDA_RecvSystemParaSeries
                        ' overload that takes a Para array. A failure ends the whole page walk
                        ' with False.
                        If idx = 7 Then
                            If Not MSDA_RecvSystemParaSeries(WorkPara) Then
                                GoTo Exit_MSDA_RecvSystemParaSeries
                            End If
                            idx = -1
                        End If
                    Else
                        ' Unselected entries are marked unused without being read from the device.
                        GLB_user_use(CInt(GLB_ParaMenu(page, i).assortment), CInt(GLB_ParaMenu(page, i).no)) = False
                    End If
                Next i
                If idx > -1 Then
                    ' The leftover entries are copied into an array of exactly idx + 1 entries, so
                    ' that stale slots are not sent. For example, 19 selected entries go out as
                    ' batches of 8, 8 and 3.
                    Dim WorkPara2(idx) As Glb0.Para
                    Array.Copy(WorkPara, WorkPara2, idx + 1)
                    If Not MSDA_RecvSystemParaSeries(WorkPara2) Then
                        GoTo Exit_MSDA_RecvSystemParaSeries
                    End If
                End If
            Next page

            Call Panaterm.UpdStat("")
            ' The sync flag is set only after every page succeeds. Any early exit leaves it as it
            ' was.
            GLB_ParaSyncSys = True

            MSDA_RecvSystemParaSeries = True
        End If

Exit_MSDA_RecvSystemParaSeries:
    End Function

#End Region


End Module
End Namespace
