' Declares the designer half of a partial Windows Forms form, along with the private state it
' holds. That state covers its timers, labels, layout panels and toolbar items, grid cell styles,
' and bitmaps and arrays for a cycle monitor display. Only Dispose has logic here. It releases the
' designer component container and then the base form. All the other members are declarations
' whose values start at their type defaults.
Imports DataGridViewNumericUpDownElements
Imports FFTTuning
Imports System.Threading
Imports System.Runtime.InteropServices
Imports Minas6ToolComm.CommMinasProtocol
Imports Minas6ToolComm.Structures
Imports System.Windows.Forms.DataVisualization.Charting


Namespace Project1
''' <summary>
''' 測定制御
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes the base form's cleanup run even if disposing the component
        ' container throws.
        Try
            ' The container is only disposed on an explicit Dispose call, where disposing is True.
            ' The null check covers a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Passing disposing through lets the base Form apply the same
            ' explicit-versus-finalizer distinction to its own resources.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the timers WithEvents lets Handles clauses bind their Tick events.
    ''' </summary>
    Friend WithEvents TimShowInit As System.Windows.Forms.Timer
    Friend WithEvents TimShowDataSource As System.Windows.Forms.Timer
    Friend WithEvents TimShowNotSend As System.Windows.Forms.Timer
    Friend WithEvents TimReDisp As System.Windows.Forms.Timer
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlRtexCom As System.Windows.Forms.Panel
    Friend WithEvents grbCycleMon As System.Windows.Forms.GroupBox
    Friend WithEvents chbInclude As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' The numbered suffixes _4 and _5 mirror the unbounded arrays tlpCycleSet, lblCycleTitle,
    ''' lblCycleData and lblCycleUnit declared further down.
    ''' </summary>
    Friend WithEvents tlpCycleSet_5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCycleTitle_5 As System.Windows.Forms.Label
    Friend WithEvents lblCycleData_5 As System.Windows.Forms.Label
    Friend WithEvents lblCycleUnit_5 As System.Windows.Forms.Label
    Friend WithEvents tlpCycleSet_4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblCycleTitle_4 As System.Windows.Forms.Label
    Friend WithEvents lblCycleData_4 As System.Windows.Forms.Label
    Friend WithEvents lblCycleUnit_4 As System.Windows.Forms.Label
    Friend WithEvents lblCycleUnit_3 As System.Windows.Forms.Label
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lblCycleNote As System.Windows.Forms.Label
    Friend WithEvents lblMonitorNote As System.Windows.Forms.Label
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer

    '-----------------------------------------------------------------------------------
    ' 変数定義（LOCAL）
    '-----------------------------------------------------------------------------------

    Private StopFlg As Boolean
    ''' <summary>
    ''' Like StopFlg, this flag starts False.
    ''' </summary>
    Private fOnline As Boolean

    ''' <summary>
    ''' These styles are split into value-cell styles and row styles. The value styles come in init,
    ''' normal and button variants, and the row styles in init, normal and title variants.
    ''' </summary>
    Private ValStyle_Init As DataGridViewCellStyle
    Private ValStyle_Normal As DataGridViewCellStyle
    Private ValStyle_Button As DataGridViewCellStyle
    Private RowStyle_Init As DataGridViewCellStyle
    Private RowStyle_Normal As DataGridViewCellStyle
    Private RowStyle_Title As DataGridViewCellStyle

    ''' <summary>
    ''' As Const strings these are fixed at compile time, so they can serve as Select Case labels.
    ''' </summary>
    Private Const KIND_COMBO As String = "COMBO"
    Private Const KIND_SPIN As String = "SPIN"
    Private Const KIND_CODE As String = "CODE"
    Private Const KIND_TITLE As String = "TITLE"
    Private Const TYPE_BIT As String = "BIT"
    Private LimitSettings As List(Of String)

    Private FrmRtexCode As FrmRtexMonCode

    Private pAssortDef As Integer
    Private pNoDef As Integer
    Private pAssortRate As Integer
    Private pNoRate As Integer
    Private pAssortExt As Integer
    Private pNoExt As Integer


    '-----------------------------------------------------------------------------------
    ' 変数定義（機能設定）
    '-----------------------------------------------------------------------------------


    ' サイクル測定用
    Private PicCyclelMonitor As Bitmap          ' モニタ描画用
    ''' <summary>
    ''' These sit beside PicCyclelMonitor as separate normal and warning bitmaps. All three are
    ''' Nothing until assigned.
    ''' </summary>
    Private PicCyclelMonitor_Normal As Bitmap   ' モニタ描画用 (通常時)
    Private PicCyclelMonitor_Warn As Bitmap     ' モニタ描画用 (異常時)

    ' 通信波形モニタ用


    Private Const mMeasureAssort As Integer = 7       ' デフォルト設定保存の際に測定モードを選択する際の分類番号（仮）
    ''' <summary>
    ''' This number is paired with mMeasureAssort, which its comment marks as provisional.
    ''' </summary>
    Private Const mMeasureNo As Integer = 99

    ' カスタムレイアウト対応
    Private tlpCycleSet() As TableLayoutPanel
    ''' <summary>
    ''' These arrays are declared without bounds, so each is Nothing until it is assigned or
    ''' ReDim'd.
    ''' </summary>
    Private lblCycleTitle() As Label
    Private lblCycleData() As Label
    Private lblCycleUnit() As Label
    Private CycleData() As Double

    ' 連続測定の測定間隔
    Private pCycle_Time As Double


    ''' <summary>
    ''' These are Integer constants, while pCycle_Time is a Double, so assigning either one widens
    ''' without loss.
    ''' </summary>
    Private Const mCycle_Time_500 As Integer = 500
    Private Const mCycle_Time_1000 As Integer = 1000



    '-----------------------------------------------------------------------------------
    ' 外部変数定義
    '-----------------------------------------------------------------------------------
    Public fCompCycleCmd As Boolean


End Class
End Namespace
