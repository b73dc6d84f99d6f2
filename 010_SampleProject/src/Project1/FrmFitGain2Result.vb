' Declares the designer part of a Windows Forms result window that runs as an MDI child of the
' application's Panaterm form. The constructor builds the controls, attaches the form to Panaterm
' and shows that parent. Dispose releases the designer component container before the base form's
' own cleanup. The fields hold the toolbar and grid column controls, control arrays for index
' rows, cell styles, colours and selection state.
Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Form still disposes its handle and child controls even
        ' if disposing the component container throws.
        Try
            ' components stays Nothing when the designer placed no components. When disposing is
            ' False the call comes from finalization, where managed objects must not be touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents nud_Over As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpManual As System.Windows.Forms.TabPage
    Friend WithEvents dgvCResponse As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCSelect As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgvCSuggest As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCRigidity As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCMode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCPattern As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer

    Dim LoadFlg As Boolean = False

    Dim StopFlg As Boolean
    Dim fOnline As Boolean
    Dim SelIndex As Integer
    Dim SelectMode As Integer

    Dim manIX As Integer
    Dim manIY As Integer
    Private dgv_Index_Header As List(Of indexdata)
    Private dgvManual_Index As List(Of indexdata)
    Private dgv_Index_format As List(Of String)
    ''' <summary>
    ''' Always shows at least one integer digit and two to three decimals, for example 0.5 gives
    ''' "0.50" and 3.14159 gives "3.142".
    ''' </summary>
    Const m_ComLevelFormat As String = "###0.00#"
    Private rgList As List(Of Integer)
    Private rsList As List(Of Integer)

    Private fg_result_md As FitGainExe2
    Private fg_choice_md_List As List(Of List(Of fgdata))

    Private fg_choice_ExtCond As List(Of Glb0.Load_FG_EXTCOND_PACK)

    Const m_CmdFormatKindEasyMonitor As String = "EM"

    ''' <summary>
    ''' These control arrays are declared without bounds, so they are Nothing until sized and
    ''' filled.
    ''' </summary>
    Private pnl_Index() As Panel
    Private cob_Index() As ComboBox
    Private cob_Ext() As ComboBox
    Private cob_Sort() As ComboBox
    Private nud_LimVal() As NumericUpDown
    Private cob_LimCond() As ComboBox

    ''' <summary>
    ''' These default colours match the system control theme, with black text on white for data
    ''' cells.
    ''' </summary>
    Private m_BackColor As Color = SystemColors.Control
    Private m_ForeColor As Color = SystemColors.ControlText
    Private m_TextDataColor As Color = Color.Black
    Private m_TextBackColor As Color = Color.White
    Private m_RowStyles As List(Of DataGridViewCellStyle)
    Private m_DefStyle As DataGridViewCellStyle
    Private m_OkStyle As DataGridViewCellStyle
    Private m_InpStyle As DataGridViewCellStyle
    Private m_VibStyle As DataGridViewCellStyle
    Private m_DownStyle As DataGridViewCellStyle

    Private m_SelectionLineColor As Color = Color.Red
    Private d_sel As Integer
    Private d_rg As Integer
    Private d_md As Integer
    Private d_rp As Integer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        InitializeComponent()
        ' InitializeComponent must run first so the controls exist. Setting MdiParent throws
        ' ArgumentException unless Panaterm is an MDI container.
        MdiParent = My.Forms.Panaterm
        ' Showing the parent ensures the host window is visible before this child is displayed.
        My.Forms.Panaterm.Show()
    End Sub

End Class
End Namespace
