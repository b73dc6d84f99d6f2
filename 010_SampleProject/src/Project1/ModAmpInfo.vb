' Identifies drivers reachable over USB or Wi-Fi and fills SelectAmpInfo or WifiAmpInfo records
' for them. It also holds helpers for serial-number formatting, series lookup, PIN encryption and
' nickname parameters. For Wi-Fi, GetWifiAmpInfo calls GetBroadCastInfo, which starts BroadCastTrd
' on a worker thread and joins it. That thread fills the module field PVT_BroadData with raw
' "##"-delimited records, which GetBroadCastInfo then splits into fields. GetSelectAmpInfo opens
' one port and queries the axis count, nickname, model and serial numbers, checks frame and axis
' type, and tries a lock. Results also land in shared globals such as GLB0.GLB_AmpType,
' GLB0.GLB_MatchFrame and the com buffers.
Imports System.Collections
Imports System.Text
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions


Namespace Project1
Module ModAmpInfo

#Region "型定義"

    ''' <summary>
    ''' ドライバー状態
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum AmpStatus As Integer

        ''' <summary>ドライバーに接続OK</summary>
        stsOk = 0

        ''' <summary>他のドライバーに接続OK</summary>
        stsAlreadyConneted = 1

        ''' <summary>ドライバーに接続済み</summary>
        stsAlreadyUsed = 2

        ''' <summary>ドライバーが見つからない</summary>
        stsNotFound = 3

        ''' <summary>非対応ドライバー</summary>
        stsUnsupported = 4

    End Enum

    ''' <summary>
    ''' 選択されたドライバー情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure SelectAmpInfo

        ''' <summary>ドライバー通信番号</summary>
        Dim AmpNo As Byte

        ''' <summary>ドライバーニックネーム</summary>
        Dim AmpNickName As String

        ''' <summary>ドライバーシリーズ名</summary>
        Dim AmpSeriesName As String

        ''' <summary>機種番号</summary>
        Dim AmpProductNo As String

        ''' <summary>シリアル番号</summary>
        Dim AmpSerialNo As String

        ''' <summary>MOT機種番号</summary>
        Dim MotProductNo As String

        ''' <summary>MOTシリアル番号</summary>
        Dim MotSerialNo As String

        ''' <summary>状態</summary>
        Dim Status As AmpStatus
    End Structure

    ''' <summary>
    ''' WIFI通信のドライバー情報構造体
    ''' </summary>
    ''' <remarks></remarks>
    Public Structure WifiAmpInfo

        ''' <summary>IPアドレス</summary>
        Dim AmpIPAddr As String

        ''' <summary>ポート</summary>
        Dim AmpPort As UShort

        ''' <summary>ドライバーニックネーム</summary>
        Dim AmpNickName As String

        ''' <summary>ドライバーシリーズ名</summary>
        Dim AmpSeriesName As String

        ''' <summary>機種番号</summary>
        Dim AmpProductNo As String

        ''' <summary>シリアル番号</summary>
        Dim AmpSerialNo As String

        ''' <summary>MOT機種番号</summary>
        Dim MotProductNo As String

        ''' <summary>MOTシリアル番号</summary>
        Dim MotSerialNo As String

        ''' <summary>状態</summary>
        Dim Status As AmpStatus

        ''' <summary>SelretiaModeタイムアウト</summary>
        Dim SelretiaTimeOut As Integer

        ''' <summary>WifiドングルのFWバージョン</summary>
        Dim DongleVersion As String
    End Structure

    ''' <summary>
    ''' ドライバー軸種別
    ''' </summary>
    Public Enum AmpTypeStatus As Integer

        ''' <summary>1軸</summary>
        stsSingleAxis

        ''' <summary>2軸</summary>
        stsBiAxis

        ''' <summary>Hybrid</summary>
        stsMultiAxis

    End Enum

#End Region

#Region "接続情報"
    ''' <summary>
    ''' Parallel index for GetWifiAmpInfo: position k holds the IP address of aWifiAmpInfo(k), so a
    ''' repeated IP can be found and overwritten in place. It is discarded and rebuilt on every
    ''' call.
    ''' </summary>
    Private PVT_IpAddrArray As ArrayList = Nothing
    ''' <summary>
    ''' Raw broadcast records written by BroadCastTrd on its worker thread and read by
    ''' GetBroadCastInfo after Join. It is set to Nothing before each run, so Nothing afterwards
    ''' means no record arrived.
    ''' </summary>
    Private PVT_BroadData() As String = Nothing

    ''' <summary>
    ''' 選択されているドライバー情報を取得する
    ''' </summary>
    ''' <param name="AmpNo"></param>
    ''' <param name="aSelectAmpInfo"></param>
    ''' <param name="aSelectWifiInfo"></param>
    ''' <returns></returns>
    ''' <remarks>繋がっているポートのドライバー情報を取得する</remarks>
    Public Function GetSelectAmpInfo(ByVal AmpNo As Byte, ByRef aSelectAmpInfo As SelectAmpInfo, ByRef aSelectWifiInfo As WifiAmpInfo) As Boolean

        ' Filled by ValidAxis. When that call fails, bit &H10 separates an unsupported model from
        ' a missing driver.
        Dim num_axis As Byte
        ' Overall result. Any failed read clears it, and each later read step is skipped once it
        ' is False.
        Dim en As Boolean = True
        Dim ret As Integer
        ' Receives the baud value from the open call, which is later stored in com.GLB_Baud.
        Dim grip As Double
        Dim ret_com As ULong
        Dim kishumei As String = ""
        Dim serial As String = ""
        Dim seriesname As String = ""
        Dim typ As AmpTypeStatus = AmpTypeStatus.stsSingleAxis
        Dim sts As AmpStatus
        ' Port and baud in effect before this probe, put back after the probe's own connection is
        ' closed.
        Dim bufPort As UShort = com.GLB_Port
        Dim bufbaud As Double = com.GLB_Baud

        ' USB opens by port number and clears the Wi-Fi record. Wi-Fi opens the caller-supplied
        ' aSelectWifiInfo.AmpIPAddr on port 54321 and clears the USB record, so the caller must
        ' set that IP before calling.
        If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
            aSelectWifiInfo = New WifiAmpInfo
            ret_com = com.COM_OpenRaw_Usb2(AmpNo, grip)
        ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
            aSelectAmpInfo = New SelectAmpInfo
            ret_com = com.COM_OpenRaw_Wifi2(aSelectWifiInfo.AmpIPAddr, 54321, grip)
        End If

        ' Zero means the port opened. GLB_Port then becomes AmpNo + 1 for USB (AmpNo 0 gives port
        ' 1) or 54321 for Wi-Fi, and the baud reported by the open call is stored. &HE0000004 is
        ' handled as a port already in use, and any other code as no driver found.
        If ret_com = 0 Then
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                aSelectAmpInfo.AmpNo = AmpNo '通信番号
                com.GLB_Port = CType(AmpNo + 1, UShort)
            ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                com.GLB_Port = 54321
            End If
            com.GLB_Baud = grip
            com.COM_SetTimeOutDefault()
        ElseIf ret_com = &HE0000004UL Then
            GoTo LblUsed
        Else
            GoTo LblUnFind
        End If
        ' ドライバーの軸数確認
        ret = MSDA_cmd.ValidAxis(0, num_axis)
        ' A negative ret means the axis query failed. Otherwise ret is passed as the axis number
        ' to every MSDA call below.
        If ret < 0 Then
            ' The unsupported case keeps en True, so the function returns True with Status
            ' stsUnsupported. The not-found case returns False. In both cases the port is closed
            ' and the saved settings are restored.
            If (num_axis And &H10) <> 0 Then
                sts = AmpStatus.stsUnsupported '非対応機種
            Else
                en = False
                sts = AmpStatus.stsNotFound '未接続
            End If
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                aSelectAmpInfo.AmpSeriesName = ""
                aSelectAmpInfo.AmpNickName = "---"
                aSelectAmpInfo.AmpProductNo = ""
                aSelectAmpInfo.AmpSerialNo = ""
                aSelectAmpInfo.MotProductNo = ""
                aSelectAmpInfo.MotSerialNo = ""
                aSelectAmpInfo.Status = sts
            ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                aSelectWifiInfo.AmpIPAddr = ""
                aSelectWifiInfo.AmpNickName = ""
                aSelectWifiInfo.AmpSeriesName = ""
                aSelectWifiInfo.AmpProductNo = ""
                aSelectWifiInfo.AmpSerialNo = ""
                aSelectWifiInfo.MotProductNo = ""
                aSelectWifiInfo.MotSerialNo = ""
                aSelectWifiInfo.SelretiaTimeOut = 0
                aSelectWifiInfo.DongleVersion = ""
                aSelectWifiInfo.Status = sts
            End If
            com.COM_Close()
            com.GLB_Port = bufPort
            com.GLB_Baud = bufbaud
            GoTo LblExit
        End If
        ' ドライバーニックネーム取得
        If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
            ' The nickname is read only over USB; Wi-Fi records already carry it from the
            ' broadcast. A command error shows "---", a communication error stops the remaining
            ' reads, and any other result leaves the name as it was.
            Select Case GetNickNamePara()
                Case GLB0.ComResultStatus.stsOk
                    aSelectAmpInfo.AmpNickName = ExchgNickNameStr()    'パラメータ変換
                Case GLB0.ComResultStatus.stsNG_CmdErr
                    aSelectAmpInfo.AmpNickName = "---"
                Case GLB0.ComResultStatus.stsNG_ComErr
                    en = False
            End Select
        End If

        ' ドライバー機番読込
        If (en) Then
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                ' A failed model read clears en and blanks the model and series. Otherwise the
                ' series is looked up from the raw model string before it is converted for
                ' storage.
                If Not MSDA_cmd.MSDA_RecvAmpProductNo(CShort(ret), kishumei) Then
                    en = False
                    aSelectAmpInfo.AmpProductNo = ""
                    aSelectAmpInfo.AmpSeriesName = ""
                Else
                    seriesname = GetSeriesName(kishumei)
                    ' kishumei is then rebuilt from the stored model, padded with underscores and
                    ' cut to 12 characters, e.g. "AB12" becomes "AB12________". This fixed width
                    ' lets GetAxisTypeCheck read characters 1 and 3, and it is the form compared
                    ' with GLB0.GLB_KiSyuMei.
                    aSelectAmpInfo.AmpProductNo = UTY.UTY_AstToNul(kishumei)
                    '機種名のチェック
                    kishumei = (aSelectAmpInfo.AmpProductNo + "_______________").Substring(0, 12)

                    ' When no series pattern matches, the localized "unknown" text is shown as the
                    ' series name.
                    If seriesname = "" Then
                        aSelectAmpInfo.AmpSeriesName = GLB15.rm.GetString("FrmPortCom_FrmPortCom_Humei").ToString   '対象外
                    Else
                        aSelectAmpInfo.AmpSeriesName = seriesname
                    End If
                    ' フレームタイプチェック
                    GetFrameTypeCheck(kishumei)
                End If
            End If
        End If

        ' シリアルNo
        If (en) Then
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                If Not MSDA_cmd.MSDA_RecvAmpSerialNo(CShort(ret), serial) Then
                    en = False
                    aSelectAmpInfo.AmpSerialNo = ""
                Else
                    ' An all-zero serial is stored as blank.
                    If serial = "00000000" Then
                        aSelectAmpInfo.AmpSerialNo = ""
                    Else
                        aSelectAmpInfo.AmpSerialNo = serial
                    End If
                End If
            ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                ' Wi-Fi takes model and serial from the broadcast data already in aSelectWifiInfo,
                ' and pads the model the same 12-character way.
                kishumei = (aSelectWifiInfo.AmpProductNo + "_______________").Substring(0, 12)
                serial = aSelectWifiInfo.AmpSerialNo

                ' フレームタイプチェック
                GetFrameTypeCheck(kishumei)
            End If
        End If

        '1軸/マルチチェック追加　2013/04/13
        en = en AndAlso GetAxisTypeCheck(CShort(ret), kishumei, typ)
        ' The axis check runs only while en is True (AndAlso) and may update typ. The result,
        ' single axis by default, goes to GLB0.GLB_AmpType either way.
        GLB0.GLB_AmpType = typ

        ' MOT機番読込
        If (en) Then
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                ' Motor model and serial are read only over USB. A read failure clears en.
                If Not MSDA_cmd.MSDA_RecvMotProductNo(CShort(ret), aSelectAmpInfo.MotProductNo) Then
                    en = False
                    aSelectAmpInfo.MotProductNo = ""
                End If
            End If
        End If

        If (en) Then
            If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                If Not MSDA_cmd.MSDA_RecvMotSerialNo(CShort(ret), aSelectAmpInfo.MotSerialNo) Then
                    en = False
                    aSelectAmpInfo.MotSerialNo = ""
                Else
                    ' As with the driver serial, "00000000" is stored as blank.
                    If aSelectAmpInfo.MotSerialNo = "00000000" Then
                        aSelectAmpInfo.MotSerialNo = ""
                    End If
                End If
            End If
        End If
        If en Then
            '対応ドライバーとシリーズ選択が同じなら接続
            Dim lret As GLB0.ComResultStatus

            ' Lock request on the probed axis. The result is used as a Boolean, so any nonzero
            ' result takes the failure branch. A command error is taken to mean another port holds
            ' the driver and leaves en True; other failures clear en.
            lret = MSDA_cmd.MSDA_SendLock(CShort(ret), True)
            If lret Then
                If lret = GLB0.ComResultStatus.stsNG_CmdErr Then
                    sts = AmpStatus.stsAlreadyUsed '他のポートで接続済
                Else
                    en = False
                    sts = AmpStatus.stsNotFound
                End If
                If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                    aSelectAmpInfo.Status = sts
                ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                    aSelectWifiInfo.Status = sts
                End If
                com.COM_Close()
                com.GLB_Port = bufPort
                com.GLB_Baud = bufbaud
                GoTo LblExit
            Else
                ' A nonzero saved baud together with a matching model and serial identifies this
                ' driver as the one already connected, reported as stsAlreadyConneted.
                If (bufbaud <> 0) AndAlso (GLB0.GLB_KiSyuMei = kishumei) AndAlso (GLB0.GLB_SerialNo = serial) Then
                    If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                        aSelectAmpInfo.Status = AmpStatus.stsAlreadyConneted
                    ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                        aSelectWifiInfo.Status = AmpStatus.stsAlreadyConneted
                    End If
                    GoTo LblExit
                Else
                    If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
                        aSelectAmpInfo.Status = AmpStatus.stsOk
                    ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
                        aSelectWifiInfo.Status = AmpStatus.stsOk
                    End If
                End If
            End If
            ' Successful probe: release the lock, close the port and restore the saved port and
            ' baud.
            Call MSDA_cmd.MSDA_SendLock(CShort(ret), False)
            com.COM_Close()
            com.GLB_Port = bufPort
            com.GLB_Baud = bufbaud
        Else
            ' An earlier read failure ends here, with status stsNotFound on the USB record.
            com.COM_Close()
            com.GLB_Port = bufPort
            com.GLB_Baud = bufbaud
            aSelectAmpInfo.Status = AmpStatus.stsNotFound
        End If
        GoTo LblExit

' Reached only when the open call returned &HE0000004. The port settings were not changed on this
' path, so nothing is restored.
LblUsed:
        If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
            aSelectAmpInfo.AmpNo = AmpNo '通信番号
            aSelectAmpInfo.AmpNickName = "---"
            aSelectAmpInfo.AmpSeriesName = ""
            aSelectAmpInfo.AmpProductNo = ""
            aSelectAmpInfo.AmpSerialNo = ""
            aSelectAmpInfo.MotProductNo = ""
            aSelectAmpInfo.MotSerialNo = ""
            aSelectAmpInfo.Status = AmpStatus.stsAlreadyUsed '他のドライバーで使用中
        ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
            aSelectWifiInfo.AmpIPAddr = ""
            aSelectWifiInfo.AmpNickName = ""
            aSelectWifiInfo.AmpSeriesName = ""
            aSelectWifiInfo.AmpProductNo = ""
            aSelectWifiInfo.AmpSerialNo = ""
            aSelectWifiInfo.MotProductNo = ""
            aSelectWifiInfo.MotSerialNo = ""
            aSelectWifiInfo.SelretiaTimeOut = 0
            aSelectWifiInfo.DongleVersion = ""
            aSelectWifiInfo.Status = AmpStatus.stsAlreadyUsed '他のドライバーで使用中
        End If
        GoTo LblExit

' Reached for any other nonzero open result. The USB record's AmpNo is reset to 0 and the Wi-Fi
' record loses its IP.
LblUnFind:
        en = False
        If GLB0.GLB_CurrCommType = GLB0.EnumCommType.useusb Then
            aSelectAmpInfo.AmpNo = 0
            aSelectAmpInfo.AmpNickName = "---"
            aSelectAmpInfo.AmpSeriesName = ""
            aSelectAmpInfo.AmpProductNo = ""
            aSelectAmpInfo.AmpSerialNo = ""
            aSelectAmpInfo.MotProductNo = ""
            aSelectAmpInfo.MotSerialNo = ""
            aSelectAmpInfo.Status = AmpStatus.stsNotFound '未接続
        ElseIf GLB0.GLB_CurrCommType = GLB0.EnumCommType.usewifi Then
            aSelectWifiInfo.AmpIPAddr = ""
            aSelectWifiInfo.AmpNickName = ""
            aSelectWifiInfo.AmpSeriesName = ""
            aSelectWifiInfo.AmpProductNo = ""
            aSelectWifiInfo.AmpSerialNo = ""
            aSelectWifiInfo.MotProductNo = ""
            aSelectWifiInfo.MotSerialNo = ""
            aSelectWifiInfo.SelretiaTimeOut = 0
            aSelectWifiInfo.DongleVersion = ""
            aSelectWifiInfo.Status = AmpStatus.stsNotFound '未接続
        End If

' Single exit point: every path returns en.
LblExit:
        Return en

    End Function

    ''' <summary>
    ''' 機種文字列からフレームタイプをチェック、DEFから読込
    ''' </summary>
    ''' <param name="kishumei"></param>
    ''' <remarks></remarks>
    Private Sub GetFrameTypeCheck(ByRef kishumei As String)

        ' GLB_LoadFrameType is False on entry and becomes True only after the definitions load; an
        ' exception sets it back to False. When loading fails, GLB_MatchFrame and
        ' GLB_MatchFrameType are left as they were.
        Try
            'フレームタイプチェック
            GLB0.GLB_LoadFrameType = False '未読込

            Dim seriesi As Short
            Dim seriesname As String
            Dim pos As Integer
            Dim filepath As String = "FrameType"
            'DEFから読込
            If DefFil.FIL_LoadFrameType(filepath) = False Then
                Exit Try    '読込失敗
            End If

            GLB0.GLB_LoadFrameType = True '読込済

            'フレームタイプ取得
            seriesname = kishumei
            ' Only the text before the first underscore is matched, e.g. "AB12_X______" gives
            ' "AB12". With no underscore, the whole string is used.
            pos = kishumei.IndexOf("_")
            If pos >= 0 Then
                seriesname = kishumei.Substring(0, pos)
            End If
            GLB0.GLB_MatchFrame.Initialize()
            GLB0.GLB_MatchFrameType.Initialize()
            For seriesi = 0 To GLB0.GLB_FrameTypeCnt - 1
                ' The pattern is anchored only at the start, so it matches any model beginning
                ' with it. The first matching entry wins and all bits of GLB_MatchFrameType are
                ' set. With no match, both stay as initialized just above.
                If Regex.IsMatch(seriesname, "^" & GLB0.GLB_FrameType(seriesi).regexp) Then
                    '機種名からマッチするフレームタイプ
                    GLB0.GLB_MatchFrame = GLB0.GLB_FrameType(seriesi)
                    'レジスタビットを全てON
                    GLB0.GLB_MatchFrameType.SetAll()
                    Exit For
                End If
            Next

        Catch ex As Exception
            GLB0.GLB_LoadFrameType = False '未読込
        End Try
    End Sub

    ''' <summary>
    ''' 1軸、マルチ軸CHECK（遅いから別関数へ対応　2013/11/10追加)
    ''' </summary>
    ''' <param name="axis_no"></param>
    ''' <param name="kishumei"></param>
    ''' <param name="AxisType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetAxisTypeCheck(ByVal axis_no As Short, ByRef kishumei As String, ByRef AxisType As AmpTypeStatus) As Boolean
        Dim chkflg As Boolean
        Dim Axischk As Boolean

        ' Returns True only when the Try block reaches its end. A failed multi-axis query jumps
        ' past that point, and an exception (e.g. a model shorter than 4 characters) is swallowed;
        ' both leave False.
        GetAxisTypeCheck = False

        '機種名から判別
        chkflg = CBool(0)
        Try
            ' A fourth character "M" queries the driver with FlgBook True (CBool(255)), so a
            ' non-single result is Hybrid. A second character "P" or "Q" queries with FlgBook
            ' False, so a non-single result is 2-axis. Any other model is single axis without a
            ' query. Example: "XP01" has "P" at index 1 and "1" at index 3, taking the 2-axis
            ' path.
            If (kishumei.Substring(3, 1) = "M") = True Then
                chkflg = CBool(255)
                Axischk = GelMultiAxisInfo(axis_no, AxisType, chkflg)
                If Not Axischk Then
                    GoTo ErrExit
                End If

            Else
                chkflg = CBool(0)
                If ((kishumei.Substring(1, 1) = "P") = True) Or ((kishumei.Substring(1, 1) = "Q") = True) Then

                    Axischk = GelMultiAxisInfo(axis_no, AxisType, chkflg)

                    If Not Axischk Then
                        GoTo ErrExit
                    End If

                Else

                    AxisType = AmpTypeStatus.stsSingleAxis '1軸

                End If
            End If
            GetAxisTypeCheck = True

        Catch ex As Exception
        End Try
ErrExit:
    End Function

    ''' <summary>
    ''' Locks axis_no, reads extended status 0 and, if needed, status 6 to pick the axis type, then
    ''' unlocks. Returns True only when the lock and the needed reads succeed. The lock is released
    ''' on each path after it was taken, and AxisType is untouched on failure.
    ''' </summary>
    Private Function GelMultiAxisInfo(ByVal axis_no As Short, ByRef AxisType As AmpTypeStatus, ByVal FlgBook As Boolean) As Boolean

        Dim flx As Boolean
        Dim flx1 As Integer
        Dim cax As Integer

        GelMultiAxisInfo = False

        ' マルチ軸/1軸チェック
        If GLB0.ComResultStatus.stsOk = MSDA_cmd.MSDA_SendLock(axis_no, 1) Then

            If MSDA_cmd.MSDA_ExtStatus(0, 1, flx, flx1) Then
                ' A clear status-0 flag means single axis. When it is set, status 6 decides: a set
                ' flag means single axis, and a clear flag means Hybrid or 2-axis depending on
                ' FlgBook.
                If flx Then
                    If MSDA_cmd.MSDA_ExtStatus(6, 1, flx, cax) Then
                        If flx Then
                            AxisType = AmpTypeStatus.stsSingleAxis
                        Else
                            If FlgBook Then
                                AxisType = AmpTypeStatus.stsMultiAxis
                            Else
                                AxisType = AmpTypeStatus.stsBiAxis
                            End If
                        End If
                    Else
                        ' The status-6 read failed: unlock and return False.
                        Glb1.Void = MSDA_cmd.MSDA_SendLock(axis_no, 0)
                        GoTo ErrExit1
                    End If
                Else
                    AxisType = AmpTypeStatus.stsSingleAxis
                End If
                Glb1.Void = MSDA_cmd.MSDA_SendLock(axis_no, 0)
                GelMultiAxisInfo = True
            Else
                Glb1.Void = MSDA_cmd.MSDA_SendLock(axis_no, 0)
            End If
        End If
ErrExit1:
    End Function

    ''' <summary>
    ''' WIFI通信のドライバー情報を取得する
    ''' </summary>
    ''' <param name="aWifiAmpInfo"></param>
    ''' <remarks>同じIPアドレスのドライバーは上書きする</remarks>
    Public Sub GetWifiAmpInfo(ByRef aWifiAmpInfo() As WifiAmpInfo)
        Dim broadInfo() As WifiAmpInfo = Nothing
        Dim cnt As Integer = -1

        ' The IP index is rebuilt each call, and aWifiAmpInfo is regrown from index 0 with ReDim
        ' Preserve. When the broadcast succeeds, the array ends with one entry per distinct
        ' nonempty IP. On failure the array is left as passed and the index stays Nothing.
        If PVT_IpAddrArray IsNot Nothing Then
            PVT_IpAddrArray.Clear()
            PVT_IpAddrArray = Nothing
        End If

        If GetBroadCastInfo(broadInfo) = 0 Then
            PVT_IpAddrArray = New ArrayList
            For i As Integer = 0 To broadInfo.Length - 1
                If broadInfo(i).AmpIPAddr <> "" Then
                    ' A repeated IP overwrites the earlier entry but keeps that entry's AmpPort.
                    ' Repeats occur because BroadCastTrd appends records from all three attempts.
                    ' A new IP gets the current com.GLB_Port.
                    If PVT_IpAddrArray.Contains(broadInfo(i).AmpIPAddr) Then
                        Dim idx As Integer = PVT_IpAddrArray.IndexOf(broadInfo(i).AmpIPAddr)
                        Dim port As UShort = aWifiAmpInfo(idx).AmpPort
                        aWifiAmpInfo(idx) = broadInfo(i)
                        aWifiAmpInfo(idx).AmpPort = port
                    Else
                        cnt = cnt + 1
                        ReDim Preserve aWifiAmpInfo(cnt)
                        PVT_IpAddrArray.Add(broadInfo(i).AmpIPAddr)
                        aWifiAmpInfo(cnt) = broadInfo(i)
                        aWifiAmpInfo(cnt).AmpPort = com.GLB_Port
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' ブロードキャストでドライバー情報を受信する（スレッド）
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub BroadCastTrd()
        ' The summary buffer stays pinned for all attempts. After each successful broadcast call,
        ' its first four bytes are read as the driver count.
        Dim sumHandle As GCHandle = GCHandle.Alloc(com.GLB_AmpSumBuf, GCHandleType.Pinned)
        Dim sumPointer As IntPtr = sumHandle.AddrOfPinnedObject
        Dim dataCnt As Integer = -1

        Try
            ' Three attempts. Records from every attempt are appended to PVT_BroadData, so the
            ' same driver may appear up to three times.
            For retry As Integer = 0 To 2
                Dim ampCnt As Integer = 0
                For i As Integer = 0 To com.GLB_AmpSumBuf.Length - 1
                    com.GLB_AmpSumBuf(i) = 0
                Next
                ' A failed broadcast leaves ampCnt at 0 and skips the data read, after a 1 ms
                ' pause.
                If define.PTWDL_BroadCast(sumPointer) = 0 Then
                    ampCnt = Marshal.ReadInt32(sumPointer)
                Else
                    Thread.Sleep(1)
                End If
                If ampCnt > 0 Then
                    ' The info buffer allows 100 bytes per driver. E.g. 3 drivers need 300, and
                    ' ReDim with upper bound 300 gives 301 bytes. The buffer is zeroed before each
                    ' read so PtrToStringAnsi stops at the end of the fresh data.
                    If ampCnt * 100 > com.GLB_AmpInfoBuf.Length Then
                        ReDim com.GLB_AmpInfoBuf(ampCnt * 100)
                    End If
                    Dim infoHandle As GCHandle
                    Dim infoPointer As IntPtr
                    For i As Integer = 0 To com.GLB_AmpInfoBuf.Length - 1
                        com.GLB_AmpInfoBuf(i) = 0
                    Next
                    infoHandle = GCHandle.Alloc(com.GLB_AmpInfoBuf, GCHandleType.Pinned)
                    infoPointer = infoHandle.AddrOfPinnedObject
                    Try
                        Dim broadStr As String = ""
                        Dim pos As Integer = 0
                        Dim startPos As Integer = 0
                        Dim dataLen As Integer = 0
                        If define.PTWDL_GetBroadData(infoPointer) = 0 Then
                            broadStr = Marshal.PtrToStringAnsi(infoPointer)
                            ' Records are separated by "##". Each nonempty run of text before a
                            ' "##" becomes one record, empty runs are skipped, and text after the
                            ' last "##" is dropped. Example: "A##B####C" yields "A" and "B" only.
                            Do While pos + 2 < broadStr.Length
                                pos = broadStr.IndexOf("##", startPos)
                                If pos < 0 Then
                                    Exit Do
                                End If
                                dataLen = broadStr.IndexOf("##", startPos) - startPos
                                If dataLen > 0 Then
                                    dataCnt = dataCnt + 1
                                    ReDim Preserve PVT_BroadData(dataCnt)
                                    PVT_BroadData(dataCnt) = broadStr.Substring(startPos, dataLen)
                                End If
                                startPos = pos + 2
                            Loop
                        End If
                    Catch ex As Exception
                    Finally
                        ' Each pinned handle is freed in Finally, so the exceptions that are
                        ' otherwise swallowed here do not leave a buffer pinned.
                        If infoHandle.IsAllocated Then
                            infoHandle.Free()  'バッファ解放
                            define.ReleaseDC(System.IntPtr.Zero, infoPointer) 'ポインタ解放
                        End If
                    End Try
                End If
            Next
        Catch ex As Exception
        Finally
            If sumHandle.IsAllocated Then
                sumHandle.Free()  'バッファ解放
                define.ReleaseDC(System.IntPtr.Zero, sumPointer) 'ポインタ解放
            End If
        End Try
    End Sub

    ''' <summary>
    ''' ブロードキャストで受信したドライバー情報を分解する
    ''' </summary>
    ''' <param name="aWifiAmpInfo"></param>
    ''' <returns>結果コード</returns>
    ''' <remarks></remarks>
    Public Function GetBroadCastInfo(ByRef aWifiAmpInfo() As WifiAmpInfo) As UInteger
        Dim bufInfo() As WifiAmpInfo = Nothing
        Try
            ' Clearing first makes a Nothing after the thread run mean that no records arrived,
            ' which is reported as &HE0000002.
            If PVT_BroadData IsNot Nothing Then
                PVT_BroadData = Nothing
            End If
            ' The worker thread gets the application culture and is joined at once, so this call
            ' blocks until all three broadcast attempts finish.
            Dim trd As New Thread(AddressOf BroadCastTrd) With {.CurrentCulture = GLB15.culture, .CurrentUICulture = GLB15.culture}
            trd.Start()
            trd.Join()
            Dim ret As UInteger
            If PVT_BroadData IsNot Nothing Then
                ret = 0
            Else
                ret = &HE0000002UI
            End If
            If ret = 0 Then
                ReDim bufInfo(PVT_BroadData.Length - 1)
                For i As Integer = 0 To PVT_BroadData.Length - 1
                    Dim items() As String = PVT_BroadData(i).Split(","c)
                    ' Each record needs exactly eight comma-separated fields: IP address,
                    ' nickname, driver model, driver serial, motor model, motor serial,
                    ' SelretiaTimeOut and dongle version. A single malformed record fails the whole
                    ' call with &HE000FFFF and leaves the caller's array untouched.
                    If items.Length <> 8 Then
                        GetBroadCastInfo = &HE000FFFFUI
                        Exit Function
                    End If
                    bufInfo(i).AmpIPAddr = items(0)
                    bufInfo(i).AmpNickName = items(1)
                    Dim kishumei As String = ""
                    Dim seriesname As String = ""
                    kishumei = UTY.UTY_AstToUds(items(2))
                    ' An empty converted model leaves product and series blank. Otherwise the
                    ' series is looked up as for USB, with the localized "unknown" text when
                    ' nothing matches.
                    If kishumei = "" Then
                        bufInfo(i).AmpProductNo = ""
                        bufInfo(i).AmpSeriesName = ""
                    Else
                        seriesname = GetSeriesName(kishumei)
                        bufInfo(i).AmpProductNo = UTY.UTY_AstToNul(kishumei)
                        If seriesname = "" Then
                            bufInfo(i).AmpSeriesName = GLB15.rm.GetString("FrmPortCom_FrmPortCom_Humei").ToString   '対象外
                        Else
                            bufInfo(i).AmpSeriesName = seriesname
                        End If
                    End If
                    Dim ampSerial As String = ""
                    Dim motProduct As String
                    Dim motSerial As String
                    Dim timeOut As Integer
                    Dim version As String
                    ' シリアルNo
                    If items(3).Length > 0 Then
                        ' The serial field holds up to four ":"-separated numbers, each parsed
                        ' with Val and masked to 0–255, with missing ones set to 0. Example:
                        ' "12:34:57" gives bytes 12, 34, 57, 0 for GetSerialNo.
                        Dim serialBuf(3) As Byte
                        Dim serialItems() As String = items(3).Split(":"c)
                        For j As Integer = 0 To 3
                            If serialItems.Length > j Then
                                serialBuf(j) = CByte(CLng(Val(serialItems(j))) And 255L)
                            Else
                                serialBuf(j) = 0
                            End If
                        Next
                        ampSerial = GetSerialNo(serialBuf(0), serialBuf(1), serialBuf(2), serialBuf(3))
                    End If
                    ' A blank result and "00000000" both store an empty serial.
                    If ampSerial = "" Then
                        bufInfo(i).AmpSerialNo = ""
                    ElseIf ampSerial = "00000000" Then
                        bufInfo(i).AmpSerialNo = ""
                    Else
                        bufInfo(i).AmpSerialNo = ampSerial
                    End If
                    ' MOT機番
                    motProduct = ""
                    motProduct = UTY.UTY_AstToUds(items(4))
                    If motProduct = "" Then
                        bufInfo(i).MotProductNo = ""
                    Else
                        bufInfo(i).MotProductNo = motProduct
                    End If
                    ' MOTシリアルNo
                    motSerial = ""
                    ' The motor serial field is parsed the same way as the driver serial, and
                    ' blank or all-zero results are also stored empty.
                    If items(5).Length > 0 Then
                        Dim motBuf(3) As Byte
                        Dim motItems() As String = items(5).Split(":"c)
                        For j As Integer = 0 To 3
                            If motItems.Length > j Then
                                motBuf(j) = CByte(CLng(Val(motItems(j))) And 255L)
                            Else
                                motBuf(j) = 0
                            End If
                        Next
                        motSerial = GetSerialNo(motBuf(0), motBuf(1), motBuf(2), motBuf(3))
                    End If
                    If motSerial = "" Then
                        bufInfo(i).MotSerialNo = ""
                    ElseIf motSerial = "00000000" Then
                        bufInfo(i).MotSerialNo = ""
                    Else
                        bufInfo(i).MotSerialNo = motSerial
                    End If
                    ' SelretiaModeタイムアウト
                    timeOut = Convert.ToInt32(items(6))
                    If timeOut < 1000 Then
                        timeOut = 1000
                    End If
                    bufInfo(i).SelretiaTimeOut = timeOut
                    ' ドングルのFWバージョン
                    version = items(7)
                    ' An empty dongle version is stored as "0.0.0".
                    If version = "" Then
                        version = "0.0.0"
                    End If
                    bufInfo(i).DongleVersion = version
                Next
                ' The caller's array is replaced only after every record has parsed.
                ReDim aWifiAmpInfo(bufInfo.Length - 1)
                For i As Integer = 0 To bufInfo.Length - 1
                    aWifiAmpInfo(i) = bufInfo(i)
                Next
            End If
            GetBroadCastInfo = ret
        Catch ex As Exception
            GetBroadCastInfo = &HE000FFFFUI
        End Try
    End Function

    ''' <summary>
    ''' ドライバーから受信したシリアルNoを分解
    ''' </summary>
    ''' <param name="buf1">1番目の値</param>
    ''' <param name="buf2">2番目の値</param>
    ''' <param name="buf3">3番目の値</param>
    ''' <param name="buf4">4番目の値</param>
    ''' <returns>変換したシリアルNo</returns>
    ''' <remarks>16進数で送られてくるので、00000000～FFFFFFFFを00000000～99***999に変換</remarks>
    Public Function GetSerialNo(ByVal buf1 As Byte, ByVal buf2 As Byte, ByVal buf3 As Byte, ByVal buf4 As Byte) As String

        ' The first two bytes become decimal digits. The "00" format keeps at least two digits, so
        ' 7 gives "07" and 255 gives "255". buf4 and buf3 are combined by define.UTY_BtoL into one
        ' number: its last three digits form the tail, and its thousands form one more character.
        Dim tmpNo As String = Format(buf1, "00")
        tmpNo = tmpNo + (Format(buf2, "00"))
        Dim tmpNo34 As Integer = define.UTY_BtoL(0, 0, buf4, buf3)
        Dim tmpNo3 As String = Format(tmpNo34, "#0000")
        tmpNo3 = Right(tmpNo3, 3)
        ' Example: a combined value of 12345 gives the tail "345" and thousands 12.
        Dim tmpNo4 As Integer = Math.Floor(tmpNo34 / 1000)

        Dim tmpNo4b As String
        ' Thousands 0–9 stay digits; 10–17 map to "A"–"H", 18–22 to "J"–"N", and 23–33 to "P"–"Z",
        ' skipping "I" and "O". So bytes 12 and 34 with a combined 12345 give "1234C345". Values
        ' outside 0–33 appear as a number only at user level 3; otherwise the character and tail
        ' become "0" and "000".
        Select Case tmpNo4
            Case 0 To 9
                tmpNo4b = Format(tmpNo4, "0")
            Case 10 To 17
                tmpNo4b = Convert.ToChar(tmpNo4 + 55).ToString
            Case 18 To 22
                tmpNo4b = Convert.ToChar(tmpNo4 + 56).ToString
            Case 23 To 33
                tmpNo4b = Convert.ToChar(tmpNo4 + 57).ToString
            Case Else
                If GLB0.GLB_UserLevel = 3 Then
                    tmpNo4b = tmpNo4.ToString
                Else
                    tmpNo3 = "000"
                    tmpNo4b = "0"
                End If
        End Select

        tmpNo = tmpNo + tmpNo4b + tmpNo3

        ' シリアルNo情報
        Return tmpNo

    End Function

#End Region

    ''' <summary>
    ''' ドライバーシリーズ文字列を返す
    ''' </summary>
    ''' <param name="kishumei">ドライバー機番文字列(in)</param>
    ''' <returns>ドライバーシリーズ名</returns>
    ''' <remarks></remarks>
    Public Function GetSeriesName(ByRef kishumei As String) As String
        Dim seriesi As Int16
        Dim seriesname As String
        Dim pos As Integer
        Dim filepath As String = "SeriesType"

        ' Returns "" when the definitions fail to load (after a message box naming
        ' SeriesType.DEF5), when no series is defined, when nothing matches, or on any exception.
        GetSeriesName = ""
        Try
            ' シリーズシグネチャー情報をメモリ上に初期化する
            If DefFil.FIL_LoadSeriesType(filepath) = False Then
                MsgBox(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_NotSelect").ToString + vbCrLf + _
                              Replace(GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_CsvFile").ToString, "%FILE%", "SeriesType.DEF5"), MsgBoxStyle.OkOnly, GLB15.rm.GetString("FrmType_FrmType_CmdOk_Click_Select").ToString)

                Exit Try
            End If

            If GLB0.GLB_ComSeriesCnt = 0 Then
                Exit Try
            End If
            ' シリーズシグネチャー情報を作成
            seriesname = kishumei
            pos = kishumei.IndexOf("_")
            If pos >= 0 Then
                seriesname = kishumei.Substring(0, pos)
            End If

            For seriesi = 0 To GLB0.GLB_ComSeriesCnt - 1
                ' Unlike the frame check, the pattern is anchored at both ends, so the whole
                ' prefix before the first underscore must match. The first matching entry's name
                ' is returned. Example: "AB12_____" is tested as "AB12".
                If Regex.IsMatch(seriesname, "^" & GLB0.GLB_ComType(seriesi).regexp & "$") Then
                    ' シリーズシグネチャー情報をメモリ上から検索
                    GetSeriesName = GLB0.GLB_ComType(seriesi).name  '機種名
                    Exit For
                End If
            Next

        Catch ex As Exception
            GetSeriesName = ""
        End Try
    End Function


#Region "暗号"

    ''' <summary>
    ''' 入力されたPINコードをドライバーのPINコードと照合する
    ''' </summary>
    ''' <param name="InputPinCode"></param>
    ''' <returns>一致ならTrue</returns>
    ''' <remarks></remarks>
    Public Function ValidPinCode(ByVal InputPinCode As String) As Boolean
        Dim encryPin As String = ""

        ' The input is encrypted with the same routine and PIN buffer, then compared as a whole
        ' string with com.GLB_AmpPinCode. Any character difference in the encrypted forms returns
        ' False.
        ValidPinCode = True
        EncryUserdata(InputPinCode, com.UserdataID.idPinCodeData, encryPin)
        If Not com.GLB_AmpPinCode.Equals(encryPin) Then
            ValidPinCode = False
        End If
    End Function

    ''' <summary>
    ''' データを暗号化する
    ''' </summary>
    ''' <param name="Userdata"></param>
    ''' <param name="DataFlag"></param>
    ''' <param name="Encrydata"></param>
    ''' <remarks></remarks>
    Public Sub EncryUserdata(ByVal Userdata As String, ByVal DataFlag As com.UserdataID, ByRef Encrydata As String)
        Dim EncryHandle As GCHandle
        Dim EncryPointer As IntPtr

        ' The shared PIN or password buffer is zeroed and pinned, and the native routine writes
        ' the encrypted bytes into it. The whole buffer, trailing zeros included, is then decoded
        ' with the system default code page. Any other DataFlag leaves the handle unallocated, so
        ' AddrOfPinnedObject throws.
        If DataFlag = com.UserdataID.idPinCodeData Then
            For i As Integer = 0 To com.PinCode_buf.Length - 1
                com.PinCode_buf(i) = 0 'Pincode用バッファクリア
            Next
            EncryHandle = GCHandle.Alloc(com.PinCode_buf, GCHandleType.Pinned)  '引数指定のバッファ固定
        ElseIf DataFlag = com.UserdataID.idPassWordData Then
            For i As Integer = 0 To com.EncyData_buf.Length - 1
                com.EncyData_buf(i) = 0 'PassWord用バッファクリア
            Next
            EncryHandle = GCHandle.Alloc(com.EncyData_buf, GCHandleType.Pinned)  '引数指定のバッファ固定
        End If
        EncryPointer = EncryHandle.AddrOfPinnedObject

        ' The length passed is the character count of Userdata.
        Call define.PTWDL_EncryUserdata(Userdata, CUShort(Userdata.Length), CByte(DataFlag), EncryPointer)  '暗号化

        If DataFlag = com.UserdataID.idPinCodeData Then
            Encrydata = System.Text.Encoding.Default.GetString(com.PinCode_buf)
        ElseIf DataFlag = com.UserdataID.idPassWordData Then
            Encrydata = System.Text.Encoding.Default.GetString(com.EncyData_buf)
        End If

        EncryHandle.Free()  'バッファ解放
        Call define.ReleaseDC(System.IntPtr.Zero, EncryPointer) 'ポインタ解放
    End Sub

    ''' <summary>
    ''' データを復号化する
    ''' </summary>
    ''' <param name="Userdata"></param>
    ''' <param name="DataLength"></param>
    ''' <param name="Decrydata"></param>
    ''' <remarks></remarks>
    Public Sub DecryUserdata(ByRef Userdata As IntPtr, ByVal DataLength As Integer, ByRef Decrydata As String)
        ' Pins the shared DecyData_buf and lets the native routine write the decrypted bytes
        ' there. The entire buffer is then decoded with the default code page.
        Dim DecryHandle As GCHandle = GCHandle.Alloc(com.DecyData_buf, GCHandleType.Pinned)  '引数指定のバッファ固定
        Dim DecryPointer As IntPtr = DecryHandle.AddrOfPinnedObject

        define.PTWDL_DecryUserdata(Userdata, CUShort(DataLength), DecryPointer) '復号化

        Decrydata = System.Text.Encoding.Default.GetString(com.DecyData_buf)

        DecryHandle.Free()  'バッファ解放
        Call define.ReleaseDC(System.IntPtr.Zero, DecryPointer) 'ポインタ解放
    End Sub

#End Region

#Region "ニックネーム"
    ''' <summary>
    ''' 全パラメータより、ニックネーム設定部分を取得する
    ''' </summary>
    ''' <returns>成功失敗</returns>
    ''' <remarks></remarks>
    Public Function GetNickNamePara() As GLB0.ComResultStatus
        Try
            ' Reads the system parameters listed in GLB0.GLB_NickNamePara from the driver. The
            ' callers then take the values from GLB0.GLB_user_data. Any exception is reported as a
            ' communication error.
            GetNickNamePara = MSDA_cmd.MSDA_RecvSystemParaMultiOnly(GLB0.GLB_NickNamePara, True)
        Catch ex As Exception
            Return GLB0.ComResultStatus.stsNG_ComErr
        End Try
    End Function

    ''' <summary>
    ''' 取得したニックネームデータをGLB_PrevUserDataに格納する
    ''' 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ActivationNickNamePara() As [Boolean]

        Dim no As Integer
        ActivationNickNamePara = False

        Dim result As GLB0.ComResultStatus = GetNickNamePara()

        ' On success, each nickname parameter's current value is copied into GLB_PrevUserData
        ' under the current GLB_axis_no. Any other result returns False and copies nothing.
        If result = GLB0.ComResultStatus.stsOk Then
            For no = 0 To GLB0.GLB_NickNamePara.Length - 1
                With GLB0.GLB_NickNamePara(no)
                    GLB0.GLB_PrevUserData(GLB0.GLB_axis_no, CInt(.assortment), CInt(.no)) = CInt(GLB0.GLB_user_data(CInt(.assortment), CInt(.no)))
                End With
            Next
            ActivationNickNamePara = True
        End If
    End Function

    ''' <summary>
    ''' ニックネームパラメータを文字列に変換する
    ''' </summary>
    ''' <returns>変換後のニックネーム文字列</returns>
    ''' <remarks></remarks>
    Public Function ExchgNickNameStr() As String

        Dim cnt2 As Integer
        Dim idx2 As Integer
        Dim cnt3 As Integer
        Dim byte_a As Integer = 0 '格納バイト数
        Dim word_b As Integer = 0 '変換データ数
        Dim n As Integer

        Dim NickNameStr As String = ""  'ニックネーム
        Dim BufHalfPara(0) As Integer
        Dim BufStr() As Byte
        Dim BufFullPara() As Byte
        '数値の領域を確保
        n = GLB0.GLB_NickNamePara.Length - 1
        ReDim BufHalfPara(n)

        'フルワードデータでのユーザーパラメータを格納
        For cnt2 = 0 To n
            BufHalfPara(cnt2) = GLB0.GLB_user_data(CInt(GLB0.GLB_NickNamePara(cnt2).assortment), CInt(GLB0.GLB_NickNamePara(cnt2).no))

            '（要素数取得用）0以外の数をビット数とする
            If BufHalfPara(cnt2) <> 0 Then
                word_b = BufHalfPara(cnt2)
            End If
        Next

        'ハーフワード配列
        ReDim BufFullPara(7)
        'BYTE配列
        ReDim BufStr(0)
        'ビット数が0でない場合
        If word_b <> 0 Then

            idx2 = BufFullPara.Length - 1

            ' Each 32-bit value is split into four bytes, and every nonzero byte is appended in
            ' index order, so zero bytes are dropped rather than ending the name. Example: bytes
            ' 65 66 0 0 and 67 0 0 0 give 65 66 67, "ABC" on an ASCII-compatible code page.
            For cnt2 = 0 To n
                'フルワードデータをハーフワードデータに格納
                define.UTY_LtoB(BufHalfPara(cnt2), BufFullPara(3), BufFullPara(2), BufFullPara(1), BufFullPara(0))

                'バイト数
                For cnt3 = 0 To idx2

                    If BufFullPara(cnt3) <> 0 Then

                        'BYTE配列を再指定
                        ReDim Preserve BufStr(byte_a)
                        BufStr(byte_a) = BufFullPara(cnt3)
                        'BYTE配列の格納位置をずらす
                        byte_a = byte_a + 1
                    End If
                Next
            Next

            'NIL判定
            If BufStr IsNot Nothing Then
                'ASCIIコードに変換
                NickNameStr = System.Text.Encoding.Default.GetString(BufStr)
            End If

            If NickNameStr <> "" Then
                Dim BufCheck() As Byte = {0}

                BufCheck = System.Text.Encoding.Default.GetBytes(NickNameStr)

                ' A name that re-encodes to a single zero byte is treated as empty.
                If BufCheck IsNot Nothing And BufCheck.Length = 1 And BufCheck(0) = 0 Then
                    NickNameStr = ""
                End If

            End If
        End If

        ExchgNickNameStr = NickNameStr

    End Function

    ''' <summary>
    ''' ドライバーDB用のニックネーム名に変換する
    ''' </summary>
    ''' <param name="bStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetDispNickName(ByVal bStr As String) As String

        SetDispNickName = bStr
        Dim aStr As String = bStr

        ' An empty name is shown as "NoName", and SetRealNickName turns it back into an empty
        ' name.
        If aStr = "" Then
            SetDispNickName = "NoName"
        End If

    End Function

    ''' <summary>
    ''' ドライバー用のニックネーム名に変換する
    ''' </summary>
    ''' <param name="bStr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetRealNickName(ByVal bStr As String) As String

        SetRealNickName = bStr
        Dim aStr As String = bStr

        ' Both display placeholders map back to empty: "NoName" and the "---" used for unreadable
        ' names. A real nickname spelled "NoName" therefore also becomes empty.
        If aStr = "NoName" OrElse aStr = "---" Then
            SetRealNickName = ""
        End If

    End Function
#End Region


End Module
End Namespace
