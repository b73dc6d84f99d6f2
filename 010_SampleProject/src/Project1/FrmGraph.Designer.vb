Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _PicPage_4 As System.Windows.Forms.Panel
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Public WithEvents CmdToTrig As System.Windows.Forms.Button
    Public WithEvents ChkCsr As System.Windows.Forms.CheckBox
    Public WithEvents _HScrCur_1 As HScrollBar
    Public WithEvents _HScrCur_0 As HScrollBar
    Public CmnDlgColColor As ColorDialog
    Public CmnDlgColPrint As PrintDialog
    Friend WithEvents MnuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TSPageUpDown As System.Windows.Forms.Button
    Friend WithEvents CmbWindow As NumericUpDownEx
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Escape As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents FileLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents Save As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents DelRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents Mesure As System.Windows.Forms.ToolStripButton
    Friend WithEvents Off As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TrigerSet As System.Windows.Forms.ToolStripButton
    Friend WithEvents TrigerGet As System.Windows.Forms.ToolStripButton
    Friend WithEvents MesureGet As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents OmakaseButton1 As System.Windows.Forms.Button
    Friend WithEvents OmakaseButton0 As System.Windows.Forms.Button
    Friend WithEvents ChkRegist As System.Windows.Forms.CheckBox
    Friend WithEvents OmakaseButton3 As System.Windows.Forms.Button
    Friend WithEvents OmakaseButton2 As System.Windows.Forms.Button
    Friend WithEvents BtnDefault As System.Windows.Forms.Button
    Friend WithEvents TimResult As Timer
    Friend WithEvents TimScrCap As Timer
#End Region
    Public FrmGraphActive As Boolean
    Public Const BASESCALE As Integer = 6800
    Private PVT_FileDataLoaded As Boolean
    Private Picture1Bitmap As Bitmap
    Private Picture1Bitmap_back As Bitmap
    Private Picture1Bitmap_boxback As Bitmap
    Private sampling_rate As Short
    Private PVT_BufLevel As String
    Private SubSettingtriggerObjectComboBox As DataGridViewComboBoxEditingControl
    Private SubSettingtriggerLevelTextBox As DataGridViewTextBoxEditingControl
    Private StyleSettingBoldCheckBox As DataGridViewCheckBoxCell
    Private fDrawGraphAutoRange As Boolean
    Private fDrawGraphFromFile As Boolean
    Private fDrawGraphDoing As Boolean
    Private m_HeaderFont As Font
    Private OmakaseButton() As Button
    Private CurMouseDownPos As Short
    Private CurMouseDownX As Single
    Private CurMouseDownY As Single
    Private pLoadItem As String
    Private pFileName As String
    Private Const strIniName As String = "INI\WELVAREX.INI"
    Private Const DefMinWidth As Integer = 560
    Private Const DefMinHeight As Integer = 560
    Public DiffReadSmpl As DifFReadItem
    Public CsvReadSldSmpMax As Short
    Public CsvReadSldValue As Short
    Public CsvReadSmpUnit As Double
    Private PVT_CngVerType As CngVerStat
End Class
End Namespace
