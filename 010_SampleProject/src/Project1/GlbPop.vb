Namespace Project1
Module GlbPop
    Public GLB_PopActive As Boolean

    ''' <summary>
    ''' One combo-box entry: the shown Name, the stored Data value and a comment. POP_Name maps a
    ''' Data value back to its Name.
    ''' </summary>
    Public Structure TypCmbDat
        Dim Name As String
        Dim Data As Integer
        Dim Cmnt As String
    End Structure

    '＜パラメータ関連定義＞
    Public Const POPCMB_VEL As Short = 0
    ''' <summary>
    ''' The POPCMB_ values 0 to 8 lie inside GLB_PopCmb's first range (0 to 10), the row that
    ''' POP_Name takes as Typ.
    ''' </summary>
    Public Const POPCMB_ACC As Short = 1
    Public Const POPCMB_DEC As Short = 2
    Public Const POPCMB_MOD As Short = 3
    Public Const POPCMB_BLK As Short = 4
    Public Const POPCMB_POS As Short = 5
    Public Const POPCMB_CMT As Short = 6        '計算して表示する (ToPosCmtConv)
    Public Const POPCMB_ACS As Short = 7
    Public Const POPCMB_DES As Short = 8

    '＜No.0～のプログラマブル動作用＞
    Public GLB_PopCmb(10, 100) As TypCmbDat

    Public Structure TypPopMon
        Dim Pos As Object                        '現在動作位置           (mm) 符号付きなので変数を変えた
        Dim Stt As Short                        '動作状態   (0:未定義  / 1:電源投入中 / 2:動作中 / 9:停止中)
        ''' <summary>
        ''' Inp and Out hold one terminal per bit, so terminal n is on when (Inp &gt;&gt; n) And 1
        ''' equals 1.
        ''' </summary>
        Dim Inp As Integer                     '入力端子状態 (各ビットが ON:1 / OFF:0 に対応)
        Dim Out As Integer                     '出力端子状態 (各ビットが ON:1 / OFF:0 に対応)
        Dim CurNo0 As Short                     '現在指令データNo 下位
        Dim CurNo1 As Short                     '現在指令データNo 上位
        Dim CurStp As Long                      '現在指令データNo 総合ステップ位置 (0～)
        Dim CurVel As Short                     '現在指令データNo 速度(rpm)
        Dim CurVelVel As Short                  '現在指令データNo 速度(%)
        Dim CurVelAcc As Short                  '現在指令データNo 加速度(ms)
        Dim CurVelDec As Short                  '現在指令データNo 減速度(ms)
        Dim CurCmd As Short                     '現在指令データNo 指令
        Dim CurCmdBlk As Short                  '現在指令データNo ブロック
        Dim CurCmdMod As Short                  '現在指令データNo モード

        Dim Vel As Short                        '速度　(%)　実質的なアニメーション制御用変数
        Dim Acc As Short                        '加速度(ms)　実質的なアニメーション制御用変数
        Dim AcS As Short                        '加速度特性　実質的なアニメーション制御用変数
        Dim Dec As Short                        '減速度(ms)　実質的なアニメーション制御用変数
        Dim DeS As Short                        '減速度特性　実質的なアニメーション制御用変数
        Dim Err_Renamed As Short                '発生アラームナンバー
    End Structure

    ' ＜プログラマブルモードのステップ＞
    Public Structure TypPopStep
        Dim Pos As Long                         ' 位置(内部　Pos単位)　－－－－　移動量ベース時:位置/差分:移動量ベース時:移動量
        Dim Vel As Short                        ' 速度(%)
        Dim Acc As Short                        ' 加速度(mS)
        Dim Dec As Short                        ' 減速度(mS)
        Dim PosMod As Short                     ' (0:絶対位置指令 / 1:相対位置指令)
        Dim Blk As Short                        ' (0:データテーブル処理しない / 1:データテーブル処理する)
        Dim Cmt As String                       ' comment
    End Structure
    ''' <summary>
    ''' Apart from POPATR_USER (0, no bit set), each flag is a distinct power of two, so flags
    ''' combine with Or and are tested with And. Example: 8 Or 512 = 520, where 520 And
    ''' POPATR_SYSTEM is nonzero and 520 And POPATR_READ_ONLY is 0.
    ''' </summary>
    Public Const POPATR_USER As Short = 0                   ' 1:一般パラメータ
    Public Const POPATR_SYSTEM As Short = 8                 ' 8:再設定後無効なパラメータ(この場合はPA=0:一般とPA=8:再設定後無効の両方が存在する可能性あり）
    Public Const POPATR_VALID_REBOOT As Short = 16          ' 16:再設定後有効なパラメータ
    Public Const POPATR_SUPERUSER As Short = 32             ' 32:Superuser Parameter
    Public Const POPATR_HIDE As Short = 64                  ' 64:絶対使ってはならない領域
    Public Const POPATR_NOT_USE As Short = 128              ' 128:使ってない領域
    Public Const POPATR_READ_ONLY As Short = 256            ' 256:Read only 設定不可のデータ
    Public Const POPATR_32BIT As Short = &H200              ' 512:32bit
    Public GLB_PopStepCountTop As Short     ' 00～0Fまで一度見つけたら以降はチェックしない
    Public GLB_PopStepCountUsr As Short
    Public GLB_PopStepCountSys As Short     ' 再設定後無効なパラメータの数
    Public GLB_PopStepCount As Short                ' 表示パラメータ数
    ''' <summary>
    ''' Both tables run from 0 to 1024, giving 1025 steps each.
    ''' </summary>
    Public GLB_PopStep(1024) As TypPopStep      ' 位置(内部用)
    Public GLB_PopStepPool(1024) As TypPopStep  ' Pool
    ''' <summary>
    ''' VBFixedArray(512) fixes PopStep's length at 513 only for VB file I/O such as FilePut and
    ''' FileGet. The field stays Nothing until Initialize runs ReDim, so each of the 17
    ''' GLB_PopStepInEEP entries needs Initialize before PopStep is indexed.
    ''' </summary>
    Public Structure TypPopStepInEEP
        Dim Valid As Boolean
        <VBFixedArray(512)>
        Dim PopStep() As TypPopStep
        Public Sub Initialize()
            ReDim PopStep(512)
        End Sub
    End Structure
    Public GLB_PopStepInEEP(16) As TypPopStepInEEP

    '＜プログラマブルモードのパラメータ＞
    Public Structure TypPopParam16
        Dim Name As String          ' パラメータ名
        Dim Lower As Integer          ' 下限
        Dim Upper As Integer          ' 上限
        Dim Value As Integer          ' 設定値  'PopはDecimal(10進数)
        Dim Attrib As Integer         ' 属性 （0:一般/8:再設定後無効/16:再設定後有効）
        Dim Type As Integer           ' 属性 （0:一般/1:複数/2:符号付き/4:小数点/8:16進数)
        ''' <summary>
        ''' Cmt is Nothing until Initialize allocates indices 0 to 4, which gives the five strings
        ''' noted.
        ''' </summary>
        <VBFixedArray(4)>
        Dim Cmt() As String         ' 文字　Max 5
        Public Sub Initialize()
            ReDim Cmt(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Same pattern as TypPopStepInEEP: Initialize must allocate the 513 entries, and each inner
    ''' element's Cmt needs its own Initialize.
    ''' </summary>
    Public Structure TypPopParam16InEEP
        Dim Valid As Boolean
        <VBFixedArray(512)>
        Dim PopParam16() As TypPopParam16
        Public Sub Initialize()
            ReDim PopParam16(512)
        End Sub
    End Structure
    ''' <summary>
    ''' Every element starts with Cmt = Nothing. Initialize must run per element before Cmt is read
    ''' or written.
    ''' </summary>
    Public GLB_PopParam16(512) As TypPopParam16
    Public GLB_PopParam16_En(512) As TypPopParam16
    Public GLB_PopParam16Pool(512) As TypPopParam16
    Public GLB_PopParam16InEEP(16) As TypPopParam16InEEP
    Public GLB_PopParam16CountTop As Short      ' 00～0Fまで一度見つけたら以降はチェックしない
    Public GLB_PopParam16CountUsr As Short
    Public GLB_PopParam16CountSys As Short      ' 再設定後無効なパラメータの数
    Public GLB_PopParam16Count As Short         ' 表示パラメータ数

    ''' <summary>
    ''' Field for field this matches TypPopParam16, including Integer Value, Lower and Upper, so the
    ''' two differ only as types.
    ''' </summary>
    Public Structure TypPopParam32
        Dim Name As String          ' パラメータ名
        Dim Lower As Integer          ' 下限
        Dim Upper As Integer          ' 上限
        Dim Value As Integer          ' 設定値
        Dim Attrib As Integer         ' 属性 （0:一般/1:再設定後無効）
        Dim Type As Integer           ' 属性 （0:一般/1:複数/2:符号付き/3:小数点)
        <VBFixedArray(4)>
        Dim Cmt() As String         ' 文字　Max 5
        Public Sub Initialize()
            ReDim Cmt(4)
        End Sub
    End Structure
    ''' <summary>
    ''' Same allocation rule as TypPopParam16InEEP: call Initialize before indexing PopParam32.
    ''' </summary>
    Public Structure TypPopParam32InEEP
        Dim Valid As Boolean
        <VBFixedArray(512)>
        Dim PopParam32() As TypPopParam32
        Public Sub Initialize()
            ReDim PopParam32(512)
        End Sub
    End Structure
    ''' <summary>
    ''' As with the 16-bit tables, each element's Cmt needs Initialize before use.
    ''' </summary>
    Public GLB_PopParam32(512) As TypPopParam32
    Public GLB_PopParam32_En(512) As TypPopParam32
    Public GLB_PopParam32Pool(512) As TypPopParam32
    Public GLB_PopParam32InEEP(16) As TypPopParam32InEEP
    Public GLB_PopParam32CountTop As Short      ' 00～0Fまで一度見つけたら以降はチェックしない
    Public GLB_PopParam32CountUsr As Short
    Public GLB_PopParam32CountSys As Short      ' 再設定後無効なパラメータの数
    Public GLB_PopParam32Count As Short         ' 表示パラメータ数


    Public GLB_PopSource As Glb0.EnumParaSource
    Public GLB_PopStatus As String                  ' Status
    Public GLB_PopRecvByPage As Boolean             '  Page全体をRecv中
    Public GLB_PopRecvByAxis As Boolean            ' Axis down/upload
    Public GLB_PopSync As Object

    ''' <summary>
    ''' The single As clause makes both variables Object.
    ''' </summary>
    Public GLB_PositionMax, GLB_PositionMin As Object ' (mm)　位置正・負 符号付き　[]内　最大・最小
    ''' <summary>
    ''' Searches row Typ of GLB_PopCmb over columns 0 to 100 in order, stopping at the first entry
    ''' whose Data equals V. Returns that entry's Name, or "" when none matches. A Typ outside 0 to
    ''' 10 raises IndexOutOfRangeException. Typ is ByRef but not changed.
    ''' </summary>
    Public Function POP_Name(ByRef Typ As Short, ByVal V As Integer) As String
        Dim s As String = ""
        Dim No As Short
        For No = 0 To 100
            ' Unfilled entries keep Data 0 and Name Nothing. When V is 0, an empty slot before the
            ' real entry matches, and Nothing is returned instead of "".
            If GLB_PopCmb(Typ, No).Data = V Then
                s = GLB_PopCmb(Typ, No).Name
                Exit For
            End If
        Next
        Return s
    End Function


End Module
End Namespace
