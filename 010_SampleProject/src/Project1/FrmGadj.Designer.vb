Namespace Project1
Partial Class FrmGadj
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGadj))
    Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
    Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
    Me.txtGousei = New System.Windows.Forms.Label()
    Me.cmdGouseiUp = New System.Windows.Forms.Button()
    Me.cmdGouseiDown = New System.Windows.Forms.Button()
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
    Me._cobParam_0 = New System.Windows.Forms.ComboBox()
    Me.CmdCust = New System.Windows.Forms.Button()
    Me._cobParam_1 = New System.Windows.Forms.ComboBox()
    Me._cobParam_2 = New System.Windows.Forms.ComboBox()
    Me._cobParam_3 = New System.Windows.Forms.ComboBox()
    Me.dvgParam_0 = New Project1.DataGridViewEx()
    Me.dvgParam_1 = New Project1.DataGridViewEx6()
    Me.dvgParam_2 = New Project1.DataGridViewEx6()
    Me.dvgParam_3 = New Project1.DataGridViewEx()
    Me.cobMeasure = New System.Windows.Forms.ComboBox()
    Me.txtMeasureCount = New System.Windows.Forms.NumericUpDown()
    Me.txtMeasureTime = New System.Windows.Forms.NumericUpDown()
    Me.dvgMon = New Project1.DataGridViewEx()
    Me._CmdSend_0 = New System.Windows.Forms.Button()
    Me._CmdSend_3 = New System.Windows.Forms.Button()
    Me._CmdSend_1 = New System.Windows.Forms.Button()
    Me._CmdSend_2 = New System.Windows.Forms.Button()
    Me.ChkAuto = New System.Windows.Forms.CheckBox()
    Me._CmdMode_0 = New System.Windows.Forms.CheckBox()
    Me._CmdMode_2 = New System.Windows.Forms.CheckBox()
    Me._CmdMode_1 = New System.Windows.Forms.CheckBox()
    Me._CmdMode_3 = New System.Windows.Forms.CheckBox()
    Me.CmdMeasure = New System.Windows.Forms.CheckBox()
    Me.CmdUpdVal = New System.Windows.Forms.Button()
    Me.cbxExtract = New System.Windows.Forms.CheckBox()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.GroupBox5 = New System.Windows.Forms.GroupBox()
    Me._lblParam_1 = New System.Windows.Forms.Label()
    Me._PnlWaku_0 = New System.Windows.Forms.Panel()
    Me._PnlWaku_1 = New System.Windows.Forms.Panel()
    Me.ChkAutoLevel = New System.Windows.Forms.NumericUpDown()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.lblOutouUnit = New System.Windows.Forms.Label()
    Me.lblOutou = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label4 = New System.Windows.Forms.Label()
    Me._lblParam_0 = New System.Windows.Forms.Label()
    Me._lblMessage_0 = New System.Windows.Forms.Label()
    Me._PnlCmd_0 = New System.Windows.Forms.Panel()
    Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
    Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
    Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.MnuGadjHelp = New System.Windows.Forms.ToolStripMenuItem()
    Me.Tabstrip1 = New System.Windows.Forms.TabControl()
    Me.TabPage2 = New System.Windows.Forms.TabPage()
    Me.tlpTabPage2 = New System.Windows.Forms.TableLayoutPanel()
    Me.GroupBox3 = New System.Windows.Forms.GroupBox()
    Me.lblKyoushinUnit = New System.Windows.Forms.Label()
    Me.lblKyoushin = New System.Windows.Forms.Label()
    Me.Label9 = New System.Windows.Forms.Label()
    Me._lblParam_2 = New System.Windows.Forms.Label()
    Me._lblMessage_1 = New System.Windows.Forms.Label()
    Me._PnlCmd_1 = New System.Windows.Forms.Panel()
    Me.GroupBox4 = New System.Windows.Forms.GroupBox()
    Me.lblShindouUnit = New System.Windows.Forms.Label()
    Me.lblShindou = New System.Windows.Forms.Label()
    Me.Label11 = New System.Windows.Forms.Label()
    Me._lblParam_3 = New System.Windows.Forms.Label()
    Me._lblMessage_2 = New System.Windows.Forms.Label()
    Me._PnlCmd_2 = New System.Windows.Forms.Panel()
    Me.ChkFreqAuto = New System.Windows.Forms.CheckBox()
    Me.TabPage3 = New System.Windows.Forms.TabPage()
    Me.GroupBox2 = New System.Windows.Forms.GroupBox()
    Me._lblMessage_4 = New System.Windows.Forms.Label()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me._lblMessage_3 = New System.Windows.Forms.Label()
    Me._PnlCmd_3 = New System.Windows.Forms.Panel()
    Me.TabPage4 = New System.Windows.Forms.TabPage()
    Me.GroupBox7 = New System.Windows.Forms.GroupBox()
    Me.dvgData = New Project1.DataGridViewEx2()
    Me.dvgCExtract = New System.Windows.Forms.DataGridViewCheckBoxColumn()
    Me.dvgCName = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCAssortment = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCMin_Max = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCKigou = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgC = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCIndexNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me.dvgCScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
    Me._lblMessage_5 = New System.Windows.Forms.Label()
    Me.GroupBox6 = New System.Windows.Forms.GroupBox()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.TBar = New System.Windows.Forms.ToolStrip()
    Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
    Me.Recv = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripLabel()
    Me.tbExit = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripLabel()
    Me.EEP = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
    Me.tbInfo = New System.Windows.Forms.ToolStripButton()
    Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripLabel()
    Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
    Me.PnlGadj = New System.Windows.Forms.Panel()
    Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
    Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
    Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
    Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
    Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
    Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SplitContainer1.Panel1.SuspendLayout()
    Me.SplitContainer1.Panel2.SuspendLayout()
    Me.SplitContainer1.SuspendLayout()
    CType(Me.dvgParam_0, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvgParam_1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvgParam_2, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvgParam_3, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtMeasureCount, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.txtMeasureTime, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.dvgMon, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.TabPage1.SuspendLayout()
    Me.GroupBox5.SuspendLayout()
    Me._PnlWaku_0.SuspendLayout()
    Me._PnlWaku_1.SuspendLayout()
    CType(Me.ChkAutoLevel, System.ComponentModel.ISupportInitialize).BeginInit()
    Me._PnlCmd_0.SuspendLayout()
    Me.MainMenu1.SuspendLayout()
    Me.Tabstrip1.SuspendLayout()
    Me.TabPage2.SuspendLayout()
    Me.tlpTabPage2.SuspendLayout()
    Me.GroupBox3.SuspendLayout()
    Me._PnlCmd_1.SuspendLayout()
    Me.GroupBox4.SuspendLayout()
    Me._PnlCmd_2.SuspendLayout()
    Me.TabPage3.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.GroupBox1.SuspendLayout()
    Me._PnlCmd_3.SuspendLayout()
    Me.TabPage4.SuspendLayout()
    Me.GroupBox7.SuspendLayout()
    CType(Me.dvgData, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.GroupBox6.SuspendLayout()
    Me.TBar.SuspendLayout()
    Me.PnlGadj.SuspendLayout()
    Me.SuspendLayout()
    '
    'SplitContainer1
    '
    Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
    Me.SplitContainer1.Name = "SplitContainer1"
    '
    'SplitContainer1.Panel1
    '
    Me.SplitContainer1.Panel1.Controls.Add(Me.txtGousei)
    Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
    '
    'SplitContainer1.Panel2
    '
    Me.SplitContainer1.Panel2.BackColor = System.Drawing.SystemColors.Control
    Me.SplitContainer1.Panel2.Controls.Add(Me.cmdGouseiUp)
    Me.SplitContainer1.Panel2.Controls.Add(Me.cmdGouseiDown)
    Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
    Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
    Me.SplitContainer1.TabStop = False
    '
    'txtGousei
    '
    resources.ApplyResources(Me.txtGousei, "txtGousei")
    Me.txtGousei.Name = "txtGousei"
    Me.HelpProvider1.SetShowHelp(Me.txtGousei, CType(resources.GetObject("txtGousei.ShowHelp"), Boolean))
    '
    'cmdGouseiUp
    '
    resources.ApplyResources(Me.cmdGouseiUp, "cmdGouseiUp")
    Me.cmdGouseiUp.Name = "cmdGouseiUp"
    Me.HelpProvider1.SetShowHelp(Me.cmdGouseiUp, CType(resources.GetObject("cmdGouseiUp.ShowHelp"), Boolean))
    Me.cmdGouseiUp.UseVisualStyleBackColor = False
    '
    'cmdGouseiDown
    '
    resources.ApplyResources(Me.cmdGouseiDown, "cmdGouseiDown")
    Me.cmdGouseiDown.Name = "cmdGouseiDown"
    Me.HelpProvider1.SetShowHelp(Me.cmdGouseiDown, CType(resources.GetObject("cmdGouseiDown.ShowHelp"), Boolean))
    Me.cmdGouseiDown.UseVisualStyleBackColor = False
    '
    '_cobParam_0
    '
    Me._cobParam_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me._cobParam_0, "_cobParam_0")
    Me._cobParam_0.Name = "_cobParam_0"
    Me.HelpProvider1.SetShowHelp(Me._cobParam_0, CType(resources.GetObject("_cobParam_0.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._cobParam_0, resources.GetString("_cobParam_0.ToolTip"))
    '
    'CmdCust
    '
    resources.ApplyResources(Me.CmdCust, "CmdCust")
    Me.CmdCust.Name = "CmdCust"
    Me.HelpProvider1.SetShowHelp(Me.CmdCust, CType(resources.GetObject("CmdCust.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.CmdCust, resources.GetString("CmdCust.ToolTip"))
    Me.CmdCust.UseVisualStyleBackColor = False
    '
    '_cobParam_1
    '
    Me._cobParam_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me._cobParam_1, "_cobParam_1")
    Me._cobParam_1.Name = "_cobParam_1"
    Me.HelpProvider1.SetShowHelp(Me._cobParam_1, CType(resources.GetObject("_cobParam_1.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._cobParam_1, resources.GetString("_cobParam_1.ToolTip"))
    '
    '_cobParam_2
    '
    Me._cobParam_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me._cobParam_2, "_cobParam_2")
    Me._cobParam_2.Name = "_cobParam_2"
    Me.HelpProvider1.SetShowHelp(Me._cobParam_2, CType(resources.GetObject("_cobParam_2.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._cobParam_2, resources.GetString("_cobParam_2.ToolTip"))
    '
    '_cobParam_3
    '
    Me._cobParam_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me._cobParam_3, "_cobParam_3")
    Me._cobParam_3.Name = "_cobParam_3"
    Me.HelpProvider1.SetShowHelp(Me._cobParam_3, CType(resources.GetObject("_cobParam_3.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._cobParam_3, resources.GetString("_cobParam_3.ToolTip"))
    '
    'dvgParam_0
    '
    Me.dvgParam_0.AllowUserToAddRows = False
    Me.dvgParam_0.AllowUserToDeleteRows = False
    Me.dvgParam_0.AllowUserToResizeRows = False
    Me.dvgParam_0.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgParam_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgParam_0.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgParam_0.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dvgParam_0.EnableHeadersVisualStyles = False
    resources.ApplyResources(Me.dvgParam_0, "dvgParam_0")
    Me.dvgParam_0.Name = "dvgParam_0"
    Me.dvgParam_0.RowTemplate.Height = 20
    Me.dvgParam_0.RowTemplate.ReadOnly = True
    Me.dvgParam_0.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgParam_0.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.dvgParam_0.ShowEditingIcon = False
    Me.HelpProvider1.SetShowHelp(Me.dvgParam_0, CType(resources.GetObject("dvgParam_0.ShowHelp"), Boolean))
    Me.dvgParam_0.StandardTab = True
    Me.ToolTip1.SetToolTip(Me.dvgParam_0, resources.GetString("dvgParam_0.ToolTip"))
    '
    'dvgParam_1
    '
    Me.dvgParam_1.AllowUserToAddRows = False
    Me.dvgParam_1.AllowUserToDeleteRows = False
    Me.dvgParam_1.AllowUserToResizeRows = False
    Me.dvgParam_1.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgParam_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgParam_1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgParam_1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dvgParam_1.EnableHeadersVisualStyles = False
    resources.ApplyResources(Me.dvgParam_1, "dvgParam_1")
    Me.dvgParam_1.Name = "dvgParam_1"
    Me.dvgParam_1.RowTemplate.Height = 20
    Me.dvgParam_1.RowTemplate.ReadOnly = True
    Me.dvgParam_1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgParam_1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.dvgParam_1.ShowEditingIcon = False
    Me.HelpProvider1.SetShowHelp(Me.dvgParam_1, CType(resources.GetObject("dvgParam_1.ShowHelp"), Boolean))
    Me.dvgParam_1.StandardTab = True
    Me.ToolTip1.SetToolTip(Me.dvgParam_1, resources.GetString("dvgParam_1.ToolTip"))
    '
    'dvgParam_2
    '
    Me.dvgParam_2.AllowUserToAddRows = False
    Me.dvgParam_2.AllowUserToDeleteRows = False
    Me.dvgParam_2.AllowUserToResizeRows = False
    Me.dvgParam_2.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgParam_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgParam_2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgParam_2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dvgParam_2.EnableHeadersVisualStyles = False
    resources.ApplyResources(Me.dvgParam_2, "dvgParam_2")
    Me.dvgParam_2.Name = "dvgParam_2"
    Me.dvgParam_2.RowTemplate.Height = 20
    Me.dvgParam_2.RowTemplate.ReadOnly = True
    Me.dvgParam_2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgParam_2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.dvgParam_2.ShowEditingIcon = False
    Me.HelpProvider1.SetShowHelp(Me.dvgParam_2, CType(resources.GetObject("dvgParam_2.ShowHelp"), Boolean))
    Me.dvgParam_2.StandardTab = True
    Me.ToolTip1.SetToolTip(Me.dvgParam_2, resources.GetString("dvgParam_2.ToolTip"))
    '
    'dvgParam_3
    '
    Me.dvgParam_3.AllowUserToAddRows = False
    Me.dvgParam_3.AllowUserToDeleteRows = False
    Me.dvgParam_3.AllowUserToResizeRows = False
    resources.ApplyResources(Me.dvgParam_3, "dvgParam_3")
    Me.dvgParam_3.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgParam_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgParam_3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgParam_3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dvgParam_3.EnableHeadersVisualStyles = False
    Me.dvgParam_3.Name = "dvgParam_3"
    Me.dvgParam_3.RowTemplate.Height = 20
    Me.dvgParam_3.RowTemplate.ReadOnly = True
    Me.dvgParam_3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgParam_3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.dvgParam_3.ShowEditingIcon = False
    Me.HelpProvider1.SetShowHelp(Me.dvgParam_3, CType(resources.GetObject("dvgParam_3.ShowHelp"), Boolean))
    Me.dvgParam_3.StandardTab = True
    Me.ToolTip1.SetToolTip(Me.dvgParam_3, resources.GetString("dvgParam_3.ToolTip"))
    '
    'cobMeasure
    '
    Me.cobMeasure.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    resources.ApplyResources(Me.cobMeasure, "cobMeasure")
    Me.cobMeasure.Name = "cobMeasure"
    Me.HelpProvider1.SetShowHelp(Me.cobMeasure, CType(resources.GetObject("cobMeasure.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.cobMeasure, resources.GetString("cobMeasure.ToolTip"))
    '
    'txtMeasureCount
    '
    Me.txtMeasureCount.InterceptArrowKeys = False
    resources.ApplyResources(Me.txtMeasureCount, "txtMeasureCount")
    Me.txtMeasureCount.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
    Me.txtMeasureCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.txtMeasureCount.Name = "txtMeasureCount"
    Me.HelpProvider1.SetShowHelp(Me.txtMeasureCount, CType(resources.GetObject("txtMeasureCount.ShowHelp"), Boolean))
    Me.txtMeasureCount.Tag = "4"
    Me.ToolTip1.SetToolTip(Me.txtMeasureCount, resources.GetString("txtMeasureCount.ToolTip"))
    Me.txtMeasureCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'txtMeasureTime
    '
    Me.txtMeasureTime.InterceptArrowKeys = False
    resources.ApplyResources(Me.txtMeasureTime, "txtMeasureTime")
    Me.txtMeasureTime.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
    Me.txtMeasureTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
    Me.txtMeasureTime.Name = "txtMeasureTime"
    Me.HelpProvider1.SetShowHelp(Me.txtMeasureTime, CType(resources.GetObject("txtMeasureTime.ShowHelp"), Boolean))
    Me.txtMeasureTime.Tag = "4"
    Me.ToolTip1.SetToolTip(Me.txtMeasureTime, resources.GetString("txtMeasureTime.ToolTip"))
    Me.txtMeasureTime.Value = New Decimal(New Integer() {1, 0, 0, 0})
    '
    'dvgMon
    '
    Me.dvgMon.AllowUserToAddRows = False
    Me.dvgMon.AllowUserToDeleteRows = False
    Me.dvgMon.AllowUserToResizeRows = False
    resources.ApplyResources(Me.dvgMon, "dvgMon")
    Me.dvgMon.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgMon.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgMon.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgMon.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
    Me.dvgMon.EnableHeadersVisualStyles = False
    Me.dvgMon.Name = "dvgMon"
    Me.dvgMon.RowTemplate.Height = 20
    Me.dvgMon.RowTemplate.ReadOnly = True
    Me.dvgMon.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgMon.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
    Me.dvgMon.ShowEditingIcon = False
    Me.HelpProvider1.SetShowHelp(Me.dvgMon, CType(resources.GetObject("dvgMon.ShowHelp"), Boolean))
    Me.dvgMon.StandardTab = True
    Me.ToolTip1.SetToolTip(Me.dvgMon, resources.GetString("dvgMon.ToolTip"))
    '
    '_CmdSend_0
    '
    resources.ApplyResources(Me._CmdSend_0, "_CmdSend_0")
    Me._CmdSend_0.Name = "_CmdSend_0"
    Me.HelpProvider1.SetShowHelp(Me._CmdSend_0, CType(resources.GetObject("_CmdSend_0.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdSend_0, resources.GetString("_CmdSend_0.ToolTip"))
    Me._CmdSend_0.UseVisualStyleBackColor = False
    '
    '_CmdSend_3
    '
    resources.ApplyResources(Me._CmdSend_3, "_CmdSend_3")
    Me._CmdSend_3.Name = "_CmdSend_3"
    Me.HelpProvider1.SetShowHelp(Me._CmdSend_3, CType(resources.GetObject("_CmdSend_3.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdSend_3, resources.GetString("_CmdSend_3.ToolTip"))
    Me._CmdSend_3.UseVisualStyleBackColor = False
    '
    '_CmdSend_1
    '
    resources.ApplyResources(Me._CmdSend_1, "_CmdSend_1")
    Me._CmdSend_1.Name = "_CmdSend_1"
    Me.HelpProvider1.SetShowHelp(Me._CmdSend_1, CType(resources.GetObject("_CmdSend_1.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdSend_1, resources.GetString("_CmdSend_1.ToolTip"))
    Me._CmdSend_1.UseVisualStyleBackColor = False
    '
    '_CmdSend_2
    '
    resources.ApplyResources(Me._CmdSend_2, "_CmdSend_2")
    Me._CmdSend_2.Name = "_CmdSend_2"
    Me.HelpProvider1.SetShowHelp(Me._CmdSend_2, CType(resources.GetObject("_CmdSend_2.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdSend_2, resources.GetString("_CmdSend_2.ToolTip"))
    Me._CmdSend_2.UseVisualStyleBackColor = False
    '
    'ChkAuto
    '
    resources.ApplyResources(Me.ChkAuto, "ChkAuto")
    Me.ChkAuto.BackColor = System.Drawing.Color.Transparent
    Me.ChkAuto.Name = "ChkAuto"
    Me.HelpProvider1.SetShowHelp(Me.ChkAuto, CType(resources.GetObject("ChkAuto.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.ChkAuto, resources.GetString("ChkAuto.ToolTip"))
    Me.ChkAuto.UseVisualStyleBackColor = False
    '
    '_CmdMode_0
    '
    resources.ApplyResources(Me._CmdMode_0, "_CmdMode_0")
    Me._CmdMode_0.Name = "_CmdMode_0"
    Me.HelpProvider1.SetShowHelp(Me._CmdMode_0, CType(resources.GetObject("_CmdMode_0.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdMode_0, resources.GetString("_CmdMode_0.ToolTip"))
    Me._CmdMode_0.UseVisualStyleBackColor = True
    '
    '_CmdMode_2
    '
    resources.ApplyResources(Me._CmdMode_2, "_CmdMode_2")
    Me._CmdMode_2.Name = "_CmdMode_2"
    Me.HelpProvider1.SetShowHelp(Me._CmdMode_2, CType(resources.GetObject("_CmdMode_2.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdMode_2, resources.GetString("_CmdMode_2.ToolTip"))
    Me._CmdMode_2.UseVisualStyleBackColor = True
    '
    '_CmdMode_1
    '
    resources.ApplyResources(Me._CmdMode_1, "_CmdMode_1")
    Me._CmdMode_1.Name = "_CmdMode_1"
    Me.HelpProvider1.SetShowHelp(Me._CmdMode_1, CType(resources.GetObject("_CmdMode_1.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdMode_1, resources.GetString("_CmdMode_1.ToolTip"))
    Me._CmdMode_1.UseVisualStyleBackColor = True
    '
    '_CmdMode_3
    '
    resources.ApplyResources(Me._CmdMode_3, "_CmdMode_3")
    Me._CmdMode_3.Name = "_CmdMode_3"
    Me.HelpProvider1.SetShowHelp(Me._CmdMode_3, CType(resources.GetObject("_CmdMode_3.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me._CmdMode_3, resources.GetString("_CmdMode_3.ToolTip"))
    Me._CmdMode_3.UseVisualStyleBackColor = True
    '
    'CmdMeasure
    '
    resources.ApplyResources(Me.CmdMeasure, "CmdMeasure")
    Me.CmdMeasure.Name = "CmdMeasure"
    Me.HelpProvider1.SetShowHelp(Me.CmdMeasure, CType(resources.GetObject("CmdMeasure.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.CmdMeasure, resources.GetString("CmdMeasure.ToolTip"))
    Me.CmdMeasure.UseVisualStyleBackColor = True
    '
    'CmdUpdVal
    '
    resources.ApplyResources(Me.CmdUpdVal, "CmdUpdVal")
    Me.CmdUpdVal.Name = "CmdUpdVal"
    Me.HelpProvider1.SetShowHelp(Me.CmdUpdVal, CType(resources.GetObject("CmdUpdVal.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.CmdUpdVal, resources.GetString("CmdUpdVal.ToolTip"))
    Me.CmdUpdVal.UseVisualStyleBackColor = False
    '
    'cbxExtract
    '
    resources.ApplyResources(Me.cbxExtract, "cbxExtract")
    Me.cbxExtract.Name = "cbxExtract"
    Me.HelpProvider1.SetShowHelp(Me.cbxExtract, CType(resources.GetObject("cbxExtract.ShowHelp"), Boolean))
    Me.ToolTip1.SetToolTip(Me.cbxExtract, resources.GetString("cbxExtract.ToolTip"))
    Me.cbxExtract.UseVisualStyleBackColor = True
    '
    'TabPage1
    '
    Me.TabPage1.Controls.Add(Me.GroupBox5)
    resources.ApplyResources(Me.TabPage1, "TabPage1")
    Me.TabPage1.Name = "TabPage1"
    Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
    Me.TabPage1.UseVisualStyleBackColor = True
    '
    'GroupBox5
    '
    resources.ApplyResources(Me.GroupBox5, "GroupBox5")
    Me.GroupBox5.Controls.Add(Me.dvgParam_0)
    Me.GroupBox5.Controls.Add(Me._lblParam_1)
    Me.GroupBox5.Controls.Add(Me._cobParam_1)
    Me.GroupBox5.Controls.Add(Me.CmdCust)
    Me.GroupBox5.Controls.Add(Me._PnlWaku_0)
    Me.GroupBox5.Controls.Add(Me._lblParam_0)
    Me.GroupBox5.Controls.Add(Me._cobParam_0)
    Me.GroupBox5.Controls.Add(Me._lblMessage_0)
    Me.GroupBox5.Controls.Add(Me._PnlCmd_0)
    Me.GroupBox5.Name = "GroupBox5"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox5, CType(resources.GetObject("GroupBox5.ShowHelp"), Boolean))
    Me.GroupBox5.TabStop = False
    '
    '_lblParam_1
    '
    resources.ApplyResources(Me._lblParam_1, "_lblParam_1")
    Me._lblParam_1.Name = "_lblParam_1"
    Me.HelpProvider1.SetShowHelp(Me._lblParam_1, CType(resources.GetObject("_lblParam_1.ShowHelp"), Boolean))
    '
    '_PnlWaku_0
    '
    Me._PnlWaku_0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me._PnlWaku_0.Controls.Add(Me._PnlWaku_1)
    resources.ApplyResources(Me._PnlWaku_0, "_PnlWaku_0")
    Me._PnlWaku_0.Name = "_PnlWaku_0"
    Me.HelpProvider1.SetShowHelp(Me._PnlWaku_0, CType(resources.GetObject("_PnlWaku_0.ShowHelp"), Boolean))
    '
    '_PnlWaku_1
    '
    Me._PnlWaku_1.BackColor = System.Drawing.Color.White
    Me._PnlWaku_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me._PnlWaku_1.Controls.Add(Me.ChkAutoLevel)
    Me._PnlWaku_1.Controls.Add(Me.Label6)
    Me._PnlWaku_1.Controls.Add(Me.SplitContainer1)
    Me._PnlWaku_1.Controls.Add(Me.ChkAuto)
    Me._PnlWaku_1.Controls.Add(Me.lblOutouUnit)
    Me._PnlWaku_1.Controls.Add(Me.lblOutou)
    Me._PnlWaku_1.Controls.Add(Me.Label5)
    Me._PnlWaku_1.Controls.Add(Me.Label4)
    Me._PnlWaku_1.ForeColor = System.Drawing.Color.Black
    resources.ApplyResources(Me._PnlWaku_1, "_PnlWaku_1")
    Me._PnlWaku_1.Name = "_PnlWaku_1"
    Me.HelpProvider1.SetShowHelp(Me._PnlWaku_1, CType(resources.GetObject("_PnlWaku_1.ShowHelp"), Boolean))
    '
    'ChkAutoLevel
    '
    resources.ApplyResources(Me.ChkAutoLevel, "ChkAutoLevel")
    Me.ChkAutoLevel.Minimum = New Decimal(New Integer() {5, 0, 0, 0})
    Me.ChkAutoLevel.Name = "ChkAutoLevel"
    Me.HelpProvider1.SetShowHelp(Me.ChkAutoLevel, CType(resources.GetObject("ChkAutoLevel.ShowHelp"), Boolean))
    Me.ChkAutoLevel.Value = New Decimal(New Integer() {15, 0, 0, 0})
    '
    'Label6
    '
    resources.ApplyResources(Me.Label6, "Label6")
    Me.Label6.BackColor = System.Drawing.Color.Transparent
    Me.Label6.Name = "Label6"
    Me.HelpProvider1.SetShowHelp(Me.Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
    '
    'lblOutouUnit
    '
    resources.ApplyResources(Me.lblOutouUnit, "lblOutouUnit")
    Me.lblOutouUnit.BackColor = System.Drawing.Color.Transparent
    Me.lblOutouUnit.Name = "lblOutouUnit"
    Me.HelpProvider1.SetShowHelp(Me.lblOutouUnit, CType(resources.GetObject("lblOutouUnit.ShowHelp"), Boolean))
    '
    'lblOutou
    '
    resources.ApplyResources(Me.lblOutou, "lblOutou")
    Me.lblOutou.BackColor = System.Drawing.Color.Transparent
    Me.lblOutou.Name = "lblOutou"
    Me.HelpProvider1.SetShowHelp(Me.lblOutou, CType(resources.GetObject("lblOutou.ShowHelp"), Boolean))
    '
    'Label5
    '
    resources.ApplyResources(Me.Label5, "Label5")
    Me.Label5.BackColor = System.Drawing.Color.Transparent
    Me.Label5.Name = "Label5"
    Me.HelpProvider1.SetShowHelp(Me.Label5, CType(resources.GetObject("Label5.ShowHelp"), Boolean))
    '
    'Label4
    '
    resources.ApplyResources(Me.Label4, "Label4")
    Me.Label4.BackColor = System.Drawing.Color.Transparent
    Me.Label4.Name = "Label4"
    Me.HelpProvider1.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
    '
    '_lblParam_0
    '
    resources.ApplyResources(Me._lblParam_0, "_lblParam_0")
    Me._lblParam_0.Name = "_lblParam_0"
    Me.HelpProvider1.SetShowHelp(Me._lblParam_0, CType(resources.GetObject("_lblParam_0.ShowHelp"), Boolean))
    '
    '_lblMessage_0
    '
    resources.ApplyResources(Me._lblMessage_0, "_lblMessage_0")
    Me._lblMessage_0.Name = "_lblMessage_0"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_0, CType(resources.GetObject("_lblMessage_0.ShowHelp"), Boolean))
    '
    '_PnlCmd_0
    '
    Me._PnlCmd_0.Controls.Add(Me._CmdSend_0)
    Me._PnlCmd_0.Controls.Add(Me._CmdMode_0)
    resources.ApplyResources(Me._PnlCmd_0, "_PnlCmd_0")
    Me._PnlCmd_0.Name = "_PnlCmd_0"
    Me.HelpProvider1.SetShowHelp(Me._PnlCmd_0, CType(resources.GetObject("_PnlCmd_0.ShowHelp"), Boolean))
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
    Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuTenSou, Me.MenuScreen})
    Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
    Me.MnuFil.Name = "MnuFil"
    resources.ApplyResources(Me.MnuFil, "MnuFil")
    '
    'MnuTenSou
    '
    Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuEepromKakiKomi})
    Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
    Me.MnuTenSou.MergeIndex = 0
    Me.MnuTenSou.Name = "MnuTenSou"
    resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
    '
    'MnuPrmZyuShin
    '
    Me.MnuPrmZyuShin.Name = "MnuPrmZyuShin"
    resources.ApplyResources(Me.MnuPrmZyuShin, "MnuPrmZyuShin")
    '
    'MnuEepromKakiKomi
    '
    Me.MnuEepromKakiKomi.Name = "MnuEepromKakiKomi"
    resources.ApplyResources(Me.MnuEepromKakiKomi, "MnuEepromKakiKomi")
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
    Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuGadjHelp})
    Me.MnuHelp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
    Me.MnuHelp.Name = "MnuHelp"
    resources.ApplyResources(Me.MnuHelp, "MnuHelp")
    '
    'MnuGadjHelp
    '
    Me.MnuGadjHelp.MergeAction = System.Windows.Forms.MergeAction.Insert
    Me.MnuGadjHelp.MergeIndex = 3
    Me.MnuGadjHelp.Name = "MnuGadjHelp"
    resources.ApplyResources(Me.MnuGadjHelp, "MnuGadjHelp")
    '
    'Tabstrip1
    '
    resources.ApplyResources(Me.Tabstrip1, "Tabstrip1")
    Me.Tabstrip1.Controls.Add(Me.TabPage1)
    Me.Tabstrip1.Controls.Add(Me.TabPage2)
    Me.Tabstrip1.Controls.Add(Me.TabPage3)
    Me.Tabstrip1.Controls.Add(Me.TabPage4)
    Me.Tabstrip1.Name = "Tabstrip1"
    Me.Tabstrip1.SelectedIndex = 0
    Me.HelpProvider1.SetShowHelp(Me.Tabstrip1, CType(resources.GetObject("Tabstrip1.ShowHelp"), Boolean))
    '
    'TabPage2
    '
    Me.TabPage2.Controls.Add(Me.tlpTabPage2)
    resources.ApplyResources(Me.TabPage2, "TabPage2")
    Me.TabPage2.Name = "TabPage2"
    Me.HelpProvider1.SetShowHelp(Me.TabPage2, CType(resources.GetObject("TabPage2.ShowHelp"), Boolean))
    Me.TabPage2.UseVisualStyleBackColor = True
    '
    'tlpTabPage2
    '
    resources.ApplyResources(Me.tlpTabPage2, "tlpTabPage2")
    Me.tlpTabPage2.Controls.Add(Me.GroupBox3, 0, 0)
    Me.tlpTabPage2.Controls.Add(Me.GroupBox4, 1, 0)
    Me.tlpTabPage2.Name = "tlpTabPage2"
    Me.HelpProvider1.SetShowHelp(Me.tlpTabPage2, CType(resources.GetObject("tlpTabPage2.ShowHelp"), Boolean))
    '
    'GroupBox3
    '
    Me.GroupBox3.Controls.Add(Me.lblKyoushinUnit)
    Me.GroupBox3.Controls.Add(Me.lblKyoushin)
    Me.GroupBox3.Controls.Add(Me.Label9)
    Me.GroupBox3.Controls.Add(Me.dvgParam_1)
    Me.GroupBox3.Controls.Add(Me._lblParam_2)
    Me.GroupBox3.Controls.Add(Me._cobParam_2)
    Me.GroupBox3.Controls.Add(Me._lblMessage_1)
    Me.GroupBox3.Controls.Add(Me._PnlCmd_1)
    resources.ApplyResources(Me.GroupBox3, "GroupBox3")
    Me.GroupBox3.Name = "GroupBox3"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox3, CType(resources.GetObject("GroupBox3.ShowHelp"), Boolean))
    Me.GroupBox3.TabStop = False
    '
    'lblKyoushinUnit
    '
    resources.ApplyResources(Me.lblKyoushinUnit, "lblKyoushinUnit")
    Me.lblKyoushinUnit.BackColor = System.Drawing.Color.Transparent
    Me.lblKyoushinUnit.ForeColor = System.Drawing.Color.Red
    Me.lblKyoushinUnit.Name = "lblKyoushinUnit"
    Me.HelpProvider1.SetShowHelp(Me.lblKyoushinUnit, CType(resources.GetObject("lblKyoushinUnit.ShowHelp"), Boolean))
    '
    'lblKyoushin
    '
    resources.ApplyResources(Me.lblKyoushin, "lblKyoushin")
    Me.lblKyoushin.BackColor = System.Drawing.Color.Transparent
    Me.lblKyoushin.ForeColor = System.Drawing.Color.Red
    Me.lblKyoushin.Name = "lblKyoushin"
    Me.HelpProvider1.SetShowHelp(Me.lblKyoushin, CType(resources.GetObject("lblKyoushin.ShowHelp"), Boolean))
    '
    'Label9
    '
    resources.ApplyResources(Me.Label9, "Label9")
    Me.Label9.BackColor = System.Drawing.Color.Transparent
    Me.Label9.ForeColor = System.Drawing.Color.Red
    Me.Label9.Name = "Label9"
    Me.HelpProvider1.SetShowHelp(Me.Label9, CType(resources.GetObject("Label9.ShowHelp"), Boolean))
    '
    '_lblParam_2
    '
    resources.ApplyResources(Me._lblParam_2, "_lblParam_2")
    Me._lblParam_2.Name = "_lblParam_2"
    Me.HelpProvider1.SetShowHelp(Me._lblParam_2, CType(resources.GetObject("_lblParam_2.ShowHelp"), Boolean))
    '
    '_lblMessage_1
    '
    resources.ApplyResources(Me._lblMessage_1, "_lblMessage_1")
    Me._lblMessage_1.Name = "_lblMessage_1"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_1, CType(resources.GetObject("_lblMessage_1.ShowHelp"), Boolean))
    '
    '_PnlCmd_1
    '
    Me._PnlCmd_1.Controls.Add(Me._CmdMode_1)
    Me._PnlCmd_1.Controls.Add(Me._CmdSend_1)
    resources.ApplyResources(Me._PnlCmd_1, "_PnlCmd_1")
    Me._PnlCmd_1.Name = "_PnlCmd_1"
    Me.HelpProvider1.SetShowHelp(Me._PnlCmd_1, CType(resources.GetObject("_PnlCmd_1.ShowHelp"), Boolean))
    '
    'GroupBox4
    '
    resources.ApplyResources(Me.GroupBox4, "GroupBox4")
    Me.GroupBox4.Controls.Add(Me.lblShindouUnit)
    Me.GroupBox4.Controls.Add(Me.lblShindou)
    Me.GroupBox4.Controls.Add(Me.Label11)
    Me.GroupBox4.Controls.Add(Me.dvgParam_2)
    Me.GroupBox4.Controls.Add(Me._lblParam_3)
    Me.GroupBox4.Controls.Add(Me._cobParam_3)
    Me.GroupBox4.Controls.Add(Me._lblMessage_2)
    Me.GroupBox4.Controls.Add(Me._PnlCmd_2)
    Me.GroupBox4.Name = "GroupBox4"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox4, CType(resources.GetObject("GroupBox4.ShowHelp"), Boolean))
    Me.GroupBox4.TabStop = False
    '
    'lblShindouUnit
    '
    resources.ApplyResources(Me.lblShindouUnit, "lblShindouUnit")
    Me.lblShindouUnit.BackColor = System.Drawing.Color.Transparent
    Me.lblShindouUnit.ForeColor = System.Drawing.Color.Red
    Me.lblShindouUnit.Name = "lblShindouUnit"
    Me.HelpProvider1.SetShowHelp(Me.lblShindouUnit, CType(resources.GetObject("lblShindouUnit.ShowHelp"), Boolean))
    '
    'lblShindou
    '
    resources.ApplyResources(Me.lblShindou, "lblShindou")
    Me.lblShindou.BackColor = System.Drawing.Color.Transparent
    Me.lblShindou.ForeColor = System.Drawing.Color.Red
    Me.lblShindou.Name = "lblShindou"
    Me.HelpProvider1.SetShowHelp(Me.lblShindou, CType(resources.GetObject("lblShindou.ShowHelp"), Boolean))
    '
    'Label11
    '
    resources.ApplyResources(Me.Label11, "Label11")
    Me.Label11.BackColor = System.Drawing.Color.Transparent
    Me.Label11.ForeColor = System.Drawing.Color.Red
    Me.Label11.Name = "Label11"
    Me.HelpProvider1.SetShowHelp(Me.Label11, CType(resources.GetObject("Label11.ShowHelp"), Boolean))
    '
    '_lblParam_3
    '
    resources.ApplyResources(Me._lblParam_3, "_lblParam_3")
    Me._lblParam_3.Name = "_lblParam_3"
    Me.HelpProvider1.SetShowHelp(Me._lblParam_3, CType(resources.GetObject("_lblParam_3.ShowHelp"), Boolean))
    '
    '_lblMessage_2
    '
    resources.ApplyResources(Me._lblMessage_2, "_lblMessage_2")
    Me._lblMessage_2.Name = "_lblMessage_2"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_2, CType(resources.GetObject("_lblMessage_2.ShowHelp"), Boolean))
    '
    '_PnlCmd_2
    '
    Me._PnlCmd_2.Controls.Add(Me.ChkFreqAuto)
    Me._PnlCmd_2.Controls.Add(Me._CmdMode_2)
    Me._PnlCmd_2.Controls.Add(Me._CmdSend_2)
    resources.ApplyResources(Me._PnlCmd_2, "_PnlCmd_2")
    Me._PnlCmd_2.Name = "_PnlCmd_2"
    Me.HelpProvider1.SetShowHelp(Me._PnlCmd_2, CType(resources.GetObject("_PnlCmd_2.ShowHelp"), Boolean))
    '
    'ChkFreqAuto
    '
    resources.ApplyResources(Me.ChkFreqAuto, "ChkFreqAuto")
    Me.ChkFreqAuto.Name = "ChkFreqAuto"
    Me.HelpProvider1.SetShowHelp(Me.ChkFreqAuto, CType(resources.GetObject("ChkFreqAuto.ShowHelp"), Boolean))
    Me.ChkFreqAuto.UseVisualStyleBackColor = True
    '
    'TabPage3
    '
    Me.TabPage3.Controls.Add(Me.GroupBox2)
    Me.TabPage3.Controls.Add(Me.GroupBox1)
    resources.ApplyResources(Me.TabPage3, "TabPage3")
    Me.TabPage3.Name = "TabPage3"
    Me.HelpProvider1.SetShowHelp(Me.TabPage3, CType(resources.GetObject("TabPage3.ShowHelp"), Boolean))
    Me.TabPage3.UseVisualStyleBackColor = True
    '
    'GroupBox2
    '
    resources.ApplyResources(Me.GroupBox2, "GroupBox2")
    Me.GroupBox2.Controls.Add(Me._lblMessage_4)
    Me.GroupBox2.Name = "GroupBox2"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox2, CType(resources.GetObject("GroupBox2.ShowHelp"), Boolean))
    Me.GroupBox2.TabStop = False
    '
    '_lblMessage_4
    '
    resources.ApplyResources(Me._lblMessage_4, "_lblMessage_4")
    Me._lblMessage_4.Name = "_lblMessage_4"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_4, CType(resources.GetObject("_lblMessage_4.ShowHelp"), Boolean))
    '
    'GroupBox1
    '
    resources.ApplyResources(Me.GroupBox1, "GroupBox1")
    Me.GroupBox1.Controls.Add(Me.dvgParam_3)
    Me.GroupBox1.Controls.Add(Me._lblMessage_3)
    Me.GroupBox1.Controls.Add(Me._PnlCmd_3)
    Me.GroupBox1.Name = "GroupBox1"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
    Me.GroupBox1.TabStop = False
    '
    '_lblMessage_3
    '
    resources.ApplyResources(Me._lblMessage_3, "_lblMessage_3")
    Me._lblMessage_3.Name = "_lblMessage_3"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_3, CType(resources.GetObject("_lblMessage_3.ShowHelp"), Boolean))
    '
    '_PnlCmd_3
    '
    resources.ApplyResources(Me._PnlCmd_3, "_PnlCmd_3")
    Me._PnlCmd_3.Controls.Add(Me._CmdSend_3)
    Me._PnlCmd_3.Controls.Add(Me._CmdMode_3)
    Me._PnlCmd_3.Name = "_PnlCmd_3"
    Me.HelpProvider1.SetShowHelp(Me._PnlCmd_3, CType(resources.GetObject("_PnlCmd_3.ShowHelp"), Boolean))
    '
    'TabPage4
    '
    Me.TabPage4.Controls.Add(Me.GroupBox7)
    resources.ApplyResources(Me.TabPage4, "TabPage4")
    Me.TabPage4.Name = "TabPage4"
    Me.HelpProvider1.SetShowHelp(Me.TabPage4, CType(resources.GetObject("TabPage4.ShowHelp"), Boolean))
    Me.TabPage4.UseVisualStyleBackColor = True
    '
    'GroupBox7
    '
    resources.ApplyResources(Me.GroupBox7, "GroupBox7")
    Me.GroupBox7.Controls.Add(Me.cbxExtract)
    Me.GroupBox7.Controls.Add(Me.CmdUpdVal)
    Me.GroupBox7.Controls.Add(Me.dvgData)
    Me.GroupBox7.Controls.Add(Me._lblMessage_5)
    Me.GroupBox7.Name = "GroupBox7"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox7, CType(resources.GetObject("GroupBox7.ShowHelp"), Boolean))
    Me.GroupBox7.TabStop = False
    '
    'dvgData
    '
    Me.dvgData.AllowUserToAddRows = False
    Me.dvgData.AllowUserToDeleteRows = False
    Me.dvgData.AllowUserToResizeRows = False
    resources.ApplyResources(Me.dvgData, "dvgData")
    Me.dvgData.BackgroundColor = System.Drawing.SystemColors.Window
    Me.dvgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
    Me.dvgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
    Me.dvgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCExtract, Me.dvgCName, Me.dvgCAssortment, Me.dvgCNo, Me.dvgCMin_Max, Me.dvgCMin, Me.dvgCKigou, Me.dvgCMax, Me.dvgCValue, Me.dvgCUnit, Me.dvgC, Me.dvgCIndexNo, Me.dvgCScale})
    Me.dvgData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
    Me.dvgData.MultiSelect = False
    Me.dvgData.Name = "dvgData"
    Me.dvgData.RowHeadersVisible = False
    Me.dvgData.RowTemplate.Height = 21
    Me.dvgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
    Me.HelpProvider1.SetShowHelp(Me.dvgData, CType(resources.GetObject("dvgData.ShowHelp"), Boolean))
    Me.dvgData.StandardTab = True
    '
    'dvgCExtract
    '
    resources.ApplyResources(Me.dvgCExtract, "dvgCExtract")
    Me.dvgCExtract.Name = "dvgCExtract"
    '
    'dvgCName
    '
    resources.ApplyResources(Me.dvgCName, "dvgCName")
    Me.dvgCName.MaxInputLength = 100
    Me.dvgCName.Name = "dvgCName"
    Me.dvgCName.ReadOnly = True
    Me.dvgCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCAssortment
    '
    resources.ApplyResources(Me.dvgCAssortment, "dvgCAssortment")
    Me.dvgCAssortment.MaxInputLength = 2
    Me.dvgCAssortment.Name = "dvgCAssortment"
    Me.dvgCAssortment.ReadOnly = True
    Me.dvgCAssortment.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgCAssortment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCNo
    '
    resources.ApplyResources(Me.dvgCNo, "dvgCNo")
    Me.dvgCNo.MaxInputLength = 3
    Me.dvgCNo.Name = "dvgCNo"
    Me.dvgCNo.ReadOnly = True
    Me.dvgCNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgCNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCMin_Max
    '
    DataGridViewCellStyle4.Font = New System.Drawing.Font(AppFonts.MiddleFont(False).Name, AppFonts.MiddleFont(False).Size, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
    Me.dvgCMin_Max.DefaultCellStyle = DataGridViewCellStyle4
    resources.ApplyResources(Me.dvgCMin_Max, "dvgCMin_Max")
    Me.dvgCMin_Max.Name = "dvgCMin_Max"
    Me.dvgCMin_Max.ReadOnly = True
    Me.dvgCMin_Max.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCMin
    '
    Me.dvgCMin.FillWeight = 10.0!
    resources.ApplyResources(Me.dvgCMin, "dvgCMin")
    Me.dvgCMin.MaxInputLength = 11
    Me.dvgCMin.Name = "dvgCMin"
    Me.dvgCMin.ReadOnly = True
    Me.dvgCMin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCKigou
    '
    resources.ApplyResources(Me.dvgCKigou, "dvgCKigou")
    Me.dvgCKigou.MaxInputLength = 1
    Me.dvgCKigou.Name = "dvgCKigou"
    Me.dvgCKigou.ReadOnly = True
    Me.dvgCKigou.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgCKigou.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCMax
    '
    Me.dvgCMax.FillWeight = 10.0!
    resources.ApplyResources(Me.dvgCMax, "dvgCMax")
    Me.dvgCMax.MaxInputLength = 11
    Me.dvgCMax.Name = "dvgCMax"
    Me.dvgCMax.ReadOnly = True
    Me.dvgCMax.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCValue
    '
    resources.ApplyResources(Me.dvgCValue, "dvgCValue")
    Me.dvgCValue.MaxInputLength = 11
    Me.dvgCValue.Name = "dvgCValue"
    Me.dvgCValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCUnit
    '
    resources.ApplyResources(Me.dvgCUnit, "dvgCUnit")
    Me.dvgCUnit.Name = "dvgCUnit"
    Me.dvgCUnit.ReadOnly = True
    Me.dvgCUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgC
    '
    resources.ApplyResources(Me.dvgC, "dvgC")
    Me.dvgC.MaxInputLength = 4
    Me.dvgC.Name = "dvgC"
    Me.dvgC.ReadOnly = True
    Me.dvgC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCIndexNo
    '
    resources.ApplyResources(Me.dvgCIndexNo, "dvgCIndexNo")
    Me.dvgCIndexNo.MaxInputLength = 4
    Me.dvgCIndexNo.Name = "dvgCIndexNo"
    Me.dvgCIndexNo.ReadOnly = True
    Me.dvgCIndexNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgCIndexNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    'dvgCScale
    '
    resources.ApplyResources(Me.dvgCScale, "dvgCScale")
    Me.dvgCScale.Name = "dvgCScale"
    Me.dvgCScale.ReadOnly = True
    Me.dvgCScale.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
    Me.dvgCScale.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
    '
    '_lblMessage_5
    '
    resources.ApplyResources(Me._lblMessage_5, "_lblMessage_5")
    Me._lblMessage_5.Name = "_lblMessage_5"
    Me.HelpProvider1.SetShowHelp(Me._lblMessage_5, CType(resources.GetObject("_lblMessage_5.ShowHelp"), Boolean))
    '
    'GroupBox6
    '
    resources.ApplyResources(Me.GroupBox6, "GroupBox6")
    Me.GroupBox6.Controls.Add(Me.dvgMon)
    Me.GroupBox6.Controls.Add(Me.txtMeasureTime)
    Me.GroupBox6.Controls.Add(Me.Label3)
    Me.GroupBox6.Controls.Add(Me.txtMeasureCount)
    Me.GroupBox6.Controls.Add(Me.Label2)
    Me.GroupBox6.Controls.Add(Me.Label1)
    Me.GroupBox6.Controls.Add(Me.cobMeasure)
    Me.GroupBox6.Controls.Add(Me.CmdMeasure)
    Me.GroupBox6.Name = "GroupBox6"
    Me.HelpProvider1.SetShowHelp(Me.GroupBox6, CType(resources.GetObject("GroupBox6.ShowHelp"), Boolean))
    Me.GroupBox6.TabStop = False
    '
    'Label3
    '
    resources.ApplyResources(Me.Label3, "Label3")
    Me.Label3.Name = "Label3"
    Me.HelpProvider1.SetShowHelp(Me.Label3, CType(resources.GetObject("Label3.ShowHelp"), Boolean))
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    Me.HelpProvider1.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
    '
    'Label1
    '
    resources.ApplyResources(Me.Label1, "Label1")
    Me.Label1.Name = "Label1"
    Me.HelpProvider1.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
    '
    'TBar
    '
    resources.ApplyResources(Me.TBar, "TBar")
    Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
    Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.Recv, Me.ToolStripSeparator4, Me.tbExit, Me.ToolStripSeparator5, Me.EEP, Me.ToolStripSeparator2, Me.tbInfo, Me.ToolStripSeparator3, Me.ScreenCap})
    Me.TBar.Name = "TBar"
    Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
    Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
    '
    'ToolStripSeparator1
    '
    resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
    Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
    '
    'Recv
    '
    resources.ApplyResources(Me.Recv, "Recv")
    Me.Recv.Name = "Recv"
    '
    'ToolStripSeparator4
    '
    resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
    Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
    '
    'tbExit
    '
    resources.ApplyResources(Me.tbExit, "tbExit")
    Me.tbExit.Name = "tbExit"
    '
    'ToolStripSeparator5
    '
    resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
    Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
    '
    'EEP
    '
    resources.ApplyResources(Me.EEP, "EEP")
    Me.EEP.Name = "EEP"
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
    'PnlGadj
    '
    resources.ApplyResources(Me.PnlGadj, "PnlGadj")
    Me.PnlGadj.Controls.Add(Me.GroupBox6)
    Me.PnlGadj.Controls.Add(Me.Tabstrip1)
    Me.PnlGadj.Name = "PnlGadj"
    Me.HelpProvider1.SetShowHelp(Me.PnlGadj, CType(resources.GetObject("PnlGadj.ShowHelp"), Boolean))
    '
    'ImageList1
    '
    Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
    Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
    Me.ImageList1.Images.SetKeyName(0, "TRFFC19A.ICO")
    Me.ImageList1.Images.SetKeyName(1, "USREEP.ICO")
    Me.ImageList1.Images.SetKeyName(2, "Camera.ICO")
    Me.ImageList1.Images.SetKeyName(3, "hatena.ICO")
    Me.ImageList1.Images.SetKeyName(4, "Rcv.ico")
    '
    'Timer1
    '
    Me.Timer1.Interval = 500
    '
    'Timer2
    '
    Me.Timer2.Interval = 500
    '
    'TimReDisp
    '
    Me.TimReDisp.Interval = 10
    '
    'TimScrCap
    '
    Me.TimScrCap.Interval = 10
    '
    'FrmGadj
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    resources.ApplyResources(Me, "$this")
    Me.Controls.Add(Me.TBar)
    Me.Controls.Add(Me.MainMenu1)
    Me.Controls.Add(Me.PnlGadj)
    Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
    Me.MinimizeBox = False
    Me.Name = "FrmGadj"
    Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
    Me.SplitContainer1.Panel1.ResumeLayout(False)
    Me.SplitContainer1.Panel2.ResumeLayout(False)
    CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.SplitContainer1.ResumeLayout(False)
    CType(Me.dvgParam_0, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvgParam_1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvgParam_2, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvgParam_3, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtMeasureCount, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.txtMeasureTime, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.dvgMon, System.ComponentModel.ISupportInitialize).EndInit()
    Me.TabPage1.ResumeLayout(False)
    Me.GroupBox5.ResumeLayout(False)
    Me.GroupBox5.PerformLayout()
    Me._PnlWaku_0.ResumeLayout(False)
    Me._PnlWaku_1.ResumeLayout(False)
    Me._PnlWaku_1.PerformLayout()
    CType(Me.ChkAutoLevel, System.ComponentModel.ISupportInitialize).EndInit()
    Me._PnlCmd_0.ResumeLayout(False)
    Me.MainMenu1.ResumeLayout(False)
    Me.MainMenu1.PerformLayout()
    Me.Tabstrip1.ResumeLayout(False)
    Me.TabPage2.ResumeLayout(False)
    Me.tlpTabPage2.ResumeLayout(False)
    Me.GroupBox3.ResumeLayout(False)
    Me.GroupBox3.PerformLayout()
    Me._PnlCmd_1.ResumeLayout(False)
    Me.GroupBox4.ResumeLayout(False)
    Me.GroupBox4.PerformLayout()
    Me._PnlCmd_2.ResumeLayout(False)
    Me._PnlCmd_2.PerformLayout()
    Me.TabPage3.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.GroupBox1.ResumeLayout(False)
    Me._PnlCmd_3.ResumeLayout(False)
    Me.TabPage4.ResumeLayout(False)
    Me.GroupBox7.ResumeLayout(False)
    Me.GroupBox7.PerformLayout()
    CType(Me.dvgData, System.ComponentModel.ISupportInitialize).EndInit()
    Me.GroupBox6.ResumeLayout(False)
    Me.GroupBox6.PerformLayout()
    Me.TBar.ResumeLayout(False)
    Me.TBar.PerformLayout()
    Me.PnlGadj.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
End Namespace
