' Designer-side half of a Windows Forms MDI child window. Its fields hold the child controls,
' parallel per-row control arrays, saved limit values, parameter arrays, cell styles, fonts and
' colours for the other half of the class. The constructor builds the controls, then attaches the
' form to the application's MDI parent and shows that parent. Dispose releases the designer's
' component container before the base form's disposal. A shell32 P/Invoke for finding an
' associated executable is also declared here.
Imports System.Threading
Imports System.Text
Imports Gantry

Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The native side writes the associated executable's path into lpResult, so the StringBuilder
    ''' needs enough capacity before the call; a return value above 32 means success.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="FindExecutable")> _
    Public Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As System.Text.StringBuilder) As Int32
    End Function

#Region "Controls"
    ''' <summary>
    ''' Owns non-control components such as the timers and tooltip. It is released in Dispose and
    ''' may be Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents TimReDisp As System.Windows.Forms.Timer
    Public printDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents MnuPrmZyuShin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuUsrPrmSouShin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuEepromKakiKomi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Friend WithEvents lblNowValueTxt02 As System.Windows.Forms.Label
    Friend WithEvents lblNowValueTxt01 As System.Windows.Forms.Label
    Friend WithEvents lblNowValue00 As System.Windows.Forms.Label
    Friend WithEvents lblNowValue04 As System.Windows.Forms.Label
    Friend WithEvents lblNowValue03 As System.Windows.Forms.Label
    Friend WithEvents lblNowValue02 As System.Windows.Forms.Label
    Friend WithEvents lblNowValue01 As System.Windows.Forms.Label
    Friend WithEvents lblWarn00 As System.Windows.Forms.Label
    Friend WithEvents lblWarn04 As System.Windows.Forms.Label
    Friend WithEvents lblWarn03 As System.Windows.Forms.Label
    Friend WithEvents lblWarn02 As System.Windows.Forms.Label
    Friend WithEvents lblWarn01 As System.Windows.Forms.Label
    Friend WithEvents TimShowData As System.Windows.Forms.Timer
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
#End Region

#Region "Members"
    ''' <summary>
    ''' Two-character string tags used as item-type codes. The four values are all different, so a
    ''' plain string comparison tells them apart.
    ''' </summary>
    Private Const Type_Condition As String = "CD"
    Private Const Type_Slider As String = "SL"
    Private Const Type_M_Inertia As String = "IM"
    Private Const Type_M_Torque As String = "TM"

    Private LoadFlg As Boolean = False
    Private bDispFlag As Boolean = False
    Private fOnline As Boolean
    Private fActiveFunc As Boolean


    ''' <summary>
    ''' Holds one array plus five separate bitmaps, numbered 00 to 04 like the five value and
    ''' warning labels above.
    ''' </summary>
    Private PicSliderBitmap As Bitmap()
    Private PicSliderBitmap00 As Bitmap
    Private PicSliderBitmap01 As Bitmap
    Private PicSliderBitmap02 As Bitmap
    Private PicSliderBitmap03 As Bitmap
    Private PicSliderBitmap04 As Bitmap

    ''' <summary>
    ''' Per-row controls kept in separate arrays. A row is spread across several arrays, so adding
    ''' or removing one means changing each of them.
    ''' </summary>
    Private tblSliderList As TableLayoutPanel()
    Private pnlSliderList As Panel()
    Private lblNameList As Label()
    Private lblUnitList As Label()
    Private lblNowValueTxtList As Label()
    Private lblNowValueList As Label()
    Private lblUpperList As Label()
    Private nudUpperList As NumericUpDownEx2()
    Private lblLowerList As Label()
    Private nudLowerList As NumericUpDownEx2()
    Private lblWarnList As Label()
    Private lblConditionList As Label()
    Private nudConditionList As NumericUpDownEx2()

    ''' <summary>
    ''' Double values stored beside the upper, lower and condition spin-box arrays.
    ''' </summary>
    Private preUpperList As Double()
    Private preLowerList As Double()
    Private preConditionList As Double()

    ''' <summary>
    ''' Both factors start at 1, meaning no scaling until they are changed.
    ''' </summary>
    Private ScaleX As Single = 1 ' スケーリングファクター
    Private ScaleY As Single = 1 ' スケーリングファクター
    Private Indexlist As Integer()
    Private PVT_SliderItem() As SliderDrowItem
    Private PVT_MonitorValue As Integer = 0

    Private Paras_DiagPara() As Glb0.Para
    Private Paras_UpperLimit() As Glb0.Para
    Private Paras_LowerLimit() As Glb0.Para
    Private Paras_Condition() As Glb0.Para

    Private m_DefaultCellStyle As System.Windows.Forms.DataGridViewCellStyle
    Private m_CellStyle_Rose As System.Windows.Forms.DataGridViewCellStyle
    Private m_CellStyle_Red As System.Windows.Forms.DataGridViewCellStyle

    Private m_MonitorFont As Font
    Private m_SliderFont As Font

    Private BackColor_Red As Color
    Private BackColor_LightGray As Color
    Private BackColor_Rose As Color
    Private BackColor_Window As Color
    Private BackColor_LightBlue As Color
    Private BackColor_Green As Color
    Private BackColor_Yellow As Color
    Private BackColor_Black As Color

#End Region

#Region "Constructor"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' InitializeComponent must run first so the controls exist before the form is attached to
        ' a parent.
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        Me.MdiParent = My.Forms.Panaterm
        ' Setting MdiParent throws unless that form is an MDI container. Showing the parent makes
        ' sure the child has a visible host.
        My.Forms.Panaterm.Show()

    End Sub
#End Region

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The check skips disposal when the designer created no components, and managed objects
        ' are released only on the Disposing path.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call always runs, so the form's own handle and child controls are released on
        ' either path.
        MyBase.Dispose(Disposing)
    End Sub
End Class
End Namespace
