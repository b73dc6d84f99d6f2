' Routes device command traffic either to the real communication layer or, when the dummy-comm
' check box on FrmSysCon is ticked, to canned response files. Each send-side function first logs
' the outgoing bytes and derives a file name and a folder suffix from mode, cmd, Axis and the
' first send bytes, storing them in the module fields file and DName. The receive and load
' routines read those fields, so a send must run before the matching receive or load. When the
' block-log check box is ticked, both directions are also written as hex text under COMLOG in the
' same layout that the load routines parse. The t_ functions repeat the whole flow against
' com.t_send_buf and com.t_rcv_buf.
Namespace Project1
Module RsDmy
    ''' <summary>
    ''' Response file name such as "0A05.txt", set by every send-side function and read by the save
    ''' and load routines. The plain and t_ functions share it, so the most recent send of either
    ''' kind decides which file a later receive uses.
    ''' </summary>
    Dim file As String
    ''' <summary>
    ''' Two-hex-digit folder suffix for the dummy response folder COMTEST&lt;DName&gt;. It is set at
    ''' the same moment as file.
    ''' </summary>
    Dim DName As String

    ''' <summary>
    ''' Formats a byte as two uppercase hex digits followed by a comma. Padding with "00" and
    ''' keeping the right two characters turns Hex(5) = "5" into "05", and Hex(255) = "FF" stays
    ''' "FF".
    ''' </summary>
    Function hex2(ByVal i As Byte) As String
        Dim a As String
        a = Right$("00" & Hex(i), 2) & ","
        hex2 = a
    End Function

    ''' <summary>
    ''' Same two-digit hex formatting as hex2 but without the trailing comma. It is used for file
    ''' names and for the last field on a log line.
    ''' </summary>
    Function hex3(ByVal i As Byte) As String
        Dim a As String
        a = Right$("00" & Hex(i), 2)
        hex3 = a
    End Function

    ''' <summary>
    ''' Reads the next numeric field from a response file and returns it as a number.
    ''' </summary>
    Private Function GetVal(ByRef sr As StreamReaderEx) As Object
        Dim str1 As String

        ' Fields whose text begins with # are skipped, so a response file can carry annotation
        ' entries between values.
        Do
            sr.input(str1)
        Loop While Left(str1, 1) = "#"
        ' Every field is hex text. The &H prefix makes Val read it as hex, so "0A" gives 10. A
        ' missing field (end of file) or one that is not hex is an error for the caller.
        str1 = "&H" & str1
        If Not IsNumeric(str1) Then Throw New FormatException(str1)
        GetVal = Val(str1)
    End Function

    ''' <summary>
    ''' Reads the next field that does not begin with # and returns its text unconverted.
    ''' </summary>
    Private Function GetStr(ByRef sr As StreamReaderEx) As String
        Dim ss As String

        ss = " "
        Do
            sr.input(ss)
        Loop While Left(ss, 1) = "#"
        GetStr = ss
    End Function

    ''' <summary>
    ''' Receives one command block, either from the real port or from the dummy response file chosen
    ''' by the last send. It then optionally saves the block and logs it. It returns 1 on success
    ''' and 0 on failure in the dummy path; in the real path it returns whatever PTM_RcvComCmd2
    ''' returns.
    ''' </summary>
    Function PTM_RcvCmd2(ByVal PTM As Integer, ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short) As Short
        Dim kk As Short
        ' Any state other than Checked, including Indeterminate, takes the real port path.
        If FrmSysCon.ChkDmyCom.CheckState <> CheckState.Checked Then
            kk = PTM_RcvComCmd2(PTM, Axis, cmd, mode, Data, size)
        Else
            kk = LoadRcvBlk(Axis, cmd, mode, Data, size)
        End If
        Dim str As String
        ' CheckState is tested as a Boolean, so both Checked and Indeterminate turn block saving
        ' on.
        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveRcvBlk(Axis, cmd, mode, Data, size)
        End If
        str = "RECV<"
        ' The log shows com.rcv_buf, because that is the buffer SaveRcvBlk and LoadRcvBlk work on.
        UTY_CmdLog(str, Axis, cmd, mode, com.rcv_buf, size)
        PTM_RcvCmd2 = kk

    End Function

    ''' <summary>
    ''' Sends one command block. Before sending it derives file and DName, so that a following
    ''' PTM_RcvCmd2 or load call finds the matching response file.
    ''' </summary>
    Function PTM_SndCmd2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef Data As Byte, ByVal size As Short) As Short
        Dim nRet As Short
        nRet = 0
        Dim str As String
        str = "SEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.send_buf, size)
        ' Only mode 0, cmd 8 with a first payload byte of 0 selects a per-axis folder. For
        ' example, Axis 3 gives DName "03" and the folder COMTEST03. Every other command uses
        ' COMTEST00.
        If mode = 0 And cmd = &H8 And com.send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        ' The name starts with the command byte mode*16+cmd in hex. Traced examples: mode 0, cmd
        ' 10, send_buf(1)=5 gives "0A05.txt"; mode 6, cmd 10 with send bytes 1 and 2 gives
        ' "6A0102.txt"; mode 1, cmd 8 gives "1800.txt". Commands with an empty payload get the
        ' suffix "00", and all others append the first payload byte.
        file = hex3(mode * 16 + cmd)
        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.send_buf(0)) & hex3(com.send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.send_buf(1)) & ".txt"
        ElseIf size = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveSndBlk(Axis, cmd, mode, Data, size)
        End If

        ' Here only Unchecked takes the real port, so Indeterminate counts as dummy mode for
        ' sending.
        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then
            nRet = PTM_SndComCmd2(PTM, Axis, cmd, mode, Data, size)
        Else
            ' Dummy mode waits 10 ms to mimic transfer time and always reports success.
            Call Sleep(10)
            nRet = 1
        End If

        PTM_SndCmd2 = nRet

    End Function

    ''' <summary>
    ''' Sends a command and waits for its reply in a single exchange through the native
    ''' PTUDL_SndCmdAndRcvRsp. It returns 1 only when a reply passes the length and command-byte
    ''' checks and is copied into com.rcv_buf. In dummy mode it loads the reply from the response
    ''' file instead.
    ''' </summary>
    Public Function PTUDL_SndCmdAndRcvRsp2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef SndData As Byte, ByVal Sndsize As Short, ByRef RcvData As Byte, ByVal Rcvsize As Short) As Short
        Dim kk As Short
        Dim result As UInteger
        Dim str As String

        kk = 0

        str = "SEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.send_buf, Sndsize)

        If mode = 0 And cmd = &H8 And com.send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        file = hex3(mode * 16 + cmd)

        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.send_buf(0)) & hex3(com.send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.send_buf(1)) & ".txt"
        ElseIf Sndsize = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveSndBlk(Axis, cmd, mode, SndData, Sndsize)
        End If

        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then

            Dim px As Short
            Dim py As Short
            Dim i As Short

            ' Both packets carry a 3-byte header: length, axis, command byte. For example, Sndsize
            ' 2, Axis 1, mode 0, cmd 10 with payload AA BB gives PktBuf = 02 01 0A AA BB and px =
            ' 5. CByte raises an overflow error if any header value exceeds 255.
            px = Sndsize + 3
            py = Rcvsize + 3

            Dim PktBuf(px - 1) As Byte
            Dim PktBuf2(py - 1) As Byte
            For i = Sndsize - 1 To 0 Step -1
                PktBuf(i + 3) = com.send_buf(i)
            Next i
            PktBuf(0) = CByte(Sndsize)
            PktBuf(1) = CByte(Axis)
            PktBuf(2) = CByte(mode * 16 + cmd)

            ' The reply buffer is cleared so that bytes the native call does not fill read as 0.
            For i = UBound(PktBuf2) To LBound(PktBuf2) Step -1
                PktBuf2(i) = 0
            Next i

            ' Both arrays are pinned so the garbage collector cannot move them while the native
            ' code writes through pp and pp2.
            Dim ph As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp As IntPtr = ph.AddrOfPinnedObject
            Dim ph2 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf2, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp2 As IntPtr = ph2.AddrOfPinnedObject
            Dim chksum_err As Boolean
            Dim port As UShort = 0
            If com.GLB_Port <> 0 Then
                port = CUShort(com.GLB_Port - 1)
            End If
            ' There are at most three attempts. A reply whose length byte exceeds Rcvsize is
            ' turned into E0000006 and retried, as is a native E0000006. A command-byte mismatch
            ' also retries. Success and every other error code stop the loop.
            For retry As Short = 0 To 2
                chksum_err = False
                result = PTUDL_SndCmdAndRcvRsp(CType(PTM, IntPtr), px, pp, py, pp2)
                If result = 0 Then
                    If PktBuf2(0) > Rcvsize Then
                        result = &HE0000006UI
                    ElseIf PktBuf(2) <> PktBuf2(2) Then
                        chksum_err = True
                    Else
                        Exit For
                    End If
                ElseIf result = &HE0000006UI Then
                ElseIf result = &HE0000007UI Then
                    Exit For
                Else
                    Exit For
                End If
            Next retry

            ' If all three attempts end in a mismatch, result is still 0 but chksum_err stays
            ' True, so the error branch below runs.
            If result = 0 Then
                If chksum_err = False Then
                    kk = 1
                    For i = 0 To Rcvsize - 1
                        com.rcv_buf(i) = PktBuf2(i + 3)
                    Next
                    ' A short reply moves its last byte to the last expected position. For
                    ' example, Rcvsize 8 with length byte 5 puts payload bytes in PktBuf2(3..7),
                    ' and PktBuf2(5+2) is copied into rcv_buf(7).
                    If Rcvsize <> PktBuf2(0) Then
                        com.rcv_buf(Rcvsize - 1) = PktBuf2(PktBuf2(0) + 2)
                    End If
                Else
                    ' The caller sees kk = 0 and an all-zero buffer, except for the marker in the
                    ' last byte.
                    kk = 0
                    For i = 0 To Rcvsize - 1
                        com.rcv_buf(i) = 0
                    Next
                    com.rcv_buf(Rcvsize - 1) = &H90  'Check Sum Error
                End If
            Else
                kk = 0
                For i = 0 To Rcvsize - 1
                    com.rcv_buf(i) = 0
                Next
            End If

            ' The send payload is copied back from the packet, so com.send_buf reflects the packet
            ' contents after the native call.
            For i = 0 To Sndsize - 1
                com.send_buf(i) = PktBuf(i + 3)
            Next i

            ph.Free()
            ReleaseDC(IntPtr.Zero, pp)
            ph2.Free()
            ReleaseDC(IntPtr.Zero, pp2)
        Else
            Call Sleep(10)
            ' LoadRcvBlk writes the file's length, axis, cmd and mode into these locals through
            ' ByRef. The save and log below therefore use the values read from the file.
            kk = LoadRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        str = "RECV<"
        UTY_CmdLog(str, Axis, cmd, mode, com.rcv_buf, Rcvsize)
        PTUDL_SndCmdAndRcvRsp2 = kk

    End Function

    ''' <summary>
    ''' Same exchange as PTUDL_SndCmdAndRcvRsp2, but through the native PTWDL_SndCmdAndRcvRsp. It
    ''' has no local length or command-byte checks and relies on the returned code alone.
    ''' </summary>
    Public Function PTWDL_SndCmdAndRcvRsp2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef SndData As Byte, ByVal Sndsize As Short, ByRef RcvData As Byte, ByVal Rcvsize As Short) As Short
        Dim kk As Short
        Dim result As UInteger
        Dim str As String

        kk = 0

        str = "SEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.send_buf, Sndsize)

        If mode = 0 And cmd = &H8 And com.send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        file = hex3(mode * 16 + cmd)

        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.send_buf(0)) & hex3(com.send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.send_buf(1)) & ".txt"
        ElseIf Sndsize = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveSndBlk(Axis, cmd, mode, SndData, Sndsize)
        End If

        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then

            Dim px As Short
            Dim py As Short
            Dim i As Short

            px = Sndsize + 3
            py = Rcvsize + 3

            Dim PktBuf(px - 1) As Byte
            Dim PktBuf2(py - 1) As Byte
            For i = Sndsize - 1 To 0 Step -1
                PktBuf(i + 3) = com.send_buf(i)
            Next i
            PktBuf(0) = CByte(Sndsize)
            PktBuf(1) = CByte(Axis)
            PktBuf(2) = CByte(mode * 16 + cmd)

            For i = UBound(PktBuf2) To LBound(PktBuf2) Step -1
                PktBuf2(i) = 0
            Next i

            Dim ph As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp As IntPtr = ph.AddrOfPinnedObject
            Dim ph2 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf2, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp2 As IntPtr = ph2.AddrOfPinnedObject
            ' Any exception from the native call is turned into the code E000FFFF, which follows
            ' the ordinary failure path.
            Try
                ' Only E000000C is retried, up to three attempts in total. Success, E0000007 and
                ' any other code end the loop at once.
                For retry As Short = 0 To 2
                    result = PTWDL_SndCmdAndRcvRsp(CType(PTM, IntPtr), px, pp, py, pp2)
                    If result = 0 OrElse result = &HE0000007UI Then
                        Exit For
                    ElseIf result <> &HE000000CUI Then
                        Exit For
                    End If
                Next retry
            Catch ex As Exception
                result = &HE000FFFFUI
            End Try

            If result = 0 Then
                kk = 1
                For i = 0 To Rcvsize - 1
                    com.rcv_buf(i) = PktBuf2(i + 3)
                Next
                If Rcvsize <> PktBuf2(0) Then
                    ' Math.Min keeps the source index inside PktBuf2 when the reply claims more
                    ' bytes than were requested. For example, Rcvsize 4 with length byte 9 reads
                    ' PktBuf2(6), the last element. Length byte 2 reads PktBuf2(4).
                    com.rcv_buf(Rcvsize - 1) = PktBuf2(Math.Min(CShort(PktBuf2(0)), Rcvsize) + 2)
                End If
            Else
                kk = 0
                For i = 0 To Rcvsize - 1
                    com.rcv_buf(i) = 0
                Next
                ' Only E000000C marks the last byte with &H90. Other failures leave the buffer all
                ' zero.
                If result = &HE000000CUI Then
                    com.rcv_buf(Rcvsize - 1) = &H90  'Check Sum Error
                End If
            End If

            For i = 0 To Sndsize - 1
                com.send_buf(i) = PktBuf(i + 3)
            Next i

            ph.Free()
            ReleaseDC(IntPtr.Zero, pp)
            ph2.Free()
            ReleaseDC(IntPtr.Zero, pp2)
        Else
            Call Sleep(10)
            kk = LoadRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            SaveRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        str = "RECV<"
        UTY_CmdLog(str, Axis, cmd, mode, com.rcv_buf, Rcvsize)
        PTWDL_SndCmdAndRcvRsp2 = kk

    End Function

    ''' <summary>
    ''' Clears the communication channel. In dummy mode it does nothing and reports 1.
    ''' </summary>
    Public Function PTM_Clr(ByVal PTM As Integer) As Short
        Dim nRet As Short
        If FrmSysCon.ChkDmyCom.CheckState <> CheckState.Checked Then
            nRet = PTM_ClrCom(PTM)
        Else
            nRet = 1
        End If
        PTM_Clr = nRet
    End Function

    Private Sub SaveSndBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        ' With Resume Next, a failed open or write does not stop the program. Only the open
        ' failure is checked, below.
        On Error Resume Next
        Dim i, w As Short
        Dim j As Short
        Dim fd As StreamWriterEx

        fd = New StreamWriterEx(UTY_AppDataFullPath("..\comtest\COMLOG\S" & file), False, System.Text.Encoding.GetEncoding("UTF-16"))

        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            MsgBox(file & ErrorToString())
            Exit Sub
        End If

        ' The header line holds the length, axis and command byte. For example, size 3, Axis 1,
        ' mode 0, cmd 10 gives "03,01,0A".
        w = mode * &H10 + cmd
        fd.PrintLine (hex2(size) & hex2(Axis) & hex3(w))

        i = 0
        ' Bytes go out at most eight per line, and the eighth has no trailing comma. For size 10
        ' the lines are eight bytes, then "xx,yy,". For size 0 one empty line is written and the
        ' loop ends.
        Do
            For j = 0 To 7
                If i = size Then Exit For
                If j = 7 Then
                    fd.print(hex3(com.send_buf(i)))
                Else
                    fd.print(hex2(com.send_buf(i)))
                End If
                i += 1
            Next
            fd.PrintLine ("")
        Loop While (i <> size)

        fd.Close()
        fd.Dispose()

    End Sub

    Private Sub SaveRcvBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        On Error Resume Next
        Dim i, w As Short
        Dim j As Short
        Dim fd As StreamWriterEx
        fd = New StreamWriterEx(UTY_AppDataFullPath("..\comtest\COMLOG\R" & file), False, System.Text.Encoding.GetEncoding("UTF-16"))
        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            Exit Sub
        End If

        w = mode * &H10 + cmd
        fd.PrintLine(hex2(size) & hex2(Axis) & hex3(w))

        i = 0
        Do
            For j = 0 To 7
                If i = size Then Exit For
                If j = 7 Then
                    fd.print(hex3(com.rcv_buf(i)))
                Else
                    fd.print(hex2(com.rcv_buf(i)))
                End If
                i += 1
            Next
            fd.PrintLine("")
        Loop While (i <> size)

        fd.Close()
        fd.Dispose()

    End Sub

    Private Function LoadRcvBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        LoadRcvBlk = CType(0, Short)

        ' From here on errors do not throw. FormatException from GetVal, a short file or a bad
        ' byte value all leave Err set and are checked after parsing.
        On Error Resume Next

        Dim i As Short
        Dim j As Short
        Dim w As Short
        Dim fd As StreamReaderEx

        ' If the file cannot be opened, the user is asked whether to continue. OK opens Notepad on
        ' the missing path so the file can be created, and a second prompt offers another attempt.
        ' Cancel on either prompt returns 0.
        Do
            Call FrmLog.log("LoadRcvBlk : fd:" & 0, 1)
            fd = New StreamReaderEx(UTY_AppDataFullPath("..\comtest\COMTEST" & DName & "\R" & file), System.Text.Encoding.GetEncoding("UTF-16"))

            If Err.Number = 0 Then Exit Do
            Err.Clear()
            fd.Close()
            i = MsgBox(file & rm.GetString("RsDmy_RsDmy_LoadRcvBlk_Enter").ToString, MsgBoxStyle.OkCancel)
            If i = 2 Then
                Exit Function
            End If
            Void = Shell("notepad """ & UTY_AppDataFullPath("..\comtest\COMTEST" & DName & "\R" & file) & """", AppWinStyle.NormalFocus)
            i = MsgBox(rm.GetString("RsDmy_RsDmy_LoadRcvBlk_Press").ToString, MsgBoxStyle.OkCancel)
        Loop While (i <> 2)
        ' i can only be 2 here when the second prompt was cancelled. A successful open leaves it
        ' at 0 or at the 1 from an earlier retry.
        If i = 2 Then Exit Function
        size = GetVal(fd)
        Axis = GetVal(fd)
        w = GetVal(fd)
        ' The command byte splits into its nibbles. For example, &H6A gives cmd 10 and mode 6.
        cmd = w And &HF
        mode = (w And &HF0) / 16
        ' size was just read from the file, so the file, not the caller, decides how many bytes
        ' land in com.rcv_buf.
        For j = 0 To size - 1
            com.rcv_buf(j) = CByte(GetVal(fd))
        Next
        ' A non-zero Err at this point means some field failed to parse, and the function returns
        ' 0.
        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            Exit Function
        End If
        fd.Close()
        fd.Dispose()
        LoadRcvBlk = CType(1, Short)
    End Function


    ''' <summary>
    ''' Same as PTM_RcvCmd2, but the dummy path loads into com.t_rcv_buf and the log line is tagged
    ''' tRECV&lt;.
    ''' </summary>
    Function t_PTM_RcvCmd2(ByVal PTM As Integer, ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short) As Short
        Dim kk As Short
        If FrmSysCon.ChkDmyCom.CheckState <> CheckState.Checked Then
            kk = PTM_RcvComCmd2(PTM, Axis, cmd, mode, Data, size)
        Else
            kk = t_LoadRcvBlk(Axis, cmd, mode, Data, size)
        End If
        Dim str As String
        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveRcvBlk(Axis, cmd, mode, Data, size)
        End If
        str = "tRECV<"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_rcv_buf, size)
        t_PTM_RcvCmd2 = kk

    End Function

    ''' <summary>
    ''' Same as PTM_SndCmd2 for com.t_send_buf. It still sets the shared file and DName fields, so
    ''' it decides which response file the next receive of either kind uses.
    ''' </summary>
    Function t_PTM_SndCmd2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef Data As Byte, ByVal size As Short) As Short
        Dim nRet As Short
        nRet = 0
        Dim str As String
        str = "tSEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_send_buf, size)
        If mode = 0 And cmd = &H8 And com.t_send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        file = hex3(mode * 16 + cmd)
        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(0)) & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf size = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.t_send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveSndBlk(Axis, cmd, mode, Data, size)
        End If

        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then
            nRet = PTM_SndComCmd2(PTM, Axis, cmd, mode, Data, size)
        Else
            Call Sleep(10)
            nRet = 1
        End If

        t_PTM_SndCmd2 = nRet

    End Function

    ''' <summary>
    ''' Same exchange and retry rules as PTUDL_SndCmdAndRcvRsp2, reading the payload from
    ''' com.t_send_buf and writing the reply into com.t_rcv_buf.
    ''' </summary>
    Public Function t_PTUDL_SndCmdAndRcvRsp2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef SndData As Byte, ByVal Sndsize As Short, ByRef RcvData As Byte, ByVal Rcvsize As Short) As Short
        Dim kk As Short
        Dim result As UInteger
        Dim str As String
        kk = 0

        str = "tSEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_send_buf, Sndsize)

        If mode = 0 And cmd = &H8 And com.t_send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        file = hex3(mode * 16 + cmd)

        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(0)) & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf Sndsize = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.t_send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveSndBlk(Axis, cmd, mode, SndData, Sndsize)
        End If

        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then

            Dim px As Short
            Dim py As Short
            Dim i As Short

            px = Sndsize + 3
            py = Rcvsize + 3

            Dim PktBuf(px - 1) As Byte
            Dim PktBuf2(py - 1) As Byte
            For i = Sndsize - 1 To 0 Step -1
                PktBuf(i + 3) = com.t_send_buf(i)
            Next i
            PktBuf(0) = CByte(Sndsize)
            PktBuf(1) = CByte(Axis)
            PktBuf(2) = CByte(mode * 16 + cmd)

            For i = UBound(PktBuf2) To LBound(PktBuf2) Step -1
                PktBuf2(i) = 0
            Next i

            Dim ph As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp As IntPtr = ph.AddrOfPinnedObject
            Dim ph2 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf2, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp2 As IntPtr = ph2.AddrOfPinnedObject
            Dim chksum_err As Boolean
            Dim port As UShort = 0
            If com.GLB_Port <> 0 Then
                port = CUShort(com.GLB_Port - 1)
            End If
            ' The retry rules match PTUDL_SndCmdAndRcvRsp2: an oversize length byte or a native
            ' E0000006 retries, a command-byte mismatch retries, and anything else stops.
            For retry As Short = 0 To 2
                chksum_err = False
                result = PTUDL_SndCmdAndRcvRsp(CType(PTM, IntPtr), px, pp, py, pp2)
                If result = 0 Then
                    If PktBuf2(0) > Rcvsize Then
                        result = &HE0000006UI
                    ElseIf PktBuf(2) <> PktBuf2(2) Then
                        chksum_err = True
                    Else
                        Exit For
                    End If
                ElseIf result = &HE0000006UI Then
                ElseIf result = &HE0000007UI Then
                    Exit For
                Else
                    Exit For
                End If
            Next retry

            If result = 0 Then
                If chksum_err = False Then
                    kk = 1
                    For i = 0 To Rcvsize - 1
                        com.t_rcv_buf(i) = PktBuf2(i + 3)
                    Next
                    If Rcvsize <> PktBuf2(0) Then
                        com.t_rcv_buf(Rcvsize - 1) = PktBuf2(PktBuf2(0) + 2)
                    End If
                Else
                    kk = 0
                    For i = 0 To Rcvsize - 1
                        com.t_rcv_buf(i) = 0
                    Next
                    com.t_rcv_buf(Rcvsize - 1) = &H90  'Check Sum Error
                End If
            Else
                kk = 0
                For i = 0 To Rcvsize - 1
                    com.t_rcv_buf(i) = 0
                Next
            End If

            For i = 0 To Sndsize - 1
                com.t_send_buf(i) = PktBuf(i + 3)
            Next i

            ph.Free()
            ReleaseDC(IntPtr.Zero, pp)
            ph2.Free()
            ReleaseDC(IntPtr.Zero, pp2)
        Else
            Call Sleep(10)
            kk = t_LoadRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        str = "tRECV<"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_rcv_buf, Rcvsize)
        t_PTUDL_SndCmdAndRcvRsp2 = kk

    End Function

    ''' <summary>
    ''' Same exchange and retry rules as PTWDL_SndCmdAndRcvRsp2, working on com.t_send_buf and
    ''' com.t_rcv_buf. Its log lines use the SEND&gt; and RECV&lt; prefixes.
    ''' </summary>
    Public Function t_PTWDL_SndCmdAndRcvRsp2(ByVal PTM As Integer, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef SndData As Byte, ByVal Sndsize As Short, ByRef RcvData As Byte, ByVal Rcvsize As Short) As Short
        Dim kk As Short
        Dim result As UInteger
        Dim str As String
        kk = 0

        str = "SEND>"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_send_buf, Sndsize)

        If mode = 0 And cmd = &H8 And com.t_send_buf(0) = 0 Then
            DName = hex3(Axis)
        Else
            DName = "00"
        End If

        file = hex3(mode * 16 + cmd)

        If mode = 6 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(0)) & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf mode = 1 And cmd = 8 Then
            file = file & "00.txt"
        ElseIf mode = 0 And cmd = 10 Then
            file = file & hex3(com.t_send_buf(1)) & ".txt"
        ElseIf Sndsize = 0 Then
            file = file & "00.txt"
        Else
            file = file & hex3(com.t_send_buf(0)) & ".txt"
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveSndBlk(Axis, cmd, mode, SndData, Sndsize)
        End If

        If FrmSysCon.ChkDmyCom.CheckState = CheckState.Unchecked Then

            Dim px As Short
            Dim py As Short
            Dim i As Short

            px = Sndsize + 3
            py = Rcvsize + 3

            Dim PktBuf(px - 1) As Byte
            Dim PktBuf2(py - 1) As Byte
            For i = Sndsize - 1 To 0 Step -1
                PktBuf(i + 3) = com.t_send_buf(i)
            Next i
            PktBuf(0) = CByte(Sndsize)
            PktBuf(1) = CByte(Axis)
            PktBuf(2) = CByte(mode * 16 + cmd)

            For i = UBound(PktBuf2) To LBound(PktBuf2) Step -1
                PktBuf2(i) = 0
            Next i

            Dim ph As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp As IntPtr = ph.AddrOfPinnedObject
            Dim ph2 As Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(PktBuf2, Runtime.InteropServices.GCHandleType.Pinned)
            Dim pp2 As IntPtr = ph2.AddrOfPinnedObject
            ' Any exception from the native call becomes E000FFFF. Only E000000C is retried.
            Try
                For retry As Short = 0 To 2
                    result = PTWDL_SndCmdAndRcvRsp(CType(PTM, IntPtr), px, pp, py, pp2)
                    If result = 0 OrElse result = &HE0000007UI Then
                        Exit For
                    ElseIf result <> &HE000000CUI Then
                        Exit For
                    End If
                Next retry
            Catch ex As Exception
                result = &HE000FFFFUI
            End Try


            If result = 0 Then
                kk = 1
                For i = 0 To Rcvsize - 1
                    com.t_rcv_buf(i) = PktBuf2(i + 3)
                Next
                If Rcvsize <> PktBuf2(0) Then
                    ' Math.Min bounds the source index to the last element of PktBuf2 when the
                    ' reply length byte exceeds Rcvsize.
                    com.t_rcv_buf(Rcvsize - 1) = PktBuf2(Math.Min(CShort(PktBuf2(0)), Rcvsize) + 2)
                End If
            Else
                kk = 0
                For i = 0 To Rcvsize - 1
                    com.t_rcv_buf(i) = 0
                Next
                If result = &HE000000CUI Then
                    com.t_rcv_buf(Rcvsize - 1) = &H90  'Check Sum Error
                End If
            End If

            For i = 0 To Sndsize - 1
                com.t_send_buf(i) = PktBuf(i + 3)
            Next i

            ph.Free()
            ReleaseDC(IntPtr.Zero, pp)
            ph2.Free()
            ReleaseDC(IntPtr.Zero, pp2)
        Else
            Call Sleep(10)
            kk = t_LoadRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        If FrmSysCon.ChkBlkLog.CheckState Then
            t_SaveRcvBlk(Axis, cmd, mode, RcvData, Rcvsize)
        End If

        str = "RECV<"
        UTY_CmdLog(str, Axis, cmd, mode, com.t_rcv_buf, Rcvsize)
        t_PTWDL_SndCmdAndRcvRsp2 = kk

    End Function

    Private Sub t_SaveSndBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        On Error Resume Next
        Dim i, w As Short
        Dim j As Short
        Dim fd As StreamWriterEx

        fd = New StreamWriterEx(UTY_AppDataFullPath("..\comtest\COMLOG\S" & file), False, System.Text.Encoding.GetEncoding("UTF-16"))

        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            MsgBox(file & ErrorToString())
            Exit Sub
        End If

        w = mode * &H10 + cmd
        fd.PrintLine (hex2(size) & hex2(Axis) & hex3(w))

        i = 0
        Do
            For j = 0 To 7
                If i = size Then Exit For
                If j = 7 Then
                    fd.print(hex3(com.t_send_buf(i)))
                Else
                    fd.print(hex2(com.t_send_buf(i)))
                End If
                i += 1
            Next
            fd.PrintLine ("")
        Loop While (i <> size)

        fd.Close()
        fd.Dispose()

    End Sub

    Private Sub t_SaveRcvBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        On Error Resume Next
        Dim i, w As Short
        Dim j As Short
        Dim fd As StreamWriterEx
        fd = New StreamWriterEx(UTY_AppDataFullPath("..\comtest\COMLOG\R" & file), False, System.Text.Encoding.GetEncoding("UTF-16"))
        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            Exit Sub
        End If

        w = mode * &H10 + cmd
        fd.PrintLine(hex2(size) & hex2(Axis) & hex3(w))

        i = 0
        Do
            For j = 0 To 7
                If i = size Then Exit For
                If j = 7 Then
                    fd.print(hex3(com.t_rcv_buf(i)))
                Else
                    fd.print(hex2(com.t_rcv_buf(i)))
                End If
                i += 1
            Next
            fd.PrintLine("")
        Loop While (i <> size)

        fd.Close()
        fd.Dispose()

    End Sub

    ''' <summary>
    ''' Same prompt-and-retry loading as LoadRcvBlk, filling com.t_rcv_buf and overwriting the
    ''' caller's size, Axis, cmd and mode. It returns 1 only when the whole file parsed.
    ''' </summary>
    Private Function t_LoadRcvBlk(ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short)
        t_LoadRcvBlk = CType(0, Short)

        On Error Resume Next

        Dim i As Short
        Dim j As Short
        Dim w As Short
        Dim fd As StreamReaderEx

        Do
            Call FrmLog.log("tLoadRcvBlk : fd:" & 0, 1)
            fd = New StreamReaderEx(UTY_AppDataFullPath("..\comtest\COMTEST" & DName & "\R" & file), System.Text.Encoding.GetEncoding("UTF-16"))

            If Err.Number = 0 Then Exit Do
            Err.Clear()
            fd.Close()
            i = MsgBox(file & rm.GetString("RsDmy_RsDmy_LoadRcvBlk_Enter").ToString, MsgBoxStyle.OkCancel)
            If i = 2 Then
                Exit Function
            End If
            Void = Shell("notepad """ & UTY_AppDataFullPath("..\comtest\COMTEST" & DName & "\R" & file) & """", AppWinStyle.NormalFocus)
            i = MsgBox(rm.GetString("RsDmy_RsDmy_LoadRcvBlk_Press").ToString, MsgBoxStyle.OkCancel)
        Loop While (i <> 2)
        If i = 2 Then Exit Function
        size = GetVal(fd)
        Axis = GetVal(fd)
        w = GetVal(fd)
        cmd = w And &HF
        mode = (w And &HF0) / 16
        For j = 0 To size - 1
            com.t_rcv_buf(j) = CByte(GetVal(fd))
        Next
        If Err.Number <> 0 Then
            fd.Close()
            fd.Dispose()
            Exit Function
        End If
        fd.Close()
        fd.Dispose()
        t_LoadRcvBlk = CType(1, Short)
    End Function

End Module
End Namespace
