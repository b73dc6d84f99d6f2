' Declares the constants, Win32 and driver DLL entry points, and byte-packing helpers shared by
' the PT program, plus a startup check that ends the process when a driver DLL is missing or has
' the wrong version. The USB and Wi-Fi interfaces follow a handle pattern: PTUDL_Connect or
' PTWDL_Connect writes an IntPtr into hAmp, and the timeout, command and disconnect calls then
' take that handle. The PTM.dll calls likewise take the Integer that PTM_Open returns. The UTY and
' I64 helpers move numbers into and out of the byte buffers that the block and command calls
' exchange.
Imports Project1.globals

Namespace Project1
Module define

#Region "PT common"


    ''' <summary>
    ''' Status values in the same Short type that the PTM.dll functions return.
    ''' </summary>
    Public Const PTM_OK As Short = 1

    Public Const PTM_NG As Short = 0

    'グラフ座標軸設定
    '-------------------------------------------------------------------------------
    'グラフ座標軸設定		フーリエ変換グラフ設定
    '-------------------------------------------------------------------------------
    Public Const WGD_GRPX As Single = 1.0 '/* 0〜1.0 グラフ目盛線タイプ 1:表示 0:非表示*/  
    Public Const WGD_GRPY As Single = 2.5 '/* 0〜5   グラフ目盛線タイプ 0:なし 1:　　　(3:) */  

    'FFTデータの最大数-------------------------------------------------------------------------------
    Public Const MAX_FFT_MSR_POINTS As Short = 4096         '/*  測定ポイント数 */
    Public Const MAX_FFT_DSP_POINTS As Short = 4096         '/*  表示データ数 */
    Public Const MAX_FFT_DSP_FPFZNUM As Short = 16          '/*  バッファデータ数 */
    '-------------------------------------------------------------------------------

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Sequential)>
    Public Structure MEMORYSTATUS
        Dim dwLength As Integer
        Dim dwMemoryLoad As Integer
        Dim dwTotalPhys As Integer
        Dim dwAvailPhys As Integer
        Dim dwTotalPageFile As Integer
        Dim dwAvailPageFile As Integer
        Dim dwTotalVirtual As Integer
        Dim dwAvailVirtual As Integer
    End Structure

#End Region

#Region "PTド"


    ''' <summary>
    ''' The error codes rise by one from 3758096385, and FATAL_INSIDE stands apart at 3758161919.
    ''' The drivers return UInteger, and comparing a result with these ULong constants widens it
    ''' without changing the value.
    ''' </summary>
    Public Const PTUDL_ER_OK As ULong = 0                                 '/* 正常終了コード */
    Public Const PTUDL_ER_BAD_PARAM As ULong = 3758096385                '/* パラメータエラー */
    Public Const PTUDL_ER_AXIS_NOT_FOUND As ULong = 3758096386           '/* 未接続軸指定エラー */
    Public Const PTUDL_ER_AXIS_NOT_UNIQUE As ULong = 3758096387          '/* 未接続複数軸検索エラー */
    Public Const PTUDL_ER_ALREADY_CONNECTED As ULong = 3758096388        '/* 接続済検索エラー */
    Public Const PTUDL_ER_INVALID_AMPHDL As ULong = 3758096389           '/* PT軸のAmp番号エラー */
    Public Const PTUDL_ER_RCV_SIZE As ULong = 3758096390                 '/* 受信サイズエラー */
    Public Const PTUDL_ER_TIMEOUT As ULong = 3758096391                  '/* タイムアウトエラー */
    Public Const PTUDL_ER_FATAL_INSIDE As ULong = 3758161919             '/* 内部エラー(コード重複) */

    ''' <summary>
    ''' The first eight Wi-Fi codes have the same values as the USB codes above, so one numeric
    ''' result has the same meaning under either prefix.
    ''' </summary>
    Public Const PTWDL_ER_OK As ULong = 0                                 '/* 正常終了コード */
    Public Const PTWDL_ER_BAD_PARAM As ULong = 3758096385                '/* パラメータエラー */
    Public Const PTWDL_ER_AXIS_NOT_FOUND As ULong = 3758096386           '/* 未接続軸指定エラー */
    Public Const PTWDL_ER_AXIS_NOT_UNIQUE As ULong = 3758096387          '/* 未接続複数軸検索エラー */
    Public Const PTWDL_ER_ALREADY_CONNECTED As ULong = 3758096388        '/* 接続済検索エラー */
    Public Const PTWDL_ER_INVALID_AMPHDL As ULong = 3758096389           '/* PT軸のAmp番号エラー */
    Public Const PTWDL_ER_RCV_SIZE As ULong = 3758096390                 '/* 受信サイズエラー */
    Public Const PTWDL_ER_TIMEOUT As ULong = 3758096391                  '/* タイムアウトエラー */
    Public Const PTWDL_ER_SOCKET_INIT As ULong = 3758096392              '/* 初期化エラー */
    Public Const PTWDL_ER_IPADDR_NOT_FOUND As ULong = 3758096393         '/* IPアドレスエラー */
    Public Const PTWDL_ER_SOCKET_TIMEOUT As ULong = 3758096394           '/* タイムアウトエラー */
    Public Const PTWDL_ER_RCV_DATA_SIZE As ULong = 3758096395            '/* 受信データ数エラー */
    Public Const PTWDL_ER_RCV_DATA_CHECK As ULong = 3758096396           '/* 受信データ不良 */
    Public Const PTWDL_ER_INVALID_CHECKSUM As ULong = 3758096397         '/* チェックサムエラー */
    Public Const PTWDL_ER_CHECKSUM_FAILED As ULong = 3758096398          '/* チェックサムエラー */
    Public Const PTWDL_ER_SNDCMD_RCVRSP As ULong = 3758096399            '/* 送受信エラー */
    Public Const PTWDL_ER_COM_AUTHEN_CHECK As ULong = 3758096400         '/* ユーザ認証をかけたコマンドを操作範囲外に対して送信 */
    Public Const PTWDL_ER_COM_AUTHEN_FAILED As ULong = 3758096401        '/* → コマンドでなく相手からのレスポンスを受信したことをエラーコード表示 */
    Public Const PTWDL_ER_AUTHEN_RAND_FAILED As ULong = 3758096402       '/* ランダムデータ生成エラー */
    Public Const PTWDL_ER_FATAL_INSIDE As ULong = 3758161919             '/* 内部エラー(コード重複) */
    ''' <summary>
    ''' The default port passed as WifiPort to PTWDL_Connect.
    ''' </summary>
    Public Const PTWDL_TCP_PORT As UShort = 54321

    Declare Function PTM_LogOn Lib "PTM.dll" (ByVal i As Short) As Short           'LogFile出力許可関数
    Declare Function PTM_Ping Lib "PTM.dll" (ByVal i As Short) As Short            'DLLドライバの死活確認する関数
    Declare Function PTM_Version Lib "PTM.dll" (ByVal V As IntPtr, ByVal R As IntPtr) As Integer   'DLLドライバのバージョンを取得する関数


    Declare Function PTM_Cnt Lib "PTM.dll" () As Short                       'PTM数を取得する
    Declare Function PTM_Open Lib "PTM.dll" (ByVal Port As Short, ByVal Baud As Integer) As Integer
    ''' <summary>
    ''' PTM is ByRef here, so the DLL can change the caller's handle variable.
    ''' </summary>
    Declare Function PTM_Close Lib "PTM.dll" (ByRef PTM As Integer) As Short
    Declare Function PTM_SetT1 Lib "PTM.dll" (ByVal PTM As Integer, ByVal T1 As Integer) As Integer
    Declare Function PTM_SetT2 Lib "PTM.dll" (ByVal PTM As Integer, ByVal T2 As Integer) As Integer
    Declare Function PTM_SetRty Lib "PTM.dll" (ByVal PTM As Integer, ByVal try_Renamed As Short) As Short 'リトライ設定
    Declare Function PTM_SetMaster Lib "PTM.dll" (ByVal PTM As Integer, ByVal master As Short) As Short 'マスター設定
    Declare Function PTM_CloseAll Lib "PTM.dll" () As Short

    'ライブライ関数
    Declare Function PTM_PutChr Lib "PTM.dll" (ByVal PTM As Integer, ByVal c As Short) As Short
    Declare Function PTM_GetChr Lib "PTM.dll" (ByVal PTM As Integer) As Short
    ''' <summary>
    ''' Byte buffers are passed ByRef as one element, normally the first of an array, so the DLL
    ''' gets its address and reads or writes size bytes from there.
    ''' </summary>
    Declare Function PTM_PutBlk Lib "PTM.dll" (ByVal PTM As Integer, ByRef Buf As Byte, ByVal size As Short) As Short
    Declare Function PTM_GetBlk Lib "PTM.dll" (ByVal PTM As Integer, ByRef Buf As Byte, ByVal size As Short) As Short
    Declare Function PTM_SndCmd Lib "PTM.dll" (ByVal PTM As Integer, ByRef Data As Byte, ByVal size As Short) As Short
    Declare Function PTM_RcvCmd Lib "PTM.dll" (ByVal PTM As Integer, ByRef Data As Byte) As Short
    ''' <summary>
    ''' The export is named PTM_Clr, and this code calls it as PTM_ClrCom.
    ''' </summary>
    Declare Function PTM_ClrCom Lib "PTM.dll" Alias "PTM_Clr" (ByVal PTM As Integer) As Short         '31/05/04 追加
    ''' <summary>
    ''' Axis, cmd, mode and size are all ByRef, so after the call they may hold values written by
    ''' the DLL.
    ''' </summary>
    Declare Function PTM_SndRcv Lib "PTM.dll" (ByVal PTM As Integer, ByRef Axis As Short, ByRef cmd As Short, ByRef mode As Short, ByRef Data As Byte, ByRef size As Short) As Short

    Declare Function PTM_CalSum Lib "PTM.dll" (ByRef Data As Byte) As Byte
    Declare Function PTM_SumNG Lib "PTM.dll" (ByRef Data As Byte) As Short

    Declare Function PTM_SetBlk Lib "PTM.dll" (ByRef Buf As Byte, ByVal Axis As Short, ByVal cmd As Short, ByVal mode As Short, ByRef dat As Byte, ByVal size As Short) As Short

    'USB用
    Declare Function PTM_SndEnq Lib "PTM.dll" (ByVal PTM As Integer) As Short
    Declare Function PTM_RcvEnq Lib "PTM.dll" (ByVal PTM As Integer) As Short

    ''' <summary>
    ''' The aliases map these VB names to the PTM_SndCmd2 and PTM_RcvCmd2 exports.
    ''' </summary>
    Declare Function PTM_SndComCmd2 Lib "PTM.dll" Alias "PTM_SndCmd2" (ByVal PTM As Integer, ByVal Axis As Short,
                        ByVal cmd As Short, ByVal mode As Short, ByRef Data As Byte, ByVal size As Short) As Short
    Declare Function PTM_RcvComCmd2 Lib "PTM.dll" Alias "PTM_RcvCmd2" (ByVal PTM As Integer, ByRef Axis As Short, ByRef cmd As Short,
                        ByRef mode As Short, ByRef Data As Byte, ByRef size As Short) As Short

    ''' <summary>
    ''' Each UTY function passes its arguments unchanged to FFT2.FFT_Methods and returns that
    ''' result, and the ByRef bytes keep whatever the callee writes.
    ''' </summary>
    Function UTY_BtoS(ByVal a As Byte, ByVal B As Byte) As Short
        Return FFT2.FFT_Methods.UTY_BtoS(a, B)
    End Function
    Function UTY_BtoL(ByVal a As Byte, ByVal B As Byte, ByVal c As Byte, ByVal D As Byte) As Integer
        Return FFT2.FFT_Methods.UTY_BtoL(a, B, c, D)
    End Function
    Function UTY_StoB(ByVal S As Short, ByRef a As Byte, ByRef B As Byte) As Short
        Return FFT2.FFT_Methods.UTY_StoB(S, a, B)
    End Function
    Function UTY_LtoB(ByVal L As Integer, ByRef a As Byte, ByRef B As Byte, ByRef c As Byte, ByRef D As Byte) As Short
        Return FFT2.FFT_Methods.UTY_LtoB(L, a, B, c, D)
    End Function
    ''' <summary>A stored parameter value limited to the 32-bit range that UTY_LtoB sends.</summary>
    Function UTY_ClampToInt(ByVal D As Double) As Integer
        Return CInt(Math.Min(Math.Max(D, Integer.MinValue), Integer.MaxValue))
    End Function
    ''' <summary>The 64-bit value in the 8 bytes from Buf on, least significant first, as the drive sends it.</summary>
    Function I64_BufToDecimal(ByRef Buf As Byte) As Long
        Return System.Runtime.CompilerServices.Unsafe.ReadUnaligned(Of Long)(Buf)
    End Function
    ''' <summary>Puts Value into the 8 bytes from Buf on, least significant first.</summary>
    Function I64_DecimalToBuf(ByRef Buf As Byte, ByVal Value As Long) As Short
        System.Runtime.CompilerServices.Unsafe.WriteUnaligned(Buf, Value)
        Return 1
    End Function
    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Declare Sub GlobalMemoryStatus Lib "kernel32" (ByRef lpBuffer As MEMORYSTATUS)


    Public Declare Function PTUDL_Connect Lib "PTUsbDrvIF.dll" Alias "_PTUDL_Connect@8" (ByVal AmpNo As Byte, ByRef hAmp As IntPtr) As UInteger
    Public Declare Function PTUDL_Disconnect Lib "PTUsbDrvIF.dll" Alias "_PTUDL_Disconnect@4" (ByVal hAmp As IntPtr) As UInteger
    Declare Function PTUDL_SetTimeout Lib "PTUsbDrvIF.dll" Alias "_PTUDL_SetTimeout@8" (ByVal hAmp As IntPtr, ByVal TimeOut As UInteger) As UInteger

    Declare Function PTWDL_BroadCast Lib "PTWifiDrvIF.dll" (ByVal hAmpSum As IntPtr) As UInteger
    Declare Function PTWDL_GetBroadData Lib "PTWifiDrvIF.dll" (ByVal hAmpInfo As IntPtr) As UInteger
    Declare Function PTWDL_Connect Lib "PTWifiDrvIF.dll" (ByRef WifiIpAddr As String, ByVal WifiPort As UInt16, ByRef hAmp As IntPtr) As UInteger
    Declare Function PTWDL_Disconnect Lib "PTWifiDrvIF.dll" (ByVal hAmp As IntPtr) As UInteger
    Declare Function PTWDL_SetTimeout Lib "PTWifiDrvIF.dll" (ByVal hAmp As IntPtr, ByVal TimeOut As UInteger) As UInteger
    Public Declare Function PTUDL_SndCmdAndRcvRsp Lib "PTUsbDrvIF.dll" Alias "_PTUDL_SndCmdAndRcvRsp@20" (ByVal hAmp As IntPtr, ByVal SndSize As UInt16, ByVal SndData As IntPtr, ByVal RcvSize As UInt16, ByVal RcvData As IntPtr) As UInteger
    ''' <summary>
    ''' The Wi-Fi exports are undecorated and need no alias, unlike the USB ones.
    ''' </summary>
    Public Declare Function PTWDL_SndCmdAndRcvRsp Lib "PTWifiDrvIF.dll" (ByVal hAmp As IntPtr, ByVal SndSize As UInt16, ByVal SndData As IntPtr, ByVal RcvSize As UInt16, ByVal RcvData As IntPtr) As UInteger

    Declare Function PTWDL_EncryUserdata Lib "PTWifiDrvIF.dll" (ByRef pPlainText As String, ByVal nPlainTextLen As UInt16, ByVal nDataFlag As UInt16, ByVal pCipherText As IntPtr) As UInteger
    Declare Function PTWDL_DecryUserdata Lib "PTWifiDrvIF.dll" (ByVal pCipherText As IntPtr, ByVal nCipherTextLen As UInt16, ByVal pPlainText As IntPtr) As UInteger

#End Region

    Declare Function ReleaseDC Lib "user32.dll" (ByVal hwnd As IntPtr, ByVal hdc As IntPtr) As IntPtr


    ''' <summary>
    ''' Runs the PTM check, then the FFT check, and ends the process at the first failure group
    ''' after freeing its pins. It returns normally only when both DLLs load and their versions
    ''' pass.
    ''' </summary>
    Sub DLL_Check()
        Dim Version As Integer
        ' v(255) gives 256 bytes, indexes 0 to 255, as the output area for each version call.
        Dim v(255) As Byte
        Dim r(255) As Byte
        Dim VerGood As Boolean = True

        ' A missing DLL or entry point then leaves its error in Err instead of throwing, and the
        ' checks below read Err.Number to detect it.
        On Error Resume Next
        ' Pinning stops the garbage collector from moving the arrays while the DLL writes through
        ' the raw pointers.
        Dim gch As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(v, Runtime.InteropServices.GCHandleType.Pinned)
        Dim PtrVoid As IntPtr = gch.AddrOfPinnedObject()

        Dim gch2 As System.Runtime.InteropServices.GCHandle = Runtime.InteropServices.GCHandle.Alloc(r, Runtime.InteropServices.GCHandleType.Pinned)
        Dim PtrReady As IntPtr = gch2.AddrOfPinnedObject()


        'PTMドライバチェック
        Version = PTM_Version(PtrVoid, PtrReady)
        If Err.Number <> 0 Then
            MsgBox(GLB15.rm.GetString("define_define_DLL_Check_PTMExit").ToString, , GLB15.rm.GetString("define_define_DLL_Check_environment").ToString)
            VerGood = False
        ElseIf Version <> GLB_VersionPTM Then
            MsgBox(Replace(GLB15.rm.GetString("define_define_DLL_Check_PTMVer").ToString, "%VER%", Version) + Replace(GLB15.rm.GetString("define_define_DLL_Check_exit").ToString, "%VER%", GLB_VersionPTM), , GLB15.rm.GetString("define_define_DLL_Check_environment").ToString)
            VerGood = False
        End If

        ' End stops the process at once, so the pins are freed first. The FFT check is never
        ' reached after a PTM failure.
        If VerGood = False Then
            gch.Free()
            ReleaseDC(IntPtr.Zero, PtrVoid)

            gch2.Free()
            ReleaseDC(IntPtr.Zero, PtrReady)

            End
        End If

        'FFTドライバチェック
        Version = FFT_Version(PtrVoid, PtrReady)
        If Err.Number <> 0 Then
            MsgBox(GLB15.rm.GetString("define_define_DLL_Check_FFTExit").ToString, , GLB15.rm.GetString("define_define_DLL_Check_environment").ToString)
            VerGood = False
        End If
        ' FFT.dll only needs to be at least GLB_VersionFFT, so newer versions pass, unlike the
        ' exact PTM match.
        If Version < GLB_VersionFFT Then
            MsgBox(Replace(GLB15.rm.GetString("define_define_DLL_Check_FFTVer").ToString, "%VER%", Version) + Replace(GLB15.rm.GetString("define_define_DLL_Check_exit").ToString, "%VER%", GLB_VersionFFT), , GLB15.rm.GetString("define_define_DLL_Check_environment").ToString)
            VerGood = False
        End If

        ' Both handles are freed on every path that reaches here, whether the checks passed or
        ' failed.
        gch.Free()
        ReleaseDC(IntPtr.Zero, PtrVoid)

        gch2.Free()
        ReleaseDC(IntPtr.Zero, PtrReady)

        If VerGood = False Then
            End
        End If

    End Sub

End Module
End Namespace
