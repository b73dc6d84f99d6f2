' Enables or disables the entries of a display menu on a form according to a bitmask of available
' functions. The mask is chosen from global values: the no-driver mask when com.PTM is 0,
' otherwise the mask for the current communication type. Each bit-gated item tests one bit of that
' mask. One item is gated instead on whether an info file exists on disk. MnuHyouji_Exclusion then
' runs on the form, and the parent menu item is repainted. Late binding on Frm and converting
' Integer to Boolean both rely on Option Strict Off.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO.File
Imports System.IO
Imports System.Management

Namespace Project1
Partial Friend Class Panaterm
	Inherits System.Windows.Forms.Form
    Public WithEvents _MnuHyouji_Oya_0 As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Used below as the mask bit 32 for item 6.
    ''' </summary>
    Private Const ExtInputSignal_Limit As Integer = 32
    Private Const MonitorIndex_SingleTurn As Integer = 9
    ''' <summary>
    ''' Used below as the menu index 10, gated by bit 65536.
    ''' </summary>
    Private Const MonitorIndex_MultiTurn As Integer = 10
    '------------------------------------------------------------------
    '   Menu表示 不許可設定
    '------------------------------------------------------------------
    Private Sub MnuHyoujiEnable(ByRef Frm As Object)
        Dim fnc As Integer
        Dim infinipath As String
        Dim infini As String
        ' This path is relative and is resolved under the application data folder; whether that
        ' file exists gates item 7.
        infini = "ini\def\" & GLB_GetInfoFilePath(InfoFile.Welcom, True)
        infinipath = UTY_AppDataFullPath(infini)

        If com.PTM = 0 Then        'CSV,INFOファイル誤取り込みだろうから、それに併せてモードセット（ドライバ接続なし）
            fnc = GLB_FncActiveNoDriver
        Else
            ' If no case matches, fnc stays 0 and every bit-gated item below is disabled.
            Select Case GLB_CommType
                Case EnumCommType.use232
                    fnc = GLB_FncActive232Driver
                Case EnumCommType.use485
                    fnc = GLB_FncActive485Driver
                Case EnumCommType.useusb
                    fnc = GLB_FncActiveUsbDriver
                Case EnumCommType.usewifi
                    fnc = GLB_FncActiveWifiDriver
            End Select
        End If

        Frm.MnuHyouji(0).Enabled = True                 ' Menu Serveレベル
        ' A nonzero And result converts to True. For example, with fnc = 5, item 1 (bit 4) and
        ' item 2 (bit 1) are enabled, while item 3 (bit 2) is disabled.
        Frm.MnuHyouji(1).Enabled = fnc And 4 ' Menu ゲインpid制御
        Frm.MnuHyouji(2).Enabled = fnc And 1 ' Menu Serveレベル
        Frm.MnuHyouji(3).Enabled = fnc And 2 ' Menu サーボoffゲイン切り換え
        Frm.MnuHyouji(15).Enabled = fnc And 2097152  ' Menu ｵｰﾄｹﾞｲﾝTuning
        Frm.MnuHyouji(5).Enabled = fnc And 8 ' Menu エンコ−ダ/逆ランプ
        Frm.MnuHyouji(4).Enabled = fnc And 16 ' Menu 慣性モーメント
        Frm.MnuHyouji(6).Enabled = fnc And ExtInputSignal_Limit   ' Menu 拡張入力信号
        Frm.MnuHyouji(MonitorIndex_MultiTurn).Enabled = fnc And 65536 ' Menu 自動FF-2
        Frm.MnuHyouji(11).Enabled = fnc And 131072 ' Menu 入力指令フィルタ-2
        Frm.MnuHyouji(12).Enabled = fnc And 262144
        Frm.MnuHyouji(13).Enabled = fnc And 524288
        Frm.MnuHyouji(14).Enabled = fnc And 1048576 ' Menu 外乱オブホーバ-2
        Frm.MnuHyouji(16).Enabled = fnc And 4194304 ' Menu フルクローズ設定-3
        Frm.MnuHyouji(18).Enabled = fnc And 8388608 ' Menu 移動平均フィルタ-2
        Frm.MnuHyouji(19).Enabled = fnc And 16777216 ' Menu アドバンスオートチューニング
        ' Shares bit 16777216 with item 19, so the two are always enabled together.
        Frm.MnuHyouji(26).Enabled = fnc And 16777216 ' Menu FFT解析
        Frm.MnuHyouji(27).Enabled = fnc And 8192 ' Menu アナログ入力２，３
        Frm.MnuHyouji(20).Enabled = fnc And 33554432 ' Menu ノッチフィルタ-3
        Frm.MnuHyouji(21).Enabled = fnc And 67108864
        Frm.MnuHyouji(22).Enabled = fnc And 134217728 ' Menu ブレーキシーケンス
        Frm.MnuHyouji(23).Enabled = fnc And 268435456 ' Menu ブレーキシーケンス

        Frm.MnuHyouji(24).Enabled = fnc And 536870912 ' Menu 積分リセット

        Frm.MnuHyouji(25).Enabled = fnc And 1073741824 ' Menu デバッグ

        Frm.MnuHyouji(28).Enabled = fnc And 16384 ' Menu アナボル
        If Not File.Exists(infinipath) Then      'INFOファイル未作成の場合
            _MnuHyouji_7.Enabled = False
        Else
            _MnuHyouji_7.Enabled = True
        End If
        ' Called only after every item's Enabled has been set.
        Call MnuHyouji_Exclusion(Frm)
        ' Repaints the parent menu item so the new enabled states show.
        _MnuHyouji_Oya_0.Invalidate()
    End Sub
End Class
End Namespace
