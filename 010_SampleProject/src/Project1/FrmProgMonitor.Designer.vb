Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmProgMonitor
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmProgMonitor))
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		Me.PnlBlockMonitor = New System.Windows.Forms.Panel()
		Me.dgvProgData = New System.Windows.Forms.DataGridView()
		Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
		Me.lblExchg = New System.Windows.Forms.ToolStripLabel()
		Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
		Me.TSCmbExchg = New System.Windows.Forms.ToolStripComboBox()
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem()
		Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
		Me.TimGetDate = New System.Windows.Forms.Timer(Me.components)
		Me.PnlBlockMonitor.SuspendLayout()
		CType(Me.dgvProgData, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.ToolStrip1.SuspendLayout()
		Me.MainMenu1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ImageList1
		'
		Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
		Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
		Me.ImageList1.Images.SetKeyName(0, "")
		Me.ImageList1.Images.SetKeyName(1, "")
		Me.ImageList1.Images.SetKeyName(2, "")
		Me.ImageList1.Images.SetKeyName(3, "")
		Me.ImageList1.Images.SetKeyName(4, "")
		Me.ImageList1.Images.SetKeyName(5, "")
		Me.ImageList1.Images.SetKeyName(6, "")
		Me.ImageList1.Images.SetKeyName(7, "")
		Me.ImageList1.Images.SetKeyName(8, "")
		Me.ImageList1.Images.SetKeyName(9, "")
		Me.ImageList1.Images.SetKeyName(10, "")
		Me.ImageList1.Images.SetKeyName(11, "USREEP.ICO")
		Me.ImageList1.Images.SetKeyName(12, "Camera.ICO")
		Me.ImageList1.Images.SetKeyName(13, "Parallel.ico")
		Me.ImageList1.Images.SetKeyName(14, "Primal.ico")
		Me.ImageList1.Images.SetKeyName(15, "InputBitValue.ico")
		'
		'PnlBlockMonitor
		'
		Me.PnlBlockMonitor.Controls.Add(Me.dgvProgData)
		Me.PnlBlockMonitor.Controls.Add(Me.ToolStrip1)
		resources.ApplyResources(Me.PnlBlockMonitor, "PnlBlockMonitor")
		Me.PnlBlockMonitor.Name = "PnlBlockMonitor"
		Me.HelpProvider1.SetShowHelp(Me.PnlBlockMonitor, CType(resources.GetObject("PnlBlockMonitor.ShowHelp"), Boolean))
		'
		'dgvProgData
		'
		Me.dgvProgData.AllowUserToAddRows = False
		Me.dgvProgData.AllowUserToDeleteRows = False
		Me.dgvProgData.AllowUserToResizeRows = False
		Me.dgvProgData.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
		Me.dgvProgData.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dgvProgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dgvProgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		resources.ApplyResources(Me.dgvProgData, "dgvProgData")
		Me.dgvProgData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.dgvProgData.EnableHeadersVisualStyles = False
		Me.dgvProgData.Name = "dgvProgData"
		Me.dgvProgData.RowTemplate.Height = 21
		Me.dgvProgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.dgvProgData.ShowEditingIcon = False
		Me.HelpProvider1.SetShowHelp(Me.dgvProgData, CType(resources.GetObject("dgvProgData.ShowHelp"), Boolean))
		Me.dgvProgData.StandardTab = True
		'
		'ToolStrip1
		'
		resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
		Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel1, Me.lblExchg, Me.ToolStripLabel2, Me.TSCmbExchg})
		Me.ToolStrip1.Name = "ToolStrip1"
		Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
		'
		'ToolStripLabel1
		'
		resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
		'
		'lblExchg
		'
		Me.lblExchg.Name = "lblExchg"
		resources.ApplyResources(Me.lblExchg, "lblExchg")
		'
		'ToolStripLabel2
		'
		resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
		Me.ToolStripLabel2.Name = "ToolStripLabel2"
		'
		'TSCmbExchg
		'
		Me.TSCmbExchg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		resources.ApplyResources(Me.TSCmbExchg, "TSCmbExchg")
		Me.TSCmbExchg.Name = "TSCmbExchg"
		'
		'MainMenu1
		'
		resources.ApplyResources(Me.MainMenu1, "MainMenu1")
		Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil})
		Me.MainMenu1.Name = "MainMenu1"
		Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
		'
		'MnuFil
		'
		Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuInSatu, Me.MenuScreen})
		Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
		Me.MnuFil.Name = "MnuFil"
		resources.ApplyResources(Me.MnuFil, "MnuFil")
		'
		'MnuInSatu
		'
		Me.MnuInSatu.MergeAction = System.Windows.Forms.MergeAction.Insert
		Me.MnuInSatu.MergeIndex = 0
		Me.MnuInSatu.Name = "MnuInSatu"
		resources.ApplyResources(Me.MnuInSatu, "MnuInSatu")
		'
		'MenuScreen
		'
		Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
		Me.MenuScreen.MergeIndex = 2
		Me.MenuScreen.Name = "MenuScreen"
		resources.ApplyResources(Me.MenuScreen, "MenuScreen")
		'
		'TimGetDate
		'
		Me.TimGetDate.Interval = 1000
		'
		'FrmProgMonitor
		'
		Me.AllowDrop = True
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.MainMenu1)
		Me.Controls.Add(Me.PnlBlockMonitor)
		Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmProgMonitor"
		Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
		Me.PnlBlockMonitor.ResumeLayout(False)
		CType(Me.dgvProgData, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ToolStrip1.ResumeLayout(False)
		Me.ToolStrip1.PerformLayout()
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents PnlBlockMonitor As System.Windows.Forms.Panel
	Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
	Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
	Friend WithEvents TimGetDate As System.Windows.Forms.Timer
	Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
	Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents lblExchg As System.Windows.Forms.ToolStripLabel
	Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
	Friend WithEvents TSCmbExchg As System.Windows.Forms.ToolStripComboBox
	Private WithEvents dgvProgData As System.Windows.Forms.DataGridView
	Friend WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
End Namespace
