' Reads and writes motor-driver parameters in batches of up to eight records, and reconnects to a
' previously selected driver over USB or Wi-Fi. Each exchange fills a module-level send buffer
' (t_send_buf, send_buf or b_send_buf), makes one driver-access call, and then reads the matching
' receive buffer straight away. The fill, call and read steps therefore belong together, and no
' other access may run between them. Received values, ranges, attributes and use flags go into the
' global tables GLB_user_data, GLB_ParaMenu and GLB_user_use, indexed by assortment and number.
' Several routines take t_MSDA_Lock or MSDA_Lock before using the buffers and release it before
' they return.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Module MSDA_cmd

    ''' <summary>
    ''' モーター運転用パラメータをモータードライバに書き込み
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    Public Function MSDA_SendSystemParaForSelretia(ByRef Paras() As Para) As Boolean
        ' Stays False if the lock cannot be taken or the access returns zero. Past the lock check,
        ' no path leaves the function before the lock is released.
        MSDA_SendSystemParaForSelretia = False
        Dim I As Short

        ' モータドライバトVOからパラメータを受信します。
        '   In     short axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       モード
        '   in     short RN,         受信データ数(固定)
        '   in     short SN,         送信データ数(デフォルト:-1)
        '          byte SendBuf[]    送信データ
        '   out    short *rsts,      結果ステータス
        '          short *RecvN,     受信データ数
        '          byte RecvBuf[]    受信データ
        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        ' 排他チェック
        If Not t_MSDA_Lock(True) Then Exit Function

        Dim axis, cmd, mode, N, RN As Short
        axis = GLB_axis_no
        cmd = 7
        mode = 11
        ' 48 bytes are sent: eight 6-byte records, each holding assortment, number and four value
        ' bytes. RN is fixed at 17.
        N = 24 * 2
        RN = 17
        For I = 0 To 7
            ' Slots past the array's upper bound become padding (FF, FF, value 0). A three-element
            ' array therefore sends slots 3 to 7 as padding.
            If UBound(Paras) < I Then
                t_send_buf(6 * I) = &HFF
                t_send_buf(6 * I + 1) = &HFF
                Void = UTY_LtoB(0, t_send_buf(6 * I + 5), t_send_buf(6 * I + 4), t_send_buf(6 * I + 3), t_send_buf(6 * I + 2))
            Else
                t_send_buf(6 * I) = Paras(I).assortment
                t_send_buf(6 * I + 1) = Paras(I).no
                ' When PMT_ChkAtr with 384 returns True, the slot is turned back into padding, so
                ' that parameter's value is not sent.
                If Not PMT_ChkAtr(Paras(I).assortment, Paras(I).no, 384) Then
                    ' The value comes from GLB_user_data, is clamped by UTY_ClampToInt, and its
                    ' four bytes go to record offsets 2 to 5, given to UTY_LtoB from the highest
                    ' offset down.
                    Void = UTY_LtoB(UTY_ClampToInt(GLB_user_data(Paras(I).assortment, Paras(I).no)), t_send_buf(6 * I + 5), t_send_buf(6 * I + 4), t_send_buf(6 * I + 3), t_send_buf(6 * I + 2))
                Else
                    t_send_buf(6 * I) = &HFF
                    t_send_buf(6 * I + 1) = &HFF
                    Void = UTY_LtoB(0, t_send_buf(6 * I + 5), t_send_buf(6 * I + 4), t_send_buf(6 * I + 3), t_send_buf(6 * I + 2))
                End If
            End If
        Next I

        Dim rsts, recvn, SN As Short
        SN = 0
        rsts = 0
        ' The receive count starts at 126 and is passed as the last argument of the access call.
        recvn = 126
        Dim resp As Short
        resp = t_COM_DriverAccess(axis, cmd, mode, N, RN, SN, rsts, recvn)
        ' The dialog is only informational. The return value depends solely on resp.
        If t_COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, , rm.GetString("CommunicationError").ToString)
        End If
        '固有Errorは時はFalseをする 
        '実際実行するの時、エラーの場合、Errorメッセージをダイヤログでユーザーに提示してください

        If CBool(resp) Then MSDA_SendSystemParaForSelretia = True

        ' The lock is released after the result has been decided, on the single exit path.
        Void = t_MSDA_Lock(False)

        Exit Function

    End Function

    ''' <summary>
    ''' モータードライバからユーザーパラーメータを取得する 
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    Public Function MSDA_RecvUserParaForSelretia(ByRef Paras() As Para) As Boolean
        Dim resp As Boolean
        ' Mode 7 selects user parameters in the shared receive routine.
        resp = MSDA_RecvParaForSelretia(Paras, 7)
        Return resp
    End Function

    ''' <summary>
    ''' モータードライバからシステムパラーメータを取得する 
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    Public Function MSDA_RecvSystemParaForSelretia(ByRef Paras() As Para) As Boolean
        Dim resp As Boolean
        ' Mode 10 selects system parameters in the shared receive routine.
        resp = MSDA_RecvParaForSelretia(Paras, 10)
        Return resp
    End Function

    ''' <summary>
    ''' モータードライバからパラーメータを取得する 
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    ''' <param name="md">取得するパラメータのモード(ユーザー用:7 または システム用:10) </param>
    Private Function MSDA_RecvParaForSelretia(ByRef Paras() As Para, ByVal md As Short) As Boolean
        ' Only the fallback abort path leaves this False. Both the bulk-parse path and the
        ' per-parameter path reach the final True.
        MSDA_RecvParaForSelretia = False

        ' モータドライバトVOからパラメータを受信します。
        '   In     short Axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       モード
        '   in     int   addr,       アドレス
        '   in     short rn,         受信データ数
        '          byte  sendData[]  転送データ(sdn)
        '   out    byte  rcvData[]   受信データ配列
        '   out    short *rsts,      終了ステータス
        '          short *rcvn;      受信データ数(rcvn)
        '          int   t_rcv_buf[] 内部受信バッファ
        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        Dim axis As Short = GLB_axis_no 'パラメータ定数 No. Teunモータドライバとの通信を行う
        Dim cmd As Short = 7 '機能コード
        Dim mode As Short = md
        ' 16 bytes are sent: two bytes (assortment, number) for each of the eight slots. RN is
        ' 129.
        Dim N As Short = 8 * (2) '16 '受信データ数
        Dim RN As Short = 129

        Dim I As Short

        Dim resp As Short

        '        // パラメータ種類   t_send_buf[8]   // パラメータNo.
        '        //        ------------------------    ------------------------
        '        //        制御設定         00          パラメータ番号00 - 15
        '        //                         01          パラメータ番号16 - 31
        '        //                         02          パラメータ番号32 - 47
        '        //        フィルタ設定     03          パラメータ番号48 - 63
        '        //        速度・トルク設定 04          パラメータ番号64 - 79
        '        //        入力設定         05          パラメータ番号80 - 95
        '        //        出力設定         06          パラメータ番号96 - 111
        '        //        通信設定         07          パラメータ番号112 - 127
        For I = 0 To 7
            ' Missing slots are sent as FF FF, so the driver sees exactly eight requests.
            If UBound(Paras) < I Then
                t_send_buf(2 * I) = &HFF '処理せず
                t_send_buf(2 * I + 1) = &HFF
            Else
                t_send_buf(2 * I) = Paras(I).assortment
                t_send_buf(2 * I + 1) = Paras(I).no
            End If

        Next

        Dim sdn As Short = -1
        Dim rsts As Short = 0
        Dim t As Short = 128

        ' Bulk read of up to eight parameters in one access, with sdn -1 and a buffer size of 128.
        resp = t_COM_DriverAccess(axis, cmd, mode, N, RN, sdn, rsts, t)

        Dim wi As Short
        wi = 0
        ' Every requested entry is reset before resp is inspected. Any entry the reply does not
        ' refill keeps the value Nothing, a range of 0..0, Attrib 128, and the use flag False.
        For I = 0 To 7
            If UBound(Paras) < I Then Exit For
            GLB_user_data(Paras(I).assortment, Paras(I).no) = Nothing
            GLB_ParaMenu(Paras(I).assortment, Paras(I).no).min_data = 0
            GLB_ParaMenu(Paras(I).assortment, Paras(I).no).max_data = 0
            GLB_ParaMenu(Paras(I).assortment, Paras(I).no).Attrib = 128
            GLB_user_use(Paras(I).assortment, Paras(I).no) = False
        Next I

        ' resp is a Short, so Not is bitwise. Only -1 gives zero and leads to the parse branch.
        ' Any other value, including 0 or 1, switches to the per-parameter fallback.
        If Not resp Then

            ' The fallback walks every entry of Paras, including entries past the eighth.
            For I = 0 To UBound(Paras)
                resp = MSDA_RecvOneParaAtrForSelretia(Paras(I).assortment, Paras(I).no)
                If resp = False Then     '受信不可能なパラメータは処理せず

                    ' When t_COM_Err(8) reports the parameter as unreadable, the range comes from
                    ' the caller's record, and Attrib -1 is set both in GLB_ParaMenu and in the
                    ' caller's array element. Any other error aborts.
                    If t_COM_Err(8) Then    '受信不可能のエラーの時実行
                        GLB_ParaMenu(Paras(I).assortment, Paras(I).no).min_data = Paras(I).min_data
                        GLB_ParaMenu(Paras(I).assortment, Paras(I).no).max_data = Paras(I).max_data
                        GLB_ParaMenu(Paras(I).assortment, Paras(I).no).Attrib = -1
                        Paras(I).Attrib = -1
                    Else
                        ' Returns False, leaving later entries in their reset state.
                        Exit Function
                    End If

                End If
            Next I

        Else
            Dim msd_assort As Byte
            Dim msd_NO As Byte
            For I = 0 To 7
                If UBound(Paras) < I Then Exit For
                ' Results are stored under the assortment and number echoed in the reply, not
                ' under the values in Paras.
                msd_assort = t_rcv_buf(wi)
                msd_NO = t_rcv_buf(wi + 1)
                wi = wi + 2
                ' For record 1: assortment at 16, number at 17, value at 18 to 21, minimum at 22
                ' to 25, maximum at 26 to 29, attribute at 30 to 31. Bytes are passed from the
                ' highest offset down.
                GLB_user_data(msd_assort, msd_NO) = UTY_BtoL(t_rcv_buf(wi + 3), t_rcv_buf(wi + 2), t_rcv_buf(wi + 1), t_rcv_buf(wi))
                wi = wi + 4
                GLB_ParaMenu(msd_assort, msd_NO).min_data = UTY_BtoL(t_rcv_buf(wi + 3), t_rcv_buf(wi + 2), t_rcv_buf(wi + 1), t_rcv_buf(wi))
                wi = wi + 4
                GLB_ParaMenu(msd_assort, msd_NO).max_data = UTY_BtoL(t_rcv_buf(wi + 3), t_rcv_buf(wi + 2), t_rcv_buf(wi + 1), t_rcv_buf(wi))
                wi = wi + 4
                GLB_ParaMenu(msd_assort, msd_NO).Attrib = UTY_BtoS(t_rcv_buf(wi + 1), t_rcv_buf(wi))
                wi = wi + 2
                ' The use flag is computed once value, minimum, maximum and attribute for this
                ' entry have all been stored.
                GLB_user_use(msd_assort, msd_NO) = Check_GLB_ParaMenu_NotUse(msd_assort, msd_NO)

            Next I

        End If

        MSDA_RecvParaForSelretia = True

        Exit Function

    End Function

    ''' <summary>
    ''' モータードライバにパラーメータを送信する
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    Public Function MSDA_SendOneParaForSelretia(ByVal Assort As Short, ByVal No As Short) As Boolean
        ' Stays False if the lock fails or the access returns zero. The lock is released before
        ' the result is set.
        MSDA_SendOneParaForSelretia = False
        ' モータドライバトVOからパラメータを1個送信します。
        '   In     short axis,       軸番号
        '   in     short cmd,        コマンド
        '          int mode,         パラメータ設定モード
        '   in     int   addr,       アドレス
        '   IN     int   n;          送信データ数(リトルエンディアンで送ります)
        '          byte sendData[],  転送データ(sdn)
        '   in     short rn,         受信データ数
        '   out    short *rsts,      終了ステータス
        '          short *rcvn;      受信データ数(rcvn)
        '          byte rcvData[]    受信データ配列

        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        ' 排他チェック
        If Not t_MSDA_Lock(True) Then Exit Function

        Dim axis, cmd, N, RN As Short
        Dim AssortT As Byte
        Dim [NOT] As Byte
        Dim DataT As Double
        Dim addr As Short

        axis = GLB_axis_no
        cmd = 7

        ' N is 1 for assortments up to 15 (including negatives) and 4 above that.
        If Assort <= 15 Then
            N = 1
        Else
            N = 4
        End If
        RN = 6

        addr = 1 'EEPROM

        ' Only the low byte is kept; for example, 300 And &HFF gives 44. The value is then read
        ' under these masked indices.
        AssortT = Assort And &HFF
        [NOT] = No And &HFF

        ' パラメータデータのセット
        t_send_buf(0) = AssortT
        t_send_buf(1) = [NOT]
        DataT = GLB_user_data(AssortT, [NOT])
        ' The value is clamped to the Int32 range before conversion; for example, 3.5E9 is sent as
        ' 2147483647.
        If DataT > 2147483647.0 Then DataT = 2147483647.0
        If DataT < -2147483648.0 Then DataT = -2147483648.0
        Void = UTY_LtoB(DataT, t_send_buf(5), t_send_buf(4), t_send_buf(3), t_send_buf(2))

        ' モータドライバトパラメータを送信　終了待ち
        Dim resp As Short
        Dim rsts As Short
        Dim sdn As Short = 0
        ' sdn 0 and a size of &H7E (126) are passed as the last two arguments.
        Dim t As Short = &H7E
        resp = t_COM_DriverAccess(axis, cmd, _
                           N, RN, addr, _
                           sdn, rsts, t)

        ' Shows and logs the message without changing the return value.
        If t_COM_Err(1) Then
            MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, , rm.GetString("CommunicationError").ToString)
            FrmLog.log(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, 1)
        End If
        '固有Errorは時はFalseをする 
        '実際実行するの時、エラーの場合、Errorメッセージをダイヤログでユーザーに提示してください

        Void = t_MSDA_Lock(False)

        ' The lock is already released here, so the result relies only on the saved resp.
        If CBool(resp) Then MSDA_SendOneParaForSelretia = True

        Exit Function

    End Function

    ''' <summary>
    ''' モータードライバからパラーメータを取得する
    ''' (Teuntechサポートツールで使用)
    ''' </summary>
    Public Function MSDA_RecvOneParaForSelretia(ByVal Assort As Short, ByVal No As Short) As Boolean
        MSDA_RecvOneParaForSelretia = False
        ' モータドライバトVOからパラメータを1個受信します。
        '   In     short Axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       モード
        '   in     int   addr,       アドレス
        '   in     short rn,         受信データ数
        '          byte  sendData[]  転送データ(sdn)
        '   out    byte  rcvData[]   受信データ配列
        '   out    short *rsts,      終了ステータス
        '          short *rcvn;      受信データ数(rcvn)
        '          int   t_rcv_buf[] 内部受信バッファ
        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        Dim AssortT As Byte
        Dim [NOT] As Byte
        Dim axis, cmd, mode, RN As Short
        Dim addr As Short
        axis = GLB_axis_no 'パラメータ定数 No. Teunモータドライバとの通信を行う
        cmd = 7 '機能コード
        ' Mode 0 reads assortments up to 15; mode 3 reads higher ones.
        If Assort <= 15 Then
            mode = 0
        Else
            mode = 3
        End If
        ' RN is 5 with address 2. Only the two request bytes (assortment, number) are sent.
        RN = 5
        addr = 2
        AssortT = Assort And &HFF
        [NOT] = No And &HFF

        ' パラメータデータのセット
        t_send_buf(0) = AssortT
        t_send_buf(1) = [NOT]

        Dim resp As Short

        Dim rsts As Short = 0
        Dim sdn As Short = 0
        Dim t As Short = 255

        resp = t_COM_DriverAccess(axis, cmd, _
                                            mode, addr, RN, _
                                            sdn, rsts, t)
        ' Bitwise Not on a Short is zero only for -1, so every other resp exits with False.
        If Not resp Then Exit Function
        ' The value is the first four reply bytes, passed from offset 3 down to 0. Range and
        ' attribute are not touched.
        GLB_user_data(AssortT, [NOT]) = UTY_BtoL(t_rcv_buf(3), t_rcv_buf(2), t_rcv_buf(1), t_rcv_buf(0))

        MSDA_RecvOneParaForSelretia = True
        Exit Function

    End Function

    ''' <summary>
    ''' 1つのパラーメータのの属性値をモータードライバから取得する
    ''' (Teuntechサポートツールで使用)
    ''' 実行セット(WriteRead5コマンド)
    ''' </summary>
    Public Function MSDA_RecvOneParaAtrForSelretia(ByVal Assort As Short, ByVal No As Short) As Boolean
        MSDA_RecvOneParaAtrForSelretia = False
        ' モータドライバトVOからパラメータを1個受信します。
        '   In     short Axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       モード
        '   in     int   addr,       アドレス
        '   in     short rn,         受信データ数
        '          byte  sendData[]  転送データ(sdn)
        '   out    byte  rcvData[]   受信データ配列
        '   out    short *rsts,      終了ステータス
        '          short *rcvn;      受信データ数(rcvn)
        '          int   t_rcv_buf[] 内部受信バッファ
        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        Dim AssortT As Byte
        Dim [NOT] As Byte

        Dim axis, cmd, mode, RN As Short
        Dim addr As Short
        axis = GLB_axis_no 'パラメータ定数 No. Teunモータドライバとの通信を行う
        cmd = 7 '機能コード
        ' Mode 6 for assortments up to 15, mode 9 above that.
        If Assort <= 15 Then
            mode = 6
        Else
            mode = 9
        End If
        RN = 17 '1+4+4+4+2+2
        addr = 2
        AssortT = Assort And &HFF
        [NOT] = No And &HFF
        ' パラメータデータのセット
        t_send_buf(0) = AssortT
        t_send_buf(1) = [NOT]

        Dim resp As Short

        Dim rcvi As Integer

        Dim rsts, sdn As Short
        sdn = -1
        rsts = 0
        Dim t As Short = 128
        resp = t_COM_DriverAccess(axis, cmd, _
                                                 mode, addr, RN, _
                                                 sdn, rsts, t)
        ' Only resp -1 continues. Any other value returns False without touching the tables.
        If Not resp Then Exit Function
        ' Reply layout from offset 2: value at 2 to 5, minimum at 6 to 9, maximum at 10 to 13,
        ' attribute at 14 to 15.
        rcvi = 2
        GLB_user_data(AssortT, [NOT]) = UTY_BtoL(t_rcv_buf(rcvi + 3), t_rcv_buf(rcvi + 2), _
                                   t_rcv_buf(rcvi + 1), t_rcv_buf(rcvi + 0))

        rcvi = rcvi + 4
        ' The value was stored under the byte-masked indices, while the range and attribute use
        ' Assort and No as passed. The two sets of indices agree for 0 to 255.
        GLB_ParaMenu(Assort, No).min_data = UTY_BtoL(t_rcv_buf(rcvi + 3), t_rcv_buf(rcvi + 2), t_rcv_buf(rcvi + 1), t_rcv_buf(rcvi + 0))
        rcvi = rcvi + 4
        GLB_ParaMenu(Assort, No).max_data = UTY_BtoL(t_rcv_buf(rcvi + 3), t_rcv_buf(rcvi + 2), t_rcv_buf(rcvi + 1), t_rcv_buf(rcvi + 0))
        rcvi = rcvi + 4
        GLB_ParaMenu(Assort, No).Attrib = UTY_BtoS(t_rcv_buf(rcvi + 1), t_rcv_buf(rcvi + 0))
        rcvi = rcvi + 2
        ' Set last, after value, range and attribute are in place for this entry.
        GLB_user_use(Assort, No) = Check_GLB_ParaMenu_NotUse(Assort, No)

        MSDA_RecvOneParaAtrForSelretia = True
        Exit Function
    End Function
    ''' <summary>
    ''' 異常ブロックの状態を取得します.　(Fpコマンド)
    ''' </summary>
    Public Function MSDA_BlockMonitor(ByRef InData As UInteger, ByRef OutData As UInteger, ByRef BlkNo As Int32) As Boolean
        ' Returns True only when the extended query also runs and succeeds. Otherwise InData and
        ' OutData may still have been written while the result is False.
        MSDA_BlockMonitor = False
        Dim resp As Boolean
        Dim axis As Short
        Dim cmd As Short
        Dim mode As Short
        Dim N As Short
        Dim RN As Short
        Dim rno As Integer

        axis = GLB_axis_no '軸番号
        cmd = 3 ' コマンド
        mode = 3 ' モード
        N = 2 '送信データ数
        ' RN is 31 and t is 2*&H1C = 56. Two zero bytes are sent.
        RN = 31 '受信データ数

        b_send_buf(0) = &H0
        b_send_buf(1) = &H0
        Dim rsts, sdn, t As Short
        sdn = -1
        rsts = 0
        t = 2 * &H1C

        resp = b_COM_DriverAccess(axis, cmd, mode, N, RN, sdn, rsts, t)
        If Not resp Then Exit Function

        ' InData comes from b_rcv_buf &H0A to &H0D and OutData from &H16 to &H19, each passed from
        ' the highest offset down.
        InData = UTY_BtoL(b_rcv_buf(&HD), b_rcv_buf(&HC), b_rcv_buf(&HB), b_rcv_buf(&HA))
        OutData = UTY_BtoL(b_rcv_buf(&H19), b_rcv_buf(&H18), b_rcv_buf(&H17), b_rcv_buf(&H16))
        ' The second request runs only when GLB_ExtCmdSupported is set.
        If GLB_ExtCmdSupported Then
            ' rno is split into request bytes: &H4416 And &HFF gives &H16 (low), and shifting
            ' right by 8 gives &H44 (high).
            rno = &H4416

            axis = GLB_axis_no '軸番号
            cmd = 3 ' コマンド
            mode = 4 ' モード
            N = 5 '送信データ数
            RN = 6 '受信データ数

            b_send_buf(0) = &H0
            b_send_buf(1) = 6  'コマンド結果の格納場所: 6バイト目
            b_send_buf(2) = rno And &HFF       'No. (下位)
            b_send_buf(3) = (rno >> 8) And &HFF  '   (上位)
            b_send_buf(4) = &H0   '読み出し

            sdn = -1
            rsts = 0
            t = 2 * &H1C

            resp = b_COM_DriverAccess(axis, cmd, mode, N, RN, sdn, rsts, t)
            If Not resp Then Exit Function

            ' BlkNo comes from reply bytes 1 and 2, and is set only when t_COM_Err(&HFF) reports
            ' no error.
            If Not t_COM_Err(&HFF) Then
                BlkNo = UTY_BtoS(b_rcv_buf(2), b_rcv_buf(1))
                MSDA_BlockMonitor = True
            End If
        End If
    End Function

    ''' <summary>
    ''' モータドライバにパラ－メータを転送してリブートする([WriteRead]コマンド使用)
    ''' (ユーザパラーメータのみ)
    ''' </summary>
    Function MSDA_SendUserParaAndReboot(ByVal ParamArray Paras() As WizardPara) As Boolean

        ' Starts True and is cleared only on a failure path. A failed lock returns False before
        ' anything is sent.
        MSDA_SendUserParaAndReboot = True

        '   In     short axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       パラメータ設定モード
        '   in     short n,          送信データ数
        '   in     short rn,         受信データ数
        '          byte sendData[],  転送データ(sdn)
        '   in     short rn,         受信データ数
        '   out    short *rsts,      終了ステータス
        '          short *rcvn;      受信データ数(rcvn)
        '          byte rcvData[]    受信データ配列

        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        ' 排他チェック
        If Not MSDA_Lock(True) Then Return False

        Dim resp As Boolean
        Dim N As Short
        Dim N2 As Integer
        Dim parai, paralen As Integer
        Dim Assort1, No1 As Integer
        Dim Data1 As Integer

        ' Uses the d_ module fields and send_buf, not the t_ buffers used above.
        d_axis = GLB_axis_no
        d_cmd = 7
        d_mode = 8
        d_RN = 17
        parai = 0
        paralen = Paras.Length
        ' The loop tests at the bottom, so it runs at least once. An empty ParamArray sends one
        ' batch of eight padding records.
        Do
            d_N = 6 * 8
            ' Fills slots parai to parai+7 of the current batch, with the same layout and
            ' PMT_ChkAtr rule as the single-batch writer.
            For N2 = 0 To 7
                If (parai + N2) < paralen Then
                    Assort1 = Paras(parai + N2).assortment
                    No1 = Paras(parai + N2).no
                    If Not PMT_ChkAtr(Assort1, No1, 384) Then
                        Data1 = UTY_ClampToInt(GLB_user_data(Assort1, No1))
                    Else
                        Assort1 = &HFF
                        No1 = &HFF
                        ' Nothing assigned to an Integer is 0, so padding slots carry a zero
                        ' value.
                        Data1 = Nothing
                    End If
                Else
                    Assort1 = &HFF
                    No1 = &HFF
                    Data1 = Nothing
                End If
                send_buf(6 * N2 + 0) = Assort1
                send_buf(6 * N2 + 1) = No1
                Void = UTY_LtoB(Data1, send_buf(6 * N2 + 5), send_buf(6 * N2 + 4), send_buf(6 * N2 + 3), send_buf(6 * N2 + 2))
            Next

            ' resp is True when the access returns any nonzero value.
            resp = (COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, (0), (0), (126)) <> 0)

            FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & resp, 1)
            ' The loop stops on the in-use error (with a dialog), on COM_ErrExcept(1), or on a
            ' failed access.
            If COM_Err(1) Then
                MsgBox(rm.GetString("msd_cmd_msd_cmd_OtherUsedError").ToString, , rm.GetString("CommunicationError").ToString)
                Exit Do
            End If
            If COM_ErrExcept(1) Then Exit Do
            If Not resp Then Exit Do

            ' For 19 parameters, batches start at 0, 8 and 16, then 24 ends the loop. The third
            ' batch holds three real records and five padding records.
            parai = parai + 8
        Loop While parai < paralen

        ' Reboots only when the last batch reported success. Failure is set if N is nonzero after
        ' the call or the reboot returns False.
        If resp Then
            N = 0
            resp = msdZ_cmd.MSDZ_Reboot(0, N)
            If N <> 0 Or Not resp Then
                MSDA_SendUserParaAndReboot = False
            End If
        Else
            MSDA_SendUserParaAndReboot = False
        End If

        ' Released on every path that got past the lock check.
        Void = MSDA_Lock(False)

        Exit Function
    End Function

    ''' <summary>
    ''' 現在指定している軸の項目が有効かを取得します。
    ''' </summary>
    ''' <param name="Axis">検索軸番号</param>
    ''' <param name="Ebyte">エラーバイト</param>
    ''' <returns>項目数、エラーの場合は-1</returns>
    Function ValidAxis(ByVal Axis As Short, Optional ByRef Ebyte As Byte = Nothing) As Integer
        ' Returns -1 unless the access returns -1 and bit 7 of the error byte is clear; for
        ' example, an error byte of &H81 fails.
        ValidAxis = -1
        Dim resp As Short

        d_cmd = 7
        d_mode = 6
        d_N = 2
        d_RN = 17
        ' Requests item 5/31; MSD_GetBaud uses 5/30 with the same layout.
        send_buf(0) = &H5
        send_buf(1) = 31

        ' With GLB_ComEnable the raw path is used and success yields 0, without reading any value
        ' from the reply.
        If GLB_ComEnable Then
            resp = COM_DriverAccessRaw_Com(Axis, _
                                        d_cmd, _
                                        d_mode, _
                                        d_N, _
                                        d_RN)
            Ebyte = COM_GetErr(0)
            If resp = -1 AndAlso (Ebyte And &H80) = 0 Then
                ValidAxis = 0
            End If
        Else
            resp = COM_DriverAccess(Axis, _
                                 d_cmd, _
                                 d_mode, _
                                 d_N, _
                                 d_RN, _
                                 -1, _
                                 0, _
                                 255)
            Ebyte = COM_GetErr(0)
            If resp = -1 AndAlso (Ebyte And &H80) = 0 Then
                ' The count is taken from rcv_buf(2) to (5), highest offset first.
                ValidAxis = UTY_BtoL(rcv_buf(5), rcv_buf(4), rcv_buf(3), rcv_buf(2))
            End If
        End If

        Exit Function
    End Function

    ''' <summary>
    ''' ボーレイトを取得します。
    ''' </summary>
    ''' <param name="Axis">検索軸番号</param>
    ''' <returns>項目数、エラーの場合は-1</returns>
    Function MSD_GetBaud(ByVal Axis As Short) As Integer
        ' Returns -1 when the access returns zero.
        MSD_GetBaud = -1

        d_cmd = 7
        d_mode = 6
        d_N = 2
        d_RN = 17
        send_buf(0) = &H5
        send_buf(1) = 30

        ' With GLB_ComEnable, 0 is returned without any communication.
        If GLB_ComEnable Then
            MSD_GetBaud = 0
        Else
            If (COM_DriverAccess(Axis, _
                                 d_cmd, _
                                 d_mode, _
                                 d_N, _
                                 d_RN, _
                                 -1, _
                                 0, _
                                 255) <> 0) Then
                ' The baud value is taken from rcv_buf(2) to (5), highest offset first.
                MSD_GetBaud = UTY_BtoL(rcv_buf(5), rcv_buf(4), rcv_buf(3), rcv_buf(2))
            End If
        End If
    End Function

    ''' <summary>
    ''' モータードライバへの通信を再送する
    ''' </summary>
    ''' <returns>True:成功, False:失敗</returns>
    Public Function SendComRetry() As Boolean
        ' Chooses the retry by GLB_CommType. Any type other than USB or Wi-Fi returns False.
        If GLB_CommType = EnumCommType.useusb Then
            SendComRetry = SendComRetry_USB()
            Exit Function
        End If
        If GLB_CommType = EnumCommType.usewifi Then
            SendComRetry = SendComRetry_Wifi()
            Exit Function
        End If
        SendComRetry = False
    End Function
    ''' <summary>
    ''' モータードライバへの通信を再送する(USB)
    ''' </summary>
    ''' <returns>True:成功, False:失敗</returns>
    Private Function SendComRetry_USB() As Boolean
        Dim msd_axis As Byte
        Dim resp As Short
        Dim axis_no As Short
        Dim dtsd As Double
        Dim nNewKiSyuMei As String = ""
        Dim nNewSerialNo As String = ""
        Dim nNewNickName As String
        Dim NewPort As Short = 0
        Dim bIsMemberExists As Boolean = False
        Dim bDbg As Boolean

        SendComRetry_USB = False

        ' Tries port indexes 0 to 255 and stops at the first driver whose model name and serial
        ' number match the stored ones.
        For axis_no = 0 To 255  'スキャン候補のPonit
            ' A True return from the open call moves on to the next index without probing.
            If COM_OpenRaw_Usb2(axis_no, dtsd) Then Continue For  'オープンした軸が無かった場合は次へ
            ' Ports are stored one-based; index 3 becomes port 4.
            NewPort = axis_no + 1  '見つかったPort Index
            nNewKiSyuMei = ""
            nNewSerialNo = ""
            nNewNickName = "---"
            bDbg = False
            Call COM_SetTimeOutDefault() ' タイムアウト値をデフォルトに設定
            ' resp is 0 only when the axis check succeeded on the raw path, so the identification
            ' reads run only then.
            resp = ValidAxis(0, msd_axis)
            If resp = 0 Then
                ' stsOk reads the stored nickname. stsNG_CmdErr continues with "---". Any other
                ' status leaves bDbg False, so the port cannot match.
                Select Case GetNickNamePara() 'NickNameが設定されているかな？
                    Case ComResultStatus.stsOk
                        nNewNickName = ExchgNickNameStr()
                        bDbg = True
                    Case ComResultStatus.stsNG_CmdErr
                        bDbg = True
                End Select
                ' Each read runs only if the previous step succeeded, so both names must be read
                ' before matching.
                If bDbg Then bDbg = MSDA_RecvAmpProductNo(resp, nNewKiSyuMei)  '機種名の読み出し
                If bDbg Then bDbg = MSDA_RecvAmpSerialNo(resp, nNewSerialNo)  'ドライバーシリアル番号の読み出し
            End If
            ' On a match the connection stays open and the port, baud rate from the open call, and
            ' nickname are saved.
            If bDbg AndAlso GLB_KiSyuMei = nNewKiSyuMei AndAlso GLB_SerialNo = nNewSerialNo Then
                GLB_Port = NewPort
                GLB_Baud = dtsd
                GLB_AmpNickName = nNewNickName
                bIsMemberExists = True
                Panaterm.UpdCaption()
                Exit For  'Formの更新
            End If
            ' Closed before the next index, so at most one port is left open.
            COM_Close()
        Next

        If bIsMemberExists Then
            GLB_oSeriesMei = GLB_SeriesMei
            GLB_oKiSyuMei = GLB_KiSyuMei
            GLB_SelectSeriesAndModel = 1  ' モデルグループ、モデル、軸未選択
            Panaterm.SetHeartBeat(True)  ' 生死チェックを一応する。
            'ドライバー選択時にエラーが起こった場合は、開かない為
            ErrorClose = False
            ComResume = True
            ' resp is the axis-check result (0) from the matched port. If attaching fails, the
            ' port is closed and port and baud are reset to 0.
            If Not FrmAxis.SetComAxis(resp, nNewKiSyuMei, nNewSerialNo) Then
                Call COM_Close()
                GLB_Port = 0
                GLB_Baud = 0
                ' Flips the flag to False.
                bIsMemberExists = Not bIsMemberExists
                ComResume = False
            Else
                ' The execution right is requested only after the axis is attached.
                GLB_ExecutionRight = MSDA_ExecutionRight(True)
                Panaterm.UpdCaption()
                SendComRetry_USB = True
            End If
        End If
    End Function
    ''' <summary>
    ''' モータードライバへの通信を再送する(WiFi)
    ''' </summary>
    ''' <returns>True:成功, False:失敗</returns>
    Private Function SendComRetry_Wifi() As Boolean
        Dim msd_axis As Byte
        Dim resp As Short
        Dim dtsd As Double
        Dim nNewKiSyuMei As String = ""
        Dim nNewSerialNo As String = ""
        Dim wPort As UShort = 0
        Dim ai As Integer = 0
        Dim WifiAmps() As WifiAmpInfo = Nothing
        Dim bIsMemberExists As Boolean = False

        SendComRetry_Wifi = False

        GetWifiAmpInfo(WifiAmps)
        ' Returns False when no Wi-Fi driver list is available.
        If WifiAmps Is Nothing Then Exit Function
        ai = WifiAmps.Length - 1
        For i As Integer = 0 To ai
            ' Every listed driver is tried on port 54321, and a True return from the open call
            ' skips it.
            If COM_OpenRaw_Wifi2(WifiAmps(i).AmpIPAddr, 54321, dtsd) Then Continue For  'オープンした軸が無かった場合は次へ
            wPort = 54321
            nNewKiSyuMei = ""
            nNewSerialNo = ""
            Call COM_SetTimeOutDefault() ' タイムアウト値をデフォルトに設定
            resp = ValidAxis(0, msd_axis)
            If resp = 0 Then
                ' The product name is padded with underscores and cut to 12 characters; for
                ' example, "ABC" becomes "ABC" followed by nine underscores.
                nNewKiSyuMei = (WifiAmps(i).AmpProductNo + "_______________").Substring(0, 12)
                nNewSerialNo = WifiAmps(i).AmpSerialNo
            End If
            ' If the axis check failed, both names stay empty and can only match empty stored
            ' names.
            If GLB_KiSyuMei = nNewKiSyuMei AndAlso GLB_SerialNo = nNewSerialNo Then
                Dim tmpAmpPinCode As String = ""
                ' The required pin becomes empty when the driver's pin cannot be read or equals
                ' GLB_PinCodeData. Otherwise the driver's own pin is required.
                If MSDA_RecvWifiPara(WifiParaIndex.idxPinCode, tmpAmpPinCode) Then  'PinCodeを読む
                    ' GLB_PinCodeData is decoded with the system default encoding before the
                    ' comparison.
                    Dim tmpWifiAmpPinCode As String = System.Text.Encoding.Default.GetString(GLB_PinCodeData)
                    If tmpAmpPinCode.Equals(tmpWifiAmpPinCode) Then
                        '有線で接続されていたドライバかWifiだがAMIDを持つドライバであった場合メモリ上のパスワードと一致するか
                        tmpAmpPinCode = ""
                    End If
                Else
                    '有線で接続されていたドライバかWifiだがAMIDを持たないドライバであった場合
                    tmpAmpPinCode = ""    'パスワードは要求しない
                End If
                ' Accepts the driver only when GLB_AmpPinCode equals the required pin. Nickname,
                ' timeout and dongle version then come from the scan list entry.
                If GLB_AmpPinCode.Equals(tmpAmpPinCode) Then
                    GLB_AmpNickName = WifiAmps(i).AmpNickName  'Nickname保存
                    GLB_TimeOutT1_Selretia = WifiAmps(i).SelretiaTimeOut
                    GLB_DongleVersion = WifiAmps(i).DongleVersion
                    GLB_Port = wPort
                    GLB_Baud = dtsd
                    bIsMemberExists = True
                    Panaterm.UpdCaption()
                    Exit For  'Formの更新
                Else
                    'Wifiスキャンしてあるドライバーを選択していればパスワードを退避してドライバー選択ダイヤログに戻ることはできる。
                    COM_Close()
                End If
            Else
                ' Non-matching drivers are closed before the next entry.
                COM_Close()
            End If
        Next

        If bIsMemberExists Then
            GLB_oSeriesMei = GLB_SeriesMei
            GLB_oKiSyuMei = GLB_KiSyuMei
            GLB_SelectSeriesAndModel = 1  ' モデルグループ、モデル、軸未選択
            Panaterm.SetHeartBeat(True)  ' 生死チェックを一応する。
            'ドライバー選択時にエラーが起こった場合は、開かない為
            ErrorClose = False
            ComResume = True
            ' Same attach step as the USB path. On failure the connection is closed and port and
            ' baud are reset.
            If Not FrmAxis.SetComAxis(resp, nNewKiSyuMei, nNewSerialNo) Then
                Call COM_Close()
                GLB_Port = 0
                GLB_Baud = 0
                bIsMemberExists = Not bIsMemberExists
                ComResume = False
            Else
                GLB_ExecutionRight = MSDA_ExecutionRight(True)
                Panaterm.UpdCaption()
                SendComRetry_Wifi = True
            End If
        End If
    End Function

    ''' <summary>
    ''' RS485通信プロトコル(タイムアウト・リトライ回数)を設定します。
    ''' </summary>
    ''' <returns>True:正常終了, False:エラー</returns>
    Public Function MSDA_RS485ProtocolSet(ByRef T1 As Integer, ByRef T2 As Integer, ByRef RTY As Integer) As Boolean
        MSDA_RS485ProtocolSet = False

        ' Always addresses axis 0, whatever GLB_axis_no holds.
        d_axis = 0
        d_cmd = 1
        d_mode = 9
        ' 8 / 2 yields 4.0, which becomes 4 under Option Strict Off.
        d_N = 8 / 2
        d_RN = 1
        Dim a, b As Integer
        ' Times are divided by 100 with integer division and capped at 255; for example, 1500
        ' gives 15 and 30000 gives 255.
        a = T1 \ 100
        If a > &HFF Then a = &HFF
        send_buf(0) = a
        b = T2 \ 100
        If b > &HFF Then b = &HFF
        send_buf(1) = b
        send_buf(2) = &H6 ' バイト長さ固定
        ' Only the low four bits of RTY are sent; for example, 18 gives 2.
        send_buf(3) = RTY And &HF
        ' A zero access result returns False. The ByRef arguments are never modified.
        If Not COM_DriverAccess(d_axis, _
                            d_cmd, _
                            d_mode, _
                            d_N, _
                            d_RN, _
                            -1, _
                            0, _
                            128) Then
            Exit Function
        End If

        MSDA_RS485ProtocolSet = True

    End Function

    ''' <summary>
    ''' RTEXコマンドデータを受信し、位相を取得します。
    ''' </summary>
    ''' <returns>True:正常終了, False:エラー</returns>
    Public Function MSDA_RecvRTEXCmdData(ByRef Phase As Integer) As Boolean
        MSDA_RecvRTEXCmdData = False
        d_axis = GLB_axis_no
        d_cmd = 15
        d_mode = 10
        d_N = 0
        ' No data is sent, and 34 reply bytes are expected.
        d_RN = 17 * 2
        If Not COM_DriverAccess(d_axis, _
                            d_cmd, _
                            d_mode, _
                            d_N, _
                            d_RN, _
                            -1, _
                            0, _
                            128) Then
            Exit Function
        End If

        ' The phase is the single reply byte at offset 32.
        Phase = rcv_buf(32)

        MSDA_RecvRTEXCmdData = True
    End Function

    ''' <summary>
    ''' Eeprom無い場合、書込み指令発行
    ''' </summary>
    Public Function t_MSDA_eeprom() As Boolean
        ' Stays False if the lock fails. Otherwise True only when the access returns -1.
        t_MSDA_eeprom = False


        ' モータドライバトVOから名前を受信します。
        '   In     short axis,       軸番号
        '   in     short cmd,        コマンド
        '   in     short mode,       モード
        '   in     short rn,         受信データ数(固定)
        '   in     short SN,         送信データ数(元Eepromになる)
        '          byte SendBuf[]    送信データ
        '   out    short *rsts,      結果ステータス
        '          short *RecvN,     受信データ数
        '          byte RecvBuf[]    受信データ
        '   返送値=COM_OK:通信OK,COM_NG:通信異常

        ' 排他チェック
        If Not t_MSDA_Lock(True) Then Exit Function


        Dim axis, cmd As Short
        Dim resp As Short
        Dim mode As Short
        Dim rn As Short
        Dim sdn As Short
        axis = GLB_axis_no
        cmd = 7
        ' Mode 2, with 0 and 1 passed in the two count positions of the access call.
        mode = 2
        rn = 0
        sdn = 1

        ' The progress bar starts at 0 of 1 and the write status is shown before the access.
        Panaterm.UpdPbar(0, 1)
        Panaterm.UpdStatFix(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_InWrite").ToString)
        resp = t_COM_DriverAccess(axis, cmd, _
                                                mode, rn, sdn, 0, 0, 255)
        If resp = -1 Then
            t_MSDA_eeprom = True
        Else
            t_MSDA_eeprom = False
        End If

        ' The lock is released, and the completion text with full progress is shown whatever the
        ' access returned.
        Void = t_MSDA_Lock(False)
        Panaterm.UpdStat(rm.GetString("msdZ_cmd_msdZ_cmd_MSDZ_eeprom_CMPWrite").ToString)
        Panaterm.UpdPbar(1, 1)

        Exit Function

    End Function

#Region "Moas用パラメータ送受信 "

    ''' <summary>
    ''' デフォルト値取得準備
    ''' </summary>
    ''' <param name="ParaType">パラメータのタイプ ユーザー用:0 システム用:1</param>
    Public Function MSDA_RecvParasForMoas(ByRef Paras() As Para, ByVal ParaType As Integer) As Boolean
        ' Returns False for Nothing or when any chunk fails. Results land in the global tables,
        ' not in Paras.
        MSDA_RecvParasForMoas = False
        If Paras IsNot Nothing Then
            Dim i1 As Integer = Paras.Length
            Dim k As Integer
            ' Number of 8-entry chunks, rounded up; for example, 19 entries give 2 remainder 3, so
            ' k is 3.
            k = i1 \ 8
            If (i1 Mod 8) > 0 Then k += 1
            Dim stx As Integer
            Dim i3 As Integer
            For i2 As Integer = 1 To k
                ' A fresh eight-slot array is used per chunk. Slots not copied keep their initial
                ' values, and because the upper bound is always 7, all eight slots are passed as
                ' requests.
                Dim TmpParas(7) As Para
                stx = 8 * (i2 - 1)
                i3 = 1
                ' Copies assortment and number only. For the last chunk of 19, stx is 16 and
                ' entries 16, 17 and 18 are copied before stx+i3 reaches 19.
                Do
                    TmpParas(i3 - 1).assortment = Paras(i3 - 1 + stx).assortment
                    TmpParas(i3 - 1).no = Paras(i3 - 1 + stx).no
                    If (stx + i3) >= i1 Then Exit Do
                    i3 += 1
                Loop While i3 <= 8
                ' ParaType 0 reads user parameters; any other value reads system parameters.
                If ParaType = 0 Then
                    If Not MSDA_RecvUserParaForSelretia(TmpParas) Then Exit Function
                Else
                    If Not MSDA_RecvSystemParaForSelretia(TmpParas) Then Exit Function
                End If
            Next
            MSDA_RecvParasForMoas = True
        End If
    End Function

#End Region

End Module
End Namespace
