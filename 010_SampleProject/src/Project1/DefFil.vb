' Reads a line-oriented definition file through StreamReaderEx, where any item starting with "#"
' counts as a comment. Low-level readers return the next command keyword, value or string and skip
' comment items on the way. Each section reader pulls a fixed number of items in a fixed order
' into global settings and form controls. With Write False, the same reader consumes the same
' number of items and stores nothing, so the stream stays aligned for the next section. Public
' skip flags, some set as a group by the compatibility-check property, let callers pass over whole
' sections instead of loading them.
Option Strict Off
Option Explicit On
Namespace Project1
Partial Module DefFil

#Region "ベース部分"
    Private DEFFILEParaLoaded As Boolean
    Private DEFFILEPosLoaded As Boolean

    'ロードルーチンを共用にするためのスイッチ。
    'データを表示する際に使用するのが本来の目的だけど、
    '実際に読んでいるのを見ると、データを読み飛ばすルーチンを使っている
    Public GLB_DEFFIL_SkipFrqViw As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipFrqCnd As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipFrqDat As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipFrqRefDat As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipFrqCmt As Boolean       '読み飛ばすの？
    ''' <summary>
    ''' These four Wav/Prm flags are also set as a group by GLB_DEFFIL_WavDatCheckReference, which
    ''' leaves the four Frq flags above unchanged.
    ''' </summary>
    Public GLB_DEFFIL_SkipWavCnd As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipWavDat As Boolean       '読み飛ばすの？
    Public GLB_DEFFIL_SkipWavRefDat As Boolean    '読み飛ばすの？
    Public GLB_DEFFIL_SkipPrm As Boolean          '読み飛ばすの？

    Public GLB_DEFFIL_WavRefLoading As Boolean
#End Region

#Region "新規に作成した部分"
    '互換性チェック
    Private mDEFFIL_WavDatCheckReference As Boolean '定義ファイルチェック中？

    Dim PVT_WavVersion As Short   'wavファイルのバージョンを保持する

    '定義ファイルのバージョンごとの定数
    Private Const WAV_VER36 As Short = 4
    Private Const WAV_VER50 As Short = 5

    '互換性チェックを行っているとき真
    Public Property GLB_DEFFIL_WavDatCheckReference() As Boolean
        Get
            Return mDEFFIL_WavDatCheckReference
        End Get
        Set(value As Boolean)
            ' Assigning the property does more than store the value: it overwrites all four
            ' Wav/Prm skip flags at once, replacing any values a caller set on them individually.
            mDEFFIL_WavDatCheckReference = value

            ' For example, setting the property to True makes WavCnd, WavDat, WavRefDat and Prm
            ' all True, and setting it to False makes all four False.
            If mDEFFIL_WavDatCheckReference = True Then
                '読み飛ばす必要あり（操作感移動環境設定で行う）
                GLB_DEFFIL_SkipWavCnd = True
                GLB_DEFFIL_SkipWavDat = True
                GLB_DEFFIL_SkipWavRefDat = True
                GLB_DEFFIL_SkipPrm = True
            Else
                '読み飛ばす必要なし（操作感移動環境設定で行う）
                GLB_DEFFIL_SkipWavCnd = False
                GLB_DEFFIL_SkipWavDat = False
                GLB_DEFFIL_SkipWavRefDat = False
                GLB_DEFFIL_SkipPrm = False

            End If
        End Set
    End Property
#End Region

#Region "ベース部分"
    '----------------------------------------------------------------
    'データの取込み中は、#で始まる行はメッセージに表示
    'それ以外の行は無視する（'や””で囲まれているファイル名を除く）
    '----------------------------------------------------------------
    Public Function DEFFIL_GetCmd(ByRef sr As StreamReaderEx) As String
        ' The result starts as "" and keeps that value when an unknown line ends the scan, so
        ' callers can tell an unknown line apart from "END" or "DATA".
        DEFFIL_GetCmd = ""
        Dim Tmp As String = ""
        Do
            ' At end of stream the last item read is returned as it is. This can be a "#" comment
            ' line, or "" if nothing was read.
            If sr.getEof() Then
                DEFFIL_GetCmd = Tmp
                Exit Function
            End If
            sr.input(Tmp)
            ' Comment lines are logged and the loop moves on, so any number of them may come
            ' before the keyword.
            If Left(Tmp, 1) = "#" Then
                My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Comment").ToString() & Tmp, 1)
            ElseIf Tmp = "END" OrElse Tmp = "DATA" Then
                My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Cmd").ToString() & Tmp, 1)
                Exit Do
            Else
                ' Any other line is logged as unknown and the function returns "", not that line.
                My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFILGetCmd_Unknown").ToString() & Tmp, 1)
                Exit Function
            End If
        Loop
        DEFFIL_GetCmd = Tmp
    End Function

    '----------------------------------------------------------------
    'Cnt行データを読み飛ばす
    '----------------------------------------------------------------
    Public Sub DEFFIL_Skip(ByRef sr As StreamReaderEx, ByRef Cnt As Short)
        ' Cnt is ByRef and counts down to 0, so the caller's variable ends at 0. For example, with
        ' Cnt = 2 and the lines "#c", "1", "2", all three lines are consumed.
        Dim Tmp As String = ""
        Do
            sr.input(Tmp)
            ' Only non-comment lines reduce the count, so "#" lines between data lines are
            ' consumed without being counted.
            If Left(Tmp, 1) <> "#" Then
                Cnt = Cnt - 1
                If Cnt = 0 Then Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns -1 (True as a VB Boolean) when the switch caused a skip and 0 otherwise, so a caller
    ''' can branch on whether the section's data was consumed. SkipCount is passed on ByRef and is
    ''' reduced to 0 when skipping happens.
    ''' </summary>
    Private Function CheckAndSkip(ByRef sr As StreamReaderEx, ByRef SkipSwitch As Boolean, ByRef SkipCount As Short) As Short
        CheckAndSkip = 0
        If SkipSwitch Then
            DEFFIL_Skip(sr, SkipCount)
            CheckAndSkip = -1
        End If
    End Function

    ''' <summary>
    ''' Same contract as CheckAndSkip, but it uses the character-level skipper for sections whose
    ''' entries are quoted strings.
    ''' </summary>
    Private Function CheckAndSkip_WithSharp(ByRef sr As StreamReaderEx, ByRef SkipSwitch As Boolean, ByRef SkipCount As Short) As Short
        CheckAndSkip_WithSharp = 0
        If SkipSwitch Then
            DEFFIL_Skip_WithSharp(sr, SkipCount)
            CheckAndSkip_WithSharp = -1
        End If
    End Function

    Public Sub DEFFIL_Skip_WithSharp(ByRef sr As StreamReaderEx, ByRef Cnt As Short)
        Dim Work As String
        Dim Tmp As String = ""
        Dim Chr1 As Object
        ' Reads one character at a time. Characters other than "#" or a double quote, such as
        ' commas, spaces and line breaks, are passed over without being counted.
        Do
            Chr1 = sr.InputString(1)
            ' A "#" starts a comment, and the rest of it is consumed with input so it does not
            ' count as an entry.
            If Chr1 = "#" Then
                sr.input(Tmp)
                Work = Chr1 + Tmp
            ElseIf Chr1 = """" Then
                Chr1 = sr.InputString(1)
                ' Two quotes in a row mark an empty string. The rest of the field is consumed with
                ' input and counted as one entry.
                If Chr1 = """" Then
                    sr.input(Tmp)
                Else
                    Tmp = Chr1
                    ' Otherwise characters are gathered up to the next comma, which is consumed.
                    ' For example, `ab" ,` gathers `ab" ` before the comma.
                    Do
                        Chr1 = sr.InputString(1)
                        If Chr1 = "," Then Exit Do
                        Tmp = Tmp + Chr1
                    Loop
                    Tmp = Trim(Tmp)
                    If Right(Tmp, 1) = """" Then
                        Work = Left(Tmp, Len(Tmp) - 1)
                    End If
                End If
                ' Only quoted entries reduce Cnt, and the loop ends when it reaches 0.
                Cnt = Cnt - 1
                If Cnt = 0 Then Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Returns the next quoted string and passes over "#" comments and any other characters before
    ''' the opening quote.
    ''' </summary>
    Public Function DEFFIL_GetStr_WithSharp(ByRef sr As StreamReaderEx) As String
        Dim Work As String
        Dim Tmp As String = ""
        Dim Chr1 As Object
        Do
            Chr1 = sr.InputString(1)
            If Chr1 = "#" Then
                sr.input(Tmp)
                Work = Chr1 + Tmp
            ElseIf Chr1 = """" Then
                Exit Do
            End If
        Loop
        ' The character just after the opening quote decides the form. A second quote means an
        ' empty string, and the rest of the field is consumed with input.
        Chr1 = sr.InputString(1)
        If Chr1 = """" Then
            sr.input(Tmp)
            Work = ""
        Else
            Tmp = Chr1
            Do
                Chr1 = sr.InputString(1)
                If Chr1 = "," Then Exit Do
                Tmp = Tmp + Chr1
            Loop
            ' The text gathered up to the comma is trimmed, and one trailing quote is removed. For
            ' example, `abc" ` becomes `abc"`, then `abc`, which is returned after a last Trim.
            Tmp = Trim(Tmp)
            If Right(Tmp, 1) = """" Then
                Work = Left(Tmp, Len(Tmp) - 1)
            Else
                Work = Tmp
            End If
        End If
        DEFFIL_GetStr_WithSharp = Trim(Work)
    End Function

    Public Function DEFFIL_GetVal(ByRef sr As StreamReaderEx) As Object
        Dim Tmp As String = ""
        ' The result stays 0 if the stream ends before a usable item is found. Items that cannot
        ' be recognized are logged and passed over, and the loop goes on to the next item.
        DEFFIL_GetVal = 0
        Dim Ret As Object
        Do
            If sr.getEof() Then Exit Function
            sr.input(Tmp)
            ' "#" items are passed over silently, unlike in DEFFIL_GetCmd, which logs them.
            If Left(Tmp, 1) <> "#" Then
                ' The first two characters pick the type and the test is case-sensitive: "True..."
                ' gives True, "False..." gives False, and "tr" would not match.
                Select Case Left(Tmp, 2)
                    Case "Tr"
                        Ret = True
                        Exit Do
                    Case "Fa"
                        Ret = False
                        Exit Do
                    ' Hex written C-style is rewritten in VB form before Val. For example, "0x1F"
                    ' becomes "&H1F", which gives 31.
                    Case "0x", "0X"
                        Tmp = "&H" & Mid(Tmp, 3)
                        Ret = Val(Tmp)
                        Exit Do
                    Case Else
                        ' Plain numbers are converted with Val. The result is returned as Object,
                        ' and callers convert it on assignment because Option Strict is Off.
                        If IsNumeric(Tmp) Then
                            Ret = Val(Tmp)
                            Exit Do
                        End If
                        My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetVal_Unknown").ToString() & Tmp, 1)
                End Select
            End If
        Loop
        DEFFIL_GetVal = Ret
    End Function

    '-------------------------------------------------------------------------------
    '次の文字列を取得する関数
    '-------------------------------------------------------------------------------
    Public Function DEFFIL_GetStr(ByRef sr As StreamReaderEx) As String
        ' Returns the next non-comment item, trimmed. At end of stream it returns the last item
        ' read, which may be a comment, or "" if nothing was read.
        Dim Tmp As String = ""
        Do
            If sr.getEof() Then
                DEFFIL_GetStr = Trim(Tmp)
                Exit Function
            End If
            sr.input(Tmp)
        Loop While Left(Tmp, 1) = "#"
        DEFFIL_GetStr = Trim(Tmp)
    End Function

    Public Function DEFFIL_GetDataGroupe(ByRef sr As StreamReaderEx, ByRef Cnt As Short, Optional ByRef Write As Boolean = True) As String
        ' Reads the group name and logs it, then reads the item count into Cnt. Both values of
        ' Write read and log in the same way.
        If Write Then
            DEFFIL_GetDataGroupe = DEFFIL_GetStr(sr)
            My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetDataGroupe_Groupe").ToString() & DEFFIL_GetDataGroupe, 1)
            Cnt = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetDataGroupe = DEFFIL_GetStr(sr)
            My.Forms.FrmLog.log(GLB15.rm.GetString("DEFFIL_DEFFIL_DEFFIL_GetDataGroupe_Groupe").ToString() & DEFFIL_GetDataGroupe, 1)
            Cnt = DEFFIL_GetVal(sr)
        End If
    End Function

    '-------------------------------------------------------------------------------
    'ディレクティブの移動は、動作環境設定で行う
    'ユーザーレベルは、操作環境設定で行う
    'IO再表示インターバル操作環境設定で行う
    '-------------------------------------------------------------------------------
    Private Function GetDEBUGSTATE(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True) As Object
        ' With Write True, a message box is shown before anything is read. Then eight items are
        ' read in a fixed order: user level, timer interval, two check states, the log-mode mask,
        ' a third check state, form visibility and a test flag. The skip branch consumes the same
        ' eight items.
        If Write Then
            GetDEBUGSTATE = ""
            MsgBox(GLB15.rm.GetString("DEFFIL_DEFFIL_GetDEBUGSTATE_Remove").ToString(), MsgBoxStyle.OkOnly)
            Glb0.GLB_UserLevel = DEFFIL_GetVal(sr)
            My.Forms.FrmOpen.Timer1.Interval = DEFFIL_GetVal(sr)
            My.Forms.FrmSysCon.ChkDmyCom.CheckState = DEFFIL_GetVal(sr)
            My.Forms.FrmSysCon.ChkComLog.CheckState = DEFFIL_GetVal(sr)
            ' LogMode is a bit mask. Any nonzero value turns on the log-window check, and bits 1,
            ' 2, 4, 8 and 16 turn on ChkLogMode(0) to (4). For example, 5 checks the window, (0)
            ' and (2). Boxes are only ever checked here, never cleared.
            Dim LogMode As Short = DEFFIL_GetVal(sr)
            If LogMode <> 0 Then
                My.Forms.FrmSysCon.ChkLogWin.CheckState = CheckState.Checked
            End If
            If (LogMode And 1) <> 0 Then
                My.Forms.FrmLog.ChkLogMode(0).CheckState = CheckState.Checked
            End If
            If (LogMode And 2) <> 0 Then
                My.Forms.FrmLog.ChkLogMode(1).CheckState = CheckState.Checked
            End If
            If (LogMode And 4) <> 0 Then
                My.Forms.FrmLog.ChkLogMode(2).CheckState = CheckState.Checked
            End If
            If (LogMode And 8) <> 0 Then
                My.Forms.FrmLog.ChkLogMode(3).CheckState = CheckState.Checked
            End If
            If (LogMode And 16) <> 0 Then
                My.Forms.FrmLog.ChkLogMode(4).CheckState = CheckState.Checked
            End If
            My.Forms.FrmSysCon.ChkBlkLog.CheckState = DEFFIL_GetVal(sr)
            My.Forms.FrmSysCon.Visible = DEFFIL_GetVal(sr)
            ' The eighth item is a flag, and only the value 1 starts com.COM_Test.
            If DEFFIL_GetVal(sr) = 1 Then
                com.COM_Test()
            End If
        Else
            ' Reads the same eight items as the Write branch and discards them, so the next
            ' section starts in the right place.
            GetDEBUGSTATE = ""
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Function

    Private Function GetVERSION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True) As Object
        If Write Then
            GetVERSION = ""
            ' Four driver-activity values are read in order. The WiFi setting is not in the file
            ' and copies the USB value.
            Glb0.GLB_FncActive232Driver = DEFFIL_GetVal(sr)
            Glb0.GLB_FncActive485Driver = DEFFIL_GetVal(sr)
            Glb0.GLB_FncActiveNoDriver = DEFFIL_GetVal(sr)
            Glb0.GLB_FncActiveUsbDriver = DEFFIL_GetVal(sr)
            Glb0.GLB_FncActiveWifiDriver = Glb0.GLB_FncActiveUsbDriver
        Else
            GetVERSION = ""
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Function

    Private Function GetFILEVERSION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True) As Object
        If Write Then
            GetFILEVERSION = ""
            ' i chooses the slot in the file-version arrays. The type and version strings are
            ' stored there, and the slot is marked active.
            Glb0.GLB_FileVerType(i) = DEFFIL_GetStr(sr)
            Glb0.GLB_FileVerVersion(i) = DEFFIL_GetStr(sr)
            Glb0.GLB_FileVerActive(i) = True
        Else
            GetFILEVERSION = ""
            DEFFIL_GetStr(sr)
            DEFFIL_GetStr(sr)
        End If
    End Function

    Private Sub GetPACKAGEREVISION(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            Glb0.GLB_PackageRev = DEFFIL_GetStr(sr)
        Else
            DEFFIL_GetStr(sr)
        End If
    End Sub

    Private Sub GetCOMPORT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' The first two values are read only to move past them and are stored in Glb1.Void. In
            ' all, both branches consume 14 values.
            Glb1.Void = DEFFIL_GetVal(sr)
            Glb1.Void = DEFFIL_GetVal(sr)
            com.GLB_TimeOutT1_RS232C = DEFFIL_GetVal(sr)
            com.GLB_TimeOutT2 = DEFFIL_GetVal(sr)
            com.GLB_retryNo = DEFFIL_GetVal(sr)
            com.GLB_T1AxisScan_RS232C = DEFFIL_GetVal(sr)
            com.GLB_T2AxisScan = DEFFIL_GetVal(sr)
            com.GLB_RetryAxisScan = DEFFIL_GetVal(sr)
            com.GLB_TimeOutT1_RS485 = DEFFIL_GetVal(sr)
            com.GLB_TimeOutT2_RS485 = DEFFIL_GetVal(sr)
            com.GLB_retryNo_RS485 = DEFFIL_GetVal(sr)
            com.GLB_T1AxisScan_RS485 = DEFFIL_GetVal(sr)
            com.GLB_T2AxisScan_RS485 = DEFFIL_GetVal(sr)
            com.GLB_RetryAxisScan_RS485 = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    Private Sub GetUSBPORT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Both branches consume four values, and GetWIFIPORT follows the same layout for its
            ' own four settings.
            com.GLB_TimeOutT1_USB = DEFFIL_GetVal(sr)
            com.GLB_T1AxisScan_USB = DEFFIL_GetVal(sr)
            com.GLB_T1EepWrite_USB = DEFFIL_GetVal(sr)
            com.GLB_T1AutoScan_USB = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    Private Sub GetWIFIPORT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            com.GLB_TimeOutT1_WIFI = DEFFIL_GetVal(sr)
            com.GLB_T1AxisScan_WIFI = DEFFIL_GetVal(sr)
            com.GLB_T1EepWrite_WIFI = DEFFIL_GetVal(sr)
            com.GLB_T1AutoScan_WIFI = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    Private Sub GetMAXITEM(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Both branches consume 31 values, and the order below must match the file.
            Glb0.GLB_MaxItem = DEFFIL_GetVal(sr)
            Glb0.GLB_UserItem = DEFFIL_GetVal(sr)
            Glb0.GLB_SystemItem = DEFFIL_GetVal(sr)
            ' GLB_UserLevel is set by GetDEBUGSTATE, so the result depends on whether that section
            ' was read first. For example, with level 2 and MaxItem 300 this gives 300, and with
            ' level 1 and UserItem 100 it gives 99.
            If Glb0.GLB_UserLevel > 1 Then
                Glb0.GLB_ValidMaxItem = Glb0.GLB_MaxItem
            Else
                Glb0.GLB_ValidMaxItem = Glb0.GLB_UserItem - 1
            End If
            Glb0.GLB_SystemOffset = DEFFIL_GetVal(sr)
            Glb0.GLB_CheckMaxItem = DEFFIL_GetVal(sr)
            Glb0.GLB_IOItem = DEFFIL_GetVal(sr)
            Glb0.GLB_ErrCntItem = DEFFIL_GetVal(sr)
            Glb0.GLB_TimeCntItem = DEFFIL_GetVal(sr)
            Glb0.GLB_PmtTopAdrH = DEFFIL_GetVal(sr)
            Glb1.GLB_PointsOfDriver = DEFFIL_GetVal(sr)
            ' The file gives the driver's point count, which is also copied as the current point
            ' count. Likewise, the TSrv value is copied into the reference data below.
            Glb1.GLB_Points = Glb1.GLB_PointsOfDriver
            Glb1.GLB_FftAmpValue = DEFFIL_GetVal(sr)
            Glb1.GLB_FftTrqValue = DEFFIL_GetVal(sr)
            Glb1.GLB_FftOffValue = DEFFIL_GetVal(sr)
            Glb1.GLB_FftSmpValue = DEFFIL_GetVal(sr)
            Glb1.GLB_FftModeValue = DEFFIL_GetVal(sr)
            Glb1.GLB_FFTMaxFreq = DEFFIL_GetVal(sr)
            Glb1.RD.TSrv = DEFFIL_GetVal(sr)
            Glb9.RefRD.TSrv = Glb1.RD.TSrv
            WGD.GLB_WaveMC.sample_unit = DEFFIL_GetVal(sr)
            Glb0.GLB_MultiWave = DEFFIL_GetVal(sr)
            ' The value read for GLB_MultiWave is consumed to keep the stream aligned, then
            ' replaced with -1, so the file has no effect on it.
            Glb0.GLB_MultiWave = -1
            Glb0.GLB_MonCtrlMode = DEFFIL_GetVal(sr)
            Glb0.GLB_MonPageIO1 = DEFFIL_GetVal(sr)
            Glb0.GLB_MonPageIO2 = DEFFIL_GetVal(sr)
            Glb0.GLB_MonPageLoad = DEFFIL_GetVal(sr)
            Glb0.GLB_MonPageAbso = DEFFIL_GetVal(sr)
            Glb0.GLB_MonAbsoClr = DEFFIL_GetVal(sr)
            Glb0.GLB_SwAlmTimeNow = DEFFIL_GetVal(sr)
            Glb0.GLB_TrigLevelMin = DEFFIL_GetVal(sr)
            Glb0.GLB_TrigLevelMax = DEFFIL_GetVal(sr)
            Glb0.GLB_UseDriverLock = DEFFIL_GetVal(sr)
            Glb0.GLB_AutoTuneType = DEFFIL_GetVal(sr)
            WGD.GLB_TrqDev = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub

    Private Sub GetFFTTUNINGDEFAULT(ByRef sr As StreamReaderEx, ByRef i As Short, Optional ByRef Write As Boolean = True)
        If Write Then
            ' Three FFT-tuning defaults are read in order, and the skip branch consumes the same
            ' three.
            Glb0.GLB_FftTuningDefaultFilterNum = DEFFIL_GetVal(sr)
            Glb0.GLB_FftTuningDefaultAuto = DEFFIL_GetVal(sr)
            Glb0.GLB_FftTuningDefaultInarsha = DEFFIL_GetVal(sr)
        Else
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
            DEFFIL_GetVal(sr)
        End If
    End Sub
#End Region

End Module
End Namespace
