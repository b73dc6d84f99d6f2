Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAlm
#Region "Windows Form デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'このコールは Windows フォーム デザイナで必要です。
		InitializeComponent()
		'Welvarex をアクティブなウィンドウに指定
		Me.MdiParent = Panaterm
		Panaterm.Show()
	End Sub

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Timer1 As Timer
    Public WithEvents TimScrCap As Timer
    Public WithEvents MnuClearGenZai As ToolStripMenuItem
    Public WithEvents MnuClearHistory As ToolStripMenuItem
    Public WithEvents MnuClearSysHistory As ToolStripMenuItem
	Public WithEvents MnuClear As ToolStripMenuItem
	Public WithEvents MnuFil As ToolStripMenuItem
	Public WithEvents MainMenu1 As MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。 
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAlm))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer
        Me.pnlError = New System.Windows.Forms.Panel
        Me.lblError = New System.Windows.Forms.Label
        Me.dgvError = New Project1.DataGridViewEx
        Me.dgvErrorCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvErrorCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvNowErrorInfo = New Project1.DataGridViewEx
        Me.dgvNowErrorInfoCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvNowErrorInfoCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvNowErrorInfoCol3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.pnlWarning = New System.Windows.Forms.Panel
        Me.lblWarning = New System.Windows.Forms.Label
        Me.dgvWarning = New Project1.DataGridViewEx
        Me.dgvWarningCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvWarningCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SplitContainer15 = New System.Windows.Forms.SplitContainer
        Me.dgvErrorCasus = New Project1.DataGridViewEx
        Me.dgvErrorCasusCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvErrorCasusCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvWarningCasus = New Project1.DataGridViewEx
        Me.dgvWarningCasusCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvWarningCasusCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SplitContainer13 = New System.Windows.Forms.SplitContainer
        Me.SplitContainer14 = New System.Windows.Forms.SplitContainer
        Me.dgvPastError = New Project1.DataGridViewEx
        Me.dgvPastErrorCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorCol3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorCol4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorInfo = New Project1.DataGridViewEx
        Me.dgvPastErrorInfoCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorInfoCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorInfoCol3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorCasus = New Project1.DataGridViewEx
        Me.dgvPastErrorCasusCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvPastErrorCasusCol2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.pnlSafety = New System.Windows.Forms.Panel
        Me.lblSafetyMessage = New System.Windows.Forms.Label
        Me.lblSafetyCode = New System.Windows.Forms.Label
        Me.lblSafetyTitle = New System.Windows.Forms.Label
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer
        Me.dgvSafetyCauses = New Project1.DataGridViewEx
        Me.dgvSafetyCausesCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvSafetyTreatement = New Project1.DataGridViewEx
        Me.dgvSafetyTreatementCol1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClear = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClearGenZai = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClearHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuClearSysHistory = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuAlarmHelp = New System.Windows.Forms.ToolStripMenuItem
        Me.tcError = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.TBar = New System.Windows.Forms.ToolStrip
        Me.ClearAlarm = New System.Windows.Forms.ToolStripButton
        Me.ClearHistory = New System.Windows.Forms.ToolStripButton
        Me.ClearSystemHistory = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel
        Me.PrintAlarm = New System.Windows.Forms.ToolStripButton
        Me.Escape = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel
        Me.tbInfo = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripLabel
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.CmnDlgColPrint = New System.Windows.Forms.PrintDialog
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.pnlError.SuspendLayout()
        CType(Me.dgvError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvNowErrorInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlWarning.SuspendLayout()
        CType(Me.dgvWarning, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer15, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer15.Panel1.SuspendLayout()
        Me.SplitContainer15.Panel2.SuspendLayout()
        Me.SplitContainer15.SuspendLayout()
        CType(Me.dgvErrorCasus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvWarningCasus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer13, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer13.Panel1.SuspendLayout()
        Me.SplitContainer13.Panel2.SuspendLayout()
        Me.SplitContainer13.SuspendLayout()
        CType(Me.SplitContainer14, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer14.Panel1.SuspendLayout()
        Me.SplitContainer14.Panel2.SuspendLayout()
        Me.SplitContainer14.SuspendLayout()
        CType(Me.dgvPastError, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvPastErrorInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvPastErrorCasus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.pnlSafety.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.dgvSafetyCauses, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvSafetyTreatement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.tcError.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer3)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer15)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        Me.SplitContainer1.TabStop = False
        '
        'SplitContainer3
        '
        resources.ApplyResources(Me.SplitContainer3, "SplitContainer3")
        Me.SplitContainer3.Name = "SplitContainer3"
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.SplitContainer4)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer3.Panel1, CType(resources.GetObject("SplitContainer3.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.pnlWarning)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer3.Panel2, CType(resources.GetObject("SplitContainer3.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer3, CType(resources.GetObject("SplitContainer3.ShowHelp"), Boolean))
        Me.SplitContainer3.TabStop = False
        '
        'SplitContainer4
        '
        resources.ApplyResources(Me.SplitContainer4, "SplitContainer4")
        Me.SplitContainer4.Name = "SplitContainer4"
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.SplitContainer4.Panel1.Controls.Add(Me.pnlError)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer4.Panel1, CType(resources.GetObject("SplitContainer4.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.dgvNowErrorInfo)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer4.Panel2, CType(resources.GetObject("SplitContainer4.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer4, CType(resources.GetObject("SplitContainer4.ShowHelp"), Boolean))
        Me.SplitContainer4.TabStop = False
        '
        'pnlError
        '
        Me.pnlError.Controls.Add(Me.lblError)
        Me.pnlError.Controls.Add(Me.dgvError)
        resources.ApplyResources(Me.pnlError, "pnlError")
        Me.pnlError.Name = "pnlError"
        Me.HelpProvider1.SetShowHelp(Me.pnlError, CType(resources.GetObject("pnlError.ShowHelp"), Boolean))
        '
        'lblError
        '
        resources.ApplyResources(Me.lblError, "lblError")
        Me.lblError.Name = "lblError"
        Me.HelpProvider1.SetShowHelp(Me.lblError, CType(resources.GetObject("lblError.ShowHelp"), Boolean))
        '
        'dgvError
        '
        Me.dgvError.AllowUserToAddRows = False
        Me.dgvError.AllowUserToDeleteRows = False
        Me.dgvError.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvError, "dgvError")
        Me.dgvError.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvError.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvError.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvErrorCol1, Me.dgvErrorCol2})
        Me.dgvError.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvError.MultiSelect = False
        Me.dgvError.Name = "dgvError"
        Me.dgvError.RowHeadersVisible = False
        Me.dgvError.RowTemplate.Height = 21
        Me.dgvError.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvError, CType(resources.GetObject("dgvError.ShowHelp"), Boolean))
        Me.dgvError.StandardTab = True
        Me.dgvError.Tag = "dgvError"
        '
        'dgvErrorCol1
        '
        resources.ApplyResources(Me.dgvErrorCol1, "dgvErrorCol1")
        Me.dgvErrorCol1.Name = "dgvErrorCol1"
        Me.dgvErrorCol1.ReadOnly = True
        Me.dgvErrorCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvErrorCol2
        '
        resources.ApplyResources(Me.dgvErrorCol2, "dgvErrorCol2")
        Me.dgvErrorCol2.Name = "dgvErrorCol2"
        Me.dgvErrorCol2.ReadOnly = True
        Me.dgvErrorCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvNowErrorInfo
        '
        Me.dgvNowErrorInfo.AllowUserToAddRows = False
        Me.dgvNowErrorInfo.AllowUserToDeleteRows = False
        Me.dgvNowErrorInfo.AllowUserToResizeRows = False
        Me.dgvNowErrorInfo.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvNowErrorInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvNowErrorInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNowErrorInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvNowErrorInfoCol1, Me.dgvNowErrorInfoCol2, Me.dgvNowErrorInfoCol3})
        resources.ApplyResources(Me.dgvNowErrorInfo, "dgvNowErrorInfo")
        Me.dgvNowErrorInfo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvNowErrorInfo.MultiSelect = False
        Me.dgvNowErrorInfo.Name = "dgvNowErrorInfo"
        Me.dgvNowErrorInfo.RowHeadersVisible = False
        Me.dgvNowErrorInfo.RowTemplate.Height = 21
        Me.dgvNowErrorInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvNowErrorInfo, CType(resources.GetObject("dgvNowErrorInfo.ShowHelp"), Boolean))
        Me.dgvNowErrorInfo.StandardTab = True
        Me.dgvNowErrorInfo.Tag = "dgvNowErrorInfo"
        '
        'dgvNowErrorInfoCol1
        '
        resources.ApplyResources(Me.dgvNowErrorInfoCol1, "dgvNowErrorInfoCol1")
        Me.dgvNowErrorInfoCol1.Name = "dgvNowErrorInfoCol1"
        Me.dgvNowErrorInfoCol1.ReadOnly = True
        Me.dgvNowErrorInfoCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvNowErrorInfoCol2
        '
        resources.ApplyResources(Me.dgvNowErrorInfoCol2, "dgvNowErrorInfoCol2")
        Me.dgvNowErrorInfoCol2.Name = "dgvNowErrorInfoCol2"
        Me.dgvNowErrorInfoCol2.ReadOnly = True
        Me.dgvNowErrorInfoCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvNowErrorInfoCol3
        '
        resources.ApplyResources(Me.dgvNowErrorInfoCol3, "dgvNowErrorInfoCol3")
        Me.dgvNowErrorInfoCol3.Name = "dgvNowErrorInfoCol3"
        Me.dgvNowErrorInfoCol3.ReadOnly = True
        Me.dgvNowErrorInfoCol3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'pnlWarning
        '
        Me.pnlWarning.Controls.Add(Me.lblWarning)
        Me.pnlWarning.Controls.Add(Me.dgvWarning)
        resources.ApplyResources(Me.pnlWarning, "pnlWarning")
        Me.pnlWarning.Name = "pnlWarning"
        Me.HelpProvider1.SetShowHelp(Me.pnlWarning, CType(resources.GetObject("pnlWarning.ShowHelp"), Boolean))
        '
        'lblWarning
        '
        resources.ApplyResources(Me.lblWarning, "lblWarning")
        Me.lblWarning.Name = "lblWarning"
        Me.HelpProvider1.SetShowHelp(Me.lblWarning, CType(resources.GetObject("lblWarning.ShowHelp"), Boolean))
        '
        'dgvWarning
        '
        Me.dgvWarning.AllowUserToAddRows = False
        Me.dgvWarning.AllowUserToDeleteRows = False
        Me.dgvWarning.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvWarning, "dgvWarning")
        Me.dgvWarning.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvWarning.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvWarning.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWarning.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvWarningCol1, Me.dgvWarningCol2})
        Me.dgvWarning.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvWarning.MultiSelect = False
        Me.dgvWarning.Name = "dgvWarning"
        Me.dgvWarning.RowHeadersVisible = False
        Me.dgvWarning.RowTemplate.Height = 21
        Me.dgvWarning.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvWarning, CType(resources.GetObject("dgvWarning.ShowHelp"), Boolean))
        Me.dgvWarning.StandardTab = True
        Me.dgvWarning.Tag = "dgvWarning"
        '
        'dgvWarningCol1
        '
        resources.ApplyResources(Me.dgvWarningCol1, "dgvWarningCol1")
        Me.dgvWarningCol1.Name = "dgvWarningCol1"
        Me.dgvWarningCol1.ReadOnly = True
        Me.dgvWarningCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvWarningCol2
        '
        resources.ApplyResources(Me.dgvWarningCol2, "dgvWarningCol2")
        Me.dgvWarningCol2.Name = "dgvWarningCol2"
        Me.dgvWarningCol2.ReadOnly = True
        Me.dgvWarningCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SplitContainer15
        '
        resources.ApplyResources(Me.SplitContainer15, "SplitContainer15")
        Me.SplitContainer15.Name = "SplitContainer15"
        '
        'SplitContainer15.Panel1
        '
        Me.SplitContainer15.Panel1.Controls.Add(Me.dgvErrorCasus)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer15.Panel1, CType(resources.GetObject("SplitContainer15.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer15.Panel2
        '
        Me.SplitContainer15.Panel2.Controls.Add(Me.dgvWarningCasus)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer15.Panel2, CType(resources.GetObject("SplitContainer15.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer15, CType(resources.GetObject("SplitContainer15.ShowHelp"), Boolean))
        Me.SplitContainer15.TabStop = False
        '
        'dgvErrorCasus
        '
        Me.dgvErrorCasus.AllowUserToAddRows = False
        Me.dgvErrorCasus.AllowUserToDeleteRows = False
        Me.dgvErrorCasus.AllowUserToResizeColumns = False
        Me.dgvErrorCasus.AllowUserToResizeRows = False
        Me.dgvErrorCasus.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvErrorCasus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvErrorCasus.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgvErrorCasus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvErrorCasus.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvErrorCasusCol1, Me.dgvErrorCasusCol2})
        resources.ApplyResources(Me.dgvErrorCasus, "dgvErrorCasus")
        Me.dgvErrorCasus.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvErrorCasus.MultiSelect = False
        Me.dgvErrorCasus.Name = "dgvErrorCasus"
        Me.dgvErrorCasus.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvErrorCasus.RowHeadersVisible = False
        Me.dgvErrorCasus.RowTemplate.Height = 21
        Me.dgvErrorCasus.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvErrorCasus, CType(resources.GetObject("dgvErrorCasus.ShowHelp"), Boolean))
        Me.dgvErrorCasus.StandardTab = True
        Me.dgvErrorCasus.Tag = "dgvErrorCasus"
        '
        'dgvErrorCasusCol1
        '
        resources.ApplyResources(Me.dgvErrorCasusCol1, "dgvErrorCasusCol1")
        Me.dgvErrorCasusCol1.Name = "dgvErrorCasusCol1"
        Me.dgvErrorCasusCol1.ReadOnly = True
        Me.dgvErrorCasusCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvErrorCasusCol2
        '
        resources.ApplyResources(Me.dgvErrorCasusCol2, "dgvErrorCasusCol2")
        Me.dgvErrorCasusCol2.Name = "dgvErrorCasusCol2"
        Me.dgvErrorCasusCol2.ReadOnly = True
        Me.dgvErrorCasusCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvWarningCasus
        '
        Me.dgvWarningCasus.AllowUserToAddRows = False
        Me.dgvWarningCasus.AllowUserToDeleteRows = False
        Me.dgvWarningCasus.AllowUserToResizeColumns = False
        Me.dgvWarningCasus.AllowUserToResizeRows = False
        Me.dgvWarningCasus.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvWarningCasus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvWarningCasus.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgvWarningCasus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvWarningCasus.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvWarningCasusCol1, Me.dgvWarningCasusCol2})
        resources.ApplyResources(Me.dgvWarningCasus, "dgvWarningCasus")
        Me.dgvWarningCasus.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvWarningCasus.MultiSelect = False
        Me.dgvWarningCasus.Name = "dgvWarningCasus"
        Me.dgvWarningCasus.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvWarningCasus.RowHeadersVisible = False
        Me.dgvWarningCasus.RowTemplate.Height = 21
        Me.dgvWarningCasus.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvWarningCasus, CType(resources.GetObject("dgvWarningCasus.ShowHelp"), Boolean))
        Me.dgvWarningCasus.StandardTab = True
        Me.dgvWarningCasus.Tag = "dgvErrorCasus"
        '
        'dgvWarningCasusCol1
        '
        resources.ApplyResources(Me.dgvWarningCasusCol1, "dgvWarningCasusCol1")
        Me.dgvWarningCasusCol1.Name = "dgvWarningCasusCol1"
        Me.dgvWarningCasusCol1.ReadOnly = True
        Me.dgvWarningCasusCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvWarningCasusCol2
        '
        resources.ApplyResources(Me.dgvWarningCasusCol2, "dgvWarningCasusCol2")
        Me.dgvWarningCasusCol2.Name = "dgvWarningCasusCol2"
        Me.dgvWarningCasusCol2.ReadOnly = True
        Me.dgvWarningCasusCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SplitContainer13
        '
        resources.ApplyResources(Me.SplitContainer13, "SplitContainer13")
        Me.SplitContainer13.Name = "SplitContainer13"
        '
        'SplitContainer13.Panel1
        '
        Me.SplitContainer13.Panel1.Controls.Add(Me.SplitContainer14)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer13.Panel1, CType(resources.GetObject("SplitContainer13.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer13.Panel2
        '
        Me.SplitContainer13.Panel2.Controls.Add(Me.dgvPastErrorCasus)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer13.Panel2, CType(resources.GetObject("SplitContainer13.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer13, CType(resources.GetObject("SplitContainer13.ShowHelp"), Boolean))
        Me.SplitContainer13.TabStop = False
        '
        'SplitContainer14
        '
        resources.ApplyResources(Me.SplitContainer14, "SplitContainer14")
        Me.SplitContainer14.Name = "SplitContainer14"
        '
        'SplitContainer14.Panel1
        '
        Me.SplitContainer14.Panel1.Controls.Add(Me.dgvPastError)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer14.Panel1, CType(resources.GetObject("SplitContainer14.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer14.Panel2
        '
        Me.SplitContainer14.Panel2.Controls.Add(Me.dgvPastErrorInfo)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer14.Panel2, CType(resources.GetObject("SplitContainer14.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer14, CType(resources.GetObject("SplitContainer14.ShowHelp"), Boolean))
        Me.SplitContainer14.TabStop = False
        '
        'dgvPastError
        '
        Me.dgvPastError.AllowUserToAddRows = False
        Me.dgvPastError.AllowUserToDeleteRows = False
        Me.dgvPastError.AllowUserToResizeRows = False
        Me.dgvPastError.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvPastError.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvPastError.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPastError.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvPastErrorCol1, Me.dgvPastErrorCol2, Me.dgvPastErrorCol3, Me.dgvPastErrorCol4})
        resources.ApplyResources(Me.dgvPastError, "dgvPastError")
        Me.dgvPastError.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPastError.MultiSelect = False
        Me.dgvPastError.Name = "dgvPastError"
        Me.dgvPastError.RowHeadersVisible = False
        Me.dgvPastError.RowTemplate.Height = 21
        Me.dgvPastError.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvPastError, CType(resources.GetObject("dgvPastError.ShowHelp"), Boolean))
        Me.dgvPastError.StandardTab = True
        Me.dgvPastError.Tag = "dgvPastError"
        '
        'dgvPastErrorCol1
        '
        resources.ApplyResources(Me.dgvPastErrorCol1, "dgvPastErrorCol1")
        Me.dgvPastErrorCol1.Name = "dgvPastErrorCol1"
        Me.dgvPastErrorCol1.ReadOnly = True
        Me.dgvPastErrorCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorCol2
        '
        resources.ApplyResources(Me.dgvPastErrorCol2, "dgvPastErrorCol2")
        Me.dgvPastErrorCol2.Name = "dgvPastErrorCol2"
        Me.dgvPastErrorCol2.ReadOnly = True
        Me.dgvPastErrorCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorCol3
        '
        resources.ApplyResources(Me.dgvPastErrorCol3, "dgvPastErrorCol3")
        Me.dgvPastErrorCol3.Name = "dgvPastErrorCol3"
        Me.dgvPastErrorCol3.ReadOnly = True
        Me.dgvPastErrorCol3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorCol4
        '
        resources.ApplyResources(Me.dgvPastErrorCol4, "dgvPastErrorCol4")
        Me.dgvPastErrorCol4.Name = "dgvPastErrorCol4"
        Me.dgvPastErrorCol4.ReadOnly = True
        Me.dgvPastErrorCol4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorInfo
        '
        Me.dgvPastErrorInfo.AllowUserToAddRows = False
        Me.dgvPastErrorInfo.AllowUserToDeleteRows = False
        Me.dgvPastErrorInfo.AllowUserToResizeRows = False
        Me.dgvPastErrorInfo.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvPastErrorInfo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvPastErrorInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPastErrorInfo.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvPastErrorInfoCol1, Me.dgvPastErrorInfoCol2, Me.dgvPastErrorInfoCol3})
        resources.ApplyResources(Me.dgvPastErrorInfo, "dgvPastErrorInfo")
        Me.dgvPastErrorInfo.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPastErrorInfo.MultiSelect = False
        Me.dgvPastErrorInfo.Name = "dgvPastErrorInfo"
        Me.dgvPastErrorInfo.RowHeadersVisible = False
        Me.dgvPastErrorInfo.RowTemplate.Height = 21
        Me.dgvPastErrorInfo.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvPastErrorInfo, CType(resources.GetObject("dgvPastErrorInfo.ShowHelp"), Boolean))
        Me.dgvPastErrorInfo.StandardTab = True
        Me.dgvPastErrorInfo.Tag = "dgvPastErrorInfo"
        '
        'dgvPastErrorInfoCol1
        '
        resources.ApplyResources(Me.dgvPastErrorInfoCol1, "dgvPastErrorInfoCol1")
        Me.dgvPastErrorInfoCol1.Name = "dgvPastErrorInfoCol1"
        Me.dgvPastErrorInfoCol1.ReadOnly = True
        Me.dgvPastErrorInfoCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorInfoCol2
        '
        resources.ApplyResources(Me.dgvPastErrorInfoCol2, "dgvPastErrorInfoCol2")
        Me.dgvPastErrorInfoCol2.Name = "dgvPastErrorInfoCol2"
        Me.dgvPastErrorInfoCol2.ReadOnly = True
        Me.dgvPastErrorInfoCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorInfoCol3
        '
        resources.ApplyResources(Me.dgvPastErrorInfoCol3, "dgvPastErrorInfoCol3")
        Me.dgvPastErrorInfoCol3.Name = "dgvPastErrorInfoCol3"
        Me.dgvPastErrorInfoCol3.ReadOnly = True
        Me.dgvPastErrorInfoCol3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorCasus
        '
        Me.dgvPastErrorCasus.AllowUserToAddRows = False
        Me.dgvPastErrorCasus.AllowUserToDeleteRows = False
        Me.dgvPastErrorCasus.AllowUserToResizeColumns = False
        Me.dgvPastErrorCasus.AllowUserToResizeRows = False
        Me.dgvPastErrorCasus.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvPastErrorCasus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvPastErrorCasus.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgvPastErrorCasus.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPastErrorCasus.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvPastErrorCasusCol1, Me.dgvPastErrorCasusCol2})
        resources.ApplyResources(Me.dgvPastErrorCasus, "dgvPastErrorCasus")
        Me.dgvPastErrorCasus.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvPastErrorCasus.MultiSelect = False
        Me.dgvPastErrorCasus.Name = "dgvPastErrorCasus"
        Me.dgvPastErrorCasus.ReadOnly = True
        Me.dgvPastErrorCasus.RowHeadersVisible = False
        Me.dgvPastErrorCasus.RowTemplate.Height = 21
        Me.dgvPastErrorCasus.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvPastErrorCasus, CType(resources.GetObject("dgvPastErrorCasus.ShowHelp"), Boolean))
        Me.dgvPastErrorCasus.StandardTab = True
        Me.dgvPastErrorCasus.Tag = "dgvPastErrorCasus"
        '
        'dgvPastErrorCasusCol1
        '
        resources.ApplyResources(Me.dgvPastErrorCasusCol1, "dgvPastErrorCasusCol1")
        Me.dgvPastErrorCasusCol1.Name = "dgvPastErrorCasusCol1"
        Me.dgvPastErrorCasusCol1.ReadOnly = True
        Me.dgvPastErrorCasusCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvPastErrorCasusCol2
        '
        resources.ApplyResources(Me.dgvPastErrorCasusCol2, "dgvPastErrorCasusCol2")
        Me.dgvPastErrorCasusCol2.Name = "dgvPastErrorCasusCol2"
        Me.dgvPastErrorCasusCol2.ReadOnly = True
        Me.dgvPastErrorCasusCol2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.pnlSafety)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel1, CType(resources.GetObject("SplitContainer2.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.SplitContainer5)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel2, CType(resources.GetObject("SplitContainer2.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2, CType(resources.GetObject("SplitContainer2.ShowHelp"), Boolean))
        Me.SplitContainer2.TabStop = False
        '
        'pnlSafety
        '
        Me.pnlSafety.BackColor = System.Drawing.SystemColors.Control
        Me.pnlSafety.Controls.Add(Me.lblSafetyMessage)
        Me.pnlSafety.Controls.Add(Me.lblSafetyCode)
        Me.pnlSafety.Controls.Add(Me.lblSafetyTitle)
        resources.ApplyResources(Me.pnlSafety, "pnlSafety")
        Me.pnlSafety.Name = "pnlSafety"
        Me.HelpProvider1.SetShowHelp(Me.pnlSafety, CType(resources.GetObject("pnlSafety.ShowHelp"), Boolean))
        '
        'lblSafetyMessage
        '
        resources.ApplyResources(Me.lblSafetyMessage, "lblSafetyMessage")
        Me.lblSafetyMessage.BackColor = System.Drawing.SystemColors.Window
        Me.lblSafetyMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSafetyMessage.Name = "lblSafetyMessage"
        Me.HelpProvider1.SetShowHelp(Me.lblSafetyMessage, CType(resources.GetObject("lblSafetyMessage.ShowHelp"), Boolean))
        '
        'lblSafetyCode
        '
        Me.lblSafetyCode.BackColor = System.Drawing.SystemColors.Window
        Me.lblSafetyCode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblSafetyCode, "lblSafetyCode")
        Me.lblSafetyCode.Name = "lblSafetyCode"
        Me.HelpProvider1.SetShowHelp(Me.lblSafetyCode, CType(resources.GetObject("lblSafetyCode.ShowHelp"), Boolean))
        '
        'lblSafetyTitle
        '
        resources.ApplyResources(Me.lblSafetyTitle, "lblSafetyTitle")
        Me.lblSafetyTitle.Name = "lblSafetyTitle"
        Me.HelpProvider1.SetShowHelp(Me.lblSafetyTitle, CType(resources.GetObject("lblSafetyTitle.ShowHelp"), Boolean))
        '
        'SplitContainer5
        '
        resources.ApplyResources(Me.SplitContainer5, "SplitContainer5")
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.dgvSafetyCauses)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer5.Panel1, CType(resources.GetObject("SplitContainer5.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.dgvSafetyTreatement)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer5.Panel2, CType(resources.GetObject("SplitContainer5.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer5, CType(resources.GetObject("SplitContainer5.ShowHelp"), Boolean))
        '
        'dgvSafetyCauses
        '
        Me.dgvSafetyCauses.AllowUserToAddRows = False
        Me.dgvSafetyCauses.AllowUserToDeleteRows = False
        Me.dgvSafetyCauses.AllowUserToResizeColumns = False
        Me.dgvSafetyCauses.AllowUserToResizeRows = False
        Me.dgvSafetyCauses.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvSafetyCauses.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvSafetyCauses.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgvSafetyCauses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSafetyCauses.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvSafetyCausesCol1})
        resources.ApplyResources(Me.dgvSafetyCauses, "dgvSafetyCauses")
        Me.dgvSafetyCauses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSafetyCauses.MultiSelect = False
        Me.dgvSafetyCauses.Name = "dgvSafetyCauses"
        Me.dgvSafetyCauses.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvSafetyCauses.RowHeadersVisible = False
        Me.dgvSafetyCauses.RowTemplate.Height = 21
        Me.dgvSafetyCauses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvSafetyCauses, CType(resources.GetObject("dgvSafetyCauses.ShowHelp"), Boolean))
        Me.dgvSafetyCauses.StandardTab = True
        '
        'dgvSafetyCausesCol1
        '
        Me.dgvSafetyCausesCol1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.dgvSafetyCausesCol1, "dgvSafetyCausesCol1")
        Me.dgvSafetyCausesCol1.Name = "dgvSafetyCausesCol1"
        Me.dgvSafetyCausesCol1.ReadOnly = True
        Me.dgvSafetyCausesCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvSafetyTreatement
        '
        Me.dgvSafetyTreatement.AllowUserToAddRows = False
        Me.dgvSafetyTreatement.AllowUserToDeleteRows = False
        Me.dgvSafetyTreatement.AllowUserToResizeColumns = False
        Me.dgvSafetyTreatement.AllowUserToResizeRows = False
        Me.dgvSafetyTreatement.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvSafetyTreatement.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvSafetyTreatement.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleVertical
        Me.dgvSafetyTreatement.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSafetyTreatement.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvSafetyTreatementCol1})
        resources.ApplyResources(Me.dgvSafetyTreatement, "dgvSafetyTreatement")
        Me.dgvSafetyTreatement.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSafetyTreatement.MultiSelect = False
        Me.dgvSafetyTreatement.Name = "dgvSafetyTreatement"
        Me.dgvSafetyTreatement.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvSafetyTreatement.RowHeadersVisible = False
        Me.dgvSafetyTreatement.RowTemplate.Height = 21
        Me.dgvSafetyTreatement.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvSafetyTreatement, CType(resources.GetObject("dgvSafetyTreatement.ShowHelp"), Boolean))
        Me.dgvSafetyTreatement.StandardTab = True
        '
        'dgvSafetyTreatementCol1
        '
        Me.dgvSafetyTreatementCol1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.dgvSafetyTreatementCol1, "dgvSafetyTreatementCol1")
        Me.dgvSafetyTreatementCol1.Name = "dgvSafetyTreatementCol1"
        Me.dgvSafetyTreatementCol1.ReadOnly = True
        Me.dgvSafetyTreatementCol1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHelp})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClear, Me.MnuPrint, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuClear
        '
        Me.MnuClear.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuClearGenZai, Me.MnuClearHistory, Me.MnuClearSysHistory})
        Me.MnuClear.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuClear.MergeIndex = 0
        Me.MnuClear.Name = "MnuClear"
        resources.ApplyResources(Me.MnuClear, "MnuClear")
        '
        'MnuClearGenZai
        '
        Me.MnuClearGenZai.Name = "MnuClearGenZai"
        resources.ApplyResources(Me.MnuClearGenZai, "MnuClearGenZai")
        '
        'MnuClearHistory
        '
        Me.MnuClearHistory.Name = "MnuClearHistory"
        resources.ApplyResources(Me.MnuClearHistory, "MnuClearHistory")
        '
        'MnuClearSysHistory
        '
        Me.MnuClearSysHistory.Name = "MnuClearSysHistory"
        resources.ApplyResources(Me.MnuClearSysHistory, "MnuClearSysHistory")
        '
        'MnuPrint
        '
        Me.MnuPrint.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuPrint.MergeIndex = 1
        Me.MnuPrint.Name = "MnuPrint"
        resources.ApplyResources(Me.MnuPrint, "MnuPrint")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 3
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAlarmHelp})
        Me.MnuHelp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuHelp.Name = "MnuHelp"
        resources.ApplyResources(Me.MnuHelp, "MnuHelp")
        '
        'MnuAlarmHelp
        '
        Me.MnuAlarmHelp.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuAlarmHelp.MergeIndex = 3
        Me.MnuAlarmHelp.Name = "MnuAlarmHelp"
        resources.ApplyResources(Me.MnuAlarmHelp, "MnuAlarmHelp")
        '
        'tcError
        '
        resources.ApplyResources(Me.tcError, "tcError")
        Me.tcError.Controls.Add(Me.TabPage1)
        Me.tcError.Controls.Add(Me.TabPage2)
        Me.tcError.Controls.Add(Me.TabPage3)
        Me.tcError.Name = "tcError"
        Me.tcError.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tcError, CType(resources.GetObject("tcError.ShowHelp"), Boolean))
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer13)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.HelpProvider1.SetShowHelp(Me.TabPage2, CType(resources.GetObject("TabPage2.ShowHelp"), Boolean))
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.SplitContainer2)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.HelpProvider1.SetShowHelp(Me.TabPage3, CType(resources.GetObject("TabPage3.ShowHelp"), Boolean))
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearAlarm, Me.ClearHistory, Me.ClearSystemHistory, Me.ToolStripSeparator1, Me.PrintAlarm, Me.Escape, Me.ToolStripSeparator2, Me.tbInfo, Me.ToolStripSeparator3, Me.ScreenCap})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
        '
        'ClearAlarm
        '
        resources.ApplyResources(Me.ClearAlarm, "ClearAlarm")
        Me.ClearAlarm.Name = "ClearAlarm"
        '
        'ClearHistory
        '
        resources.ApplyResources(Me.ClearHistory, "ClearHistory")
        Me.ClearHistory.Name = "ClearHistory"
        '
        'ClearSystemHistory
        '
        resources.ApplyResources(Me.ClearSystemHistory, "ClearSystemHistory")
        Me.ClearSystemHistory.Name = "ClearSystemHistory"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'PrintAlarm
        '
        resources.ApplyResources(Me.PrintAlarm, "PrintAlarm")
        Me.PrintAlarm.Name = "PrintAlarm"
        '
        'Escape
        '
        resources.ApplyResources(Me.Escape, "Escape")
        Me.Escape.Name = "Escape"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'tbInfo
        '
        resources.ApplyResources(Me.tbInfo, "tbInfo")
        Me.tbInfo.Name = "tbInfo"
        '
        'ToolStripSeparator3
        '
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.AutoToolTip = False
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "note.ICO")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "hatena.ICO")
        Me.ImageList1.Images.SetKeyName(6, "help.ico")
        Me.ImageList1.Images.SetKeyName(7, "clear.ICO")
        Me.ImageList1.Images.SetKeyName(8, "Run.ICO")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "alarms.ICO")
        Me.ImageList1.Images.SetKeyName(11, "salarms.ICO")
        Me.ImageList1.Images.SetKeyName(12, "alarm.ICO")
        Me.ImageList1.Images.SetKeyName(13, "Bell.ICO")
        Me.ImageList1.Images.SetKeyName(14, "Camera.ICO")
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmAlm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.tcError)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmAlm"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.pnlError.ResumeLayout(False)
        Me.pnlError.PerformLayout()
        CType(Me.dgvError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvNowErrorInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlWarning.ResumeLayout(False)
        Me.pnlWarning.PerformLayout()
        CType(Me.dgvWarning, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer15.Panel1.ResumeLayout(False)
        Me.SplitContainer15.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer15, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer15.ResumeLayout(False)
        CType(Me.dgvErrorCasus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvWarningCasus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer13.Panel1.ResumeLayout(False)
        Me.SplitContainer13.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer13, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer13.ResumeLayout(False)
        Me.SplitContainer14.Panel1.ResumeLayout(False)
        Me.SplitContainer14.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer14, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer14.ResumeLayout(False)
        CType(Me.dgvPastError, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPastErrorInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvPastErrorCasus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.pnlSafety.ResumeLayout(False)
        Me.pnlSafety.PerformLayout()
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        CType(Me.dgvSafetyCauses, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvSafetyTreatement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.tcError.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ImageList1 As ImageList
    Friend WithEvents MenuScreen As ToolStripMenuItem
    Friend WithEvents tcError As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents SplitContainer3 As SplitContainer
    Friend WithEvents SplitContainer4 As SplitContainer
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents dgvError As Project1.DataGridViewEx
    Friend WithEvents dgvNowErrorInfo As Project1.DataGridViewEx
    Friend WithEvents pnlWarning As System.Windows.Forms.Panel
    Friend WithEvents lblWarning As System.Windows.Forms.Label
    Friend WithEvents dgvWarning As Project1.DataGridViewEx
    Friend WithEvents dgvErrorCasus As Project1.DataGridViewEx
    Friend WithEvents SplitContainer13 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer14 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvPastError As Project1.DataGridViewEx
    Friend WithEvents dgvPastErrorInfo As Project1.DataGridViewEx
    Friend WithEvents dgvPastErrorCasus As Project1.DataGridViewEx
    Public WithEvents CmnDlgColPrint As System.Windows.Forms.PrintDialog
    Friend WithEvents TBar As ToolStrip
    Friend WithEvents ClearAlarm As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents ClearSystemHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintAlarm As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Escape As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents SplitContainer15 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvWarningCasus As Project1.DataGridViewEx
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents tbInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripLabel
    Public WithEvents MnuPrint As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuAlarmHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgvPastErrorInfoCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorInfoCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorInfoCol3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvErrorCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvErrorCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvWarningCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvWarningCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvNowErrorInfoCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvNowErrorInfoCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvNowErrorInfoCol3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvErrorCasusCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvErrorCasusCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvWarningCasusCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvWarningCasusCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCol3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCol4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCasusCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvPastErrorCasusCol2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage3 As TabPage
    Friend WithEvents SplitContainer2 As SplitContainer
    Friend WithEvents pnlSafety As System.Windows.Forms.Panel
    Friend WithEvents SplitContainer5 As System.Windows.Forms.SplitContainer
    Friend WithEvents dgvSafetyCauses As Project1.DataGridViewEx
    Friend WithEvents dgvSafetyCausesCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvSafetyTreatement As Project1.DataGridViewEx
    Friend WithEvents dgvSafetyTreatementCol1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblSafetyCode As System.Windows.Forms.Label
    Friend WithEvents lblSafetyTitle As System.Windows.Forms.Label
    Friend WithEvents lblSafetyMessage As System.Windows.Forms.Label
#End Region
End Class
End Namespace
