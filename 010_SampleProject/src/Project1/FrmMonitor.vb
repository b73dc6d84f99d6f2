' Declares the state of a Windows Forms form: designer-managed controls, timers and grid columns,
' along with the flags, buffers and constants that other parts of the same partial class read and
' write. Most data buffers are dynamic arrays declared without bounds, so they stay Nothing until
' some code allocates them. Many of these arrays have a companion Integer field with the same name
' plus "_Redim". Fixed layout offsets, file suffixes, section titles and CSV column counts are
' compile-time constants, so changing one changes every place that uses it. Fonts and cell styles
' are kept as fields so that one instance can be shared across many cells.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO
Imports PANAMTool.VMCommon
Imports System.Threading
Imports System.IO
Imports System.Windows.Forms.DataVisualization
Imports PANATOOL

Imports System.ComponentModel

Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Standard designer container for non-visual components; it is declared here but not created,
    ''' so it stays Nothing until initialization code assigns it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Declaring the controls WithEvents lets methods in this class attach to their events through
    ''' Handles clauses, and rebinds those handlers whenever a field is assigned a new control.
    ''' </summary>
    Friend WithEvents lblSaftyTitle As System.Windows.Forms.Label
    Friend WithEvents btnChgHex As System.Windows.Forms.Button
    Friend WithEvents btnChgBin As System.Windows.Forms.Button
    Friend WithEvents lblSafetyByte As System.Windows.Forms.Label
    ''' <summary>
    ''' Both timers are WinForms timers, so their Tick events run on the UI thread and can touch the
    ''' controls directly without marshalling.
    ''' </summary>
    Friend WithEvents tmrScrCap As System.Windows.Forms.Timer
    Friend WithEvents tmrFrmClose As System.Windows.Forms.Timer
    Friend WithEvents dvgCPin As DataGridViewComboBoxColumn
    Friend WithEvents dvgCCount As DataGridViewTextBoxColumn
    Friend WithEvents CmdHomeOffset As System.Windows.Forms.Button

    ''' <summary>
    ''' A Graphics object holds an unmanaged drawing surface, so whichever code assigns this field
    ''' is responsible for disposing it.
    ''' </summary>
    Private picgraph As System.Drawing.Graphics
    Private fOnline As Boolean
    Private cmbSpeed As Integer
    Public fSafetyDisp As Boolean           'ウィンドウ表示
    Private SafetyDispMode As sDispMode
    Public fCompExtMonitor As Boolean       '拡張モニタ表示ﾁｪｯｸ
    ''' <summary>
    ''' fzDispExtMonitor has the same type and comment as fDispExtMonitor, so the class can hold two
    ''' copies of this on/off state at once; fPressEnable and fzPressEnable form a similar pair.
    ''' </summary>
    Private fDispExtMonitor As Boolean      '拡張モニタのオンオフ表示
    Private fzDispExtMonitor As Boolean      '拡張モニタのオンオフ表示
    Public fPressEnable As Boolean          'グラフエリアでマウスボタンON(クリック時)
    Private fzPressEnable As Boolean
    Private Const m_DefaultAbsoluteEncoder As Short = 1
    Private Const m_ExtSignalCount As Integer = 2
    Private fCmdStop As Boolean              '---サーボオフによる停止---
    ''' <summary>
    ''' Because the field is Shared, one value is held for the type, and every instance of this form
    ''' reads and writes the same mode.
    ''' </summary>
    Public Shared g_Mode As Integer           '---< MainMenu >---
    Private GetDateStopFlg As Boolean
    Private PinSetStopFlg As Boolean
    Private PlaySetStopFlg As Boolean
    ''' <summary>
    ''' These buf_ fields mirror the three stop flags above one for one, so a second copy of each
    ''' flag's state can be kept apart from the live value.
    ''' </summary>
    Private buf_GetDateStopFlg As Boolean
    Private buf_PinSetStopFlg As Boolean
    Private buf_PlaySetStopFlg As Boolean
    Private GridStartFlg As Integer
    Private TabFlg As Boolean
    Private MoveFlg As Boolean
    Public ConversionFlg As Boolean
    Private CsvMakeArrayFlg As Boolean
    Private m_MonitorSpdIndex As Short

    Private m_InSet As Integer
    Private m_OutSet As Integer
    Private m_InOut As String
    ''' <summary>
    ''' This is a Boolean array with no bounds, so it is Nothing until allocated; indexing it
    ''' earlier throws a NullReferenceException.
    ''' </summary>
    Private m_Set() As Boolean

    Private Const m_LineInterval As Integer = 3
    Private m_StartLinePoint As Long
    Private m_LastLinePoint As Long
    Private m_ReturnStartFlg As Boolean
    Private m_ReturnFlg As Integer
    Private m_AdvanceFlg As Integer
    Private m_NewOrAdd As Integer
    ''' <summary>
    ''' The constant is typed Long, so arithmetic with the Long counters m_SetCount and m_TimeNo
    ''' needs no widening.
    ''' </summary>
    Private Const m_WriteCount As Long = 1
    Private m_SetCount As Long
    Private m_ReadInFiles As String
    Private m_TimeNo As Long

    ''' <summary>
    ''' The three GridHighLow buffers match the _Redim counters at 104–106 by number; the Data1/2/3
    ''' suffix also matches the three height pairs at 124–129.
    ''' </summary>
    Private m_SetData1() As GridHighLow
    Private m_SetData2() As GridHighLow
    Private m_SetData3() As GridHighLow

    Private m_GroupFlg01 As Boolean
    Private m_GroupFlg02 As Boolean
    Private m_GroupFlg03 As Boolean
    Private m_RePlayStartFlg As Boolean
    Private m_LogFileName() As String
    Private m_PageCount As Integer
    ''' <summary>
    ''' Like m_WriteCount, this Long constant caps a page counter, but m_PageCount itself is only an
    ''' Integer.
    ''' </summary>
    Private Const m_MaxPageCount As Long = 10000
    Private Const m_IndexNo As Integer = 3
    Private Const m_VerKeta As Integer = 1
    Private Const m_MaxPointCount As Integer = 10           '　旧 50(10msの場合500msとなる)
    ''' <summary>
    ''' This evaluates at compile time to (63 * 4) − 1 = 252 − 1 = 251.
    ''' </summary>
    Private Const m_DateCount As Integer = (63 * 4) - 1     '　旧 255(63*4)-1

    ''' <summary>
    ''' These are two-dimensional arrays of Glb0.INAmplifier; each one has an Integer counter named
    ''' with the "_Redim" suffix (90, 92, 107), and all stay Nothing until ReDim is called.
    ''' </summary>
    Private m_HighLow(,) As Glb0.INAmplifier
    Private m_ExtHighLow(,) As Glb0.INAmplifier
    Private m_ExtHighLow_Redim As Integer
    Private m_ExtMonHighLow(,) As Glb0.INAmplifier
    Private m_ExtMonHighLow_Redim As Integer
    Private m_GetData1HighLow() As GridHighLow
    Private m_GetData2HighLow() As GridHighLow
    Private m_GetData3HighLow() As GridHighLow
    ''' <summary>
    ''' The _ForPut arrays have the same element type as m_GetData1..3HighLow, so a second set of
    ''' buffers of the same shape can be held beside them.
    ''' </summary>
    Private m_GetData1HighLow_ForPut() As GridHighLow
    Private m_GetData2HighLow_ForPut() As GridHighLow
    Private m_GetData3HighLow_ForPut() As GridHighLow
    Private m_GetAbsoluteEncoder() As Short

    Private m_RecPage As Integer     'Max Page No.
    Private m_SaiseiCsvPlotNo As Long

    Private m_SetData1_Redim As Integer
    Private m_SetData2_Redim As Integer
    Private m_SetData3_Redim As Integer
    Private m_HighLow_Redim As Integer
    Private m_GetData1HighLow_Redim As Integer
    Private m_GetData2HighLow_Redim As Integer
    Private m_GetData3HighLow_Redim As Integer
    Private m_GetData1HighLow_ForPut_Redim As Integer
    Private m_GetData2HighLow_ForPut_Redim As Integer
    Private m_GetData3HighLow_ForPut_Redim As Integer
    Private m_GetAbsoluteEncoder_Redim As Integer
    ''' <summary>
    ''' A DateTime field defaults to DateTime.MinValue, not Nothing, so an unset value cannot be
    ''' detected with an Is Nothing check; the same holds for p_dtpTime.
    ''' </summary>
    Private m_System_DateTimet As DateTime
    Private m_Data1Count As Long
    Private m_Data2Count As Long
    Private m_Data3Count As Long

    Private m_ResetFlg As Boolean
    Private Const m_WidthBasePoint As Integer = 15
    Private Const m_WidthUpPoint As Integer = 150
    Private Const m_HeightUpPoint As Integer = 22
    ''' <summary>
    ''' Each low point sits 8 pixels below its high point (38−30, 60−52, 82−74), and each series is
    ''' 22 pixels below the one before (30→52→74), which equals m_HeightUpPoint.
    ''' </summary>
    Private Const m_HeightData1Point_L As Integer = 38 'Scale High Point - Low Point
    Private Const m_HeightData2Point_L As Integer = 60 'Scale Point - Low Point
    Private Const m_HeightData3Point_L As Integer = 82 'Scale Point - Low Point
    Private Const m_HeightData1Point_H As Integer = 30
    Private Const m_HeightData2Point_H As Integer = 52
    Private Const m_HeightData3Point_H As Integer = 74

    Private ScrollFlg As Boolean
    Private RePlayFlg As Boolean
    Private ListSetFlg As Boolean

    Private GridDataDropDown() As GridDrop

    ' --------------------------------------------------------------------------------------------------------------------------------------
    ' ---< ドロップダウンリストのカテゴリ >---
    ' --------------------------------------------------------------------------------------------------------------------------------------
    ' モータ情報 以外は 5msで処理
    ' モータ情報 は   1msのPosUnitMon1で処理（両系を取得する為)
    ' DI         フォトカプラ入力の取り込み 5msで処理
    ' PI         モータ電圧関連 取り込み 5msで処理
    ' DO         フォトカプラ出力の取り込み 5msで処理
    ' AI         アナログ入力の取り込み    110msで処理
    ' --------------------------------------------------------------------------------------------------------------------------------------
    Private Const m_MoTorKey As String = "MT"
    ''' <summary>
    ''' Each category key is a fixed two-letter string; any code that matches against these keys
    ''' must use exactly these characters.
    ''' </summary>
    Private Const m_PinVoltageKey As String = "VO"
    Private Const m_EnkodaKey As String = "EK"
    Private Const m_CommandmentKey As String = "CD"
    Private Const m_EtcKey As String = "ER"
    ''' <summary>
    ''' Both counts are compile-time constants, so every use of them is fixed when the code is
    ''' compiled.
    ''' </summary>
    Private Const m_PinCount As Integer = 3
    Private Const m_OutSideCount As Integer = 1

    Private Const m_ScaleAbsPoint As Integer = 14
    ''' <summary>
    ''' The GridAmplifier arrays and the GridPara arrays at 163–169 are separate element types, so
    ''' code that fills one family cannot pass its arrays as the other.
    ''' </summary>
    Private GridDataPin() As GridAmplifier
    Private GridDataMoTor() As GridAmplifier
    Private GridDataPinVoltage() As GridAmplifier
    Private GridDataEtc() As GridAmplifier
    Private GridDataOutSide() As GridAmplifier
    Private GridDataEnkoda() As GridAmplifier
    Private GridDataCommandment() As GridAmplifier
    Private GridDataDI() As GridPara
    Private GridDataDO() As GridPara
    Private GridDataAI() As GridPara
    Private GridDataLI() As GridPara
    Private GridDataLO() As GridPara
    Private GridDataEI() As GridPara
    Private GridDataEO() As GridPara
    ''' <summary>
    ''' This is a fixed base name with no folder or extension attached.
    ''' </summary>
    Private Const m_UsrFileName As String = "users"

    ' --------------------------------------------------------------------------------------
    ' ------------< Amp Request Start Data Number >-----------------------------------------
    ' --------------------------------------------------------------------------------------
    Private Const m_AmpPIStart As Integer = 6

    ''' <summary>
    ''' Amp start numbers are 6 (PI), 7 (DO) and 12 (OUTSIDE), in that order.
    ''' </summary>
    Private Const m_AmpDOStart As Integer = 7

    Private Const m_AmpOUTSIDEStart As Integer = 12

    Private Const m_ExtAmpCDITEMEncoderPulse As Integer = 4

    ' ------------------
    ' Window size values
    ' ------------------
    Private Const m_BaseHeight As Integer = 235
    ''' <summary>
    ''' These are plain pixel counts; m_RowsHeight, m_AmpRowsHeight and m_PinRowsHeight are separate
    ''' constants, so each row type can be sized on its own.
    ''' </summary>
    Private Const m_RowsHeight As Integer = 20
    Private Const m_ScrollWidth As Integer = 22
    Private Const m_ScrollHeight As Integer = 16
    Private Const m_AmpRowsHeight As Integer = 20
    Private Const m_PinRowsHeight As Integer = 30
    Private Const m_BasePinHeight As Integer = 97           '(145-48)
    Private Const m_MotorHeight As Integer = 108
    Private Const m_DOHeight As Integer = 171

    ' ----------------------------------------------
    ' File suffix values for the various file types
    ' ----------------------------------------------
    Private Const m_LogFileIndex As String = "PinLog"
    ''' <summary>
    ''' Together with m_LogFileIndex, these three suffixes tell the log, monitor and pin file types
    ''' apart.
    ''' </summary>
    Private Const m_MonFileIndex As String = "MonData"
    Private Const m_PinFileIndex As String = "PinData"

    ''' <summary>
    ''' The input and output codes pair up by their digit: 1 is DI/DO, 2 is PI/PO, 3 is AI/AO, and 4
    ''' is LI/LO at 215–216.
    ''' </summary>
    Private Const m_InpCode1 As String = "DI"
    Private Const m_InpCode2 As String = "PI"
    Private Const m_InpCode3 As String = "AI"
    Private Const m_ExpCode1 As String = "DO"
    Private Const m_ExpCode2 As String = "PO"
    Private Const m_ExpCode3 As String = "AO"
    ''' <summary>
    ''' Unlike the strings around it, this field is not Const, so it starts as Nothing and can be
    ''' set at run time.
    ''' </summary>
    Private m_NotDefined As String
    ''' <summary>
    ''' These section titles are exact uppercase strings, including the spelling "INFOMATION", so
    ''' any text compared against them must match character for character.
    ''' </summary>
    Private Const m_NameSelection As String = "PIN NAME SELECTION"
    Private Const m_DoSelection As String = "PIN DO SELECTION"
    Private Const m_DiException As String = "PIN DI EXCEPTION"
    Private Const m_DiSelection As String = "PIN DI SELECTION"
    Private Const m_Assign As String = "CN5 PIN ASSIGN"
    Private Const m_InpCode4 As String = "LI"
    Private Const m_ExpCode4 As String = "LO"
    Private Const m_CN8_Assign As String = "CN8 PIN ASSIGN"
    Private Const m_Logical As String = "LOGICAL SIGNAL"
    Private Const m_ExtLogical As String = "EXT SIGNAL"
    Private Const m_ScaleSelection As String = "SCALE SELECTION"
    Private Const m_MonitorSelection As String = "MONITOR SELECTION"
    Private Const m_PosInException As String = "POS IN EXCEPTION"
    Private Const m_PosInLogicException As String = "POS IN LOGIC EXCEPTION"
    Private Const m_PosOutException As String = "POS OUT EXCEPTION"
    Private Const m_PinInfomation As String = "PIN INFOMATION"

    ' ---< NUMBER OF STRINGS TO DISPLAY INSIDE THE .CSV FILE LOG >---
    Private Const m_BaseDateCount As Integer = 13
    Private Const m_AssignDateCount As Integer = 13
    Private Const m_DiSelectionDateCount As Integer = 4
    Private Const m_DiExceptionDateCount As Integer = 2
    Private Const m_DoSelectionDateCount As Integer = 4
    Private Const m_NameSelectionDateCount As Integer = 2
    Private Const m_MonitorSelectionDateCount As Integer = 5

    ''' <summary>
    ''' Font objects wrap GDI handles and are disposable, so keeping them in fields lets every cell
    ''' share one instance instead of creating one per cell.
    ''' </summary>
    Private m_ItemFont As System.Drawing.Font
    Private m_ItemFont2 As System.Drawing.Font
    Private m_ItemFont3 As System.Drawing.Font
    Private m_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle
    Private m_DefaultCellStyle2 As System.Windows.Forms.DataGridViewCellStyle
    Private m_ColumnHeadersStyle As System.Windows.Forms.DataGridViewCellStyle
    Private m_ColumnHeadersStyle2 As System.Windows.Forms.DataGridViewCellStyle
    ''' <summary>
    ''' The Rose, Red and Control cell styles are separate instances, so a change to one style's
    ''' properties does not affect the other two.
    ''' </summary>
    Private m_CellStyle_Rose As System.Windows.Forms.DataGridViewCellStyle
    Private m_CellStyle_Red As System.Windows.Forms.DataGridViewCellStyle
    Private m_CellStyle_Control As System.Windows.Forms.DataGridViewCellStyle
    Private ColumnHeaderDefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle

    ' -------------------------------------------------------------------------------
    ' ----< Variables to save the current selectable ListBox Name Selection >--------
    ' -------------------------------------------------------------------------------
    Private dvgPinDataShingouNameComboBox As System.Windows.Forms.DataGridViewComboBoxEditingControl

    ''' <summary>
    ''' Like m_System_DateTimet, this starts at DateTime.MinValue until code assigns it.
    ''' </summary>
    Private p_dtpTime As DateTime

End Class
End Namespace
