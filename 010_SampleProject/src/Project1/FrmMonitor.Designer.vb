Namespace Project1
Partial Class FrmMonitor
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMonitor))
        Me.TLPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TLPanelDown = New System.Windows.Forms.TableLayoutPanel()
        Me.dvgPinData = New DataGridViewEx()
        Me.TLPanelDownRight = New System.Windows.Forms.TableLayoutPanel()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me.scbPicture1 = New System.Windows.Forms.HScrollBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.CmdWarningClear = New System.Windows.Forms.Button()
        Me.dvgVoltageEtc = New DataGridViewEx()
        Me.dvgCOCountETC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOValueETC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOUnitETC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.CmdHomeOffset = New System.Windows.Forms.Button()
        Me.CmdZphaseShift = New System.Windows.Forms.Button()
        Me.CmdMultiRotationClear = New System.Windows.Forms.Button()
        Me.dvgVoltageDO = New DataGridViewEx()
        Me.dvgCOCountDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOValueDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOUnitDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.tcExpData = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.CmdMode = New System.Windows.Forms.Button()
        Me.dvgExpDataDO = New DataGridViewEx()
        Me.dvgCOChkDO = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dvgCOPinNameDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOPinNoDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOPinSignDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOConnectorDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.dvgExpDataLO = New DataGridViewEx()
        Me.dvgCIPinNameLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.CmdReset = New System.Windows.Forms.CheckBox()
        Me.dvgMotor = New DataGridViewEx()
        Me.dvgCMStem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblHedAmp = New System.Windows.Forms.Label()
        Me.dvgVoltagePI = New DataGridViewEx()
        Me.dvgCICountPI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIValuePI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIUnitPI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.dvgInpDataAI = New DataGridViewEx()
        Me.dvgCIPinNameAI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoAI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignAI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIValueAI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIUnitAI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.tcInpData = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dvgInpDataDI = New DataGridViewEx()
        Me.dvgCIPinNameDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIConnectorDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dvgInpDataLI = New DataGridViewEx()
        Me.dvgCIPinNameLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.btnChgHex = New System.Windows.Forms.Button()
        Me.btnChgBin = New System.Windows.Forms.Button()
        Me.lblSafetyByte = New System.Windows.Forms.Label()
        Me.lblSaftyTitle = New System.Windows.Forms.Label()
        Me.TcmdForward = New System.Windows.Forms.ToolStripButton()
        Me.TlblSpace5 = New System.Windows.Forms.ToolStripLabel()
        Me.TlblSpace6 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdPlay = New System.Windows.Forms.ToolStripButton()
        Me.dtpTime = New System.Windows.Forms.DateTimePicker()
        Me.TcmdStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.TcmdMode = New System.Windows.Forms.ToolStripLabel()
        Me.TlblSpace1 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmbSpeed = New System.Windows.Forms.ToolStripComboBox()
        Me.TlblSpace2 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdStart = New System.Windows.Forms.ToolStripButton()
        Me.TlblSpace3 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdRewsind = New System.Windows.Forms.ToolStripButton()
        Me.TlblSpace4 = New System.Windows.Forms.ToolStripLabel()
        Me.TlblSpace7 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdInfo = New System.Windows.Forms.ToolStripButton()
        Me.TlblSpace8 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdScreen = New System.Windows.Forms.ToolStripButton()
        Me.TlblSpace9 = New System.Windows.Forms.ToolStripLabel()
        Me.TcmdPlayDummy1 = New System.Windows.Forms.ToolStripButton()
        Me.TcmdPlayDummy2 = New System.Windows.Forms.ToolStripButton()
        Me.tmrPinSet = New System.Windows.Forms.Timer(Me.components)
        Me.tmrGetDate = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPlaySet = New System.Windows.Forms.Timer(Me.components)
        Me.tmrRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.tmrCloseCheck = New System.Windows.Forms.Timer(Me.components)
        Me.lblTime = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ScrTime = New System.Windows.Forms.TrackBar()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuOperate = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuStart = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuRewsind = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPlay = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuForward = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuStop = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuMoniHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.tmrScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.tmrFrmClose = New System.Windows.Forms.Timer(Me.components)
        Me.dvgCPin = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.dvgCCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TLPanel1.SuspendLayout()
        Me.TLPanelDown.SuspendLayout()
        CType(Me.dvgPinData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TLPanelDownRight.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.dvgVoltageEtc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        CType(Me.dvgVoltageDO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.tcExpData.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.dvgExpDataDO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.dvgExpDataLO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        CType(Me.dvgMotor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgVoltagePI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel5.SuspendLayout()
        CType(Me.dvgInpDataAI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.tcInpData.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dvgInpDataDI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dvgInpDataLI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.ScrTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLPanel1
        '
        resources.ApplyResources(Me.TLPanel1, "TLPanel1")
        Me.TLPanel1.Controls.Add(Me.TLPanelDown, 0, 1)
        Me.TLPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TLPanel1.Name = "TLPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TLPanel1, CType(resources.GetObject("TLPanel1.ShowHelp"), Boolean))
        '
        'TLPanelDown
        '
        resources.ApplyResources(Me.TLPanelDown, "TLPanelDown")
        Me.TLPanelDown.Controls.Add(Me.dvgPinData, 0, 0)
        Me.TLPanelDown.Controls.Add(Me.TLPanelDownRight, 1, 0)
        Me.TLPanelDown.Name = "TLPanelDown"
        ' Mono applies no LayoutSettings from a .resx, so the column styles the code sizes are made here.
        Me.TLPanelDown.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 530.0!))
        Me.TLPanelDown.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.HelpProvider1.SetShowHelp(Me.TLPanelDown, CType(resources.GetObject("TLPanelDown.ShowHelp"), Boolean))
        '
        'dvgPinData
        '
        Me.dvgPinData.AllowUserToAddRows = False
        Me.dvgPinData.AllowUserToDeleteRows = False
        Me.dvgPinData.AllowUserToResizeRows = False
        Me.dvgPinData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgPinData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgPinData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgPinData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCPin, Me.dvgCCount})
        resources.ApplyResources(Me.dvgPinData, "dvgPinData")
        Me.dvgPinData.MultiSelect = False
        Me.dvgPinData.Name = "dvgPinData"
        Me.dvgPinData.RowHeadersVisible = False
        Me.dvgPinData.RowTemplate.Height = 21
        Me.HelpProvider1.SetShowHelp(Me.dvgPinData, CType(resources.GetObject("dvgPinData.ShowHelp"), Boolean))
        Me.dvgPinData.TabStop = False
        '
        'TLPanelDownRight
        '
        resources.ApplyResources(Me.TLPanelDownRight, "TLPanelDownRight")
        Me.TLPanelDownRight.Controls.Add(Me.Picture1, 0, 0)
        Me.TLPanelDownRight.Controls.Add(Me.scbPicture1, 0, 1)
        Me.TLPanelDownRight.Name = "TLPanelDownRight"
        Me.HelpProvider1.SetShowHelp(Me.TLPanelDownRight, CType(resources.GetObject("TLPanelDownRight.ShowHelp"), Boolean))
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.White
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.HelpProvider1.SetShowHelp(Me.Picture1, CType(resources.GetObject("Picture1.ShowHelp"), Boolean))
        Me.Picture1.TabStop = False
        '
        'scbPicture1
        '
        resources.ApplyResources(Me.scbPicture1, "scbPicture1")
        Me.scbPicture1.LargeChange = 50
        Me.scbPicture1.Name = "scbPicture1"
        Me.HelpProvider1.SetShowHelp(Me.scbPicture1, CType(resources.GetObject("scbPicture1.ShowHelp"), Boolean))
        Me.scbPicture1.Value = 51
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel7)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Panel6)
        Me.Panel1.Controls.Add(Me.Panel5)
        Me.Panel1.Controls.Add(Me.Panel3)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, CType(resources.GetObject("Panel1.ShowHelp"), Boolean))
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.CmdWarningClear)
        Me.Panel4.Controls.Add(Me.dvgVoltageEtc)
        resources.ApplyResources(Me.Panel4, "Panel4")
        Me.Panel4.Name = "Panel4"
        Me.HelpProvider1.SetShowHelp(Me.Panel4, CType(resources.GetObject("Panel4.ShowHelp"), Boolean))
        '
        'CmdWarningClear
        '
        resources.ApplyResources(Me.CmdWarningClear, "CmdWarningClear")
        Me.CmdWarningClear.Name = "CmdWarningClear"
        Me.HelpProvider1.SetShowHelp(Me.CmdWarningClear, CType(resources.GetObject("CmdWarningClear.ShowHelp"), Boolean))
        Me.CmdWarningClear.TabStop = False
        Me.CmdWarningClear.UseVisualStyleBackColor = False
        '
        'dvgVoltageEtc
        '
        Me.dvgVoltageEtc.AllowUserToAddRows = False
        Me.dvgVoltageEtc.AllowUserToDeleteRows = False
        Me.dvgVoltageEtc.AllowUserToResizeRows = False
        Me.dvgVoltageEtc.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgVoltageEtc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgVoltageEtc.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgVoltageEtc.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCOCountETC, Me.dvgCOValueETC, Me.dvgCOUnitETC})
        Me.dvgVoltageEtc.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgVoltageEtc, "dvgVoltageEtc")
        Me.dvgVoltageEtc.MultiSelect = False
        Me.dvgVoltageEtc.Name = "dvgVoltageEtc"
        Me.dvgVoltageEtc.RowHeadersVisible = False
        Me.dvgVoltageEtc.RowTemplate.Height = 21
        Me.dvgVoltageEtc.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgVoltageEtc, CType(resources.GetObject("dvgVoltageEtc.ShowHelp"), Boolean))
        Me.dvgVoltageEtc.TabStop = False
        '
        'dvgCOCountETC
        '
        resources.ApplyResources(Me.dvgCOCountETC, "dvgCOCountETC")
        Me.dvgCOCountETC.MaxInputLength = 20
        Me.dvgCOCountETC.Name = "dvgCOCountETC"
        Me.dvgCOCountETC.ReadOnly = True
        Me.dvgCOCountETC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOValueETC
        '
        resources.ApplyResources(Me.dvgCOValueETC, "dvgCOValueETC")
        Me.dvgCOValueETC.MaxInputLength = 20
        Me.dvgCOValueETC.Name = "dvgCOValueETC"
        Me.dvgCOValueETC.ReadOnly = True
        Me.dvgCOValueETC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOUnitETC
        '
        resources.ApplyResources(Me.dvgCOUnitETC, "dvgCOUnitETC")
        Me.dvgCOUnitETC.MaxInputLength = 100
        Me.dvgCOUnitETC.Name = "dvgCOUnitETC"
        Me.dvgCOUnitETC.ReadOnly = True
        Me.dvgCOUnitETC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel7
        '
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.CmdHomeOffset)
        Me.Panel7.Controls.Add(Me.CmdZphaseShift)
        Me.Panel7.Controls.Add(Me.CmdMultiRotationClear)
        Me.Panel7.Controls.Add(Me.dvgVoltageDO)
        resources.ApplyResources(Me.Panel7, "Panel7")
        Me.Panel7.Name = "Panel7"
        Me.HelpProvider1.SetShowHelp(Me.Panel7, CType(resources.GetObject("Panel7.ShowHelp"), Boolean))
        '
        'CmdHomeOffset
        '
        resources.ApplyResources(Me.CmdHomeOffset, "CmdHomeOffset")
        Me.CmdHomeOffset.Name = "CmdHomeOffset"
        Me.HelpProvider1.SetShowHelp(Me.CmdHomeOffset, CType(resources.GetObject("CmdHomeOffset.ShowHelp"), Boolean))
        Me.CmdHomeOffset.UseVisualStyleBackColor = False
        '
        'CmdZphaseShift
        '
        resources.ApplyResources(Me.CmdZphaseShift, "CmdZphaseShift")
        Me.CmdZphaseShift.Name = "CmdZphaseShift"
        Me.HelpProvider1.SetShowHelp(Me.CmdZphaseShift, CType(resources.GetObject("CmdZphaseShift.ShowHelp"), Boolean))
        Me.CmdZphaseShift.UseVisualStyleBackColor = False
        '
        'CmdMultiRotationClear
        '
        resources.ApplyResources(Me.CmdMultiRotationClear, "CmdMultiRotationClear")
        Me.CmdMultiRotationClear.Name = "CmdMultiRotationClear"
        Me.HelpProvider1.SetShowHelp(Me.CmdMultiRotationClear, CType(resources.GetObject("CmdMultiRotationClear.ShowHelp"), Boolean))
        Me.CmdMultiRotationClear.TabStop = False
        Me.CmdMultiRotationClear.UseVisualStyleBackColor = False
        '
        'dvgVoltageDO
        '
        Me.dvgVoltageDO.AllowUserToAddRows = False
        Me.dvgVoltageDO.AllowUserToDeleteRows = False
        Me.dvgVoltageDO.AllowUserToResizeRows = False
        Me.dvgVoltageDO.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgVoltageDO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgVoltageDO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgVoltageDO.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCOCountDO, Me.dvgCOValueDO, Me.dvgCOUnitDO})
        Me.dvgVoltageDO.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgVoltageDO, "dvgVoltageDO")
        Me.dvgVoltageDO.MultiSelect = False
        Me.dvgVoltageDO.Name = "dvgVoltageDO"
        Me.dvgVoltageDO.RowHeadersVisible = False
        Me.dvgVoltageDO.RowTemplate.Height = 21
        Me.dvgVoltageDO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgVoltageDO, CType(resources.GetObject("dvgVoltageDO.ShowHelp"), Boolean))
        Me.dvgVoltageDO.TabStop = False
        '
        'dvgCOCountDO
        '
        resources.ApplyResources(Me.dvgCOCountDO, "dvgCOCountDO")
        Me.dvgCOCountDO.MaxInputLength = 20
        Me.dvgCOCountDO.Name = "dvgCOCountDO"
        Me.dvgCOCountDO.ReadOnly = True
        Me.dvgCOCountDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOValueDO
        '
        resources.ApplyResources(Me.dvgCOValueDO, "dvgCOValueDO")
        Me.dvgCOValueDO.MaxInputLength = 20
        Me.dvgCOValueDO.Name = "dvgCOValueDO"
        Me.dvgCOValueDO.ReadOnly = True
        Me.dvgCOValueDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOUnitDO
        '
        resources.ApplyResources(Me.dvgCOUnitDO, "dvgCOUnitDO")
        Me.dvgCOUnitDO.MaxInputLength = 100
        Me.dvgCOUnitDO.Name = "dvgCOUnitDO"
        Me.dvgCOUnitDO.ReadOnly = True
        Me.dvgCOUnitDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.tcExpData)
        Me.Panel2.Name = "Panel2"
        Me.HelpProvider1.SetShowHelp(Me.Panel2, CType(resources.GetObject("Panel2.ShowHelp"), Boolean))
        '
        'tcExpData
        '
        Me.tcExpData.Controls.Add(Me.TabPage5)
        Me.tcExpData.Controls.Add(Me.TabPage6)
        resources.ApplyResources(Me.tcExpData, "tcExpData")
        Me.tcExpData.Name = "tcExpData"
        Me.tcExpData.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tcExpData, CType(resources.GetObject("tcExpData.ShowHelp"), Boolean))
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.CmdMode)
        Me.TabPage5.Controls.Add(Me.dvgExpDataDO)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, CType(resources.GetObject("TabPage5.ShowHelp"), Boolean))
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'CmdMode
        '
        resources.ApplyResources(Me.CmdMode, "CmdMode")
        Me.CmdMode.Name = "CmdMode"
        Me.HelpProvider1.SetShowHelp(Me.CmdMode, CType(resources.GetObject("CmdMode.ShowHelp"), Boolean))
        Me.CmdMode.TabStop = False
        Me.CmdMode.UseVisualStyleBackColor = False
        '
        'dvgExpDataDO
        '
        Me.dvgExpDataDO.AllowUserToAddRows = False
        Me.dvgExpDataDO.AllowUserToDeleteRows = False
        Me.dvgExpDataDO.AllowUserToResizeRows = False
        Me.dvgExpDataDO.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgExpDataDO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgExpDataDO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgExpDataDO.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCOChkDO, Me.dvgCOPinNameDO, Me.dvgCOPinNoDO, Me.dvgCOPinSignDO, Me.dvgCOConnectorDO})
        Me.dvgExpDataDO.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgExpDataDO, "dvgExpDataDO")
        Me.dvgExpDataDO.MultiSelect = False
        Me.dvgExpDataDO.Name = "dvgExpDataDO"
        Me.dvgExpDataDO.RowHeadersVisible = False
        Me.dvgExpDataDO.RowTemplate.Height = 21
        Me.dvgExpDataDO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgExpDataDO, CType(resources.GetObject("dvgExpDataDO.ShowHelp"), Boolean))
        Me.dvgExpDataDO.TabStop = False
        '
        'dvgCOChkDO
        '
        resources.ApplyResources(Me.dvgCOChkDO, "dvgCOChkDO")
        Me.dvgCOChkDO.Name = "dvgCOChkDO"
        Me.dvgCOChkDO.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        '
        'dvgCOPinNameDO
        '
        resources.ApplyResources(Me.dvgCOPinNameDO, "dvgCOPinNameDO")
        Me.dvgCOPinNameDO.MaxInputLength = 100
        Me.dvgCOPinNameDO.Name = "dvgCOPinNameDO"
        Me.dvgCOPinNameDO.ReadOnly = True
        Me.dvgCOPinNameDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOPinNoDO
        '
        resources.ApplyResources(Me.dvgCOPinNoDO, "dvgCOPinNoDO")
        Me.dvgCOPinNoDO.MaxInputLength = 20
        Me.dvgCOPinNoDO.Name = "dvgCOPinNoDO"
        Me.dvgCOPinNoDO.ReadOnly = True
        Me.dvgCOPinNoDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOPinSignDO
        '
        resources.ApplyResources(Me.dvgCOPinSignDO, "dvgCOPinSignDO")
        Me.dvgCOPinSignDO.MaxInputLength = 20
        Me.dvgCOPinSignDO.Name = "dvgCOPinSignDO"
        Me.dvgCOPinSignDO.ReadOnly = True
        Me.dvgCOPinSignDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOConnectorDO
        '
        resources.ApplyResources(Me.dvgCOConnectorDO, "dvgCOConnectorDO")
        Me.dvgCOConnectorDO.MaxInputLength = 100
        Me.dvgCOConnectorDO.Name = "dvgCOConnectorDO"
        Me.dvgCOConnectorDO.ReadOnly = True
        Me.dvgCOConnectorDO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.dvgExpDataLO)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.HelpProvider1.SetShowHelp(Me.TabPage6, CType(resources.GetObject("TabPage6.ShowHelp"), Boolean))
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'dvgExpDataLO
        '
        Me.dvgExpDataLO.AllowUserToAddRows = False
        Me.dvgExpDataLO.AllowUserToDeleteRows = False
        Me.dvgExpDataLO.AllowUserToResizeRows = False
        Me.dvgExpDataLO.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgExpDataLO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgExpDataLO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgExpDataLO.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPinNameLO, Me.dvgCIPinNoLO, Me.dvgCIPinSignLO})
        resources.ApplyResources(Me.dvgExpDataLO, "dvgExpDataLO")
        Me.dvgExpDataLO.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgExpDataLO.MultiSelect = False
        Me.dvgExpDataLO.Name = "dvgExpDataLO"
        Me.dvgExpDataLO.RowHeadersVisible = False
        Me.dvgExpDataLO.RowTemplate.Height = 21
        Me.dvgExpDataLO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgExpDataLO, CType(resources.GetObject("dvgExpDataLO.ShowHelp"), Boolean))
        Me.dvgExpDataLO.TabStop = False
        '
        'dvgCIPinNameLO
        '
        resources.ApplyResources(Me.dvgCIPinNameLO, "dvgCIPinNameLO")
        Me.dvgCIPinNameLO.MaxInputLength = 100
        Me.dvgCIPinNameLO.Name = "dvgCIPinNameLO"
        Me.dvgCIPinNameLO.ReadOnly = True
        Me.dvgCIPinNameLO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinNoLO
        '
        resources.ApplyResources(Me.dvgCIPinNoLO, "dvgCIPinNoLO")
        Me.dvgCIPinNoLO.MaxInputLength = 20
        Me.dvgCIPinNoLO.Name = "dvgCIPinNoLO"
        Me.dvgCIPinNoLO.ReadOnly = True
        Me.dvgCIPinNoLO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinSignLO
        '
        resources.ApplyResources(Me.dvgCIPinSignLO, "dvgCIPinSignLO")
        Me.dvgCIPinSignLO.MaxInputLength = 20
        Me.dvgCIPinSignLO.Name = "dvgCIPinSignLO"
        Me.dvgCIPinSignLO.ReadOnly = True
        Me.dvgCIPinSignLO.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel6
        '
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.CmdReset)
        Me.Panel6.Controls.Add(Me.dvgMotor)
        Me.Panel6.Controls.Add(Me.lblHedAmp)
        Me.Panel6.Controls.Add(Me.dvgVoltagePI)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        Me.HelpProvider1.SetShowHelp(Me.Panel6, CType(resources.GetObject("Panel6.ShowHelp"), Boolean))
        '
        'CmdReset
        '
        resources.ApplyResources(Me.CmdReset, "CmdReset")
        Me.CmdReset.Name = "CmdReset"
        Me.HelpProvider1.SetShowHelp(Me.CmdReset, CType(resources.GetObject("CmdReset.ShowHelp"), Boolean))
        Me.CmdReset.TabStop = False
        Me.CmdReset.UseVisualStyleBackColor = False
        '
        'dvgMotor
        '
        Me.dvgMotor.AllowUserToAddRows = False
        Me.dvgMotor.AllowUserToDeleteRows = False
        Me.dvgMotor.AllowUserToResizeRows = False
        Me.dvgMotor.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgMotor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgMotor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgMotor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCMStem, Me.dvgCMValue, Me.dvgCMUnit})
        Me.dvgMotor.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgMotor, "dvgMotor")
        Me.dvgMotor.MultiSelect = False
        Me.dvgMotor.Name = "dvgMotor"
        Me.dvgMotor.RowHeadersVisible = False
        Me.dvgMotor.RowTemplate.Height = 21
        Me.dvgMotor.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgMotor, CType(resources.GetObject("dvgMotor.ShowHelp"), Boolean))
        Me.dvgMotor.TabStop = False
        '
        'dvgCMStem
        '
        resources.ApplyResources(Me.dvgCMStem, "dvgCMStem")
        Me.dvgCMStem.MaxInputLength = 20
        Me.dvgCMStem.Name = "dvgCMStem"
        Me.dvgCMStem.ReadOnly = True
        Me.dvgCMStem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCMValue
        '
        resources.ApplyResources(Me.dvgCMValue, "dvgCMValue")
        Me.dvgCMValue.MaxInputLength = 20
        Me.dvgCMValue.Name = "dvgCMValue"
        Me.dvgCMValue.ReadOnly = True
        Me.dvgCMValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCMUnit
        '
        resources.ApplyResources(Me.dvgCMUnit, "dvgCMUnit")
        Me.dvgCMUnit.MaxInputLength = 100
        Me.dvgCMUnit.Name = "dvgCMUnit"
        Me.dvgCMUnit.ReadOnly = True
        Me.dvgCMUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lblHedAmp
        '
        Me.lblHedAmp.BackColor = System.Drawing.Color.DarkGray
        resources.ApplyResources(Me.lblHedAmp, "lblHedAmp")
        Me.lblHedAmp.Name = "lblHedAmp"
        Me.HelpProvider1.SetShowHelp(Me.lblHedAmp, CType(resources.GetObject("lblHedAmp.ShowHelp"), Boolean))
        '
        'dvgVoltagePI
        '
        Me.dvgVoltagePI.AllowUserToAddRows = False
        Me.dvgVoltagePI.AllowUserToDeleteRows = False
        Me.dvgVoltagePI.AllowUserToResizeRows = False
        Me.dvgVoltagePI.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgVoltagePI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgVoltagePI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgVoltagePI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCICountPI, Me.dvgCIValuePI, Me.dvgCIUnitPI})
        Me.dvgVoltagePI.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgVoltagePI, "dvgVoltagePI")
        Me.dvgVoltagePI.MultiSelect = False
        Me.dvgVoltagePI.Name = "dvgVoltagePI"
        Me.dvgVoltagePI.RowHeadersVisible = False
        Me.dvgVoltagePI.RowTemplate.Height = 21
        Me.dvgVoltagePI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgVoltagePI, CType(resources.GetObject("dvgVoltagePI.ShowHelp"), Boolean))
        Me.dvgVoltagePI.TabStop = False
        '
        'dvgCICountPI
        '
        resources.ApplyResources(Me.dvgCICountPI, "dvgCICountPI")
        Me.dvgCICountPI.MaxInputLength = 20
        Me.dvgCICountPI.Name = "dvgCICountPI"
        Me.dvgCICountPI.ReadOnly = True
        Me.dvgCICountPI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIValuePI
        '
        resources.ApplyResources(Me.dvgCIValuePI, "dvgCIValuePI")
        Me.dvgCIValuePI.MaxInputLength = 20
        Me.dvgCIValuePI.Name = "dvgCIValuePI"
        Me.dvgCIValuePI.ReadOnly = True
        Me.dvgCIValuePI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIUnitPI
        '
        resources.ApplyResources(Me.dvgCIUnitPI, "dvgCIUnitPI")
        Me.dvgCIUnitPI.MaxInputLength = 100
        Me.dvgCIUnitPI.Name = "dvgCIUnitPI"
        Me.dvgCIUnitPI.ReadOnly = True
        Me.dvgCIUnitPI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.dvgInpDataAI)
        resources.ApplyResources(Me.Panel5, "Panel5")
        Me.Panel5.Name = "Panel5"
        Me.HelpProvider1.SetShowHelp(Me.Panel5, CType(resources.GetObject("Panel5.ShowHelp"), Boolean))
        '
        'dvgInpDataAI
        '
        Me.dvgInpDataAI.AllowUserToAddRows = False
        Me.dvgInpDataAI.AllowUserToDeleteRows = False
        Me.dvgInpDataAI.AllowUserToResizeRows = False
        Me.dvgInpDataAI.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpDataAI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpDataAI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpDataAI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPinNameAI, Me.dvgCIPinNoAI, Me.dvgCIPinSignAI, Me.dvgCIValueAI, Me.dvgCIUnitAI})
        Me.dvgInpDataAI.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dvgInpDataAI, "dvgInpDataAI")
        Me.dvgInpDataAI.MultiSelect = False
        Me.dvgInpDataAI.Name = "dvgInpDataAI"
        Me.dvgInpDataAI.RowHeadersVisible = False
        Me.dvgInpDataAI.RowTemplate.Height = 21
        Me.dvgInpDataAI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgInpDataAI, CType(resources.GetObject("dvgInpDataAI.ShowHelp"), Boolean))
        Me.dvgInpDataAI.TabStop = False
        '
        'dvgCIPinNameAI
        '
        resources.ApplyResources(Me.dvgCIPinNameAI, "dvgCIPinNameAI")
        Me.dvgCIPinNameAI.MaxInputLength = 100
        Me.dvgCIPinNameAI.Name = "dvgCIPinNameAI"
        Me.dvgCIPinNameAI.ReadOnly = True
        Me.dvgCIPinNameAI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinNoAI
        '
        resources.ApplyResources(Me.dvgCIPinNoAI, "dvgCIPinNoAI")
        Me.dvgCIPinNoAI.MaxInputLength = 20
        Me.dvgCIPinNoAI.Name = "dvgCIPinNoAI"
        Me.dvgCIPinNoAI.ReadOnly = True
        Me.dvgCIPinNoAI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinSignAI
        '
        resources.ApplyResources(Me.dvgCIPinSignAI, "dvgCIPinSignAI")
        Me.dvgCIPinSignAI.MaxInputLength = 20
        Me.dvgCIPinSignAI.Name = "dvgCIPinSignAI"
        Me.dvgCIPinSignAI.ReadOnly = True
        Me.dvgCIPinSignAI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIValueAI
        '
        resources.ApplyResources(Me.dvgCIValueAI, "dvgCIValueAI")
        Me.dvgCIValueAI.MaxInputLength = 20
        Me.dvgCIValueAI.Name = "dvgCIValueAI"
        Me.dvgCIValueAI.ReadOnly = True
        Me.dvgCIValueAI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIUnitAI
        '
        resources.ApplyResources(Me.dvgCIUnitAI, "dvgCIUnitAI")
        Me.dvgCIUnitAI.MaxInputLength = 100
        Me.dvgCIUnitAI.Name = "dvgCIUnitAI"
        Me.dvgCIUnitAI.ReadOnly = True
        Me.dvgCIUnitAI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.tcInpData)
        Me.Panel3.Name = "Panel3"
        Me.HelpProvider1.SetShowHelp(Me.Panel3, CType(resources.GetObject("Panel3.ShowHelp"), Boolean))
        '
        'tcInpData
        '
        Me.tcInpData.Controls.Add(Me.TabPage1)
        Me.tcInpData.Controls.Add(Me.TabPage2)
        Me.tcInpData.Controls.Add(Me.TabPage7)
        resources.ApplyResources(Me.tcInpData, "tcInpData")
        Me.tcInpData.Name = "tcInpData"
        Me.tcInpData.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tcInpData, CType(resources.GetObject("tcInpData.ShowHelp"), Boolean))
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.dvgInpDataDI)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'dvgInpDataDI
        '
        Me.dvgInpDataDI.AllowUserToAddRows = False
        Me.dvgInpDataDI.AllowUserToDeleteRows = False
        Me.dvgInpDataDI.AllowUserToResizeRows = False
        Me.dvgInpDataDI.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpDataDI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpDataDI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpDataDI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPinNameDI, Me.dvgCIPinNoDI, Me.dvgCIPinSignDI, Me.dvgCIConnectorDI})
        resources.ApplyResources(Me.dvgInpDataDI, "dvgInpDataDI")
        Me.dvgInpDataDI.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgInpDataDI.MultiSelect = False
        Me.dvgInpDataDI.Name = "dvgInpDataDI"
        Me.dvgInpDataDI.RowHeadersVisible = False
        Me.dvgInpDataDI.RowTemplate.Height = 21
        Me.dvgInpDataDI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgInpDataDI, CType(resources.GetObject("dvgInpDataDI.ShowHelp"), Boolean))
        Me.dvgInpDataDI.TabStop = False
        '
        'dvgCIPinNameDI
        '
        resources.ApplyResources(Me.dvgCIPinNameDI, "dvgCIPinNameDI")
        Me.dvgCIPinNameDI.MaxInputLength = 100
        Me.dvgCIPinNameDI.Name = "dvgCIPinNameDI"
        Me.dvgCIPinNameDI.ReadOnly = True
        Me.dvgCIPinNameDI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinNoDI
        '
        resources.ApplyResources(Me.dvgCIPinNoDI, "dvgCIPinNoDI")
        Me.dvgCIPinNoDI.MaxInputLength = 20
        Me.dvgCIPinNoDI.Name = "dvgCIPinNoDI"
        Me.dvgCIPinNoDI.ReadOnly = True
        Me.dvgCIPinNoDI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinSignDI
        '
        resources.ApplyResources(Me.dvgCIPinSignDI, "dvgCIPinSignDI")
        Me.dvgCIPinSignDI.MaxInputLength = 20
        Me.dvgCIPinSignDI.Name = "dvgCIPinSignDI"
        Me.dvgCIPinSignDI.ReadOnly = True
        Me.dvgCIPinSignDI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIConnectorDI
        '
        resources.ApplyResources(Me.dvgCIConnectorDI, "dvgCIConnectorDI")
        Me.dvgCIConnectorDI.MaxInputLength = 100
        Me.dvgCIConnectorDI.Name = "dvgCIConnectorDI"
        Me.dvgCIConnectorDI.ReadOnly = True
        Me.dvgCIConnectorDI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.dvgInpDataLI)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.HelpProvider1.SetShowHelp(Me.TabPage2, CType(resources.GetObject("TabPage2.ShowHelp"), Boolean))
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'dvgInpDataLI
        '
        Me.dvgInpDataLI.AllowUserToAddRows = False
        Me.dvgInpDataLI.AllowUserToDeleteRows = False
        Me.dvgInpDataLI.AllowUserToResizeRows = False
        Me.dvgInpDataLI.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpDataLI.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpDataLI.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpDataLI.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPinNameLI, Me.dvgCIPinNoLI, Me.dvgCIPinSignLI})
        resources.ApplyResources(Me.dvgInpDataLI, "dvgInpDataLI")
        Me.dvgInpDataLI.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgInpDataLI.MultiSelect = False
        Me.dvgInpDataLI.Name = "dvgInpDataLI"
        Me.dvgInpDataLI.RowHeadersVisible = False
        Me.dvgInpDataLI.RowTemplate.Height = 21
        Me.dvgInpDataLI.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgInpDataLI, CType(resources.GetObject("dvgInpDataLI.ShowHelp"), Boolean))
        Me.dvgInpDataLI.TabStop = False
        '
        'dvgCIPinNameLI
        '
        resources.ApplyResources(Me.dvgCIPinNameLI, "dvgCIPinNameLI")
        Me.dvgCIPinNameLI.MaxInputLength = 100
        Me.dvgCIPinNameLI.Name = "dvgCIPinNameLI"
        Me.dvgCIPinNameLI.ReadOnly = True
        Me.dvgCIPinNameLI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinNoLI
        '
        resources.ApplyResources(Me.dvgCIPinNoLI, "dvgCIPinNoLI")
        Me.dvgCIPinNoLI.MaxInputLength = 20
        Me.dvgCIPinNoLI.Name = "dvgCIPinNoLI"
        Me.dvgCIPinNoLI.ReadOnly = True
        Me.dvgCIPinNoLI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPinSignLI
        '
        resources.ApplyResources(Me.dvgCIPinSignLI, "dvgCIPinSignLI")
        Me.dvgCIPinSignLI.MaxInputLength = 20
        Me.dvgCIPinSignLI.Name = "dvgCIPinSignLI"
        Me.dvgCIPinSignLI.ReadOnly = True
        Me.dvgCIPinSignLI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.Panel8)
        resources.ApplyResources(Me.TabPage7, "TabPage7")
        Me.TabPage7.Name = "TabPage7"
        Me.HelpProvider1.SetShowHelp(Me.TabPage7, CType(resources.GetObject("TabPage7.ShowHelp"), Boolean))
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.SystemColors.Control
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.btnChgHex)
        Me.Panel8.Controls.Add(Me.btnChgBin)
        Me.Panel8.Controls.Add(Me.lblSafetyByte)
        Me.Panel8.Controls.Add(Me.lblSaftyTitle)
        resources.ApplyResources(Me.Panel8, "Panel8")
        Me.Panel8.Name = "Panel8"
        Me.HelpProvider1.SetShowHelp(Me.Panel8, CType(resources.GetObject("Panel8.ShowHelp"), Boolean))
        '
        'btnChgHex
        '
        resources.ApplyResources(Me.btnChgHex, "btnChgHex")
        Me.btnChgHex.Name = "btnChgHex"
        Me.HelpProvider1.SetShowHelp(Me.btnChgHex, CType(resources.GetObject("btnChgHex.ShowHelp"), Boolean))
        Me.btnChgHex.TabStop = False
        Me.btnChgHex.UseVisualStyleBackColor = False
        '
        'btnChgBin
        '
        resources.ApplyResources(Me.btnChgBin, "btnChgBin")
        Me.btnChgBin.Name = "btnChgBin"
        Me.HelpProvider1.SetShowHelp(Me.btnChgBin, CType(resources.GetObject("btnChgBin.ShowHelp"), Boolean))
        Me.btnChgBin.TabStop = False
        Me.btnChgBin.UseVisualStyleBackColor = False
        '
        'lblSafetyByte
        '
        Me.lblSafetyByte.BackColor = System.Drawing.SystemColors.Window
        Me.lblSafetyByte.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblSafetyByte, "lblSafetyByte")
        Me.lblSafetyByte.Name = "lblSafetyByte"
        Me.HelpProvider1.SetShowHelp(Me.lblSafetyByte, CType(resources.GetObject("lblSafetyByte.ShowHelp"), Boolean))
        '
        'lblSaftyTitle
        '
        resources.ApplyResources(Me.lblSaftyTitle, "lblSaftyTitle")
        Me.lblSaftyTitle.Name = "lblSaftyTitle"
        Me.HelpProvider1.SetShowHelp(Me.lblSaftyTitle, CType(resources.GetObject("lblSaftyTitle.ShowHelp"), Boolean))
        '
        'TcmdForward
        '
        resources.ApplyResources(Me.TcmdForward, "TcmdForward")
        Me.TcmdForward.CheckOnClick = True
        Me.TcmdForward.Name = "TcmdForward"
        '
        'TlblSpace5
        '
        resources.ApplyResources(Me.TlblSpace5, "TlblSpace5")
        Me.TlblSpace5.Name = "TlblSpace5"
        '
        'TlblSpace6
        '
        resources.ApplyResources(Me.TlblSpace6, "TlblSpace6")
        Me.TlblSpace6.Name = "TlblSpace6"
        '
        'TcmdPlay
        '
        resources.ApplyResources(Me.TcmdPlay, "TcmdPlay")
        Me.TcmdPlay.CheckOnClick = True
        Me.TcmdPlay.Name = "TcmdPlay"
        '
        'dtpTime
        '
        resources.ApplyResources(Me.dtpTime, "dtpTime")
        Me.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtpTime.MaxDate = New Date(2100, 1, 1, 0, 0, 0, 0)
        Me.dtpTime.MinDate = New Date(1990, 1, 1, 0, 0, 0, 0)
        Me.dtpTime.Name = "dtpTime"
        Me.HelpProvider1.SetShowHelp(Me.dtpTime, CType(resources.GetObject("dtpTime.ShowHelp"), Boolean))
        Me.dtpTime.ShowUpDown = True
        '
        'TcmdStop
        '
        resources.ApplyResources(Me.TcmdStop, "TcmdStop")
        Me.TcmdStop.CheckOnClick = True
        Me.TcmdStop.Name = "TcmdStop"
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TcmdMode, Me.TlblSpace1, Me.TcmbSpeed, Me.TlblSpace2, Me.TcmdStart, Me.TlblSpace3, Me.TcmdRewsind, Me.TlblSpace4, Me.TcmdPlay, Me.TlblSpace5, Me.TcmdForward, Me.TlblSpace6, Me.TcmdStop, Me.TlblSpace7, Me.TcmdInfo, Me.TlblSpace8, Me.TcmdScreen, Me.TlblSpace9, Me.TcmdPlayDummy1, Me.TcmdPlayDummy2})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
        '
        'TcmdMode
        '
        resources.ApplyResources(Me.TcmdMode, "TcmdMode")
        Me.TcmdMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TcmdMode.Name = "TcmdMode"
        '
        'TlblSpace1
        '
        resources.ApplyResources(Me.TlblSpace1, "TlblSpace1")
        Me.TlblSpace1.Name = "TlblSpace1"
        Me.TlblSpace1.Tag = "                "
        '
        'TcmbSpeed
        '
        resources.ApplyResources(Me.TcmbSpeed, "TcmbSpeed")
        Me.TcmbSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TcmbSpeed.Name = "TcmbSpeed"
        '
        'TlblSpace2
        '
        resources.ApplyResources(Me.TlblSpace2, "TlblSpace2")
        Me.TlblSpace2.Name = "TlblSpace2"
        '
        'TcmdStart
        '
        resources.ApplyResources(Me.TcmdStart, "TcmdStart")
        Me.TcmdStart.CheckOnClick = True
        Me.TcmdStart.ForeColor = System.Drawing.Color.Black
        Me.TcmdStart.Name = "TcmdStart"
        '
        'TlblSpace3
        '
        resources.ApplyResources(Me.TlblSpace3, "TlblSpace3")
        Me.TlblSpace3.Name = "TlblSpace3"
        '
        'TcmdRewsind
        '
        resources.ApplyResources(Me.TcmdRewsind, "TcmdRewsind")
        Me.TcmdRewsind.CheckOnClick = True
        Me.TcmdRewsind.Name = "TcmdRewsind"
        '
        'TlblSpace4
        '
        resources.ApplyResources(Me.TlblSpace4, "TlblSpace4")
        Me.TlblSpace4.Name = "TlblSpace4"
        '
        'TlblSpace7
        '
        resources.ApplyResources(Me.TlblSpace7, "TlblSpace7")
        Me.TlblSpace7.Name = "TlblSpace7"
        '
        'TcmdInfo
        '
        resources.ApplyResources(Me.TcmdInfo, "TcmdInfo")
        Me.TcmdInfo.Name = "TcmdInfo"
        '
        'TlblSpace8
        '
        resources.ApplyResources(Me.TlblSpace8, "TlblSpace8")
        Me.TlblSpace8.Name = "TlblSpace8"
        '
        'TcmdScreen
        '
        resources.ApplyResources(Me.TcmdScreen, "TcmdScreen")
        Me.TcmdScreen.AutoToolTip = False
        Me.TcmdScreen.Name = "TcmdScreen"
        '
        'TlblSpace9
        '
        Me.TlblSpace9.Name = "TlblSpace9"
        resources.ApplyResources(Me.TlblSpace9, "TlblSpace9")
        '
        'TcmdPlayDummy1
        '
        Me.TcmdPlayDummy1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TcmdPlayDummy1, "TcmdPlayDummy1")
        Me.TcmdPlayDummy1.Name = "TcmdPlayDummy1"
        '
        'TcmdPlayDummy2
        '
        Me.TcmdPlayDummy2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TcmdPlayDummy2, "TcmdPlayDummy2")
        Me.TcmdPlayDummy2.Name = "TcmdPlayDummy2"
        '
        'tmrPinSet
        '
        '
        'tmrGetDate
        '
        Me.tmrGetDate.Interval = 1000
        '
        'tmrPlaySet
        '
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 200
        '
        'tmrCloseCheck
        '
        Me.tmrCloseCheck.Enabled = True
        Me.tmrCloseCheck.Interval = 200
        '
        'lblTime
        '
        resources.ApplyResources(Me.lblTime, "lblTime")
        Me.lblTime.Name = "lblTime"
        Me.HelpProvider1.SetShowHelp(Me.lblTime, CType(resources.GetObject("lblTime.ShowHelp"), Boolean))
        '
        'TabPage3
        '
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.HelpProvider1.SetShowHelp(Me.TabPage3, CType(resources.GetObject("TabPage3.ShowHelp"), Boolean))
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.HelpProvider1.SetShowHelp(Me.TabPage4, CType(resources.GetObject("TabPage4.ShowHelp"), Boolean))
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'ScrTime
        '
        resources.ApplyResources(Me.ScrTime, "ScrTime")
        Me.ScrTime.LargeChange = 1
        Me.ScrTime.Maximum = 0
        Me.ScrTime.Name = "ScrTime"
        Me.HelpProvider1.SetShowHelp(Me.ScrTime, CType(resources.GetObject("ScrTime.ShowHelp"), Boolean))
        Me.ScrTime.TickStyle = System.Windows.Forms.TickStyle.None
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOperate, Me.MnuHelp})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuOperate
        '
        Me.MnuOperate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuStart, Me.MnuRewsind, Me.MnuPlay, Me.MnuForward, Me.MnuStop})
        Me.MnuOperate.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuOperate.MergeIndex = 2
        Me.MnuOperate.Name = "MnuOperate"
        resources.ApplyResources(Me.MnuOperate, "MnuOperate")
        '
        'MnuStart
        '
        Me.MnuStart.Name = "MnuStart"
        resources.ApplyResources(Me.MnuStart, "MnuStart")
        '
        'MnuRewsind
        '
        Me.MnuRewsind.Name = "MnuRewsind"
        resources.ApplyResources(Me.MnuRewsind, "MnuRewsind")
        '
        'MnuPlay
        '
        Me.MnuPlay.Name = "MnuPlay"
        resources.ApplyResources(Me.MnuPlay, "MnuPlay")
        '
        'MnuForward
        '
        Me.MnuForward.Name = "MnuForward"
        resources.ApplyResources(Me.MnuForward, "MnuForward")
        '
        'MnuStop
        '
        Me.MnuStop.Name = "MnuStop"
        resources.ApplyResources(Me.MnuStop, "MnuStop")
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuMoniHelp})
        Me.MnuHelp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuHelp.Name = "MnuHelp"
        resources.ApplyResources(Me.MnuHelp, "MnuHelp")
        '
        'MnuMoniHelp
        '
        Me.MnuMoniHelp.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuMoniHelp.MergeIndex = 3
        Me.MnuMoniHelp.Name = "MnuMoniHelp"
        resources.ApplyResources(Me.MnuMoniHelp, "MnuMoniHelp")
        '
        'tmrScrCap
        '
        Me.tmrScrCap.Interval = m_MaxPointCount
        '
        'tmrFrmClose
        '
        Me.tmrFrmClose.Interval = m_MaxPointCount
        '
        'dvgCPin
        '
        Me.dvgCPin.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        resources.ApplyResources(Me.dvgCPin, "dvgCPin")
        Me.dvgCPin.Items.AddRange(New Object() {"aaaaa", "bbbbb", "ccccc"})
        Me.dvgCPin.Name = "dvgCPin"
        '
        'dvgCCount
        '
        resources.ApplyResources(Me.dvgCCount, "dvgCCount")
        Me.dvgCCount.MaxInputLength = 20
        Me.dvgCCount.Name = "dvgCCount"
        Me.dvgCCount.ReadOnly = True
        Me.dvgCCount.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FrmMonitor
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ScrTime)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.TLPanel1)
        Me.Controls.Add(Me.dtpTime)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmMonitor"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.TLPanel1.ResumeLayout(False)
        Me.TLPanelDown.ResumeLayout(False)
        CType(Me.dvgPinData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TLPanelDownRight.ResumeLayout(False)
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.dvgVoltageEtc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        CType(Me.dvgVoltageDO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.tcExpData.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        CType(Me.dvgExpDataDO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.dvgExpDataLO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        CType(Me.dvgMotor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgVoltagePI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel5.ResumeLayout(False)
        CType(Me.dvgInpDataAI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.tcInpData.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dvgInpDataDI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dvgInpDataLI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.ScrTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
