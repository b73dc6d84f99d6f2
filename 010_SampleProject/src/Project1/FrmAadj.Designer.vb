Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAadj
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要
    Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Timer2 As System.Windows.Forms.Timer
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAadj))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdUpdate_0 = New System.Windows.Forms.Button
        Me.CmdAuto_0 = New System.Windows.Forms.Button
        Me.CmdUpdate_1 = New System.Windows.Forms.Button
        Me.CmdAuto_1 = New System.Windows.Forms.Button
        Me.CmdUpdate_2 = New System.Windows.Forms.Button
        Me.CmdAuto_2 = New System.Windows.Forms.Button
        Me.dvgData_2 = New Project1.DataGridViewEx2
        Me.dvgCAssortment_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCNo_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCName_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_Max_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCKigou_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMax_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCValue_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCUnit_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgC_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCIndexNo_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCScale_2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgData_1 = New Project1.DataGridViewEx2
        Me.dvgCAssortment_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCNo_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCName_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_Max_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCKigou_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMax_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCValue_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCUnit_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgC_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCIndexNo_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCScale_1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgData_0 = New Project1.DataGridViewEx2
        Me.dvgCAssortment_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCNo_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCName_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_Max_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCKigou_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMax_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCValue_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCUnit_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgC_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCIndexNo_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCScale_0 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me._Frame4_0 = New System.Windows.Forms.Panel
        Me.Tabstrip1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me._Frame4_1 = New System.Windows.Forms.Panel
        Me._Frame4_2 = New System.Windows.Forms.Panel
        Me.CmdClose = New System.Windows.Forms.Button
        Me.TBar = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel
        Me.tbExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dvgData_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgData_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgData_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Frame4_0.SuspendLayout()
        Me.Tabstrip1.SuspendLayout()
        Me._Frame4_1.SuspendLayout()
        Me._Frame4_2.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdUpdate_0
        '
        resources.ApplyResources(Me.CmdUpdate_0, "CmdUpdate_0")
        Me.CmdUpdate_0.Name = "CmdUpdate_0"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdate_0, CType(resources.GetObject("CmdUpdate_0.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdate_0, resources.GetString("CmdUpdate_0.ToolTip"))
        Me.CmdUpdate_0.UseVisualStyleBackColor = False
        '
        'CmdAuto_0
        '
        resources.ApplyResources(Me.CmdAuto_0, "CmdAuto_0")
        Me.CmdAuto_0.Name = "CmdAuto_0"
        Me.HelpProvider1.SetShowHelp(Me.CmdAuto_0, CType(resources.GetObject("CmdAuto_0.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdAuto_0, resources.GetString("CmdAuto_0.ToolTip"))
        Me.CmdAuto_0.UseVisualStyleBackColor = False
        '
        'CmdUpdate_1
        '
        resources.ApplyResources(Me.CmdUpdate_1, "CmdUpdate_1")
        Me.CmdUpdate_1.Name = "CmdUpdate_1"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdate_1, CType(resources.GetObject("CmdUpdate_1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdate_1, resources.GetString("CmdUpdate_1.ToolTip"))
        Me.CmdUpdate_1.UseVisualStyleBackColor = False
        '
        'CmdAuto_1
        '
        resources.ApplyResources(Me.CmdAuto_1, "CmdAuto_1")
        Me.CmdAuto_1.Name = "CmdAuto_1"
        Me.HelpProvider1.SetShowHelp(Me.CmdAuto_1, CType(resources.GetObject("CmdAuto_1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdAuto_1, resources.GetString("CmdAuto_1.ToolTip"))
        Me.CmdAuto_1.UseVisualStyleBackColor = False
        '
        'CmdUpdate_2
        '
        resources.ApplyResources(Me.CmdUpdate_2, "CmdUpdate_2")
        Me.CmdUpdate_2.Name = "CmdUpdate_2"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdate_2, CType(resources.GetObject("CmdUpdate_2.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdate_2, resources.GetString("CmdUpdate_2.ToolTip"))
        Me.CmdUpdate_2.UseVisualStyleBackColor = False
        '
        'CmdAuto_2
        '
        resources.ApplyResources(Me.CmdAuto_2, "CmdAuto_2")
        Me.CmdAuto_2.Name = "CmdAuto_2"
        Me.HelpProvider1.SetShowHelp(Me.CmdAuto_2, CType(resources.GetObject("CmdAuto_2.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdAuto_2, resources.GetString("CmdAuto_2.ToolTip"))
        Me.CmdAuto_2.UseVisualStyleBackColor = False
        '
        'dvgData_2
        '
        Me.dvgData_2.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgData_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgData_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgData_2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCAssortment_2, Me.dvgCNo_2, Me.dvgCName_2, Me.dvgCMin_Max_2, Me.dvgCMin_2, Me.dvgCKigou_2, Me.dvgCMax_2, Me.dvgCValue_2, Me.dvgCUnit_2, Me.dvgC_2, Me.dvgCIndexNo_2, Me.dvgCScale_2})
        Me.dvgData_2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgData_2, "dvgData_2")
        Me.dvgData_2.MultiSelect = False
        Me.dvgData_2.Name = "dvgData_2"
        Me.dvgData_2.RowHeadersVisible = False
        Me.dvgData_2.RowTemplate.Height = 21
        Me.dvgData_2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData_2, CType(resources.GetObject("dvgData_2.ShowHelp"), Boolean))
        Me.dvgData_2.StandardTab = True
        '
        'dvgCAssortment_2
        '
        resources.ApplyResources(Me.dvgCAssortment_2, "dvgCAssortment_2")
        Me.dvgCAssortment_2.Name = "dvgCAssortment_2"
        '
        'dvgCNo_2
        '
        resources.ApplyResources(Me.dvgCNo_2, "dvgCNo_2")
        Me.dvgCNo_2.Name = "dvgCNo_2"
        '
        'dvgCName_2
        '
        resources.ApplyResources(Me.dvgCName_2, "dvgCName_2")
        Me.dvgCName_2.Name = "dvgCName_2"
        '
        'dvgCMin_Max_2
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font(AppFonts.MiddleFont(False).Name, AppFonts.MiddleFont(False).Size, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dvgCMin_Max_2.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.dvgCMin_Max_2, "dvgCMin_Max_2")
        Me.dvgCMin_Max_2.Name = "dvgCMin_Max_2"
        '
        'dvgCMin_2
        '
        resources.ApplyResources(Me.dvgCMin_2, "dvgCMin_2")
        Me.dvgCMin_2.Name = "dvgCMin_2"
        '
        'dvgCKigou_2
        '
        resources.ApplyResources(Me.dvgCKigou_2, "dvgCKigou_2")
        Me.dvgCKigou_2.Name = "dvgCKigou_2"
        '
        'dvgCMax_2
        '
        resources.ApplyResources(Me.dvgCMax_2, "dvgCMax_2")
        Me.dvgCMax_2.Name = "dvgCMax_2"
        '
        'dvgCValue_2
        '
        resources.ApplyResources(Me.dvgCValue_2, "dvgCValue_2")
        Me.dvgCValue_2.Name = "dvgCValue_2"
        '
        'dvgCUnit_2
        '
        resources.ApplyResources(Me.dvgCUnit_2, "dvgCUnit_2")
        Me.dvgCUnit_2.Name = "dvgCUnit_2"
        '
        'dvgC_2
        '
        resources.ApplyResources(Me.dvgC_2, "dvgC_2")
        Me.dvgC_2.Name = "dvgC_2"
        '
        'dvgCIndexNo_2
        '
        resources.ApplyResources(Me.dvgCIndexNo_2, "dvgCIndexNo_2")
        Me.dvgCIndexNo_2.Name = "dvgCIndexNo_2"
        '
        'dvgCScale_2
        '
        resources.ApplyResources(Me.dvgCScale_2, "dvgCScale_2")
        Me.dvgCScale_2.Name = "dvgCScale_2"
        '
        'dvgData_1
        '
        Me.dvgData_1.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgData_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.dvgData_1, "dvgData_1")
        Me.dvgData_1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCAssortment_1, Me.dvgCNo_1, Me.dvgCName_1, Me.dvgCMin_Max_1, Me.dvgCMin_1, Me.dvgCKigou_1, Me.dvgCMax_1, Me.dvgCValue_1, Me.dvgCUnit_1, Me.dvgC_1, Me.dvgCIndexNo_1, Me.dvgCScale_1})
        Me.dvgData_1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgData_1.MultiSelect = False
        Me.dvgData_1.Name = "dvgData_1"
        Me.dvgData_1.RowHeadersVisible = False
        Me.dvgData_1.RowTemplate.Height = 21
        Me.dvgData_1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData_1, CType(resources.GetObject("dvgData_1.ShowHelp"), Boolean))
        Me.dvgData_1.StandardTab = True
        '
        'dvgCAssortment_1
        '
        resources.ApplyResources(Me.dvgCAssortment_1, "dvgCAssortment_1")
        Me.dvgCAssortment_1.Name = "dvgCAssortment_1"
        '
        'dvgCNo_1
        '
        resources.ApplyResources(Me.dvgCNo_1, "dvgCNo_1")
        Me.dvgCNo_1.Name = "dvgCNo_1"
        '
        'dvgCName_1
        '
        resources.ApplyResources(Me.dvgCName_1, "dvgCName_1")
        Me.dvgCName_1.Name = "dvgCName_1"
        '
        'dvgCMin_Max_1
        '
        Me.dvgCMin_Max_1.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.dvgCMin_Max_1, "dvgCMin_Max_1")
        Me.dvgCMin_Max_1.Name = "dvgCMin_Max_1"
        '
        'dvgCMin_1
        '
        resources.ApplyResources(Me.dvgCMin_1, "dvgCMin_1")
        Me.dvgCMin_1.Name = "dvgCMin_1"
        '
        'dvgCKigou_1
        '
        resources.ApplyResources(Me.dvgCKigou_1, "dvgCKigou_1")
        Me.dvgCKigou_1.Name = "dvgCKigou_1"
        '
        'dvgCMax_1
        '
        resources.ApplyResources(Me.dvgCMax_1, "dvgCMax_1")
        Me.dvgCMax_1.Name = "dvgCMax_1"
        '
        'dvgCValue_1
        '
        resources.ApplyResources(Me.dvgCValue_1, "dvgCValue_1")
        Me.dvgCValue_1.Name = "dvgCValue_1"
        '
        'dvgCUnit_1
        '
        resources.ApplyResources(Me.dvgCUnit_1, "dvgCUnit_1")
        Me.dvgCUnit_1.Name = "dvgCUnit_1"
        '
        'dvgC_1
        '
        resources.ApplyResources(Me.dvgC_1, "dvgC_1")
        Me.dvgC_1.Name = "dvgC_1"
        '
        'dvgCIndexNo_1
        '
        resources.ApplyResources(Me.dvgCIndexNo_1, "dvgCIndexNo_1")
        Me.dvgCIndexNo_1.Name = "dvgCIndexNo_1"
        '
        'dvgCScale_1
        '
        resources.ApplyResources(Me.dvgCScale_1, "dvgCScale_1")
        Me.dvgCScale_1.Name = "dvgCScale_1"
        '
        'dvgData_0
        '
        Me.dvgData_0.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgData_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgData_0.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgData_0.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCAssortment_0, Me.dvgCNo_0, Me.dvgCName_0, Me.dvgCMin_Max_0, Me.dvgCMin_0, Me.dvgCKigou_0, Me.dvgCMax_0, Me.dvgCValue_0, Me.dvgCUnit_0, Me.dvgC_0, Me.dvgCIndexNo_0, Me.dvgCScale_0})
        Me.dvgData_0.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgData_0, "dvgData_0")
        Me.dvgData_0.MultiSelect = False
        Me.dvgData_0.Name = "dvgData_0"
        Me.dvgData_0.RowHeadersVisible = False
        Me.dvgData_0.RowTemplate.Height = 21
        Me.dvgData_0.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData_0, CType(resources.GetObject("dvgData_0.ShowHelp"), Boolean))
        Me.dvgData_0.StandardTab = True
        '
        'dvgCAssortment_0
        '
        resources.ApplyResources(Me.dvgCAssortment_0, "dvgCAssortment_0")
        Me.dvgCAssortment_0.Name = "dvgCAssortment_0"
        '
        'dvgCNo_0
        '
        resources.ApplyResources(Me.dvgCNo_0, "dvgCNo_0")
        Me.dvgCNo_0.Name = "dvgCNo_0"
        '
        'dvgCName_0
        '
        resources.ApplyResources(Me.dvgCName_0, "dvgCName_0")
        Me.dvgCName_0.Name = "dvgCName_0"
        '
        'dvgCMin_Max_0
        '
        Me.dvgCMin_Max_0.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.dvgCMin_Max_0, "dvgCMin_Max_0")
        Me.dvgCMin_Max_0.Name = "dvgCMin_Max_0"
        '
        'dvgCMin_0
        '
        resources.ApplyResources(Me.dvgCMin_0, "dvgCMin_0")
        Me.dvgCMin_0.Name = "dvgCMin_0"
        '
        'dvgCKigou_0
        '
        resources.ApplyResources(Me.dvgCKigou_0, "dvgCKigou_0")
        Me.dvgCKigou_0.Name = "dvgCKigou_0"
        '
        'dvgCMax_0
        '
        resources.ApplyResources(Me.dvgCMax_0, "dvgCMax_0")
        Me.dvgCMax_0.Name = "dvgCMax_0"
        '
        'dvgCValue_0
        '
        resources.ApplyResources(Me.dvgCValue_0, "dvgCValue_0")
        Me.dvgCValue_0.Name = "dvgCValue_0"
        '
        'dvgCUnit_0
        '
        resources.ApplyResources(Me.dvgCUnit_0, "dvgCUnit_0")
        Me.dvgCUnit_0.Name = "dvgCUnit_0"
        '
        'dvgC_0
        '
        resources.ApplyResources(Me.dvgC_0, "dvgC_0")
        Me.dvgC_0.Name = "dvgC_0"
        '
        'dvgCIndexNo_0
        '
        resources.ApplyResources(Me.dvgCIndexNo_0, "dvgCIndexNo_0")
        Me.dvgCIndexNo_0.Name = "dvgCIndexNo_0"
        '
        'dvgCScale_0
        '
        resources.ApplyResources(Me.dvgCScale_0, "dvgCScale_0")
        Me.dvgCScale_0.Name = "dvgCScale_0"
        '
        '_Frame4_0
        '
        Me._Frame4_0.Controls.Add(Me.dvgData_0)
        Me._Frame4_0.Controls.Add(Me.CmdUpdate_0)
        Me._Frame4_0.Controls.Add(Me.CmdAuto_0)
        resources.ApplyResources(Me._Frame4_0, "_Frame4_0")
        Me._Frame4_0.Name = "_Frame4_0"
        Me.HelpProvider1.SetShowHelp(Me._Frame4_0, CType(resources.GetObject("_Frame4_0.ShowHelp"), Boolean))
        '
        'Tabstrip1
        '
        resources.ApplyResources(Me.Tabstrip1, "Tabstrip1")
        Me.Tabstrip1.Controls.Add(Me.TabPage1)
        Me.Tabstrip1.Name = "Tabstrip1"
        Me.Tabstrip1.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.Tabstrip1, CType(resources.GetObject("Tabstrip1.ShowHelp"), Boolean))
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        '_Frame4_1
        '
        Me._Frame4_1.Controls.Add(Me.dvgData_1)
        Me._Frame4_1.Controls.Add(Me.CmdUpdate_1)
        Me._Frame4_1.Controls.Add(Me.CmdAuto_1)
        resources.ApplyResources(Me._Frame4_1, "_Frame4_1")
        Me._Frame4_1.Name = "_Frame4_1"
        Me.HelpProvider1.SetShowHelp(Me._Frame4_1, CType(resources.GetObject("_Frame4_1.ShowHelp"), Boolean))
        '
        '_Frame4_2
        '
        Me._Frame4_2.Controls.Add(Me.dvgData_2)
        Me._Frame4_2.Controls.Add(Me.CmdUpdate_2)
        Me._Frame4_2.Controls.Add(Me.CmdAuto_2)
        resources.ApplyResources(Me._Frame4_2, "_Frame4_2")
        Me._Frame4_2.Name = "_Frame4_2"
        Me.HelpProvider1.SetShowHelp(Me._Frame4_2, CType(resources.GetObject("_Frame4_2.ShowHelp"), Boolean))
        '
        'CmdClose
        '
        resources.ApplyResources(Me.CmdClose, "CmdClose")
        Me.CmdClose.Name = "CmdClose"
        Me.HelpProvider1.SetShowHelp(Me.CmdClose, CType(resources.GetObject("CmdClose.ShowHelp"), Boolean))
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.tbExit, Me.ToolStripSeparator2, Me.ScreenCap})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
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
        '
        'Timer1
        '
        Me.Timer1.Interval = 500
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmAadj
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me._Frame4_0)
        Me.Controls.Add(Me._Frame4_2)
        Me.Controls.Add(Me._Frame4_1)
        Me.Controls.Add(Me.Tabstrip1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAadj"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        CType(Me.dvgData_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgData_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgData_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Frame4_0.ResumeLayout(False)
        Me.Tabstrip1.ResumeLayout(False)
        Me._Frame4_1.ResumeLayout(False)
        Me._Frame4_2.ResumeLayout(False)
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Tabstrip1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents _Frame4_0 As System.Windows.Forms.Panel
    Friend WithEvents _Frame4_1 As System.Windows.Forms.Panel
    Friend WithEvents CmdUpdate_0 As System.Windows.Forms.Button
    Friend WithEvents CmdAuto_0 As System.Windows.Forms.Button
    Friend WithEvents _Frame4_2 As System.Windows.Forms.Panel
    Friend WithEvents CmdUpdate_2 As System.Windows.Forms.Button
    Friend WithEvents CmdAuto_2 As System.Windows.Forms.Button
    Friend WithEvents CmdUpdate_1 As System.Windows.Forms.Button
    Friend WithEvents CmdAuto_1 As System.Windows.Forms.Button
    Friend WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents dvgData_2 As Project1.DataGridViewEx2
    Friend WithEvents dvgData_1 As Project1.DataGridViewEx2
    Friend WithEvents dvgData_0 As Project1.DataGridViewEx2
    Friend WithEvents dvgCAssortment_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCName_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCKigou_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgC_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIndexNo_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCScale_1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents dvgCAssortment_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCName_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCKigou_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgC_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIndexNo_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCScale_0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCAssortment_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCName_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCKigou_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMax_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgC_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIndexNo_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCScale_2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
#End Region
End Class
End Namespace
