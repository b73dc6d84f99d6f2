Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTrbl
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmTrbl))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Trbl_Grid_0 = New Project1.DataGridViewEx()
		Me.Trbl_Grid_1 = New Project1.DataGridViewEx()
		Me.Trbl_Grid_2 = New Project1.DataGridViewEx()
		Me.Trbl_Grid_3 = New Project1.DataGridViewEx()
		Me.TabPage1 = New System.Windows.Forms.TabPage()
		Me._Frame4_0 = New System.Windows.Forms.Panel()
		Me.LblComment_0 = New System.Windows.Forms.Label()
		Me.Tabstrip1 = New System.Windows.Forms.TabControl()
		Me._Frame4_1 = New System.Windows.Forms.Panel()
		Me.LblComment_1 = New System.Windows.Forms.Label()
		Me._Frame4_2 = New System.Windows.Forms.Panel()
		Me.LblComment_2 = New System.Windows.Forms.Label()
		Me._Frame4_3 = New System.Windows.Forms.Panel()
		Me.LblComment_3 = New System.Windows.Forms.Label()
		Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
		Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuStartStop = New System.Windows.Forms.ToolStripMenuItem()
		Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
		Me.MnuTrblHelp = New System.Windows.Forms.ToolStripMenuItem()
		Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
		Me.StartStop = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
		Me.tbExit = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
		Me.tbInfo = New System.Windows.Forms.ToolStripButton()
		Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
		Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
		Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
		CType(Me.Trbl_Grid_0, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Trbl_Grid_1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Trbl_Grid_2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Trbl_Grid_3, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._Frame4_0.SuspendLayout()
		Me.Tabstrip1.SuspendLayout()
		Me._Frame4_1.SuspendLayout()
		Me._Frame4_2.SuspendLayout()
		Me._Frame4_3.SuspendLayout()
		Me.MainMenu1.SuspendLayout()
		Me.ToolStrip1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Trbl_Grid_0
		'
		Me.Trbl_Grid_0.AllowUserToAddRows = False
		Me.Trbl_Grid_0.AllowUserToDeleteRows = False
		Me.Trbl_Grid_0.AllowUserToResizeRows = False
		resources.ApplyResources(Me.Trbl_Grid_0, "Trbl_Grid_0")
		Me.Trbl_Grid_0.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Trbl_Grid_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Trbl_Grid_0.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Trbl_Grid_0.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Trbl_Grid_0.EnableHeadersVisualStyles = False
		Me.Trbl_Grid_0.Name = "Trbl_Grid_0"
		Me.Trbl_Grid_0.RowTemplate.Height = 20
		Me.Trbl_Grid_0.RowTemplate.ReadOnly = True
		Me.Trbl_Grid_0.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.HelpProvider1.SetShowHelp(Me.Trbl_Grid_0, CType(resources.GetObject("Trbl_Grid_0.ShowHelp"), Boolean))
		Me.Trbl_Grid_0.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Trbl_Grid_0, resources.GetString("Trbl_Grid_0.ToolTip"))
		'
		'Trbl_Grid_1
		'
		Me.Trbl_Grid_1.AllowUserToAddRows = False
		Me.Trbl_Grid_1.AllowUserToDeleteRows = False
		Me.Trbl_Grid_1.AllowUserToResizeRows = False
		resources.ApplyResources(Me.Trbl_Grid_1, "Trbl_Grid_1")
		Me.Trbl_Grid_1.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Trbl_Grid_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Trbl_Grid_1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Trbl_Grid_1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Trbl_Grid_1.EnableHeadersVisualStyles = False
		Me.Trbl_Grid_1.Name = "Trbl_Grid_1"
		Me.Trbl_Grid_1.RowTemplate.Height = 20
		Me.Trbl_Grid_1.RowTemplate.ReadOnly = True
		Me.Trbl_Grid_1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.HelpProvider1.SetShowHelp(Me.Trbl_Grid_1, CType(resources.GetObject("Trbl_Grid_1.ShowHelp"), Boolean))
		Me.Trbl_Grid_1.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Trbl_Grid_1, resources.GetString("Trbl_Grid_1.ToolTip"))
		'
		'Trbl_Grid_2
		'
		Me.Trbl_Grid_2.AllowUserToAddRows = False
		Me.Trbl_Grid_2.AllowUserToDeleteRows = False
		Me.Trbl_Grid_2.AllowUserToResizeRows = False
		resources.ApplyResources(Me.Trbl_Grid_2, "Trbl_Grid_2")
		Me.Trbl_Grid_2.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Trbl_Grid_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Trbl_Grid_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Trbl_Grid_2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Trbl_Grid_2.EnableHeadersVisualStyles = False
		Me.Trbl_Grid_2.Name = "Trbl_Grid_2"
		Me.Trbl_Grid_2.RowTemplate.Height = 20
		Me.Trbl_Grid_2.RowTemplate.ReadOnly = True
		Me.Trbl_Grid_2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.HelpProvider1.SetShowHelp(Me.Trbl_Grid_2, CType(resources.GetObject("Trbl_Grid_2.ShowHelp"), Boolean))
		Me.Trbl_Grid_2.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Trbl_Grid_2, resources.GetString("Trbl_Grid_2.ToolTip"))
		'
		'Trbl_Grid_3
		'
		Me.Trbl_Grid_3.AllowUserToAddRows = False
		Me.Trbl_Grid_3.AllowUserToDeleteRows = False
		Me.Trbl_Grid_3.AllowUserToResizeRows = False
		resources.ApplyResources(Me.Trbl_Grid_3, "Trbl_Grid_3")
		Me.Trbl_Grid_3.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Trbl_Grid_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Trbl_Grid_3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Trbl_Grid_3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Trbl_Grid_3.EnableHeadersVisualStyles = False
		Me.Trbl_Grid_3.Name = "Trbl_Grid_3"
		Me.Trbl_Grid_3.RowTemplate.Height = 20
		Me.Trbl_Grid_3.RowTemplate.ReadOnly = True
		Me.Trbl_Grid_3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.HelpProvider1.SetShowHelp(Me.Trbl_Grid_3, CType(resources.GetObject("Trbl_Grid_3.ShowHelp"), Boolean))
		Me.Trbl_Grid_3.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Trbl_Grid_3, resources.GetString("Trbl_Grid_3.ToolTip"))
		'
		'TabPage1
		'
		resources.ApplyResources(Me.TabPage1, "TabPage1")
		Me.TabPage1.Name = "TabPage1"
		Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
		Me.TabPage1.UseVisualStyleBackColor = True
		'
		'_Frame4_0
		'
		Me._Frame4_0.Controls.Add(Me.Trbl_Grid_0)
		Me._Frame4_0.Controls.Add(Me.LblComment_0)
		resources.ApplyResources(Me._Frame4_0, "_Frame4_0")
		Me._Frame4_0.Name = "_Frame4_0"
		Me.HelpProvider1.SetShowHelp(Me._Frame4_0, CType(resources.GetObject("_Frame4_0.ShowHelp"), Boolean))
		'
		'LblComment_0
		'
		resources.ApplyResources(Me.LblComment_0, "LblComment_0")
		Me.LblComment_0.Name = "LblComment_0"
		Me.HelpProvider1.SetShowHelp(Me.LblComment_0, CType(resources.GetObject("LblComment_0.ShowHelp"), Boolean))
		'
		'Tabstrip1
		'
		Me.Tabstrip1.Controls.Add(Me.TabPage1)
		resources.ApplyResources(Me.Tabstrip1, "Tabstrip1")
		Me.Tabstrip1.Name = "Tabstrip1"
		Me.Tabstrip1.SelectedIndex = 0
		Me.HelpProvider1.SetShowHelp(Me.Tabstrip1, CType(resources.GetObject("Tabstrip1.ShowHelp"), Boolean))
		'
		'_Frame4_1
		'
		Me._Frame4_1.Controls.Add(Me.Trbl_Grid_1)
		Me._Frame4_1.Controls.Add(Me.LblComment_1)
		resources.ApplyResources(Me._Frame4_1, "_Frame4_1")
		Me._Frame4_1.Name = "_Frame4_1"
		Me.HelpProvider1.SetShowHelp(Me._Frame4_1, CType(resources.GetObject("_Frame4_1.ShowHelp"), Boolean))
		'
		'LblComment_1
		'
		resources.ApplyResources(Me.LblComment_1, "LblComment_1")
		Me.LblComment_1.Name = "LblComment_1"
		Me.HelpProvider1.SetShowHelp(Me.LblComment_1, CType(resources.GetObject("LblComment_1.ShowHelp"), Boolean))
		'
		'_Frame4_2
		'
		Me._Frame4_2.Controls.Add(Me.Trbl_Grid_2)
		Me._Frame4_2.Controls.Add(Me.LblComment_2)
		resources.ApplyResources(Me._Frame4_2, "_Frame4_2")
		Me._Frame4_2.Name = "_Frame4_2"
		Me.HelpProvider1.SetShowHelp(Me._Frame4_2, CType(resources.GetObject("_Frame4_2.ShowHelp"), Boolean))
		'
		'LblComment_2
		'
		resources.ApplyResources(Me.LblComment_2, "LblComment_2")
		Me.LblComment_2.Name = "LblComment_2"
		Me.HelpProvider1.SetShowHelp(Me.LblComment_2, CType(resources.GetObject("LblComment_2.ShowHelp"), Boolean))
		'
		'_Frame4_3
		'
		Me._Frame4_3.Controls.Add(Me.Trbl_Grid_3)
		Me._Frame4_3.Controls.Add(Me.LblComment_3)
		resources.ApplyResources(Me._Frame4_3, "_Frame4_3")
		Me._Frame4_3.Name = "_Frame4_3"
		Me.HelpProvider1.SetShowHelp(Me._Frame4_3, CType(resources.GetObject("_Frame4_3.ShowHelp"), Boolean))
		'
		'LblComment_3
		'
		resources.ApplyResources(Me.LblComment_3, "LblComment_3")
		Me.LblComment_3.Name = "LblComment_3"
		Me.HelpProvider1.SetShowHelp(Me.LblComment_3, CType(resources.GetObject("LblComment_3.ShowHelp"), Boolean))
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
		Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuStartStop, Me.MenuScreen})
		Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
		Me.MnuFil.Name = "MnuFil"
		resources.ApplyResources(Me.MnuFil, "MnuFil")
		'
		'MnuStartStop
		'
		Me.MnuStartStop.MergeAction = System.Windows.Forms.MergeAction.Insert
		Me.MnuStartStop.MergeIndex = 0
		Me.MnuStartStop.Name = "MnuStartStop"
		resources.ApplyResources(Me.MnuStartStop, "MnuStartStop")
		'
		'MenuScreen
		'
		Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
		Me.MenuScreen.MergeIndex = 2
		Me.MenuScreen.Name = "MenuScreen"
		resources.ApplyResources(Me.MenuScreen, "MenuScreen")
		'
		'MnuHelp
		'
		Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuTrblHelp})
		Me.MnuHelp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
		Me.MnuHelp.Name = "MnuHelp"
		resources.ApplyResources(Me.MnuHelp, "MnuHelp")
		'
		'MnuTrblHelp
		'
		Me.MnuTrblHelp.MergeAction = System.Windows.Forms.MergeAction.Insert
		Me.MnuTrblHelp.MergeIndex = 3
		Me.MnuTrblHelp.Name = "MnuTrblHelp"
		resources.ApplyResources(Me.MnuTrblHelp, "MnuTrblHelp")
		'
		'ToolStrip1
		'
		resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
		Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
		Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartStop, Me.ToolStripSeparator1, Me.tbExit, Me.ToolStripSeparator2, Me.tbInfo, Me.ToolStripLabel1, Me.ScreenCap})
		Me.ToolStrip1.Name = "ToolStrip1"
		Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
		Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
		'
		'StartStop
		'
		resources.ApplyResources(Me.StartStop, "StartStop")
		Me.StartStop.Name = "StartStop"
		'
		'ToolStripSeparator1
		'
		resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
		Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
		'
		'tbExit
		'
		resources.ApplyResources(Me.tbExit, "tbExit")
		Me.tbExit.Name = "tbExit"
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
		'ToolStripLabel1
		'
		resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
		Me.ToolStripLabel1.Name = "ToolStripLabel1"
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
		Me.ImageList1.Images.SetKeyName(0, "TRFFC19A.ICO")
		Me.ImageList1.Images.SetKeyName(1, "Camera.ICO")
		Me.ImageList1.Images.SetKeyName(2, "Escape.ICO")
		Me.ImageList1.Images.SetKeyName(3, "Run.ICO")
		Me.ImageList1.Images.SetKeyName(4, "hatena.ICO")
		'
		'TimScrCap
		'
		Me.TimScrCap.Interval = 10
		'
		'FrmTrbl
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.MainMenu1)
		Me.Controls.Add(Me._Frame4_0)
		Me.Controls.Add(Me._Frame4_1)
		Me.Controls.Add(Me._Frame4_2)
		Me.Controls.Add(Me._Frame4_3)
		Me.Controls.Add(Me.Tabstrip1)
		Me.Controls.Add(Me.ToolStrip1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmTrbl"
		Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
		CType(Me.Trbl_Grid_0, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Trbl_Grid_1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Trbl_Grid_2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Trbl_Grid_3, System.ComponentModel.ISupportInitialize).EndInit()
		Me._Frame4_0.ResumeLayout(False)
		Me.Tabstrip1.ResumeLayout(False)
		Me._Frame4_1.ResumeLayout(False)
		Me._Frame4_2.ResumeLayout(False)
		Me._Frame4_3.ResumeLayout(False)
		Me.MainMenu1.ResumeLayout(False)
		Me.MainMenu1.PerformLayout()
		Me.ToolStrip1.ResumeLayout(False)
		Me.ToolStrip1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	Friend WithEvents Tabstrip1 As System.Windows.Forms.TabControl
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents _Frame4_0 As System.Windows.Forms.Panel
	Public WithEvents LblComment_0 As System.Windows.Forms.Label
	Public WithEvents Trbl_Grid_0 As Project1.DataGridViewEx
    Friend WithEvents _Frame4_1 As System.Windows.Forms.Panel
    Public WithEvents Trbl_Grid_1 As Project1.DataGridViewEx
	Public WithEvents LblComment_1 As System.Windows.Forms.Label
    Friend WithEvents _Frame4_2 As System.Windows.Forms.Panel
    Public WithEvents Trbl_Grid_2 As Project1.DataGridViewEx
	Public WithEvents LblComment_2 As System.Windows.Forms.Label
    Friend WithEvents _Frame4_3 As System.Windows.Forms.Panel
    Public WithEvents Trbl_Grid_3 As Project1.DataGridViewEx
	Public WithEvents LblComment_3 As System.Windows.Forms.Label
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTrblHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents StartStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents MnuStartStop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
#End Region
End Class
End Namespace
