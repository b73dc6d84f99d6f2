' Declares the members of the parameter window form: a tooltip, several timers, a print dialog, a
' status label, parameter menu items, and private state for activation, grid data, cell-event
' suppression and minimum size. The constructor builds the controls, attaches the form as an MDI
' child of Panaterm and shows that parent. Dispose releases the designer component container
' before the base form is disposed.
Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Math
Imports Minas6ToolComm
Imports System.Text
Imports System.Management
Namespace Project1
''' <summary>
''' パラメータ画面クラス
''' </summary>
''' <remarks></remarks>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmPara
	Inherits System.Windows.Forms.Form

	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer

	''' <summary>
	''' The timers are declared WithEvents so that Handles clauses in this class can bind to their
	''' Tick events.
	''' </summary>
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents TimReDisp As System.Windows.Forms.Timer
	Public WithEvents TimDispDataSource As System.Windows.Forms.Timer
	Public WithEvents TimReShow As System.Windows.Forms.Timer
	Public WithEvents TimMsgParaNotSend As System.Windows.Forms.Timer
	Public WithEvents TimShowValidAfterBoot As System.Windows.Forms.Timer
    ''' <summary>
    ''' The print dialog is not declared WithEvents, so no Handles clause can bind to its events
    ''' through this field.
    ''' </summary>
    Public printDialog1Print As System.Windows.Forms.PrintDialog

    Public WithEvents LblMsgWrite As System.Windows.Forms.Label
    Public WithEvents MnuPrmHoZon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmHoZonOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmYomiDashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmYomiDashiOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmKiTeiChi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuUsrPrmSouShin As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
    Friend WithEvents TimReSize As System.Windows.Forms.Timer

#Region "メンバー変数"
    Private FrmParaActive As Boolean    ' FrmParaがアクティベートされているかのフラグ
    Private ComError As Boolean 'False'での初期化は禁止
    Private Cursor_Renamed As Short

    ' 入力デバイス(PC,DUP,MOD,IO)HEX値表示クラス
    Private PVT_HexBitValue As Integer  ' HEX値
    Private PVT_HexBitCursor As Short   ' HEX値表示クラスのインデックス
    Private PVT_DisablePaFocusControl As Boolean

    Private LoadFlg As Boolean = False      'CellValidatedイベント発生制御用(通常動作時=False、データ読込中=True)
    Private StopFlg As Boolean      'CellEnterイベント発生制御用(停止中:True、停止中以外:False)
    Private NodeFlg As Boolean = False

    Private DefMinWidth As Integer = 780  'フォーム最小幅
    Private DefMinHeight As Integer = 310 'フォーム最小高

    ''' <summary>
    ''' The array stays Nothing until it is assigned, so any code reading it must first check it or
    ''' size it.
    ''' </summary>
    Private GridData() As GridPara
    Private GridPoolData As Double
    Private GridChkRow As Integer
    Private GridStartFlg As Integer

    '--- SCNC add
    Private strIniName As String = "INI\WELVAREX.INI"
    Private EditBuf As String
    Private EnterRow As Integer
    '--- End

    ''' <summary>Range Outパラメータ一覧</summary>
    ''' <remarks></remarks>
    Private RangeOutParas As String = ""

#End Region

#Region "FrmPara()"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' フォームの初期化
        InitializeComponent()
        ' Welvarex must be an MDI container, or setting MdiParent throws an ArgumentException. This
        ' has to run after InitializeComponent so the child form's controls exist before it is
        ' attached.
        Me.MdiParent = Panaterm
        ' This shows only the parent; the child form itself is not shown here, so the caller still
        ' has to call Show on it.
        Panaterm.Show()

    End Sub
#End Region

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		' When Disposing is False, the managed components are left alone and only the base cleanup
		' runs.
		If Disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		' This runs on both paths, so the base form always releases its own resources.
		MyBase.Dispose(Disposing)
	End Sub

End Class

End Namespace
