' Declares a designer-generated partial form class. It holds the form's control fields, two public
' scale constants, drawing and mouse state fields, and references to two other forms. The
' constructor builds every control through InitializeComponent, then attaches the form to Panaterm
' as its MDI parent and shows that parent. The form itself is left hidden, so the caller must call
' Show on it.
Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmFft
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Disposing is True when Dispose() is called explicitly, so the managed components are
        ' released only then and not on the finalizer path. The components field stays Nothing
        ' when no designer component needed a container, which the IsNot check guards against.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's window handle and its child controls are
        ' released even when components is Nothing.
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents lets handlers in the other part of this partial class bind
    ''' to them with Handles clauses. Removing WithEvents would break those bindings when they are
    ''' compiled.
    ''' </summary>
    Public WithEvents ToolTip1 As ToolTip
    Public PrintDialogPrint As System.Windows.Forms.PrintDialog
    Public WithEvents OptLoc As System.Windows.Forms.RadioButton
    Public WithEvents OptAll As System.Windows.Forms.RadioButton
    Public WithEvents CmdPeak As System.Windows.Forms.Button
    Public WithEvents ChkPeak As System.Windows.Forms.CheckBox
    Public WithEvents FrmSearch As System.Windows.Forms.GroupBox
    Public WithEvents ChkCov As System.Windows.Forms.CheckBox
    Public WithEvents LblCovFrq As System.Windows.Forms.Label
    Public WithEvents FramCut As System.Windows.Forms.GroupBox
    Public WithEvents FramGrpOpt As System.Windows.Forms.GroupBox
    Public WithEvents VScrool As System.Windows.Forms.VScrollBar
    Public WithEvents PicGrp As System.Windows.Forms.Panel
    Public WithEvents ChkCsr As System.Windows.Forms.CheckBox
    Friend WithEvents TimMeasurement As System.Windows.Forms.Timer
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RadioMode1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioMode0 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioMode2 As System.Windows.Forms.RadioButton
    Friend WithEvents CmbWindow As NumericUpDownEx
    Friend WithEvents TimGain As System.Windows.Forms.Timer
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents FileLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents Save As System.Windows.Forms.ToolStripButton
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToReference As System.Windows.Forms.ToolStripButton
    Friend WithEvents EnaRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents Escape As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SokuTei As System.Windows.Forms.ToolStripButton
    Friend WithEvents Kaiseki As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents callHelp As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolStripLabel7 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents MesureGet As System.Windows.Forms.ToolStripButton
    Friend WithEvents RadioMode3 As System.Windows.Forms.RadioButton
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer

#Region "'定数'"

    Public Const BASESCALE_X As Integer = 6800
    Public Const BASESCALE_Y As Integer = 5600

#End Region
#Region "'メンバー変数'"
    Dim PVT_ParaPopFlg As Boolean = False       'トグルバー チェックフラグ 一時退避
    Private FrmFftActive As Boolean = False          'FFT画面アクティブ状態

    Dim Picture1Bitmap As Bitmap
    Dim Picture1Bitmap_bak As Bitmap
    Dim Picture1Bitmap_boxback As Bitmap
    ''' <summary>
    ''' CurIndex starts at -1 before any assignment, a value that no zero-based index can take.
    ''' </summary>
    Dim CurIndex As Short = -1
    Dim CurMouseDownX As Single
    Dim CurMouseDownY As Single
    Private SomeDataIsReady As Boolean
    Private ConditionIsReady As Boolean

    ''' <summary>
    ''' HScr(3) and VScr(3) each hold four elements, indices 0 to 3. Every element is Nothing until
    ''' code fills it, since nothing in this class's shown code creates TrackBar instances for these
    ''' arrays.
    ''' </summary>
    Public HScr(3) As TrackBar
    Public VScr(3) As TrackBar

#End Region

    ''' <summary>
    ''' FrmSokuTei and FrmKaiSeki are declared but never created here, so both are Nothing until
    ''' another member assigns them.
    ''' </summary>
    Private FrmSokuTei As FrmSokuTei
    Private FrmKaiSeki As FrmFFTGain
    '20090907 解析時にデータを選択する定数 Add----------------------Start------
    '20090907 解析時にデータを選択する定数 Add--------------------------End------
    Dim GainFlg As Boolean
    Dim PVT_Smoothing As Integer = 12
    ''' <summary>
    ''' InitializeComponent runs first so every control field above exists before the form is
    ''' attached to its parent. Setting MdiParent throws if Welvarex's IsMdiContainer is False.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        Me.MdiParent = Panaterm
        ' The parent is shown after MdiParent is assigned, so the MDI container is visible before
        ' this child form is displayed.
        Panaterm.Show()

    End Sub
End Class
End Namespace
