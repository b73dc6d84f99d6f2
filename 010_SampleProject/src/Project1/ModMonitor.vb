' Marks which monitor sampling times the current serial link can carry, setting one
' GLB_MonitorCmbEnable flag per entry of GLB_MonitorCmb. The bytes of monitor commands polled each
' period are summed from fixed sizes. For each entry up to the first with an empty Cmnt, that sum
' is compared with what the PC link can move in one sampling period, and on a two-hop RS-485 path
' what the drive link can move as well.
#Region "参照ネームスペース"
Imports Project1.ModDefine
Imports Project1.ModMotProtocol
Imports Project1.ModProcess
Imports Project1.Glb0
Imports Project1.Glb1
Imports Project1.Glb2
Imports Project1.Glb3
Imports Project1.Glb7
Imports Project1.com
Imports Project1.uty
Imports Project1.Def1
Imports Project1.GLB4
Imports Project1.Com2DimCls
Imports Project1.clsDataGridView
Imports Project1.CMN1
Imports Project1.DEF2
Imports Project1.GLBMCHN
Imports Project1.clsPrm
#End Region

Namespace Project1
Module ModMonitor
    ''' <summary>
    ''' Byte counts per monitor command; the 2Fh and 33h sizes are always counted, the others only
    ''' when the matching option is active.
    ''' </summary>
    Private Const CommandDataSize_2Fh As Integer = 132
    Private Const CommandDataSize_33h As Integer = 41
    Private Const CommandDataSize_9Fh As Integer = 92
    Private Const CommandDataSize_23h As Integer = 77
    Private Const CommandDataSize_34h As Integer = 19
    Private Const CommandDataSize_79h As Integer = 27
    ''' <summary>
    ''' モニタコマンド（複数）の取得可能個数、およびモニタサンプリング時間をチェックする
    ''' </summary>
    ''' <param name="f_Safety">[in]セーフティイベントのモニター有無</param>
    ''' <param name="f_ExtMonitor">[in]追加モニターモンの有無</param>
    ''' <param name="f_DispErr">[out]エラー表示の要否</param>
    ''' <returns>処理結果[True/False]</returns>
    ''' <remarks></remarks>
    Public Function CheckTcmbSpeed(ByVal f_Safety As Boolean, ByVal f_ExtMonitor As Boolean, ByRef f_DispErr As Boolean) As Boolean

        Dim ret As Boolean = False
        Dim BaudRateDrv As Integer
        Dim BaudRatePC As Integer
        Dim SamplingTimeReal As Double
        Dim MonitorCommand As Integer
        Dim MonBitsPC As Integer
        Dim MonBitsDrv As Integer
        Dim EnableFlg As Boolean

        '----------------------------------------------------------------------------
        '   初期処理
        '----------------------------------------------------------------------------
        If (GLB_CommType = EnumCommType.use232) Or
            (GLB_CommType = EnumCommType.use485 And GLB_axis_no = 0) Then
            ' RS-232, or RS-485 to axis 0, uses only the PC link, so a zero drive rate makes the
            ' loop skip the drive-side share.
            BaudRateDrv = 0
        ElseIf GLB_CommType = EnumCommType.use485 Then
            Dim Rtn As Integer = MSDA_cmd.MSD_GetBaud(GLB_axis_no)
            ' A failed baud query returns False without setting f_DispErr.
            If Rtn = -1 Then
                Return ret
            End If
            If Rtn > Glb0.GLB_ComSpeed_Drv.Length - 1 Then
                Rtn = 2
            End If
            BaudRateDrv = Glb0.GLB_ComSpeed_Drv(Rtn)
        Else
            ' Other link types pass at once and leave GLB_MonitorCmbEnable untouched.
            ret = True
            Return ret
        End If

        EnableFlg = False

        '----------------------------------------------------------------------------
        '   モニタコマンドデータ数算出(バスでチェック対象とするモニタ以外)
        '----------------------------------------------------------------------------
        MonitorCommand = CommandDataSize_2Fh + CommandDataSize_33h

        If f_Safety = True Then
            MonitorCommand += CommandDataSize_9Fh
        End If
        If f_ExtMonitor = True Then
            MonitorCommand += CommandDataSize_23h
        End If

        'PANATERM-37　画面を開いた時点と計算結果が異なる
        If (GLB_SignalConvCount > 0) Then
            ' Signal conversion adds 27 + 19 = 46 bytes; with every option on, the total is 173 +
            ' 92 + 77 + 46 = 388 bytes.
            MonitorCommand += (CommandDataSize_79h + CommandDataSize_34h)
        End If

        '----------------------------------------------------------------------------
        '   モニタコマンド最大送信頻度算出(Bit/sec => データ/ms)
        '----------------------------------------------------------------------------
        MonBitsPC = CInt(com.GLB_Baud / 8)
        MonBitsDrv = CInt(BaudRateDrv / 8)

        For cnt As Integer = 0 To 100
            GLB_MonitorCmbEnable(cnt) = False
            If GLB_MonitorCmb(0, cnt).Cmnt = "" Then
                Exit For
            End If
            ' Name holds the sampling time in milliseconds, and CInt throws if it is not numeric;
            ' dividing by 1000 gives seconds.
            SamplingTimeReal = CInt(GLB_MonitorCmb(0, cnt).Name) / 1000.0

            '----------------------------------------------------------------------------
            '   モニタコマンドデータ数と現在のモニタ設定を加算
            '----------------------------------------------------------------------------
            Dim MonitorSize As Double = MonitorCommand / (MonBitsPC * SamplingTimeReal)

            ' On a two-hop path the same bytes also cross the drive link, and both shares together
            ' must stay within 1.0.
            If Not MonBitsDrv = 0 Then
                MonitorSize += (MonitorCommand / (MonBitsDrv * SamplingTimeReal))
            End If

            '----------------------------------------------------------------------------
            '   モニタコマンドの総送受信データ数とサンプリング時間をチェック
            '----------------------------------------------------------------------------
            If (MonitorSize > 1.0) Then
                ' MonitorSize is the share of link capacity used per period. At 115200 baud and 20
                ' ms it is 173 / (14400 × 0.02 = 288) ≈ 0.60, so the entry is enabled; at 10 ms it
                ' is 1.20 and disabled. A zero sampling time gives infinity and disables the
                ' entry.
                GLB_MonitorCmbEnable(cnt) = False
            Else
                GLB_MonitorCmbEnable(cnt) = True
                EnableFlg = True
            End If
        Next

        ' f_DispErr is only set to True, never cleared, so the caller supplies its initial value;
        ' one usable entry is enough to return True.
        If EnableFlg = False Then
            f_DispErr = True
            Return ret
        End If

        ret = True
        Return ret
    End Function


End Module
End Namespace
