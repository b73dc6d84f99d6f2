Imports Microsoft.Win32
Namespace Project1
''' <summary>
''' Program-wide settings, table layouts and registry helpers. Every field is Public module state
''' shared by all forms, so any write here is seen everywhere.
''' </summary>
Module Glb0
#Region "定数／列挙体"

    ' for Debug
    Public Const BLKE2_ABLE As Boolean = False ' TRUE=BlockEditorpEditorVer2

    'ファイル読み込み用 定数対応表----------------------------------------------------+
    Public Const GLB_MI_HYOUJI_NONE As Short = -1           ' 未初期化の場合有効        |
    ''' <summary>
    ''' These index values leave 7 and 8 unused.
    ''' </summary>
    Public Const GLB_MI_HYOUJI_MENU As Short = 0            ' メインメニュー            |
    ''' <summary>
    ''' Each value names one screen and is used as a slot number, so it must stay inside
    ''' 0..GLB_MI_HYOUJI_MAX - 1. GLB_MI_HYOUJI_NONE (-1) lies outside that range and can only be
    ''' tested for, never used as an index.
    ''' </summary>
    Public Const GLB_MI_HYOUJI_PARA As Short = 1            ' パラメータ                  |
    Public Const GLB_MI_HYOUJI_MONI As Short = 2            ' モニタ                    |
    Public Const GLB_MI_HYOUJI_ALRM As Short = 3            ' アラーム                  |
    Public Const GLB_MI_HYOUJI_WAVE As Short = 4            ' 波形グラフィック          |
    Public Const GLB_MI_HYOUJI_AUTO As Short = 5            ' オートゲインチューニング  |
    Public Const GLB_MI_HYOUJI_FREQ As Short = 6            ' FFT調整                   |
    Public Const GLB_MI_HYOUJI_CLER As Short = 9            ' クリア                    |
    Public Const GLB_MI_HYOUJI_PIN As Short = 10            ' ピンアサインの入れ替え    |
    Public Const GLB_MI_HYOUJI_TRBL As Short = 11           ' トラブルシューティング    |
    Public Const GLB_MI_HYOUJI_SELRETIA As Short = 12           ' 試運転                    |
    Public Const GLB_MI_HYOUJI_AADJ As Short = 13           ' アナログ入力調整          |
    Public Const GLB_MI_HYOUJI_SPSR As Short = 14           ' Zフェイズ探査             |
    Public Const GLB_MI_HYOUJI_FITG As Short = 15           ' FITGAIN                   |
    Public Const GLB_MI_HYOUJI_SWIZ As Short = 16           ' セットアップウィザード    |
    Public Const GLB_MI_HYOUJI_HELP As Short = 17           ' ヘルプ更新                |
    Public Const GLB_MI_HYOUJI_OBJM As Short = 18           ' OBJECTモニター            |
    Public Const GLB_MI_HYOUJI_BLKE As Short = 19           ' ブロックオペレーション    |
    ''' <summary>
    ''' BLKE2 and GANTRY sit out of numeric order here. Any new entry must avoid every value already
    ''' taken.
    ''' </summary>
    Public Const GLB_MI_HYOUJI_BLKE2 As Short = 26          ' ブロックオペレーション2   |
    Public Const GLB_MI_HYOUJI_GANTRY As Short = 27         ' ガントリー                |
    Public Const GLB_MI_HYOUJI_PRGM As Short = 20           ' Programmable OBJ          |
    Public Const GLB_MI_HYOUJI_BLKM As Short = 21           ' ブロックオペレーションモニタ   |
    Public Const GLB_MI_HYOUJI_BATR As Short = 22           ' バッテリーリフレッシュ    |
    Public Const GLB_MI_HYOUJI_DIAG As Short = 23           ' 符号監視(サインモニター)  |
    Public Const GLB_MI_HYOUJI_RTEX As Short = 24           ' RTEXモニター   |
    Public Const GLB_MI_HYOUJI_MPPE As Short = 25           ' mppeコピー     |
    ''' <summary>
    ''' MOAS holds the highest value, 28, which is why GLB_MI_HYOUJI_MAX is 29. Any new screen given
    ''' a value above 28 needs GLB_MI_HYOUJI_MAX raised with it, or tables sized from that constant
    ''' will be one slot short.
    ''' </summary>
    Public Const GLB_MI_HYOUJI_MOAS As Short = 28           ' Motor Auto Setup          |
    ''' <summary>
    ''' One more than the highest index (28), so 0..28 fit in an array of this length.
    ''' </summary>
    Public Const GLB_MI_HYOUJI_MAX As Short = 29            ' 表示可能数                |
    '----------------------------------------------------------------------------------+

    'ファイル読み込み用 定数対応表---------------------------------------+
    Public Const GLB_MI_SETTEI_NONE As Short = -1           '　未初期化の場合有効  |
    ''' <summary>
    ''' The settings indexes run 0..6 with no gaps, and -1 is kept for the unset state. MODEL,
    ''' SERIES and WIFI carry the same trailing comment text but are three separate entries with
    ''' different numbers.
    ''' </summary>
    Public Const GLB_MI_SETTEI_AXIS As Short = 0            '　軸番号              |
    Public Const GLB_MI_SETTEI_MODEL As Short = 1           '　機種選択            |
    Public Const GLB_MI_SETTEI_PORT As Short = 2            '　ポート              |
    Public Const GLB_MI_SETTEI_COMM As Short = 3            '　通信速度            |
    Public Const GLB_MI_SETTEI_CULTURE As Short = 4         '　言語設定            |
    Public Const GLB_MI_SETTEI_SERIES As Short = 5          '　機種選択            |
    Public Const GLB_MI_SETTEI_WIFI As Short = 6            '　機種選択            |
    '--------------------------------------------------------------------+

    '未ロード／ユーザーロード／システムロード
    Public Const NO_LOAD As Short = 0        'ファイル未ロード
    ''' <summary>
    ''' The three load states are distinct values 0, 1 and 2, so one Short can record which source,
    ''' if any, supplied the settings. A Short field that is never assigned reads 0, which is
    ''' NO_LOAD.
    ''' </summary>
    Public Const USER_LOAD As Short = 1      '前回終了時のユーザー設定
    Public Const SYSTEM_LOAD As Short = 2    'ソフト標準のデフォルト設定

    '----------------------------------------------------------------------+
    Public Const UP As Short = 38                            'up key           |
    ''' <summary>
    ''' These key codes equal the Windows virtual-key values, for example 38 for Up and 27 for
    ''' Escape.
    ''' </summary>
    Public Const DOWN As Short = 40                          'down key         |
    Public Const KEY_PUP As Short = 33                       'PageUp key       |
    Public Const KEY_PDOWN As Short = 34                     'PageDown key     |
    Public Const KEY_LEFT As Short = 37                      'Left key         |
    Public Const KEY_RIGHT As Short = 39                     'Right key        |
    Public Const ESC As Short = 27                           'ESC key          |
    ''' <summary>
    ''' CR and ENQ are character codes rather than key codes. 13 is the ASCII carriage return and 6
    ''' is the ASCII ENQ control character, so they compare against received characters, not against
    ''' virtual keys like the entries above.
    ''' </summary>
    Public Const CR As Short = 13                            'CR Code          |
    Public Const ENQ As Short = 6                            'ENQ Code         |
    '----------------------------------------------------------------------+

    '----------------------------------------------------------------------+
    Public GLB_WarnNoModelOnGetModel As Short                ' モデル選択前警告メッセージ
    Public GLB_WarnNoModelOnLoadPrm As Short                 ' モデル選択前警告メッセージ
    Public Const WARN_MODEL_OFF As Short = 0                 ' モデル選択前警告メッセージ[無し]
    Public Const WARN_MODEL_ON As Short = 1                  ' モデル選択前警告メッセージ[有り]
    '----------------------------------------------------------------------+

    '印刷フォーマット---------------------------------------+
    Public GLB_PrintMode As Short             '印刷フォーマット選択
    Public Const PRINT_MODE_VER20 As Short = 0  '旧フォーマット
    Public Const PRINT_MODE_VER25 As Short = 1  '新フォーマット
    '----------------------------------------------------------+

    Public GLB_FrmPortDarty As Boolean

    '----------------------------------------------------------------------+
    Public Const MODE_2 As Short = 0 '0
    Public Const MODE_16 As Short = 1
    Public Const NO_MODE As Short = 0
    Public Const DATA_MODE As Short = 1
    '----------------------------------------------------------------------+
    Public STR_CR As Object
    Public GLB_StartUpDir As String
    ''' <summary>
    ''' GLB_OK is a Short, while GLB_OK_TRUE and GLB_OK_FALSE are Booleans. Assigning them to GLB_OK
    ''' converts True to -1 and False to 0, so later comparisons work on those numbers. The other
    ''' result codes 7, 9, 123 and 234 do not collide with -1 or 0.
    ''' </summary>
    Public GLB_OK As Short
    Public Const GLB_OK_TRUE As Boolean = True
    Public Const GLB_OK_FALSE As Boolean = False
    Public Const GLB_OK_RETRY As Short = 7
    Public Const GLB_OK_APLEND As Short = 9
    Public Const GLB_OK_BYE As Short = 123
    Public Const GLB_OK_PATH As Short = 234
    '----------------------------------------------------------------------+
    Public GLB_ExecutionRight As Short
    Public GLB_VersionPTM As Short
    Public GLB_VersionFFT As Short
    ''' <summary>
    ''' The field is Nothing until assigned, and concatenating Nothing adds no characters, so mutex
    ''' names made before it is set are just the bare names passed in.
    ''' </summary>
    Public GLB_KidouTime As String 'Use as GLB_MakeMutexName().
    '----------------------------------------------------------------------+
    'wifi有効状態
    Public Const GLB_ENABLED_WIFI As Boolean = False

    '' wifiの場合ダイアログを出す
    Public GLB_CommType As EnumCommType
    ''' <summary>
    ''' GLB_GetFuncActive and GLB_GetFuncVisible select their mask from GLB_CommType.
    ''' GLB_CurrCommType is a second field of the same enum that this module never reads, so the two
    ''' can differ.
    ''' </summary>
    Public GLB_CurrCommType As EnumCommType 'Change after commit popup works Wifi

    ' パラメータの格納場所
    Public GLB_ParaSource As EnumParaSource

    'パラメータシンクロナイズ
    Public GLB_ParaSync As Boolean
    Public GLB_ParaSyncSys As Boolean
    ''' <summary>
    ''' The hex literal has its top bit set, so as an Integer this constant holds a negative value;
    ''' code that treats it as a colour works on its bit pattern, not its sign.
    ''' </summary>
    Public Const COL_ERR As Integer = &HFFC00000

    ''' <summary>
    ''' Members start at 1, so a field of this type that is never assigned holds 0, which matches no
    ''' member. GLB_GetFuncActive and GLB_GetFuncVisible send such a value to their final Return 0.
    ''' </summary>
    Public Enum EnumCommType
        use232 = 1
        use485 = 2
        notuse = 3
        useusb = 4
        usewifi = 5
    End Enum

    ''' <summary>
    ''' Members start at 1, so a fresh GLB_ParaSource holds 0 and matches none of psdriver, PSfile,
    ''' PSdefault or PSError until a source is assigned.
    ''' </summary>
    Public Enum EnumParaSource
        psdriver = 1
        PSfile = 2
        PSdefault = 3
        PSError = 4
    End Enum

    ''' <summary>
    ''' UseRs232C is 0, so a fresh GLB_ComEnable means RS-232C. GLB_SetComEnable stores "0" for it
    ''' and "1" for both UseUsb and UseWifi, and GLB_CreateComEnable reads a stored "2" back as 1.
    ''' </summary>
    Public Enum EnumComEnable
        UseWifi = 2
        UseUsb = 1
        UseRs232C = 0
    End Enum

    ''' <summary>
    ''' typeX is 0, so a fresh GLB_AutoTuneType already holds typeX without any assignment.
    ''' </summary>
    Public Enum EnumAutoType
        typeX = 0
        typeZ = 1
        typeA = 2
    End Enum

    'ーーーーー空白ーーーーーーーー
    Public Const LOG_MODE_NON As Short = 0
    ''' <summary>
    ''' These are single-bit flags that can be combined. LOG_MODE_ALL (-1) sets every bit.
    ''' </summary>
    Public Const LOG_MODE_ETC As Short = 1
    Public Const LOG_MODE_COM As Short = 2
    Public Const LOG_MODE_DEF As Short = 4
    Public Const LOG_MODE_FIL As Short = 8
    Public Const LOG_MODE_DBG As Short = 16
    Public Const LOG_MODE_ALL As Short = -1

    '端末情報
    Public Const GLB_DefaultKisyuMei As String = "Default"
    Public GLB_KiSyuMei As String 'パラメータファイル名
    Public GLB_KiSyuMei2 As String 'A6のセーブ時影響を受ける、モデルやシリーズ名などの変数(アンプからはAmpNameから取得)
    Public GLB_FileMei As String   'パラメータファイルの末尾の署名
    Public GLB_SerialNo As String  'パラメータエディタ画面に表示するアンプシリアルNoの記憶
    Public GLB_NickName As String  'パラメータエディタ画面に表示するアンプシリアルNoの記憶
    ''' <summary>
    ''' GLB_SelretiaGetLimitVel reads this field to choose the velocity cap, so it must be set
    ''' before that function is called for the result to match the connected amplifier.
    ''' </summary>
    Public GLB_AmpType As ModAmpInfo.AmpTypeStatus 'アンプのタイプ:自動認識
    ''' <summary>
    ''' These three start as empty strings, while the string fields above start as Nothing. Code
    ''' that tests with String.IsNullOrEmpty treats both the same; an equality test against "" does
    ''' too in VB.
    ''' </summary>
    Public GLB_AmpNickName As String = ""
    Public GLB_oSeriesMei As String = ""
    Public GLB_oKiSyuMei As String = ""

    ''' <summary>
    ''' GLB_SeriesMei becomes the folder part of the paths built by GLB_GetDefFilePath,
    ''' GLB_GetInfoFilePath and GLB_GetImgFilePath, so it must be set before any of those run. While
    ''' it is Nothing, the first two produce paths that begin with a bare backslash.
    ''' </summary>
    Public GLB_SeriesMei As String  'パラメータエディタ画面に表示するシリーズ名の記憶
    Public GLB_SeriesMei2 As String 'A6のセーブ時影響を受ける、モデルやシリーズ名などの変数(アンプからはAmpNameから取得)
    ''' <summary>
    ''' Model codes are grouped by tens: 0 is automatic, 10..12 form one group and 20..26 another. A
    ''' new code must avoid all values already taken, because the codes are compared as plain
    ''' numbers.
    ''' </summary>
    Public GLB_Model As Short     'モデル選択タイプ
    Public Const MSD_AUTO As Short = 0   '0 自動認識
    Public Const MSD_Y As Short = 10   '1	MSD-Y*
    Public Const MSD_X As Short = 11   '2	MSD-X*
    Public Const MSD_XX As Short = 12   '2	MSD-XX*
    Public Const MSD_EX As Short = 20   '3	MSD-EX*
    Public Const MSD_P326 As Short = 21  '4	MSD-326*
    Public Const MSD_EP As Short = 22  ' Y & X & XX & EN & 326 &EP
    'E シリーズ
    Public Const MSD_Z As Short = 23   '2	MSD-Z*
    Public Const MSD_XP As Short = 24   '2	MSD-XX*
    Public Const MSD_A As Short = 25
    Public Const MSD_A6 As Short = 26
    ''' <summary>
    ''' Only PROT_X (1) and PROT_Z (5) are defined. A fresh GLB_Protocol holds 0, which matches
    ''' neither.
    ''' </summary>
    Public GLB_Protocol As Short  ' プロトコールタイプ

    Public Const PROT_X As Short = 1   '37Pin X & XX
    Public Const PROT_Z As Short = 5   '37Pin E & EN シリーズ
    ' CPUﾊﾞｰｼﾞｮﾝナンバー
    Public Const CPU_VER_NUM As Integer = 2
    ''' <summary>
    ''' Initialize sets the same values a new VerType already has, so its use is to clear an element
    ''' that has been filled before and is being reused.
    ''' </summary>
    Public Structure VerType
        Public Active As Boolean
        Public major As Short
        Public minor As Short
        Public revision As Short
        Public Sub Initialize()
            Me.Active = False
            Me.major = 0
            Me.minor = 0
            Me.revision = 0
        End Sub
    End Structure
    ''' <summary>
    ''' A new VerTypeExt holds Nothing in both strings. Initialize replaces them with empty strings,
    ''' so string methods can be called on them without a null check.
    ''' </summary>
    Public Structure VerTypeExt
        Public Active As Boolean
        Public Version As String
        Public Revision As String
        Public Sub Initialize()
            Me.Active = False
            Me.Version = ""
            Me.Revision = ""
        End Sub
    End Structure
    ''' <summary>
    ''' CPU_VER_NUM is an upper bound, so this holds 3 entries (0..2). GLB_CpuVerExt starts with one
    ''' entry.
    ''' </summary>
    Public GLB_CpuVer(CPU_VER_NUM) As VerType
    Public GLB_CpuVerExt(0) As VerTypeExt
    ''' <summary>
    ''' The count starts at 0 while GLB_CpuVerExt already has one slot, so the count of filled
    ''' entries and the array size are tracked separately and must not be confused.
    ''' </summary>
    Public GLB_CpuVerExtCount As Integer
#Region "拡張バージョン対応"
    ''' <summary>
    ''' Initialize sets No to -1, a value no real entry uses, so a reset element can be recognised
    ''' as unused.
    ''' </summary>
    Public Structure TypeDefVerName
        Public No As Integer
        Public NameVer As String
        Public NameRev As String
        ''' <summary>前バージョン名称を引き継ぐ場合 TRUE</summary>
        Public Chain As Boolean
        Public Sub Initialize()
            Me.No = -1
            Me.NameVer = ""
            Me.NameRev = ""
            Me.Chain = False
        End Sub
    End Structure
    Public GLB_DefVerNameCount As Integer
    ''' <summary>
    ''' Declared without bounds, so it is Nothing until a ReDim sizes it. GLB_DefVerNameCount starts
    ''' at 0, and a loop from 0 to count - 1 does not touch the array before then.
    ''' </summary>
    Public GLB_DefVerName() As TypeDefVerName
#End Region
#Region "モータータイプそのものの情報"
    Public Structure MotType
        Public Active As Boolean
        Public Model As String
        Public Sub Initialize()
            Me.Active = False
            Me.Model = ""
        End Sub
        ''' <summary>
        ''' Clone copies both fields into a new value. Because MotType is a structure, plain
        ''' assignment also copies it, so Clone and assignment give the same result here.
        ''' </summary>
        Public Function Clone() As MotType
            Dim MotClone As New MotType
            MotClone.Active = Me.Active
            MotClone.Model = Me.Model
            Return MotClone
        End Function

    End Structure

    Public GLB_MotModel As MotType 'モータモデル選択
#End Region


    '複数波形選択 YES/NO          
    Public GLB_MultiWave As Short
    ''' <summary>
    ''' Holds SERIES_ONLY (1) or SERIES_AND_MODEL (2). A fresh value is 0, which is neither choice.
    ''' </summary>
    Public GLB_SelectSeriesAndModel As Short
    Public Const SERIES_ONLY As Short = 1       'シリーズ選択時
    Public Const SERIES_AND_MODEL As Short = 2   '機種選択時

    ' Amp シリアルNo
    Public GLB_AmpSerialNo As String
    Public GLB_MotSerialNo As String

    Public GLB_ChkActiveAtCom As Boolean 'Comリトライ中の表示抑制に使用

    '共通ディレクトリランタイム
    '定常
    Public Const GLB_RC_CopyAppDataPath As String = "%AppData%\Lorvolin Industry\PANATERM"
    ''' <summary>
    ''' The %AppData% and %MyDocu% markers are part of the constant text. Nothing in this module
    ''' expands them, so the text must be turned into a real folder before it is used as a path.
    ''' </summary>
    Public Const GLB_RC_CopyMyDocuPath As String = "%MyDocu%\Lorvolin Industry\PANATERM"
    Public Const GLB_RC_OldAppDataPath As String = "%AppData%\Lorvolin Corporation\PANATERM"
    ''' <summary>
    ''' These texts are fixed section keys. The parentheses around the literals do not change their
    ''' values, and spaces and case are part of each key.
    ''' </summary>
    Public Const GLB_RC_CsvFileCpuVer As String = ("CPU VER")         'CPUﾊﾞｰｼﾞｮﾝ
    Public Const GLB_RC_CsvFileCpuVerExt As String = ("CPU VER EXT")    'CPUﾊﾞｰｼﾞｮﾝ拡張番号
    Public Const GLB_RC_CsvFileEnd As String = ("CSV END")         'CSVEND
    Public Const GLB_RC_CsvFileFreqComment As String = ("FREQ COMMENT")     'G
    Public Const GLB_RC_CsvFileModel As String = ("MODEL")           'モデル選択
    Public Const GLB_RC_CsvFileMotorModel As String = ("MOTOR MODEL")    'モータモデル
    Public Const GLB_RC_CsvFileParaComment As String = ("PARA COMMENT")   'H
    Public Const GLB_RC_CsvFileParticularApplication As String = "PARTICULAR APPLICATION"
    Public Const GLB_RC_CsvFileWaveComment As String = ("WAVE COMMENT")   'G
    Public Const GLB_RC_CsvFileStepComment As String = ("STEP COMMENT")   'G
    Public Const GLB_RC_CsvFileObjMoniComment As String = "OBJM COMMENT"   'G
    Public Const GLB_RC_CsvFileFitGainComment As String = "FITG COMMENT"   'G

    Public Const GLB_RC_CsvItemEnd As String = ("END")            'END

    ''' <summary>
    ''' Each relative folder constant ends with a backslash, so a file name can be appended directly
    ''' with &amp;.
    ''' </summary>
    Public Const GLB_RC_defFilePath As String = "ini\def\"
    Public Const GLB_RC_FrmMonitor_FrmMonitor_DispSetting_AmpNameKey As String = "Amp Name"
    Public Const GLB_RC_FrmMonitor_FrmMonitor_DispSetting_IntervalKey As String = "Interval"
    ''' <summary>
    ''' The bracketed key has the form of an INI section header, while AmpNameKey and IntervalKey
    ''' just above it are plain entry names.
    ''' </summary>
    Public Const GLB_RC_FrmMonitor_FrmMonitor_DispSettingKey As String = "[Disp Setting]"

    Public Const GLB_RC_FrmMonitor_FrmMonitor_IndexCode2 As String = "PinLog"

    Public Const GLB_RC_FrmMonitor_FrmMonitor_LogDataKey As String = "[Log Data]"
    Public Const GLB_RC_FrmMonitor_FrmMonitor_MonitorDispHeaderKey As String = "[Monitor Disp Header]"
    Public Const GLB_RC_FrmMonitor_FrmMonitor_StatusDispHeaderKey As String = "[Status Disp Header]"

    Public Const GLB_RC_StandardSeriesA5 As String = "MINAS-A5"
    Public Const GLB_RC_StandardSeriesA6 As String = "MINAS-A6"


    Public Const GLB_RC_helpFilePath As String = "help\"
    Public Const GLB_RC_HelpPanaterm As String = "PANATERMforA6.pdf"        'ソフトユーザーマニュアル
    Public Const GLB_RC_HelpPortCom As String = "UsbConnect.pdf"      '通信ポート切り替え
    ''' <summary>
    ''' HelpPortCom and HelpPort232 name the same file, so both help requests open one document.
    ''' </summary>
    Public Const GLB_RC_HelpPort232 As String = "UsbConnect.pdf"      '通信ポート切り替え(RS232設定)
    Public Const GLB_RC_HelpWifi As String = "WirelessSetup.pdf"   'Wifi設定
    Public Const GLB_RC_HelpComSetup As String = "ComSetup.pdf"
    Public Const GLB_RC_HelpSeries As String = "SeriesTypeSetting.pdf"     '機種ファイル
    Public Const GLB_RC_HelpPara As String = "Parameter.pdf"     'パラメータ編集画面
    Public Const GLB_RC_HelpMonitor As String = "Monitor.pdf"       '状態モニタ
    Public Const GLB_RC_HelpAlm As String = "Alarm.pdf"    'アラーム表示
    Public Const GLB_RC_HelpGadj As String = "AutoTuning.pdf"      'オートゲインチューニング
    Public Const GLB_RC_HelpGraph As String = "WaveFormGraphic.pdf"     '波形グラフィック
    Public Const GLB_RC_HelpSelretia As String = "TrialRun.pdf"        '試運転
    Public Const GLB_RC_HelpFft As String = "FftTuning.pdf"        'FFT
    Public Const GLB_RC_HelpAssign As String = "PinAssign.pdf"      'ピンアサイン変更
    Public Const GLB_RC_HelpTrbl As String = "TroubleShooting.pdf"       'トラブルシューティング
    Public Const GLB_RC_HelpAadj As String = "AnalogInputAdj.pdf"       'アナログ入力調整
    Public Const GLB_RC_HelpSpsr As String = "ZphaseSearch.pdf"     'z相探査機能
    Public Const GLB_RC_HelpFitGain As String = "FitGain.pdf"        'FitGain
    Public Const GLB_RC_HelpFitGain2 As String = "FitGain2.pdf"        'FitGain2
    Public Const GLB_RC_HelpWizard As String = "SetupWizard.pdf"      'セットアップウィザード
    Public Const GLB_RC_HelpObject As String = "ObjectEditor.pdf"     'OBJECTモニタ
    Public Const GLB_RC_HelpBattery As String = "BatteryRefresh.pdf"       'バッテリーリフレッシュ
    Public Const GLB_RC_HelpBlkEditor As String = "BlockEditor.pdf" 'ブロックオペレーション
    Public Const GLB_RC_HelpProg As String = "Programmable.pdf"      'Programmable OBJ
    Public Const GLB_RC_HelpBlkMonitor As String = "BlockMonitor.pdf"      'ブロックオペレーションモニタ-
    Public Const GLB_RC_HelpDrtDiag As String = "SignMonitor.pdf"      ' 符号監視(サインモニターヘルプ章)
    Public Const GLB_RC_HelpRtexMonitor As String = "RTEXMonitor.pdf"   ' RTEXモニターヘルプ
    Public Const GLB_RC_HelpMppeCopy As String = "MppeCopy.pdf"   ' OBJECTモニタ

    ''' <summary>
    ''' The pdf, prm and def folder constants hold the same text, so all three resolve to one
    ''' folder; changing one does not move the others.
    ''' </summary>
    Public Const GLB_RC_pdfFilePath As String = "ini\def\"
    Public Const GLB_RC_prmFilePath As String = "ini\def\"
    Public Const GLB_RC_imgFilePath As String = "img\"
    ''' <summary>
    ''' The title path is joined at compile time from two constants with +, which for String
    ''' constants gives "img\title.bmp".
    ''' </summary>
    Public Const GLB_RC_TitlePath As String = GLB_RC_imgFilePath + "title.bmp"
    '----------------------------------------------------------------------+

    Public GLB_CopyAppDataPath As String = ""
    Public GLB_OldAppDataPath As String = ""
    Public GLB_CopyMyDocuPath As String = ""
    ''' <summary>
    ''' A relative path. It is a field, not a constant, so it can be replaced at runtime.
    ''' </summary>
    Public GLB_StrIniName As String = "INI\PANATERM.INI"
    Public exePdfPath As String = ""

    Public GLB_ParaHelpProc As Process 'パラメータヘルプの起動プロセス
    Public GLB_ParaHelpF As Boolean = False 'パラメータヘルプの表示／非表示

    ' パラメータ数
    Public GLB_MaxItem As Short
    Public GLB_UserItem As Short
    Public GLB_SystemItem As Short
    Public GLB_SystemOffset As Short
    Public GLB_ValidMaxItem As Short
    Public GLB_CheckMaxItem As Short               'チェックサム計算数[ 2Byte単位 ]
    Public GLB_PmtTopAdrH As Short                 'ﾊﾟﾗﾒｰﾀ・ﾌﾟｰﾙ先頭位置

    ' パラメータ項目[Max.77×256項目]
    Public Const GLB_ParaX As Integer = 76
    Public Const GLB_ParaY As Integer = 256

    ''' <summary>
    ''' GLB_ParaX and GLB_ParaY are upper bounds, so each table has 77 × 257 cells. The user
    ''' (0..15), system (16..31) and GP (32..76) groups together fill all 77 rows.
    ''' </summary>
    Public GLB_ParaMenu(GLB_ParaX, GLB_ParaY) As Para
    ''' <summary>
    ''' Same shape as GLB_ParaMenu, so one (assort, no) pair addresses the same parameter in both
    ''' tables.
    ''' </summary>
    Public GLB_ParaMenu_En_Name(GLB_ParaX, GLB_ParaY) As String

    ''' <summary>
    ''' Stored as Double. GLB_SelretiaCalcEGearObj reads row GLB_AmplifierLogic (34) of this table
    ''' and treats any negative entry as an unsigned 32-bit pattern.
    ''' </summary>
    Public GLB_user_data(GLB_ParaX, GLB_ParaY) As Double
    ''' <summary>
    ''' Same shape as GLB_user_data, so the flag at (assort, no) belongs to the value at the same
    ''' position there.
    ''' </summary>
    Public GLB_user_use(GLB_ParaX, GLB_ParaY) As Boolean

    'A6パラメータのプール
    'シンク前の情報保存用：0:シンク前　1:シンク完了後
    'パラメータシンクロ完了の判定に使用
    Public GLB_UserDataPool(GLB_ParaX, GLB_ParaY) As Integer
    Public GLB_UserDataParallel(GLB_ParaX, GLB_ParaY) As Integer
    ''' <summary>
    ''' 16 entries, 0..15, the same count as the user parameter rows PRM_USER_START..PRM_USER_END.
    ''' </summary>
    Public GLB_UserDataStatPool(15) As String
    Public GLB_ParallelFile As String
    Public GLB_UserDataStat As String
    Public GLB_UserDataStatFile As String
    Public GLB_UserDataStatFileUpdateDate As String

    Public GLB_axis_no As Short
    ''' <summary>
    ''' 32 entries, matching GLB_axis_no_max (31) as the upper bound.
    ''' </summary>
    Public GLB_AxisStat(31) As String
    ''' <summary>
    ''' Nothing until sized; ExtractionListCount starts at 0 and holds the number of filled entries
    ''' separately from the array length.
    ''' </summary>
    Public ExtractionList() As ObjData
    Public ExtractionListCount As Integer
    ''' <summary>
    ''' Created when the module starts, so it is an empty list rather than Nothing and can be added
    ''' to at once.
    ''' </summary>
    Public GLB_PDS As New List(Of List(Of String))

    Public GLB_OPT As Short

    ''' <summary>
    ''' In a new Para, Input is Nothing and InputType is 0, which is not a Para_InputType member.
    ''' Para has no Initialize, so every field must be set explicitly.
    ''' </summary>
    Public Structure Para
        Public Name As String
        Public Attrib As Short
        Public Type As Short
        Public min_data As Integer
        Public max_data As Integer
        Public Message As String
        Public assortment As String
        Public no As String
        Public default_date As Integer
        Public InputType As Para_InputType
        Public Input() As String
        Public IncreaseValue As String
        Public DecimalPlaces As String
        Public Unit As String
    End Structure

    ''' <summary>
    ''' A reduced copy of Para for printing. GLB_Print has the same shape as GLB_ParaMenu, so both
    ''' are addressed by the same (assort, no).
    ''' </summary>
    Public Structure ParaPrint
        Public assortment As String
        Public no As String
        Public Name As String
        Public Attrib As Short
        Public Type As Short
        Public Message As String
        Public default_date As Integer
    End Structure

    ''' <summary>
    ''' The members start at 1, so 0 in an InputType field means no input kind has been chosen.
    ''' </summary>
    Public Enum Para_InputType
        Spin = 1
        Combo = 2
    End Enum

    '' Obj_Tree作成のためのオリジナル構造体
    '================GainParameterのツリー型テーブルのための構造体================
    Public Structure OBJ_Tree
        Public Mode As String
        Public theme As String ''
        Public Node1 As String ''
        Public Node2 As String ''
        Public Node3 As String ''
        Public MainIndex As String
        Public SubIndex As String
        Public Assort As Integer
        Public No As Integer
        Public IsFromValue As Boolean
        ''' <summary>
        ''' Every field is reset, so an element reused after Initialize carries nothing from its
        ''' earlier use.
        ''' </summary>
        Public Sub Initialize()
            Me.Mode = ""
            Me.theme = ""
            Me.Node1 = ""
            Me.Node2 = ""
            Me.Node3 = ""
            Me.MainIndex = ""
            Me.SubIndex = ""
            Me.Assort = 0
            Me.No = 0
            Me.IsFromValue = False
        End Sub
    End Structure
    ''' <summary>
    ''' Created when the module starts, so it is an empty list, not Nothing.
    ''' </summary>
    Public GLB_OBJ_Tree As New List(Of OBJ_Tree)

    Public GLB_RangeOut As Boolean     'パラメータチェック用設定範囲外ビン
    Public GLB_RangeOut_LOCK As Boolean     'パラメータチェック用設定範囲外ビンのロック用
    Public index_mode As Short

    Public Structure ObjData
        Public MainIndex As String
        Public SubIndex As String
        Public Assort As Integer
        Public No As Integer
        Public ParaItem As String
        Public Name As String
        Public Type As String
        Public Min As String
        Public Max As String
        Public Unit As String
        Public Attrib As Integer
        Public Value As String
        Public Eep As Boolean
        Public kind As String
        Public InputType As Para_InputType
        Public Input() As OperationCombo
        Public IsFromTree As Boolean
        ''' <summary>
        ''' Initialize leaves Input untouched. A reused element keeps its old combo list, and a new
        ''' one holds Nothing there.
        ''' </summary>
        Public Sub Initialize()
            MainIndex = ""
            SubIndex = ""
            Assort = -1
            No = -1
            ParaItem = ""
            Name = ""
            Type = ""
            Min = ""
            Max = ""
            Unit = ""
            ' &H100 is 256, the ATR_READ_ONLY bit, so an entry starts read-only until its
            ' attribute is set. Value starts as "-" and Eep as True.
            Attrib = (&H100)
            Value = "-"
            Eep = True
            kind = ""
            InputType = Para_InputType.Spin
            IsFromTree = False
        End Sub
    End Structure
    Public GLB_GP_ParaCount As Integer
    ''' <summary>
    ''' Nothing until sized, with GLB_GP_ParaCount holding the number of filled entries.
    ''' </summary>
    Public GLB_GP_Para() As ObjData '=[Max.76×256項目] 022
    Public GLB_OBJ_FileData() As ObjData
    Public GLB_OBJ_File As String
    '================GANTRY関連ここまで================

    '================ESM関連================
    Public Const GLB_PDSMax As Integer = 1
    ''' <summary>
    ''' The count of used GLB_ESM entries; it starts at 0 while GLB_ESM is still Nothing.
    ''' </summary>
    Public GLB_ESM_Count As Integer

    Public Structure ESM_Pack
        Public Phase As Integer
        Public Contact As Boolean
        Public Text As String
        ''' <summary>
        ''' Text starts as "-" rather than an empty string, the same placeholder ObjData uses for
        ''' Value.
        ''' </summary>
        Public Sub Initialize()
            Phase = 0
            Contact = False
            Text = "-"
        End Sub
    End Structure
    Public GLB_ESM() As ESM_Pack '=[ PDSMax ]

    Public Enum ObjPDS
        staBit = 0
        staName = 1
    End Enum
    '================ESM関連================

    '================GANTRY関連================
    'GANTRY設定の構造体
    Public GLB_GANTRY_Set_Count As Integer
    ''' <summary>
    ''' Initialize resets the text fields and InputType but leaves Input untouched, so a reused
    ''' element keeps its old combo list.
    ''' </summary>
    Public Structure GANTRY_Set
        Public MainIndex As String
        Public SubIndex As String
        Public Name As String
        Public InputType As Para_InputType
        Public Input() As OperationCombo
        Public Sub Initialize()
            MainIndex = ""
            SubIndex = ""
            Name = ""
            InputType = Para_InputType.Spin
        End Sub
    End Structure

    Public GLB_GANTRY_Set() As GANTRY_Set
    Public GLB_GANTRY_Set_Count2 As Integer
    ''' <summary>
    ''' A second GANTRY_Set table with its own count, kept apart from GLB_GANTRY_Set.
    ''' </summary>
    Public GLB_GANTRY_Set2() As GANTRY_Set
    Public GLB_GANTRY_Validtype As Integer
    'OBJECTの大分類取得用
    Public Structure Obj_Status
        Public ReadName As String
        Public ReadFrom As ObjSet
        ''' <summary>
        ''' A new Obj_Status holds 0 in ReadFrom, which is toAmp, not NotSet. Only Initialize puts
        ''' it at NotSet (-1), so it must run before ReadFrom is tested for NotSet.
        ''' </summary>
        Public Sub Initialize()
            ReadName = ""
            ReadFrom = ObjSet.NotSet
        End Sub
    End Structure
    Public GLB_Obj_Status As Obj_Status '=[MainIndex] 

    ''' <summary>
    ''' NotSet is -1 and the real targets run 0..3, so a test of ReadFrom &gt;= 0 tells whether any
    ''' target has been recorded.
    ''' </summary>
    Public Enum ObjSet
        NotSet = -1
        toAmp = 0
        toFile = 1
        toDef = 2
        toBefore = 3
    End Enum

    'UnitChange
    Public GLB_UnitChange_Count As Integer
    ''' <summary>
    ''' Initialize sets Type to Acc (0), the same value a new element already holds, and fills all
    ''' twelve unit texts with "".
    ''' </summary>
    Public Structure UnitChange
        Public MainIndex As String
        Public SubIndex As String
        Public Assort As Integer
        Public No As Integer
        Public Type As UnitType
        Public Unit() As String
        Public Sub Initialize()
            MainIndex = ""
            SubIndex = ""
            Assort = -1
            No = -1
            Type = UnitType.Acc
            ' Twelve unit texts, indices 0..11.
            ReDim Unit(11)
            For ii As Integer = 0 To 11
                Unit(ii) = ""
            Next ii
        End Sub
    End Structure
    Public GLB_UnitChange() As UnitChange

    Public Enum UnitType
        Acc = 0
        Dec = 1
    End Enum

    ''' <summary>
    ''' HomeSetIndex below folds the two limit kinds of this enum into one Limit = 2. Offset and
    ''' Actual have the same numbers in both enums.
    ''' </summary>
    Public Enum HomeIndexCond
        Offset = 0
        Actual = 1
        LimitEncoder = 2
        LimitLinear = 3
    End Enum

    Public Enum HomeSetIndex
        Offset = 0
        Actual = 1
        Limit = 2
    End Enum

    'OBJECTのHOME/OFFSET条件項目
    Public GLB_OBJ_HomeOffsetCount As Integer
    Public Structure OBJ_HomeOffset
        Public Index As Integer
        Public MainIndex As String
        Public SubIndex As String
        Public Assort As Integer
        Public No As Integer
        ''' <summary>
        ''' Initialize sets Assort and No to 0 rather than -1, so an initialized entry cannot be
        ''' told from a real key of (0, 0).
        ''' </summary>
        Public Sub Initialize()
            Index = 0
            MainIndex = ""
            SubIndex = ""
            Assort = 0
            No = 0
        End Sub
    End Structure
    Public GLB_OBJ_HomeOffset() As OBJ_HomeOffset
    '================GANTRY関連ここまで================

    'ブロックオペレーション
    Public GLB_Blk_Status As Blk_Status '=[MainIndex] 

    Public Structure Blk_Status
        Public ReadName As String
        Public ReadFrom As BlkSet
        ''' <summary>
        ''' As with Obj_Status, a new value holds 0, which is BlkSet.toAmp; only Initialize gives
        ''' NotSet.
        ''' </summary>
        Public Sub Initialize()
            ReadName = ""
            ReadFrom = BlkSet.NotSet
        End Sub
    End Structure

    ''' <summary>
    ''' BlkSet repeats ObjSet member for member, so the two can be mapped onto each other number for
    ''' number.
    ''' </summary>
    Public Enum BlkSet
        NotSet = -1
        toAmp = 0
        toFile = 1
        toDef = 2
        toBefore = 3
    End Enum

#Region "BlockEditor"
    '//例外事項
    Public GLB_BlockEditC As BlockEditC

    Public Structure BlockEditC
        Public blk As Integer
        Public prg As Integer
    End Structure

    '「ベース」
    Public GLB_BlockOpeParameter As New List(Of BlockOpeParameter)

    Public Structure BlockOpeParameter
        Public Name As String
        Public Assort As Integer
        Public No As Integer
        ''' <summary>
        ''' Initialize sets No to -1 but leaves Assort as it was, so a reused element keeps its old
        ''' Assort value.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            No = -1
        End Sub
    End Structure

    '「各種条件」
    Public GLB_BlockOpeCondition As New List(Of BlockOpeCondition)

    Public Structure BlockOpeCondition
        Public value_prog As Integer
        Public value_block As Integer
        Public step_block As Integer
        Public step_prog As Integer
        Public en_editBP As Boolean
        Public en_editTC As Boolean
        Public en_editGP As Boolean
        ''' <summary>
        ''' All four step and value fields start at -1, and all three edit switches start off, so
        ''' nothing is editable until a condition is filled in.
        ''' </summary>
        Public Sub Initialize()
            value_prog = -1
            value_block = -1
            step_block = -1
            step_prog = -1
            en_editBP = False
            en_editTC = False
            en_editGP = False
        End Sub
    End Structure

    '「コマンド」
    Public GLB_BlockOpeCommandCount As Integer '最大カウント数
    ''' <summary>
    ''' Nothing until sized; GLB_BlockOpeCommandCount holds the number of entries separately.
    ''' </summary>
    Public GLB_BlockOpeCommand() As BlockOpeCommand

    Public Structure BlockOpeCommand
        Public no As Integer
        Public name As String
        Public count As Integer
        Public size As Integer
        Public code As Integer
        Public input() As BlockOpeItem
        ''' <summary>
        ''' code starts at 1 while the other numbers start at -1. input is left untouched, so it is
        ''' Nothing in a new element.
        ''' </summary>
        Public Sub Initialize()
            no = -1
            name = ""
            count = -1
            size = -1
            code = 1
        End Sub
    End Structure

    Public Structure BlockOpeItem
        Public bitsize As Integer
        Public Index As Integer
        Public Name As String
        ''' <summary>
        ''' Both numbers start at -1 to mark an item that has not been read yet.
        ''' </summary>
        Public Sub Initialize()
            bitsize = -1
            Index = -1
            Name = ""
        End Sub
    End Structure

    'プログラマブルコマンド
    Public GLB_ProgramableCommandCount As Integer
    ''' <summary>
    ''' Programmable commands reuse the BlockOpeCommand layout, so one reader or editor can handle
    ''' both tables.
    ''' </summary>
    Public GLB_ProgramableCommand() As BlockOpeCommand

    ' プログラマブル――Vollection用
    Public Structure OperationItem
        Public name As String
        Public index As Integer
        Public min As String
        Public max As String
        Public init As String
        Public kind As String
        Public input() As OperationCombo
        ''' <summary>
        ''' Initialize leaves input untouched, so a new OperationItem keeps Nothing there until a
        ''' combo list is attached.
        ''' </summary>
        Public Sub Initialize()
            name = ""
            index = -1
            min = ""
            max = ""
            init = ""
            kind = ""
        End Sub
    End Structure
    Public GLB_OperationComboCount As Integer
    Public GLB_OperationCombo() As OperationItem

    Public Structure OperationCombo
        Public No As String
        Public Name As String
        Public Sub Initialize()
            No = ""
            Name = ""
        End Sub
        ''' <summary>
        ''' CInt throws for any No that is not integer text. After Initialize, No is "", so Key must
        ''' not be read until No is filled.
        ''' </summary>
        Public ReadOnly Property Key As Integer
            Get
                Return CInt(No)
            End Get
        End Property
        ''' <summary>
        ''' Key and Value expose the number and the text under uniform names. RtexComCombo and
        ''' FitGainCombo offer the same pair, but only this Key converts text and can throw.
        ''' </summary>
        Public ReadOnly Property Value As String
            Get
                Return Name
            End Get
        End Property
    End Structure

    '「タスクコマンド」ーー未
    Public GLB_TaskOpeCommandCount As Integer '最大カウント数
    Public GLB_TaskOpeCommand() As TaskOpeCommand

    Public Structure TaskOpeCommand
        Public name As String
        Public col As Integer
        Public size As Integer
        Public min As Integer
        Public max As Integer
        Public init As Integer
        Public kind As String
        Public input() As OperationCombo
        ''' <summary>
        ''' init starts at -1 while min, max and size start at 0, so an unread command has an empty
        ''' 0..0 range and no initial value.
        ''' </summary>
        Public Sub Initialize()
            name = ""
            col = -1
            min = 0
            max = 0
            size = 0
            init = -1
            kind = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Two lists of the same record type, each created when the module starts, so both are empty
    ''' rather than Nothing.
    ''' </summary>
    Public GLB_TaskParaMsg As New List(Of CustomParaMsg)
    Public GLB_CustomParaMsg As New List(Of CustomParaMsg)

    Public Structure CustomParaMsg
        Public Assort As Integer
        Public No As Integer
        Public Name As String
        Public Msg As String
        Public Sub Initialize()
            Assort = -1
            No = -1
            Name = ""
            Msg = ""
        End Sub
    End Structure

    'コマンドの表示がある画面のまとめ
    'タスクプログラマブルコマンド
    Public GLB_CustomEnableListCount As Integer '最大カウント数
    Public GLB_CustomEnableList() As CustomEnable

    Public Structure CustomEnable
        Public name As String
        Public bit As Integer
        Public size As Integer
        Public input() As String
        Public Sub Initialize()
            name = ""
            bit = -1
            size = -1
            ' Initialize leaves a single empty slot, so input is never Nothing afterwards.
            ReDim input(0)
        End Sub
    End Structure

    '
    Public GLB_CustomParaListCount As Integer '最大カウント数
    ''' <summary>
    ''' Nothing until sized; GLB_CustomParaListCount holds the number of filled entries.
    ''' </summary>
    Public GLB_CustomParaList() As CustomParaItem

    Public Structure CustomParaItem
        Public Name As String
        Public Assort As Integer
        Public No As Integer
        Public Count As Integer
        Public input() As BlockOpeItem
        ''' <summary>
        ''' Initialize leaves input untouched, so a new item holds Nothing there.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            Assort = -1
            No = -1
            Count = -1
        End Sub
    End Structure

    Public Structure BlockMoniSelection
        Public Name As String
        Public Active As Integer
        ''' <summary>
        ''' Active is an Integer that starts at -1, which is neither 0 nor 1, so an unread selection
        ''' can be told from an explicit off.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            Active = -1
        End Sub
    End Structure
    Public GLB_BlockMoniSelection As New List(Of BlockMoniSelection)

    Public GLB_ProgMoniCount As Integer '//モニタの最大カウントを超えない作り

    Public Structure BlockVersionDef
        Public BlockMain As Integer
        Public BlockSub As Integer
        Public BlockVersion As Integer
        Public Sub Initialize()
            BlockMain = 0
            BlockSub = 0
            BlockVersion = 0
        End Sub
    End Structure
    ''' <summary>
    ''' One statement declares three Integers and a list. Only the list is created at start; the
    ''' three Integers begin at 0.
    ''' </summary>
    Public GLB_BlockVersion As Integer, GLB_BlockVersionFile As Integer, GLB_BlockVersionMax As Integer, GLB_BlockVersionDef As New List(Of BlockVersionDef)

#End Region
    Public GLB_StartTime As System.DateTime
    ' パラメータコメント情報
    Public Const GLB_axis_no_max As Short = (31)
    ''' <summary>
    ''' These kinds 0..6 are the first index of GLB_Comment and GLB_Comment_Back, whose first bound
    ''' is 6.
    ''' </summary>
    Public Const COMMENT_PARA As Short = 0
    Public Const COMMENT_WAVE As Short = 1 ' [^_^]
    Public Const COMMENT_FREQ As Short = 2 ' [^_^]
    Public Const COMMENT_STEP As Short = 3 ' [^_^]
    Public Const COMMENT_OBJM As Short = 4 ' [^_^]
    Public Const COMMENT_FITG As Short = 5 ' [^_^]
    Public Const COMMENT_BLKE As Short = 6
    ''' <summary>
    ''' 7 comment kinds (COMMENT_PARA..COMMENT_BLKE, 0..6) × 20 entries. CommentIX and CommentIY
    ''' repeat these bounds and must change with them.
    ''' </summary>
    Public GLB_Comment(6, 19) As String
    ''' <summary>
    ''' Same shape as GLB_Comment, so a whole comment table can be copied cell for cell between the
    ''' two.
    ''' </summary>
    Public GLB_Comment_Back(6, 19) As String
    Public Const CommentIX As Integer = 6
    Public Const CommentIY As Integer = 19
    Public Const GLB_Comment_BaseCount As Integer = 200
    ''' <summary>
    ''' Same shape as GLB_ParaMenu, so the printed record for (assort, no) sits at the same position
    ''' as its menu entry.
    ''' </summary>
    Public GLB_Print(GLB_ParaX, GLB_ParaY) As ParaPrint
    ''' <summary>
    ''' 32 axes × 77 × 257 Integers is 633,248 cells, about 2.5 MB, allocated when the module
    ''' starts.
    ''' </summary>
    Public GLB_PrevUserData(GLB_axis_no_max, GLB_ParaX, GLB_ParaY) As Integer
    ''' <summary>
    ''' The colon puts two declarations on one line. Every axis flag starts False, so no axis has
    ''' valid previous data until its flag is set.
    ''' </summary>
    Public GLB_PrevUserDataValid(GLB_axis_no_max) As Boolean : Public GLB_Resume_OfflineFlg As Boolean = False

    'データアクセスコマンドの定数
    Public Const ATR_USER As Short = 0    'ユーザーパラメーター
    ''' <summary>
    ''' 1, 2 and 3 use the two lowest bits, and 3 is 1 Or 2. Front-panel and communication
    ''' protection therefore combine into ATR_ALL_PROTECT, and And with 3 extracts the protection
    ''' level.
    ''' </summary>
    Public Const ATR_FRONT_PROTECT As Short = 1  '前面モニタからのみプロテクト
    Public Const ATR_COM_PROTECT As Short = 2   '通信からのみプロテクト
    Public Const ATR_ALL_PROTECT As Short = 3   '前面モニタ及び通信からプロテクト
    ''' <summary>
    ''' From ATR_SYSTEM upward each attribute is a single bit (8, 16, 32, 64, 128, 256, 512), so
    ''' several can be combined in one value.
    ''' </summary>
    Public Const ATR_SYSTEM As Short = 8   'システムパラメータ
    Public Const ATR_VALID_REBOOT As Short = 16   '電源再投入が有効になるパラメータ
    Public Const ATR_SPECIAL As Short = 32   '特殊なパラメータ
    Public Const ATR_NOT_DISP As Short = 64   'コントロールパネルにも表示しない
    Public Const ATR_HIDE As Short = 128  'コントロールパネルにも表示せず設定も不可能
    ''' <summary>
    ''' ATR_HIDE and ATR_NOT_USE share 128, so an attribute value cannot tell them apart.
    ''' </summary>
    Public Const ATR_NOT_USE As Short = 128  '使用せず
    Public Const ATR_READ_ONLY As Short = 256  '読み取り専用
    Public Const ATR_OUTSOURCE As Short = 512  '外部委託
    ''' <summary>
    ''' 4096 is bit 12, clear of every lower attribute bit, so it can be combined with any of them.
    ''' </summary>
    Public Const ATR_CONFIG As Short = 4096 '下位2桁のコンフィグ設定
    ''' <summary>
    ''' &amp;H8000S is the Short value -32768, so this flag is bit 15, the sign bit. Test it with
    ''' And, not with a greater-than comparison.
    ''' </summary>
    Public Const ATR_PARA32 As Short = &H8000S   '32bitパラメータ

    ''' <summary>
    ''' As a Short, -1 has all 16 bits set, so And with any ATR_ flag is nonzero. ATR_NONE must be
    ''' checked by equality before any flag test.
    ''' </summary>
    Public Const ATR_NONE As Short = -1  '初期化用

    'Paraファイル用定数
    Public Const TYP_GAIN As Short = 1  '旧ゲイン調整区分
    Public Const TYP_GAIN_OK As Short = 2  'ゲイン調整区分
    ''' <summary>
    ''' The three ranges 0..15, 16..31 and 32..76 cover every row with no gap or overlap, and
    ''' PRM_GP_END equals GLB_ParaX.
    ''' </summary>
    Public Const PRM_USER_START As Short = 0  'ユーザーパラメータ開始
    Public Const PRM_USER_END As Short = 15  'ユーザーパラメータ終了
    Public Const PRM_SYSTEM_START As Short = 16  'システムパラメータ開始
    Public Const PRM_SYSTEM_END As Short = 31  'システムパラメータ終了
    Public Const PRM_GP_START As Short = 32  'GPパラメータ開始
    Public Const PRM_GP_END As Short = 76  'GPパラメータ終了

    ''Wifi
    Public Const GLB_WifiParaX As Integer = 18
    ''' <summary>
    ''' Wifi parameters occupy row 18, columns 67 through 104 inclusive, which is 38 cells, all
    ''' inside the 0..256 column range.
    ''' </summary>
    Public Const GLB_WifiParaYStart As Integer = 67
    Public Const GLB_WifiParaYEnd As Integer = 104

    ''自動取得となり画面には非表示だがコメントを記述できるようにする
    Public Const GLB_NickNameAssort As Integer = 18
    ''' <summary>
    ''' The nickname sits at row 18, column 77, which falls inside the Wifi column range 67..104 of
    ''' the same row.
    ''' </summary>
    Public Const GLB_NickNameNo As Integer = 77
    ''' <summary>
    ''' Nothing until sized.
    ''' </summary>
    Public GLB_NickNamePara() As Glb0.Para
    Public Const GLB_NickName_NotComp As String = "---" '非対応項目
    Public Const GLB_NickName_NotSet As String = "NoName" '未設定項目

    '' //内部拡張に伴うグレーアウト判定の為に追加
    Public GLB_485Enable As Short

    Public GLB_AutoMaxRigidity As Short

    '準備中ビット
    Public GLB_WfgPocChkBit As Short ' 波形グラフィック画面のJOG,POC中に次の指令が入った場合の停止

    '応答波形グラフィック----------------------------------+
    Public GLB_TrigLevelMax As Integer
    Public GLB_TrigLevelMin As Integer
    Public GLB_GraphMesureDate As Date
    Public GLB_GraphMeasureItemCount As Short
    Public GLB_GraphMagnificationX As Double
    Public GLB_GraphPositionX As Double

    Public Structure CngMsrItmPara
        Public Assort As Integer
        Public No As Integer
        ''' <summary>
        ''' A new CngMsrItmPara holds 0 and 0, so Disabled reads False until Initialize sets both
        ''' keys to -1.
        ''' </summary>
        Public Sub Initialize()
            Me.Assort = -1
            Me.No = -1
        End Sub

        'A5は編集出来ないようにする
        Public ReadOnly Property Disabled() As Boolean
            Get
                ' True while either key is still -1, which is the state Initialize leaves.
                If Me.Assort = -1 OrElse Me.No = -1 Then Return True
                Return False
            End Get
        End Property
    End Structure
    Public GLB_CngMsrItmPara As CngMsrItmPara
    ''' <summary>
    ''' A definition record for one measured signal. It has no Initialize, so every field starts at
    ''' its type's default.
    ''' </summary>
    Public Structure TypeDefMsrItm '計測項目選択
        Public ShingouNo As Short
        Public Name As String
        Public Unit As String
        Public ToolTip As String
        Public VisibleType As Integer '1:許容 2:要容認 Else:不許容
        ''' <summary>
        ''' Type 1 is always visible. Type 2 is visible only at GLB_UserLevel USR_MAKER (2) or
        ''' higher, so MAKER and SE. Any other type is hidden. The level is read on every call, so a
        ''' level change takes effect without reloading.
        ''' </summary>
        Public ReadOnly Property Visible() As Boolean
            Get
                Select Case Me.VisibleType
                    Case 1
                        Return True
                    Case 2
                        If GLB_UserLevel < USR_MAKER Then Return False Else Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property
        Public ShingouSize As Short
        Public Syurui As GrpMsrItmSyurui
        Public TrgLevelKey As String
        Public Scaling As Double
        Public Smoothing As Boolean '区間圧縮スイッチ
        Public Filter As Boolean    'フィルタスイッチ
        Public AverageNum As Short  '平滑化レベル
    End Structure
    ''' <summary>
    ''' ConvertMesItm restores from GLB_DefMsrItm by the same index it uses in GLB_GrpMsrItm, so
    ''' this array must line up with GLB_GrpMsrItm slot for slot.
    ''' </summary>
    Public GLB_DefMsrItmCount As Integer '定義＆保存
    Public GLB_DefMsrItm() As TypeDefMsrItm
    Public GLB_CngMsrItmCount As Integer '旧バージョンからのコンバート用
    Public GLB_CngMsrItm() As TypeDefMsrItm
    ''' <summary>
    ''' Set True by ConvertMesItm(True) and False by ConvertMesItm(False). It starts False, meaning
    ''' the unconverted items are shown.
    ''' </summary>
    Public GLB_CngVerFlg As Boolean '現在の表示状態
    Public Structure TypeGrpMsrItm
        Public Name As String
        Public Unit As String
        Public ShortName As String
        Public ToolTip As String
        Public VisibleType As Integer '1:許容 2:要容認 Else:不許容
        ''' <summary>
        ''' Same visibility rule as TypeDefMsrItm.Visible. Both must change together.
        ''' </summary>
        Public ReadOnly Property Visible() As Boolean
            Get
                Select Case Me.VisibleType
                    Case 1
                        Return True
                    Case 2
                        If GLB_UserLevel < USR_MAKER Then Return False Else Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property
        Public ShingouNo As Short
        Public ShingouSize As Short
        ''' <summary>
        ''' Selected and Ch are user choices; SetGrpMsrItmForDef does not touch them, so they
        ''' survive a conversion.
        ''' </summary>
        Public Selected As Boolean 'チェックされているか否か
        Public Ch As Short '表示グループ
        Public Syurui As GrpMsrItmSyurui
        Public TrgLevelKey As String
        Public Scaling As Double
        Public Smoothing As Boolean '区間圧縮スイッチ
        Public Filter As Boolean    'フィルタスイッチ
        Public AverageNum As Short  '平滑化レベル

        'メニュー用
        Public MnuDsp As Boolean    '表示／非表示
        Public MunPlot As Boolean   '点プロット
        Public MnuThick As Boolean  '太線
        ''' <summary>
        ''' These arrays are Nothing until Initialize sizes them to 10 entries (0..9).
        ''' </summary>
        Public MnuRefDsp() As Boolean    '表示／非表示
        Public MunRefPlot() As Boolean   '点プロット
        Public MnuRefThick() As Boolean  '太線
        ''' <summary>
        ''' Only the three menu arrays are resized. Scalar fields keep their values, so running
        ''' Initialize on a filled entry keeps its data but clears all menu flags to False.
        ''' </summary>
        Public Sub Initialize()
            ReDim Me.MnuRefDsp(9)
            ReDim Me.MunRefPlot(9)
            ReDim Me.MnuRefThick(9)
        End Sub
    End Structure

    ''' <summary>
    ''' The members start at 1, so 0 in a Syurui field means no signal kind has been set.
    ''' </summary>
    Public Enum GrpMsrItmSyurui
        AnalogSignal = 1
        DigitalSignalPackage = 2
        DigitalSignal = 3
    End Enum

    Public GLB_GrpMsrFraToolTip As String
    Public GLB_Smoothing As Integer
    Public GLB_SampleUnit As Double
    Public GLB_SigMaxBit As Integer
    Public GLB_SigMaxCh As Integer
    Public GLB_SampleCyclDef As Double
    Public GLB_SampleLimitDef As Integer
    Public GLB_SampleLimit As Integer
    Public GLB_TrigAverageDisp As Boolean

    ''' <summary>
    ''' The array below is sized from this value during module start-up: 18 gives 19 slots, 0..18.
    ''' Changing the count later does not resize the array.
    ''' </summary>
    Public GLB_GrpMsrItmCount As Integer = 18 '必ずOBJDATA.xlsの設定行数に１を足しておく
    ''' <summary>
    ''' The elements are not initialized here, so each entry's menu arrays stay Nothing until
    ''' TypeGrpMsrItm.Initialize runs on it.
    ''' </summary>
    Public GLB_GrpMsrItm(GLB_GrpMsrItmCount) As TypeGrpMsrItm

    Public Structure TypeDefExternal '外部適用指定
        Public Id As Integer
        Public Name As String
        Public Enabled As Boolean
        Public Sub Initialize()
            Me.Id = 0
            Me.Name = ""
            Me.Enabled = False
        End Sub
    End Structure

    ''' <summary>
    ''' No Initialize is defined, so a new entry starts with 0, Nothing and False in every field.
    ''' </summary>
    Public Structure TypeDefEncoder
        Public id As Integer
        Public Name As String
        Public bit As Short
        Public Ppr As Integer
        Public IsAbso As Boolean
        Public StatusValid As Boolean
        Public Enabled As Boolean
    End Structure

    ''' <summary>
    ''' 51 entries, 0..50. DEFENCCOUNT uses the same number, 50, as its value.
    ''' </summary>
    Public GLB_DefEncTbl(50) As TypeDefEncoder
    Public GLB_DefExSc(50) As TypeDefExternal

    'オマカセボタンのテキストを保存する為に再定義
    Public GLB_OmakaseBtnCount As Integer
    ''' <summary>
    ''' GLB_OmakaseBtnCount is still 0 when this runs, so the array starts with one slot.
    ''' </summary>
    Public GLB_OmakaseBtn(GLB_OmakaseBtnCount) As String

    Public Structure TypeAutoPara
        Public Valid As Boolean
        Public No As Short
        Public Name As String
    End Structure
    ''' <summary>
    ''' 11 entries, 0..10.
    ''' </summary>
    Public GLB_AutoPara(10) As TypeAutoPara

    Public GLB_RecvByAxis As Boolean
    Public GLB_RecvByPage As Boolean
    ''' <summary>
    ''' Both pools have 17 entries, 0..16.
    ''' </summary>
    Public GLB_RecvByAxisPool(16) As Boolean
    Public GLB_RecvByPagePool(16) As Boolean

    '機能の有効／表示
    Public GLB_FncActive232Driver As Integer
    ''' <summary>
    ''' The Active masks start at 0, so every FNC_ bit reads as inactive through GLB_GetFuncActive
    ''' until these fields are assigned.
    ''' </summary>
    Public GLB_FncActive485Driver As Integer
    Public GLB_FncActiveNoDriver As Integer
    Public GLB_FncActiveUsbDriver As Integer
    Public GLB_FncActiveWifiDriver As Integer
    ''' <summary>
    ''' FncVisibleDEF is the starting visibility mask. The no-driver, USB and Wifi masks start equal
    ''' to it, while the 232 and 485 masks start from a different value, so those two connection
    ''' types begin with a different set of FNC_ bits.
    ''' </summary>
    Public Const FncVisibleDEF As Integer = 2113869119
    ''' <summary>
    ''' This mask starts at 0, unlike the driver visibility masks below, which start with non-zero
    ''' values.
    ''' </summary>
    Public GLB_FncVisibleINI As Integer
    Public GLB_FncVisible232Driver As Integer = 1040127295
    Public GLB_FncVisible485Driver As Integer = 1040127295
    Public GLB_FncVisibleNoDriver As Integer = 2113869119
    Public GLB_FncVisibleUsbDriver As Integer = 2113869119
    Public GLB_FncVisibleWifiDriver As Integer = 2113869119
    ''' <summary>
    ''' Each flag is one bit. Bits 6, 7, 12 and 15 are not used. FNC_MPPE is bit 30, so the masks
    ''' stay non-negative.
    ''' </summary>
    Public Const FNC_MONI As Integer = 1
    Public Const FNC_ALRM As Integer = 2
    Public Const FNC_PARA As Integer = 4
    Public Const FNC_AUTO As Integer = 8
    Public Const FNC_WAVE As Integer = 16
    Public Const FNC_FREQ As Integer = 32
    Public Const FNC_MODEL As Integer = 256
    Public Const FNC_COMM As Integer = 512
    Public Const FNC_AXIS As Integer = 1024
    Public Const FNC_PASS As Integer = 2048
    Public Const FNC_GANT As Integer = 8192
    Public Const FNC_MOAS As Integer = 16384
    Public Const FNC_PIN As Integer = 65536
    Public Const FNC_TRBL As Integer = 131072
    Public Const FNC_SELRETIA As Integer = 262144
    Public Const FNC_AADJ As Integer = 524288
    Public Const FNC_SPSR As Integer = 1048576
    Public Const FNC_FITG As Integer = 2097152
    Public Const FNC_SWIZ As Integer = 4194304
    Public Const FNC_OBJM As Integer = 8388608
    Public Const FNC_BLKE As Integer = 16777216
    Public Const FNC_PRGM As Integer = 33554432
    Public Const FNC_BLKM As Integer = 67108864
    Public Const FNC_BATR As Integer = 134217728
    Public Const FNC_DIAG As Integer = 268435456
    Public Const FNC_RTEX As Integer = 536870912
    Public Const FNC_MPPE As Integer = 1073741824

    Public Const BN_NONE As Short = -1
    ''' <summary>
    ''' These values are distinct, with BN_NONE at -1 for the unset state.
    ''' </summary>
    Public Const BN_NORMAL As Short = 0
    Public Const BN_AUTOTUNE As Short = 1
    Public Const BN_FREQ As Short = 2
    ''' <summary>
    ''' BN_MONIALART jumps to 10, leaving 3..9 unused.
    ''' </summary>
    Public Const BN_MONIALART As Short = 10

    'エラービット
    Public Const BIT_ERR_NUL As Short = 0
    ''' <summary>
    ''' Several names share one value, for example 4 for TRC, SOF, TRG and OTHER_SRV_ON, and 16 for
    ''' PROTOCOL and 485. A set bit cannot be mapped back to a single name without knowing which
    ''' reply it came from.
    ''' </summary>
    Public Const BIT_ERR_ERR As Short = 128
    Public Const BIT_ERR_UNDEF As Short = 64
    Public Const BIT_ERR_CMD As Short = 32
    Public Const BIT_ERR_PROTOCOL As Short = 16
    Public Const BIT_ERR_485 As Short = 16
    Public Const BIT_ERR_NO As Short = 8
    Public Const BIT_ERR_TRC As Short = 4
    Public Const BIT_ERR_SOF As Short = 4
    Public Const BIT_ERR_TRG As Short = 4
    Public Const BIT_ERR_ARM As Short = 2
    Public Const BIT_ERR_NUM_OVER As Short = 2
    Public Const BIT_ERR_SMP As Short = 1
    ''' <summary>
    ''' BIT_ERR_NONE and BIT_ERR_NUL are both 0, so either name tests for an error-free reply.
    ''' </summary>
    Public Const BIT_ERR_NONE As Short = 0
    ''' <summary>
    ''' 255 is 128 + 64 + 32 + 16 + 8 + 4 + 2 + 1, so And with it keeps any one-byte error pattern
    ''' whole.
    ''' </summary>
    Public Const BIT_ERR_ALL As Short = 255
    Public Const BIT_ERR_MODE As Short = 64
    Public Const BIT_ERR_MOVEING As Short = 8
    Public Const BIT_ERR_OTHER_SRV_ON As Short = 4
    Public Const BIT_ERR_NOT_SRV_READY As Short = 2
    Public Const BIT_ERR_OTHER_USED As Short = 1
    Public Const BIT_ERR_PIN1_NUM As Short = 2
    Public Const BIT_ERR_PIN2_NUM As Short = 4
    Public Const BIT_ERR_PIN3_NUM As Short = 8
    Public Const BIT_STS_OUTPUT As Short = 1

    Public GLB_StepNowValue As Integer
    Public GLB_StepMaxValue As Integer
    Public GLB_StepMinValue As Integer

    '注意表示
    Public Const CAUTION_FFT As Short = 0
    Public Const CAUTION_AUTO As Short = 1
    Public Const CAUTION_CLRABS As Short = 2
    Public Const CAUTION_BADAXIS As Short = 3
    Public Const CAUTION_GRAPH As Short = 4
    Public Const CAUTION_FFT_RESO As Short = 5
    Public Const CAUTION_FFT_SRVON As Short = 6
    Public Const CAUTION_ZPHASE_SHIFT As Short = 7
    Public Const CAUTION_MPPE_COPY As Short = 8

    ''' <summary>
    ''' One caution entry. Voidable and Void are Shorts, so they are tested as numbers rather than
    ''' as Booleans.
    ''' </summary>
    Public Structure Caution
        Public cap As String
        Public msg As String
        Public Voidable As Short
        Public Void As Short
    End Structure
    ''' <summary>
    ''' 11 entries; the CAUTION_* indexes 0..8 fit inside.
    ''' </summary>
    Public GLB_Caution(10) As Caution

    'ユーザーレベル
    Public GLB_UserLevel As Short
    ''' <summary>
    ''' Levels rise from 1 to 3. The Visible properties test GLB_UserLevel &lt; USR_MAKER, so any
    ''' level of 2 or more counts. A fresh GLB_UserLevel is 0, below USR_USER.
    ''' </summary>
    Public Const USR_USER As Short = 1
    Public Const USR_MAKER As Short = 2
    Public Const USR_SE As Short = 3

    Public file_name As String
    Public main_color As Integer
    Public now_error As Short
    Public GLB_SoftErr As Integer
    Public GLB_HardErr As Integer
    Public GLB_ErrCntItem As Short
    Public GLB_TimeCntItem As Short
    Public GLB_TimeNow As Integer
    Public GLB_SwAlmTimeNow As Short
    Public GLB_IOItem As Short
    Public GLB_InData As Integer
    Public GLB_OutData As Integer
    Public GLB_CtrlMode As Short
    Public GLB_Stat As Short
    Public GLB_Alart As Short
    Public speed_mon As Double
    Public trq_mon As Double
    Public err_mon As Double
    Public GLB_CmdCnt As Integer
    Public GLB_FBCnt As Integer
    Public GLB_Load As Double
    Public GLB_Kaisei As Double
    Public GLB_MonPageIO1 As Short
    Public GLB_MonPageIO2 As Short
    Public GLB_MonPageAbso As Short
    Public GLB_MonPageLoad As Short
    Public GLB_MonAbsoClr As Short
    Public GLB_MonCtrlMode As Short
    ''' <summary>
    ''' 21 × 41 names, indices 0..20 and 0..40.
    ''' </summary>
    Public GLB_BitName(20, 40) As String
    Public GLB_trd_InFormNo As Integer = 0
    ''' <summary>
    ''' 21 entries each; the error and time histories have the same bound, so one index addresses
    ''' matching entries in both.
    ''' </summary>
    Public GLB_ErrHistry(20) As Short
    Public GLB_TimeHistry(20) As Integer
    ''' <summary>
    ''' These four name tables have 41 entries each, 0..40.
    ''' </summary>
    Public InNameH(40) As String
    Public OutNameH(40) As String
    Public InNameL(40) As String
    Public OutNameL(40) As String
    ''' <summary>
    ''' The position-mode tables have the same 41-entry shape as the tables just above.
    ''' </summary>
    Public GLB_PosInNameH(40) As String
    Public GLB_PosOutNameH(40) As String
    Public GLB_PosInNameL(40) As String
    Public GLB_PosOutNameL(40) As String
    Public GLB_CmdCnt_Back As Integer = 0
    Public GLB_FBCnt_back As Integer = 0
    Public GLB_CtrlModeName(10) As String

    'アブソ
    Public Const DEFENCCOUNT As Short = 50
    Public GLB_AbsoUse As Short
    Public Const ABSO_NONE As Short = 4611
    Public Const ABSO_11BIT As Short = 2
    Public Const ABSO_17BIT As Short = 4355
    Public GLB_AbsoPosS As Integer
    Public GLB_AbsoPosM As Integer
    Public GLB_NotAbsoPosS As Integer
    Public GLB_AbsoStat As Short
    Public GLB_AbsoNameH(16) As String
    Public GLB_AbsoNameL(16) As String
    ''' <summary>
    ''' 11 entries, 0..10.
    ''' </summary>
    Public GLB_FullCloseEnable(10) As Short
    Public GLB_UseDriverLock As Short
    Public GLB_AutoTuneType As EnumAutoType
    ''' <summary>
    ''' 101 messages, 0..100.
    ''' </summary>
    Public auto_msg(100) As String
    Public gain_2(16) As Short
    Public command_mode As Short
    Public GLB_ComSpeedIdx As Integer
    ''' <summary>
    ''' GLB_CreateComEnable falls back to this value when the registry entry is unreadable, so it
    ''' must hold the intended default before that call.
    ''' </summary>
    Public GLB_ComEnable As EnumComEnable
    Public GLB_PackageRev As String
    ''' <summary>
    ''' Three parallel tables of 11 entries each, so index k describes the same file entry in all
    ''' three.
    ''' </summary>
    Public GLB_FileVerType(10) As String
    Public GLB_FileVerVersion(10) As String
    Public GLB_FileVerActive(10) As Boolean

#Region "覚書"
    Public Const GLB_JunctureMei As String = "XXXX"
    ''' <summary>
    ''' Used as an upper bound for GLB_ComJuncture, so that array has four slots, 0..3.
    ''' </summary>
    Public Const GLB_ComJunctureCnt As Integer = 3

    Public Const GLB_IoTIPAddressMei As String = "IOT"
    Public GLB_IoTIPAddress As String
#End Region

    Public Const GLB_SeriesTypeMei As String = "SeriesType"
    Public GLB_ComSeriesCnt As Integer

    ''' <summary>
    ''' Written by GLB_CreateSeriesAutoSet and GLB_SetSeriesAutoSet, which keep the registry and
    ''' this field in step.
    ''' </summary>
    Public GLB_SeriesAutoSet As Boolean
    Public GLB_ExtCmdSupported As Boolean
    ''' <summary>
    ''' Nothing until sized; GLB_ComSeriesCnt holds the number of entries.
    ''' </summary>
    Public GLB_ComType() As SeriesComType
    Public Structure SeriesComType
        Public name As String
        Public regexp As String
        Public Sub Initialize()
            Me.name = ""
            Me.regexp = ""
        End Sub
        ''' <summary>
        ''' The argument must be a String or Nothing, because CType to String throws for any other
        ''' object, including another SeriesComType. Nothing and "" both return False.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            Dim it As String = CType(obj, String)
            If it = "" Then Return False
            If name = it Then Return True
            ' If the text has a space, the cut is at the last space only, and "-Ver" is not tried.
            ' Example: "MINAS-A6 multi" and "MINAS-A6-Ver2" both reduce to "MINAS-A6". "MINAS A6
            ' X" reduces to "MINAS A6".
            Dim idx As Integer = it.LastIndexOf(" ")
            If idx < 0 Then idx = it.LastIndexOf("-Ver")
            ' it.Length - (it.Length - idx) equals idx, so this keeps the characters before the
            ' separator.
            If idx >= 0 Then it = it.Substring(0, it.Length - (it.Length - idx))
            If name = it Then Return True
            Return False
        End Function
    End Structure
    Public Const GLB_FrameTypeMei As String = "FrameType"
    Public GLB_FrameTypeCnt As Integer
    Public GLB_FrameType() As FrameComType
    Public GLB_MatchFrameType As MatchFrameType
    Public GLB_MatchFrame As FrameComType
    ''' <summary>
    ''' A frame record for matching against GLB_FrameType. Initialize marks it unset with voltage
    ''' -1.
    ''' </summary>
    Public Structure FrameComType
        Public regexp As String
        Public voltage As Integer
        Public scale As Double
        Public Sub Initialize()
            ' A voltage of -1 marks an unset entry. A scale of 1 leaves values unchanged until a
            ' frame type sets it.
            Me.voltage = -1
            Me.scale = 1
            Me.regexp = ""
        End Sub
    End Structure
    ''' <summary>
    ''' Each flag covers one screen. Initialize turns all three off and SetAll turns all three on;
    ''' anything in between is set field by field.
    ''' </summary>
    Public Structure MatchFrameType
        Public MON As Boolean
        Public ALM As Boolean
        Public WFG As Boolean
        Public Sub Initialize()
            Me.MON = False
            Me.ALM = False
            Me.WFG = False
        End Sub
        Public Sub SetAll()
            Me.MON = True
            Me.ALM = True
            Me.WFG = True
        End Sub
    End Structure
    ''' <summary>
    ''' One member per MatchFrameType flag, in the same order as the fields MON, ALM and WFG.
    ''' </summary>
    Public Enum MatchFrameCtrl
        Monitor = 0
        Alarm = 1
        WaveFormGraphics = 2
    End Enum

    Public GLB_SetItemXCount As Integer
    Public GLB_SetItemYCount As Integer
    Public GLB_SetItemZCount As Integer
    ''' <summary>
    ''' Three-dimensional and Nothing until ReDim. The three count fields hold the sizes and are not
    ''' updated by ReDim.
    ''' </summary>
    Public GLB_SetItem(,,) As String
    Public GLB_TreeViewXCount As Integer
    Public GLB_TreeViewYCount As Integer
    Public GLB_TreeView(,) As String
    Public GLB_TreeParameterXCount As Integer
    Public GLB_TreeParameterYCount As Integer
    Public GLB_TreeParameter(,) As String
    Public GLB_TreeDataXCount As Integer
    Public GLB_TreeDataYCount As Integer
    Public GLB_TreeData(,) As String
    ''' <summary>
    ''' These names are fields, not constants, so they can be reassigned at runtime.
    ''' </summary>
    Public GLB_TreeViewMei As String = "TreeView"
    Public GLB_TreeParameterMei As String = "Paramter"
    Public GLB_TreeDataMei As String = "Data"
    Public GLB_LoadFrameType As Boolean = False
    '' //ピンアサイン表示情報
    '' ////状態監視画面
#Region "お試し"
    ''' //信号定義ファイル読込み
    Public GLB_PinAssignCount As Integer   ''// 各信号記憶用
    ''' <summary>
    ''' Nothing until sized; GLB_PinAssignCount holds the number of filled entries.
    ''' </summary>
    Public GLB_PinAssign() As PinAssign    ''// 各信号記憶用
    Public GLB_SignalConvCount As Integer
    Public GLB_SignalConv() As PinAssign
    Public GLB_PinAssign_Press() As PinAssign   ''// 読込みデータ期限限定タイプ
    '  
    ''' //論理ピン信号定義ファイル読込み
    Public GLB_LogicalSignalCount As Integer
    Public GLB_LogicalSignal() As PinAssign
    '  
    ''' //CN8ピン配置定義ファイル読込み
    Public GLB_CN8_PinAssignCount As Integer
    Public GLB_CN8_PinAssign() As PinAssign
    '  
    ''' //CN5外部信号定義ファイル読込み
    Public GLB_ExtSignalCount As Integer
    Public GLB_ExtSignal() As PinAssign
    '  
    ''' //物理ピン配置定義ファイル読込み
    Public GLB_PhysicalSignalCount As Integer
    Public GLB_PhysicalSignal() As InitAssign
    '
    'ユーザー設定適用時に再利用できるようリストをコピーして保持するファイルコンバート
    Public GLB_PinAssign_ConvCount As Integer   ''// 各信号値記憶用
    Public GLB_CN8_PinAssign_ConvCount As Integer   ''// 各信号値記憶用
    ''// 各信号定義用
    Public GLB_PinAssign_Conv() As PinAssign_Conv
    Public GLB_CN8_PinAssign_Conv() As PinAssign_Conv
    ' //入力選択信号
    Public Const GLB_PinDiSelectionKindCount As Integer = 2 'Da34&Da33
    ''' <summary>
    ''' Two-dimensional and Nothing until ReDim. The kind count above is a constant, while the pin
    ''' count is a field.
    ''' </summary>
    Public GLB_PinDiSelection(,) As PinDiSelection
    ''' <summary>
    ''' Starts at 0 explicitly, so a loop over pins does nothing before the table is read.
    ''' </summary>
    Public GLB_PinDiSelectionPinCount As Integer = 0
    ' //入力指令
    Public GLB_PinDiExceptionPinCount As Integer
    Public GLB_PinDiException() As PinDiException
    ' //出力選択信号
    Public Const GLB_PinDoSelectionKindCount As Integer = 2 'Da34&Da33
    Public GLB_PinDoSelection(,) As PinDoSelection
    Public GLB_PinDoSelectionPinCount As Integer = 0
    ' //接続相手ピン
    Public GLB_PinContactCount As Integer
    Public GLB_PinContact() As PinContact
    ' //同名称信号
    Public GLB_PinSameSignCount As Integer
    ''' <summary>
    ''' A plain string list of signal names, Nothing until sized.
    ''' </summary>
    Public GLB_PinSameSign() As String
    ' //初期値が重複して入っているピン
    Public GLB_PinOverlapCount As Integer
    Public GLB_PinOverlap() As PinOverlap
    '//ジャンパー関連ピン
    Public GLB_PinJunctionCount As Integer
    Public GLB_PinJunction() As PinJunction
    ' //使用不可設定ピン
    Public GLB_PinInhibitionCount As Integer
    Public GLB_PinInhibition() As PinDiException
    ' //同時に設定できないピン
    Public GLB_PinSameSetCount As Integer
    Public GLB_PinSameSet() As PinDiException
    ' //点選択名称信号
    Public GLB_PinNameSelectionPinCount As Integer
    Public GLB_PinNameSelection() As PinNameSelection
    ' //入力ピン番号
    Public GLB_InPointCount As Integer
    ''' <summary>
    ''' strPrNo pairs one parameter key with a list of pin numbers.
    ''' </summary>
    Public GLB_InPoint() As strPrNo
    ' //出力ピン番号
    Public GLB_OutPointCount As Integer
    Public GLB_OutPoint() As strPrNo
    ' //ピンアサイン画面表示情報
    Public GLB_PinInfomationCount As Integer
    ''' <summary>
    ''' A single structure, not an array. Call its Initialize after the resource manager is ready.
    ''' </summary>
    Public GLB_PinInfomation As PinInfomation

    Public Structure PinAssign
        Public PinNo As Integer
        Public DispPinNo As String
        Public NoSetFlg As Boolean
        Public CommunicationKind As String
        Public Irrever As Boolean
        Public SetPinNo As Integer
        Public DispSetPinNo As String
        Public Point As Integer
        ''' <summary>
        ''' The four selections are nested structures. Assigning a whole PinAssign copies them
        ''' fully, unlike Copy, which moves only their Sign and Name.
        ''' </summary>
        Public Position As PinNameSelection
        Public Speed As PinNameSelection
        Public Toruku As PinNameSelection
        Public FullColse As PinNameSelection
        Public ParamAssortment As Integer
        Public ParamNo As Integer
        Public Value As Integer
        ''' <summary>
        ''' Value and the nested No, Value and Point fields are not reset. A reused element keeps
        ''' them from earlier use. A new pin starts with NoSetFlg True.
        ''' </summary>
        Public Sub Initialize()
            PinNo = -1
            DispPinNo = ""
            NoSetFlg = True
            CommunicationKind = ""
            Irrever = False
            SetPinNo = -1
            DispSetPinNo = ""
            Point = -1
            Position.CommunicationSign = ""
            Position.CommunicationName = ""
            Speed.CommunicationSign = ""
            Speed.CommunicationName = ""
            Toruku.CommunicationSign = ""
            Toruku.CommunicationName = ""
            FullColse.CommunicationSign = ""
            FullColse.CommunicationName = ""
            ParamAssortment = -1
            ParamNo = -1
        End Sub
        ''' <summary>
        ''' Copies every field except Value. For the four PinNameSelection members, only Sign and
        ''' Name are copied; No, Value and Point of the target stay as they were.
        ''' </summary>
        Public Sub Copy(ByVal AssignCopy As PinAssign)
            PinNo = AssignCopy.PinNo
            DispPinNo = AssignCopy.DispPinNo
            NoSetFlg = AssignCopy.NoSetFlg
            CommunicationKind = AssignCopy.CommunicationKind
            Irrever = AssignCopy.Irrever
            SetPinNo = AssignCopy.SetPinNo
            DispSetPinNo = AssignCopy.DispSetPinNo
            Point = AssignCopy.Point
            Position.CommunicationSign = AssignCopy.Position.CommunicationSign
            Position.CommunicationName = AssignCopy.Position.CommunicationName
            Speed.CommunicationSign = AssignCopy.Speed.CommunicationSign
            Speed.CommunicationName = AssignCopy.Speed.CommunicationName
            Toruku.CommunicationSign = AssignCopy.Toruku.CommunicationSign
            Toruku.CommunicationName = AssignCopy.Toruku.CommunicationName
            FullColse.CommunicationSign = AssignCopy.FullColse.CommunicationSign
            FullColse.CommunicationName = AssignCopy.FullColse.CommunicationName
            ParamAssortment = AssignCopy.ParamAssortment
            ParamNo = AssignCopy.ParamNo
        End Sub
    End Structure

    ''' <summary>
    ''' Holds only the pin number and display text. Initialize marks it unset with PinNo -1.
    ''' </summary>
    Public Structure PinAssign_Conv
        Public PinNo As Integer
        Public DispPinNo As String
        Public Sub Initialize()
            PinNo = -1
            DispPinNo = ""
        End Sub
    End Structure

    ''' <summary>
    ''' InitAssign uses PinName, which holds only the two strings, so its Initialize clears every
    ''' field of the nested records.
    ''' </summary>
    Public Structure InitAssign
        Public PinNo As Integer
        Public DispPinNo As String
        Public CommunicationKind As String
        Public SetPinNo As Integer
        Public DispSetPinNo As String
        Public Position As PinName
        Public Speed As PinName
        Public Toruku As PinName
        Public FullColse As PinName
        Public Sub Initialize()
            PinNo = -1
            DispPinNo = ""
            CommunicationKind = ""
            SetPinNo = -1
            DispSetPinNo = ""
            Position.CommunicationSign = ""
            Position.CommunicationName = ""
            Speed.CommunicationSign = ""
            Speed.CommunicationName = ""
            Toruku.CommunicationSign = ""
            Toruku.CommunicationName = ""
            FullColse.CommunicationSign = ""
            FullColse.CommunicationName = ""
        End Sub
    End Structure

    Public Structure PinName
        Public CommunicationSign As String
        Public CommunicationName As String
    End Structure

    ''' <summary>
    ''' The fuller selection record: PinName plus No, Value and Point.
    ''' </summary>
    Public Structure PinNameSelection
        Public No As Integer
        Public CommunicationSign As String
        Public CommunicationName As String
        Public Value As Integer
        Public Point As Integer
    End Structure

    ''' <summary>
    ''' The input form keeps two values, ValueA and ValueB, while PinDoSelection for outputs keeps a
    ''' single Value.
    ''' </summary>
    Public Structure PinDiSelection
        Public CommandNo As Integer
        Public CommunicationSign As String
        Public ValueA As Integer
        Public ValueB As Integer
    End Structure

    ''' <summary>
    ''' One value per command, unlike the two of PinDiSelection.
    ''' </summary>
    Public Structure PinDoSelection
        Public CommandNo As Integer
        Public CommunicationSign As String
        Public Value As Integer
    End Structure

    ''' <summary>
    ''' A sign and pin pair used by the exception, inhibition and same-set tables above. Initialize
    ''' marks the pin unset with -1.
    ''' </summary>
    Public Structure PinDiException
        Public CommunicationSign As String
        Public PinNo As Integer
        Public Sub Initialize()
            CommunicationSign = ""
            PinNo = -1
        End Sub
    End Structure

    Public Structure PinContact
        Public CommunicationSign As String
        Public Point As Integer
        Public Sub Initialize()
            CommunicationSign = ""
            Point = -1
        End Sub
    End Structure

    Public Structure PinOverlap
        Public CommunicationSign As String
        Public OutSign As List(Of String)
        Public Sub Initialize()
            CommunicationSign = ""
            ' OutSign is Nothing until Initialize creates the list.
            OutSign = New List(Of String)
        End Sub
    End Structure

    Public Structure PinJunction
        Public PinNo As Integer
        Public Point As Integer
        Public Sub Initialize()
            PinNo = -1
            Point = -1
        End Sub
    End Structure

    ''' <summary>
    ''' No Initialize: PinNo is Nothing until the pin list is sized.
    ''' </summary>
    Public Structure strPrNo
        Public ParamAssortment As Integer
        Public ParamNo As Integer
        Public PinNo() As Integer
    End Structure

    Public Structure PinInfomation
        Public SelOut As Boolean
        Public PositionTitle As String
        Public SpeedTitle As String
        Public TorukuTitle As String
        Public ControlName0 As String
        Public ControlName1 As String
        Public ControlName2 As String
        Public ControlName3 As String
        Public ControlName4 As String
        Public ControlName5 As String
        Public ZphaseShift As Boolean
        Public CriteriaPinNo As Integer
        Public HomeOffset As Boolean
        ''' <summary>
        ''' Initialize copies the titles from GLB15.rm once, so the stored texts keep the language
        ''' that was current at that call.
        ''' </summary>
        Public Sub Initialize()
            SelOut = False
            PositionTitle = GLB15.rm.GetString("FrmAssign_FrmAssign_PositionHeader")
            SpeedTitle = GLB15.rm.GetString("FrmAssign_FrmAssign_SpeedHeader")
            TorukuTitle = GLB15.rm.GetString("FrmAssign_FrmAssign_TorukuHeader")
            ControlName0 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_HeaderName0")
            ControlName1 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_HeaderName1")
            ControlName2 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_HeaderName2")
            ControlName3 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_HeaderName3")
            ' ControlName4 and ControlName5 both receive the same "not defined" resource text.
            ControlName4 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_NotDefined")
            ControlName5 = GLB15.rm.GetString("FrmMonitor_FrmMonitor_NotDefined")
            ZphaseShift = False
            CriteriaPinNo = 0
            HomeOffset = False
        End Sub
    End Structure

    ''' <summary>
    ''' The members run 0..2, so 0, MyDocu, is the value of a fresh field.
    ''' </summary>
    Public Enum PrmSelDefault
        MyDocu = 0
        AppData = 1
        App = 2
    End Enum
#End Region
#Region "試行錯誤中"
    ''' <summary>
    ''' GLB_AmplifierCount is both the upper bound of GLB_Amplifier and a column index read by
    ''' GLB_SelretiaCalcEGearObj, so changing it affects both.
    ''' </summary>
    Public Const GLB_AmplifierCount As Integer = 56
    ''' <summary>
    ''' GLB_AmplifierWarning - 1 (20) sizes the Casus and Dispose arrays of strErrorExplanationMain.
    ''' </summary>
    Public Const GLB_AmplifierWarning As Integer = 21
    Public Const GLB_AmplifierError As Integer = 22
    Public Const GLB_AmplifierHighLow As Integer = 23
    Public Const GLB_AmplifierCN5 As Integer = 26
    Public Const GLB_AmplifierCN4 As Integer = 33
    Public Const GLB_AmplifierLogic As Integer = 34
    ''' <summary>
    ''' Used as a count: the extended table is declared with GLB_ExtAmplifierCount - 1, giving 68
    ''' entries.
    ''' </summary>
    Public Const GLB_ExtAmplifierCount As Integer = 68
    Public Const GLB_AmplifierExtIn As Integer = 10
    Public Const GLB_AmplifierExtOut As Integer = 22
    Public GLB_AmplifierExt As INAmplifierExt '拡張入力出線用
    Public Structure INAmplifier
        Public No As Integer   '更新：A5Ⅱ 0000
        Public Name As String   '',-,-,0,-,-,0
        Public Code As String
        Public Unit As String
        Public Size As Integer
        Public InSideName As String   '',-,-,0,-,-,0
        Public HighLow As String   '',-,-,0,-,-,0

        '暫定処理
        Public Value As Long   '',-,-,0,-,-,0
        Public Message As String   '',-,-,0,-,-,0

        ''' <summary>
        ''' Scale and the other numeric fields start at 0 because INAmplifier has no Initialize.
        ''' </summary>
        Public Scale As Double
        Public Reset As Long   '',-,-,0,-,-,0
    End Structure
    Public Structure INAmplifierExt
        Public Input As Integer
        Public Output As Integer
    End Structure
    ''' <summary>
    ''' 57 entries (0..56). The extended table below has 68 entries (0..67), and the conversion
    ''' table has 17.
    ''' </summary>
    Public GLB_Amplifier(GLB_AmplifierCount) As INAmplifier
    Public GLB_ExtAmplifier(GLB_ExtAmplifierCount - 1) As INAmplifier
    Public Const GLB_ConvExtAmplifierCount As Integer = 17
    Public GLB_ConvExtAmplifier(GLB_ConvExtAmplifierCount - 1) As Integer

    Public Structure ScaleSelection
        ' //変数カウンタ
        Public HensuNo As Integer
        ' //変数名
        Public HensuName As String
        ' //信号名称
        Public ShingoName As String
        ' //単位
        Public Unit As String
        ' //信号サイズ
        Public Size As Short
        ' //スケール
        Public Scale As Double
        ' //表示分類
        Public DispDivision As String
        ' //表示順
        Public DispOrder As Integer
        ''' <summary>
        ''' DispOrder starts at -1, the same value the lookup functions return for "no match", and
        ''' Scale starts at 1.
        ''' </summary>
        Public Sub Initialize()
            HensuNo = 0
            HensuName = ""
            ShingoName = ""
            Unit = ""
            Size = 0
            Scale = 1
            DispDivision = ""
            DispOrder = -1
        End Sub

    End Structure
    Public GLB_ScaleSelectionCount As Integer
    ''' <summary>
    ''' Nothing until sized; the lookup functions loop from 0 to GLB_ScaleSelectionCount - 1, so the
    ''' count must not exceed the array size.
    ''' </summary>
    Public GLB_ScaleSelection() As ScaleSelection
    '拡張
    Public GLB_ExtScaleSelectionCount As Integer
    Public GLB_ExtScaleSelection() As ScaleSelection

    '表示選択信号
    Public Structure MonitorSelection

        ' //速度
        Public Speed As Short

        ' //信号名称：01つめ
        Public ShingoName1 As String

        ' //信号名称：02つめ
        Public ShingoName2 As String

        ' //信号名称：03つめ
        Public ShingoName3 As String

    End Structure
    ''' <summary>
    ''' A single record; its fields start at 0 and Nothing.
    ''' </summary>
    Public GLB_MonitorSelection As MonitorSelection
    Public Enum MonitorCmdMode
        Monitor = 0
        Output = 1
    End Enum
    ''' <summary>
    ''' Monitor is 0, so a fresh field is in monitor mode.
    ''' </summary>
    Public GLB_MonitorCmdMode As MonitorCmdMode

    ' //ピン変換用ファイルRead
    Public GLB_PinConversionCount As Integer
    Public GLB_PinConversion() As PinConversion

    Public Structure PinConversion

        ' //実ピン番号
        Public RealPin As Integer

        ' //表示用番号
        Public SendPin As Integer

        ''' <summary>
        ''' Both pin numbers start at 0.
        ''' </summary>
        Public Sub Initialize()
            RealPin = 0
            SendPin = 0
        End Sub

    End Structure
#End Region

#Region "FFT調整"
    Public GLB_FftTuningDefaultFilterNum As Short
    Public GLB_FftTuningDefaultAuto As Boolean
    Public GLB_FftTuningDefaultInarsha As Double
    ''' <summary>
    ''' A single record with Friend Initialize.
    ''' </summary>
    Public GLB_FftTuningInputParameter As FftTunungParameter

    Public GLB_FftTuningInformationCount As Integer
    Public GLB_FftTuningInformation() As FftTunungInformation
    Public GLB_FftTuningInitializeCount As Integer
    Public GLB_FftTuningInitialize() As FftTuningInitialize
    Public GLB_FftTuningOutputParameterCount As Integer
    Public GLB_FftTuningOutputParameter() As FftTunungParameter
    Public GLB_FftTuningAboidParameterCount As Integer
    Public GLB_FftTuningAboidParameter() As FftTuningAboidParameter
    Public GLB_FftDrawReq_ForAutoGain As Boolean = False

    Public Structure FftTunungParameter
        'コメント
        Public Comment As String
        '分類
        Public Bunrui As Short
        '番号
        Public No As Short
        'スケーリング
        Public Scaling As Double
        ''' <summary>
        ''' Initialize is Friend, so only code in the same assembly can call it, unlike the Public
        ''' Initialize of most structures here.
        ''' </summary>
        Friend Sub Initialize()
            Comment = ""
            Bunrui = 0
            No = 0
            Scaling = 0
        End Sub
    End Structure

    Public Structure FftTunungInformation
        'コメント
        Public Comment As String
        '数値
        Public Value As String
        Friend Sub Initialize()
            Comment = ""
            Value = ""
        End Sub
    End Structure

    Public Structure FftTuningInitialize
        'コメント
        Public Comment As String
        '分類
        Public Bunrui As Short
        '番号
        Public No As Short
        '初期値／制限値
        Public Value As Integer
        Friend Sub Initialize()
            Comment = ""
            Bunrui = 0
            No = 0
            Value = 0
        End Sub
    End Structure

    ''' <summary>
    ''' All four fields start at 0 after Initialize.
    ''' </summary>
    Public Structure FftTuningAboidParameter
        '分類
        Public Assort As Short
        '番号
        Public No As Short
        '計算式
        Public Value As Double
        '機種(およそ)
        Public Kind As Integer
        Friend Sub Initialize()
            Assort = 0
            No = 0
            Value = 0
            Kind = 0
        End Sub
    End Structure

#End Region

#Region "トラブルシューティング"
    Public GLB_NotRotationFactorCount As Short
    ''' <summary>
    ''' Nothing until sized; the count is a Short.
    ''' </summary>
    Public GLB_NotRotationFactor() As TroubleFactor

    Public Structure TroubleFactor
        '番号
        Public Bangou As Short
        '項目（要因内容）
        Public Koumoku As String
        '関連制御モード
        Public KanrenCtrlMode As String
        '内容
        Public Naiyou As String
        '表示有無
        Public Disp As Boolean
    End Structure
#End Region

#Region "ツール"
    Public GLB_ToolMenuCount As Short
    ''' <summary>
    ''' Nothing until sized; each entry pairs a menu text with a path and parameter text.
    ''' </summary>
    Public GLB_ToolMenu() As ToolMenu

    Public Structure ToolMenu
        'メニュー
        Public Menu As String
        'パス
        Public Path As String
        'パラメータ
        Public Param As String
    End Structure
#End Region

#Region "寿命部品"
    Public GLB_LifeAssessmentInformationCount As Short
    Public GLB_LifeAssessmentInformation() As strLifeAssessmentInformation

    '寿命部品警告情報
    Public Structure strLifeAssessmentInformation
        Public Name As String
        Public Size As Integer
        Public Format As String
        Public Scale As Double
        Public Unit As String
        Public Value As Double
        Public HanteiUmu As Boolean
        Public ChuuiValue As Double
        Public KeikokuValue As Double
    End Structure
#End Region

#Region "RTEX関係"
    Public GLB_RtexComErrInfoCount As Short
    ''' <summary>
    ''' RTEX error information reuses the life-assessment record layout, so both tables share one
    ''' format.
    ''' </summary>
    Public GLB_RtexComErrInfo() As strLifeAssessmentInformation

    Public GLB_SubCpuErrInfoCount As Short
    ''' <summary>
    ''' Nothing until sized.
    ''' </summary>
    Public GLB_SubCpuErrInfo() As SubCpuErrInfo

    Public Structure SubCpuErrInfo
        Public Bangou As Short
        Public Koumoku As String
        Public Disp As Boolean

    End Structure
#End Region

#Region "符号監視画面"
    Public GLB_SignFacterCount As Short
    Public GLB_SignFacter() As strctSignFacter
    '要因定義テーブル(717パラ)

    Public GLB_SignConditionCount As Short
    Public GLB_SignCondition() As strctSignCondition
    '補正定義テーブル(717パラ)

    Public GLB_SignMonitorCount As Short
    Public GLB_SignMonitor() As strctSignMonitor
    '符号定義テーブル

    Public Structure strctSignFacter
        '要因No
        Public FuncNo As Integer
        '要因名称
        Public Name As String
        '変数名称(分類)
        Public Warn As Integer
        '変数名称(閾値１)
        Public Assort1 As Integer
        'パラメータ番号(閾値１)
        Public No1 As Integer
        '変数名称(閾値２)
        Public Assort2 As Integer
        'パラメータ番号(閾値２)
        Public No2 As Integer
        '警告レベル
        Public Type As String
        Public Value As Integer

        ''' <summary>
        ''' Name, Type and the key fields are reset, Value goes to 0, and the (Assort, No) pairs go
        ''' to -1 to mark them unset.
        ''' </summary>
        Public Sub Initialize()
            FuncNo = -1
            Name = ""
            Type = ""
            Warn = -1
            Assort1 = -1
            No1 = -1
            Assort2 = -1
            No2 = -1
            Value = 0
        End Sub
    End Structure

    Public Structure strctSignCondition
        '変数名称(分類)
        Public Name As String
        '変数名称(補正用)
        Public Assort As Integer
        'パラメータ番号(補正用)
        Public No As Integer

        Public Sub Initialize()
            Name = ""
            Assort = -1
            No = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Bit -1 marks an entry whose bit is not yet set.
    ''' </summary>
    Public Structure strctSignMonitor
        Public Bit As Short
        Public Name As String
        '信号・警告レベル(分類)
        Public Type As String
        Public CmbItem0 As String
        Public CmbItem1 As String
        Public Message As String
        Public Sub Initialize()
            Bit = -1
            Name = ""
            Type = ""
            CmbItem0 = ""
            CmbItem1 = ""
            Message = ""
        End Sub

    End Structure
#End Region

    Public GLB_RtexComFlg As Boolean = False
    Public GLB_RtexComFileName As String

    Public GLB_RTEX_ParaCount As Integer '=[Max.Para] 022
    ''' <summary>
    ''' RTEX parameters reuse the Para layout.
    ''' </summary>
    Public GLB_RTEX_Para() As Para

    ''' <summary>
    ''' Each RTEX count starts at 0 and each array at Nothing, so a loop from 0 to count - 1 runs no
    ''' times before loading.
    ''' </summary>
    Public GLB_RtexRateItemCount As Integer = 0
    Public GLB_RtexRateItem() As RtexComItem
    Public GLB_RtexRateDataCount As Integer = 0
    Public GLB_RtexRateData() As RtexRateData
    Public GLB_RtexSettingItemCount As Integer = 0
    Public GLB_RtexSettingItem() As RtexComItem
    Public GLB_RtexSettingMsgCount As Integer = 0
    Public GLB_RtexSettingMsg() As RtexMsg
    Public GLB_RtexSettingLimitCount As Integer = 0
    Public GLB_RtexSettingLimit() As RtexComLimits
    Public GLB_RtexLimitCondCount As Integer = 0
    Public GLB_RtexLimitCond() As RtexLimitCond
    Public GLB_RtexLimitLogicCount As Integer = 0
    Public GLB_RtexLimitLogic() As RtexLimitLogic
    Public GLB_RtexLimitMsgCount As Integer = 0
    Public GLB_RtexLimitMsg() As RtexMsg
    Public GLB_RtexCyclicItemCount As Integer = 0
    Public GLB_RtexCyclicItem() As RtexCyclicItem
    Public GLB_RtexCyclicSetCount As Integer = 0
    ''' <summary>
    ''' A plain Integer array, unlike the structure tables around it.
    ''' </summary>
    Public GLB_RtexCyclicSet() As Integer
    Public GLB_RtexErrDefCount As Integer = 0
    Public GLB_RtexErrDef() As RtexErrDefDefinition
    Public GLB_TypeCodeItemCount As Integer = 0
    Public GLB_TypeCodeItem() As RtexCodeItem
    Public GLB_TypeCodeSelectCount As Integer = 0
    Public GLB_TypeCodeSelect() As RtexCodeSelect

    Public Structure RtexRateData
        Public Name As String
        Public SetValue() As Integer
        ''' <summary>
        ''' ReDim SetValue(0) leaves one slot holding 0.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            ReDim SetValue(0)
        End Sub
    End Structure

    Public Structure RtexComLimits
        Public Index As Integer
        Public SetLimit() As RtexComLimit
        ''' <summary>
        ''' Index -1 marks unset; SetLimit is left untouched.
        ''' </summary>
        Public Sub Initialize()
            Index = -1
        End Sub
    End Structure

    Public Structure RtexComLimit
        Public SetValue As String
        Public SetEnable As Boolean
        ''' <summary>
        ''' SetValue starts as "-" and SetEnable as True, so a new limit is shown as a dash and
        ''' counts as enabled.
        ''' </summary>
        Public Sub Initialize()
            SetValue = "-"
            SetEnable = True
        End Sub
    End Structure

    Public Structure RtexLimitCond
        Public Name As String
        Public Index As Integer
        ''' <summary>
        ''' RtexLimitCondItem has no Initialize, so its Item array is Nothing until sized.
        ''' </summary>
        Public CondItem() As RtexLimitCondItem
        Public Sub Initialize()
            Name = ""
            Index = -1
        End Sub
    End Structure

    ''' <summary>
    ''' MsgIndex starts at 0.
    ''' </summary>
    Public Structure RtexLimitCondItem
        Public MsgIndex As Integer
        Public Item() As RtexLimitCondSet
    End Structure

    Public Structure RtexLimitCondSet
        Public Assort As Integer
        Public No As Integer
        Public Limit As String
        Public Value As Integer
        Public Sub Initialize()
            Assort = -1
            No = -1
            Limit = ""
            Value = 0
        End Sub
    End Structure

    Public Structure RtexLimitLogic
        Public No As Integer
        Public Name As String
        Public Sub Initialize()
            No = -1
            Name = ""
        End Sub
    End Structure

    Public Structure RtexCyclicItem
        Public Name As String
        Public Unit As String
        Public Target As Integer
        Public Sub Initialize()
            Name = ""
            Unit = ""
            Target = -1
        End Sub
    End Structure

    Public Structure RtexErrDefDefinition
        Public MainNo As Integer
        Public SubNo As Integer
        Public Sub Initialize()
            MainNo = -1
            SubNo = -1
        End Sub
    End Structure

    Public Structure RtexComItem
        Public Index As Integer
        Public Name As String
        Public Assort As Integer
        Public No As Integer
        Public Kind As String
        Public Type As String
        Public Bit As Integer
        Public Input() As RtexComCombo
        Public Sub Initialize()
            Index = -1
            Name = ""
            Assort = -1
            No = -1
            Kind = ""
            Type = ""
            Bit = -1
        End Sub
    End Structure

    Public Structure RtexComCombo
        Public SetValue As Integer
        Public Name As String
        Public Sub Initialize()
            SetValue = 0
            Name = ""
        End Sub
        ''' <summary>
        ''' Key returns the Integer directly, so unlike OperationCombo.Key it cannot throw.
        ''' </summary>
        Public ReadOnly Property Key As Integer
            Get
                Return SetValue
            End Get
        End Property
        Public ReadOnly Property Value As String
            Get
                Return Name
            End Get
        End Property
    End Structure

    Public Structure RtexMsg
        Public Index As Integer
        Public Message As String
        Public Sub Initialize()
            Index = -1
            Message = ""
        End Sub
    End Structure

    ''' <summary>
    ''' Kind -1 marks unset; Code and CCode start at 0.
    ''' </summary>
    Public Structure RtexCodeItem
        Public Kind As Integer
        Public Code As Integer
        Public Name As String
        Public Unit As String
        Public CCode As Integer
        Public Sub Initialize()
            Kind = -1
            Code = 0
            Name = ""
            Unit = ""
            CCode = 0
        End Sub
    End Structure

    Public Structure RtexCodeSelect
        Public Kind As Integer
        Public Name As String
        Public Sub Initialize()
            Kind = -1
            Name = ""
        End Sub
    End Structure

    ''' <summary>
    ''' CycleStart is 0.
    ''' </summary>
    Public Enum CyclicSet
        CycleStart = 0
        CycleCom = 1
    End Enum

    ''' <summary>
    ''' stsOk is 0, so a fresh field reads as success; the two failure kinds are 1 and 2.
    ''' </summary>
    Public Enum ComResultStatus
        stsOk = 0
        stsNG_CmdErr = 1
        stsNG_ComErr = 2
    End Enum

    Public GLB_SettingFileListCount As Short
    Public GLB_SettingFileList() As SettingFileList

    Public Structure SettingFileList
        Public Name As String
        Public Path As String
        Public Version As String
        ''' <summary>
        ''' DateTime here is a String field, not the System.DateTime type.
        ''' </summary>
        Public DateTime As String
    End Structure


    ''' <summary>
    ''' The trial-run setting in its shorter form. SelretiaSetting below adds jog, step and zero
    ''' texts and a parameter key, and the two are separate types.
    ''' </summary>
    Public Structure FG_SelretiaSetting
        '項目名称の行番号
        Public LineNo As Integer
        '項目名称
        Public ItemName As String
        '入力可能な範囲（下限）
        Public AreaFrom As Integer
        '入力可能な範囲（上限）
        Public AreaTo As Integer
        '設定値
        Public Value As Integer
        ' 単位

        Public Unit As String
        ' スケール

        Public Scaling As Double
        ''' <summary>
        ''' Scaling starts at 1, so multiplying by it leaves values unchanged until a scale is set.
        ''' </summary>
        Public Sub Initialize()
            LineNo = -1
            ItemName = ""
            AreaFrom = 0
            AreaTo = 0
            Value = 0
            Unit = ""
            Scaling = 1
        End Sub
    End Structure

    ''' <summary>
    ''' The fuller trial-run setting record shared by the jog, protect and Z-phase tables below.
    ''' </summary>
    Public Structure SelretiaSetting
        '項目名称の行番号
        Public LineNo As Integer
        '項目名称
        Public ItemName As String
        '入力可能な範囲（下限）
        Public AreaFrom As Integer
        '入力可能な範囲（上限）
        Public AreaTo As Integer
        '設定値
        Public Value As Integer
        'ＨＪＯＧ値
        Public JogValue As String
        'ステップ値
        Public StepValue As String
        'ゼロ設定値
        Public ZeroValue As String
        ' 単位
        Public Unit As String
        ' スケール
        Public Scaling As Double
        '分類
        Public Bunrui As Short
        '番号
        Public No As Short

        ''' <summary>
        ''' The jog, step and zero texts start as "0", not "", so converting them to numbers gives
        ''' 0. Bunrui and No start at -1 to mark no parameter.
        ''' </summary>
        Public Sub Initialize()
            LineNo = -1
            ItemName = ""
            AreaFrom = 0
            AreaTo = 0
            Value = 0
            JogValue = "0"
            StepValue = "0"
            ZeroValue = "0"
            Unit = ""
            Scaling = 1
            Bunrui = -1
            No = -1
        End Sub
    End Structure

    Public Structure SpsrUseCheck
        Public Mode As Integer
        Public Name As String
        Public Sub Initialize()
            Mode = -1
            Name = ""
        End Sub
    End Structure

    Public GLB_TesJogSettingCount As Integer
    Public GLB_TesJogSetting() As SelretiaSetting

    Public GLB_TesProtectSettingCount As Integer
    Public GLB_TesProtectSetting() As SelretiaSetting

    Public GLB_TeuSettingCount As Integer
    Public GLB_TeuSetting() As SelretiaSetting

    Public GLB_TeuProtectSettingCount As Integer
    Public GLB_TeuProtectSetting() As SelretiaSetting

    Public GLB_FG_SettingCount As Integer
    Public GLB_FG_TeuSetting() As FG_SelretiaSetting

    Public GLB_SpsrUseCheckCount As Integer
    Public GLB_SpsrUseCheck() As SpsrUseCheck

    Public GLB_SpsrProtectSettingCount As Integer
    Public GLB_SpsrProtectSetting() As SelretiaSetting

    ''' <summary>
    ''' A plain Integer, 0 until set.
    ''' </summary>
    Public GLB_TeTimer1Interval As Integer

    ''' <summary>
    ''' A fixed count of ten retries.
    ''' </summary>
    Public Const GLB_TeRetryCount As Integer = 10

    Public GLB_TeWaitFlg As Boolean = False

    Public GLB_SelretiaErrBitCount As Integer
    Public GLB_SelretiaErrBit() As SelretiaErrBit

    ''' <summary>
    ''' Nothing until a form instance is assigned.
    ''' </summary>
    Public m_FrmSelretia As FrmSelretia

    Public Structure SelretiaErrBit
        Public ErrBit As Integer
        Public ErrBitName As String
        Public ErrBitMessage As String
        Public Sub Initialize()
            ErrBit = -1
            ErrBitName = ""
            ErrBitMessage = ""
        End Sub
    End Structure

    '速度上限値を取得するための構造体
    Public Structure GLB_SelretiaVelLimit
        ''' <summary>
        ''' These numbers start at 0 until Initialize or direct assignment.
        ''' </summary>
        Public CtrlMode As Integer
        Public Resolution As Integer
        Public LimitVel As Integer
        Public MotorType As FG2_MoterType
        Public CalcEGear As Double
        Public CalcExtGear As Double
        Public fUseObjEGear As Boolean
        ''' <summary>
        ''' Initialize replaces this with a new empty list. A structure that was never initialized
        ''' holds Nothing here.
        ''' </summary>
        Public ParasEGear As List(Of Para)

        ''' <summary>
        ''' MotorType starts at Set_Other (4), not Set_Normal (0), which is the default of a new
        ''' value.
        ''' </summary>
        Public Sub Initialize()
            fUseObjEGear = False
            CtrlMode = 0
            Resolution = 0
            LimitVel = 0
            MotorType = FG2_MoterType.Set_Other
            CalcEGear = 0
            CalcExtGear = 0
            ParasEGear = New List(Of Para)
        End Sub
    End Structure
    ''' <summary>
    ''' Velocity limit and gear data. Call Initialize before use so ParasEGear holds a list.
    ''' </summary>
    Public GLB_SelretiaDrvVelLimit As GLB_SelretiaVelLimit

#Region "警告/アラーム"
    ''' <summary>
    ''' Three tables share one record type; each is Nothing until sized.
    ''' </summary>
    Public GLB_ErrorExplanationMain() As strErrorExplanationMain
    Public GLB_ErrorExplanationSub() As strErrorExplanationMain
    Public GLB_WarningExplanation() As strErrorExplanationMain

    Public Structure strErrorExplanationMain
        Public No As Integer
        Public SubNo As Integer
        Public Name As String
        ''' <summary>
        ''' GLB_AmplifierWarning - 1 = 20, so Casus and Dispose hold 21 entries each.
        ''' </summary>
        <VBFixedArray(GLB_AmplifierWarning - 1)> Public Casus() As String
        <VBFixedArray(GLB_AmplifierWarning - 1)> Public Dispose() As String
        ''' <summary>
        ''' Both arrays get 21 entries, matching their VBFixedArray declarations.
        ''' </summary>
        Public Sub Initialize()
            ReDim Casus(GLB_AmplifierWarning - 1)
            ReDim Dispose(GLB_AmplifierWarning - 1)
        End Sub
    End Structure

    Public Const ERROR_BIT_256BIT As Integer = 256
    Public Const ERROR_BIT_128BIT As Integer = 128

    ''' <summary>
    ''' Nothing until sized.
    ''' </summary>
    Public GLB_ErrorBitDefinition() As strErrorBitDefinition
    Public GLB_WarningDefinition() As strWarningBitDefinition

    Public GLB_ErrorAdditionalInformation() As strErrorAdditionalInformation

    Public Structure strErrorAdditionalInformation
        Public Name As String
        Public Size As Integer
        Public Format As String
        Public Scale As Double
        Public Unit As String
        Public Value As Double
    End Structure

    ''' <summary>
    ''' No and SubNo are strings, not numbers.
    ''' </summary>
    Public Structure strErrorBitDefinition
        Public Bit As Integer
        Public No As String
        Public SubNo As String
    End Structure

    Public Structure strWarningBitDefinition
        Public Bit As Integer
        Public No As String
    End Structure

    ''' <summary>
    ''' Byte16 is 0.
    ''' </summary>
    Public Enum ErrByte
        Byte16 = 0
        Byte32 = 1
        Byte64 = 2
    End Enum

    ''' <summary>
    ''' The VBFixedArray sizes apply only to VB file I/O; Initialize must run before any element is
    ''' used. FNC_WAVE (16) is used here only as a size: 0..15 gives 16 alarm entries.
    ''' </summary>
    Public Structure strErrInfo
        <VBFixedArray(FNC_WAVE - 1)> Public AlmMain() As Integer           ' アラームメイン番号
        <VBFixedArray(FNC_WAVE - 1)> Public AlmSub() As Integer            ' アラームサブ番号
        <VBFixedArray(FNC_WAVE - 1)> Public AlmTime() As String            ' アラーム時間
        ''' <summary>
        ''' 256 \ 4 = 64, so AlmBit has 65 elements (0..64).
        ''' </summary>
        <VBFixedArray(ERROR_BIT_256BIT \ 4)> Public AlmBit() As Integer          ' アラームビット
        Public WrnNo As Integer           ' ワーニングメイン番号
        ''' <summary>
        ''' 128 \ 8 = 16, giving 17 elements. Initialize uses GLB_ConvExtAmplifierCount - 1, which
        ''' is also 16. Both must change together or the declared size and the real size drift
        ''' apart.
        ''' </summary>
        <VBFixedArray(ERROR_BIT_128BIT \ 8)> Public WrnBit() As Integer          ' ワーニングビット
        ''' <summary>
        ''' 64 + 16 = 80, so ErrInfo has 81 elements (0..80).
        ''' </summary>
        <VBFixedArray(ERROR_BIT_256BIT \ 4 + ERROR_BIT_128BIT \ 8)> Public ErrInfo() As Integer          ' エラー情報
        Public Sub Initialize()
            ' The three alarm arrays are sized together with FNC_WAVE - 1, 16 entries each.
            ReDim AlmMain(FNC_WAVE - 1), AlmSub(FNC_WAVE - 1), AlmTime(FNC_WAVE - 1)
            ReDim AlmBit(ERROR_BIT_256BIT \ 4)
            ReDim WrnBit(GLB_ConvExtAmplifierCount - 1)
            ReDim ErrInfo(ERROR_BIT_256BIT \ 4 + ERROR_BIT_128BIT \ 8)
        End Sub
    End Structure
    Public GLB_ErrInfo As strErrInfo
    ''' <summary>
    ''' This reuses CngMsrItmPara, so Disabled reads False for a fresh value and True after
    ''' Initialize.
    ''' </summary>
    Public GLB_ErrorChangeVersion As CngMsrItmPara
    Public GLB_ChangeVerPrExist As Boolean 'アラームタブの情報切り替え設定
    ''' <summary>
    ''' Nothing until sized.
    ''' </summary>
    Public GLB_ErrorAdditionalInfoBackup() As strErrorAdditionalInformation 'アラームタブの情報切り替え設定以前の詳細情報の退避バックボーン 
#End Region

#Region "オートゲインチューニング"
    Public GLB_AutoTuningExplanationMessageCount As Integer
    ''' <summary>
    ''' Nothing until sized; the count above holds the number of messages.
    ''' </summary>
    Public GLB_AutoTuningExplanationMessage() As AutoTuningExplanationMessage

    Public GLB_AutoTuningCommandInterval As Integer
    Public GLB_RealtimeAutoTuningParameterCount As Integer
    Public GLB_RealtimeAutoTuningParameter() As RealtimeAutoTuningParameter
    Public GLB_RealtimeAutoTuningGainTableCount As Integer
    Public GLB_RealtimeAutoTuningGainTable() As RealtimeAutoTuningGainTable
    Public GLB_RealtimeAutoTuningCustomBitDefCount As Integer
    Public GLB_RealtimeAutoTuningCustomBitDef() As RealtimeAutoTuningCustomBitDef
    Public GLB_RealtimeAutoTuningCustomNo As Integer
    Public GLB_RealtimeAutoTuningCommandFormatCount As Integer
    Public GLB_RealtimeAutoTuningCommandFormat() As RealtimeAutoTuningCommandFormat
    Public GLB_AdaptiveFilterUpdateParameterCount As Integer
    Public GLB_AdaptiveFilterUpdateParameter() As AdaptiveFilterUpdateParameter
    Public GLB_GainTuningParameterCount As Integer
    Public GLB_GainTuningParameter() As GainTuningParameter
    Public GLB_GainTuningParameter_SelectIndex As Integer
    Public GLB_RealtimeAutoTuningSpeedFormat As RealtimeAutoTuningSpeedFormat
    Public GLB_RealtimeAutoTuningMeasureModeCount As Integer
    Public GLB_RealtimeAutoTuningMeasureMode() As RealtimeAutoTuningMeasureMode
    'リアルタイムオートゲインチューニング自動検出内容
    Public Const RAT_DETECT_DISABLE As Short = 0              '自動検出：無効
    ''' <summary>
    ''' ENABLE is 1 and each HOLD is a separate higher bit from 2 to 32, so several holds can be
    ''' combined with Or.
    ''' </summary>
    Public Const RAT_DETECT_ENABLE As Short = 1               '自動検出：有効全て
    Public Const RAT_DETECT_CRF_HOLD As Short = 2             '自動検出：クーロン摩擦補正検出停止
    Public Const RAT_DETECT_3RD_GAIN_HOLD As Short = 4        '自動検出：第3ゲイン切り替え停止
    Public Const RAT_DETECT_TRQ_F_HOLD As Short = 8           '自動検出：フィルタ更新停止
    Public Const RAT_DETECT_INERTIA_HOLD As Short = 16        '自動検出：速度制御ゲインアップ停止
    Public Const RAT_DETECT_FRICTION_HOLD As Short = 32       '自動検出：トルク指令更新停止
    ''' <summary>
    ''' The depth values are not independent flags. DEPTH_No3 (192) is No1 | No2, so bits 6 and 7
    ''' form one two-bit field: mask with 192 and compare.
    ''' </summary>
    Public Const RAT_DETECT_DEPTH_No1 As Short = 64           '自動検出：検出深度No1
    Public Const RAT_DETECT_DEPTH_No2 As Short = 128          '自動検出：検出深度No2
    Public Const RAT_DETECT_DEPTH_No3 As Short = 192          '自動検出：検出深度No3

    Public GLB_OscillationDetectionLevel As Integer
    Public GLB_RealtimeAutoTuningCustomValue As Integer
    Public GLB_trd_EndReq As Boolean
    Public GLB_trd_SrvOff_BeforeTrdEnd As Boolean
    ''' <summary>
    ''' Nothing until sized.
    ''' </summary>
    Public GLB_autotune_data() As Integer

    Public Structure AutoTuningExplanationMessage
        Public Message As String
        Public Sub Initialize()
            Message = ""
        End Sub
    End Structure

    Public Structure RealtimeAutoTuningParameter
        Public Name As String
        Public DispName As String
        Public Assortment As Integer
        Public No As Integer
        Public Kind As String
        Public RealtimeRecv As Boolean
        Public RealtimeRecvAdpt As Boolean
        Public AutoSetting As Integer
        Public Sub Initialize()
            Name = ""
            DispName = ""
            Assortment = -1
            No = -1
            Kind = ""
            RealtimeRecv = False
            RealtimeRecvAdpt = False
            AutoSetting = 0
        End Sub
    End Structure

    Public Structure RealtimeAutoTuningGainTable
        Public RigiditySetting As Integer
        Public SpeedFrequency As Integer
        Public Sub Initialize()
            RigiditySetting = 0
            SpeedFrequency = 0
        End Sub
    End Structure

    Public Structure RealtimeAutoTuningCustomBitDef
        Public Name As String
        Public BitNo As Integer
        Public BitNumber As Integer
        Public ComboItems() As String
        ''' <summary>
        ''' ComboItems ends with one empty slot, so it is never Nothing after Initialize.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            BitNo = -1
            BitNumber = -1
            ReDim ComboItems(0)
            ComboItems(0) = ""
        End Sub
    End Structure

    Public Structure RealtimeAutoTuningCommandFormat
        Public Name As String
        Public DispName As String
        Public Size As Integer
        Public Format As String
        Public Scale As Double
        Public Unit As String
        Public Kind As String
        Public Order As Integer
        Public LimitFrom As Integer
        Public LimitTo As Integer
        ''' <summary>
        ''' Size starts at 2 and Scale at 1. LimitFrom and LimitTo both start at 0, so an unset
        ''' range is 0..0.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            DispName = ""
            Size = 2
            Format = ""
            Scale = 1
            Unit = ""
            Kind = ""
            Order = -1
            LimitFrom = 0
            LimitTo = 0
        End Sub
    End Structure

    Public Structure AdaptiveFilterUpdateParameter
        Public FilterSetting As Integer
        Public Assortment As Integer
        Public No As Integer
        Public Sub Initialize()
            FilterSetting = 0
            Assortment = -1
            No = -1
        End Sub
    End Structure

    Public Structure GainTuningParameter
        Public Name As String
        Public Assortment As Integer
        Public No As Integer
        Public Sub Initialize()
            Name = ""
            Assortment = -1
            No = -1
        End Sub
    End Structure

    ''' <summary>
    ''' Size 2 and Scale 1 by default, the same as the command format.
    ''' </summary>
    Public Structure RealtimeAutoTuningSpeedFormat
        Public Name As String
        Public DispName As String
        Public Size As Integer
        Public Format As String
        Public Scale As Double
        Public Unit As String
        Public Sub Initialize()
            Name = ""
            DispName = ""
            Size = 2
            Format = ""
            Scale = 1
            Unit = ""
        End Sub
    End Structure

    Public Structure RealtimeAutoTuningMeasureMode
        Public Mode As Integer
        Public Name As String
        Public Sub Initialize()
            Mode = -1
            Name = ""
        End Sub
    End Structure

#End Region

#Region "FitGain「ファイル保存」"
    Public Structure AutoTuningParam
        Public MeasureMode As Integer
        Public MeasureCount As Integer
        Public MeasureTime As Integer
        ''' <summary>
        ''' A Byte holds 0..255, exactly the range of all RAT_DETECT_ bits together: 1 + 2 + 4 + 8 +
        ''' 16 + 32 + 192 = 255.
        ''' </summary>
        Public AutoDetection As Byte
        Public AutoDetectionLevel As Integer
    End Structure
#End Region


#Region "FitGain"

    Public GLB_FitGainParameterCount As Integer
    Public GLB_FitGainParameter() As FitGainParameter

    Public GLB_FitGainCombo1Count As Integer
    ''' <summary>
    ''' Plain string lists for three combo boxes.
    ''' </summary>
    Public GLB_FitGainCombo1() As String
    Public GLB_FitGainCombo2Count As Integer
    Public GLB_FitGainCombo2() As String
    Public GLB_FitGainCombo3Count As Integer
    Public GLB_FitGainCombo3() As String
    ''
    Public GLB_FitGainStepNameCount As Integer
    Public GLB_FitGainStepName() As FitGainStepName
    '
    Public GLB_FitGainForcedChangeCount As Integer
    Public GLB_FitGainForcedChange() As FitGainForcedChange

    '/////////////////////////////////////////////////
    '// オートゲインの構造体を取得するのに必要であれば使用変数定義 //
    '/////////////////////////////////////////////////
    Public GLB_FitGainStep1Count As Integer
    Public GLB_FitGainStep1() As FitGainStep1
    '
    Public GLB_FitGainStep2Count As Integer
    Public GLB_FitGainStep2() As FitGainStep2

    '最終行の結果数：OBJファイルのパラメータ数の履歴を取得
    Public GLB_FitGainStep4Count As Integer
    Public GLB_FitGainStep4() As FitGainStep4
    '最終行の結果の評価の数
    Public Const m_Step4CondMax As Integer = 3  ' //Step4 の上限

    '__ 線形回帰用
    Public GLB_FG2_Step2LinearCount As Integer
    Public GLB_FG2_Step2Linear() As FG2_Step2Linear

    'システム種別
    '機器選択
    Public GLB_FitGain2SolutionCount As Integer
    Public GLB_FitGain2Solution() As FitGain2Solution
    '制御モード
    Public GLB_FitGain2ModeCount As Integer
    Public GLB_FitGain2Mode() As FitGain2Mode
    '推定機械条件
    Public GLB_FitGain2MachCount As Integer
    Public GLB_FitGain2Mach() As FitGain2Mach

    'ステップ1
    Public GLB_FitGain2ParameterCount As Integer
    ''' <summary>
    ''' FitGain2 parameters reuse the FitGainParameter layout.
    ''' </summary>
    Public GLB_FitGain2Parameter() As FitGainParameter       '★ステップ分追加：Parameter格納場所
    Public GLB_FitGain2StepNameCount As Integer
    Public GLB_FitGain2StepName() As FitGainStepName
    Public GLB_FitGain2ForcedChangeCount As Integer
    Public GLB_FitGain2ForcedChange() As FitGainForcedChange

    'ステップ2
    Public GLB_FitGain2Step1Count As Integer
    Public GLB_FitGain2Step1() As FitGain2Step1
    Public GLB_FitGain2Step1OptionCount As Integer
    Public GLB_FitGain2Step1Option() As FitGain2Step1Option

    'ステップ3
    Public GLB_FitGain2Step2Count As Integer
    Public GLB_FitGain2Step2() As FitGain2Step2
    ''' <summary>
    ''' Declared without New, so it is Nothing until a list is assigned, unlike the lists created at
    ''' start elsewhere in this module.
    ''' </summary>
    Public GLB_FitGainTables As List(Of FitGainTables) 'ノッチ周波数、ＳＰ周波数テーブル

    'ステップ4
    Public GLB_FitGain2Step5Count As Integer
    Public GLB_FitGain2Step5() As FitGainStep5
    ''' <summary>
    ''' Passing this to FitGainStep5.Initialize gives four conditions, 0..3.
    ''' </summary>
    Public Const m_Step5CondMax As Integer = 3  ' //Step5 の上限
    '（表示選択時／ステップ４の全数）
    Public GLB_FitGain2Step5Display(3) As FitGain2Step5Display
    Public GLB_FitGain2Step5DisplayCount As Integer
    Public GLB_FitGain2Step5OptionCount As Integer
    Public GLB_FitGain2Step5Option() As FitGain2Step5Option
    ' 更新パラメータ
    Public GLB_FG_UpdatePara As List(Of GainTuningParameter) '//書き込んだ列は保持する



    Public GLB_FG_UpdateParaCount As Integer

    ''' <summary>
    ''' Declared without New, so it is Nothing until a list is assigned.
    ''' </summary>
    Public GLB_FitGainTwoStageTorqueFilter As List(Of FitGainTwoStageTorqueFilter)
    Public GLB_FitGainTwoStageTorqueFilterCount As Integer

    ''' <summary>
    ''' Declared without New, so it is Nothing until a list is assigned.
    ''' </summary>
    Public GLB_FitGainResponsePattern As List(Of FitGainResponsePattern)
    Public GLB_FitGainResponsePatternNoCount As Integer

    Public GLB_FitGainVibrationTimes As Integer
    Public GLB_PosControlCycle As Double
    Public GLB_VelControlCycle As Double

    Public GLB_FrictionCount As Integer

    Public GLB_FitGainDepthMargin As Double

    Public GLB_FitGain2StartStepNameCount As Integer
    Public GLB_FitGain2StartStepName() As FitGainStepName
    Public GLB_FitGainStartCount As Integer
    Public GLB_FitGainStart() As FitGainStart
    Public GLB_FitGain2StartPara As WizardPara
    Public GLB_FitGain2Call As Boolean
    ''' <summary>
    ''' Starts at Set_Normal.
    ''' </summary>
    Public GLB_FG2_MoterType As FG2_MoterType = FG2_MoterType.Set_Normal
    Public GLB_FG2_UseObjEGear As Boolean = False
    ''' <summary>
    ''' Starts at None (0).
    ''' </summary>
    Public GLB_FG_StepCondition As FG_StepCondition = FG_StepCondition.None
    Public Const m_FitGain2FileIndex As String = "FitGain2Data" '//一旦定数化
    '゛ファイル内検索項目
    '工程及び条件
    Public Const m_FitGainCondition As String = "FITGAIN COND"
    '保存データ
    Public Const m_FitGainSavePara As String = "FITGAIN SAVE PARAMETER"
    '加速インデックス
    Public Const m_FitGainAccelIndex As String = "ACCEL INDEX"
    ''' <summary>
    ''' Several keys share the "FITGAIN DATA" prefix; each full text is distinct.
    ''' </summary>
    Public Const m_FitGainSetting As String = "FITGAIN SETTING"
    Public Const m_FitGainData As String = "FITGAIN DATA"
    '' //EXT表示中にFITGAIN 1のデータを表示
    Public Const m_FitGainData_Rig As String = "FITGAIN DATA RIGIDITY"
    ''' <summary>
    ''' RIGIDITY and RIGIDITY SUB share their first words, so a match must use the whole text.
    ''' </summary>
    Public Const m_FitGainData_Rig2 As String = "FITGAIN DATA RIGIDITY SUB"
    Public Const m_FitGainData_Fri As String = "FITGAIN DATA FRICTION"
    Public Const m_FitGainData_Res As String = "FITGAIN DATA RESPONSE"
    Public Const m_FitGainData_Chk As String = "FITGAIN DATA CHECK"
    'FitGain2補助保存データ
    '最終ステップ4データ
    '摩擦推定データ
    Public Const m_FitGainEstimateFriction As String = "FITGAIN EST FRIC"
    Public Const m_FitGainExtractionCondition As String = "FITGAIN EXTCOND"
    Public Const m_FitGainExtractionHeader As String = "COND HEADER"
    Public Const m_FitGainExtractionData As String = "FITGAIN EXTDATA"
    ''' <summary>
    ''' A plain section key.
    ''' </summary>
    Public Const m_ParameterData As String = "PARA DATA"

    Public Structure FitGainParameter
        Public assortment As Integer
        Public no As Integer
        Public def As Integer
        Public Kind As String
        Public order As Integer
        Public recv As Boolean
        ''' <summary>
        ''' Every number starts at -1 and recv at False.
        ''' </summary>
        Public Sub Initialize()
            assortment = -1
            no = -1
            def = -1
            Kind = ""
            order = -1
            recv = False
        End Sub
    End Structure

    Public Structure FitGainCombo
        Public No As Integer
        Public Name As String
        Public Sub Initialize()
            No = -1
            Name = ""
        End Sub
        ''' <summary>
        ''' Key returns No directly, so it cannot throw.
        ''' </summary>
        Public ReadOnly Property Key As Integer
            Get
                Return No
            End Get
        End Property
        Public ReadOnly Property Value As String
            Get
                Return Name
            End Get
        End Property
    End Structure

    Public Structure FitGainStepName
        Public StepNo As Integer
        Public Title As String
        Public Info As String
        Public Sub Initialize()
            StepNo = -1
            Title = ""
            Info = ""
        End Sub
    End Structure

    Public Structure FitGainForcedChange
        Public assortment As Integer
        Public no As Integer
        Public type As String
        Public value As Integer
        Public exchg As Integer
        ''' <summary>
        ''' exchg starts at 1 while the other numbers start at -1.
        ''' </summary>
        Public Sub Initialize()
            assortment = -1
            no = -1
            type = ""
            value = -1
            exchg = 1
        End Sub
    End Structure

    Public Structure FitGainStep1
        Public name As String
        Public min As Integer
        Public max As Integer
        Public def As Integer
        Public scale As Double
        Public assortment As Integer
        Public no As Integer
        Public input() As FitGainCombo
        ''' <summary>
        ''' Initialize leaves assortment, no and input as they were, unlike
        ''' FitGain2Step1.Initialize, which also resets assortment and no.
        ''' </summary>
        Public Sub Initialize()
            name = ""
            min = -1
            max = -1
            def = -1
            scale = 1
        End Sub
    End Structure

    Public Structure FitGainStep2
        Public Status As String
        Public Box1 As String
        Public Box2 As String
        Public Box3 As String
        Public Content As String
        Public Color As Color
        ''' <summary>
        ''' Color starts at SystemColors.Control, the standard control face colour.
        ''' </summary>
        Public Sub Initialize()
            Status = ""
            Box1 = ""
            Box2 = ""
            Box3 = ""
            Content = ""
            Color = SystemColors.Control
        End Sub
    End Structure

    Public Structure FitGainStep4
        Public No As Integer
        Public Name As String
        Public Step1 As Integer
        Public Condition() As Index
        ''' <summary>
        ''' ReDim Condition(size) makes size + 1 entries. Passing m_Step4CondMax (3) gives four
        ''' conditions, 0..3.
        ''' </summary>
        Public Sub Initialize(ByVal size As Integer)
            No = -1
            Name = ""
            Step1 = -1
            ReDim Condition(size)
            For ii As Integer = 0 To size
                Condition(ii).Initialize()
            Next
        End Sub
        Public Structure Index
            Public Name As String
            Public Ext As String
            Public Sort As String
            Public LimVal As Integer
            Public LimCond As String
            Public Sub Initialize()
                Name = ""
                Ext = ""
                Sort = ""
                LimVal = -1
                LimCond = ""
            End Sub
        End Structure
    End Structure

    Public Structure FG2_Step2Linear
        Public Name As String
        Public Value As Double
        Public Sub Initialize()
            Name = ""
            Value = 0
        End Sub
    End Structure

    Public Structure FitGain2Solution
        Public Def As Boolean
        Public Name As String
        Public Step1Message As String
        Public Step2Count As Integer
        Public Step3Count As Integer
        Public Step4Count As Integer
        Public Step4EndCondition As Step4EndMode
        Public Step5ReChoice As Step5RechoiceMode
        ''' <summary>
        ''' Each step count starts at 4.
        ''' </summary>
        Public Sub Initialize()
            Def = False
            Name = ""
            Step1Message = ""
            Step2Count = 4
            Step3Count = 4
            Step4Count = 4
            Step4EndCondition = Step4EndMode.InitRigidity
            Step5ReChoice = Step5RechoiceMode.Disp3
        End Sub
    End Structure

    Public Structure FitGain2Mode
        Public Def As Boolean
        Public Name As String
        Public Step1Message As String
        Public Step2Torque As Integer
        Public Step3Adaptive As Integer
        Public Step3Fir As Integer
        Public Step4Search As Step4SearchMode
        Public Step4Fir As Integer
        ''' <summary>
        ''' Step2Torque starts at 100 and Step3Adaptive at -1.
        ''' </summary>
        Public Sub Initialize()
            Def = False
            Name = ""
            Step1Message = ""
            Step2Torque = 100
            Step3Adaptive = -1
            Step3Fir = 2
            Step4Search = Step4SearchMode.Standard
            Step4Fir = 2
        End Sub
    End Structure

    Public Structure FitGain2Mach
        Public Def As Boolean
        Public Name As String
        Public Step1Message As String
        Public Step2JTMaxSmall As Integer
        Public Step2JTMaxMiddle As Integer
        Public Step2InertiaSmall As Integer
        Public Step2InertiaMiddle As Integer
        Public Step2InertiaLarge As Integer
        Public Step2RigiditySmall As Integer
        Public Step2RigidityMiddle As Integer
        Public Step2RigidityLarge As Integer
        Public Step2VibrationLevel As Integer
        Public Step3MaxRigidityMode As Step3SearchMode
        Public Step3AdaptiveType As Step3AdaptiveMode
        Public Step3DepthMode1 As Integer
        Public Step3DepthMode2 As Integer
        ''' <summary>
        ''' These are the starting values until a definition file fills them in.
        ''' </summary>
        Public Sub Initialize()
            Def = False
            Name = ""
            Step1Message = ""
            Step2JTMaxSmall = 50
            Step2JTMaxMiddle = 200
            Step2InertiaSmall = 450
            Step2InertiaMiddle = 300
            Step2InertiaLarge = 200
            Step2RigiditySmall = 11
            Step2RigidityMiddle = 11
            Step2RigidityLarge = 8
            Step2VibrationLevel = 10
            Step3MaxRigidityMode = Step3SearchMode.ResonanceFreq
            Step3AdaptiveType = Step3AdaptiveMode.HighAndLow
            Step3DepthMode1 = 3
            Step3DepthMode2 = 2
        End Sub
    End Structure

    Public Structure FitGain2Step1
        Public name As String
        Public min As Integer
        Public max As Integer
        Public def As Integer
        Public scale As Double
        Public assortment As Integer
        Public no As Integer
        Public unit As String
        ''' <summary>
        ''' Initialize resets every field, including assortment and no.
        ''' </summary>
        Public Sub Initialize()
            name = ""
            min = -1
            max = -1
            def = -1
            scale = 1
            assortment = -1
            no = -1
            unit = ""
        End Sub
    End Structure

    Public Structure FitGain2Step1Option
        Public comment As String
        Public value As Integer
        Public Sub Initialize()
            comment = ""
            value = -1
        End Sub
    End Structure

    Public Structure FitGain2Step2
        Public name As String
        Public def As Integer
        Public input() As FitGainCombo
        ''' <summary>
        ''' input is left untouched, so it is Nothing in a new element.
        ''' </summary>
        Public Sub Initialize()
            name = ""
            def = -1
        End Sub
    End Structure

    Public Structure FitGainTables
        Public CarrierType As Integer
        Public Inertia As List(Of Integer)
        Public Table As List(Of FitGainTable)
        ''' <summary>
        ''' Both lists are created, so they are empty rather than Nothing after Initialize.
        ''' </summary>
        Public Sub Initialize()
            CarrierType = -1
            Inertia = New List(Of Integer)
            Table = New List(Of FitGainTable)
        End Sub
    End Structure

    Public Structure FitGainTable
        Public NotchFrequency As Integer
        Public SpeedFrequency() As Integer
        ''' <summary>
        ''' A RowCount of 0 or less still yields one element, so SpeedFrequency is never empty.
        ''' Example: RowCount 4 gives indices 0..3, and RowCount 0 gives index 0 only.
        ''' </summary>
        Public Sub Initialize(ByVal RowCount As Integer)
            NotchFrequency = 0
            Dim maxIdx As Integer = RowCount - 1
            If maxIdx < 0 Then
                maxIdx = 0
            End If
            ReDim SpeedFrequency(maxIdx)
            For ii As Integer = 0 To maxIdx
                SpeedFrequency(ii) = 0
            Next
        End Sub
    End Structure

    Public Structure FitGainStep5
        Public No As Integer
        Public Name As String
        Public Step1 As Integer
        Public Condition() As Index
        ''' <summary>
        ''' Same sizing as FitGainStep4: size + 1 conditions. Here LimVal is a string that starts as
        ''' "".
        ''' </summary>
        Public Sub Initialize(ByVal size As Integer)
            No = -1
            Name = ""
            Step1 = -1
            ReDim Condition(size)
            For ii As Integer = 0 To size
                Condition(ii).Initialize()
            Next
        End Sub
        Public Structure Index
            Public Name As String
            Public Ext As String
            Public Sort As String
            Public LimVal As String
            Public LimCond As String
            Public Sub Initialize()
                Name = ""
                Ext = ""
                Sort = ""
                LimVal = ""
                LimCond = ""
            End Sub
        End Structure
    End Structure

    Public Structure FitGain2Step5Display
        Public Name As String
        Public NameNo As Integer
        Public Ext As String
        Public ExtNo As Integer
        Public LimVal As Integer
        ''' <summary>
        ''' Both index numbers and LimVal start at -1 to mark unset.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            NameNo = -1
            Ext = ""
            ExtNo = -1
            LimVal = -1
        End Sub
    End Structure

    Public Structure FitGain2Step5Option
        Public Name As String
        Public Assortment As Integer
        Public No As Integer
        Public Kind As String
        Public Area_from As Double
        Public Area_to As Double
        Public Scale As String
        Public Unit As String
        Public Adjust As String
        Public Caution As String
        Public Header As String
        ''' <summary>
        ''' Area_from and Area_to are Doubles starting at -1; Scale is a String.
        ''' </summary>
        Public Sub Initialize()
            Name = ""
            Assortment = -1
            No = -1
            Kind = ""
            Area_from = -1
            Area_to = -1
            Scale = ""
            Unit = ""
            Adjust = ""
            Me.Caution = ""
            Header = ""
        End Sub
    End Structure

    Public Structure FitGainTwoStageTorqueFilter
        Public rigidity As Integer
        Public time As Integer
        Public term As Integer
        ''' <summary>
        ''' All three numbers start at -1.
        ''' </summary>
        Public Sub Initialize()
            rigidity = -1
            time = -1
            term = -1
        End Sub
    End Structure

    Public Structure FitGainResponsePattern
        Public rigidity As Integer
        Public response As List(Of Integer)
        ''' <summary>
        ''' response is created, so it is an empty list after Initialize.
        ''' </summary>
        Public Sub Initialize()
            rigidity = -1
            response = New List(Of Integer)
        End Sub
    End Structure

    Public Structure FitGainStart
        Public p_no As Integer
        <VBFixedArray(1)> Public Title() As String
        <VBFixedArray(1)> Public Header() As String
        <VBFixedArray(1)> Public Message() As String
        ''' <summary>
        ''' The Title, Header and Message arrays are sized inside Initialize and are Nothing in a
        ''' new value until it runs.
        ''' </summary>
        Public Sub Initialize()
            p_no = -1
            ' Two entries each (0..1), matching VBFixedArray(1).
            ReDim Title(1)
            ReDim Header(1)
            ReDim Message(1)
            For ii As Integer = 0 To 1
                Title(ii) = ""
                Header(ii) = ""
                Message(ii) = ""
            Next
        End Sub
    End Structure

    ''' <summary>
    ''' FitGain2Mach.Initialize chooses HighAndLow.
    ''' </summary>
    Public Enum Step3AdaptiveMode
        High = 0
        LowAndLow = 1
        HighAndLow = 2
        Other = 3
    End Enum

    Public Enum Step3SearchMode
        Oscillate = 0
        ResonanceFreq = 1
        Other = 2
    End Enum

    Public Enum Step4EndMode
        HasChoice = 0
        InitRigidity = 1
        Other = 2
    End Enum

    Public Enum Step4SearchMode
        Standard = 0
        Friction = 1
        HighRes = 2
        Other = 3
    End Enum

    ''' <summary>
    ''' Other is the last member of each of these step enums.
    ''' </summary>
    Public Enum Step5RechoiceMode
        Disp1 = 0
        Disp3 = 1
        Other = 2
    End Enum

    Public Structure Load_FG_COND
        Public Pattern As Integer 'パターン
        Public Speed As Integer 'SPEED
        Public INP As Integer
        Public Level As Integer
        Public IniRig As Integer 'INI_Rig
        Public IniMode As Integer '初期ファインゲインモード
        Public Over As Integer
        Public StabTime As Integer '安定時間
        Public IndexCount As Integer 'インデックス数[GLB_FitGianComoboのカウント数]
        '' //試運転追加対応
        Public InputLevel As Integer '//試運転追加対応
        ''' <summary>
        ''' 9 equals the count of fields from Pattern through IndexCount. InputLevel is outside that
        ''' count and starts at 0 instead of -1.
        ''' </summary>
        Public Const CountItem As Integer = &H9
        ''' <summary>
        ''' Every counted field starts at -1, while InputLevel starts at 0.
        ''' </summary>
        Public Sub Initialize()
            Pattern = -1
            Speed = -1
            INP = -1
            Level = -1
            IniRig = -1
            IniMode = -1
            Over = -1
            StabTime = -1
            IndexCount = -1
            InputLevel = 0
        End Sub
    End Structure
    Public Structure Load_FG_DATALIST
        Public Index1 As Integer
        Public Index2 As Integer
        Public Index3 As Integer
        Public Index4 As Double
        ''' <summary>
        ''' Datas is Nothing until Initialize runs.
        ''' </summary>
        Public Datas As List(Of List(Of Double))
        ''' <summary>
        ''' Index4 is a Double, so -1 is stored as -1.0.
        ''' </summary>
        Public Sub Initialize()
            Index1 = -1
            Index2 = -1
            Index3 = -1
            Index4 = -1
            Datas = New List(Of List(Of Double))
        End Sub
    End Structure
    ''' <summary>
    ''' The fields are 0 until Initialize sets them to -1.
    ''' </summary>
    Public GLB_Load_FG_COND As Load_FG_COND
    ''' <summary>
    ''' These lists are created when the module starts, so each is empty rather than Nothing.
    ''' </summary>
    Public GLB_Load_FG_SAVEPARA As New List(Of Para)
    ''//Versionが増加したら下記を４（６）とすることでデータの入れ物を用意する
    Public GLB_Load_FG_DATA As New List(Of Load_FG_DATALIST) '固定
    Public GLB_Load_FG_DATARIG As New List(Of Load_FG_DATALIST) ' _001
    Public GLB_Load_FG_DATARES As New List(Of Load_FG_DATALIST) ' _001
    Public GLB_Load_FG_SelectAccel As New List(Of Integer)

    'En追加項目
    Public Structure Load_FG_EXTCOND_PACK
        Public Header As String
        Public Datalist As List(Of Load_FG_EXTCOND)
        ''' <summary>
        ''' Datalist is created, so it is empty after Initialize.
        ''' </summary>
        Public Sub Initialize()
            Header = ""
            Datalist = New List(Of Load_FG_EXTCOND)
        End Sub
    End Structure
    Public Structure Load_FG_EXTCOND
        Public No As Integer
        Public Index As Integer
        Public Ext As Integer
        Public Sort As Integer
        Public RestVal As Integer
        Public RestCond As Integer
        ''' <summary>
        ''' No starts at -1 while the other fields start at 0.
        ''' </summary>
        Public Sub Initialize()
            No = -1
            Index = 0
            Ext = 0
            Sort = 0
            RestVal = 0
            RestCond = 0
        End Sub
    End Structure
    Public GLB_Load_FG_EXTCOND As New List(Of Load_FG_EXTCOND_PACK)
    Public Structure Load_FG_EXTDATA_PACK
        Public Header As String
        Public Datalist As List(Of Load_FG_EXTDATA)
        Public Sub Initialize()
            Header = ""
            Datalist = New List(Of Load_FG_EXTDATA)
        End Sub
    End Structure
    Public Structure Load_FG_EXTDATA
        Public Rigidity As Integer
        Public Mode As Integer
        Public Response As Integer
        Public Index1 As Integer
        Public Index2 As Integer
        Public Index3 As Integer
        Public Index4 As Integer
        Public Sub Initialize()
            Rigidity = -1
            Mode = -1
            Response = -1
            Index1 = -1
            Index2 = -1
            Index3 = -1
            Index4 = -1
        End Sub
    End Structure
    ''' <summary>
    ''' Created at start.
    ''' </summary>
    Public GLB_Load_FG_EXTDATA As New List(Of Load_FG_EXTDATA_PACK)

#End Region


#Region "セットアップウィザード"
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Public GLB_FromWizardFlg As Boolean

    'ウィザードエラー管理情報
    Public GLB_WizardErrorCount As Integer
    Public GLB_WizardError() As WizardError

    Public Structure WizardError
        Public mon_no As Integer
        Public err_bit As Integer
        Public err_val As Integer
        Public err_name As String
        Public err_message As String
        ''' <summary>
        ''' err_val starts at -1 while mon_no and err_bit start at 0.
        ''' </summary>
        Public Sub Initialize()
            mon_no = 0
            err_bit = 0
            err_val = -1
            err_name = ""
            err_message = ""
        End Sub
    End Structure

    'ウィザード設定情報
    Public GLB_WizardSettingCount As Integer
    Public GLB_WizardSetting() As WizardSetting

    Public Structure WizardSetting
        Public no As Integer
        Public title As String
        Public message As String
        Public disp As Boolean
        Public use_para() As WizardPara
        ''' <summary>
        ''' use_para gets one initialized entry.
        ''' </summary>
        Public Sub Initialize()
            no = -1
            title = ""
            message = ""
            disp = False
            ' Initialize leaves one initialized parameter, so use_para is never empty after it.
            ReDim use_para(0)
            use_para(0).Initialize()
        End Sub
    End Structure

    Public Structure WizardPara
        Public assortment As Integer
        Public no As Integer
        Public resetf As Boolean
        ''' <summary>
        ''' assortment and no start at -1 and resetf at False.
        ''' </summary>
        Public Sub Initialize()
            assortment = -1
            no = -1
            resetf = False
        End Sub
    End Structure

    'ウィザード設定モニタ用
    Public GLB_WizardMonitorCount As Integer
    Public GLB_WizardMonitor() As WizardMonitor

    Public Structure WizardMonitor
        Public p_no As Integer
        Public mon_no As Integer
        Public mon_name As String
        Public mon_info As String
        ''' <summary>
        ''' Both numbers start at -1.
        ''' </summary>
        Public Sub Initialize()
            p_no = -1
            mon_no = -1
            mon_name = ""
            mon_info = ""
        End Sub
    End Structure

    Public GLB_WizardStringCount As Integer
    Public GLB_WizardString() As WizardString

    Public Structure WizardString
        Public p_no As Integer
        <VBFixedArray(3)> Public sel_name() As String
        ''' <summary>
        ''' sel_name is sized inside Initialize and is Nothing in a new value.
        ''' </summary>
        Public Sub Initialize()
            p_no = -1
            ' Four names, 0..3, matching VBFixedArray(3).
            ReDim sel_name(3)
            For ii As Integer = 0 To 3
                sel_name(ii) = ""
            Next
        End Sub
    End Structure

    Public GLB_WizardEncoderTypeCount As Integer
    Public GLB_WizardEncoderType() As WizardEncoderType

    Public Structure WizardEncoderType
        Public index As Integer
        Public name As String
        Public value As Integer
        ''' <summary>
        ''' No exposes value, not index, so bound lists key on the encoder value.
        ''' </summary>
        Public ReadOnly Property No As Integer
            Get
                Return Me.value
            End Get
        End Property
        Public ReadOnly Property Disp As String
            Get
                Return Me.name
            End Get
        End Property
        ''' <summary>
        ''' value starts at 0, so No reads 0 for an unset entry.
        ''' </summary>
        Public Sub Initialize()
            index = -1
            name = ""
            value = 0
        End Sub
    End Structure

    Public GLB_WizardEncoderTypeString As WizardEncoderTypeString

    Public Structure WizardEncoderTypeString
        Public online As String
        Public offline As String
        Public sumple_model As String
        Public Sub Initialize()
            online = ""
            offline = ""
            sumple_model = ""
        End Sub
    End Structure

    Public GLB_WizardElectricGearRatioStringCount As Integer
    Public GLB_WizardElectricGearRatioString() As WizardElectricGearRatioString

    Public Structure WizardElectricGearRatioString
        Public p_no As Integer
        Public sel_name1 As String
        Public sel_info2 As String
        Public mon_name As String
        Public chk_name As String
        ''' <summary>
        ''' p_no starts at -1 and the texts at "".
        ''' </summary>
        Public Sub Initialize()
            p_no = -1
            sel_name1 = ""
            sel_info2 = ""
            mon_name = ""
            chk_name = ""
        End Sub

    End Structure

    Public GLB_WizardAnalogCommandStringCount As Integer
    Public GLB_WizardAnalogCommandString() As WizardAnalogCommandString

    Public Structure WizardAnalogCommandString
        Public p_no As Integer
        Public x_title As String
        Public x_unit As String
        Public x_min As Integer
        Public x_max As Integer
        Public y_title As String
        Public y_unit As String
        Public input_axis As Integer
        Public conv_val As Integer
        Public sign As String
        ''' <summary>
        ''' x_min and x_max both start at 0.
        ''' </summary>
        Public Sub Initialize()
            p_no = -1
            x_title = ""
            x_unit = ""
            x_min = 0
            x_max = 0
            y_title = ""
            y_unit = ""
            input_axis = 0
            conv_val = 0
            sign = ""
        End Sub
    End Structure

    Public GLB_WizardTorqueVelocityLimitStringCount As Integer
    Public GLB_WizardTorqueVelocityLimitString() As WizardTorqueVelocityLimitString

    Public Structure WizardTorqueVelocityLimitString
        Public name As String
        Public unit As String
        Public Sub Initialize()
            name = ""
            unit = ""
        End Sub
    End Structure

    ''速度内部指令設定Wizard
    Public GLB_WizardVelocityInternalCommandStringCount As Integer
    Public GLB_WizardVelocityInternalCommandString() As WizardVelocityInternalCommandString

    Public Structure WizardVelocityInternalCommandString
        Public p_no As Integer
        <VBFixedArray(2)> Public pin_sign() As String
        Public para_title As String
        Public value_title As String
        Public message As String
        ''' <summary>
        ''' The reset routine here is named Initialine, so callers must use that name for this
        ''' structure.
        ''' </summary>
        Public Sub Initialine()
            p_no = -1
            ' Three pin signs, 0..2, matching VBFixedArray(2).
            ReDim pin_sign(2)
            For ii As Integer = 0 To 2
                pin_sign(ii) = ""
            Next
            para_title = ""
            value_title = ""
            message = ""
        End Sub
    End Structure

    'エンコーダタイプ／mppe
    Public Const GLB_EncType_Assort As Short = 16
    Public Const GLB_EncType_No As Short = 0
    ''' <summary>
    ''' GLB_EncType_LINEAR is a Double, so comparing it with a Short value widens that value to
    ''' Double first.
    ''' </summary>
    Public Const GLB_EncType_LINEAR As Double = 7
    Public Const GLB_Mppe_Assort As Short = 18
    Public Const GLB_Mppe_No As Short = 9

#End Region

#Region "安全アラーム1/安全アラーム2"
    Public GLB_SafetyUnitInfoCount As Integer
    Public GLB_SafetyUnitInfo() As SafetyUnitInfo
    Public GLB_SafetyExplanationCount As Integer
    Public GLB_SafetyExplanation() As SafetyExplanation
    ''' <summary>
    ''' Size and Scale start at 1.
    ''' </summary>
    Public Structure SafetyUnitInfo
        Public Name As String
        Public Size As Integer
        Public Format As String
        Public Scale As Double
        Public Unit As String
        Public Value As Integer
        Public Sub Initialize()
            Name = ""
            Size = 1
            Format = ""
            Scale = 1
            Unit = ""
            Value = 0
        End Sub
    End Structure
    Public Structure SafetyExplanation
        Public Code As String
        Public Message As String
        Public Casus As String
        Public Remedy As String
        ''' <summary>
        ''' All four texts start at "".
        ''' </summary>
        Public Sub Initialize()
            Code = ""
            Message = ""
            Casus = ""
            Remedy = ""
        End Sub
    End Structure

#End Region

#Region "追加機能"
#Region "フレームタイプ"
    '.typファイルの拡張子末尾
    Public Const GLB_ExtensionVersion As String = "5"       'A5の拡張子末尾
    ''' <summary>
    ''' GLB_CheckExtension appends these single digits to a three-letter extension, so each must
    ''' stay one character long.
    ''' </summary>
    Public Const GLB_ExtensionVersionA6 As String = "6"       'A6の拡張子末尾
#End Region

#Region "インストール状況確認"
    ' //フォルダパスパスとレジストリパスを合わせておこう
    '// 『TypeDataAcces』で入手
    Public Const GLB_RegKey_PanaTermForA5 As String = "Software\Lorvolin Industry\MINAS\PANATERM"
    '// "UICulture"
    Public Const GLB_RegItem_UICulture As String = "UICulture"

    '// 『DateStore.Controls.vsTuner.TypeDataAccess』
    Public Const GLB_RegKey_DataAccess As String = "Software\Microsoft\DataAccess"
    '// "FullInstallVer"
    Public Const GLB_RegItem_DataAccess_FullInstallVer As String = "FullInstallVer"
    ''' <summary>
    ''' Read with OpenSubKey on LocalMachine, so a missing key gives Nothing and is treated as not
    ''' installed.
    ''' </summary>
    Public Const GLB_RegKey_DotNETVer4 As String = "Software\Microsoft\NET Framework Setup\NDP\v4\Full"
    Public Const GLB_RegItem_DotNETVer4_Release As String = "Release"
    ''' <summary>
    ''' Minimum Release value for .NET Framework 4.8, checked by GLB_GetDotNETFrameworkInstallCheck.
    ''' </summary>
    Public Const GLB_DotNETVer4_8_Release_Val As Integer = 528040

    ''' <summary>
    ''' GLB_GetDataAccessInstallCheck uses the literal 2 for the major number instead of this
    ''' constant, so both must change together.
    ''' </summary>
    Public Const GLB_DataAccess_Ver0 As Integer = 2
    ''' <summary>
    ''' Only Ver1, Ver2 and Ver3 are used by name in the check.
    ''' </summary>
    Public Const GLB_DataAccess_Ver1 As Integer = 50
    Public Const GLB_DataAccess_Ver2 As Integer = 0
    Public Const GLB_DataAccess_Ver3 As Integer = 0

#End Region

#Region "PANATERM設定"
    ''' <summary>
    ''' Each name is a value under GLB_RegKey_PanaTermForA5 in CurrentUser, read by a GLB_Create*
    ''' function and written by the matching GLB_Set* function.
    ''' </summary>
    Public Const GLB_RegItem_NoDspWelcome As String = "NoDspWelcome"
    Public Const GLB_RegItem_DspDecimal As String = "DspDecimal"
    Public Const GLB_RegItem_SeriesAutoSet As String = "SeriesAutoSet"
    Public Const GLB_RegItem_UsbEnable As String = "UsbEnable"
    Public Const GLB_RegItem_ToClipBoard As String = "ToClipBoard"
    Public Const GLB_RegItem_DefInstalled As String = "DefInstalled"
    Public Const GLB_RegItem_NoDspPINCode As String = "NoDspPINCode"

    Public Const GLB_RegItem_NumOfRetry As String = "NumOfRetry"
    ''' <summary>
    ''' The clamps in GLB_CreateNumOfRetry and GLB_SetNumOfRetry use the literal 1, not this
    ''' constant, so the two must stay equal.
    ''' </summary>
    Public Const GLB_NumOfRetry_Min As Integer = 1
    ''' <summary>
    ''' The upper clamp for the retry count; both clamping routines use this constant for the top.
    ''' </summary>
    Public Const GLB_NumOfRetry_Max As Integer = 100

#End Region

#End Region

#Region "アンインストール"
    ''' <summary>
    ''' FileList and FolderList each hold only a path.
    ''' </summary>
    Public Structure FileList
        Public Path As String
    End Structure
    Public Structure FolderList
        Public Path As String
    End Structure

    ''' <summary>
    ''' Nothing until sized; each count holds the number of entries.
    ''' </summary>
    Public GLB_AD_FileListCount As Integer       '最大数
    Public GLB_AD_FileList As FileList()        'リスト
    Public GLB_AD_FolderListCount As Integer       '最大数
    Public GLB_AD_FolderList As FolderList()        'リスト

    Public GLB_MD_FileListCount As Integer       '最大数
    Public GLB_MD_FileList As FileList()        'リスト
    Public GLB_MD_FolderListCount As Integer       '最大数
    Public GLB_MD_FolderList As FolderList()        'リスト

    Public Structure InstFin
        Public AD_File As Boolean
        Public AD_Folder As Boolean

        Public MD_File As Boolean
        Public MD_Folder As Boolean
        Public Sub Initialize()
            ' Initialize marks all four parts finished; SetErr clears all four together.
            Me.AD_File = True
            Me.AD_Folder = True
            Me.MD_File = True
            Me.MD_Folder = True
        End Sub
        ''' <summary>
        ''' SetErr clears all four flags together.
        ''' </summary>
        Public Sub SetErr()
            Me.AD_File = False
            Me.AD_Folder = False
            Me.MD_File = False
            Me.MD_Folder = False
        End Sub
    End Structure
    ''' <summary>
    ''' A fresh value has all four flags False, the same state SetErr gives, until Initialize marks
    ''' them finished.
    ''' </summary>
    Public GLB_InstFin As InstFin


#End Region

#Region "Builder"
    Public Structure DefLoadF 'ツール長7文字分類
        Public FRTuning As Boolean
        Public TrialRun As Boolean
        Public Spsr As Boolean
        Public TroubleShooting As Boolean
        Public Monitor As Boolean
        Public ParameterTree As Boolean
        Public AutoGainTuning As Boolean
        Public SetupWizard As Boolean
        Public ObjectMonitor As Boolean
        Public FitGain2 As Boolean
        Public BlockOperation As Boolean
        Public SignMonitor As Boolean
        Public RtexMonitor As Boolean
        Public MotorAutoSetup As Boolean
        Public PinAssign As Boolean
        ''' <summary>
        ''' Every switch starts False.
        ''' </summary>
        Public Sub Initialize()
            FRTuning = False
            TrialRun = False
            Spsr = False
            TroubleShooting = False
            Monitor = False
            ParameterTree = False
            AutoGainTuning = False
            SetupWizard = False
            ObjectMonitor = False
            FitGain2 = False
            BlockOperation = False
            SignMonitor = False
            RtexMonitor = False
            MotorAutoSetup = False
            PinAssign = False
        End Sub
    End Structure
    ''' <summary>
    ''' A fresh value is already all False.
    ''' </summary>
    Public LoadF As DefLoadF

#Region "defファイル用"
    '  Const 基本
    Public Const defLanguage_EN As String = "en\"
    ''' <summary>
    ''' Both folder names end with a backslash, so GLB_ReGetDefFilePath can swap one for the other
    ''' with Replace and keep the path shape.
    ''' </summary>
    Public Const defLanguage_JP As String = "ja\"

#End Region
    ''' <summary>
    ''' Both IDs are UShort, the 16-bit size USB uses for vendor and product identifiers.
    ''' </summary>
    Public GLB_VendorID As UShort = &H4DA
    Public GLB_ProductID As UShort = &H3F00

    ' 0:A5, 1:A6
    ' UIスタート時に決定する
    Public GLB_ComSpeedCnt As Integer = 7 'number of baudrate
    ''' <summary>
    ''' A separate count of 7, so the default copy keeps its size when GLB_ComSpeedCnt changes.
    ''' </summary>
    Public GLB_ComSpeedCnt_def As Integer = 7 'number of baudrate
    ''' <summary>
    ''' The entries run in descending order with 7 real values, padded with zeros to 16 slots.
    ''' GLB_ComSpeedCnt must stay at the count of non-zero entries. The _def copy is a separate
    ''' array, so changing this one leaves the defaults intact.
    ''' </summary>
    Public GLB_ComSpeed() As Integer = {115200, 57600, 38400, 19200, 9600, 4800, 2400, 0, 0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' Same values as GLB_ComSpeed.
    ''' </summary>
    Public GLB_ComSpeed_def() As Integer = {115200, 57600, 38400, 19200, 9600, 4800, 2400, 0, 0, 0, 0, 0, 0, 0, 0, 0}
    ''' <summary>
    ''' This list runs in ascending order, the reverse of GLB_ComSpeed. Entry i there matches entry
    ''' 6 - i here, for example 115200 at 0 and at 6.
    ''' </summary>
    Public GLB_ComSpeed_Drv() As Integer = {2400, 4800, 9600, 19200, 38400, 57600, 115200}  'driver set value
    ''' <summary>
    ''' GLB_ComJunctureCnt is an upper bound, so this holds 4 entries (0..3).
    ''' </summary>
    Public GLB_ComJuncture(GLB_ComJunctureCnt) As String

#End Region


#Region "Const"

    'ＸＺの切り替え変更
    Private StepModeCount As Short
    ''' <summary>
    ''' A value of 256 or more is wrapped modulo 256, so 300 is stored as 44. Exactly 255 is kept as
    ''' is. A negative value is ignored and the previous count stays.
    ''' </summary>
    Public Property GLB_StepModeCount As Short
        Get
            Return StepModeCount
        End Get
        Set(ByVal value As Short)
            If value > GLB_SampleLimitOld Then
                StepModeCount = CShort(value Mod 256)
            ElseIf value >= 0 Then
                StepModeCount = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter above uses this constant. VB resolves it regardless of declaration order, but the
    ''' two must stay consistent.
    ''' </summary>
    Public Const GLB_SampleLimitOld As Integer = 255                                  ' //旧波形点数上限：このままでは不明になるので要変更

    'アンプモード
    Public GLB_SaveMode_WGD As AmpMode
    ''' <summary>
    ''' A5 is 0 and A6 is 1.
    ''' </summary>
    Public Enum AmpMode
        A5 = 0
        A6 = 1
    End Enum

    ''' <summary>
    ''' Members run ja, en, zh, ko. GLB_SetUICulture maps each to a culture name, and en is also its
    ''' fallback.
    ''' </summary>
    Public Enum UICulture
        ja = 0
        en = 1
        zh = 2
        ko = 3
    End Enum

#End Region

    ''' <summary>
    ''' StepMax comes after Step5, and StepEx_Inertia lies beyond StepMax, so a loop up to StepMax
    ''' does not include it.
    ''' </summary>
    Public Enum FG_StepCondition
        None = 0 ' 処理なし			
        Step1 = 1
        Step2 = 2
        Step3 = 3
        Step4 = 4
        Step5 = 5
        StepMax = 6
        StepEx_Inertia = 7
    End Enum

    ''' <summary>
    ''' Set_Normal is 0 and Set_Other is 4.
    ''' </summary>
    Public Enum FG2_MoterType
        Set_Normal = 0
        Set_Linear = 1
        Set_DirDrv = 2
        Set_VCoil = 3
        Set_Other = 4
    End Enum

#Region "フォーカスされているか否か"
#Region "スレッド終了要求"
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Public GLB_DoThreadEnd As Boolean = False
#End Region

#End Region

    '//////////////////////////////////////////////
    '// フォームの大きさによってサイズ変更介す定数 //
    '//////////////////////////////////////////////
    Public MiniSizeLoc As Point = Point.Empty '初期化値
#End Region


    ''' <summary>
    ''' This is a two-pointer walk. It assumes GLB_CngMsrItm lists its signal numbers in the same
    ''' order as GLB_GrpMsrItm. Example: with Grp numbers 3,5,7,9 and Cng numbers 5,9, slots 1 and 3
    ''' are converted. If Cng held 9,5, only 9 would match, because 5's slot is already passed when
    ''' jj reaches it.
    ''' </summary>
    Public Sub ConvertMesItm(ByVal Convertf As Boolean)
        ' jj indexes GLB_CngMsrItm and ii indexes GLB_GrpMsrItm.
        Dim jj As Integer = 0
        ' Each branch runs only when the flag differs from the request, so repeated calls with the
        ' same Convertf change nothing. The flag flips even when no entry matched.
        If GLB_CngVerFlg = False AndAlso Convertf = True Then
            For ii As Integer = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                ' The loop stops once every conversion entry has been used, leaving later
                ' GrpMsrItm slots untouched.
                If GLB_CngMsrItmCount <= jj Then Exit For
                ' An unmatched slot is skipped without advancing jj, so jj moves only on a hit.
                If GLB_GrpMsrItm(ii).ShingouNo = GLB_CngMsrItm(jj).ShingouNo Then
                    SetGrpMsrItmForDef(GLB_CngMsrItm(jj), GLB_GrpMsrItm(ii))
                    jj += 1
                End If
            Next
            GLB_CngVerFlg = True
        ElseIf GLB_CngVerFlg = True AndAlso Convertf = False Then
            ' The revert walks the same signal numbers in the same order as the conversion.
            For ii As Integer = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_CngMsrItmCount <= jj Then Exit For
                If GLB_GrpMsrItm(ii).ShingouNo = GLB_CngMsrItm(jj).ShingouNo Then
                    ' The revert copies GLB_DefMsrItm by the same index ii as GLB_GrpMsrItm, so
                    ' the two arrays must stay aligned slot for slot. Only the slots whose signal
                    ' numbers appear in GLB_CngMsrItm are restored.
                    SetGrpMsrItmForDef(GLB_DefMsrItm(ii), GLB_GrpMsrItm(ii))
                    jj += 1
                End If
            Next
            GLB_CngVerFlg = False
        End If
    End Sub
    ''' <summary>
    ''' Copies the definition fields only. Selected, Ch and the menu display arrays of the target
    ''' are left untouched, so user choices survive a conversion. ShortName is reset to the full
    ''' Name.
    ''' </summary>
    Public Sub SetGrpMsrItmForDef(ByRef FromDef As TypeDefMsrItm, ByRef ToUse As TypeGrpMsrItm)
        ' FromDef is ByRef but only read here.
        ToUse.ShingouNo = FromDef.ShingouNo                                 '信号番号
        ToUse.Name = FromDef.Name                                           '表示名
        ToUse.ShortName = FromDef.Name                                      '生成時にコピー
        ToUse.Unit = FromDef.Unit                                           '単位
        ToUse.ToolTip = FromDef.ToolTip                                     '説明
        ToUse.VisibleType = FromDef.VisibleType                             '表示／非表示設定文字列
        ToUse.ShingouSize = FromDef.ShingouSize
        ToUse.Syurui = FromDef.Syurui
        ToUse.TrgLevelKey = FromDef.TrgLevelKey
        ToUse.Scaling = FromDef.Scaling
        ToUse.Smoothing = FromDef.Smoothing
        ToUse.Filter = FromDef.Filter
        ToUse.AverageNum = FromDef.AverageNum
    End Sub

    ''' <summary>
    ''' Returns -1 when no entry matches DispDivision. The Short loop index limits the table to
    ''' 32768 entries.
    ''' </summary>
    Public Function GLB_GetScaleSelectionMaxDispOrder(ByVal DispDivision As String) As Integer
        ' Starting at -1 means an entry whose DispOrder is -1 never raises the result. Example:
        ' entries ("A", 2), ("A", 5) and ("B", 7) with DispDivision "A" return 5.
        Dim DispOrder As Integer = -1
        For ii As Short = 0 To GLB_ScaleSelectionCount - 1
            ' And evaluates both comparisons. Neither has side effects, so the outcome equals
            ' AndAlso.
            If GLB_ScaleSelection(ii).DispDivision = DispDivision And _
                GLB_ScaleSelection(ii).DispOrder > DispOrder Then
                DispOrder = GLB_ScaleSelection(ii).DispOrder
            End If
        Next
        Return DispOrder
    End Function

    ''' <summary>
    ''' The last match wins when several entries share a division and order. Returns -1 when there
    ''' is no match.
    ''' </summary>
    Public Function GLB_GetScaleSelectionHensuNo(ByVal DispDivision As String, ByVal DispOrder As Integer) As Integer
        Dim HensuNo As Integer = -1
        ' Example: entries ("A", 1, HensuNo 4) and ("A", 1, HensuNo 9) with ("A", 1) return 9,
        ' because the later match overwrites.
        For ii As Short = 0 To GLB_ScaleSelectionCount - 1
            If GLB_ScaleSelection(ii).DispDivision = DispDivision And _
                GLB_ScaleSelection(ii).DispOrder = DispOrder Then
                HensuNo = GLB_ScaleSelection(ii).HensuNo
            End If
        Next
        Return HensuNo
    End Function


    '拡張
    Public Function GLB_GetExtScaleSelectionMaxDispOrder(ByVal DispDivision As String) As Integer
        ' Same rule as the standard table: -1 when DispDivision is absent.
        Dim DispOrder As Integer = -1
        ' The loop index is a Short, as in the standard table, so the same entry limit applies.
        For ii As Short = 0 To GLB_ExtScaleSelectionCount - 1
            If GLB_ExtScaleSelection(ii).DispDivision = DispDivision And _
                GLB_ExtScaleSelection(ii).DispOrder > DispOrder Then
                DispOrder = GLB_ExtScaleSelection(ii).DispOrder
            End If
        Next
        Return DispOrder
    End Function

    '拡張
    Public Function GLB_GetExtScaleSelectionHensuNo(ByVal DispDivision As String, ByVal DispOrder As Integer) As Integer
        ' The last match wins, and -1 means no entry.
        Dim HensuNo As Integer = -1
        ' Example: no entry with both the division and the order returns -1.
        For ii As Short = 0 To GLB_ExtScaleSelectionCount - 1
            If GLB_ExtScaleSelection(ii).DispDivision = DispDivision And _
                GLB_ExtScaleSelection(ii).DispOrder = DispOrder Then
                HensuNo = GLB_ExtScaleSelection(ii).HensuNo
            End If
        Next
        Return HensuNo
    End Function

    ''' <summary>
    ''' A bi-axis amplifier is capped at 1073741823 (2^30 - 1). Every other amplifier type gets
    ''' Integer.MaxValue (2^31 - 1).
    ''' </summary>
    Public Function GLB_SelretiaGetLimitVel() As Integer
        Dim LimitVel As Integer
        ' Only the bi-axis type has its own case; every other value, including an unset one, takes
        ' the Case Else cap.
        Select Case GLB_AmpType
            Case ModAmpInfo.AmpTypeStatus.stsBiAxis
                LimitVel = 1073741823
            Case Else
                LimitVel = Integer.MaxValue
        End Select
        Return LimitVel
    End Function


    ''' <summary>
    ''' MSD_check runs on every call, even when fUseObjEGear is False. CalcEGear changes only when
    ''' the check passes and the receive returns True; in every other case the previous ratio stays
    ''' in place.
    ''' </summary>
    Public Sub GLB_SelretiaGetElectricGearInfo()
        ' sw_ret holds the check result until the flag test below.
        Dim sw_ret As Boolean
        Dim SerRetMsg As String = ""
        SerRetMsg = "通信エラー"
        sw_ret = msd_cmd.MSD_check(False, SerRetMsg)
        ' When fUseObjEGear is False, the check above has still run but the gear data is not read.
        If GLB_SelretiaDrvVelLimit.fUseObjEGear Then
            If sw_ret = True Then
                ' ToArray copies the list into a new array for the receive call. ParasEGear is
                ' Nothing until GLB_SelretiaVelLimit.Initialize has run, so Initialize must come
                ' before this call whenever fUseObjEGear is True.
                If MSDA_cmd.MSDA_RecvUserPara(GLB_SelretiaDrvVelLimit.ParasEGear.ToArray, True) = True Then
                    GLB_SelretiaDrvVelLimit.CalcEGear = GLB_SelretiaCalcEGearObj()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 whenever fUseObjEGear is False, so a 0 result cannot tell "not in use" from a real
    ''' zero ratio. It reads GLB_user_data row GLB_AmplifierLogic (34). The columns are 55,
    ''' GLB_AmplifierCount (56), 61, 62, 64 and 65, so a change to either constant moves the cells
    ''' read.
    ''' </summary>
    Public Function GLB_SelretiaCalcEGearObj() As Double
        If GLB_SelretiaDrvVelLimit.fUseObjEGear Then
            '// 電子ギヤ比計算群
            Dim GearNum As Double = GLB_user_data(GLB_AmplifierLogic, 55)
            Dim GearDenom As Double = GLB_user_data(GLB_AmplifierLogic, GLB_AmplifierCount)
            Dim InputNum As Double = GLB_user_data(GLB_AmplifierLogic, 61)
            Dim InputDenom As Double = GLB_user_data(GLB_AmplifierLogic, 62)
            Dim OutputNum As Double = GLB_user_data(GLB_AmplifierLogic, 64)
            Dim OutputDenom As Double = GLB_user_data(GLB_AmplifierLogic, 65)

            ' VB's ^ always returns Double, so 2 ^ 32 is exact, 4294967296, and cannot overflow
            ' Integer.
            Dim Shift32 As Double = 2 ^ 32
            If GearNum < 0 Then
                GearNum = Shift32 + GearNum
            End If
            If GearDenom < 0 Then
                GearDenom = Shift32 + GearDenom
            End If
            If InputNum < 0 Then
                InputNum = Shift32 + InputNum
            End If
            If InputDenom < 0 Then
                InputDenom = Shift32 + InputDenom
            End If
            If OutputNum < 0 Then
                OutputNum = Shift32 + OutputNum
            End If
            If OutputDenom < 0 Then
                OutputDenom = Shift32 + OutputDenom
            End If
            ' Stored values below zero are read back as unsigned 32-bit patterns by adding 2^32,
            ' so -1 becomes 4294967295. Example: gear 8388608/10000, input 2/1 and output 4/1 give
            ' 838.8608 × 2 / 4 = 419.4304. The division is in Double, so it never throws: a zero
            ' denominator gives Infinity and an all-zero pair gives NaN.
            Dim EGearRatio As Double = (GearNum / GearDenom) * (InputNum / InputDenom) / (OutputNum / OutputDenom)
            Return EGearRatio
        End If
        Return 0
    End Function

#Region "ごった煮出来るまでの保管場所"

    ''' <summary>
    ''' CreateSubKey opens the HKCU key and creates it if missing, so this must run before any
    ''' GLB_Set* routine. Those routines use OpenSubKey, which returns Nothing for a missing key.
    ''' </summary>
    Public Function GLB_CreateUICulture() As String
        Dim strUICulture As String = ""
        ' CreateSubKey both opens and creates, so this key is always non-Nothing here.
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_UICulture, ""))
        ' Only the four exact culture names are accepted, and the match is case-sensitive.
        ' Anything else is replaced and written back, so the next start reads a valid value.
        If strVal = "ja-JP" OrElse strVal = "en-US" OrElse strVal = "zh-CN" OrElse strVal = "ko-KR" Then
            strUICulture = strVal
        Else
            ' Name gives the language-region form, such as "ja-JP", which is the form the checks
            ' here compare.
            Dim DefaultCultureCode As String = System.Globalization.CultureInfo.CurrentCulture.Name
            If DefaultCultureCode = "ja-JP" OrElse DefaultCultureCode = "en-US" OrElse DefaultCultureCode = "zh-CN" OrElse DefaultCultureCode = "ko-KR" Then
                strUICulture = System.Globalization.CultureInfo.CurrentCulture.Name
            Else
                ' A system culture outside the four supported ones falls back to en-US.
                strUICulture = "en-US"
            End If
            RecentRegKey.SetValue(GLB_RegItem_UICulture, strUICulture)
        End If
        RecentRegKey.Close()
        Return strUICulture
    End Function

    ''' <summary>
    ''' The key must already exist, normally through GLB_CreateUICulture. Otherwise OpenSubKey gives
    ''' Nothing and SetValue throws. UICulture.en and any value outside the enum both store en-US.
    ''' </summary>
    Public Function GLB_SetUICulture(value As UICulture) As String
        ' Opened writable with True so SetValue can store the culture.
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strUICulture As String
        ' The match uses the enum value, so any number outside the four members falls to en-US.
        Select Case value
            Case UICulture.ja
                strUICulture = "ja-JP"
            Case UICulture.zh
                strUICulture = "zh-CN"
            Case UICulture.ko
                strUICulture = "ko-KR"
            Case Else
                strUICulture = "en-US"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_UICulture, strUICulture)
        RecentRegKey.Close()
        Return strUICulture
    End Function

    Public Enum DataAccessInstallCheck
        Ok = 0
        NotInstall = 1
        VersionError = 2
    End Enum
    ''' <summary>
    ''' A missing key returns NotInstall. A key whose FullInstallVer has fewer than four dotted
    ''' parts, or a non-numeric part, returns VersionError. The parts are compared left to right
    ''' against 2.50.0.0.
    ''' </summary>
    Public Function GLB_GetDataAccessInstallCheck() As DataAccessInstallCheck
        ' Starts at NotInstall, which is returned unchanged when the key is absent.
        Dim DataAccessInstallCheck_ As DataAccessInstallCheck
        DataAccessInstallCheck_ = DataAccessInstallCheck.NotInstall
        ' Opened read-only with False, since this check never writes.
        Dim RecentRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(GLB_RegKey_DataAccess, False)
        If Not RecentRegKey Is Nothing Then
            ' Split on an empty or missing value returns a one-element array. UBound is then 0, so
            ' the result is VersionError, not NotInstall.
            Dim vers As String() = Split(CStr(RecentRegKey.GetValue(GLB_RegItem_DataAccess_FullInstallVer, "")), ".")
            If Not IsArray(vers) Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf UBound(vers) < 3 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf Not IsNumeric(vers(0)) Or Not IsNumeric(vers(1)) Or Not IsNumeric(vers(2)) Or Not IsNumeric(vers(3)) Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf CInt(vers(0)) > 2 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.Ok
            ElseIf CInt(vers(0)) < 2 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf CInt(vers(1)) > GLB_DataAccess_Ver1 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.Ok
            ElseIf CInt(vers(1)) < GLB_DataAccess_Ver1 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf CInt(vers(2)) > GLB_DataAccess_Ver2 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.Ok
            ElseIf CInt(vers(2)) < GLB_DataAccess_Ver2 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            ElseIf CInt(vers(3)) >= GLB_DataAccess_Ver3 Then
                DataAccessInstallCheck_ = DataAccessInstallCheck.Ok
            Else
                DataAccessInstallCheck_ = DataAccessInstallCheck.VersionError
            End If
            RecentRegKey.Close()
        End If
        Return DataAccessInstallCheck_
    End Function

    ''' <summary>
    ''' Release values of 528040 or more mean .NET Framework 4.8 or later. A missing Release value
    ''' converts to 0 and gives False, as does a missing key.
    ''' </summary>
    Public ReadOnly Property GLB_GetDotNETFrameworkInstallCheck As Boolean
        Get
            Dim ret As Boolean = False
            ' Using disposes the key even if the conversion throws. The other registry routines
            ' here close their keys by hand.
            Using baseKey As RegistryKey = Registry.LocalMachine.OpenSubKey(GLB_RegKey_DotNETVer4, False)
                If baseKey IsNot Nothing Then
                    ' The value is read as an Object and turned into an Integer with CInt.
                    Dim release As Integer = CInt(baseKey.GetValue(GLB_RegItem_DotNETVer4_Release))
                    '' //バージョン4.8以上
                    If release >= GLB_DotNETVer4_8_Release_Val Then
                        ret = True
                    End If
                End If
            End Using
            Return ret
        End Get
    End Property

    ''' <summary>
    ''' Only the exact strings "True" and "False" are kept. Any other text, including "true", is
    ''' reset to "False" and written back. The result is a string, not a Boolean.
    ''' </summary>
    Public Function GLB_CreateNoDspWelcome() As String
        Dim strNoDspWelcome As String = ""
        ' CreateSubKey creates the key if needed.
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_NoDspWelcome, ""))
        If strVal = "True" OrElse strVal = "False" Then
            strNoDspWelcome = strVal
        Else
            ' CStr(False) gives "False", the same text the Set function writes.
            strNoDspWelcome = CStr(False)
            RecentRegKey.SetValue(GLB_RegItem_NoDspWelcome, strNoDspWelcome)
        End If
        RecentRegKey.Close()
        Return strNoDspWelcome
    End Function


    ''' <summary>
    ''' Needs the key created beforehand, for example by GLB_CreateNoDspWelcome, because OpenSubKey
    ''' returns Nothing when it is missing.
    ''' </summary>
    Public Function GLB_SetNoDspWelcome(value As Boolean) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strNoDspWelcome As String
        ' Select Case on a Boolean: True writes "True" and every other case "False".
        Select Case value
            Case True
                strNoDspWelcome = "True"
            Case Else
                strNoDspWelcome = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_NoDspWelcome, strNoDspWelcome)
        RecentRegKey.Close()
        Return strNoDspWelcome
    End Function

    ''' <summary>
    ''' Same rule as the welcome flag: exact "True" or "False" is kept; anything else becomes
    ''' "False" and is stored.
    ''' </summary>
    Public Function GLB_CreateDspDecimal() As String
        Dim strDspDecimal As String = ""
        ' CreateSubKey creates the key if needed, like the other GLB_Create* routines.
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_DspDecimal, ""))
        If strVal = "True" OrElse strVal = "False" Then
            strDspDecimal = strVal
        Else
            strDspDecimal = CStr(False)
            RecentRegKey.SetValue(GLB_RegItem_DspDecimal, strDspDecimal)
        End If
        RecentRegKey.Close()
        Return strDspDecimal
    End Function


    ''' <summary>
    ''' Needs the key to exist already. The stored text is always "True" or "False".
    ''' </summary>
    Public Function GLB_SetDspDecimal(value As Boolean) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strDspDecimal As String
        Select Case value
            Case True
                strDspDecimal = "True"
            Case Else
                strDspDecimal = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_DspDecimal, strDspDecimal)
        RecentRegKey.Close()
        Return strDspDecimal
    End Function

    ''' <summary>
    ''' Unlike the other flags, this uses Boolean.TryParse, so "true", "FALSE" and padded text are
    ''' accepted. The default on failure is True, not False. The result also goes straight into
    ''' GLB_SeriesAutoSet.
    ''' </summary>
    Public Function GLB_CreateSeriesAutoSet() As Boolean
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_SeriesAutoSet, ""))
        ' TryParse puts False into GLB_SeriesAutoSet when it fails, and the next line then
        ' overwrites that with True.
        If Not Boolean.TryParse(strVal, GLB_SeriesAutoSet) Then
            GLB_SeriesAutoSet = True
            strVal = "True"
            RecentRegKey.SetValue(GLB_RegItem_SeriesAutoSet, strVal)
        End If
        RecentRegKey.Close()
        Return GLB_SeriesAutoSet
    End Function

    ''' <summary>
    ''' GLB_SeriesAutoSet is updated before the registry is written. If the key is missing, the
    ''' global still changes before SetValue throws.
    ''' </summary>
    Public Function GLB_SetSeriesAutoSet(value As Boolean) As String
        GLB_SeriesAutoSet = value
        ' Opened writable; a missing key gives Nothing here.
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strSeriesAutoSet As String
        Select Case value
            Case True
                strSeriesAutoSet = "True"
            Case Else
                strSeriesAutoSet = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_SeriesAutoSet, strSeriesAutoSet)
        RecentRegKey.Close()
        Return strSeriesAutoSet
    End Function

    ''' <summary>
    ''' The value "2" (UseWifi in EnumComEnable) is read back as 1, and the registry entry is not
    ''' rewritten. Any other unreadable value falls back to the current GLB_ComEnable. That value is
    ''' written as is, so a stored "2" can appear again.
    ''' </summary>
    Public Function GLB_CreateComEnable() As Integer
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_UsbEnable, ""))
        Dim intVal As Integer
        ' The match is on exact text, so " 1" or "01" fall to Case Else.
        Select Case strVal
            Case "1", "0"
                ' TryParse always succeeds here because strVal is "1" or "0"; it only converts the
                ' text.
                Integer.TryParse(strVal, intVal)
            Case "2"
                Integer.TryParse("1", intVal)
            Case Else
                ' intVal takes the enum's number. Example: an empty entry with GLB_ComEnable at
                ' UseUsb stores and returns 1.
                intVal = GLB_ComEnable
                strVal = intVal.ToString
                RecentRegKey.SetValue(GLB_RegItem_UsbEnable, strVal)
        End Select
        RecentRegKey.Close()
        Return intVal
    End Function


    ''' <summary>
    ''' Only 0 is stored as "0". Every other value, including 2 for Wifi, is stored as "1".
    ''' </summary>
    Public Function GLB_SetComEnable(value As Integer) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strUsbEnable As String
        ' Example: 0 stores "0", while 1 and 2 both store "1".
        Select Case value
            Case 0
                strUsbEnable = CStr(0)
            Case Else
                strUsbEnable = CStr(1)
        End Select
        RecentRegKey.SetValue(GLB_RegItem_UsbEnable, strUsbEnable)
        RecentRegKey.Close()
        Return strUsbEnable
    End Function
    ''' <summary>
    ''' A stored integer is clamped to 1..100 for the return value only. The registry keeps the
    ''' out-of-range text. Example: "250" returns 100, and "0" or "-3" return 1.
    ''' </summary>
    Public Function GLB_CreateNumOfRetry() As Integer
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim intVal As Integer
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_NumOfRetry, ""))
        If Integer.TryParse(strVal, intVal) Then
            Select Case intVal
                Case Is > GLB_NumOfRetry_Max
                    intVal = GLB_NumOfRetry_Max
                Case Is < 1
                    intVal = 1
            End Select
        Else
            ' A missing or non-numeric entry falls back to com.GLB_NumOfRetry. That value is
            ' written and returned without the 1..100 clamp.
            intVal = com.GLB_NumOfRetry
            strVal = intVal.ToString
            RecentRegKey.SetValue(GLB_RegItem_NumOfRetry, strVal)
        End If
        RecentRegKey.Close()
        Return intVal
    End Function

    ''' <summary>
    ''' Clamps before storing, so the registry never receives a value outside 1..100 from here. The
    ''' returned string is exactly what was written.
    ''' </summary>
    Public Function GLB_SetNumOfRetry(value As Integer) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strVal As String
        ' Example: 0 stores "1", 250 stores "100", and 7 stores "7".
        Select Case value
            Case Is > GLB_NumOfRetry_Max
                strVal = GLB_NumOfRetry_Max.ToString
            Case Is < 1
                strVal = 1.ToString
            Case Else
                strVal = value.ToString
        End Select
        RecentRegKey.SetValue(GLB_RegItem_NumOfRetry, strVal)
        RecentRegKey.Close()
        Return strVal
    End Function

    ''' <summary>
    ''' Exact "True" or "False" is kept; anything else becomes "False" and is written back.
    ''' </summary>
    Public Function GLB_CreateToClipBoard() As String
        Dim strNoDspWelcome As String = ""
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strVal As String = CStr(RecentRegKey.GetValue(GLB_RegItem_ToClipBoard, ""))
        If strVal = "True" OrElse strVal = "False" Then
            strNoDspWelcome = strVal
        Else
            strNoDspWelcome = CStr(False)
            RecentRegKey.SetValue(GLB_RegItem_ToClipBoard, strNoDspWelcome)
        End If
        RecentRegKey.Close()
        Return strNoDspWelcome
    End Function


    ''' <summary>
    ''' Needs the key to exist. Writes only "True" or "False".
    ''' </summary>
    Public Function GLB_SetToClipBoard(value As Boolean) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strNoDspWelcome As String
        Select Case value
            Case True
                strNoDspWelcome = "True"
            Case Else
                strNoDspWelcome = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_ToClipBoard, strNoDspWelcome)
        RecentRegKey.Close()
        Return strNoDspWelcome
    End Function

    ''' <summary>
    ''' The empty Then branch keeps a valid stored value unchanged. Only other text is replaced by
    ''' "False".
    ''' </summary>
    Public Function Get_CreateDefInstalled() As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strDefInstalled As String = CStr(RecentRegKey.GetValue(GLB_RegItem_DefInstalled, ""))
        ' The Then branch is empty, so a valid text is returned exactly as read.
        If strDefInstalled = "True" OrElse strDefInstalled = "False" Then

        Else
            strDefInstalled = CStr(False)
            RecentRegKey.SetValue(GLB_RegItem_DefInstalled, strDefInstalled)
        End If
        RecentRegKey.Close()
        Return strDefInstalled
    End Function

    '' 取得するときはレジストリの値をそのまま読み込む仕様
    Public Function Get_SetDefInstalled(value As Boolean) As String
        ' Needs the key to exist already; the stored text is always "True" or "False".
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strDefInstalled As String
        Select Case value
            Case True
                strDefInstalled = "True"
            Case Else
                strDefInstalled = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_DefInstalled, strDefInstalled)
        RecentRegKey.Close()
        Return strDefInstalled
    End Function
    ''' <summary>
    ''' A valid "True" or "False" is returned as stored. Anything else becomes "False" and is
    ''' written.
    ''' </summary>
    Public Function GLB_CreateNoDspPINCode() As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.CreateSubKey(GLB_RegKey_PanaTermForA5)
        Dim strNoDspPINCode As String = CStr(RecentRegKey.GetValue(GLB_RegItem_NoDspPINCode, ""))
        ' The Then branch is empty, so a valid text is returned exactly as read.
        If strNoDspPINCode = "True" OrElse strNoDspPINCode = "False" Then

        Else
            strNoDspPINCode = CStr(False)
            RecentRegKey.SetValue(GLB_RegItem_NoDspPINCode, strNoDspPINCode)
        End If
        RecentRegKey.Close()
        Return strNoDspPINCode
    End Function

    ''' <summary>
    ''' Only -1 stores "True". That is the VB integer value of True, so a caller passing CInt(True)
    ''' sets the flag, while 1 stores "False".
    ''' </summary>
    Public Function GLB_SetNoDspPINCode(value As Integer) As String
        Dim RecentRegKey As RegistryKey = Registry.CurrentUser.OpenSubKey(GLB_RegKey_PanaTermForA5, True)
        Dim strNoDspPINCode As String
        ' Example: -1 stores "True", and 0 or 1 store "False".
        Select Case value
            Case -1
                strNoDspPINCode = "True"
            Case Else
                strNoDspPINCode = "False"
        End Select
        RecentRegKey.SetValue(GLB_RegItem_NoDspPINCode, strNoDspPINCode)
        RecentRegKey.Close()
        Return strNoDspPINCode
    End Function

#End Region

#Region "データファイル参照パス取得 GET＆SET(INIファイル or ユーザー)"

#Region "Def"
    ''' <summary>
    ''' Members after AlarmMessage take the values 1..18 in order, so inserting a member renumbers
    ''' every member after it.
    ''' </summary>
    Public Enum DefFilePrm
        AlarmMessage = 0
        FRTuning
        TrialRun
        WaveFormGraphic
        TroubleShooting
        PinAssign
        ParameterMessage
        ParameterValue
        ParameterTree
        Encoder
        AutoGainTuning
        SetupWizard
        ObjectMonitor
        FitGain2
        BlockOperation
        SignMonitor
        RtexMonitor
        SafetyInfo
        MotorAutoSetup
    End Enum

    '======================================================================================
    ' 機能      : 指定した定義ファイル
    ' 返り値    : 成功　String 失敗　Null
    Public Function GLB_GetDefFilePath(ByRef prm As DefFilePrm, Optional ByVal addExtension As Boolean = False) As String
        'アラーム初期化
        Dim tmpPath As String = ""
        ' Encoder paths carry no series folder. Every other kind is placed under GLB_SeriesMei.
        ' The result is always a string, never Nothing. A kind with no file name yields just the
        ' folder prefix.
        Select Case prm
            Case DefFilePrm.Encoder

                ' Example: with a language text of "en\" and addExtension True, Encoder gives
                ' "en\Encoder.XLS", and AlarmMessage under series "S1" gives
                ' "S1\en\AlarmMessage.XLS".
                tmpPath = GLB15.rm.GetString("defFileLanguage").ToString & Glb0.GLB_GetDefFileName(prm, addExtension)
            Case Else
                '' //取得するDEFファイルのパス指定
                tmpPath = Glb0.GLB_SeriesMei & "\" & GLB15.rm.GetString("defFileLanguage").ToString & Glb0.GLB_GetDefFileName(prm, addExtension)
        End Select
        Return tmpPath

    End Function

    '''<summary>リソース版への再取得</summary>
    Public Function GLB_ReGetDefFilePath(ByRef FName As String) As Boolean
        ' FName is rewritten in place and keeps the last path tried, even when the result is
        ' False. Each Replace changes every occurrence of the language segment in the path, not
        ' only the folder part.
        Dim ret As Boolean = True

        ' Fallback order by culture. en-US tries only the Japanese folder. ja-JP tries only the
        ' English folder. Any other culture tries English first, then Japanese. True means a file
        ' exists at the returned path.
        If GLB15.culture.Name <> "en-US" Then
            ' Example: with culture zh-CN and a language text of "zh\", "S1\zh\A.XLS" becomes
            ' "S1\en\A.XLS", then "S1\ja\A.XLS" if the English file is absent.
            FName = FName.Replace(GLB15.rm.GetString("defFileLanguage"), Glb0.defLanguage_EN)
            If Not My.Computer.FileSystem.FileExists(FName) Then
                If GLB15.culture.Name <> "ja-JP" Then
                    FName = FName.Replace(Glb0.defLanguage_EN, Glb0.defLanguage_JP)
                    If Not My.Computer.FileSystem.FileExists(FName) Then ret = False
                Else
                    ret = False
                End If
            End If
        Else
            ' The culture is en-US here, so the only fallback is the Japanese folder.
            FName = FName.Replace(GLB15.rm.GetString("defFileLanguage"), Glb0.defLanguage_JP)
            If Not My.Computer.FileSystem.FileExists(FName) Then ret = False
        End If


        ' Returns the result of the last existence test.
        Return ret
    End Function

    '======================================================================================
    ' 機能      : 指定したdef/infoファイルのファイル名の参照.ファイル名取得
    ' 返り値    : 成功　String
    Public Function GLB_GetDefFileName(ByRef prm As DefFilePrm, Optional ByVal addExtension As Boolean = False) As String
        ' Most file names equal the enum name, except FRTuning, which maps to "FftTuning". A value
        ' outside the enum returns "". ".XLS" is added only when addExtension is True.
        Dim tmpPath As String = ""
        Select Case prm
            Case DefFilePrm.AlarmMessage
                ' IIf evaluates both string arguments and returns an Object, which & turns back
                ' into text.
                tmpPath = "AlarmMessage" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.FRTuning '            FRTuning
                tmpPath = "FftTuning" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.TrialRun '            TrialRun
                tmpPath = "TrialRun" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.WaveFormGraphic '            WaveFormGraphic
                tmpPath = "WaveFormGraphic" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.TroubleShooting '            TroubleShooting
                tmpPath = "TroubleShooting" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.PinAssign ' PinAssign
                tmpPath = "PinAssign" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.ParameterMessage '            ParameterMessage
                tmpPath = "ParameterMessage" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.ParameterValue '            ParameterValue
                tmpPath = "ParameterValue" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.ParameterTree '            ParameterTree
                tmpPath = "ParameterTree" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.Encoder '            Encoder
                tmpPath = "Encoder" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.AutoGainTuning '            AutoGainTuning
                tmpPath = "AutoGainTuning" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.SetupWizard '            SetupWizard
                tmpPath = "SetupWizard" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.ObjectMonitor
                tmpPath = "ObjectMonitor" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.FitGain2
                tmpPath = "FitGain2" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.BlockOperation
                tmpPath = "BlockOperation" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.SignMonitor
                tmpPath = "SignMonitor" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.RtexMonitor
                tmpPath = "RtexMonitor" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.SafetyInfo
                tmpPath = "SafetyInfo" & (IIf(addExtension, ".XLS", ""))
            Case DefFilePrm.MotorAutoSetup
                tmpPath = "MotorAutoSetup" & (IIf(addExtension, ".XLS", ""))
        End Select
        Return tmpPath

    End Function

#End Region

#Region "Info"
    Public Enum InfoFile
        ''' <summary>
        ''' Welcom is 0 and FitGain is 6.
        ''' </summary>
        Welcom = 0
        Alarm
        TroubleShooting
        PinAssign
        AutoGainTuning
        Monitor
        FitGain
    End Enum

    '======================================================================================
    ' 機能      : 指定したinfoファイルのファイルパスの参照.ファイル最励でみ取得
    ' 返り値    : 成功　String
    Public Function GLB_GetInfoFilePath(ByRef info As InfoFile, Optional ByVal addExtension As Boolean = False) As String
        ' Unlike the def files, every info file is looked up under the series folder.
        Return GLB_SeriesMei & "\" & GLB15.rm.GetString("defFileLanguage").ToString & Glb0.GLB_GetInfoFileName(info, addExtension)
    End Function

    '======================================================================================
    ' 機能      : 指定したinfoファイルのファイル名の参照.ファイル名取得
    ' 返り値    : 成功　String
    Public Function GLB_GetInfoFileName(ByRef info As InfoFile, Optional ByVal addExtension As Boolean = False) As String
        ' A value outside the enum returns "". ".PDF" is added only when addExtension is True.
        Dim tmppath As String = ""
        Select Case info
            Case InfoFile.Welcom
                '' //取得するDEFファイルのパス指定
                If Glb0.GLB_ComEnable = EnumComEnable.UseUsb Then
                    tmppath = "Welcom" & (IIf(addExtension, ".PDF", ""))
                Else
                    tmppath = "Welcome(RS232)" & (IIf(addExtension, ".PDF", ""))
                End If
            Case InfoFile.Alarm
                tmppath = "infoAlarm" & (IIf(addExtension, ".PDF", ""))
            Case InfoFile.TroubleShooting
                tmppath = "infoTroubleShooting" & (IIf(addExtension, ".PDF", ""))
            Case InfoFile.PinAssign
                tmppath = "infoPinAssign" & (IIf(addExtension, ".PDF", ""))
            Case InfoFile.AutoGainTuning
                tmppath = "infoAutoTuning" & (IIf(addExtension, ".PDF", ""))
            Case InfoFile.Monitor
                tmppath = "infoMonitor" & (IIf(addExtension, ".PDF", ""))
            Case InfoFile.FitGain
                tmppath = "infoFitGain" & (IIf(addExtension, ".PDF", ""))
        End Select
        Return tmppath

    End Function


#End Region

    ''' <summary>
    ''' Returns the first existing file in four tries. First the series folder under the per-user
    ''' data path, with and then without the language segment. Then the shared img folder under the
    ''' application path, in the same order. Returns "" when none exists.
    ''' </summary>
    Public Function GLB_GetImgFilePath(ByRef FName As String) As String
        'return: "" = FILE nON
        Dim rFilePath As String
        Dim AppDef As String
        Dim sFile As String

        '機種オリジナルフォルダに設定について事前確認
        Dim tmpPath1 As String = GLB_RC_defFilePath & GLB_SeriesMei & "\"
        ' The first two tries use the per-user data path with the series folder.
        AppDef = uty.UTY_AppDataFullPath(tmpPath1)
        sFile = AppDef & GLB15.rm.GetString("defFileLanguage").ToString & FName
        If My.Computer.FileSystem.FileExists(sFile) Then
            rFilePath = sFile
        Else
            sFile = AppDef & FName
            If My.Computer.FileSystem.FileExists(sFile) Then
                rFilePath = sFile
            Else
                '共通フォルダに設定について事前確認
                tmpPath1 = GLB_RC_imgFilePath
                ' The last two tries use the application path with the shared img folder, with no
                ' series folder.
                AppDef = uty.UTY_AppFullPath(tmpPath1)
                sFile = AppDef & GLB15.rm.GetString("defFileLanguage").ToString & FName
                If My.Computer.FileSystem.FileExists(sFile) Then
                    rFilePath = sFile
                Else
                    sFile = AppDef & FName
                    If My.Computer.FileSystem.FileExists(sFile) Then
                        rFilePath = sFile
                    Else
                        rFilePath = ""
                    End If
                End If
            End If
        End If
        Return rFilePath
    End Function

#End Region

#Region "汎用関数"

    ''' <summary>ファイル名の末尾チェック</summary>
    ''' <param name="FName">処理対象</param>
    ''' <param name="Extension">対象拡張子(.無し)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GLB_CheckExtension(ByVal FName As String, _
                                       ByVal Extension As String, _
                                       Optional ByVal ChkWithA6 As Boolean = False) As Boolean
        ' The last four characters must equal Extension plus the version digit, so Extension must
        ' be three characters long. Example: "Axis1.prm5" with Extension "prm" is True.
        ' "Axis1.prm6" is True only when ChkWithA6 is set.
        Dim ret As Boolean = False
        ' Example: "Axis1.prm5" with Extension "prm" passes here.
        If Right(FName, 4) = Extension & Glb0.GLB_ExtensionVersion Then
            ret = True
        ElseIf ChkWithA6 Then
            If Right(FName, 4) = Extension & Glb0.GLB_ExtensionVersionA6 Then ret = True
        End If
        Return ret
    End Function

    ''' <summary>
    ''' When com.PTM is 0, the no-driver mask is returned whatever the connection type. notuse and
    ''' any unknown type return 0, which leaves every FNC_* bit clear.
    ''' </summary>
    Public Function GLB_GetFuncActive() As Integer
        ' A PTM of 0 takes precedence over the connection type.
        If com.PTM = 0 Then
            Return GLB_FncActiveNoDriver
        End If
        ' Example: with com.PTM non-zero and GLB_CommType useusb, the USB mask is returned, and
        ' And with FNC_PARA (4) tests that one function.
        Select Case GLB_CommType
            Case EnumCommType.use232
                Return GLB_FncActive232Driver
            Case EnumCommType.use485
                Return GLB_FncActive485Driver
            Case EnumCommType.useusb
                Return GLB_FncActiveUsbDriver
            Case EnumCommType.usewifi
                Return GLB_FncActiveWifiDriver
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Same selection rule as GLB_GetFuncActive. notuse and unknown types return 0, so every
    ''' function reads as hidden.
    ''' </summary>
    Public Function GLB_GetFuncVisible() As Integer
        ' A PTM of 0 takes precedence here too.
        If com.PTM = 0 Then
            Return GLB_FncVisibleNoDriver
        End If
        Select Case GLB_CommType
            Case EnumCommType.use232
                Return GLB_FncVisible232Driver
            Case EnumCommType.use485
                Return GLB_FncVisible485Driver
            Case EnumCommType.useusb
                Return GLB_FncVisibleUsbDriver
            Case EnumCommType.usewifi
                Return GLB_FncVisibleWifiDriver
        End Select
        Return 0
    End Function


    ''' <summary>
    ''' DoEvents processes pending window messages inside the caller. Other event handlers,
    ''' including a second click on the same control, can therefore run before the caller continues.
    ''' </summary>
    Public Sub GLB_SelretiaDoEvents()
        Application.DoEvents()
    End Sub

#Region "起動時刻付加ミューテックス生成"

    ' Mutex:         Automatically changes with the startup clock.
    Public Function GLB_MakeMutexName(ByVal MutexName As String) As String
        ' Appending GLB_KidouTime gives each run its own mutex name, so it must be set before the
        ' first mutex is made. Two calls with different start times never share a mutex.
        Return MutexName + GLB_KidouTime
    End Function

#End Region


    ''' <summary>
    ''' Measures the trimmed text in the shared label Panaterm.lblMesText rather than in the target
    ''' label. That label is left holding the last measured text.
    ''' </summary>
    Public Sub DisplayAbbreviatedString(ctlDispMsg As System.Windows.Forms.Label, Optional ctlToolTip As System.Windows.Forms.ToolTip = Nothing, Optional defToolTip As String = "")
        ' The measuring label is shared, so two calls at once would overwrite each other's text.
        Dim MesSize As Label = Panaterm.lblMesText
        Try
            Dim FullText As String = ctlDispMsg.Text.Trim
            With MesSize
                .Text = FullText
                ' The comparison relies on the measuring label's Width following its text.
                If .Width > ctlDispMsg.Width Then
                    ' Example: if "ABCDEFG" is too wide but "ABCD..." fits, ii goes 6, 5, 4 and
                    ' the label shows "ABCD...".
                    Dim ii As Integer = FullText.Length
                    ' The text is shortened one character at a time until the measured string plus
                    ' "..." is no wider than the target label. If even "..." alone is too wide,
                    ' Substring is called with a negative length. The Catch below then leaves the
                    ' label text unchanged.
                    While .Width > ctlDispMsg.Width
                        ii -= 1
                        .Text = FullText.Substring(0, ii) & "..."
                    End While
                    ' This writes the last measured text, the first one that fits.
                    ctlDispMsg.Text = FullText.Substring(0, ii) & "..."
                    ' The full text goes into the tooltip only when the text was shortened, and
                    ' only when it differs from the current tip, which avoids needless resets.
                    If ctlToolTip IsNot Nothing AndAlso ctlToolTip.GetToolTip(ctlDispMsg) <> FullText Then
                        ctlToolTip.SetToolTip(ctlDispMsg, FullText)
                    End If
                End If
            End With
            ' Only a shortened text is written back trimmed. Text that already fits keeps its
            ' original leading and trailing spaces.
            If ctlToolTip IsNot Nothing Then
                ' The default tooltip comes back only when the text fits and does not end with
                ' "...". A message that itself ends with "..." keeps whatever tip it had.
                If String.IsNullOrEmpty(ctlDispMsg.Text) Or (MesSize.Width <= ctlDispMsg.Width AndAlso Not (ctlDispMsg.Text.EndsWith("..."))) Then
                    ' The default tip is written only when it differs from the current one, which
                    ' avoids needless resets.
                    If ctlToolTip.GetToolTip(ctlDispMsg) <> defToolTip Then
                        ctlToolTip.SetToolTip(ctlDispMsg, defToolTip)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
#End Region


End Module
End Namespace
