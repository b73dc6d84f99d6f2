Imports System.ComponentModel
Imports System.Threading
Namespace Project1
Friend Class FrmBlockMonitor
#Region "定数定義(データグリッドビュー関連)"
    ''' <summary>
    ''' 5 * 47 = 235. Divided by the row height of 20, this gives the 10 placeholder rows used by
    ''' the DI, LI and LO grids.
    ''' </summary>
    Const m_BaseHeight As Integer = 5 * 47 'ベースのデータグリッドビューの高さ
    ''' <summary>
    ''' Each pin grid builder uses this value twice. It is the divisor that turns a grid height into
    ''' a placeholder row count, and it is the height given to the column header row once real pins
    ''' are laid out. Changing it changes both. For example, 25 would give 235 \ 25 = 9, less one,
    ''' so the DI grid would get 8 placeholder rows instead of 10.
    ''' </summary>
    Const m_RowsHeight As Integer = 20  'データグリッドビューの行の高さ
    ''' <summary>
    ''' Each grid builder adds this to the summed widths of its visible columns, so every pin grid
    ''' is 22 pixels wider than its columns. The extra width is added even when all rows fit and no
    ''' scroll bar appears.
    ''' </summary>
    Const m_ScrollWidth As Integer = 22 '縦スクロールバーの幅
    Const m_ScrollHeight As Integer = 16    '横スクロールバーの高さ
    Const m_AmpRowsHeight As Integer = 20  'データグリッドビューの行の高さ(アンプ情報)用
    Const m_PinRowsHeight As Integer = 30  'データグリッドビューの行の高さ(パラメータ情報)用
    Const m_BasePinHeight As Integer = 97  'ベースのデータグリッドビューの高さ(パラメータ情報)用
    Const m_MotorHeight As Integer = 108  'モード情報の高さ
    ''' <summary>
    ''' Only the DO grid uses this height; the DI, LI and LO grids take m_BaseHeight. The DO grid
    ''' also copies the DI grid's Top, so the two start level, but the DO grid is shorter and gets 7
    ''' placeholder rows instead of 10.
    ''' </summary>
    Const m_DOHeight As Integer = 171  'モード情報の高さ
    'ログファイル(拡張子なし)
    Const m_LogFileIndex As String = "PinLog"
    'モニタデータ表示用ファイル(拡張子なし)
    Const m_MonFileIndex As String = "MonData"
    '外部信号データ用ファイル(拡張子なし)
    Const m_PinFileIndex As String = "PinData"
    ''' <summary>
    ''' Pins whose CommunicationKind equals this text are the ones GetAmpData decodes and
    ''' GetGridDIDataObject collects, from both the CN5 and the CN8 assignment tables. m_ExpCode1
    ''' plays the same part for DO pins in GetAmpData and GetGridDODataObject.
    ''' </summary>
    Const m_InpCode1 As String = "DI"
    Const m_InpCode2 As String = "PI"
    Const m_InpCode3 As String = "AI"
    Const m_ExpCode1 As String = "DO"
    Const m_ExpCode2 As String = "PO"
    Const m_ExpCode3 As String = "AO"
    ''' <summary>
    ''' Load fills this from resources. GetAmpData uses it as the name for any sign that has no
    ''' entry in GLB_PinNameSelection. It is Nothing until Load has set it, so GetAmpData depends on
    ''' Load having run that step first.
    ''' </summary>
    Private m_NotDefined As String  '信号割付でピン定義の生成を行って設定されていない場合
    '定義しているピンのテーブル名称
    Const m_NameSelection As String = "PIN NAME SELECTION"
    Const m_DoSelection As String = "PIN DO SELECTION"
    Const m_DiException As String = "PIN DI EXCEPTION"
    Const m_DiSelection As String = "PIN DI SELECTION"
    Const m_Assign As String = "CN5 PIN ASSIGN"
    ''' <summary>
    ''' The LI and LO codes select entries from both GLB_LogicalSignal and GLB_ExtSignal. Logical
    ''' and extension signals therefore share one kind code and are told apart only by the table
    ''' they are read from.
    ''' </summary>
    Const m_InpCode4 As String = "LI"
    Const m_ExpCode4 As String = "LO"
    Const m_CN8_Assign As String = "CN8 PIN ASSIGN"
    Const m_Logical As String = "LOGICAL SIGNAL"
    '外部信号(CN8拡張)
    Const m_ExtLogical As String = "EXT SIGNAL"
    '(アンプ情報)用
    Const m_ScaleSelection As String = "SCALE SELECTION"
    Const m_MonitorSelection As String = "MONITOR SELECTION"
    Const m_PosInException As String = "POS IN EXCEPTION"
    Const m_PosInLogicException As String = "POS IN LOGIC EXCEPTION"
    Const m_PosOutException As String = "POS OUT EXCEPTION"
    Const m_PinInfomation As String = "PIN INFOMATION"
    '(データグリドビュー関連)
    Const m_BaseDateCount As Integer = 13  '初期表示時ダミーデータ-作成個数
    Const m_AssignDateCount As Integer = 13  'ピン割付データービット数
    '(DI、DO選択定義関連)
    Const m_DiSelectionDateCount As Integer = 4  'データー断面数
    Const m_DiExceptionDateCount As Integer = 2  'データー断面数
    Const m_DoSelectionDateCount As Integer = 4  'データー断面数
    Const m_NameSelectionDateCount As Integer = 2  'データー断面数
    Const m_MonitorSelectionDateCount As Integer = 5  'データー断面数
#End Region
#Region "変数定義"
    Dim fOnline As Boolean  'Connect状態判定
    ''' <summary>
    ''' While this is True, the grid builders skip both the placeholder reset and the column layout,
    ''' and only adjust the row count. Load sets it back to False before the first GetGrid calls, so
    ''' the full layout runs at load and again on every mode change seen by the timer.
    ''' </summary>
    Dim LoadFlg As Boolean
    Dim StopFlg As Boolean  'Stop Flg, Access with this flag if LOOP occurs with DoEvents
    ''' <summary>
    ''' Block numbers below this value are decoded with GLB_BlockOpeCommand and the rest with
    ''' GLB_ProgramableCommand. It stays 0 unless InitBlockData finds a condition that matches the
    ''' current program and block parameter values.
    ''' </summary>
    Dim Count_BCE As Integer = 0
    Dim Count_PCE As Integer = 0
    ''' <summary>
    ''' InitDispSignals fills this once during Load, and no method in this form changes it
    ''' afterwards. Every grid builder and every DataSet method checks it first, so a group whose
    ''' flag is False leaves its grid untouched at load and on every tick.
    ''' </summary>
    Dim P_DispSig As DispSig
    ''' <summary>
    ''' Holds the "PA" entries of GLB_GP_Para in their original order, two per block. It stays
    ''' Nothing when there are none, and DispDgvEditList then leaves the block grid without a row.
    ''' </summary>
    Dim GridDataBCE() As GridData
    ''' <summary>
    ''' Selects which pair of GridDataBCE entries DispDgvEditList shows. Compared with Count_BCE, it
    ''' also selects the command table ExchgToBlockSetting uses. It starts at 0, so the first two
    ''' "PA" entries form the shown block unless it is given another value.
    ''' </summary>
    Dim P_blockno As Integer = 0
    ''' <summary>
    ''' P_Value_C and P_Value_D are the command and data words handed to ExchgToBlockSetting and
    ''' stored in the hidden value columns. Both start at 0, so the block row shows the not-set text
    ''' unless a command code of 0 decodes fully.
    ''' </summary>
    Dim P_Value_C As Integer = 0
    Dim P_Value_D As Integer = 0
    ''' <summary>
    ''' g_Mode is Shared, so it keeps its value across instances of this form. The grids built at
    ''' load use that value, and the first tick rebuilds them if the drive reports a different mode.
    ''' </summary>
    Public Shared g_Mode As Integer
#End Region
#Region "列挙体定義(データグリッドビュー関連)"
    ''' <summary>
    ''' The order matches entries 0 to 3 of GLB_BlockMoniSelection and the fields of DispSig.
    ''' </summary>
    Private Enum Sigs
        pinLIO
        pinD5IO
        pinD8IO
        pinEXIO
    End Enum
    ''' <summary>
    ''' The values are the column indexes of dgvBlockAct, so changing the order moves data into
    ''' other columns.
    ''' </summary>
    Private Enum ColItem
        RowNo       '0
        Settings    '1
        ''' <summary>
        ''' Assort_C to Index_C describe the first of the block's two GridDataBCE entries, and
        ''' Assort_D to Index_D describe the second. All eight are hidden, so the only text the user
        ''' sees is RowNo and the decoded Settings string.
        ''' </summary>
        Assort_C    '2
        No_C        '3
        Value_C     '4
        Index_C     '5
        Assort_D    '6
        No_D        '7
        Value_D     '8
        Index_D     '9
    End Enum
    'データグリッド　DateColumnSize
    Private Enum dvgInpData_Size
        ''' <summary>
        ''' min is the MinimumWidth every pin grid column gets. The other members are pixel widths
        ''' for named columns. Each builder adds up the widths of its visible columns and then adds
        ''' m_ScrollWidth. For the LI grid that is 90 + 35 + 170 + 22 = 317 pixels.
        ''' </summary>
        min = 5
        '[入力情報用]
        'DI
        PinNoDI = 35
        PinSingDI = 90
        PinNameDI = 170
        ConnectorDI = 70
        'AI
        PinNoAI = 35
        PinSingAI = 70
        PinNameAI = 164
        AmpValueAI = 55
        AmpUnitAI = 50
        'PI
        AmpCountPI = 135
        AmpValuePI = 75
        AmpUnitPI = 50
        '[出力情報用]
        'DO
        PinChkDO = 25
        PinNoDO = 35
        PinSingDO = 90
        PinNameDO = 170
        ConnectorDO = 70
        'PO
        AmpCountDO = 135
        AmpValueDO = 75
        AmpUnitDO = 59
        'AO
        AmpCountETC = 75
        AmpValueETC = 50
        AmpUnitETC = 143
        '[モーター情報用]
        'MO
        MoniTorStem = 135
        MoniTorValue = 75
        MoniTorUnit = 50
        '[１桁で更新かける]
        PinSing = 100
        PinValue = 57
        '[論理出力信号]
        'LI
        PinNoLI = 35
        PinSingLI = 90
        PinNameLI = 170
        'LO
        PinNoLO = 35
        PinSingLO = 90
        PinNameLO = 170
    End Enum
#End Region
#Region "構造体定義(データグリッドビュー関連)"
    ''' <summary>
    ''' The DI and DO builders run when either pinD5IO or pinD8IO is set, and the LI and LO builders
    ''' run when either pinLIO or pinExIO is set. Within those grids, the CN5/CN8 flags and the
    ''' logical/extension flags decide which source tables contribute rows.
    ''' </summary>
    Private Structure DispSig
        Public pinLIO As Boolean
        Public pinD5IO As Boolean
        Public pinD8IO As Boolean
        Public pinExIO As Boolean
        Public Sub Initialize()
            pinLIO = False
            pinD5IO = False
            pinD8IO = False
            pinExIO = False
        End Sub
    End Structure
    ''' <summary>
    ''' A copy of one "PA" entry from GLB_GP_Para. DispDgvEditList puts only assortment, no and
    ''' Index into the block grid. The other fields are carried along but not read by any method in
    ''' this form.
    ''' </summary>
    Private Structure GridData
        Dim main_index As String
        Dim sub_index As String
        Dim assortment As String
        Dim no As String
        Dim Name As String
        Dim max_data As Integer
        Dim min_data As Integer
        Dim Value As String
        Dim eep As Integer
        Dim Type As String
        Dim Attrib As Short
        Dim Unit As String
        Dim Kind As String
        Dim Index As Integer
    End Structure
    ''' <summary>
    ''' Initialize sets PinNo to -1. The builders treat a first entry with PinNo below 0 as an empty
    ''' list.
    ''' </summary>
    Private Structure GridPara
        Public PinNo As Integer
        Public DispPinNo As String
        Public NoSetFlg As Boolean
        Public CommunicationKind As String
        Public Irrever As Boolean
        Public SetPinNo As Integer
        Public DispSetPinNo As String
        Public Point As Integer
        ''' <summary>
        ''' Position, Speed, Toruku and FullColse hold the sign, name and value used for g_Mode 0,
        ''' 1, 2 and any other value, in that order. The grid builders choose one of the four per
        ''' row each time they rebuild.
        ''' </summary>
        Public Position As Glb0.PinNameSelection
        Public Speed As Glb0.PinNameSelection
        Public Toruku As Glb0.PinNameSelection
        Public FullColse As Glb0.PinNameSelection
        ''' <summary>
        ''' Set to CN5 for pins copied from GLB_PinAssign and to CN8 for pins copied from
        ''' GLB_CN8_PinAssign. The logical and extension lists never set it, so their entries keep
        ''' None from Initialize.
        ''' </summary>
        Public AssignConnector As AssignConnector
        ''' <summary>
        ''' Each builder calls this on an entry just before copying into it, so any field the source
        ''' does not supply keeps the values set here. The logical and extension copies never set
        ''' DispPinNo or DispSetPinNo, so those stay empty.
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
            AssignConnector = AssignConnector.None
        End Sub
    End Structure

    ''' <summary>
    ''' The values are the connector numbers themselves. They are written into the grid as the text
    ''' "5" or "8" and compared as such.
    ''' </summary>
    Private Enum AssignConnector
        None = 0
        CN5 = 5
        CN8 = 8
    End Enum

#End Region
#Region "列挙体定義(パラメータ定義情報(入力、出力)関連)"
    'データグリッドビュー(パラメータ定義情報)の列挙体
    Private m_ItemFont As Font
    Private m_ItemFont2 As Font
    Private m_ItemFont3 As Font
    Private m_HeaderFont As Font
    ''' <summary>
    ''' m_DefaultCellStyle and m_ColumnHeadersStyle are the styles the pin grid builders assign
    ''' during layout. The variants ending in 2 are built the same way but use m_ItemFont2 for their
    ''' cells.
    ''' </summary>
    Private m_DefaultCellStyle As DataGridViewCellStyle
    Private m_DefaultCellStyle2 As DataGridViewCellStyle
    Private m_ColumnHeadersStyle As DataGridViewCellStyle
    Private m_ColumnHeadersStyle2 As DataGridViewCellStyle
    ''' <summary>
    ''' A sign cell gets m_CellStyle_Red when its monitor bit is 1 and m_CellStyle_Rose when it is
    ''' 0. The DataSet methods switch between these two objects on every tick, so the colour follows
    ''' the latest reading from the drive.
    ''' </summary>
    Private m_CellStyle_Rose As DataGridViewCellStyle
    Private m_CellStyle_Red As DataGridViewCellStyle
    Private m_CellStyle_Control As DataGridViewCellStyle
    ''' <summary>
    ''' Assigned to dgvBlockAct's column headers during layout. Each pin grid also gets it in place
    ''' of m_ColumnHeadersStyle once its rows have been written. Its selection colours match its
    ''' normal colours.
    ''' </summary>
    Private ColumnHeaderDefaultCellStyle As DataGridViewCellStyle
    Private m_ForeColor_Blue As Color = Color.Blue
    Private m_ForeColor_Red As Color = Color.OrangeRed
    Private m_ForeColor_Window As Color = SystemColors.Window

    ''' <summary>
    ''' The matching DataObject method rebuilds each array on every full rebuild, that is at load
    ''' and whenever g_Mode changes. Entry order is row order: the builders write entry n into row
    ''' n, and the DataSet methods colour rows by the same position.
    ''' </summary>
    Private GridDataDI() As GridPara
    Private GridDataDO() As GridPara
    Private GridDataAI() As GridPara
    Private GridDataLI() As GridPara
    Private GridDataLO() As GridPara
    ''' <summary>
    ''' The extension lists fill the rows that follow the logical rows in the LI and LO grids. Row
    ''' GridDataLI.Length + n shows GridDataEI entry n, and row GridDataLO.Length + n shows
    ''' GridDataEO entry n.
    ''' </summary>
    Private GridDataEI() As GridPara
    Private GridDataEO() As GridPara
    Private m_EditingControl As DataGridViewTextBoxEditingControl
    '(パラメータ定義情報)
#End Region
#Region "定数定義(パラメータ定義情報(入力、出力)関連)"
    ''' <summary>
    ''' The width in bits of each block word. Field positions in ExchgToBlockSetting are counted
    ''' down from this.
    ''' </summary>
    Const BIT_MAX As Integer = 32
#End Region
    ''' <summary>
    ''' Creates the shared cell and header styles from the fonts set in Load. The local colour
    ''' variables hide the class fields of the same name, so this method takes every colour from its
    ''' own locals.
    ''' </summary>
    Private Sub SetCellColorFormat()
        Dim m_ForeColor_Rose As Color = Color.MistyRose
        Dim m_ForeColor_Orange As Color = Color.OrangeRed
        Dim m_ForeColor_Window As Color = SystemColors.Window
        Dim m_ForeColor_Control As Color = SystemColors.Control
        Dim m_ForeColor_Black As Color = Color.Black
        Dim m_ForeColor_ControlText As Color = SystemColors.ControlText
        Dim m_ForeColor_WindowText As Color = SystemColors.WindowText
        ' The selection colours equal the plain window and text colours, so selecting a cell in a
        ' pin grid does not highlight it.
        m_DefaultCellStyle = New DataGridViewCellStyle
        m_DefaultCellStyle.Font = Me.m_ItemFont
        m_DefaultCellStyle.SelectionBackColor = m_ForeColor_Window
        m_DefaultCellStyle.SelectionForeColor = m_ForeColor_ControlText
        '小さい文字サイズ用
        m_DefaultCellStyle2 = New DataGridViewCellStyle
        m_DefaultCellStyle2.Font = Me.m_ItemFont2
        m_DefaultCellStyle2.SelectionBackColor = m_ForeColor_Window
        m_DefaultCellStyle2.SelectionForeColor = m_ForeColor_ControlText
        ' WrapMode True lets header text that is wider than its column break onto further lines
        ' instead of being cut off at the column edge.
        m_ColumnHeadersStyle = New DataGridViewCellStyle
        m_ColumnHeadersStyle.Font = Me.m_HeaderFont
        m_ColumnHeadersStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        m_ColumnHeadersStyle.WrapMode = DataGridViewTriState.True
        'マウスクリック時の背景色を変更しないように設定
        m_ColumnHeadersStyle.BackColor = m_ForeColor_Control
        m_ColumnHeadersStyle.ForeColor = m_ForeColor_WindowText
        '小さい文字用
        m_ColumnHeadersStyle2 = New DataGridViewCellStyle
        m_ColumnHeadersStyle2.Font = Me.m_HeaderFont
        m_ColumnHeadersStyle2.Alignment = DataGridViewContentAlignment.MiddleCenter
        m_ColumnHeadersStyle2.WrapMode = DataGridViewTriState.True
        'マウスクリック時の背景色を変更しないように設定
        m_ColumnHeadersStyle2.BackColor = m_ForeColor_Control
        m_ColumnHeadersStyle2.ForeColor = m_ForeColor_WindowText
        'GridData的な
        m_CellStyle_Rose = New DataGridViewCellStyle
        ' The selection colours equal the normal colours, so a selected row keeps showing the
        ' pin's on/off colour.
        m_CellStyle_Rose.BackColor = m_ForeColor_Rose
        m_CellStyle_Rose.ForeColor = m_ForeColor_Black
        m_CellStyle_Rose.SelectionBackColor = m_ForeColor_Rose
        m_CellStyle_Rose.SelectionForeColor = m_ForeColor_Black

        m_CellStyle_Red = New DataGridViewCellStyle
        m_CellStyle_Red.BackColor = m_ForeColor_Orange
        m_CellStyle_Red.ForeColor = m_ForeColor_Black
        m_CellStyle_Red.SelectionBackColor = m_ForeColor_Orange
        m_CellStyle_Red.SelectionForeColor = m_ForeColor_Black

        m_CellStyle_Control = New DataGridViewCellStyle
        m_CellStyle_Control.BackColor = m_ForeColor_Control
        m_CellStyle_Control.ForeColor = m_ForeColor_ControlText
        m_CellStyle_Control.SelectionBackColor = m_ForeColor_Control
        m_CellStyle_Control.SelectionForeColor = m_ForeColor_ControlText
        'クリック時の設定
        ColumnHeaderDefaultCellStyle = New DataGridViewCellStyle
        ColumnHeaderDefaultCellStyle.BackColor = SystemColors.Control
        ColumnHeaderDefaultCellStyle.ForeColor = SystemColors.ControlText
        ColumnHeaderDefaultCellStyle.SelectionBackColor = SystemColors.Control
        ColumnHeaderDefaultCellStyle.SelectionForeColor = SystemColors.ControlText
        ColumnHeaderDefaultCellStyle.Font = Me.m_HeaderFont
    End Sub
    ''' <summary>
    ''' m_SettingStyle goes to the Settings column of dgvBlockAct and m_NoStyle to every other
    ''' column. The Settings text is left-aligned, while RowNo and the hidden columns are centred.
    ''' </summary>
    Private m_SettingStyle As DataGridViewCellStyle
    Private m_NoStyle As DataGridViewCellStyle
    ''' <summary>
    ''' Both styles use white selection colours, so selecting the block row does not change how it
    ''' looks.
    ''' </summary>
    Private Sub InitControl()
        Dim m_ForeColor_Black As Color = Color.Black
        Dim m_ForeColor_Window As Color = Color.White

        m_SettingStyle = New DataGridViewCellStyle
        m_SettingStyle.SelectionBackColor = m_ForeColor_Window
        m_SettingStyle.SelectionForeColor = m_ForeColor_Black
        m_SettingStyle.BackColor = m_ForeColor_Window
        m_SettingStyle.ForeColor = m_ForeColor_Black
        m_SettingStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        m_NoStyle = New DataGridViewCellStyle
        m_NoStyle.SelectionBackColor = m_ForeColor_Window
        m_NoStyle.SelectionForeColor = m_ForeColor_Black
        m_NoStyle.BackColor = m_ForeColor_Window
        m_NoStyle.ForeColor = m_ForeColor_Black
        m_NoStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub
    ''' <summary>
    ''' The constructor makes the form an MDI child and shows the parent form, so both have happened
    ''' before Load runs.
    ''' </summary>
    Public Sub New()
        '
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        '
        InitializeComponent()
        MdiParent = Panaterm
        Panaterm.Show()
    End Sub
    ''' <summary>
    ''' The menus and timer are held off until every grid has been filled once. This keeps a tick or
    ''' a menu action from running against half-built lists.
    ''' </summary>
    Private Sub FrmBlockEditor_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' LoadFlg and StopFlg are raised together but cleared at different points: LoadFlg just
        ' before the grids are built, StopFlg only after the timer has been switched back on. The
        ' main menu and tool strip stay disabled for that whole span.
        LoadFlg = True
        StopFlg = True
        Panaterm.MainMenu1.Enabled = False
        Panaterm.ToolStrip1.Enabled = False
        TimGetDate.Enabled = False

        '　画面位置の移動
        StartPosition = FormStartPosition.Manual
        ' Location takes effect only because StartPosition is Manual, so the form always opens at
        ' the top-left corner of its parent's client area.
        Location = New Point(0, 0)

        Icon = CType(rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        m_NotDefined = rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString
        ' The fonts are created before SetCellColorFormat, because the cell and header styles take
        ' them by reference.
        m_ItemFont = New Font(AppFonts.MonitorFont(Nothing).Name, AppFonts.MonitorFont(Nothing).Size, FontStyle.Regular, GraphicsUnit.Point, 128)
        m_ItemFont2 = New Font(AppFonts.MonitorFont2(Nothing).Name, AppFonts.MonitorFont2(Nothing).Size, FontStyle.Regular, GraphicsUnit.Point, 128)
        m_ItemFont3 = New Font(AppFonts.MonitorFont3(Nothing).Name, AppFonts.MonitorFont3(Nothing).Size, FontStyle.Regular, GraphicsUnit.Point, 128)
        'ヘルプファイルを設定（「PANATERM.hhindex」に記載されたファイル（言語の数だけ存在（明示的に指定）））
        'ヘルプファイルパス作成
        Dim HelpPath As String
        ' The help path joins a language prefix from resources with a fixed file name under the
        ' help folder. Help is switched on only if that exact file exists. Otherwise HelpNamespace
        ' is cleared and F1 brings up nothing for this form.
        HelpPath = uty.UTY_AppFullPath("help\" & rm.GetString("defFileLanguage") & "BlockMonitor.pdf")
        If System.IO.File.Exists(HelpPath) Then
            '   ヘルプファイルが存在する場合
            HelpProvider1.HelpNamespace = HelpPath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            '   ヘルプファイルが存在しない場合
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        ' The styles must exist before InitBlockAct, which assigns m_NoStyle, m_SettingStyle and
        ' ColumnHeaderDefaultCellStyle to its columns.
        InitControl()
        SetCellColorFormat()
        '   画面表示状態関連関連設定(ok)
        If com.PTM <> 0 Then
            'オンライン状態
            fOnline = True
        Else
            'オフライン状態
            fOnline = False
        End If
        ' P_DispSig must be set before any GetGrid call, since each one checks these flags to
        ' decide whether to build its grid.
        InitDispSignals()
        'ブロックデータ設定(ok)
        InitBlockData()
        ' This must run after InitBlockData, because it fills the row from GridDataBCE and decodes
        ' it using Count_BCE.
        InitBlockAct()
        'データグリッドビューのポイント変換表示(ok)
        LoadFlg = False
        ' GetAmpData fills the signs, names and values in GLB_PinAssign that the DI/DO grid
        ' builders copy, so it must run first.
        GetAmpData()
        ' Each builder is called with True, which lays out its grid, fills it and colours it. A
        ' builder whose group is switched off in P_DispSig returns False at once without touching
        ' its grid.
        GetGridDIData(True)
        GetGridDOData(True)
        GetGridLIData(True)
        GetGridLOData(True)
        ' The timer starts only after the block row and all four grids exist, because each tick
        ' recolours rows by index and redraws the block row.
        TimGetDate.Enabled = True
        StopFlg = False
        Panaterm.MainMenu1.Enabled = True
        Panaterm.ToolStrip1.Enabled = True
        ' Disposing MenuScreen takes the item out of this form's File menu once loading is done.
        MenuScreen.Dispose()
    End Sub
    ''' <summary>
    ''' Entries 0 to 3 of GLB_BlockMoniSelection switch on logical, CN5, CN8 and extension signals,
    ''' in that order. When any entry is active, the list must have at least four entries.
    ''' </summary>
    Private Sub InitDispSignals()
        Dim i As Integer
        Dim Count As Integer = 0
        ' P_DispSig is cleared before the entries are read, so a group stays off unless its
        ' entry's Active value is exactly 1.
        P_DispSig.Initialize()

        For i = 0 To Glb0.GLB_BlockMoniSelection.Count - 1
            ' The Active values are summed only to find out whether any entry is non-zero. A value
            ' other than 0 or 1 adds to the sum but does not set its flag below.
            Count += Glb0.GLB_BlockMoniSelection(i).Active
        Next
        ' With nothing active, both tab controls are removed and every grid builder skips its
        ' work, because all flags stay False.
        If (Glb0.GLB_BlockMoniSelection.Count = 0 Or Count = 0) Then
            '全表示なし
            Me.pnlInp.Controls.Remove(tcInpData)
            Me.pnlExp.Controls.Remove(tcExpData)
        Else
            If Glb0.GLB_BlockMoniSelection(0).Active = 1 Then
                P_DispSig.pinLIO = True
            End If
            If Glb0.GLB_BlockMoniSelection(1).Active = 1 Then
                P_DispSig.pinD5IO = True
            End If
            If Glb0.GLB_BlockMoniSelection(2).Active = 1 Then
                P_DispSig.pinD8IO = True
            End If
            If Glb0.GLB_BlockMoniSelection(3).Active = 1 Then
                P_DispSig.pinExIO = True
            End If
            ' The logical tabs are dropped when neither logical nor extension signals are shown.
            If (Glb0.GLB_BlockMoniSelection(0).Active = 0) AndAlso (Glb0.GLB_BlockMoniSelection(3).Active = 0) Then
                Me.tcInpData.TabPages.Remove(TabPage2)
                Me.tcExpData.TabPages.Remove(TabPage6)
            End If
            ' The DI/DO tabs are dropped when neither CN5 nor CN8 pins are shown.
            If (Glb0.GLB_BlockMoniSelection(1).Active = 0) AndAlso (Glb0.GLB_BlockMoniSelection(2).Active = 0) Then
                Me.tcInpData.TabPages.Remove(TabPage1)
                Me.tcExpData.TabPages.Remove(TabPage5)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Finds the step counts for the current block/program setting and collects every "PA"
    ''' parameter, in order, into GridDataBCE.
    ''' </summary>
    Private Sub InitBlockData()
        Dim cnt As Integer
        Dim p As Integer = 0
        Dim prog As Integer
        Dim b_block As Integer
        With Glb0.GLB_BlockOpeParameter(0)
            ' b_block and prog are the current values of the two parameters named, by assortment
            ' and number, in entries 0 and 1 of GLB_BlockOpeParameter. Both entries must exist for
            ' this lookup.
            b_block = GLB_user_data(.Assort, .No)
        End With
        With Glb0.GLB_BlockOpeParameter(1)
            prog = GLB_user_data(.Assort, .No)
        End With
        For cnt = 0 To Glb0.GLB_BlockOpeCondition.Count - 1
            With Glb0.GLB_BlockOpeCondition(cnt)
                ' The first condition whose program and block values both match the current
                ' parameters gives Count_BCE and Count_PCE. If none matches, both stay 0.
                If (.value_prog = prog) Then
                    If (.value_block = b_block) Then
                        Count_BCE = .step_block
                        Count_PCE = .step_prog
                        Exit For
                    End If
                End If
            End With
        Next
        '=============================================================================
        For cnt = 0 To GLB_GP_ParaCount - 1
            Select Case GLB_GP_Para(cnt).kind
                Case "PA"
                    ' Each block takes two consecutive entries: the command word at 2n and the
                    ' data word at 2n+1. The order of the "PA" entries in GLB_GP_Para decides
                    ' which entries belong to which block.
                    ReDim Preserve GridDataBCE(p)
                    With GridDataBCE(p)
                        .main_index = GLB_GP_Para(cnt).MainIndex
                        .sub_index = GLB_GP_Para(cnt).SubIndex
                        .assortment = GLB_GP_Para(cnt).Assort
                        .no = GLB_GP_Para(cnt).No
                        .Name = GLB_GP_Para(cnt).Name
                        .Value = GLB_GP_Para(cnt).Value
                        .Type = GLB_GP_Para(cnt).Type
                        .Unit = GLB_GP_Para(cnt).Unit
                        .Attrib = CShort(GLB_GP_Para(cnt).Attrib)
                        .min_data = GLB_GP_Para(cnt).Min
                        .max_data = GLB_GP_Para(cnt).Max
                        .eep = GLB_GP_Para(cnt).Eep
                        ' Index is the position in GLB_GP_Para, not the position in GridDataBCE.
                        ' DispDgvEditList writes it into the hidden index columns, so the row can
                        ' be traced back to the full parameter table.
                        .Index = cnt
                        .Kind = GLB_GP_Para(cnt).kind
                    End With
                    p += 1
            End Select
        Next


    End Sub
    ''' <summary>
    ''' Lays out dgvBlockAct's ten columns and then fills its single row through DispDgvEditList, so
    ''' the first decoded Settings text is in place as soon as Load finishes.
    ''' </summary>
    Private Sub InitBlockAct()
        With Me.dgvBlockAct
            '列ヘッダーのスタイル設定
            .ColumnHeadersDefaultCellStyle = Me.ColumnHeaderDefaultCellStyle
            .DefaultCellStyle.WrapMode = DataGridViewTriState.False
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
            ' The ten columns follow the ColItem order. Only RowNo and Settings are shown, and the
            ' rest keep the assortment, number, value and index of the two words.
            .ColumnCount = 10
            ' The row count is cleared here. DispDgvEditList sets it back to 1 only when
            ' GridDataBCE has entries, so with no "PA" entries the grid shows headers only.
            .RowCount = 0
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' The \ operator is integer division, and it is applied after the multiplication, so a
            ' 700-pixel grid gives 3500 \ 100 = 35. The row header is hidden on the next line, so
            ' this width shows only if the header is made visible again.
            .RowHeadersWidth = .Width * 5 \ 100
            .RowHeadersVisible = False

            .Columns.Item(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Columns 1, 4, 5, 8 and 9 all get the same Name, and so do columns 2 and 6 and
            ' columns 3 and 7. Code therefore addresses these columns by ColItem index rather than
            ' by name.
            .Columns.Item(0).Name = rm.GetString("FrmGadj_dvgParam_1_No")
            .Columns.Item(0).Width = 50
            ' DefaultCellStyle is assigned after Alignment, so the alignment in effect is the one
            ' in m_NoStyle, or in m_SettingStyle for the Settings column.
            .Columns(0).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(1).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            ' Settings gets a 645-pixel width and minimum. With AutoSizeMode set to DisplayedCells
            ' further down, it can widen for long decoded text but never shrinks below 645.
            .Columns.Item(1).Width = 645
            .Columns.Item(1).MinimumWidth = 645
            .Columns(1).DefaultCellStyle = Me.m_SettingStyle
            .Columns.Item(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(2).Name = rm.GetString("FrmPara_FrmPara_AssortmentHeader")
            .Columns.Item(2).Visible = False
            .Columns(2).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(3).Name = rm.GetString("FrmPara_FrmPara_NoHeader")
            .Columns.Item(3).Width = 10
            .Columns.Item(3).Visible = False
            .Columns(3).DefaultCellStyle = Me.m_NoStyle

            .Columns.Item(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(4).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(4).Width = 10
            .Columns.Item(4).Visible = False
            .Columns(4).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(5).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(5).Width = 10
            .Columns.Item(5).Visible = False
            .Columns(5).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(6).Name = rm.GetString("FrmPara_FrmPara_AssortmentHeader")
            .Columns.Item(6).Width = 10
            .Columns.Item(6).Visible = False
            .Columns(6).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(7).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(7).Name = rm.GetString("FrmPara_FrmPara_NoHeader")
            .Columns.Item(7).Width = 10
            .Columns.Item(7).Visible = False
            .Columns(7).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(8).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(8).Width = 10
            .Columns.Item(8).Visible = False
            .Columns(8).DefaultCellStyle = Me.m_NoStyle
            .Columns.Item(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns.Item(9).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns.Item(9).Width = 10
            .Columns.Item(9).Visible = False
            .Columns(9).DefaultCellStyle = Me.m_NoStyle
            ' Sorting is turned off for every column, so a header click cannot reorder the block
            ' row.
            .Columns(ColItem.RowNo).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Settings).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Assort_C).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.No_C).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Value_C).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Index_C).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Assort_D).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.No_D).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Value_D).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Index_D).SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            ' RowNo and the hidden columns are fixed in width, while Settings sizes itself from
            ' its displayed cells.
            .Columns(ColItem.RowNo).Resizable = DataGridViewTriState.False
            .Columns(ColItem.Settings).AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells
            .Columns(ColItem.Assort_C).Resizable = DataGridViewTriState.False
            .Columns(ColItem.No_C).Resizable = DataGridViewTriState.False
            .Columns(ColItem.Value_C).Resizable = DataGridViewTriState.False
            .Columns(ColItem.Index_C).Resizable = DataGridViewTriState.False
            .Columns(ColItem.Assort_D).Resizable = DataGridViewTriState.False
            .Columns(ColItem.No_D).Resizable = DataGridViewTriState.False
            .Columns(ColItem.Value_D).Resizable = DataGridViewTriState.False
            ' Full-row selection with MultiSelect off allows at most one selected row, which here
            ' is the block row itself.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            DispDgvEditList()
        End With
    End Sub
    ''' <summary>
    ''' Rewrites the single block row from P_blockno, GridDataBCE and the two word values. It runs
    ''' once from InitBlockAct and again at the end of each successful tick, so Settings is decoded
    ''' afresh every time.
    ''' </summary>
    Private Sub DispDgvEditList()
        With Me.dgvBlockAct
            ' SuspendLayout and ResumeLayout bracket the cell writes, so the grid's layout is held
            ' back while all ten cells change.
            .SuspendLayout()

            If Not GridDataBCE Is Nothing Then
                If GridDataBCE.Length > 0 Then
                    .RowCount = 1
                    ' RowNo shows P_blockno unchanged, so the first block appears as 0.
                    .Rows(0).Cells(ColItem.RowNo).Value = P_blockno
                    ' Block n reads entries 2n and 2n+1, so block 3 uses entries 6 and 7.
                    ' GridDataBCE must hold at least 2 * P_blockno + 2 entries.
                    .Rows(0).Cells(ColItem.Assort_C).Value = GridDataBCE(P_blockno * 2).assortment
                    .Rows(0).Cells(ColItem.No_C).Value = GridDataBCE(P_blockno * 2).no
                    .Rows(0).Cells(ColItem.Value_C).Value = P_Value_C
                    .Rows(0).Cells(ColItem.Index_C).Value = GridDataBCE(P_blockno * 2).Index
                    .Rows(0).Cells(ColItem.Assort_D).Value = GridDataBCE(P_blockno * 2 + 1).assortment
                    .Rows(0).Cells(ColItem.No_D).Value = GridDataBCE(P_blockno * 2 + 1).no
                    .Rows(0).Cells(ColItem.Value_D).Value = P_Value_D
                    .Rows(0).Cells(ColItem.Index_D).Value = GridDataBCE(P_blockno * 2 + 1).Index

                    ' Settings is written last, from the same two values just stored in the hidden
                    ' value columns, so the visible text always matches those cells.
                    .Rows(0).Cells(ColItem.Settings).Value = ExchgToBlockSetting(P_Value_C, P_Value_D)

                End If
            End If
            .ResumeLayout()
        End With
    End Sub
    ''' <summary>
    ''' Turns one block's command word (Value_C) and data word (Value_D) into text of the form
    ''' "command name, field:value, field:value". The command code sits in the top bits of Value_C.
    ''' The operand fields follow it from the top down and run on into Value_D once the 32 bits of
    ''' Value_C are used up.
    ''' </summary>
    Private Function ExchgToBlockSetting(ByVal Value_C As Integer, ByVal Value_D As Integer) As String
        Dim result As String = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotDefinedError")
        Dim assort_index As Integer
        Dim cmd_index As Integer
        Dim oc_index As Integer
        ' cmd_no stays -1 unless a table entry's code matches. The check after the search uses
        ' that -1 to stop decoding.
        Dim cmd_no As Integer = -1
        Dim cmd_strings As String = ""
        Dim oc_strings As String = ""
        ' value, max and min are Long, so a full 32-bit field and the sign-extended negatives from
        ' CalcSignedBitHigh both fit.
        Dim value As Long
        Dim max As Long
        Dim min As Long
        ' size_sum first takes the command code's own width, so the first operand field is read
        ' from the bits just below the code.
        Dim size_sum As Integer = 0
        Try

            ' A block whose two words are both zero is reported as not set. Decoding still goes
            ' on, and it overwrites this text only if a command code of 0 matches and every field
            ' decodes.
            If Value_C = 0 AndAlso Value_D = 0 Then
                result = rm.GetString("FrmBlockEditor_FrmBlockEditor_NotSet")
            End If

            Dim commands() As Glb0.BlockOpeCommand
            ' Blocks numbered below Count_BCE are decoded with the block command table and all
            ' later ones with the programmable command table. If no matching condition was found
            ' at load, Count_BCE is 0, so every block uses the programmable table.
            If (P_blockno < Count_BCE) Then
                commands = GLB_BlockOpeCommand
            Else
                commands = GLB_ProgramableCommand
            End If
            ' The search walks the whole table in order. Codes of different widths can match the
            ' same Value_C, so table order decides which command wins.
            For assort_index = 0 To commands.Length - 1
                With commands(assort_index)
                    ' The command code is the top .size bits of Value_C, masked after the shift.
                    ' For example, with .size = 8 and Value_C = &H12345678, the shift right by 24
                    ' gives &H12, and that must equal .code. The first table entry that matches
                    ' wins.
                    If CInt((Value_C >> (BIT_MAX - .size)) And CLng(2 ^ .size - 1)) = .code Then
                        size_sum += .size
                        ' cmd_no is later used as an index into the same table, so each entry's
                        ' .no has to equal its own position in commands().
                        cmd_no = .no
                        Exit For
                    End If
                End With
            Next

            '命令判断により信号定義の定義が必要
            If cmd_no < 0 Then
                ' With no matching command code the result stays the not-defined error text, or
                ' the not-set text when both words are zero.
                Exit Try
            End If
            ' commands(cmd_no) relies on .no being the entry's index. If the two disagree, the
            ' wrong command's name and fields are decoded.
            cmd_strings = commands(cmd_no).name & ", "
            Dim len As Integer = commands(cmd_no).count - 1
            ' count is the number of operand fields for the command. The loop reads input(0) to
            ' input(count - 1), so each command's input array must hold at least count entries.
            For cmd_index = 0 To commands(cmd_no).count - 1

                With commands(cmd_no).input(cmd_index)
                    '最大最小情報を取得
                    max = Long.Parse(GLB_OperationCombo(.Index).max)
                    min = Long.Parse(GLB_OperationCombo(.Index).min)
                    ' size_sum is the count of bits used so far, counted from the top of Value_C.
                    ' Each field's position is derived from it, so the fields must be visited in
                    ' table order.
                    size_sum += .bitsize
                    ' For a 12-bit field, bit_fmt is &HFFF (4095) and bit_high is &H800 (2048),
                    ' which is the field's own top bit.
                    Dim bit_fmt As Long = CLng((2 ^ .bitsize) - 1)
                    Dim bit_high As Long = CLng(2 ^ (.bitsize - 1))
                    Dim minus_fig As Boolean = (min < 0)
                    ' Once size_sum passes 32, the field is read from Value_D, counted from its
                    ' top. For example, with a 4-bit command and fields of 12, 16 and 8 bits, the
                    ' running sums are 16, 32 and 40. The first two fields come from Value_C with
                    ' shifts of 16 and 0, and the third comes from Value_D shifted right by 32 - 8
                    ' = 24, which is its top byte.
                    If size_sum > BIT_MAX Then
                        value = (Value_D >> (BIT_MAX - (size_sum - BIT_MAX))) And bit_fmt
                        ' Sign extension applies only when the field's minimum is negative and the
                        ' field's own top bit is set. Fields that cannot go negative keep their
                        ' raw unsigned value.
                        If minus_fig AndAlso ((value And bit_high) <> 0) Then
                            value = CalcSignedBitHigh(.bitsize) Or value
                        End If
                    Else
                        ' Value_C is an Integer, so >> is an arithmetic shift and copies the sign
                        ' bit into the top when Value_C is negative. The And with bit_fmt removes
                        ' those copied bits, and the same holds for Value_D in the branch above.
                        value = (Value_C >> (BIT_MAX - size_sum)) And bit_fmt
                        ' For a 12-bit field with a negative minimum, raw &HFFF has bit_high set,
                        ' so CalcSignedBitHigh(12) is OR-ed in and the value becomes -1. Raw &H7FF
                        ' has bit_high clear and stays 2047.
                        If minus_fig AndAlso ((value And bit_high) <> 0) Then
                            value = CalcSignedBitHigh(.bitsize) Or value
                        End If
                    End If
                    ' Out-of-range values are clamped to the limits from GLB_OperationCombo, so
                    ' the text shows the nearest limit rather than the raw bits.
                    If value > max Then
                        ' For example, an 8-bit SPIN field with a max of 100 that holds 200 is
                        ' shown as 100.
                        value = max
                    ElseIf value < min Then
                        value = min
                    End If
                    ' A field whose kind is neither "COMBO" nor "SPIN" adds nothing to the text,
                    ' because oc_strings is still empty when it is appended. Decoding then goes on
                    ' with the next field.
                    Select Case GLB_OperationCombo(.Index).kind
                        Case "COMBO"
                            ' A COMBO field is shown by the name of the entry whose number equals
                            ' the decoded value.
                            For oc_index = 0 To GLB_OperationCombo(.Index).input.Length - 1
                                If value = Long.Parse(GLB_OperationCombo(.Index).input(oc_index).No) Then
                                    ' The loop stops at the first entry whose No equals the value,
                                    ' so when a combo list repeats a number, the first entry's
                                    ' name is shown.
                                    oc_strings = .Name & ":" & GLB_OperationCombo(.Index).input(oc_index).Name & ", "
                                    Exit For
                                End If
                            Next
                            ' A COMBO value with no matching entry ends the decoding. The result
                            ' then keeps its earlier text and none of the partly built string is
                            ' shown.
                            If oc_strings = "" Then Exit Try
                        ' A SPIN field is shown as its name, a colon and the decimal value after
                        ' sign extension and clamping.
                        Case "SPIN"
                            oc_strings = .Name & ":" & CStr(value) & ", "
                    End Select
                    cmd_strings &= oc_strings
                    ' oc_strings is cleared after each field, so the empty check in the COMBO case
                    ' sees only what that field produced.
                    oc_strings = ""
                End With
            Next
            ' The string is built with ", " after every part. This strips the last separator so
            ' the text ends on the final field.
            result = cmd_strings.TrimEnd(","c, " "c)
        Catch ex As Exception
            ' Any exception in the decode ends here, such as an index past the end of a table or a
            ' parse failure. The text result held so far is then replaced with the unusual-command
            ' error text.
            result = rm.GetString("FrmBlockEditor_FrmBlockEditor_UnusualCommandError")
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' Returns a mask with every bit from bit_size upward set. OR-ing it into a field whose top bit
    ''' is set gives that field's negative value as a Long.
    ''' </summary>
    Private Function CalcSignedBitHigh(ByVal bit_size As Integer) As Long
        '最上位bitをチェック
        Dim bit_high As Long = Not 4294967295
        ' For example, with bit_size = 8, the shifted value covers bits 8 to 39 and the first mask
        ' covers bits 32 to 63. Together they make -256. An 8-bit field of &HF0 (240) then becomes
        ' 240 Or -256 = -16.
        Dim rev As Long = 4294967295 << (bit_size)
        ' For bit_size = 1, the shifted mask covers bits 1 to 32, and adding bits 32 to 63 gives
        ' -2. A one-bit field with its bit set then becomes 1 Or -2 = -1.
        rev = bit_high Or rev
        Return rev
    End Function
    ''' <summary>
    ''' An empty msg leaves the status bar as it is. SW switches between the wait cursor and the
    ''' normal cursor.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        '   Working message
        If msg <> "" Then
            ' The status text is replaced only when msg is non-empty, while the cursor is switched
            ' in either case. Both parameters are ByRef, but neither is assigned here.
            Panaterm.UpdStat(msg)
        End If
        If SW Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub FrmBlockEditor_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        Static NowClosing As Boolean

        '   Check double call
        If NowClosing Then
            ' Once the first close has started, any later close request on this instance is
            ' cancelled, and the flag is never cleared.
            e.Cancel = True
            Exit Sub
        End If
        NowClosing = True
    End Sub
    Private Sub set_end_Click()
        Me.Close()
    End Sub
    Private Sub FrmBlockEditor_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Stopping the timer when the form has closed ends polling whichever path closed it,
        ' including a close that ConnectError started.
        TimGetDate.Enabled = False
    End Sub
    ''' <summary>
    ''' The timer is stopped before Close so that no tick tries to read from the drive while the
    ''' form closes after a connection error.
    ''' </summary>
    Public Sub ConnectError()
        TimGetDate.Enabled = False
        fOnline = False
        Me.Close()
    End Sub
    Private Sub MnuFil_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
        ' Runs each time the File menu is about to drop down and passes this form to the parent's
        ' MnuFilEnable, so the menu state is worked out again on every opening.
        Panaterm.MnuFilEnable(Me)
    End Sub
    Private Sub MnuInSatu_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs)
    End Sub
    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        ' GetScreen receives the form's size, then its Y position before its X position, then its
        ' WindowState.
        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
    End Sub

    ''' <summary>
    ''' Each tick reads the monitor data, then refreshes or rebuilds the four pin grids, then reads
    ''' and redraws the block row. Each later step relies on the data the earlier ones stored.
    ''' </summary>
    Private Sub tmrGetDate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimGetDate.Tick
        ' The timer is switched off for the whole tick so that a second tick cannot start during
        ' DoEvents or a slow read. Only the success path at the end turns it back on. Any early
        ' exit or failed read therefore leaves polling stopped.
        TimGetDate.Enabled = False
        '必要ならComm.データを得る処理をする
        If Me.Visible = True Then
            ' DoEvents lets pending close and lock messages run before the check below, so that a
            ' tick does not talk to the drive while the form or the port is shutting down.
            System.Windows.Forms.Application.DoEvents()
            '　終了処理中の場合は更新を停止する
            If (Panaterm.IsCloseGoing(TimGetDate) = True) OrElse (ErrorClose = True) OrElse (com.COM_IsLock() = True) Then
                ' Leaving here keeps the timer off. Polling does not resume on its own after a
                ' close, an error close or a port lock.
                Exit Sub
            End If

            ' GetAmpValue must succeed first, because the mode check and every DataSet call below
            ' read GLB_Amplifier, which it refreshes. On failure the status bar shows the
            ' communication-failed text and the grids keep their last colours.
            Dim msg As String
            If Not GetAmpValue() Then
                msg = rm.GetString("CommunicationFailed")
                Panaterm.UpdStat(msg)
                Exit Sub
            End If
            '1サイクル単位なら
            If g_Mode <> GLB_Amplifier(0).Value Then
                ' GLB_Amplifier(0) holds the control mode. A change rebuilds all four grids,
                ' because the sign and name shown per pin depend on the mode. Otherwise only the
                ' on/off colours are refreshed.
                g_Mode = GLB_Amplifier(0).Value
                GetGridDIData(True)
                GetGridDOData(True)
                GetGridLIData(True)
                GetGridLOData(True)
            Else
                ' These calls only recolour rows already written, looking up each row's pin again
                ' from its text. They therefore rely on the row order left by the last full
                ' rebuild.
                GetGridDIDataSet()
                GetGridDODataSet()
                GetGridLIDataSet()
                GetGridLODataSet()
            End If

            ' GetBlockActData runs after the pin grids, so a failure here still leaves the grids
            ' updated for this tick; only the block row is not redrawn.
            If Not GetBlockActData() Then
                msg = rm.GetString("CommunicationFailed")
                Panaterm.UpdStat(msg)
                Exit Sub
            End If
            ' The timer is re-armed only if the form is still visible after the reads.
            If Me.Visible = True Then
                DispDgvEditList()
                TimGetDate.Enabled = True
            End If


        End If
    End Sub
#Region "アンプ情報読み込み"
    ''' <summary>
    ''' Refreshes GLB_Amplifier and GLB_AmplifierExt from the drive. It returns False if either the
    ''' monitor read or the I/O status read fails. The values already stored stay as they were up to
    ''' the point of failure.
    ''' </summary>
    Public Function GetAmpValue() As Boolean
        Dim i As Integer
        Dim P_index As Integer = 0
        Dim dummy(3) As Short

        GetAmpValue = True
        ' After a successful monitor read, the two loops below read bytes 0 to 133 of com.rcv_buf.
        ' Items 0 to 25 take bytes 0 to 103 and items 26 to 55 take bytes 104 to 133, so
        ' GLB_Amplifier needs at least 56 entries.
        If Not MSDA_cmd.MSDA_Monitor(dummy, False) Then
            GetAmpValue = False
        Else
            ' Items 0 to 25 are 4 bytes each. Item i is built from bytes 4i to 4i+3, with the
            ' highest offset passed first. For example, item 1 comes from rcv_buf(7), (6), (5),
            ' (4).
            For i = 0 To 25
                P_index = i * 4 'データ数に依存

                With GLB_Amplifier(i)
                    .No = i
                    .Value = UTY_BtoL(com.rcv_buf(P_index + 3), com.rcv_buf(P_index + 2), com.rcv_buf(P_index + 1), com.rcv_buf(P_index))
                End With
            Next
            '主表示87項目以降は2バイトで返される
            P_index = 26 * 4 'データ数に依存
            ' Items 26 to 55 are one byte each, starting at byte 104 (26 * 4). The DI/DO pin bits
            ' in items 26 to 33 and the logical bits in items 34 to 41 come from here. All monitor
            ' bytes must be copied out before the I/O status call, because its reply is then read
            ' from the same rcv_buf.
            For i = 26 To 55
                With GLB_Amplifier(i)
                    .No = i
                    ' Only the low byte carries data here, and the three higher arguments to
                    ' UTY_BtoL are 0.
                    .Value = UTY_BtoL(0, 0, 0, com.rcv_buf(P_index))
                    P_index += 1
                End With
            Next
            '外部IO情報
            If MSDA_IOStatus() Then
                ' The input word is bytes 10 to 13 and the output word is bytes 22 to 25 of the
                ' I/O status reply, highest offset first.
                With GLB_AmplifierExt
                    .Input = UTY_BtoL(com.rcv_buf(13), com.rcv_buf(12), com.rcv_buf(11), com.rcv_buf(10))
                    .Output = UTY_BtoL(com.rcv_buf(25), com.rcv_buf(24), com.rcv_buf(23), com.rcv_buf(22))
                End With
            Else
                ' A failed I/O status read marks the whole call as failed. GLB_Amplifier already
                ' holds the new monitor values, while GLB_AmplifierExt keeps its previous words.
                GetAmpValue = False
            End If
        End If
    End Function
#End Region
    ''' <summary>
    ''' For DI/DO pins marked Irrever, this unpacks the pin's parameter into per-mode values and
    ''' works out the signal sign and name for each mode. It then writes the results back into
    ''' GLB_PinAssign. It must run before the DI/DO lists are built, because those lists copy from
    ''' GLB_PinAssign.
    ''' </summary>
    Private Sub GetAmpData()
        Dim ii, jj As Integer
        Dim PaNo, PanoNo, DefaultValue, resultValue As Integer
        Dim namecode, commandNameCode, ToQueNameCode As String
        Dim max As Integer
        Dim bit_size As Integer
        ' max is the last index of GLB_PinAssign, so the loop visits every pin entry.
        max = GLB_PinAssign.Length - 1
        ' bit_size serves as the last index of GLB_PinNameSelection in the name search below; it
        ' is not a count of bits.
        bit_size = GLB_PinNameSelection.Length - 1
        Dim m_mon As Integer
        For ii = 0 To max

            ' Only DI and DO pins marked Irrever are decoded. Every other entry of GLB_PinAssign
            ' is left exactly as it was.
            If GLB_PinAssign(ii).CommunicationKind = m_InpCode1 Or
                   GLB_PinAssign(ii).CommunicationKind = m_ExpCode1 Then
                'ピンの可逆条件を取得
                If GLB_PinAssign(ii).Irrever Then
                    ' An assortment or number of -1 means the pin has no parameter behind it. The
                    ' three byte values are then not refreshed, and the lookups below use whatever
                    ' Position, Speed and Toruku values GLB_PinAssign already held.
                    If (GLB_PinAssign(ii).ParamAssortment <> -1) And
                           (GLB_PinAssign(ii).ParamNo <> -1) Then
                        '初期設定
                        PaNo = GLB_PinAssign(ii).ParamAssortment
                        PanoNo = GLB_PinAssign(ii).ParamNo
                        DefaultValue = CInt(GLB_user_data(PaNo, PanoNo))
                        ' The parameter packs three bytes: bits 16 to 23 hold Toruku, bits 8 to 15
                        ' hold Speed and bits 0 to 7 hold Position. For example, &H030201 gives
                        ' Toruku 3, Speed 2 and Position 1.
                        GLB_PinAssign(ii).Toruku.Value = (DefaultValue >> &H10) And &HFF
                        GLB_PinAssign(ii).Speed.Value = (DefaultValue >> &H8) And &HFF
                        GLB_PinAssign(ii).Position.Value = DefaultValue And &HFF
                    End If

                    ' Inputs and outputs use different selection tables. In both tables, row 0 is
                    ' matched against Position, row 1 against Speed and row 2 against Toruku, and
                    ' the loop's upper bound is inclusive. Each table therefore needs its pin
                    ' count plus one entries per row.
                    If GLB_PinAssign(ii).CommunicationKind = m_InpCode1 Then
                        '入力
                        For jj = 0 To GLB_PinDiSelectionPinCount '[3]の定数
                            '※１位置
                            m_mon = GLB_PinAssign(ii).Position.Value
                            ' A DI value can match either ValueA or ValueB of a selection entry.
                            ' Point becomes 0 for a value of 0, 1 for ValueA and 2 for ValueB. The
                            ' loop does not stop at a match, so the last matching entry wins.
                            If (m_mon = GLB_PinDiSelection(0, jj).ValueA _
                                Or m_mon = GLB_PinDiSelection(0, jj).ValueB) Then
                                GLB_PinAssign(ii).Position.No = GLB_PinDiSelection(0, jj).CommandNo
                                ' 0 is tested before ValueA, so when an entry's ValueA is 0 and
                                ' the value is 0, Point becomes 0 rather than 1. Sign, No and
                                ' Point are written only on a match, so a value that matches no
                                ' entry keeps what GLB_PinAssign held before.
                                If m_mon = 0 Then
                                    GLB_PinAssign(ii).Position.Point = 0
                                ElseIf m_mon = GLB_PinDiSelection(0, jj).ValueA Then
                                    GLB_PinAssign(ii).Position.Point = 1
                                Else
                                    GLB_PinAssign(ii).Position.Point = 2
                                End If
                                GLB_PinAssign(ii).Position.CommunicationSign = GLB_PinDiSelection(0, jj).CommunicationSign
                            End If
                            '※２速度
                            m_mon = GLB_PinAssign(ii).Speed.Value
                            If (m_mon = GLB_PinDiSelection(1, jj).ValueA _
                                Or m_mon = GLB_PinDiSelection(1, jj).ValueB) Then
                                GLB_PinAssign(ii).Speed.No = GLB_PinDiSelection(1, jj).CommandNo
                                If m_mon = 0 Then
                                    GLB_PinAssign(ii).Speed.Point = 0
                                ElseIf m_mon = GLB_PinDiSelection(1, jj).ValueA Then
                                    GLB_PinAssign(ii).Speed.Point = 1
                                Else
                                    GLB_PinAssign(ii).Speed.Point = 2
                                End If
                                GLB_PinAssign(ii).Speed.CommunicationSign = GLB_PinDiSelection(1, jj).CommunicationSign
                            End If
                            '※３駆動源
                            m_mon = GLB_PinAssign(ii).Toruku.Value
                            If (m_mon = GLB_PinDiSelection(2, jj).ValueA _
                                Or m_mon = GLB_PinDiSelection(2, jj).ValueB) Then
                                GLB_PinAssign(ii).Toruku.No = GLB_PinDiSelection(2, jj).CommandNo
                                If m_mon = 0 Then
                                    GLB_PinAssign(ii).Toruku.Point = 0
                                ElseIf m_mon = GLB_PinDiSelection(2, jj).ValueA Then
                                    GLB_PinAssign(ii).Toruku.Point = 1
                                Else
                                    GLB_PinAssign(ii).Toruku.Point = 2
                                End If
                                GLB_PinAssign(ii).Toruku.CommunicationSign = GLB_PinDiSelection(2, jj).CommunicationSign
                            End If
                        Next


                    Else
                        '出力
                        For jj = 0 To GLB_PinDoSelectionPinCount  '[1]の定数
                            ' A DO value has a single match per entry. Point is 0 for a value of 0
                            ' and 1 otherwise, and the last match wins.
                            If GLB_PinAssign(ii).Position.Value = GLB_PinDoSelection(0, jj).Value Then
                                ' A DO entry matches on its single Value. On a match it sets No
                                ' and the sign, and Point as described above.
                                GLB_PinAssign(ii).Position.No = GLB_PinDoSelection(0, jj).CommandNo
                                GLB_PinAssign(ii).Position.Point = CInt(IIf(GLB_PinAssign(ii).Position.Value = 0, 0, 1))
                                GLB_PinAssign(ii).Position.CommunicationSign = GLB_PinDoSelection(0, jj).CommunicationSign
                            End If

                            If GLB_PinAssign(ii).Speed.Value = GLB_PinDoSelection(1, jj).Value Then
                                GLB_PinAssign(ii).Speed.No = GLB_PinDoSelection(1, jj).CommandNo
                                GLB_PinAssign(ii).Speed.Point = CInt(IIf(GLB_PinAssign(ii).Speed.Value = 0, 0, 1))
                                GLB_PinAssign(ii).Speed.CommunicationSign = GLB_PinDoSelection(1, jj).CommunicationSign
                            End If

                            If GLB_PinAssign(ii).Toruku.Value = GLB_PinDoSelection(2, jj).Value Then
                                GLB_PinAssign(ii).Toruku.No = GLB_PinDoSelection(2, jj).CommandNo
                                GLB_PinAssign(ii).Toruku.Point = CInt(IIf(GLB_PinAssign(ii).Toruku.Value = 0, 0, 1))
                                GLB_PinAssign(ii).Toruku.CommunicationSign = GLB_PinDoSelection(2, jj).CommunicationSign
                            End If
                        Next
                    End If

                    '信号名称を取得
                    namecode = Me.m_NotDefined
                    ' Names default to the not-defined text. A sign with no entry in
                    ' GLB_PinNameSelection keeps that text, and when more than one entry matches,
                    ' the last one is used.
                    commandNameCode = m_NotDefined
                    ToQueNameCode = Me.m_NotDefined
                    ' PanoNo is reused as the loop index. Its earlier role as the parameter number
                    ' is finished once the unpacking above is done.
                    For PanoNo = 0 To bit_size
                        If GLB_PinNameSelection(PanoNo).CommunicationSign = GLB_PinAssign(ii).Position.CommunicationSign Then
                            namecode = GLB_PinNameSelection(PanoNo).CommunicationName
                        End If
                        If GLB_PinNameSelection(PanoNo).CommunicationSign = GLB_PinAssign(ii).Speed.CommunicationSign Then
                            commandNameCode = GLB_PinNameSelection(PanoNo).CommunicationName
                        End If
                        If GLB_PinNameSelection(PanoNo).CommunicationSign = GLB_PinAssign(ii).Toruku.CommunicationSign Then
                            ToQueNameCode = GLB_PinNameSelection(PanoNo).CommunicationName
                        End If
                    Next
                    ' The names are always written back, so a pin whose sign has no entry shows
                    ' the not-defined text rather than a name left from earlier.
                    GLB_PinAssign(ii).Position.CommunicationName = namecode
                    GLB_PinAssign(ii).Speed.CommunicationName = commandNameCode
                    GLB_PinAssign(ii).Toruku.CommunicationName = ToQueNameCode
                    'バイナリ状態の値を保管
                    resultValue = (GLB_PinAssign(ii).Toruku.Value And &HFF) << 16
                    resultValue += (GLB_PinAssign(ii).Speed.Value And &HFF) << 8
                    resultValue += (GLB_PinAssign(ii).Position.Value And &HFF)
                    ' Value is repacked in the same byte layout it was unpacked from. For example,
                    ' Toruku 3, Speed 2 and Position 1 give &H030201.
                    GLB_PinAssign(ii).Value = resultValue

                    ' FullColse mirrors Position, so modes 3 and above show the Position sign and
                    ' name.
                    GLB_PinAssign(ii).FullColse.No = GLB_PinAssign(ii).Position.No
                    GLB_PinAssign(ii).FullColse.CommunicationSign = GLB_PinAssign(ii).Position.CommunicationSign
                    GLB_PinAssign(ii).FullColse.CommunicationName = GLB_PinAssign(ii).Position.CommunicationName
                    GLB_PinAssign(ii).FullColse.Value = GLB_PinAssign(ii).Position.Value
                End If
            End If
        Next
    End Sub
    '=============================================================================
    Private Function GetGridParaPinNo(ByVal DispPinNo As String, ByVal GridData() As GridPara) As Integer
        ' Returns the PinNo of the first entry whose DispPinNo equals the given text, or 0 when
        ' none does. The DataSet methods feed the result into their bit rule, where 0 falls into
        ' the first case with Mod 8 = 0, which is bit 7 of the first item.
        Dim result As Integer = 0
        Dim ii As Integer
        For ii = 0 To GridData.Length - 1
            If GridData(ii).DispPinNo = DispPinNo Then
                result = GridData(ii).PinNo
                Exit For
            End If
        Next
        Return result
    End Function
    ''' <summary>
    ''' Resets dvgInpDataDI to empty placeholder rows. When p_SyoriFlg is True it also rebuilds
    ''' GridDataDI, writes one row per pin for the current g_Mode and colours the rows through
    ''' GetGridDIDataSet. It returns the DataSet result when rows were written, otherwise the
    ''' DataObject result, and False when DI/DO display is off or p_SyoriFlg is False.
    ''' </summary>
    Private Function GetGridDIData(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim JJ As Integer
        ' Static keeps the placeholder count between calls. When LoadFlg is True the reset block
        ' is skipped, and the row-count checks below use the value left from an earlier call.
        Static RowHeight_DI As Integer    '２税表示時位置調整用

        If Me.P_DispSig.pinD5IO OrElse Me.P_DispSig.pinD8IO Then

            '＊＊＊3:★回目の処理(位置の再調整)***************************************
            With dvgInpDataDI
                If Me.LoadFlg = False Then
                    .Height = m_BaseHeight
                    ' The grid stays disabled while it shows only placeholders. It is enabled
                    ' again when real pins are laid out, so with no DI pins it stays disabled.
                    .Enabled = False
                    ' The grid is first cut to one row, and the sign, number and name cells of
                    ' that row are cleared. The rows added by the placeholder count below are new
                    ' rows.
                    .RowCount = 1
                    Dim Inx As Integer = 0
                    .Rows(Inx).Cells("dvgCIPinSignDI").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNoDI").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNameDI").Value = ""

                    ' The placeholder row count is the grid height divided by the row height,
                    ' minus one. For the DI grid that is 235 \ 20 = 11, less one, giving 10 rows.
                    ' The real row count replaces it only when it differs.
                    RowHeight_DI = .Height \ m_RowsHeight
                    If RowHeight_DI > 1 Then RowHeight_DI -= 1
                    If RowHeight_DI > 0 Then
                        .RowCount = RowHeight_DI
                        .Rows(0).Selected = True    'データー位置をトップに移動においてみる＠ｅｅｅ
                    End If

                End If
            End With

            If p_SyoriFlg = True Then
                GetGridDIData = GetGridDIDataObject()
                Dim InxPin As Integer = 0
                With Me.dvgInpDataDI
                    If Not Me.GridDataDI Is Nothing Then
                        If Me.GridDataDI(InxPin).PinNo >= 0 Then
                            '＊＊＊最初の処理(設定値)***************************************
                            If Me.LoadFlg = False Then

                                Dim Width As Integer = 0
                                .Enabled = True
                                ' The row count is changed only when it differs from the
                                ' placeholder count. For example, 14 DI pins turn the 10
                                ' placeholder rows into 14, while exactly 10 pins keep the
                                ' existing rows.
                                If Me.GridDataDI.Length > RowHeight_DI Or Me.GridDataDI.Length < RowHeight_DI Then
                                    .RowCount = Me.GridDataDI.Length
                                End If
                                .ColumnHeadersHeight = m_RowsHeight
                                ' These header and cell styles apply during layout. Once the rows
                                ' are written, the header style is replaced with
                                ' ColumnHeaderDefaultCellStyle, so the final header look comes
                                ' from that style.
                                .ColumnHeadersDefaultCellStyle = Me.m_ColumnHeadersStyle
                                .DefaultCellStyle = Me.m_DefaultCellStyle

                                'data str.
                                With dvgCIPinSignDI
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinSignHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinSingDI)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    ' Only visible columns count toward the width, so a column
                                    ' hidden in the designer narrows the grid by its width.
                                    If .Visible = True Then Width += .Width
                                End With
                                With dvgCIPinNoDI
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinNoHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinNoDI)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Visible = True Then Width += .Width
                                End With
                                With dvgCIPinNameDI
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_PinNameHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinNameDI)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Visible = True Then Width += .Width
                                End With
                                With dvgCIConnectorDI
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DI_ConnectorHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.ConnectorDI)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Visible = True Then Width += .Width
                                End With
                                ' The grid width is the sum of the visible column widths plus 22
                                ' for the vertical scroll bar. With all four columns visible that
                                ' is 90 + 35 + 170 + 70 + 22 = 387.
                                dvgInpDataDI.Width = Width + m_ScrollWidth
                            Else

                                ' With LoadFlg True only the row count is adjusted; headers,
                                ' widths and styles stay as they were.
                                If Me.GridDataDI.Length > RowHeight_DI Or Me.GridDataDI.Length < RowHeight_DI Then
                                    dvgInpDataDI.RowCount = Me.GridDataDI.Length
                                End If
                            End If

                            ' Every row is rewritten from GridDataDI on each pass. A hidden row
                            ' still receives its pin's text; only its Visible value differs.
                            For JJ = 0 To Me.GridDataDI.Length - 1
                                ' Rows are reused between rebuilds, so visibility is reset here
                                ' first. Without this, a row hidden under an earlier mode would
                                ' stay hidden.
                                dvgInpDataDI.Rows(JJ).Visible = True
                                With dvgInpDataDI.Rows(JJ)
                                    .Cells("dvgCIPinNoDI").Value = Me.GridDataDI(JJ).DispPinNo
                                    ' Mode 0 shows the Position signal, 1 shows Speed, 2 shows
                                    ' Toruku, and any other value shows FullColse, which
                                    ' GetAmpData copies from Position.
                                    Select Case g_Mode
                                        Case 0
                                            .Cells("dvgCIPinSignDI").Value = Me.GridDataDI(JJ).Position.CommunicationSign
                                            .Cells("dvgCIPinNameDI").Value = Me.GridDataDI(JJ).Position.CommunicationName
                                            ' For a pin marked Irrever, a Position value of 0
                                            ' hides the row under mode 0, and the other modes
                                            ' apply the same test to their own value. Pins not
                                            ' marked Irrever are shown whatever their value.
                                            If (Me.GridDataDI(JJ).Irrever = True) Then
                                                If (Me.GridDataDI(JJ).Position.Value = 0) Then
                                                    .Visible = False

                                                End If

                                            End If

                                        Case 1
                                            .Cells("dvgCIPinSignDI").Value = Me.GridDataDI(JJ).Speed.CommunicationSign
                                            .Cells("dvgCIPinNameDI").Value = Me.GridDataDI(JJ).Speed.CommunicationName
                                            If (Me.GridDataDI(JJ).Irrever = True) Then
                                                If (Me.GridDataDI(JJ).Speed.Value = 0) Then
                                                    .Visible = False

                                                End If

                                            End If

                                        Case 2
                                            .Cells("dvgCIPinSignDI").Value = Me.GridDataDI(JJ).Toruku.CommunicationSign
                                            .Cells("dvgCIPinNameDI").Value = Me.GridDataDI(JJ).Toruku.CommunicationName
                                            If (Me.GridDataDI(JJ).Irrever = True) Then
                                                If (Me.GridDataDI(JJ).Toruku.Value = 0) Then
                                                    .Visible = False

                                                End If

                                            End If

                                        Case Else
                                            .Cells("dvgCIPinSignDI").Value = Me.GridDataDI(JJ).FullColse.CommunicationSign
                                            .Cells("dvgCIPinNameDI").Value = Me.GridDataDI(JJ).FullColse.CommunicationName
                                            If (Me.GridDataDI(JJ).Irrever = True) Then
                                                If (Me.GridDataDI(JJ).FullColse.Value = 0) Then
                                                    .Visible = False

                                                End If

                                            End If


                                    End Select
                                    .Cells("dvgCIConnectorDI").Value = CType(Me.GridDataDI(JJ).AssignConnector, String)

                                    ' A pin whose SetPinNo matches the PinNo of an earlier row is
                                    ' hidden, so a pin that is set to another pin is listed only
                                    ' once.
                                    If Me.GridDataDI(JJ).SetPinNo > 0 And JJ > 0 Then
                                        Dim ik As Int16
                                        ' Only the rows above the current one are searched, so the
                                        ' first pin in list order stays visible and a later pin
                                        ' that is set to it is hidden.
                                        For ik = 0 To CType(JJ - 1, Int16)
                                            If Me.GridDataDI(ik).PinNo = Me.GridDataDI(JJ).SetPinNo Then
                                                .Visible = False
                                                Exit For

                                            End If

                                        Next ik
                                    End If

                                End With

                            Next JJ
                            dvgInpDataDI.ColumnHeadersDefaultCellStyle = Me.ColumnHeaderDefaultCellStyle
                            '最初の通信結果へ(テスト中)
                            GetGridDIData = GetGridDIDataSet()

                        End If
                    End If
                End With
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds GridDataDI in two passes: first it counts the DI pins that are set, then it fills a
    ''' new array of exactly that size. CN5 pins come first and CN8 pins follow, so row order
    ''' matches this order.
    ''' </summary>
    Private Function GetGridDIDataObject() As Boolean
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            ' max counts up from -1, so it ends as the last index rather than as the count. One
            ' set pin gives 0, and ReDim GridDataDI(0) creates one entry; three set pins give 2
            ' and three entries.
            Dim max As Integer = -1
            If Me.P_DispSig.pinD5IO Then
                For ii = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(ii).CommunicationKind
                        Case m_InpCode1
                            ' NoSetFlg False marks a pin that is set. Pins with it True are
                            ' neither counted nor copied, and the counting and copying passes use
                            ' the same test, so their totals agree.
                            If GLB_PinAssign(ii).NoSetFlg = False Then max += 1
                    End Select
                Next ii
            End If
            If Me.P_DispSig.pinD8IO Then
                Dim max_CN8 As Integer = GLB_CN8_PinAssign.Length - 1
                For ii = 0 To max_CN8
                    Select Case GLB_CN8_PinAssign(ii).CommunicationKind
                        Case m_InpCode1
                            If GLB_CN8_PinAssign(ii).NoSetFlg = False Then
                                max += 1
                            End If
                    End Select
                Next ii
            End If
            ' With no DI pin set, False is returned and GridDataDI keeps whatever it held before.
            If max < 0 Then
                Exit Try
            End If
            ' ReDim without Preserve drops the old entries, so each rebuild starts from a fresh
            ' array of max + 1 entries.
            ReDim GridDataDI(max)
            Dim jj As Integer
            jj = 0
            GridDataDI(jj).Initialize()
            If Me.P_DispSig.pinD5IO Then
                For ii = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(ii).CommunicationKind
                        Case m_InpCode1
                            If GLB_PinAssign(ii).NoSetFlg = False Then
                                GridDataDI(jj).Initialize()
                                With GridDataDI(jj)
                                    ' The CN5 copy carries the four per-mode values from
                                    ' GLB_PinAssign, which GetAmpData has already decoded, so the
                                    ' Irrever hiding rule sees those values for these pins.
                                    .PinNo = GLB_PinAssign(ii).PinNo
                                    .DispPinNo = GLB_PinAssign(ii).DispPinNo
                                    .NoSetFlg = GLB_PinAssign(ii).NoSetFlg
                                    .CommunicationKind = GLB_PinAssign(ii).CommunicationKind
                                    .Irrever = GLB_PinAssign(ii).Irrever
                                    .SetPinNo = GLB_PinAssign(ii).SetPinNo
                                    .DispSetPinNo = GLB_PinAssign(ii).DispSetPinNo
                                    .Point = GLB_PinAssign(ii).Point
                                    .Position.CommunicationSign = GLB_PinAssign(ii).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_PinAssign(ii).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_PinAssign(ii).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_PinAssign(ii).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_PinAssign(ii).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_PinAssign(ii).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_PinAssign(ii).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_PinAssign(ii).FullColse.CommunicationName
                                    .Position.Value = GLB_PinAssign(ii).Position.Value
                                    .Speed.Value = GLB_PinAssign(ii).Speed.Value
                                    .Toruku.Value = GLB_PinAssign(ii).Toruku.Value
                                    .FullColse.Value = GLB_PinAssign(ii).FullColse.Value
                                    .AssignConnector = AssignConnector.CN5
                                End With
                                jj += 1
                            End If
                    End Select
                Next ii
            End If
            If Me.P_DispSig.pinD8IO Then
                For ii = 0 To GLB_CN8_PinAssign.Length - 1
                    Select Case GLB_CN8_PinAssign(ii).CommunicationKind
                        Case m_InpCode1
                            If GLB_CN8_PinAssign(ii).NoSetFlg = False Then
                                GridDataDI(jj).Initialize()
                                With GridDataDI(jj)
                                    .PinNo = GLB_CN8_PinAssign(ii).PinNo
                                    .DispPinNo = GLB_CN8_PinAssign(ii).DispPinNo
                                    .NoSetFlg = GLB_CN8_PinAssign(ii).NoSetFlg
                                    .CommunicationKind = GLB_CN8_PinAssign(ii).CommunicationKind
                                    .Irrever = GLB_CN8_PinAssign(ii).Irrever
                                    .SetPinNo = GLB_CN8_PinAssign(ii).SetPinNo
                                    .DispSetPinNo = GLB_CN8_PinAssign(ii).DispSetPinNo
                                    .Point = GLB_CN8_PinAssign(ii).Point
                                    .Position.CommunicationSign = GLB_CN8_PinAssign(ii).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_CN8_PinAssign(ii).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_CN8_PinAssign(ii).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_CN8_PinAssign(ii).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_CN8_PinAssign(ii).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_CN8_PinAssign(ii).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_CN8_PinAssign(ii).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_CN8_PinAssign(ii).FullColse.CommunicationName
                                    ' CN8 entries get 1 for every mode value, so the rule that
                                    ' hides Irrever rows whose value is 0 never hides a CN8 pin.
                                    .Position.Value = 1
                                    .Speed.Value = 1
                                    .Toruku.Value = 1
                                    .FullColse.Value = 1
                                    'CN8拡張ピン番号を考慮しない
                                    .AssignConnector = AssignConnector.CN8
                                End With
                                jj += 1
                            End If
                    End Select
                Next ii
            End If
            result = True
        Catch ex As Exception
            ' If an exception stops the copy part way through, the array keeps the entries already
            ' filled and default values in the rest, and False is returned.
            result = False
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' Colours each row's sign cell by its live bit. It visits as many rows as GridDataDI has
    ''' entries and reads each row's pin number back from the grid text, so it relies on the rows
    ''' written by GetGridDIData.
    ''' </summary>
    Private Function GetGridDIDataSet() As Boolean
        Dim result As Boolean = False
        If (Me.P_DispSig.pinD5IO OrElse Me.P_DispSig.pinD8IO) Then
            Try
                Dim ii As Integer
                ' If the grid holds fewer rows than GridDataDI has entries, Rows(ii) throws, the
                ' Catch below ends the loop and the method returns False.
                For ii = 0 To GridDataDI.Length - 1
                    With dvgInpDataDI.Rows(ii)
                        Dim mon_data As Long = CLng(0)
                        Dim PinNo As String = CType(.Cells.Item("dvgCIPinNoDI").Value, String)
                        ' GetGridParaPinNo searches by display text, so two entries with the same
                        ' DispPinNo both resolve to the first one's PinNo and show the same bit.
                        Dim Index As Integer = GetGridParaPinNo(PinNo, Me.GridDataDI)
                        ' The connector cell holds the AssignConnector number as text ("5" or
                        ' "8"), because it was written with CType to String. This comparison
                        ' against AssignConnector.CN5 depends on that.
                        If .Cells.Item("dvgCIConnectorDI").Value = AssignConnector.CN5 Then
                            ' Pin numbers here are 1-based, with 8 pins to a byte, starting at
                            ' GLB_Amplifier(26). Pin n is bit (n-1) Mod 8 of item 26 + (n-1)\8.
                            ' For example, pin 8 is bit 7 of item 26 and pin 9 is bit 0 of item
                            ' 27. That is why a value with Mod 8 = 0 steps back one item.
                            Select Case Index \ 8
                                Case 0 : mon_data = GLB_Amplifier(26).Value
                                Case 1 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(27).Value
                                    Else
                                        mon_data = GLB_Amplifier(26).Value
                                    End If
                                Case 2 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(28).Value
                                    Else
                                        mon_data = GLB_Amplifier(27).Value
                                    End If
                                Case 3 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(29).Value
                                    Else
                                        mon_data = GLB_Amplifier(28).Value
                                    End If
                                Case 4 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(30).Value
                                    Else
                                        mon_data = GLB_Amplifier(29).Value
                                    End If
                                Case 5 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(31).Value
                                    Else
                                        mon_data = GLB_Amplifier(30).Value
                                    End If
                                Case 6 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(32).Value
                                    Else
                                        mon_data = GLB_Amplifier(31).Value
                                    End If
                                ' Index values of 56 and above fall through to here and always
                                ' show as off.
                                Case Else
                                    mon_data = 0
                            End Select
                        Else
                            ' Every CN8 pin is read from the single item GLB_Amplifier(33), using
                            ' the same bit rule within that one byte.
                            mon_data = GLB_Amplifier(33).Value
                        End If
                        ' A set bit gets the OrangeRed style and a clear bit the MistyRose style.
                        ' The bit is (Index-1) Mod 8, written as 7 when Index Mod 8 is 0.
                        If IIf((mon_data And (1 << IIf(Index Mod 8 = 0, 7, Index Mod 8 - 1))) = 0, "0", "1") = "1" Then
                            .Cells("dvgCIPinSignDI").Style = m_CellStyle_Red
                        Else
                            .Cells("dvgCIPinSignDI").Style = m_CellStyle_Rose
                        End If
                    End With
                Next ii

                '   Glb0.PinNameSelection
                '   Glb0.PinDiSelectionPinCount"
                result = True
            Catch ex As Exception
                '   Not defined
                result = False
            End Try
        End If
        ' result is True only when every row was coloured without an exception. When DI/DO display
        ' is off it stays False.
        Return result
    End Function
    ''' <summary>
    ''' Works like GetGridDIData, but on dvgExpDataDO. The DO grid takes the DI grid's Top and the
    ''' shorter m_DOHeight. The result of GetGridDODataObject is not kept, so the return value is
    ''' GetGridDODataSet's when rows are written and False otherwise.
    ''' </summary>
    Private Function GetGridDOData(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim JJ As Integer
        Static RowHeight_DO As Integer    '２税表示時位置調整用
        If Me.P_DispSig.pinD5IO OrElse Me.P_DispSig.pinD8IO Then
            With Me.dvgExpDataDO
                If Me.LoadFlg = False Then

                    .Top = Me.dvgInpDataDI.Top
                    .Height = m_DOHeight
                    .Enabled = False
                    .RowCount = 1
                    Dim Inx As Integer = 0
                    .Rows(Inx).Cells("dvgCOPinSignDO").Value = ""
                    .Rows(Inx).Cells("dvgCOPinNoDO").Value = ""
                    .Rows(Inx).Cells("dvgCOPinNameDO").Value = ""
                    ' The DO grid is 171 high, so 171 \ 20 = 8, less one, gives 7 placeholder
                    ' rows.
                    RowHeight_DO = .Height \ m_RowsHeight
                    If RowHeight_DO > 1 Then
                        RowHeight_DO -= 1
                    End If
                    If RowHeight_DO > 0 Then
                        .RowCount = RowHeight_DO
                        .Rows(0).Selected = True    'データー位置をトップに移動においてみる＠ｅｅｅ
                    End If

                End If
            End With

            If p_SyoriFlg = True Then
                GetGridDODataObject()

                Dim InxPin As Integer = 0

                With Me.dvgExpDataDO
                    If Not Me.GridDataDO Is Nothing Then
                        If Me.GridDataDO(InxPin).PinNo >= 0 Then
                            '＊＊＊最初の処理(設定値)***************************************
                            If Me.LoadFlg = False Then

                                Dim Width As Integer = 0
                                dvgExpDataDO.Enabled = True
                                ' The same rule as in the DI grid applies to the 7 DO placeholder
                                ' rows: 5 DO pins shrink the grid to 5 rows, and exactly 7 pins
                                ' keep the rows as they are.
                                If Me.GridDataDO.Length > RowHeight_DO Or Me.GridDataDO.Length < RowHeight_DO Then
                                    .RowCount = Me.GridDataDO.Length
                                End If
                                .ColumnHeadersHeight = m_RowsHeight
                                .ColumnHeadersDefaultCellStyle = Me.m_ColumnHeadersStyle
                                .DefaultCellStyle = Me.m_DefaultCellStyle

                                'data str.
                                With Me.dvgCOPinSignDO
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinSignHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinSingDO)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Visible = True Then Width += .Width
                                End With
                                With Me.dvgCOPinNoDO
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinNoHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinNoDO)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                                    If .Visible = True Then Width += .Width
                                End With
                                With Me.dvgCOPinNameDO
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_PinNameHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.PinNameDO)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Visible = True Then Width += .Width
                                End With
                                With Me.dvgCOConnectorDO
                                    .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_DO_ConnectorHeader").ToString
                                    .MinimumWidth = CInt(dvgInpData_Size.min)
                                    .Width = CInt(dvgInpData_Size.ConnectorDO)
                                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                                    If .Visible = True Then Width += .Width
                                End With
                                ' With all four columns visible, the DO grid is 90 + 35 + 170 + 70
                                ' + 22 = 387 pixels wide, the same as the DI grid.
                                Me.dvgExpDataDO.Width = Width + m_ScrollWidth
                            Else
                                If Me.GridDataDO.Length > RowHeight_DO Or Me.GridDataDO.Length < RowHeight_DO Then
                                    Me.dvgExpDataDO.RowCount = Me.GridDataDO.Length
                                End If
                            End If

                            For JJ = 0 To Me.GridDataDO.Length - 1
                                Me.dvgExpDataDO.Rows(JJ).Visible = True
                                With Me.dvgExpDataDO.Rows(JJ)
                                    .Cells("dvgCOPinNoDO").Value = Me.GridDataDO(JJ).DispPinNo
                                    ' DO rows choose their sign and name by g_Mode and hide
                                    ' Irrever pins whose chosen value is 0, exactly as DI rows do.
                                    Select Case g_Mode
                                        Case 0
                                            .Cells("dvgCOPinSignDO").Value = Me.GridDataDO(JJ).Position.CommunicationSign
                                            .Cells("dvgCOPinNameDO").Value = Me.GridDataDO(JJ).Position.CommunicationName
                                            If (Me.GridDataDO(JJ).Irrever = True) Then
                                                If (Me.GridDataDO(JJ).Position.Value = 0) Then
                                                    .Visible = False

                                                End If

                                            End If
                                        Case 1
                                            .Cells("dvgCOPinSignDO").Value = Me.GridDataDO(JJ).Speed.CommunicationSign
                                            .Cells("dvgCOPinNameDO").Value = Me.GridDataDO(JJ).Speed.CommunicationName
                                            If (Me.GridDataDO(JJ).Irrever = True) Then
                                                If (Me.GridDataDO(JJ).Speed.Value = 0) Then
                                                    .Visible = False
                                                End If
                                            End If

                                        Case 2
                                            .Cells("dvgCOPinSignDO").Value = Me.GridDataDO(JJ).Toruku.CommunicationSign
                                            .Cells("dvgCOPinNameDO").Value = Me.GridDataDO(JJ).Toruku.CommunicationName
                                            If (Me.GridDataDO(JJ).Irrever = True) Then
                                                If (Me.GridDataDO(JJ).Toruku.Value = 0) Then
                                                    .Visible = False
                                                End If
                                            End If

                                        Case Else
                                            .Cells("dvgCOPinSignDO").Value = Me.GridDataDO(JJ).FullColse.CommunicationSign
                                            .Cells("dvgCOPinNameDO").Value = Me.GridDataDO(JJ).FullColse.CommunicationName
                                            If (Me.GridDataDO(JJ).Irrever = True) Then
                                                If (Me.GridDataDO(JJ).FullColse.Value = 0) Then
                                                    .Visible = False
                                                End If
                                            End If
                                    End Select
                                    .Cells("dvgCOConnectorDO").Value = CType(Me.GridDataDO(JJ).AssignConnector, String)

                                    ' A DO pin whose SetPinNo equals the PinNo of an earlier DO
                                    ' row is hidden. Only the rows above are checked, so the
                                    ' earlier pin stays shown.
                                    If Me.GridDataDO(JJ).SetPinNo > 0 And JJ > 0 Then
                                        Dim ik As Int16
                                        For ik = 0 To CType(JJ - 1, Int16)
                                            If Me.GridDataDO(ik).PinNo = Me.GridDataDO(JJ).SetPinNo Then
                                                .Visible = False
                                                Exit For

                                            End If

                                        Next ik
                                    End If

                                End With

                            Next JJ
                            Me.dvgExpDataDO.ColumnHeadersDefaultCellStyle = Me.ColumnHeaderDefaultCellStyle
                            '最初の通信結果へ(テスト中)
                            GetGridDOData = GetGridDODataSet()

                        End If
                    End If
                End With
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds GridDataDO in the same two passes as GetGridDIDataObject, selecting DO entries. CN5
    ''' pins from GLB_PinAssign come first, then CN8 pins, whose four mode values are all set to 1.
    ''' </summary>
    Private Function GetGridDODataObject() As Boolean
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            Dim max As Integer = -1
            If Me.P_DispSig.pinD5IO Then
                For ii = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(ii).CommunicationKind
                        Case m_ExpCode1
                            If GLB_PinAssign(ii).NoSetFlg = False Then max += 1
                    End Select
                Next ii
            End If
            If Me.P_DispSig.pinD8IO Then
                Dim max_CN8 As Integer = GLB_CN8_PinAssign.Length - 1
                For ii = 0 To max_CN8
                    Select Case GLB_CN8_PinAssign(ii).CommunicationKind
                        Case m_ExpCode1
                            If GLB_CN8_PinAssign(ii).NoSetFlg = False Then
                                max += 1
                            End If
                    End Select
                Next ii
            End If
            ' With no DO pin set, the method returns False before the ReDim, so GridDataDO keeps
            ' its earlier contents.
            If max < 0 Then
                Exit Try
            End If
            ReDim GridDataDO(max)
            Dim jj As Integer
            jj = 0
            GridDataDO(jj).Initialize()
            If Me.P_DispSig.pinD5IO Then
                For ii = 0 To GLB_PinAssign.Length - 1
                    Select Case GLB_PinAssign(ii).CommunicationKind
                        Case m_ExpCode1
                            If GLB_PinAssign(ii).NoSetFlg = False Then
                                GridDataDO(jj).Initialize()
                                With GridDataDO(jj)
                                    .PinNo = GLB_PinAssign(ii).PinNo
                                    .DispPinNo = GLB_PinAssign(ii).DispPinNo
                                    .NoSetFlg = GLB_PinAssign(ii).NoSetFlg
                                    .CommunicationKind = GLB_PinAssign(ii).CommunicationKind
                                    .Irrever = GLB_PinAssign(ii).Irrever
                                    .SetPinNo = GLB_PinAssign(ii).SetPinNo
                                    .DispSetPinNo = GLB_PinAssign(ii).DispSetPinNo
                                    .Point = GLB_PinAssign(ii).Point
                                    .Position.CommunicationSign = GLB_PinAssign(ii).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_PinAssign(ii).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_PinAssign(ii).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_PinAssign(ii).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_PinAssign(ii).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_PinAssign(ii).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_PinAssign(ii).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_PinAssign(ii).FullColse.CommunicationName
                                    .Position.Value = GLB_PinAssign(ii).Position.Value
                                    .Speed.Value = GLB_PinAssign(ii).Speed.Value
                                    .Toruku.Value = GLB_PinAssign(ii).Toruku.Value
                                    .FullColse.Value = GLB_PinAssign(ii).FullColse.Value
                                    .AssignConnector = AssignConnector.CN5
                                End With
                                jj += 1
                            End If
                    End Select
                Next ii
            End If
            If Me.P_DispSig.pinD8IO Then
                For ii = 0 To GLB_CN8_PinAssign.Length - 1
                    Select Case GLB_CN8_PinAssign(ii).CommunicationKind
                        Case m_ExpCode1
                            If GLB_CN8_PinAssign(ii).NoSetFlg = False Then
                                GridDataDO(jj).Initialize()
                                With GridDataDO(jj)
                                    .PinNo = GLB_CN8_PinAssign(ii).PinNo
                                    .DispPinNo = GLB_CN8_PinAssign(ii).DispPinNo
                                    .NoSetFlg = GLB_CN8_PinAssign(ii).NoSetFlg
                                    .CommunicationKind = GLB_CN8_PinAssign(ii).CommunicationKind
                                    .Irrever = GLB_CN8_PinAssign(ii).Irrever
                                    .SetPinNo = GLB_CN8_PinAssign(ii).SetPinNo
                                    .DispSetPinNo = GLB_CN8_PinAssign(ii).DispSetPinNo
                                    .Point = GLB_CN8_PinAssign(ii).Point
                                    .Position.CommunicationSign = GLB_CN8_PinAssign(ii).Position.CommunicationSign
                                    .Position.CommunicationName = GLB_CN8_PinAssign(ii).Position.CommunicationName
                                    .Speed.CommunicationSign = GLB_CN8_PinAssign(ii).Speed.CommunicationSign
                                    .Speed.CommunicationName = GLB_CN8_PinAssign(ii).Speed.CommunicationName
                                    .Toruku.CommunicationSign = GLB_CN8_PinAssign(ii).Toruku.CommunicationSign
                                    .Toruku.CommunicationName = GLB_CN8_PinAssign(ii).Toruku.CommunicationName
                                    .FullColse.CommunicationSign = GLB_CN8_PinAssign(ii).FullColse.CommunicationSign
                                    .FullColse.CommunicationName = GLB_CN8_PinAssign(ii).FullColse.CommunicationName
                                    .Position.Value = 1
                                    .Speed.Value = 1
                                    .Toruku.Value = 1
                                    .FullColse.Value = 1
                                    'CN8拡張ピン番号を考慮しない
                                    .AssignConnector = AssignConnector.CN8
                                End With
                                jj += 1
                            End If
                    End Select
                Next ii
            End If
            result = True
        Catch ex As Exception
            result = False
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' Recolours the DO sign cells the same way the DI grid is recoloured: it reads each row's pin
    ''' text back, maps it to an item and a bit, and picks the Red or Rose style.
    ''' </summary>
    Private Function GetGridDODataSet() As Boolean
        Dim result As Boolean = False
        Dim ii As Integer
        If Me.P_DispSig.pinD5IO OrElse Me.P_DispSig.pinD8IO Then
            Try
                For ii = 0 To GridDataDO.Length - 1
                    With Me.dvgExpDataDO.Rows(ii)
                        Dim mon_data As Long = CLng(0)
                        Dim PinNo As String = CType(.Cells.Item("dvgCOPinNoDO").Value, String)
                        Dim Index As Integer = GetGridParaPinNo(PinNo, Me.GridDataDO)
                        ' The DO grid uses the same items 26 to 33 and the same 1-based bit rule
                        ' as the DI grid.
                        If .Cells.Item("dvgCOConnectorDO").Value = AssignConnector.CN5 Then
                            ' DO pins read the same items 26 to 32 for CN5 as DI pins do, so a DO
                            ' pin and a DI pin with the same PinNo show the same bit.
                            Select Case Index \ 8
                                Case 0 : mon_data = GLB_Amplifier(26).Value
                                Case 1 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(27).Value
                                    Else
                                        mon_data = GLB_Amplifier(26).Value
                                    End If
                                Case 2 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(28).Value
                                    Else
                                        mon_data = GLB_Amplifier(27).Value
                                    End If
                                Case 3 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(29).Value
                                    Else
                                        mon_data = GLB_Amplifier(28).Value
                                    End If
                                Case 4 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(30).Value
                                    Else
                                        mon_data = GLB_Amplifier(29).Value
                                    End If
                                Case 5 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(31).Value
                                    Else
                                        mon_data = GLB_Amplifier(30).Value
                                    End If
                                Case 6 : If Index Mod 8 > 0 Then
                                        mon_data = GLB_Amplifier(32).Value
                                    Else
                                        mon_data = GLB_Amplifier(31).Value
                                    End If
                                Case Else
                                    mon_data = 0
                            End Select
                        Else
                            mon_data = GLB_Amplifier(33).Value
                        End If
                        ' Both branches apply the same bit test. The CN5/CN8 difference lies only
                        ' in which item mon_data was taken from above.
                        If .Cells.Item("dvgCOConnectorDO").Value.ToString = AssignConnector.CN5 Then
                            If IIf((mon_data And (1 << IIf(Index Mod 8 = 0, 7, Index Mod 8 - 1))) = 0, "0", "1") = "1" Then
                                .Cells("dvgCOPinSignDO").Style = m_CellStyle_Red
                            Else
                                .Cells("dvgCOPinSignDO").Style = m_CellStyle_Rose
                            End If
                        ElseIf IIf((mon_data And (1 << IIf(Index Mod 8 = 0, 7, Index Mod 8 - 1))) = 0, "0", "1") = "1" Then
                            .Cells("dvgCOPinSignDO").Style = m_CellStyle_Red
                        Else
                            .Cells("dvgCOPinSignDO").Style = m_CellStyle_Rose
                        End If
                    End With
                Next ii

                '   Glb0.PinNameSelection
                '   Glb0.PinDiSelectionPinCount"
                result = True
            Catch ex As Exception
                '   Not defined
                result = False
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Resets dvgInpDataLI to placeholder rows. When p_SyoriFlg is True it builds both the logical
    ''' list and the extension list, writes the logical rows first and the extension rows after
    ''' them, and colours them through GetGridLIDataSet. It returns the DataSet result when rows
    ''' were written, otherwise whether either list was built.
    ''' </summary>
    Private Function GetGridLIData(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim i As Integer
        Dim JJ As Integer
        Static RowHeight_LI As Integer
        '*******************************************
        If Me.P_DispSig.pinLIO OrElse Me.P_DispSig.pinExIO Then

            With dvgInpDataLI
                If Me.LoadFlg = False Then
                    .Height = m_BaseHeight
                    .Enabled = False
                    .RowCount = 1
                    Dim Inx As Integer = 0
                    .Rows(Inx).Cells("dvgCIPinSignLI").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNoLI").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNameLI").Value = ""

                    ' The LI grid also uses m_BaseHeight, so it gets the same 10 placeholder rows
                    ' as the DI grid.
                    RowHeight_LI = .Height \ m_RowsHeight
                    If (RowHeight_LI > 1) Then RowHeight_LI -= 1
                    If (RowHeight_LI > 0) Then
                        .RowCount = RowHeight_LI
                        .Rows(0).Selected = True    'データー位置をトップに移動においてみる
                    End If

                End If
            End With

            If p_SyoriFlg = True Then
                Dim result_LI As Boolean
                Dim result_IO As Boolean
                ' InxPin(0) is always 0 and serves as the index of each list's first entry;
                ' InxPin(1) collects the total row count.
                Dim InxPin(1) As Integer
                result_LI = GetGridLIDataObject()
                result_IO = GetGridEIDataObject()
                ' The call counts as a success if either the logical list or the extension list
                ' was built.
                GetGridLIData = result_LI Or result_IO
                InxPin(0) = 0
                ' The row count is the logical entries plus the extension entries. An array that
                ' is Nothing, or whose first entry still has PinNo -1 from Initialize, adds
                ' nothing.
                If Me.GridDataLI Is Nothing Then
                    InxPin(1) = 0
                Else
                    If Me.GridDataLI(InxPin(0)).PinNo < 0 Then
                        InxPin(1) = 0
                    Else
                        InxPin(1) = InxPin(1) + Me.GridDataLI.Length
                    End If
                End If
                If Me.GridDataEI Is Nothing Then
                    InxPin(1) = InxPin(1) + 0
                Else
                    If Me.GridDataEI(InxPin(0)).PinNo < 0 Then
                        InxPin(1) = InxPin(1) + 0
                    Else
                        InxPin(1) = InxPin(1) + Me.GridDataEI.Length
                    End If
                End If
                ' When neither list holds an entry, nothing is written and the grid keeps its
                ' disabled placeholder rows.
                If InxPin(1) <> 0 Then
                    If Me.LoadFlg = False Then
                        Dim Width As Integer = 0
                        With dvgInpDataLI
                            dvgInpDataLI.Enabled = True
                            ' For example, 6 logical and 4 extension entries give 10 rows, which
                            ' equals the placeholder count, so the row count is left alone.
                            If InxPin(1) > RowHeight_LI Or InxPin(1) < RowHeight_LI Then
                                dvgInpDataLI.RowCount = InxPin(1)
                            End If
                            dvgInpDataLI.ColumnHeadersHeight = m_RowsHeight
                            dvgInpDataLI.ColumnHeadersDefaultCellStyle = m_ColumnHeadersStyle
                            dvgInpDataLI.DefaultCellStyle = m_DefaultCellStyle
                        End With

                        'data str.
                        With dvgCIPinSignLI
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinSignHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinSingLI)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then Width += .Width
                        End With
                        With dvgCIPinNoLI
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinNoHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinNoLI)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then Width += .Width
                        End With
                        With dvgCIPinNameLI
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LI_PinNameHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinNameLI)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            If .Visible = True Then Width += .Width
                        End With
                        dvgInpDataLI.Width = Width + m_ScrollWidth
                    Else
                        If ((InxPin(1) > RowHeight_LI) OrElse (InxPin(1) < RowHeight_LI)) Then
                            dvgInpDataLI.RowCount = InxPin(1)
                        End If
                    End If

                    If (Me.P_DispSig.pinLIO) Then
                        For JJ = 0 To Me.GridDataLI.Length - 1
                            With Me.dvgInpDataLI.Rows(JJ)
                                ' The pin number is written as text padded to two digits, so 3
                                ' becomes "03" and 12 stays "12". GetGridLIDataSet reads this text
                                ' back to find the bit.
                                .Cells("dvgCIPinNoLI").Value = CStr(GridDataLI(JJ).PinNo).PadLeft(2, "0"c)
                                ' Logical rows choose their sign and name by g_Mode the same way
                                ' DI rows do, but without the Irrever rule. A row is shown or
                                ' hidden only by whether the chosen sign is empty.
                                Select Case g_Mode
                                    Case 0
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataLI(JJ).Position.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataLI(JJ).Position.CommunicationName
                                    Case 1
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataLI(JJ).Speed.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataLI(JJ).Speed.CommunicationName
                                    Case 2
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataLI(JJ).Toruku.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataLI(JJ).Toruku.CommunicationName
                                    Case Else
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataLI(JJ).FullColse.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataLI(JJ).FullColse.CommunicationName
                                End Select
                                ' A signal with no sign defined for the current mode is hidden
                                ' rather than shown as an empty row.
                                If .Cells("dvgCIPinSignLI").Value = "" Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            End With
                        Next JJ
                    End If

                    If (Me.P_DispSig.pinExIO) AndAlso (Not Me.GridDataEI Is Nothing) Then
                        ' After the loop completes, JJ equals GridDataLI.Length, so the extension
                        ' rows start right after the logical rows. When logical signals are off,
                        ' JJ is still 0.
                        i = JJ
                        For JJ = 0 To GridDataEI.Length - 1
                            With Me.dvgInpDataLI.Rows(JJ + i)
                                ' Extension pins are padded the same way, but their colour comes
                                ' from their row position, not from this text.
                                .Cells("dvgCIPinNoLI").Value = CStr(GridDataEI(JJ).PinNo).PadLeft(2, "0"c)
                                Select Case g_Mode
                                    Case 0
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataEI(JJ).Position.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataEI(JJ).Position.CommunicationName
                                    Case 1
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataEI(JJ).Speed.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataEI(JJ).Speed.CommunicationName
                                    Case 2
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataEI(JJ).Toruku.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataEI(JJ).Toruku.CommunicationName
                                    Case Else
                                        .Cells("dvgCIPinSignLI").Value = Me.GridDataEI(JJ).FullColse.CommunicationSign
                                        .Cells("dvgCIPinNameLI").Value = Me.GridDataEI(JJ).FullColse.CommunicationName
                                End Select
                                If .Cells("dvgCIPinSignLI").Value = "" Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            End With
                        Next JJ
                    End If

                    dvgInpDataLI.ColumnHeadersDefaultCellStyle = Me.ColumnHeaderDefaultCellStyle
                    '最初の通信結果へ(テスト中)
                    GetGridLIData = GetGridLIDataSet()

                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Builds GridDataLI in two passes from the GLB_LogicalSignal entries of kind LI that are set.
    ''' Entries are counted only when logical display is on, so with it off the method returns False
    ''' and GridDataLI keeps its earlier contents.
    ''' </summary>
    Private Function GetGridLIDataObject() As Boolean
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            Dim max As Integer = -1
            If Me.P_DispSig.pinLIO Then
                For ii = 0 To GLB_LogicalSignal.Length - 1
                    Select Case GLB_LogicalSignal(ii).CommunicationKind
                        Case m_InpCode4
                            If GLB_LogicalSignal(ii).NoSetFlg = False Then max += 1
                    End Select
                Next ii
            End If
            If max < 0 Then
                Exit Try
            End If
            ReDim GridDataLI(max)
            Dim jj As Integer
            jj = 0
            GridDataLI(jj).Initialize()
            For ii = 0 To GLB_LogicalSignal.Length - 1
                Select Case GLB_LogicalSignal(ii).CommunicationKind
                    Case m_InpCode4
                        If GLB_LogicalSignal(ii).NoSetFlg = False Then
                            GridDataLI(jj).Initialize()
                            With GridDataLI(jj)
                                .PinNo = GLB_LogicalSignal(ii).PinNo
                                ' DispPinNo and DispSetPinNo are not copied for logical signals,
                                ' so they stay empty from Initialize. The LI grid shows PinNo
                                ' itself, padded to two digits.
                                .NoSetFlg = GLB_LogicalSignal(ii).NoSetFlg
                                .CommunicationKind = GLB_LogicalSignal(ii).CommunicationKind
                                .Irrever = GLB_LogicalSignal(ii).Irrever
                                .SetPinNo = GLB_LogicalSignal(ii).SetPinNo
                                .Point = GLB_LogicalSignal(ii).Point
                                .Position.CommunicationSign = GLB_LogicalSignal(ii).Position.CommunicationSign
                                .Position.CommunicationName = GLB_LogicalSignal(ii).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_LogicalSignal(ii).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_LogicalSignal(ii).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_LogicalSignal(ii).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_LogicalSignal(ii).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_LogicalSignal(ii).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_LogicalSignal(ii).FullColse.CommunicationName
                            End With
                            jj += 1
                        End If
                End Select
            Next ii
            result = True
        Catch ex As Exception
            result = False
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' The extension list is bounded by GLB_ExtSignalCount rather than by the array length. max_Ext
    ''' is set only when extension signals are shown.
    ''' </summary>
    Private Function GetGridEIDataObject() As Boolean
        Dim max_Ext As Integer
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            Dim max As Integer = -1
            If Me.P_DispSig.pinExIO Then
                ' Both passes index GLB_ExtSignal up to GLB_ExtSignalCount - 1, so that array must
                ' hold at least GLB_ExtSignalCount entries.
                max_Ext = GLB_ExtSignalCount - 1
                For ii = 0 To max_Ext
                    Select Case GLB_ExtSignal(ii).CommunicationKind
                        Case m_InpCode4
                            If GLB_ExtSignal(ii).NoSetFlg = False Then
                                max += 1
                            End If
                    End Select
                Next ii
            End If
            If max < 0 Then
                Exit Try
            End If
            ReDim GridDataEI(max)
            Dim jj As Integer
            jj = 0
            GridDataEI(jj).Initialize()
            For ii = 0 To max_Ext
                Select Case GLB_ExtSignal(ii).CommunicationKind
                    Case m_InpCode4
                        If GLB_ExtSignal(ii).NoSetFlg = False Then
                            GridDataEI(jj).Initialize()
                            With GridDataEI(jj)
                                .PinNo = GLB_ExtSignal(ii).PinNo
                                .NoSetFlg = GLB_ExtSignal(ii).NoSetFlg
                                .CommunicationKind = GLB_ExtSignal(ii).CommunicationKind
                                .Irrever = GLB_ExtSignal(ii).Irrever
                                .SetPinNo = GLB_ExtSignal(ii).SetPinNo
                                .Point = GLB_ExtSignal(ii).Point
                                .Position.CommunicationSign = GLB_ExtSignal(ii).Position.CommunicationSign
                                .Position.CommunicationName = GLB_ExtSignal(ii).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_ExtSignal(ii).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_ExtSignal(ii).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_ExtSignal(ii).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_ExtSignal(ii).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_ExtSignal(ii).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_ExtSignal(ii).FullColse.CommunicationName
                            End With
                            jj += 1
                        End If
                End Select
            Next ii
            result = True
        Catch ex As Exception
            result = False
        End Try
Exit_Try:
        Return result
    End Function

    ''' <summary>
    ''' Colours the LI grid in two separate Try blocks. The first colours the logical rows by the
    ''' pin text in each row, and the second colours the extension rows by row position against the
    ''' I/O status input word. The return value reflects only the first block, and an error in the
    ''' second is ignored.
    ''' </summary>
    Private Function GetGridLIDataSet() As Boolean
        Dim result As Boolean = False
        Dim ii As Integer
        Dim Jj As Integer
        Try
            If Me.P_DispSig.pinLIO Then
                Dim mon_data As Long
                For ii = 0 To GridDataLI.Length - 1
                    With Me.dvgInpDataLI.Rows(ii)
                        mon_data = CLng(0)
                        ' Logical signals use items 34 to 41 with the same 1-based rule, taken
                        ' from the zero-padded pin text in the row. For example, "09" gives 9 \ 8
                        ' = 1 and 9 Mod 8 = 1, which is bit 0 of item 35.
                        Select Case .Cells.Item("dvgCIPinNoLI").Value \ 8
                            Case 0 : mon_data = GLB_Amplifier(34).Value
                            Case 1 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(35).Value
                                Else
                                    mon_data = GLB_Amplifier(34).Value
                                End If
                            Case 2 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(36).Value
                                Else
                                    mon_data = GLB_Amplifier(35).Value
                                End If
                            Case 3 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(37).Value
                                Else
                                    mon_data = GLB_Amplifier(36).Value
                                End If
                            Case 4 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(38).Value
                                Else
                                    mon_data = GLB_Amplifier(37).Value
                                End If
                            Case 5 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(39).Value
                                Else
                                    mon_data = GLB_Amplifier(38).Value
                                End If
                            Case 6 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(40).Value
                                Else
                                    mon_data = GLB_Amplifier(39).Value
                                End If
                            Case 7 : If .Cells.Item("dvgCIPinNoLI").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(41).Value
                                Else
                                    mon_data = GLB_Amplifier(40).Value
                                End If
                            Case Else
                                mon_data = 0
                        End Select
                        ' Pin 8 gives 8 \ 8 = 1 and 8 Mod 8 = 0, so it uses item 34 and bit 7. Pin
                        ' 17 gives 17 \ 8 = 2 and 17 Mod 8 = 1, so it uses item 36 and bit 0.
                        If IIf((mon_data And (1 << IIf(.Cells.Item("dvgCIPinNoLI").Value Mod 8 = 0, 7, .Cells.Item("dvgCIPinNoLI").Value Mod 8 - 1))) = 0, "0", "1") = "1" Then
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Red
                        Else
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Rose
                        End If
                    End With
                Next ii
            End If

            '   Glb0.PinNameSelection
            '   Glb0.PinDiSelectionPinCount"
            result = True
        Catch ex As Exception
            '   Not defined
            result = False
        End Try
        Try

            ' The extension signals take the rows right after the logical ones. ii equals
            ' GridDataLI.Length after the loop above completes, and it is 0 when logical signals
            ' are not shown.
            If Me.P_DispSig.pinExIO Then
                ' For example, the fourth extension row tests 2 ^ 3 = 8 in the input word.
                For Jj = 0 To GridDataEI.Length - 1
                    With Me.dvgInpDataLI.Rows(ii + Jj)
                        ' Extension signal Jj is bit Jj of the I/O status input word. The rows
                        ' must stay in bit order for this to line up.
                        If (GLB_AmplifierExt.Input And (2 ^ Jj)) = 0 Then
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Rose
                        Else
                            .Cells("dvgCIPinSignLI").Style = m_CellStyle_Red
                        End If
                    End With
                Next Jj
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Follows the same flow as GetGridLIData, but for dvgExpDataLO. It builds the lists with
    ''' GetGridLODataObject and GetGridEODataObject and recolours through GetGridLODataSet.
    ''' </summary>
    Private Function GetGridLOData(ByVal p_SyoriFlg As Boolean) As Boolean

        Dim i As Integer
        Dim JJ As Integer
        Static RowHeight_LO As Integer
        '*******************************************
        If Me.P_DispSig.pinLIO OrElse Me.P_DispSig.pinExIO Then

            With Me.dvgExpDataLO
                If Me.LoadFlg = False Then
                    .Height = m_BaseHeight
                    .Enabled = False
                    .RowCount = 1
                    Dim Inx As Integer = 0
                    .Rows(Inx).Cells("dvgCIPinSignLO").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNoLO").Value = ""
                    .Rows(Inx).Cells("dvgCIPinNameLO").Value = ""
                    RowHeight_LO = .Height \ m_RowsHeight    '現在の行表示で表示可能な行数（端数は０より大きい整数）
                    If (RowHeight_LO > 1) Then
                        RowHeight_LO -= 1
                    End If
                    If (RowHeight_LO > 0) Then
                        .RowCount = RowHeight_LO
                        .Rows(0).Selected = True    'データー位置をトップに移動においてみる
                    End If

                End If

            End With

            If p_SyoriFlg = True Then
                Dim result_LI As Boolean
                Dim result_IO As Boolean
                Dim InxPin(1) As Integer
                result_LI = GetGridLODataObject()
                result_IO = GetGridEODataObject()
                ' The call counts as a success when either output list was built. This value is
                ' replaced by GetGridLODataSet's result once rows are written.
                GetGridLOData = result_LI Or result_IO
                InxPin(0) = 0
                If Me.GridDataLO Is Nothing Then
                    InxPin(1) = 0
                Else
                    If Me.GridDataLO(InxPin(0)).PinNo < 0 Then
                        InxPin(1) = 0
                    Else
                        InxPin(1) = InxPin(1) + Me.GridDataLO.Length
                    End If
                End If
                If Me.GridDataEO Is Nothing Then
                    InxPin(1) = InxPin(1) + 0
                Else
                    If Me.GridDataEO(InxPin(0)).PinNo < 0 Then
                        InxPin(1) = InxPin(1) + 0
                    Else
                        InxPin(1) = InxPin(1) + Me.GridDataEO.Length
                    End If
                End If
                ' For example, with 10 placeholder rows, 3 logical and 2 extension outputs give a
                ' grid of 5 rows.
                If InxPin(1) <> 0 Then
                    '＊＊＊最初の処理(設定値)***************************************
                    If Me.LoadFlg = False Then

                        Dim Width As Integer = 0
                        With Me.dvgExpDataLO
                            Me.dvgExpDataLO.Enabled = True
                            If (InxPin(1) > RowHeight_LO) OrElse (InxPin(1) < RowHeight_LO) Then
                                Me.dvgExpDataLO.RowCount = InxPin(1)
                            End If
                            Me.dvgExpDataLO.ColumnHeadersHeight = m_RowsHeight
                            Me.dvgExpDataLO.ColumnHeadersDefaultCellStyle = Me.m_ColumnHeadersStyle
                            Me.dvgExpDataLO.DefaultCellStyle = Me.m_DefaultCellStyle
                        End With

                        'data str.
                        With Me.dvgCIPinSignLO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LO_PinSignHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinSingLO)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then Width += .Width
                        End With
                        With Me.dvgCIPinNoLO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LO_PinNoHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinNoLO)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                            If .Visible = True Then Width += .Width
                        End With
                        With Me.dvgCIPinNameLO
                            .HeaderText = rm.GetString("FrmMonitor_FrmMonitor_LO_PinNameHeader").ToString
                            .MinimumWidth = CInt(dvgInpData_Size.min)
                            .Width = CInt(dvgInpData_Size.PinNameLO)
                            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                            If .Visible = True Then Width += .Width
                        End With
                        Me.dvgExpDataLO.Width = Width + m_ScrollWidth
                    Else
                        If (InxPin(1) > RowHeight_LO) OrElse (InxPin(1) < RowHeight_LO) Then
                            Me.dvgExpDataLO.RowCount = InxPin(1)
                        End If
                    End If

                    If (Me.P_DispSig.pinLIO) Then

                        For JJ = 0 To Me.GridDataLO.Length - 1
                            With Me.dvgExpDataLO.Rows(JJ)
                                .Cells("dvgCIPinNoLO").Value = CStr(GridDataLO(JJ).PinNo).PadLeft(2, "0"c)
                                ' Logical outputs choose their sign and name by g_Mode like the
                                ' inputs, and a row is hidden only when its chosen sign is empty.
                                Select Case g_Mode
                                    Case 0
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataLO(JJ).Position.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataLO(JJ).Position.CommunicationName
                                    Case 1
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataLO(JJ).Speed.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataLO(JJ).Speed.CommunicationName
                                    Case 2
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataLO(JJ).Toruku.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataLO(JJ).Toruku.CommunicationName
                                    Case Else
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataLO(JJ).FullColse.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataLO(JJ).FullColse.CommunicationName
                                End Select
                                If .Cells("dvgCIPinSignLO").Value = "" Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            End With
                        Next JJ
                    End If

                    If (Me.P_DispSig.pinExIO) AndAlso (Not Me.GridDataEO Is Nothing) Then
                        ' JJ ends equal to GridDataLO.Length after the loop above, or stays 0 when
                        ' logical outputs are off, so the extension outputs begin directly after
                        ' the logical ones.
                        i = JJ
                        For JJ = 0 To GridDataEO.Length - 1
                            With Me.dvgExpDataLO.Rows(JJ + i)
                                .Cells("dvgCIPinNoLO").Value = CStr(GridDataEO(JJ).PinNo).PadLeft(2, "0"c)
                                Select Case g_Mode
                                    Case 0
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataEO(JJ).Position.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataEO(JJ).Position.CommunicationName
                                    Case 1
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataEO(JJ).Speed.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataEO(JJ).Speed.CommunicationName
                                    Case 2
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataEO(JJ).Toruku.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataEO(JJ).Toruku.CommunicationName
                                    Case Else
                                        .Cells("dvgCIPinSignLO").Value = Me.GridDataEO(JJ).FullColse.CommunicationSign
                                        .Cells("dvgCIPinNameLO").Value = Me.GridDataEO(JJ).FullColse.CommunicationName
                                End Select
                                If .Cells("dvgCIPinSignLO").Value = "" Then
                                    .Visible = False
                                Else
                                    .Visible = True
                                End If
                            End With
                        Next JJ
                    End If

                    Me.dvgExpDataLO.ColumnHeadersDefaultCellStyle = Me.ColumnHeaderDefaultCellStyle
                    '最初の通信結果へ(テスト中)
                    GetGridLOData = GetGridLODataSet()

                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Builds GridDataLO in two passes from the GLB_LogicalSignal entries of kind LO that are set,
    ''' in the same way as GetGridLIDataObject.
    ''' </summary>
    Private Function GetGridLODataObject() As Boolean
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            Dim max As Integer = -1
            If Me.P_DispSig.pinLIO Then
                For ii = 0 To GLB_LogicalSignal.Length - 1
                    Select Case GLB_LogicalSignal(ii).CommunicationKind
                        Case m_ExpCode4
                            If GLB_LogicalSignal(ii).NoSetFlg = False Then max += 1
                    End Select
                Next ii
            End If
            If max < 0 Then
                Exit Try
            End If
            ReDim GridDataLO(max)
            Dim jj As Integer
            jj = 0
            GridDataLO(jj).Initialize()
            For ii = 0 To GLB_LogicalSignal.Length - 1
                Select Case GLB_LogicalSignal(ii).CommunicationKind
                    Case m_ExpCode4
                        If GLB_LogicalSignal(ii).NoSetFlg = False Then
                            GridDataLO(jj).Initialize()
                            With GridDataLO(jj)
                                .PinNo = GLB_LogicalSignal(ii).PinNo
                                .NoSetFlg = GLB_LogicalSignal(ii).NoSetFlg
                                .CommunicationKind = GLB_LogicalSignal(ii).CommunicationKind
                                .Irrever = GLB_LogicalSignal(ii).Irrever
                                .SetPinNo = GLB_LogicalSignal(ii).SetPinNo
                                .Point = GLB_LogicalSignal(ii).Point
                                .Position.CommunicationSign = GLB_LogicalSignal(ii).Position.CommunicationSign
                                .Position.CommunicationName = GLB_LogicalSignal(ii).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_LogicalSignal(ii).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_LogicalSignal(ii).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_LogicalSignal(ii).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_LogicalSignal(ii).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_LogicalSignal(ii).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_LogicalSignal(ii).FullColse.CommunicationName
                            End With
                            jj += 1
                        End If
                End Select
            Next ii
            result = True
        Catch ex As Exception
            result = False
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' Builds GridDataEO from the GLB_ExtSignal entries of kind LO that are set. It scans only the
    ''' first GLB_ExtSignalCount entries, and only when extension display is on.
    ''' </summary>
    Private Function GetGridEODataObject() As Boolean
        Dim max_Ext As Integer
        Dim result As Boolean = False
        Try
            Dim ii As Integer
            Dim max As Integer = -1
            If Me.P_DispSig.pinExIO Then
                max_Ext = GLB_ExtSignalCount - 1
                For ii = 0 To max_Ext
                    Select Case GLB_ExtSignal(ii).CommunicationKind
                        Case m_ExpCode4
                            If GLB_ExtSignal(ii).NoSetFlg = False Then
                                max += 1
                            End If
                    End Select
                Next ii
            End If
            If max < 0 Then
                Exit Try
            End If
            ReDim GridDataEO(max)
            Dim jj As Integer
            jj = 0
            GridDataEO(jj).Initialize()
            For ii = 0 To max_Ext
                Select Case GLB_ExtSignal(ii).CommunicationKind
                    Case m_ExpCode4
                        If GLB_ExtSignal(ii).NoSetFlg = False Then
                            GridDataEO(jj).Initialize()
                            With GridDataEO(jj)
                                .PinNo = GLB_ExtSignal(ii).PinNo
                                .NoSetFlg = GLB_ExtSignal(ii).NoSetFlg
                                .CommunicationKind = GLB_ExtSignal(ii).CommunicationKind
                                .Irrever = GLB_ExtSignal(ii).Irrever
                                .SetPinNo = GLB_ExtSignal(ii).SetPinNo
                                .Point = GLB_ExtSignal(ii).Point
                                .Position.CommunicationSign = GLB_ExtSignal(ii).Position.CommunicationSign
                                .Position.CommunicationName = GLB_ExtSignal(ii).Position.CommunicationName
                                .Speed.CommunicationSign = GLB_ExtSignal(ii).Speed.CommunicationSign
                                .Speed.CommunicationName = GLB_ExtSignal(ii).Speed.CommunicationName
                                .Toruku.CommunicationSign = GLB_ExtSignal(ii).Toruku.CommunicationSign
                                .Toruku.CommunicationName = GLB_ExtSignal(ii).Toruku.CommunicationName
                                .FullColse.CommunicationSign = GLB_ExtSignal(ii).FullColse.CommunicationSign
                                .FullColse.CommunicationName = GLB_ExtSignal(ii).FullColse.CommunicationName
                            End With
                            jj += 1
                        End If
                End Select
            Next ii
            result = True
        Catch ex As Exception
            result = False
        End Try
Exit_Try:
        Return result
    End Function
    ''' <summary>
    ''' Recolours the LO grid the same way GetGridLIDataSet does the LI grid. Logical outputs are
    ''' matched by their pin text against items 34 to 41, and extension outputs by row position
    ''' against the I/O status output word.
    ''' </summary>
    Private Function GetGridLODataSet() As Boolean
        Dim result As Boolean = False
        Dim ii As Integer
        Dim Jj As Integer
        Try
            If Me.P_DispSig.pinLIO Then
                Dim mon_data As Long
                For ii = 0 To GridDataLO.Length - 1
                    With Me.dvgExpDataLO.Rows(ii)
                        mon_data = CLng(0)
                        ' Pin text "12" gives 12 \ 8 = 1 and 12 Mod 8 = 4, so it uses item 35 and
                        ' bit 3.
                        Select Case .Cells.Item("dvgCIPinNoLO").Value \ 8
                            Case 0 : mon_data = GLB_Amplifier(34).Value
                            Case 1 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(35).Value
                                Else
                                    mon_data = GLB_Amplifier(34).Value
                                End If
                            Case 2 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(36).Value
                                Else
                                    mon_data = GLB_Amplifier(35).Value
                                End If
                            Case 3 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(37).Value
                                Else
                                    mon_data = GLB_Amplifier(36).Value
                                End If
                            Case 4 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(38).Value
                                Else
                                    mon_data = GLB_Amplifier(37).Value
                                End If
                            Case 5 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(39).Value
                                Else
                                    mon_data = GLB_Amplifier(38).Value
                                End If
                            Case 6 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(40).Value
                                Else
                                    mon_data = GLB_Amplifier(39).Value
                                End If
                            Case 7 : If .Cells.Item("dvgCIPinNoLO").Value Mod 8 > 0 Then
                                    mon_data = GLB_Amplifier(41).Value
                                Else
                                    mon_data = GLB_Amplifier(40).Value
                                End If
                            Case Else
                                mon_data = 0
                        End Select
                        If IIf((mon_data And (1 << IIf(.Cells.Item("dvgCIPinNoLO").Value Mod 8 = 0, 7, .Cells.Item("dvgCIPinNoLO").Value Mod 8 - 1))) = 0, "0", "1") = "1" Then
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Red
                        Else
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Rose
                        End If
                    End With
                Next ii
            End If

            '   Glb0.PinNameSelection
            '   Glb0.PinDiSelectionPinCount"
            result = True
        Catch ex As Exception
            '   Not defined
            result = False
        End Try
        ' An error while colouring the extension outputs is swallowed and does not change the
        ' result set by the first block.
        Try

            If Me.P_DispSig.pinExIO Then
                For Jj = 0 To GridDataEO.Length - 1
                    With Me.dvgExpDataLO.Rows(ii + Jj)
                        ' Extension output Jj is bit Jj of the I/O status output word, in the row
                        ' after the logical outputs.
                        If (GLB_AmplifierExt.Output And (2 ^ Jj)) = 0 Then
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Rose
                        Else
                            .Cells("dvgCIPinSignLO").Style = m_CellStyle_Red
                        End If
                    End With
                Next Jj
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function
End Class
End Namespace
