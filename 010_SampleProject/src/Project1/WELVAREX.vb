Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Friend Class Welvarex
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "

    'Windows フォーム デザイナで必要です。

    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' There are two independent sets of common dialogs, ComDlg* and CDHelp*. Settings chosen in
    ''' one set, such as a folder or a font, do not carry over to the other.
    ''' </summary>
    Public ComDlgOpen As System.Windows.Forms.OpenFileDialog
    Public ComDlgSave As System.Windows.Forms.SaveFileDialog
    Public ComDlgFont As System.Windows.Forms.FontDialog
    Public ComDlgColor As System.Windows.Forms.ColorDialog
    Public ComDlgPrint As System.Windows.Forms.PrintDialog
    Public CDHelpOpen As System.Windows.Forms.OpenFileDialog
    Public CDHelpSave As System.Windows.Forms.SaveFileDialog
    Public CDHelpFont As System.Windows.Forms.FontDialog
    Public CDHelpColor As System.Windows.Forms.ColorDialog
    Public CDHelpPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents PBar As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, and only while that thread pumps
    ''' messages. A long blocking call in any handler delays the heartbeat and every other timer on
    ''' this form.
    ''' </summary>
    Friend WithEvents ComHeartBeat As System.Windows.Forms.Timer
    Friend WithEvents _MnuHyouji_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_Oya As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuTool_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSepa_0 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuSepa_9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lblComStatus As System.Windows.Forms.Label
    Friend WithEvents lblMesText As System.Windows.Forms.Label
    Friend WithEvents PicComConnect As System.Windows.Forms.PictureBox
    Friend WithEvents PicComDisconnect As System.Windows.Forms.PictureBox
    Friend WithEvents _MnuSeTtei_4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuCulture_0 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuCulture_1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuCulture_2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuMelbetecHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents MnuDspWelcome As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuSepa_A As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents _MnuCulture_3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _MnuHyouji_16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComRetry As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PicComWaiting As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' The preview dialog shows only the document assigned to it. Without one, there is nothing to
    ''' show.
    ''' </summary>
    Friend WithEvents ComDlgPreview As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuToClipBoard As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents _MnuHyouji_7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuSeTtei_5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_22 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_21 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuSeTtei_6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_23 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_24 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_25 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_26 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_27 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents _MnuHyouji_28 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem20 As System.Windows.Forms.ToolStripMenuItem

#End Region

    Private FrmWelvarexActive As Boolean
    Private exechkf As Boolean
    Private PVT_WelcomeProc As System.Diagnostics.Process
    Private PVT_WelcomeF As Boolean
    Private PVT_InfoProc As System.Diagnostics.Process
    Private PVT_InfoF As Boolean
    ''' <summary>
    ''' These Boolean flags start as False, and PVT_ToDoAfterAllClose starts as 0, until something
    ''' assigns them.
    ''' </summary>
    Private PVT_CloseGoing As Boolean
    Private PVT_ToDoAfterAllClose As Short
    Private strIniName As String
    Private pHyoujiWait As Boolean
    ''' <summary>
    ''' These arrays are declared without bounds and stay Nothing until they are filled. Indexing
    ''' any of them before that throws a NullReferenceException.
    ''' </summary>
    Public MnuHyouji() As System.Windows.Forms.ToolStripMenuItem
    Public MnuSeTtei() As System.Windows.Forms.ToolStripMenuItem
    Public MnuWin() As System.Windows.Forms.ToolStripMenuItem
    Public MnuTool() As System.Windows.Forms.ToolStripMenuItem
    Public MnuCulture() As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The two heartbeat periods are chosen by link type. The wireless one is twice the USB one
    ''' (1000 against 500), so the wireless check fires half as often.
    ''' </summary>
    Private Const HeartBeat_USB As Integer = 500
    Private Const HeartBeat_WIFI As Integer = 1000
    ''' <summary>
    ''' This stays Nothing until a resource manager is assigned. Any lookup through it before then
    ''' throws.
    ''' </summary>
    Private PVT_ResourceFrm As System.Resources.ResourceManager
    Private PVT_DispMonOprErrF As Boolean
    Private Const ExtInputSignal_Limit As Integer = 32
    ''' <summary>
    ''' This stays Nothing until the editor manager is created, so every use must come after that
    ''' point.
    ''' </summary>
    Private dlgBlockEditor As BlockEditor2.Model.BlockEditorManager
    ''' <summary>
    ''' The single-turn and multi-turn indices are neighbours, 9 and 10.
    ''' </summary>
    Private Const MonitorIndex_SingleTurn As Integer = 9
    Private Const MonitorIndex_MultiTurn As Integer = 10

    ''' <summary>
    ''' Without a CharSet, the marshaller uses ANSI strings and binds FindExecutableA. The API takes
    ''' no buffer length, so lpResult needs a capacity of at least MAX_PATH (260) before the call. A
    ''' return value above 32 means success; 32 or below is an error code, and lpResult should not
    ''' be read then.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32.dll", EntryPoint:="FindExecutable")>
    Public Shared Function FindExecutable(ByVal lpFile As String, ByVal lpDirectory As String, ByVal lpResult As System.Text.StringBuilder) As Integer
    End Function
End Class
End Namespace
