Option Strict Off
Option Explicit On

Namespace Project1
'---------------------------------------------------------------------------
'   FrmLog.log の mode（ログレベルのビット：1 一般 / 2 通信 / 4 ファイル / 8 アラーム / 16 警告）
'   呼び出し側の版ごとの名前をそれぞれのビットに当てる
'---------------------------------------------------------------------------
Partial Friend Class FrmLog
    ''' <summary>
    ''' Nested in FrmLog, so callers qualify it as FrmLog.enumLogKind; MsgKind is nested the same
    ''' way.
    ''' </summary>
    Public Enum enumLogKind As Short
        ForSystem = 1
        ForCSV = 4
        ForALARM = 8
    End Enum

    Public Enum MsgKind As Short
        M_WAR = 16
    End Enum
End Class

''' <summary>
''' Only the value counts: Log_Txt, LogMessageB and KIND_DATA all mean bit 1, while Msg_Err,
''' LogMessageA and KIND_ERR all mean bit 4.
''' </summary>
Public Enum MsgLogMode As Short
    Log_Txt = 1
    Msg_Err = 4
End Enum

Public Enum LogReadType As Short
    LogMessageB = 1
    LogMessageA = 4
End Enum

Public Enum logKindEnum As Short
    KIND_DATA = 1
    KIND_ERR = 4
End Enum

''' <summary>
''' This is the only name for bit 2 in these enums.
''' </summary>
Public Enum enumLogType As Short
    プロトコルエラー = 2
End Enum
End Namespace
