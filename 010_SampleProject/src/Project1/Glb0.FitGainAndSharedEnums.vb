Option Strict Off
Option Explicit On

Namespace Project1
'-----------------------------------------------------------------------------------
'   フィットゲインの状態・選択条件の定義（FG.Status, FG.Step1, FG.SelPara ...）
'-----------------------------------------------------------------------------------
Public Class FG

    '計測状態
    Public Enum Status
        ''' <summary>
        ''' Members after NONE take consecutive values from 1 upward, so DOING is 1 and
        ''' ERR_INST_SPEED is 24; inserting a member in the middle shifts the value of every member
        ''' after it.
        ''' </summary>
        NONE = 0
        DOING
        OK
        UP
        DOWN
        OVER
        COMPLETE
        UNDONE
        ERRORSTOP
        VIVRATION
        VIB
        GAIN
        DETECT
        RESONATED
        PARACHANGED
        UPGAIN_THRESHOLD_ERROR
        GAIN_RESONANCE_NORMAL
        ERR_TACK
        ERR_FRICTION
        ERR_TORQUE
        ERR_STABILIZATION
        ERR_MOTOR_SPEED
        ERR_LOADFACTOR
        ERR_INST_TIME
        ERR_INST_SPEED
    End Enum

    'GLB_FitGain2Step1 の行番号（定義ファイルの FitGain2Step1 行の順）
    Public Enum Step1
        ''' <summary>
        ''' The values are explicit and not consecutive: rows 1, 2, 6 and 10 have no name here, so
        ''' each value has to match its row's position rather than a running count.
        ''' </summary>
        INP = 0
        Rigidity = 3
        Mode = 4
        Torque = 5
        PosUnit = 7
        Response = 8
        FIR = 9
        INP_MFK = 11
    End Enum

    '位置単位パラメータの値
    Public Enum PosUnit
        pulse = 0
    End Enum

    'スレッドの終了状態（GLB_FG_StepCondition と比較）
    Public Enum SystemStep
        ''' <summary>
        ''' Finish takes its value from FG_StepCondition.None, so changing that member also changes
        ''' this constant.
        ''' </summary>
        Finish = FG_StepCondition.None
    End Enum

    ''' <summary>
    ''' Level2 and Level4 carry the values of FG_StepCondition.Step2 and Step4, so a level converts
    ''' to or compares with a step condition without any mapping table.
    ''' </summary>
    Public Enum StepConditionLevel
        Level2 = FG_StepCondition.Step2
        Level4 = FG_StepCondition.Step4
    End Enum

    '試行回数 0 は原因不明
    Public Enum ErrReason
        Unknown = 0
    End Enum

    '剛性・モードの選択
    Public Class SelPara
        Public rigidity As Integer
        Public mode As Integer
        ''' <summary>
        ''' Declaring this constructor removes the implicit parameterless one, so every SelPara must
        ''' be created with both rigidity and mode given.
        ''' </summary>
        Public Sub New(ByVal rg As Integer, ByVal md As Integer)
            rigidity = rg
            mode = md
        End Sub
    End Class

    '剛性・モード・応答パターンの選択
    Public Class SelPara2
        Public rigidity As Integer
        Public mode As Integer
        Public res_pattern As Integer
        ''' <summary>
        ''' As with SelPara, there is no parameterless constructor, and the arguments are taken in
        ''' the order rigidity, mode, response pattern.
        ''' </summary>
        Public Sub New(ByVal rg As Integer, ByVal md As Integer, ByVal rp As Integer)
            rigidity = rg
            mode = md
            res_pattern = rp
        End Sub
    End Class
End Class

Partial Module Glb0

    'キー入力の文字・仮想キーコード
    Public Const vbEscape As String = ChrW(27)
    Public Const VK_SPACE As Integer = &H20
    ''' <summary>
    ''' MouseButtons.Left is &amp;H100000, so the integer division in the comment gives 1.
    ''' </summary>
    Public Const vbLeftButton As Short = 1    'MouseButtons.Left \ &H100000

    '画面を表示中か（各フォームの Load で True、FormClosed で False）
    Public DspPmtLoad As Boolean
    Public DspBlkLoad As Boolean
    Public DspComPortUsb As Boolean
    Public DspNickNameSetting As Boolean
    Public DspObjLoad As Boolean
    Public DspSeries As Boolean

    'パラメータファイル読込・書込時の対象限定（分類 18 の 67～104 のみ）
    Public GLB_ReadFile As Boolean
    Public GLB_WriteFile As Boolean
    '試運転の設定画面を飛ばす
    Public GLB_SelretiaSkipFlg As Boolean
    'データインストール（FrmLzfDataInst.Execute の結果 0:未 1:中 2:済）
    Public PVT_FileCopied As Short

    'DefFil で保存するモデル（GLB_Model）。それ以外は IHX 形式
    Public Const GLB_Full As Short = 25
    Public Const GLB_Full2 As Short = 26

    'コメントの種別（GLB_Comment の 1 次元目）
    Public Enum EnumMKINK
        PARA = 0
        WAVE = 1
        TORQ = 2
        STEP2 = 3
    End Enum

    '通信ポート（GLB_Port）
    Public Enum EnumPORTTYPE
        ''' <summary>
        ''' Because NON is 0, an EnumPORTTYPE field that was never assigned reads as NON.
        ''' </summary>
        NON = 0
    End Enum

    '波形ファイル(wav)のバージョン
    Public Enum EnumWaveFileVersion
        ''' <summary>
        ''' Numbering starts at 2, so file versions 0 and 1 have no named member.
        ''' </summary>
        GCTONE_DatVer2 = 2
        GCTONE_DatVer3 = 3
        GCTONE_DatVer4 = 4
        GCTONE_DatVer5 = 5
    End Enum

    '通信インターフェース（GLB_ComEnable）が無いとき
    Public Enum PhaseStatus
        Disable = -1
    End Enum

    'フィットゲイン：移動量(Step2Move/Step4Move)の区分、マウス操作フラグの番号
    Public Enum PosiNegType
        Negative = 2
    End Enum

    Public Enum MoveCommand
        Dir = 4
    End Enum

    'プロトコル（GLB_Protocol）
    Public Enum ModelKind
        LTypeProtocol = 1
    End Enum

    'モニタ項目（GLB_Amplifier の番号）
    Public Enum enumMon
        ''' <summary>
        ''' These members fix positions 0, 21 and 22 of the GLB_Amplifier numbering.
        ''' </summary>
        ZeroDammy = 0
        TwentyOneDammy = 21
        TwentyTwoDammy = 22
    End Enum

    'ウィザードのパネル番号（FrmWizard.WizardPanelName）
    Public Enum E_DBPANELNO
        v_preview_torque_vel_limit_wizard = 10
    End Enum

    'オートチューニングの計測モード（AutoTuningParam.MeasureMode）
    Public Enum E_MeasureMode
        ''' <summary>
        ''' An E_MeasureMode field left at its default value of 0 reads as Initialization.
        ''' </summary>
        Initialization = 0
        Monitoring = 1
    End Enum

    'ユーザレベル（GLB_UserLevel：1 ノーマル / 2 管理者 / 3 サービスエンジニア）
    Public Enum EnumUserLevel As Short
        ''' <summary>
        ''' No member is 0, so a Short that still holds its default value matches no user level.
        ''' </summary>
        User = 1
        Maker = 2
        SE = 3
    End Enum

    'GLB_TesJogSetting の行（試運転 JOG 設定の並び）
    Public Enum CMD_NO
        ''' <summary>
        ''' Values 0 to 2 give the row order of the JOG settings, so a new row would take 3.
        ''' </summary>
        Velocity = 0
        AccTime = 1
        FirTime = 2
    End Enum

    'リアルタイムオートチューニング計測結果（MesInertiaResult）の列: 16-19 the load estimates as SetInputListStep2 reads them
    ' (inertia ratio, unbalanced load, dynamic friction, viscous friction); 22 is the vibration count (FitGainChk2)
    Public Enum Gainchk_list
        ''' <summary>
        ''' Each member is an explicit column number, so only its assigned value matters, not its
        ''' position in this list.
        ''' </summary>
        gc_Total_TRQ = 12
        gc_LoadInertia = 16
        gc_FricDynamic = 16
        gc_FricSpd0 = 18
        gc_DFrq = 17
        gc_Vibration = 19
    End Enum

End Module
End Namespace
