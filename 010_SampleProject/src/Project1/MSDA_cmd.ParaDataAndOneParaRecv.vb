' Reads parameter values from the device through COM_DriverAccess. Every call goes through the
' shared d_axis, d_cmd, d_mode, d_N and d_RN fields and the send_buf and rcv_buf buffers, so each
' request must be set up and its reply parsed before the next call overwrites them. The page-level
' routines walk GLB_ParaMenu page by page and collect up to eight assortment and number pairs.
' Each batch goes to a private reader that tries one bulk request and falls back to one request
' per parameter, storing results in GLB_PrevUserData by axis. The single-parameter readers store
' into GLB_user_data instead.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module MSDA_cmd

    ''' <summary>
    ''' Sends at most eight pairs in one mode-7 request. It returns False only when a fallback read
    ''' fails and COM_Err says to stop.
    ''' </summary>
    Private Function MSDA_RecvUserParaData(ByRef Paras() As Project1.Glb0.Para, ByRef Axis As Short) As Boolean
        MSDA_RecvUserParaData = False

        d_axis = Glb0.GLB_axis_no
        d_cmd = 7
        d_mode = 7
        d_N = 16
        d_RN = 129
        Dim rslt As Short
        Dim cnt As Short
        ' Each slot takes two bytes, and unused slots are padded with &HFF pairs so the request is
        ' always 16 bytes, matching d_N. For example, three Paras fill send_buf(0..5) and bytes 6
        ' to 15 become &HFF.
        For ii As Short = 0 To 7
            If ii <= UBound(Paras) Then
                send_buf(2 * ii) = Paras(ii).assortment
                send_buf(2 * ii + 1) = Paras(ii).no
            Else
                send_buf(2 * ii) = &HFF
                send_buf(2 * ii + 1) = &HFF
            End If
        Next ii
        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &HFFFFS, &H0S, &H80S)
        FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & rslt, 1)
        Dim r_assort As Short
        Dim r_no As Short
        ' Not on a Short is bitwise, so this branch runs for every rslt except -1 (True). Only a
        ' True result is treated as a full bulk reply.
        If Not rslt Then
            ' Fallback reads each parameter alone with mode 6. A failed read asks COM_Err(&H8)
            ' whether to abort with False or skip that parameter.
            For ii As Short = 0 To UBound(Paras)
                d_axis = Glb0.GLB_axis_no
                d_cmd = 7
                d_mode = 6
                d_N = 2
                d_RN = 17
                send_buf(0) = Paras(ii).assortment
                send_buf(1) = Paras(ii).no
                rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &HFFFFS, &H0S, &H80S)
                If (rslt <> 0) Then
                    'set buffer
                    cnt = 0 '1 primary byte
                    r_assort = rcv_buf(cnt)
                    r_no = rcv_buf(cnt + 1)
                    cnt += 2
                    ' The key is the assortment and number echoed in the reply, not the requested
                    ' pair. The next four bytes form the value and are passed to UTY_BtoL highest
                    ' offset first.
                    GLB_PrevUserData(Axis, r_assort, r_no) = UTY_BtoL(rcv_buf(cnt + 3), rcv_buf(cnt + 2), rcv_buf(cnt + 1), rcv_buf(cnt))
                    ' These advances walk the rest of the 16-byte record; here they have no effect
                    ' because cnt resets for the next parameter.
                    cnt += 4
                    cnt += 4
                    cnt += 4
                    cnt += 2
                Else
                    If Not COM_Err(&H8S) Then Exit Function
                End If
            Next ii
        Else
            'set buffer

            cnt = 0
            ' Records sit back to back, 16 bytes each (2+4+4+4+2), so record k starts at 16k. For
            ' ii = 1 the echo is at bytes 16 and 17 and the value at bytes 18 to 21.
            For ii As Short = 0 To 7
                If ii <= UBound(Paras) Then
                    r_assort = rcv_buf(cnt)
                    r_no = rcv_buf(cnt + 1)
                    cnt += 2
                    GLB_PrevUserData(Axis, r_assort, r_no) = UTY_BtoL(rcv_buf(cnt + 3), rcv_buf(cnt + 2), rcv_buf(cnt + 1), rcv_buf(cnt))
                    cnt += 4
                    cnt += 4
                    cnt += 4
                    cnt += 2
                End If
            Next ii
        End If

        MSDA_RecvUserParaData = True
    End Function

    ''' <summary>
    ''' Axis is an Object here and is converted to Short when passed ByRef to the private overload,
    ''' which Option Strict Off allows.
    ''' </summary>
    Public Function MSDA_RecvSystemParaData(ByRef PageFrom As Short, ByRef PageTo As Short, ByRef Axis As Object) As Boolean
        MSDA_RecvSystemParaData = False

        Dim ii As Integer

        Dim rcv_bs As Integer
        Dim rcv_be As Integer
        Dim Paras(7) As Glb0.Para

        For page_no As Short = PageFrom To PageTo
            ' Pages 32 to 76 only show a different status text; the read path is the same.
            Select Case page_no
                Case 32 To 76
                    Project1.Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvGPParaData_32_Axis"))
                Case Else
                    Project1.Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvSystemParaData_32_Axis"))

            End Select
            ' For example, with PageFrom 10 and PageTo 14, page 12 reports step 3 of 5.
            Project1.Panaterm.UpdPbar(page_no - PageFrom + 1, PageTo - PageFrom + 1)
            Glb0.GLB_SelretiaDoEvents()
            ii = -1
            ' A return of -1 from MSDA_RecvParaNoMax becomes -2 here. If COM_Err lets the run
            ' continue, the inner loop has no iterations and the page is skipped.
            rcv_be = MSDA_RecvParaNoMax(page_no) - 1
            If (rcv_be = -2) And Not COM_Err(&H80S) Then Exit Function

            For rcv_bs = 0 To rcv_be
                ii = ii + 1
                Paras(ii).assortment = GLB_ParaMenu(page_no, rcv_bs).assortment
                Paras(ii).no = GLB_ParaMenu(page_no, rcv_bs).no
                ' A full batch is read at once and ii restarts. Paras is reused, so earlier
                ' entries stay in it until they are overwritten.
                If ii = 7 Then
                    If Not MSDA_RecvSystemParaData(Paras, Axis) Then Exit Function
                    ii = -1
                End If
            Next rcv_bs

            ' The partial batch is copied into an exactly sized array, so the reader pads with
            ' &HFF rather than resending old entries. For example, 19 entries are read as 8, 8,
            ' then a 3-element array.
            If ii > -1 Then
                Dim newParas(ii) As Glb0.Para
                System.Array.Copy(Paras, newParas, ii + 1)
                If Not MSDA_RecvSystemParaData(newParas, Axis) Then Exit Function
            End If
        Next page_no

        Project1.Panaterm.UpdStat("")
        MSDA_RecvSystemParaData = True
    End Function


    ''' <summary>
    ''' Works like MSDA_RecvUserParaData, but uses mode 10 for the bulk request and mode 9 for
    ''' single reads.
    ''' </summary>
    Private Function MSDA_RecvSystemParaData(ByRef Paras() As Project1.Glb0.Para, ByRef Axis As Short) As Boolean
        MSDA_RecvSystemParaData = False

        d_axis = Glb0.GLB_axis_no
        d_cmd = 7
        d_mode = 10
        d_N = 16
        d_RN = 129
        Dim rslt As Short
        Dim cnt As Short
        For ii As Short = 0 To 7
            If ii <= UBound(Paras) Then
                send_buf(2 * ii) = Paras(ii).assortment
                send_buf(2 * ii + 1) = Paras(ii).no
            Else
                send_buf(2 * ii) = &HFF
                send_buf(2 * ii + 1) = &HFF
            End If
        Next ii
        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &HFFFFS, &H0S, &H80S)
        FrmLog.log(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_SendUserPara_Recive").ToString & rslt, 1)
        Dim r_assort As Short
        Dim r_no As Short
        If Not rslt Then
            For ii As Short = 0 To UBound(Paras)
                d_axis = Glb0.GLB_axis_no
                d_cmd = 7
                d_mode = 9
                d_N = 2
                d_RN = 17
                send_buf(0) = Paras(ii).assortment
                send_buf(1) = Paras(ii).no
                rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &HFFFFS, &H0S, &H80S)
                If (rslt <> 0) Then
                    'set buffer
                    cnt = 0 '1 primary byte
                    r_assort = rcv_buf(cnt)
                    r_no = rcv_buf(cnt + 1)
                    cnt += 2
                    GLB_PrevUserData(Axis, r_assort, r_no) = UTY_BtoL(rcv_buf(cnt + 3), rcv_buf(cnt + 2), rcv_buf(cnt + 1), rcv_buf(cnt))
                    cnt += 4
                    cnt += 4
                    cnt += 4
                    cnt += 2
                Else
                    If Not COM_Err(&H8S) Then Exit Function
                End If
            Next ii
        Else
            'set buffer

            cnt = 0
            For ii As Short = 0 To 7
                If ii <= UBound(Paras) Then
                    r_assort = rcv_buf(cnt)
                    r_no = rcv_buf(cnt + 1)
                    cnt += 2
                    GLB_PrevUserData(Axis, r_assort, r_no) = UTY_BtoL(rcv_buf(cnt + 3), rcv_buf(cnt + 2), rcv_buf(cnt + 1), rcv_buf(cnt))
                    cnt += 4
                    cnt += 4
                    cnt += 4
                    cnt += 2
                End If
            Next ii
        End If

        MSDA_RecvSystemParaData = True
    End Function
    ''' <summary>
    ''' Reads one value with mode 0. On failure it returns False without consulting COM_Err.
    ''' </summary>
    Public Function MSDA_RecvOnePara(ByVal Assort As Short, ByVal No As Short) As Boolean

        MSDA_RecvOnePara = False

        d_axis = Glb0.GLB_axis_no
        d_cmd = 7
        d_mode = 0
        d_N = 2
        d_RN = 5
        Dim ba_assort As Short
        Dim ba_no As Short
        Dim rslt As Short

        ' Only the low byte of each index is sent and used as the table key; for example, Assort
        ' 300 becomes 44.
        ba_assort = Assort And &HFFS
        ba_no = No And &HFFS

        send_buf(0) = ba_assort
        send_buf(1) = ba_no

        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &H0S, &H0S, &HFFS)
        ' With Option Strict Off, True compares as -1, so any other nonzero result counts as
        ' failure.
        If rslt = True Then
            ' The reply holds only the four value bytes, starting at rcv_buf(0), with no echoed
            ' pair.
            GLB_user_data(ba_assort, ba_no) = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
        Else
            Return MSDA_RecvOnePara
        End If

        MSDA_RecvOnePara = True
    End Function
    ''' <summary>
    ''' Same as MSDA_RecvOnePara but uses mode 3, and also writes to GLB_user_data.
    ''' </summary>
    Public Function MSDA_RecvOneSysPara(ByVal Assort As Short, ByVal No As Short) As Boolean

        MSDA_RecvOneSysPara = False

        d_axis = Glb0.GLB_axis_no
        d_cmd = 7
        d_mode = 3
        d_N = 2
        d_RN = 5
        Dim ba_assort As Short
        Dim ba_no As Short
        Dim rslt As Short

        ba_assort = Assort And &HFFS
        ba_no = No And &HFFS

        send_buf(0) = ba_assort
        send_buf(1) = ba_no

        rslt = COM_DriverAccess(d_axis, d_cmd, d_mode, d_N, d_RN, &H0S, &H0S, &HFFS)
        If rslt = True Then
            GLB_user_data(ba_assort, ba_no) = UTY_BtoL(rcv_buf(3), rcv_buf(2), rcv_buf(1), rcv_buf(0))
        Else
            Return MSDA_RecvOneSysPara
        End If

        MSDA_RecvOneSysPara = True
    End Function

    Public Function MSDA_RecvOneGpPara(ByVal Assort As Short, ByVal No As Short, writef As Boolean) As Boolean
        MSDA_RecvOneGpPara = False

        ' Only assortments 32 to 76 with writef set use the mode-3 read; every other case uses
        ' mode 0.
        Select Case Assort
            Case 32 To 76
                If writef Then
                    Return MSDA_RecvOneSysPara(Assort, No)
                Else
                    Return MSDA_RecvOnePara(Assort, No)
                End If
            Case Else
                Return MSDA_RecvOnePara(Assort, No)
        End Select
    End Function

    ''' <summary>
    ''' Also copies min_data, max_data and Attrib into each batch entry. GLB_ParaSync is set only
    ''' after every page has been read.
    ''' </summary>
    Public Function MSDA_RecvUserParaSeries(ByRef PageFrom As Short, ByRef PageTo As Short) As Boolean
        MSDA_RecvUserParaSeries = False

        Dim ii As Integer
        Dim rcv_bs As Integer
        Dim rcv_be As Integer
        Dim Paras(7) As Glb0.Para

        For page_no As Short = PageFrom To PageTo
            Project1.Panaterm.UpdStat(GLB15.rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_RecvUserParaData_32_Axis").ToString())
            Project1.Panaterm.UpdPbar(page_no - PageFrom + 1, PageTo - PageFrom + 1)
            Glb0.GLB_SelretiaDoEvents()

            ii = -1
            ' The count is not reduced by one here, so the failure sentinel is -1. If COM_Err
            ' allows continuing, the page is still scanned and only entries that pass the
            ' attribute check are read.
            rcv_be = MSDA_RecvParaNoMax(page_no)
            If (rcv_be = -1) And Not COM_Err(&H80S) Then Exit Function

            ' Indices 0 to 256 are all checked. An entry is read if it lies below the count or
            ' Check_GLB_ParaMenu_Attrib accepts it; otherwise its GLB_user_use flag is cleared.
            For rcv_bs = 0 To 256
                If Check_GLB_ParaMenu_Attrib(page_no, rcv_bs) = True OrElse rcv_bs < rcv_be Then
                    ii = ii + 1
                    Paras(ii).assortment = GLB_ParaMenu(page_no, rcv_bs).assortment
                    Paras(ii).no = GLB_ParaMenu(page_no, rcv_bs).no
                    Paras(ii).min_data = GLB_ParaMenu(page_no, rcv_bs).min_data
                    Paras(ii).max_data = GLB_ParaMenu(page_no, rcv_bs).max_data
                    Paras(ii).Attrib = GLB_ParaMenu(page_no, rcv_bs).Attrib


                    If ii = 7 Then
                        If Not MSDA_RecvUserParaSeries(Paras) Then Exit Function
                        ii = -1
                    End If
                Else
                    GLB_user_use(GLB_ParaMenu(page_no, rcv_bs).assortment, GLB_ParaMenu(page_no, rcv_bs).no) = False
                End If
            Next rcv_bs

            ' The leftover batch is trimmed to ii + 1 entries, as in MSDA_RecvSystemParaData.
            If ii > -1 Then
                Dim newParas(ii) As Glb0.Para
                System.Array.Copy(Paras, newParas, ii + 1)
                If Not MSDA_RecvUserParaSeries(newParas) Then Exit Function
            End If
        Next page_no

        Project1.Panaterm.UpdStat("")
        GLB_ParaSync = True
        MSDA_RecvUserParaSeries = True
    End Function

End Module
End Namespace
