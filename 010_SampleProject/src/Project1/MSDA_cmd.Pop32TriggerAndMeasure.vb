' Reads and writes 32-bit positioning parameter pages, sets up trigger conditions and chooses
' measurement channels for the axis in GLB_axis_no, using COM_DriverAccess. Each function loads
' the shared request fields d_axis, d_cmd, d_mode, d_N and d_RN, fills send_buf, makes the call
' and then reads rcv_buf. Because those fields and buffers are shared module state, only one
' exchange may be in progress at a time. Success codes differ by function: the parameter and
' receive routines return -1 on success, while the trigger and item senders return 0 on success
' and -1 on failure, setting ErrByt from COM_GetErr.
Namespace Project1
Partial Module MSDA_cmd
    Public Function MSDA_RecvPop32(ByRef PageFrom As Int16, ByRef PageTo As Int16, ByRef Pop32s() As TypPopParam32, _
        Optional ByRef StatMsg As String = "３２ビットポジショニングパラメータ受信中 ページ：") As Int16

        Dim lp1 As Int16
        Dim lp2 As Int16
        Dim ret As Int16
        Dim Retcd As Int16
        Dim buf_pt As Int16
        Dim cnt As Int16
        ' False converts to 0 in the Int16 result. Reaching the end sets True (-1), so any early
        ' exit through GOUT returns 0.
        MSDA_RecvPop32 = False

        ' The Japanese default text acts as a marker meaning no caller-supplied message, which is
        ' then replaced by the localized resource string.
        If StatMsg = "３２ビットポジショニングパラメータ受信中 ページ：" Then
            StatMsg = rm.GetString("MSDA_CMD_MSDA_CMD_MSDA_RecvPop32_StatMsg").ToString()
        End If

        ' Each page holds 8 entries, so Pop32s must have at least (PageTo + 1) * 8 elements.
        For lp1 = PageFrom To PageTo
            Call Panaterm.UpdStat(StatMsg & lp1)
            Call Panaterm.UpdPbar(lp1 - PageFrom + 1, PageTo - PageFrom + 1)
            d_axis = GLB_axis_no
            d_cmd = 14
            d_mode = 10
            d_N = 1
            ' The reply carries 8 entries of 14 bytes each (Value, Lower and Upper take 4 bytes
            ' each, Attrib takes 2) starting at rcv_buf(1).
            d_RN = 114
            send_buf(0) = lp1
            Retcd = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 128)

            Call FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString() & lp1 & _
                            rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & Retcd, 1)

            ' Not on an Int16 is bitwise, so only Retcd = -1 gives 0 and continues. Any other
            ' value, including 1, leaves the loop with the function still returning 0.
            If Not Retcd Then
                GoTo GOUT
            Else
                buf_pt = 1
                ' Entry lp2 starts at byte 1 + 14 * lp2. For example, page 2 entry 5 fills
                ' Pop32s(21) from rcv_buf(71) onward.
                For lp2 = 0 To &H7
                    ' The bytes at offsets +3 down to +0 are passed in that order to assemble each
                    ' 32-bit value.
                    Pop32s(lp1 * 8 + lp2).Value = UTY_BtoL(rcv_buf(buf_pt + 3), rcv_buf(buf_pt + 2), rcv_buf(buf_pt + 1), rcv_buf(buf_pt))
                    buf_pt = buf_pt + 4
                    Pop32s(lp1 * 8 + lp2).Lower = UTY_BtoL(rcv_buf(buf_pt + 3), rcv_buf(buf_pt + 2), rcv_buf(buf_pt + 1), rcv_buf(buf_pt))
                    buf_pt = buf_pt + 4
                    Pop32s(lp1 * 8 + lp2).Upper = UTY_BtoL(rcv_buf(buf_pt + 3), rcv_buf(buf_pt + 2), rcv_buf(buf_pt + 1), rcv_buf(buf_pt))
                    buf_pt = buf_pt + 4
                    ' Attrib is 16 bits wide, so its upper two bytes are passed as zero.
                    Pop32s(lp1 * 8 + lp2).Attrib = UTY_BtoL(0, 0, rcv_buf(buf_pt + 1), rcv_buf(buf_pt))
                    buf_pt = buf_pt + 2
                Next
            End If
        Next


        MSDA_RecvPop32 = True
GOUT:
    End Function
    Public Function MSDA_SendPop32(ByRef PageFrom As Int16, ByRef PageTo As Int16, ByRef Pop32s As TypPopParam32()) As Int16
        Dim Retcd As Int16
        Dim buf_pt As Int16
        Dim cnt As Int16
        Dim lp2 As Int16
        Dim lp1 As Int16

        Dim flagLock As Boolean  '排他制御用

        MSDA_SendPop32 = False

        flagLock = True
        ' Work proceeds only when MSDA_Lock(True) returns -1. Otherwise nothing is sent and 0 is
        ' returned.
        If MSDA_Lock(flagLock) = -1 Then
            For lp1 = PageFrom To PageTo
                Call Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendPop32_SendPage").ToString() & lp1)

                Call Panaterm.UpdPbar(lp1 - PageFrom + 1, PageTo - PageFrom + 1)
                ' The frame holds a page byte followed by 8 four-byte Values, which gives d_N =
                ' 33. Lower, Upper and Attrib are not sent.
                buf_pt = 0
                send_buf(buf_pt) = lp1           'ページ数
                buf_pt = buf_pt + 1


                For lp2 = lp1 * 8 To lp1 * 8 + 7
                    ' Slots past GLB_PopParam32Count are sent as zero. For example, with a count
                    ' of 20, page 2 covers indices 16 to 23 and sends zeros for 20 to 23.
                    If lp2 >= GLB_PopParam32Count Then
                        Void = UTY_LtoB(0, send_buf(buf_pt + 3), send_buf(buf_pt + 2), send_buf(buf_pt + 1), send_buf(buf_pt)) '下位ビットの情報フレームにセット

                    Else
                        Void = UTY_LtoB(Pop32s(lp2).Value, send_buf(buf_pt + 3), send_buf(buf_pt + 2), send_buf(buf_pt + 1), send_buf(buf_pt)) '下位ビットの情報フレームにセット
                    End If
                    buf_pt = buf_pt + 4
                Next

                d_axis = GLB_axis_no                'SendTo
                d_cmd = 14
                d_mode = 11
                d_N = 33    'N1 32bit * 8 + page(1Byte)
                d_RN = 2
                Retcd = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 128)
                ' As in the receive loop, any Retcd other than -1 stops the transfer. The lock is
                ' released first and the function returns 0, leaving earlier pages already sent.
                If Not Retcd Then
                    flagLock = False
                    Void = MSDA_Lock(flagLock)
                    Exit Function

                End If
                Call FrmLog.log(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Page").ToString() & lp1 & _
                       rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString() & Retcd, 1)
            Next

            flagLock = False
            Void = MSDA_Lock(flagLock)

            MSDA_SendPop32 = True
        End If
    End Function
    ''' <summary>
    ''' Splits the range NoFrom to NoTo so that whole aligned pages go through MSDA_SendPop32 and
    ''' the remaining entries go one by one. For example, NoFrom 5 and NoTo 30 sends 5 to 7 singly,
    ''' then pages 1 and 2 (8 to 23), then 24 to 30 singly. Each step's result is checked with Not,
    ''' and the first failure ends the function with that result.
    ''' </summary>
    Public Function MSDA_SendPopParam32Ext(ByRef NoFrom As Int16, ByRef NoTo As Int16, ByRef Pop32() As TypPopParam32) As Short
        Dim No As Int16
        Dim PageNo As Int16

        MSDA_SendPopParam32Ext = False
        'ページ内
        For No = NoFrom To NoTo
            ' The loop stops at the first multiple of 8. If it finishes instead, No becomes NoTo +
            ' 1, so neither later loop runs.
            If (No Mod 8) = 0 Then Exit For
            If No > NoTo Then Exit Function
            MSDA_SendPopParam32Ext = MSDA_SendOnePop32(No, Pop32(No).Value)
            If Not MSDA_SendPopParam32Ext Then Exit Function
        Next
        'ページ単位
        While ((NoTo - No) >= 7)
            PageNo = No \ 8
            MSDA_SendPopParam32Ext = MSDA_SendPop32(PageNo, PageNo, Pop32)
            If Not MSDA_SendPopParam32Ext Then Exit Function
            No = No + 8
        End While
        'ページ内
        For No = No To NoTo
            MSDA_SendPopParam32Ext = MSDA_SendOnePop32(No, Pop32(No).Value)
            If Not MSDA_SendPopParam32Ext Then Exit Function
        Next
    End Function
    Public Function MSDA_PopWriteEEP() As Int16
        MSDA_PopWriteEEP = False '失敗を想定

        Dim Retcd As Int16
        Dim flagLock As Boolean  '排他制御用

        flagLock = True
        ' If the lock is not acquired, this returns 0 with no progress or status update.
        If MSDA_Lock(flagLock) = -1 Then
            d_axis = GLB_axis_no ' 軸番号セット
            d_cmd = 14
            d_mode = 12
            d_N = 0
            d_RN = 1
            Call Panaterm.UpdPbar(0, 1)
            Call Panaterm.UpdStatFix(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_InWrite").ToString())

            ' The result is -1 only when the driver reports -1. Any other result leaves the preset
            ' 0.
            Retcd = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 255)
            If Retcd = -1 Then
                MSDA_PopWriteEEP = -1
            End If

            flagLock = False
            Void = MSDA_Lock(flagLock)

            Call Panaterm.UpdStat(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_PopWriteEEP_CMPWrite").ToString())
            Call Panaterm.UpdPbar(1, 1)
        End If
    End Function
    Public Function MSDA_triger(ByRef MC As WGD.MesCond, ByRef ErrByt As Int16) As Int16


        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 2
        d_N = 5
        d_RN = 1

        Dim level As Int32
        ' Packs four fields into one byte as position * 16 + slope * 8 + mes_item * 2 + mode. For
        ' example, 1, 1, 1, 0 gives 26. The fields do not overlap only while slope ≤ 1, mes_item ≤
        ' 3 and mode ≤ 1.
        send_buf(0) = (MC.triger_position) * &H10 + (MC.triger_slope_A * 8) + MC.mes_item * 2 + MC.triger_mode
        ' When mes_item is 1, the level is scaled by 5 before sending, so 20 becomes 100.
        If MC.mes_item = 1 Then
            level = MC.triger_level_A * 5
        Else
            level = MC.triger_level_A
        End If
        ' Bytes 1 and 2 hold the level and bytes 3 and 4 hold the sample time, which makes d_N = 5
        ' together with byte 0.
        Void = UTY_StoB(level, send_buf(2), send_buf(1))
        Void = UTY_StoB(MC.sample_time, send_buf(4), send_buf(3))


        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_triger = -1
        Else
            MSDA_triger = 0
            ' MSDA_Lock(False) is called only after a successful send. On failure the lock call is
            ' skipped.
            Void = MSDA_Lock(False)
        End If

    End Function
    Public Function MSDA_SendTrigerPlural(ByRef MC As WGD.MesCond, ByRef ErrByt As Int16) As Int16

        Dim i As Int16
        Dim j As Int16
        Dim tri_obj As Int16
        Dim tri_filetr As Int16
        Dim tri_level As Int32
        Dim tri_slope As Int16
        Dim tri_delay As Int16

        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 3
        ' The frame has a request byte, sample time (2 bytes), position, condition, then two
        ' 8-byte trigger blocks: A at 5 to 12 and B at 13 to 20.
        d_N = 21    '0 + 4 + 8*2 でN1は20
        d_RN = 22
        send_buf(0) = &H0
        Dim st As Int16 'サンプル時間
        st = MC.sample_time

        ' Averaging is sent as a negative sample time, for example 50 goes out as -50.
        ' MSDA_RecvTrigerPlural reverses this using the sign.
        If (MC.triger_averageing = 1) Then
            st = -st
        End If

        Void = UTY_StoB(st, send_buf(2), send_buf(1))
        send_buf(3) = MC.triger_position            '位置
        send_buf(4) = MC.triger_condition            'トリガー条件

        For i = 0 To 1
            If i = 0 Then
                tri_obj = MC.triger_object_A
                tri_filetr = MC.triger_filter_A
                tri_level = MC.triger_level_A
                tri_slope = MC.triger_slope_A
                tri_delay = MC.triger_delay_A
            Else
                tri_obj = MC.triger_object_B
                tri_filetr = MC.triger_filter_B
                tri_level = MC.triger_level_B
                tri_slope = MC.triger_slope_B
                tri_delay = MC.triger_delay_B
            End If
            ' A value of -1 in object, filter, slope or delay is sent as 0. The level is sent
            ' unchanged as 4 bytes.
            send_buf(8 * i + 5) = IIf(tri_obj = -1, 0, tri_obj)
            send_buf(8 * i + 6) = IIf(tri_filetr = -1, 0, tri_filetr)
            Void = UTY_LtoB(tri_level, send_buf(8 * i + 10), send_buf(8 * i + 9), send_buf(8 * i + 8), send_buf(8 * i + 7))

            send_buf(8 * i + 11) = IIf(tri_slope = -1, 0, tri_slope)
            send_buf(8 * i + 12) = IIf(tri_delay = -1, 0, tri_delay)
        Next

        '実行
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_SendTrigerPlural = -1
        Else
            MSDA_SendTrigerPlural = 0
            Void = MSDA_Lock(False)
        End If

    End Function
    ''' <summary>
    ''' Requests the plural trigger settings (request byte 1) and decodes them into MC. It returns
    ''' -1 on success and 0 if the driver call fails, in which case MC is left unchanged.
    ''' </summary>
    Public Function MSDA_RecvTrigerPlural(ByRef MC As WGD.MesCond) As Int32

        Dim pt As Int16
        Dim triggerCondition As Int16
        Dim sampleTime As Int16
        Dim i As Int16

        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 3
        d_N = 21
        d_RN = 22   '21 + 1(c/s)
        send_buf(0) = 1

        '実行
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 128) = -1 Then


            ' Reply data starts at rcv_buf(1), in the same layout MSDA_SendTrigerPlural sends from
            ' send_buf(1).
            pt = 1
            sampleTime = UTY_BtoS(rcv_buf(pt + 1), rcv_buf(pt))      'サンプル時間
            If sampleTime < 0 Then
                MC.triger_averageing = 1
                MC.sample_time = Math.Abs(sampleTime)
            Else
                MC.triger_averageing = 0
                MC.sample_time = sampleTime
            End If
            pt = pt + 2
            MC.triger_position = rcv_buf(pt)            '位置
            pt = pt + 1
            MC.triger_condition = rcv_buf(pt)            'トリガー条件
            pt = pt + 1
            For i = 0 To 1
                If i = 0 Then
                    triggerCondition = MC.triger_condition
                    ' Block A is read only for conditions 1, 3 and 4, and block B only for 2, 3
                    ' and 4. A skipped block still advances pt by 8 and leaves the earlier MC
                    ' values in place.
                    If (triggerCondition = 1) Or (triggerCondition = 3) Or (triggerCondition = 4) Then
                        MC.triger_object_A = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_filter_A = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_level_A = UTY_BtoL(rcv_buf(pt + 3), rcv_buf(pt + 2), rcv_buf(pt + 1), rcv_buf(pt))
                        pt = pt + 4
                        MC.triger_slope_A = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_delay_A = rcv_buf(pt)
                        pt = pt + 1
                    Else
                        pt = pt + 8
                    End If
                Else
                    triggerCondition = MC.triger_condition
                    If (triggerCondition = 2) Or (triggerCondition = 3) Or (triggerCondition = 4) Then
                        MC.triger_object_B = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_filter_B = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_level_B = UTY_BtoL(rcv_buf(pt + 3), rcv_buf(pt + 2), rcv_buf(pt + 1), rcv_buf(pt))
                        pt = pt + 4
                        MC.triger_slope_B = rcv_buf(pt)
                        pt = pt + 1
                        MC.triger_delay_B = rcv_buf(pt)
                        pt = pt + 1
                    Else
                        pt = pt + 8
                    End If
                End If
            Next

            MSDA_RecvTrigerPlural = -1

        End If

    End Function
    ''' <summary>
    ''' Fills the four channel slots send_buf(1) to send_buf(4) with signal numbers and records each
    ''' selected item's slot as Ch, counted from 0. It returns 0 on success and -1 on failure.
    ''' </summary>
    Public Function MSDA_SendMesItem(ByRef ErrByt As Int16) As Int16

        Dim Cnt As Int16        '対象となるチャネルの現在カウント数
        Dim i As Int16
        Dim j As Int16
        Dim k As Int16
        Dim m As Integer
        Dim lp1 As Int16
        Dim lp2 As Int16
        Dim SltDgtlExist As Boolean '選択済みデジタル信号が存在
        Dim DgtlExist As Boolean 'デジタル信号が存在
        Dim PcklNo As Int16 'パッケージ信号番号(16ビット信号にパッケージ信号の番号を使用する)
        Dim Work As Int16
        Dim SankoNo As Int16

        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 7
        d_N = 5
        d_RN = 6   '5+(1c/s) = 6 
        send_buf(0) = &H0           'リクエストクリア

        Cnt = 0
        SankoNo = 0
        SltDgtlExist = False
        '16ビット信号選択を検索
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            ' A 16-bit analog signal takes one slot. A 32-bit one takes two consecutive slots with
            ' the same number, and its Ch is the first of them.
            If (GLB_GrpMsrItm(i).Visible = True) And _
               (GLB_GrpMsrItm(i).Selected = True) And _
               (GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.AnalogSignal) Then
                If (GLB_GrpMsrItm(i).ShingouSize = 16) Then
                    GLB_GrpMsrItm(i).Ch = Cnt
                    Cnt = Cnt + 1
                    send_buf(Cnt) = GLB_GrpMsrItm(i).ShingouNo      '16ビット信号
                    SltDgtlExist = True
                    SankoNo = GLB_GrpMsrItm(i).ShingouNo
                ElseIf (GLB_GrpMsrItm(i).ShingouSize = 32) Then '32ビット信号の場合
                    GLB_GrpMsrItm(i).Ch = Cnt
                    Cnt = Cnt + 1
                    send_buf(Cnt) = GLB_GrpMsrItm(i).ShingouNo      '32ビット信号(上位)
                    Cnt = Cnt + 1
                    send_buf(Cnt) = GLB_GrpMsrItm(i).ShingouNo      '32ビット信号(下位)
                    If (SltDgtlExist = False) Then
                        SankoNo = GLB_GrpMsrItm(i).ShingouNo
                    End If
                End If
            End If
            ' The scan stops once 4 slots are used. Items later in GLB_GrpMsrItm are then not
            ' assigned a slot.
            If Cnt >= 4 Then
                Exit For
            End If
        Next


        If Cnt < 4 Then
            'デジタル信号が存在するか確認
            DgtlExist = False
            For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If (GLB_GrpMsrItm(j).Visible = True) And _
                   (GLB_GrpMsrItm(j).Selected = True) And _
                   (GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignal) Then
                    DgtlExist = True
                    Exit For
                End If
            Next

            'デジタル信号地点が必要な場合
            If (DgtlExist = True) Then
                'タイトルページで使われているパッケージ信号番号を検索
                PcklNo = -1
                ' The first DigitalSignalPackage item is used whether or not it is visible or
                ' selected. If none exists, digital signals get no slot.
                For k = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                    If GLB_GrpMsrItm(k).Syurui = GrpMsrItmSyurui.DigitalSignalPackage Then
                        PcklNo = GLB_GrpMsrItm(k).ShingouNo
                        Exit For
                    End If
                Next

                If (PcklNo > -1) Then

                    Work = 0
                    For lp2 = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        If (GLB_GrpMsrItm(lp2).Visible = True) And _
                           (GLB_GrpMsrItm(lp2).Selected = True) And _
                           (GLB_GrpMsrItm(lp2).Syurui = GrpMsrItmSyurui.DigitalSignal) Then
                            Work = Work + 1

                            ' A new package slot is opened for the 1st, 17th and so on digital
                            ' signal. Each digital signal's Ch points at the current package slot.
                            m = Work Mod 16

                            If (m = 1) Then
                                Cnt = Cnt + 1
                                send_buf(Cnt) = PcklNo    'パッケージ信号番号
                                If (SltDgtlExist = False) Then
                                    SankoNo = PcklNo
                                End If
                            End If


                            GLB_GrpMsrItm(lp2).Ch = Cnt - 1

                        End If
                        ' Work >= 16 ends the scan after 16 digital signals, so at most one
                        ' package slot is ever added.
                        If ((Cnt >= 4) And (Work Mod 16 = 0)) Or (Work >= 16) Then
                            Exit For
                        End If
                    Next

                End If
            End If
        End If


        ' Unused slots repeat SankoNo. That is the last 16-bit signal if any, otherwise the
        ' package number if a package slot was added, otherwise the last 32-bit signal, otherwise
        ' 0. For example, 16-bit 7 and 32-bit 9 give 9, 9, 7, 7 or 7, 9, 9, 7 depending on their
        ' order in the array.
        If Cnt < 4 Then
            For lp1 = (Cnt + 1) To 4
                send_buf(lp1) = SankoNo
            Next
        End If

        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) = -1 Then
            ErrByt = COM_GetErr(0)
            MSDA_SendMesItem = -1
            Exit Function
        End If

        MSDA_SendMesItem = 0
        Void = MSDA_Lock(False)

    End Function
    ''' <summary>
    ''' Reads the four channel slots back from rcv_buf(1) to rcv_buf(4) and rebuilds the selection
    ''' of visible analog items and the Ch of package items. It returns -1 on success and 0 if the
    ''' driver call fails. The selection of digital signal items is not changed.
    ''' </summary>
    Public Function MSDA_RecvMesItem() As Integer
        Dim i As Int16
        Dim j As Int16

        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 7
        d_N = 5
        d_RN = 6   '5+1(c/s) = 6
        send_buf(0) = &H1

        '実行
        If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, 0, 0, 128) = -1 Then

            'すべての信号においてセレクション解除
            For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                ' Visible analog items are deselected and package items get Ch -1, so items not
                ' listed in the reply stay that way.
                If (GLB_GrpMsrItm(i).Visible = True) And _
                   (GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.AnalogSignal) Then
                    GLB_GrpMsrItm(i).Selected = False
                ElseIf GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignalPackage Then
                    GLB_GrpMsrItm(i).Ch = -1
                End If
            Next

            '16ビット信号選択を検索
            For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If (GLB_GrpMsrItm(j).Visible = True) And _
                   (GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.AnalogSignal) Then
                    ' The ElseIf chain picks the lowest matching slot. A 32-bit signal in slots 1
                    ' and 2 therefore gets Ch 0.
                    If (rcv_buf(1) = GLB_GrpMsrItm(j).ShingouNo) Then  '0 + 16ビット信号×4おける信号相対番号
                        GLB_GrpMsrItm(j).Selected = True
                        GLB_GrpMsrItm(j).Ch = 0
                    ElseIf (rcv_buf(2) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Selected = True
                        GLB_GrpMsrItm(j).Ch = 1
                    ElseIf (rcv_buf(3) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Selected = True
                        GLB_GrpMsrItm(j).Ch = 2
                    ElseIf (rcv_buf(4) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Selected = True
                        GLB_GrpMsrItm(j).Ch = 3
                    End If
                ElseIf GLB_GrpMsrItm(j).Syurui = GrpMsrItmSyurui.DigitalSignalPackage Then
                    If rcv_buf(1) = GLB_GrpMsrItm(j).ShingouNo Then
                        GLB_GrpMsrItm(j).Ch = 0
                    ElseIf (rcv_buf(2) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Ch = 1
                    ElseIf (rcv_buf(3) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Ch = 2
                    ElseIf (rcv_buf(4) = GLB_GrpMsrItm(j).ShingouNo) Then
                        GLB_GrpMsrItm(j).Ch = 3
                    End If
                End If
            Next

            MSDA_RecvMesItem = -1

        End If

    End Function
    ''' <summary>
    ''' Sends up to 16 visible, selected digital signal numbers whose Ch equals the given channel,
    ''' in send_buf(1) to send_buf(16). It returns 0 on success and -1 on failure.
    ''' </summary>
    Public Function MSDA_SendDigitalMesItem(ByRef Ch As Int16, ByRef ErrByt As Int16) As Int16

        Dim Cnt As Int16        '送信するデジタル信号数
        Dim i As Int16
        Dim lp1 As Int16

        d_axis = GLB_axis_no
        d_cmd = 10
        d_mode = 8
        d_N = 17
        d_RN = 18
        send_buf(0) = &H0           'リクエストクリア

        Cnt = 0
        '指定チャネルのデジタル信号を検索
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If (GLB_GrpMsrItm(i).Visible = True) And _
               (GLB_GrpMsrItm(i).Selected = True) And _
               (GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignal) And _
               (GLB_GrpMsrItm(i).Ch = Ch) Then
                Cnt = Cnt + 1
                send_buf(Cnt) = GLB_GrpMsrItm(i).ShingouNo
            End If
            If Cnt >= 16 Then
                Exit For
            End If
        Next

        ' With no matching signal, nothing is transmitted. The function returns -1 with ErrByt set
        ' to 0, so callers cannot tell this apart from a driver error by the return value alone.
        If Cnt = 0 Then
            ErrByt = 0
            MSDA_SendDigitalMesItem = -1
        Else
            '残りは最後の信号番号で埋める
            If Cnt < 16 Then
                ' Padding repeats the last number found. For example, signals 4, 5 and 9 are sent
                ' as 4, 5, 9 followed by thirteen more 9s.
                For lp1 = (Cnt + 1) To 16
                    send_buf(lp1) = send_buf(Cnt)
                Next
            End If

            If COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, -1, 0, 0) = -1 Then
                ErrByt = COM_GetErr(0)
                MSDA_SendDigitalMesItem = -1
            Else
                MSDA_SendDigitalMesItem = 0
                Void = MSDA_Lock(False)
            End If
        End If

    End Function
End Module
End Namespace
