Option Strict Off
Option Explicit On

Namespace Project1
''' <summary>
''' The program's link to the drive: opens and closes the port, sets its time-outs, and exchanges one
''' command block at a time through the wrappers in RsDmy over RS-232 (PTM), USB (PTUDL) or Wi-Fi
''' (PTWDL), as chosen by GLB_ComEnable and GLB_CommType when the link was opened. A reply ends with
''' the drive's status byte, which COM_Err, COM_ErrExcept and COM_GetErr test.
''' </summary>
Module com

    Public Enum PortMode
        None = 0
    End Enum

    Public Enum enumPort
        enumNone = 0
    End Enum

    Public Enum WifiParaIndex
        idxSSID
        idxPassWord
        idxSpec
        idxCountryCode
        idxSubNetmask
        idxGateway
        idxIPAddr
        idxNickName
        idxPinCode
    End Enum

    Public Enum UserdataID
        idPinCodeData = 0
        idPassWordData = 1
    End Enum

    'コマンド・モード番号
    Public Const CMD_0 As Short = 0
    Public Const CMD_3 As Short = 3
    Public Const CMD_9 As Short = 9
    Public Const CMD_2_7_IO_MON_IN As Short = 7
    Public Const CMD_2_8_IO_MON_OT As Short = 8
    Public Const CMD_2_9_MONITOR As Short = 9
    Public Const CMD_3_10_ALLMOND_ASSESS_INFO As Short = 10
    Public Const CMD_9_0_ALARM_MON As Short = 0
    Public Const CMD_9_2_HIST As Short = 2
    Public Const CMD_9_10_ALLMOND_ASSESS_INFO As Short = 10
    Public Const CMD_9_13_SEL_STATUS As Short = 13
    Public Const CMD_9_14_RECV_ALMINFO As Short = 14
    Public Const CMD_10_0_AUTO As Short = 0
    Public Const CMD_10_2_TRIG As Short = 2
    Public Const CMD_10_3_TRANS_GRAPH As Short = 3

    ''' <summary>Status bits that com sets itself: no reply (&amp;H80), and no port (&amp;H10 with it).</summary>
    Private Const ERR_NO_REPLY As Byte = &H80
    Private Const ERR_PORT As Byte = &H90
    Private Const MAX_RCV As Short = 255

    '通信バッファ
    Public send_buf(1023) As Byte
    Public rcv_buf(1023) As Byte
    Public t_send_buf(1023) As Byte
    Public t_rcv_buf(1023) As Byte
    Public b_send_buf(1023) As Byte
    Public b_rcv_buf(1023) As Byte

    '通信指令
    Public d_axis, d_cmd, d_mode, d_N, d_RN As Short
    Public m_d_axis, m_d_cmd, m_d_mode, m_d_N, m_d_RN As Short

    '通信ポート
    Public PTM As Integer
    Public GLB_Port As Integer
    Public GLB_Baud As Integer
    Public GLB_Baud_High As Boolean
    Public GLB_MaxPort As Short
    Public GLB_IPAddr As String = ""
    Public GLB_DongleVersion As String = ""
    Public ComResume As Boolean
    Public DspComPortConnection As Boolean
    Public ChkA6Supported As Boolean
    Public Const RS485SetDefVersion As String = "2.00"

    'タイムアウト(ms)・リトライ
    Public GLB_TimeOutT1_RS232C As Integer = 1000
    Public GLB_TimeOutT2 As Integer = 1000
    Public GLB_retryNo As Short = 3
    Public GLB_T1AxisScan_RS232C As Integer = 200
    Public GLB_T2AxisScan As Integer = 200
    Public GLB_RetryAxisScan As Short = 1
    Public GLB_TimeOutT1_RS485 As Integer = 1000
    Public GLB_TimeOutT2_RS485 As Integer = 1000
    Public GLB_retryNo_RS485 As Short = 3
    Public GLB_T1AxisScan_RS485 As Integer = 200
    Public GLB_T2AxisScan_RS485 As Integer = 200
    Public GLB_RetryAxisScan_RS485 As Short = 1
    Public GLB_TimeOutT1_USB As Integer = 1000
    Public GLB_T1AxisScan_USB As Integer = 200
    Public GLB_T1EepWrite_USB As Integer = 5000
    Public GLB_T1AutoScan_USB As Integer = 200
    Public GLB_TimeOutT1_WIFI As Integer = 2000
    Public GLB_T1AxisScan_WIFI As Integer = 500
    Public GLB_T1EepWrite_WIFI As Integer = 5000
    Public GLB_T1AutoScan_WIFI As Integer = 500
    Public GLB_TimeOutT1_Selretia As Integer = 1000
    Public GLB_NumOfRetry As Integer = 5

    'Wi-Fi 暗号化・PIN
    Public GLB_AmpPinCode As String = ""
    Public GLB_NewPinCode As String = ""
    Public GLB_PinCodeData(15) As Byte
    Public PinCode_buf(15) As Byte
    Public EncyData_buf(31) As Byte
    Public DecyData_buf(63) As Byte
    Public GLB_AmpSumBuf(3) As Byte
    Public GLB_AmpInfoBuf(99) As Byte

    Private m_Link As EnumComEnable
    Private m_Lock As Integer
    Private m_Err As Byte
    Private m_tErr As Byte

#Region "Open / Close"

    ''' <summary>
    ''' Opens the port for the chosen interface and sets the default time-outs. RS-232 opens COM Port
    ''' at Baud; USB opens drive Port - 1 and Wi-Fi GLB_IPAddr on Port, both returning the handle in
    ''' Baud. True when the link is open.
    ''' </summary>
    Public Function COM_Open(ByVal Port As Integer, ByRef Baud As Integer, Optional ByVal ErrDsp As Boolean = True) As Boolean
        Dim ok As Boolean
        COM_Close()
        If GLB_ComEnable = EnumComEnable.UseRs232C Then
            ok = COM_OpenRaw(Port, Baud) <> 0
        ElseIf GLB_CommType = EnumCommType.usewifi Then
            ok = COM_OpenRaw_Wifi2(GLB_IPAddr, Port, Baud) = PTWDL_ER_OK
        Else
            ok = COM_OpenRaw_Usb2(Port - 1, Baud) = PTUDL_ER_OK
        End If
        If ok Then
            COM_SetTimeOutDefault()
            Return True
        End If
        If ErrDsp Then
            MsgBox(rm.GetString("com_com_COM_Open_AppUsing").ToString, MsgBoxStyle.OkOnly, rm.GetString("CommunicationError").ToString)
        End If
        Return False
    End Function

    ''' <summary>Opens RS-232 port P at baud B without checks. Returns the handle, 0 on failure.</summary>
    Public Function COM_OpenRaw(ByVal P As Integer, ByVal B As Integer) As Integer
        PTM = PTM_Open(CShort(P), B)
        m_Link = EnumComEnable.UseRs232C
        Return PTM
    End Function

    ''' <summary>Connects USB drive AmpNo (0-based). Returns the driver's code, 0 when connected.</summary>
    Public Function COM_OpenRaw_Usb2(ByVal AmpNo As Integer, ByRef hAmp As Integer) As UInteger
        Dim h As IntPtr
        Dim rc As UInteger = PTUDL_Connect(CByte(AmpNo), h)
        If rc = PTUDL_ER_OK Then
            PTM = h.ToInt32()
            hAmp = PTM
            m_Link = EnumComEnable.UseUsb
        End If
        Return rc
    End Function

    ''' <summary>Connects the Wi-Fi drive at IpAddr:Port. Returns the driver's code, 0 when connected.</summary>
    Public Function COM_OpenRaw_Wifi2(ByVal IpAddr As String, ByVal Port As Integer, ByRef hAmp As Integer) As UInteger
        Dim h As IntPtr
        Dim rc As UInteger = PTWDL_Connect(IpAddr, CUShort(Port), h)
        If rc = PTWDL_ER_OK Then
            PTM = h.ToInt32()
            hAmp = PTM
            m_Link = EnumComEnable.UseWifi
        End If
        Return rc
    End Function

    Public Sub COM_Close()
        If PTM <> 0 Then
            Select Case m_Link
                Case EnumComEnable.UseRs232C
                    PTM_Close(PTM)
                Case EnumComEnable.UseUsb
                    PTUDL_Disconnect(CType(PTM, IntPtr))
                Case EnumComEnable.UseWifi
                    PTWDL_Disconnect(CType(PTM, IntPtr))
            End Select
        End If
        PTM = PortMode.None
    End Sub

#End Region

#Region "Time-outs"

    Private Sub SetTimeOut(ByVal T1 As Integer, ByVal T2 As Integer, ByVal Retry As Short, ByVal T1Usb As Integer, ByVal T1Wifi As Integer)
        If PTM = 0 Then Exit Sub
        Select Case m_Link
            Case EnumComEnable.UseRs232C
                PTM_SetT1(PTM, T1)
                PTM_SetT2(PTM, T2)
                PTM_SetRty(PTM, Retry)
            Case EnumComEnable.UseUsb
                PTUDL_SetTimeout(CType(PTM, IntPtr), CUInt(T1Usb))
            Case EnumComEnable.UseWifi
                PTWDL_SetTimeout(CType(PTM, IntPtr), CUInt(T1Wifi))
        End Select
    End Sub

    Public Sub COM_SetTimeOutDefault()
        If GLB_CommType = EnumCommType.use485 Then
            SetTimeOut(GLB_TimeOutT1_RS485, GLB_TimeOutT2_RS485, GLB_retryNo_RS485, GLB_TimeOutT1_USB, GLB_TimeOutT1_WIFI)
        Else
            SetTimeOut(GLB_TimeOutT1_RS232C, GLB_TimeOutT2, GLB_retryNo, GLB_TimeOutT1_USB, GLB_TimeOutT1_WIFI)
        End If
    End Sub

    Public Sub COM_SetTimeOutAxis()
        If GLB_CommType = EnumCommType.use485 Then
            SetTimeOut(GLB_T1AxisScan_RS485, GLB_T2AxisScan_RS485, GLB_RetryAxisScan_RS485, GLB_T1AxisScan_USB, GLB_T1AxisScan_WIFI)
        Else
            SetTimeOut(GLB_T1AxisScan_RS232C, GLB_T2AxisScan, GLB_RetryAxisScan, GLB_T1AxisScan_USB, GLB_T1AxisScan_WIFI)
        End If
    End Sub

    Public Sub COM_SetTimeEepWrite()
        SetTimeOut(GLB_TimeOutT1_RS232C, GLB_TimeOutT2, GLB_retryNo, GLB_T1EepWrite_USB, GLB_T1EepWrite_WIFI)
    End Sub

    Public Sub COM_SetTimeOutAuto()
        SetTimeOut(GLB_T1AxisScan_RS232C, GLB_T2AxisScan, GLB_RetryAxisScan, GLB_T1AutoScan_USB, GLB_T1AutoScan_WIFI)
    End Sub

#End Region

#Region "Exchange"

    ''' <summary>
    ''' Sends one block (send_buf, N bytes) and receives RN bytes into rcv_buf, the last of them the
    ''' drive's status; RN &lt; 0 takes a reply of any length. Retry &lt;&gt; 0 repeats an unanswered
    ''' block up to GLB_NumOfRetry times. Status bits in ErrMask count as a failure and are logged.
    ''' Returns -1 on a good reply and 0 otherwise; Rsts gets the status, N the received length.
    ''' </summary>
    Public Function COM_DriverAccess(ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short,
                                     Optional ByVal Retry As Short = -1, Optional ByRef Rsts As Short = 0, Optional ByVal ErrMask As Short = &HFF) As Short
        Dim ok As Boolean = Access(False, Axis, cmd, mode, N, RN, Retry, ErrMask, m_Err)
        Rsts = m_Err
        Return If(ok, -1S, 0S)
    End Function

    ''' <summary>One exchange with no retry and no status check. -1 when a reply came.</summary>
    Public Function COM_DriverAccessRaw_Com(ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short) As Short
        Return If(Exchange(False, Axis, cmd, mode, N, RN, m_Err), -1S, 0S)
    End Function

    ''' <summary>COM_DriverAccess on t_send_buf / t_rcv_buf. True on a good reply: its callers take it as Boolean, Short (Not) and Byte.</summary>
    Public Function t_COM_DriverAccess(ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short,
                                       Optional ByVal Retry As Short = -1, Optional ByRef Rsts As Short = 0, Optional ByVal ErrMask As Short = &HFF) As Boolean
        Dim ok As Boolean = Access(True, Axis, cmd, mode, N, RN, Retry, ErrMask, m_tErr)
        Rsts = m_tErr
        Return ok
    End Function

    ''' <summary>COM_DriverAccess on b_send_buf / b_rcv_buf.</summary>
    Public Function b_COM_DriverAccess(ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short,
                                       Optional ByVal Retry As Short = -1, Optional ByRef Rsts As Short = 0, Optional ByVal ErrMask As Short = &HFF) As Short
        Array.Copy(b_send_buf, send_buf, send_buf.Length)
        b_COM_DriverAccess = COM_DriverAccess(Axis, cmd, mode, N, RN, Retry, Rsts, ErrMask)
        Array.Copy(rcv_buf, b_rcv_buf, rcv_buf.Length)
    End Function

    ''' <summary>The retry and status check of COM_DriverAccess and t_COM_DriverAccess.</summary>
    Private Function Access(ByVal t As Boolean, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short,
                            ByVal Retry As Short, ByVal ErrMask As Short, ByRef Err As Byte) As Boolean
        Dim tries As Integer = If(Retry <> 0, Math.Max(1, GLB_NumOfRetry), 1)
        Dim ok As Boolean
        For i As Integer = 1 To tries
            ok = Exchange(t, Axis, cmd, mode, N, RN, Err)
            If ok Then Exit For
        Next
        If ok AndAlso (Err And ErrMask) <> 0 Then
            FrmLog.log(rm.GetString("com_com_COM_DriverAccess_CommCmd").ToString & Hex(cmd) & rm.GetString("com_com_COM_DriverAccess_Mode").ToString & Hex(mode) & " : " & Hex(Err), 1)
            ok = False
        End If
        Return ok
    End Function

    ''' <summary>
    ''' One exchange over the open link through RsDmy. True when a reply came; Err gets its status
    ''' byte and N its length, or ERR_NO_REPLY / ERR_PORT when none came.
    ''' </summary>
    Private Function Exchange(ByVal t As Boolean, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef N As Short, ByVal RN As Short, ByRef Err As Byte) As Boolean
        Dim rbuf() As Byte = If(t, t_rcv_buf, rcv_buf)
        Dim sbuf() As Byte = If(t, t_send_buf, send_buf)
        Dim size As Short = If(RN < 0, MAX_RCV, RN)
        Dim result As Short
        If PTM = 0 AndAlso FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then
            Err = ERR_PORT
            Return False
        End If
        If size > 0 Then rbuf(size - 1) = 0
        Select Case If(PTM = 0, GLB_ComEnable, m_Link)
            Case EnumComEnable.UseRs232C
                Dim ra, rc, rmd As Short
                If t Then
                    If t_PTM_SndCmd2(PTM, Axis, cmd, mode, sbuf(0), N) = PTM_OK Then result = t_PTM_RcvCmd2(PTM, ra, rc, rmd, rbuf(0), size)
                Else
                    If PTM_SndCmd2(PTM, Axis, cmd, mode, sbuf(0), N) = PTM_OK Then result = PTM_RcvCmd2(PTM, ra, rc, rmd, rbuf(0), size)
                End If
            Case EnumComEnable.UseWifi
                If t Then
                    result = t_PTWDL_SndCmdAndRcvRsp2(PTM, Axis, cmd, mode, sbuf(0), N, rbuf(0), size)
                Else
                    result = PTWDL_SndCmdAndRcvRsp2(PTM, Axis, cmd, mode, sbuf(0), N, rbuf(0), size)
                End If
            Case Else
                If t Then
                    result = t_PTUDL_SndCmdAndRcvRsp2(PTM, Axis, cmd, mode, sbuf(0), N, rbuf(0), size)
                Else
                    result = PTUDL_SndCmdAndRcvRsp2(PTM, Axis, cmd, mode, sbuf(0), N, rbuf(0), size)
                End If
        End Select
        Err = If(size > 0, rbuf(size - 1), CByte(0))
        If result = PTM_OK Then N = size : Return True
        If Err = 0 Then Err = ERR_NO_REPLY
        Return False
    End Function

    ''' <summary>True when the last reply's status has any bit of Mask.</summary>
    Public Function COM_Err(ByVal Mask As Byte) As Boolean
        Return (m_Err And Mask) <> 0
    End Function

    ''' <summary>True when the last reply's status has any bit outside Mask.</summary>
    Public Function COM_ErrExcept(ByVal Mask As Byte) As Boolean
        Return (m_Err And Not Mask) <> 0
    End Function

    ''' <summary>The last reply's status without the bits of Mask (0 gives the whole status).</summary>
    Public Function COM_GetErr(ByVal Mask As Byte) As Byte
        Return m_Err And Not Mask
    End Function

    Public Function t_COM_Err(ByVal Mask As Byte) As Boolean
        Return (m_tErr And Mask) <> 0
    End Function

    Public Function t_COM_GetErr(ByVal Mask As Byte) As Byte
        Return m_tErr And Not Mask
    End Function

#End Region

#Region "Lock / link state"

    ''' <summary>Each window that needs the link alone takes its own bit; others skip their polling while any is held.</summary>
    Public Sub COM_Lock(ByVal Bit As Integer)
        m_Lock = m_Lock Or Bit
    End Sub

    Public Sub COM_UnLock(ByVal Bit As Integer)
        m_Lock = m_Lock And Not Bit
    End Sub

    Public Function COM_IsLock() As Boolean
        Return m_Lock <> 0
    End Function

    ''' <summary>The heartbeat got no answer: close the link and let the main window retry; the setup wizard goes offline.</summary>
    Public Sub CommunicationFail()
        Panaterm.SetHeartBeat(False)
        COM_Close()
        Panaterm.SetComRetry(True)
        Panaterm.PicComWaiting.Visible = True
        Panaterm.lblComStatus.Text = rm.GetString("Panaterm_lblComStatus_WAIT")
        If UTY_IsLoad("FrmWizard") Then FrmWizard.ConnectError()
    End Sub

    ''' <summary>A retry found the drive again: the link is back, its heartbeat runs and the setup wizard goes online.</summary>
    Public Sub CommunicationResume()
        ComResume = True
        Panaterm.SetComRetry(False)
        Panaterm.SetHeartBeat(True)
        Panaterm.PicComConnect.Visible = True
        If UTY_IsLoad("FrmWizard") Then FrmWizard.ConnectResume()
    End Sub

    ''' <summary>The user chose to stay offline: the link is closed and forgotten.</summary>
    Public Sub CommunicationEnd()
        Panaterm.SetHeartBeat(False)
        COM_Close()
        GLB_Port = 0
        GLB_Baud = 0
        GLB_OK = 0
        If UTY_IsLoad("FrmWizard") Then FrmWizard.ConnectEnd()
    End Sub

    ''' <summary>The gantry window takes the device: the heartbeat stops and the link is released.</summary>
    Public Sub CommunicationFail_forGantry()
        Panaterm.SetHeartBeat(False)
        COM_Close()
    End Sub

    ''' <summary>The gantry window gave the device back and the first retry failed: keep retrying.</summary>
    Public Sub CommunicationResume_forGantry()
        Panaterm.PicComWaiting.Visible = True
        Panaterm.lblComStatus.Text = rm.GetString("Panaterm_lblComStatus_WAIT")
    End Sub

#End Region

    ''' <summary>
    ''' The driver test of the debug settings: pings the RS-232 driver, opens the current port, sends
    ''' command 0 to the current axis and reads its reply, then closes, reporting each step.
    ''' </summary>
    Public Sub COM_Test()
        Dim title As String = rm.GetString("com_com_COM_Test_TestCom1").ToString
        If MsgBox(rm.GetString("com_com_COM_Test_WantTest").ToString, MsgBoxStyle.YesNo, title) <> MsgBoxResult.Yes Then Exit Sub
        Dim h, rc As Integer
        Dim ax, cm, md, sz As Short
        MsgBox(rm.GetString("com_com_COM_Test_PingGo").ToString, , title)
        rc = PTM_Ping(0)
        MsgBox(rm.GetString("com_com_COM_Test_PingRc").ToString & rc, , title)
        MsgBox(rm.GetString("com_com_COM_Test_PTMOpenGo").ToString, , title)
        h = PTM_Open(CShort(GLB_Port), GLB_Baud)
        MsgBox(rm.GetString("com_com_COM_Test_PTMOpenPTM").ToString & h, , title)
        If h <> 0 Then
            MsgBox(rm.GetString("com_com_COM_Test_PTM_SndCmd2Go").ToString, , title)
            rc = PTM_SndComCmd2(h, GLB_axis_no, 0, 0, send_buf(0), 0)
            MsgBox(rm.GetString("com_com_COM_Test_PTM_SndCmd2Rc").ToString & rc, , title)
            MsgBox(rm.GetString("com_com_COM_Test_PTM_RcvCmd2Go").ToString, , title)
            sz = 1
            rc = PTM_RcvComCmd2(h, ax, cm, md, rcv_buf(0), sz)
            MsgBox(rm.GetString("com_com_COM_Test_PTM_RcvCmd2Rc").ToString & rc & rm.GetString("com_com_COM_Test_N").ToString & sz, , title)
            MsgBox(rm.GetString("com_com_COM_Test_PTM_CloseGo").ToString, , title)
            rc = PTM_Close(h)
            MsgBox(rm.GetString("com_com_COM_Test_PTM_CloseRc").ToString & rc, , title)
        End If
        MsgBox(rm.GetString("com_com_COM_Test_PTM_CloseAllGo").ToString, , title)
        rc = PTM_CloseAll()
        MsgBox(rm.GetString("com_com_COM_Test_PTM_CloseAllRc").ToString & rc, , rm.GetString("com_com_COM_Test_TestCom2").ToString)
    End Sub

End Module
End Namespace
