Namespace Project1
Partial Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlockEditor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.PnlTaskSetting = New System.Windows.Forms.Panel()
        Me.dgvData_task = New Project1.DataGridViewEx2()
        Me.dgvCMain_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCSub_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCAssortment_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCNo_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCName_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMin_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMax_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCValue_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCSetting_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvC_task = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PnlCustom = New System.Windows.Forms.Panel()
        Me.dgvData_custom = New Project1.DataGridViewEx2()
        Me.dgvCMain_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCSub_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCAssortment_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCNo_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCName_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMin_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMax_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCValue_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCSetting_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvC_custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.Read = New System.Windows.Forms.ToolStripButton()
        Me.Write = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.Comment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel()
        Me.Recv = New System.Windows.Forms.ToolStripButton()
        Me.Send = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.EEP = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmHoZonOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmYomiDashiOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmKiTeiChi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmSoushin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakikomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHensyu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHensyuComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TimDispMessage = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TabBlock = New System.Windows.Forms.TabControl()
        Me.TabPBlockEdit = New System.Windows.Forms.TabPage()
        Me.dgvBlockEdit = New System.Windows.Forms.DataGridView()
        Me.TabPProgEdit = New System.Windows.Forms.TabPage()
        Me.dgvProgEdit = New System.Windows.Forms.DataGridView()
        Me.TabPBlockPara = New System.Windows.Forms.TabPage()
        Me.dvgData = New Project1.DataGridViewEx2()
        Me.dvgCMain = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCSub = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCAssortment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMin_Max = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPCustom = New System.Windows.Forms.TabPage()
        Me.PnlTabPCustom = New System.Windows.Forms.Panel()
        Me.TabPGMEdit = New System.Windows.Forms.TabPage()
        Me.PnlMemoryEdit = New System.Windows.Forms.Panel()
        Me.dgvData = New Project1.DataGridViewEx3()
        Me.dgvCMain = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCSub = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCAssortment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMin_Max = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PnlBlockEditor = New System.Windows.Forms.Panel()
        Me.TimShowValidAfterBoot = New System.Windows.Forms.Timer(Me.components)
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.PnlTaskSetting.SuspendLayout()
        CType(Me.dgvData_task, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlCustom.SuspendLayout()
        CType(Me.dgvData_custom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.TabBlock.SuspendLayout()
        Me.TabPBlockEdit.SuspendLayout()
        CType(Me.dgvBlockEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPProgEdit.SuspendLayout()
        CType(Me.dgvProgEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPBlockPara.SuspendLayout()
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPCustom.SuspendLayout()
        Me.PnlTabPCustom.SuspendLayout()
        Me.TabPGMEdit.SuspendLayout()
        Me.PnlMemoryEdit.SuspendLayout()
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlBlockEditor.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.PnlTaskSetting)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.PnlCustom)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'PnlTaskSetting
        '
        Me.PnlTaskSetting.Controls.Add(Me.dgvData_task)
        resources.ApplyResources(Me.PnlTaskSetting, "PnlTaskSetting")
        Me.PnlTaskSetting.Name = "PnlTaskSetting"
        Me.HelpProvider1.SetShowHelp(Me.PnlTaskSetting, CType(resources.GetObject("PnlTaskSetting.ShowHelp"), Boolean))
        '
        'dgvData_task
        '
        Me.dgvData_task.AllowUserToAddRows = False
        Me.dgvData_task.AllowUserToDeleteRows = False
        Me.dgvData_task.AllowUserToResizeRows = False
        Me.dgvData_task.BackgroundColor = System.Drawing.Color.White
        Me.dgvData_task.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvData_task.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData_task.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCMain_task, Me.dgvCSub_task, Me.dgvCAssortment_task, Me.dgvCNo_task, Me.dgvCName_task, Me.dgvCMin_task, Me.dgvCMax_task, Me.dgvCValue_task, Me.dgvCSetting_task, Me.dgvCIndex_task, Me.dgvC_task})
        resources.ApplyResources(Me.dgvData_task, "dgvData_task")
        Me.dgvData_task.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvData_task.MultiSelect = False
        Me.dgvData_task.Name = "dgvData_task"
        Me.dgvData_task.RowHeadersVisible = False
        Me.dgvData_task.RowTemplate.Height = 21
        Me.dgvData_task.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvData_task, CType(resources.GetObject("dgvData_task.ShowHelp"), Boolean))
        '
        'dgvCMain_task
        '
        resources.ApplyResources(Me.dgvCMain_task, "dgvCMain_task")
        Me.dgvCMain_task.MaxInputLength = 2
        Me.dgvCMain_task.Name = "dgvCMain_task"
        Me.dgvCMain_task.ReadOnly = True
        Me.dgvCMain_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCSub_task
        '
        resources.ApplyResources(Me.dgvCSub_task, "dgvCSub_task")
        Me.dgvCSub_task.MaxInputLength = 2
        Me.dgvCSub_task.Name = "dgvCSub_task"
        Me.dgvCSub_task.ReadOnly = True
        Me.dgvCSub_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCAssortment_task
        '
        resources.ApplyResources(Me.dgvCAssortment_task, "dgvCAssortment_task")
        Me.dgvCAssortment_task.MaxInputLength = 2
        Me.dgvCAssortment_task.Name = "dgvCAssortment_task"
        Me.dgvCAssortment_task.ReadOnly = True
        Me.dgvCAssortment_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCNo_task
        '
        resources.ApplyResources(Me.dgvCNo_task, "dgvCNo_task")
        Me.dgvCNo_task.MaxInputLength = 3
        Me.dgvCNo_task.Name = "dgvCNo_task"
        Me.dgvCNo_task.ReadOnly = True
        Me.dgvCNo_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCName_task
        '
        resources.ApplyResources(Me.dgvCName_task, "dgvCName_task")
        Me.dgvCName_task.MaxInputLength = 100
        Me.dgvCName_task.Name = "dgvCName_task"
        Me.dgvCName_task.ReadOnly = True
        Me.dgvCName_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMin_task
        '
        Me.dgvCMin_task.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMin_task, "dgvCMin_task")
        Me.dgvCMin_task.MaxInputLength = 11
        Me.dgvCMin_task.Name = "dgvCMin_task"
        Me.dgvCMin_task.ReadOnly = True
        Me.dgvCMin_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMax_task
        '
        Me.dgvCMax_task.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMax_task, "dgvCMax_task")
        Me.dgvCMax_task.MaxInputLength = 10
        Me.dgvCMax_task.Name = "dgvCMax_task"
        Me.dgvCMax_task.ReadOnly = True
        Me.dgvCMax_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCValue_task
        '
        resources.ApplyResources(Me.dgvCValue_task, "dgvCValue_task")
        Me.dgvCValue_task.MaxInputLength = 11
        Me.dgvCValue_task.Name = "dgvCValue_task"
        Me.dgvCValue_task.ReadOnly = True
        Me.dgvCValue_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCSetting_task
        '
        resources.ApplyResources(Me.dgvCSetting_task, "dgvCSetting_task")
        Me.dgvCSetting_task.Name = "dgvCSetting_task"
        Me.dgvCSetting_task.ReadOnly = True
        Me.dgvCSetting_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex_task
        '
        resources.ApplyResources(Me.dgvCIndex_task, "dgvCIndex_task")
        Me.dgvCIndex_task.Name = "dgvCIndex_task"
        Me.dgvCIndex_task.ReadOnly = True
        Me.dgvCIndex_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvC_task
        '
        resources.ApplyResources(Me.dgvC_task, "dgvC_task")
        Me.dgvC_task.MaxInputLength = 4
        Me.dgvC_task.Name = "dgvC_task"
        Me.dgvC_task.ReadOnly = True
        Me.dgvC_task.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvC_task.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PnlCustom
        '
        Me.PnlCustom.Controls.Add(Me.dgvData_custom)
        resources.ApplyResources(Me.PnlCustom, "PnlCustom")
        Me.PnlCustom.Name = "PnlCustom"
        Me.HelpProvider1.SetShowHelp(Me.PnlCustom, CType(resources.GetObject("PnlCustom.ShowHelp"), Boolean))
        '
        'dgvData_custom
        '
        Me.dgvData_custom.AllowUserToAddRows = False
        Me.dgvData_custom.AllowUserToDeleteRows = False
        Me.dgvData_custom.AllowUserToResizeRows = False
        Me.dgvData_custom.BackgroundColor = System.Drawing.Color.White
        Me.dgvData_custom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvData_custom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData_custom.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCMain_custom, Me.dgvCSub_custom, Me.dgvCAssortment_custom, Me.dgvCNo_custom, Me.dgvCName_custom, Me.dgvCMin_custom, Me.dgvCMax_custom, Me.dgvCValue_custom, Me.dgvCSetting_custom, Me.dgvCIndex_custom, Me.dgvC_custom})
        resources.ApplyResources(Me.dgvData_custom, "dgvData_custom")
        Me.dgvData_custom.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvData_custom.MultiSelect = False
        Me.dgvData_custom.Name = "dgvData_custom"
        Me.dgvData_custom.RowHeadersVisible = False
        Me.dgvData_custom.RowTemplate.Height = 21
        Me.dgvData_custom.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvData_custom, CType(resources.GetObject("dgvData_custom.ShowHelp"), Boolean))
        '
        'dgvCMain_custom
        '
        resources.ApplyResources(Me.dgvCMain_custom, "dgvCMain_custom")
        Me.dgvCMain_custom.MaxInputLength = 2
        Me.dgvCMain_custom.Name = "dgvCMain_custom"
        Me.dgvCMain_custom.ReadOnly = True
        Me.dgvCMain_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCSub_custom
        '
        resources.ApplyResources(Me.dgvCSub_custom, "dgvCSub_custom")
        Me.dgvCSub_custom.MaxInputLength = 2
        Me.dgvCSub_custom.Name = "dgvCSub_custom"
        Me.dgvCSub_custom.ReadOnly = True
        Me.dgvCSub_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCAssortment_custom
        '
        resources.ApplyResources(Me.dgvCAssortment_custom, "dgvCAssortment_custom")
        Me.dgvCAssortment_custom.MaxInputLength = 2
        Me.dgvCAssortment_custom.Name = "dgvCAssortment_custom"
        Me.dgvCAssortment_custom.ReadOnly = True
        Me.dgvCAssortment_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCNo_custom
        '
        resources.ApplyResources(Me.dgvCNo_custom, "dgvCNo_custom")
        Me.dgvCNo_custom.MaxInputLength = 3
        Me.dgvCNo_custom.Name = "dgvCNo_custom"
        Me.dgvCNo_custom.ReadOnly = True
        Me.dgvCNo_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCName_custom
        '
        resources.ApplyResources(Me.dgvCName_custom, "dgvCName_custom")
        Me.dgvCName_custom.MaxInputLength = 100
        Me.dgvCName_custom.Name = "dgvCName_custom"
        Me.dgvCName_custom.ReadOnly = True
        Me.dgvCName_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMin_custom
        '
        Me.dgvCMin_custom.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMin_custom, "dgvCMin_custom")
        Me.dgvCMin_custom.MaxInputLength = 11
        Me.dgvCMin_custom.Name = "dgvCMin_custom"
        Me.dgvCMin_custom.ReadOnly = True
        Me.dgvCMin_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMax_custom
        '
        Me.dgvCMax_custom.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMax_custom, "dgvCMax_custom")
        Me.dgvCMax_custom.MaxInputLength = 10
        Me.dgvCMax_custom.Name = "dgvCMax_custom"
        Me.dgvCMax_custom.ReadOnly = True
        Me.dgvCMax_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCValue_custom
        '
        resources.ApplyResources(Me.dgvCValue_custom, "dgvCValue_custom")
        Me.dgvCValue_custom.MaxInputLength = 11
        Me.dgvCValue_custom.Name = "dgvCValue_custom"
        Me.dgvCValue_custom.ReadOnly = True
        Me.dgvCValue_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCSetting_custom
        '
        resources.ApplyResources(Me.dgvCSetting_custom, "dgvCSetting_custom")
        Me.dgvCSetting_custom.Name = "dgvCSetting_custom"
        Me.dgvCSetting_custom.ReadOnly = True
        Me.dgvCSetting_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex_custom
        '
        resources.ApplyResources(Me.dgvCIndex_custom, "dgvCIndex_custom")
        Me.dgvCIndex_custom.Name = "dgvCIndex_custom"
        Me.dgvCIndex_custom.ReadOnly = True
        '
        'dgvC_custom
        '
        resources.ApplyResources(Me.dgvC_custom, "dgvC_custom")
        Me.dgvC_custom.MaxInputLength = 4
        Me.dgvC_custom.Name = "dgvC_custom"
        Me.dgvC_custom.ReadOnly = True
        Me.dgvC_custom.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvC_custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Read, Me.Write, Me.ToolStripLabel5, Me.Comment, Me.ToolStripLabel6, Me.Recv, Me.Send, Me.ToolStripLabel3, Me.Print, Me.EEP, Me.ToolStripLabel4, Me.tbExit, Me.ToolStripLabel1, Me.ScreenCap})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
        '
        'Read
        '
        resources.ApplyResources(Me.Read, "Read")
        Me.Read.Name = "Read"
        '
        'Write
        '
        resources.ApplyResources(Me.Write, "Write")
        Me.Write.Name = "Write"
        '
        'ToolStripLabel5
        '
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        '
        'Comment
        '
        resources.ApplyResources(Me.Comment, "Comment")
        Me.Comment.Name = "Comment"
        '
        'ToolStripLabel6
        '
        resources.ApplyResources(Me.ToolStripLabel6, "ToolStripLabel6")
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        '
        'Recv
        '
        resources.ApplyResources(Me.Recv, "Recv")
        Me.Recv.Name = "Recv"
        '
        'Send
        '
        resources.ApplyResources(Me.Send, "Send")
        Me.Send.Name = "Send"
        '
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        '
        'Print
        '
        resources.ApplyResources(Me.Print, "Print")
        Me.Print.Name = "Print"
        '
        'EEP
        '
        resources.ApplyResources(Me.EEP, "EEP")
        Me.EEP.Name = "EEP"
        '
        'ToolStripLabel4
        '
        resources.ApplyResources(Me.ToolStripLabel4, "ToolStripLabel4")
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        '
        'tbExit
        '
        resources.ApplyResources(Me.tbExit, "tbExit")
        Me.tbExit.Name = "tbExit"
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
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHensyu})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmHoZonOya, Me.MnuPrmYomiDashiOya, Me.MnuPrmKiTeiChi, Me.MnuTenSou, Me.MnuInSatu, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuPrmHoZonOya
        '
        Me.MnuPrmHoZonOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmHoZon})
        Me.MnuPrmHoZonOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuPrmHoZonOya.MergeIndex = 0
        Me.MnuPrmHoZonOya.Name = "MnuPrmHoZonOya"
        resources.ApplyResources(Me.MnuPrmHoZonOya, "MnuPrmHoZonOya")
        '
        'MnuPrmHoZon
        '
        Me.MnuPrmHoZon.Name = "MnuPrmHoZon"
        resources.ApplyResources(Me.MnuPrmHoZon, "MnuPrmHoZon")
        '
        'MnuPrmYomiDashiOya
        '
        Me.MnuPrmYomiDashiOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmYomiDashi})
        Me.MnuPrmYomiDashiOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuPrmYomiDashiOya.MergeIndex = 1
        Me.MnuPrmYomiDashiOya.Name = "MnuPrmYomiDashiOya"
        resources.ApplyResources(Me.MnuPrmYomiDashiOya, "MnuPrmYomiDashiOya")
        '
        'MnuPrmYomiDashi
        '
        Me.MnuPrmYomiDashi.Name = "MnuPrmYomiDashi"
        resources.ApplyResources(Me.MnuPrmYomiDashi, "MnuPrmYomiDashi")
        '
        'MnuPrmKiTeiChi
        '
        Me.MnuPrmKiTeiChi.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuPrmKiTeiChi.MergeIndex = 2
        Me.MnuPrmKiTeiChi.Name = "MnuPrmKiTeiChi"
        resources.ApplyResources(Me.MnuPrmKiTeiChi, "MnuPrmKiTeiChi")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuPrmSoushin, Me.MnuEepromKakikomi})
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 3
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MnuPrmZyuShin
        '
        Me.MnuPrmZyuShin.Name = "MnuPrmZyuShin"
        resources.ApplyResources(Me.MnuPrmZyuShin, "MnuPrmZyuShin")
        '
        'MnuPrmSoushin
        '
        Me.MnuPrmSoushin.Name = "MnuPrmSoushin"
        resources.ApplyResources(Me.MnuPrmSoushin, "MnuPrmSoushin")
        '
        'MnuEepromKakikomi
        '
        Me.MnuEepromKakikomi.Name = "MnuEepromKakikomi"
        resources.ApplyResources(Me.MnuEepromKakikomi, "MnuEepromKakikomi")
        '
        'MnuInSatu
        '
        Me.MnuInSatu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuInSatu.MergeIndex = 4
        Me.MnuInSatu.Name = "MnuInSatu"
        resources.ApplyResources(Me.MnuInSatu, "MnuInSatu")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 6
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'MnuHensyu
        '
        Me.MnuHensyu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHensyuComment})
        Me.MnuHensyu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHensyu.MergeIndex = 1
        Me.MnuHensyu.Name = "MnuHensyu"
        resources.ApplyResources(Me.MnuHensyu, "MnuHensyu")
        '
        'MnuHensyuComment
        '
        Me.MnuHensyuComment.Name = "MnuHensyuComment"
        resources.ApplyResources(Me.MnuHensyuComment, "MnuHensyuComment")
        '
        'TabBlock
        '
        resources.ApplyResources(Me.TabBlock, "TabBlock")
        Me.TabBlock.Controls.Add(Me.TabPBlockEdit)
        Me.TabBlock.Controls.Add(Me.TabPProgEdit)
        Me.TabBlock.Controls.Add(Me.TabPBlockPara)
        Me.TabBlock.Controls.Add(Me.TabPCustom)
        Me.TabBlock.Controls.Add(Me.TabPGMEdit)
        Me.TabBlock.Name = "TabBlock"
        Me.TabBlock.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TabBlock, CType(resources.GetObject("TabBlock.ShowHelp"), Boolean))
        '
        'TabPBlockEdit
        '
        Me.TabPBlockEdit.Controls.Add(Me.dgvBlockEdit)
        resources.ApplyResources(Me.TabPBlockEdit, "TabPBlockEdit")
        Me.TabPBlockEdit.Name = "TabPBlockEdit"
        Me.HelpProvider1.SetShowHelp(Me.TabPBlockEdit, CType(resources.GetObject("TabPBlockEdit.ShowHelp"), Boolean))
        Me.TabPBlockEdit.UseVisualStyleBackColor = True
        '
        'dgvBlockEdit
        '
        Me.dgvBlockEdit.AllowUserToAddRows = False
        Me.dgvBlockEdit.AllowUserToDeleteRows = False
        Me.dgvBlockEdit.AllowUserToResizeRows = False
        Me.dgvBlockEdit.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvBlockEdit.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvBlockEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvBlockEdit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvBlockEdit, "dgvBlockEdit")
        Me.dgvBlockEdit.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvBlockEdit.EnableHeadersVisualStyles = False
        Me.dgvBlockEdit.Name = "dgvBlockEdit"
        Me.dgvBlockEdit.ReadOnly = True
        Me.dgvBlockEdit.RowTemplate.Height = 21
        Me.dgvBlockEdit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvBlockEdit.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvBlockEdit, CType(resources.GetObject("dgvBlockEdit.ShowHelp"), Boolean))
        Me.dgvBlockEdit.StandardTab = True
        '
        'TabPProgEdit
        '
        Me.TabPProgEdit.Controls.Add(Me.dgvProgEdit)
        resources.ApplyResources(Me.TabPProgEdit, "TabPProgEdit")
        Me.TabPProgEdit.Name = "TabPProgEdit"
        Me.HelpProvider1.SetShowHelp(Me.TabPProgEdit, CType(resources.GetObject("TabPProgEdit.ShowHelp"), Boolean))
        Me.TabPProgEdit.UseVisualStyleBackColor = True
        '
        'dgvProgEdit
        '
        Me.dgvProgEdit.AllowUserToAddRows = False
        Me.dgvProgEdit.AllowUserToDeleteRows = False
        Me.dgvProgEdit.AllowUserToResizeRows = False
        Me.dgvProgEdit.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvProgEdit.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvProgEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvProgEdit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvProgEdit, "dgvProgEdit")
        Me.dgvProgEdit.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvProgEdit.EnableHeadersVisualStyles = False
        Me.dgvProgEdit.Name = "dgvProgEdit"
        Me.dgvProgEdit.ReadOnly = True
        Me.dgvProgEdit.RowTemplate.Height = 21
        Me.dgvProgEdit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvProgEdit.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvProgEdit, CType(resources.GetObject("dgvProgEdit.ShowHelp"), Boolean))
        Me.dgvProgEdit.StandardTab = True
        '
        'TabPBlockPara
        '
        Me.TabPBlockPara.Controls.Add(Me.dvgData)
        resources.ApplyResources(Me.TabPBlockPara, "TabPBlockPara")
        Me.TabPBlockPara.Name = "TabPBlockPara"
        Me.HelpProvider1.SetShowHelp(Me.TabPBlockPara, CType(resources.GetObject("TabPBlockPara.ShowHelp"), Boolean))
        Me.TabPBlockPara.UseVisualStyleBackColor = True
        '
        'dvgData
        '
        Me.dvgData.AllowUserToAddRows = False
        Me.dvgData.AllowUserToDeleteRows = False
        Me.dvgData.AllowUserToResizeRows = False
        Me.dvgData.BackgroundColor = System.Drawing.Color.White
        Me.dvgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCMain, Me.dvgCSub, Me.dvgCAssortment, Me.dvgCNo, Me.dvgCName, Me.dvgCMin_Max, Me.dvgCMin, Me.dvgCMax, Me.dvgCValue, Me.dvgCUnit, Me.dvgC})
        resources.ApplyResources(Me.dvgData, "dvgData")
        Me.dvgData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgData.MultiSelect = False
        Me.dvgData.Name = "dvgData"
        Me.dvgData.RowHeadersVisible = False
        Me.dvgData.RowTemplate.Height = 21
        Me.dvgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData, CType(resources.GetObject("dvgData.ShowHelp"), Boolean))
        '
        'dvgCMain
        '
        resources.ApplyResources(Me.dvgCMain, "dvgCMain")
        Me.dvgCMain.MaxInputLength = 2
        Me.dvgCMain.Name = "dvgCMain"
        Me.dvgCMain.ReadOnly = True
        Me.dvgCMain.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCSub
        '
        resources.ApplyResources(Me.dvgCSub, "dvgCSub")
        Me.dvgCSub.MaxInputLength = 2
        Me.dvgCSub.Name = "dvgCSub"
        Me.dvgCSub.ReadOnly = True
        Me.dvgCSub.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCAssortment
        '
        resources.ApplyResources(Me.dvgCAssortment, "dvgCAssortment")
        Me.dvgCAssortment.MaxInputLength = 2
        Me.dvgCAssortment.Name = "dvgCAssortment"
        Me.dvgCAssortment.ReadOnly = True
        Me.dvgCAssortment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCNo
        '
        resources.ApplyResources(Me.dvgCNo, "dvgCNo")
        Me.dvgCNo.MaxInputLength = 3
        Me.dvgCNo.Name = "dvgCNo"
        Me.dvgCNo.ReadOnly = True
        Me.dvgCNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCName
        '
        resources.ApplyResources(Me.dvgCName, "dvgCName")
        Me.dvgCName.MaxInputLength = 100
        Me.dvgCName.Name = "dvgCName"
        Me.dvgCName.ReadOnly = True
        Me.dvgCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCMin_Max
        '
        DataGridViewCellStyle1.Font = New System.Drawing.Font(AppFonts.MiddleFont(False).Name, AppFonts.MiddleFont(False).Size, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dvgCMin_Max.DefaultCellStyle = DataGridViewCellStyle1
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
        'dvgCMax
        '
        Me.dvgCMax.FillWeight = 10.0!
        resources.ApplyResources(Me.dvgCMax, "dvgCMax")
        Me.dvgCMax.MaxInputLength = 10
        Me.dvgCMax.Name = "dvgCMax"
        Me.dvgCMax.ReadOnly = True
        Me.dvgCMax.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCValue
        '
        resources.ApplyResources(Me.dvgCValue, "dvgCValue")
        Me.dvgCValue.MaxInputLength = 11
        Me.dvgCValue.Name = "dvgCValue"
        Me.dvgCValue.ReadOnly = True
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
        'TabPCustom
        '
        Me.TabPCustom.Controls.Add(Me.PnlTabPCustom)
        resources.ApplyResources(Me.TabPCustom, "TabPCustom")
        Me.TabPCustom.Name = "TabPCustom"
        Me.HelpProvider1.SetShowHelp(Me.TabPCustom, CType(resources.GetObject("TabPCustom.ShowHelp"), Boolean))
        Me.TabPCustom.UseVisualStyleBackColor = True
        '
        'PnlTabPCustom
        '
        Me.PnlTabPCustom.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.PnlTabPCustom, "PnlTabPCustom")
        Me.PnlTabPCustom.Name = "PnlTabPCustom"
        Me.HelpProvider1.SetShowHelp(Me.PnlTabPCustom, CType(resources.GetObject("PnlTabPCustom.ShowHelp"), Boolean))
        '
        'TabPGMEdit
        '
        Me.TabPGMEdit.Controls.Add(Me.PnlMemoryEdit)
        resources.ApplyResources(Me.TabPGMEdit, "TabPGMEdit")
        Me.TabPGMEdit.Name = "TabPGMEdit"
        Me.HelpProvider1.SetShowHelp(Me.TabPGMEdit, CType(resources.GetObject("TabPGMEdit.ShowHelp"), Boolean))
        Me.TabPGMEdit.UseVisualStyleBackColor = True
        '
        'PnlMemoryEdit
        '
        Me.PnlMemoryEdit.Controls.Add(Me.dgvData)
        resources.ApplyResources(Me.PnlMemoryEdit, "PnlMemoryEdit")
        Me.PnlMemoryEdit.Name = "PnlMemoryEdit"
        Me.HelpProvider1.SetShowHelp(Me.PnlMemoryEdit, CType(resources.GetObject("PnlMemoryEdit.ShowHelp"), Boolean))
        '
        'dgvData
        '
        Me.dgvData.AllowUserToAddRows = False
        Me.dgvData.AllowUserToDeleteRows = False
        Me.dgvData.AllowUserToResizeRows = False
        Me.dgvData.BackgroundColor = System.Drawing.Color.White
        Me.dgvData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCMain, Me.dgvCSub, Me.dgvCAssortment, Me.dgvCNo, Me.dgvCName, Me.dgvCMin_Max, Me.dgvCMin, Me.dgvCMax, Me.dgvCValue, Me.dgvCUnit, Me.dgvC})
        resources.ApplyResources(Me.dgvData, "dgvData")
        Me.dgvData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvData.MultiSelect = False
        Me.dgvData.Name = "dgvData"
        Me.dgvData.RowHeadersVisible = False
        Me.dgvData.RowTemplate.Height = 21
        Me.dgvData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvData, CType(resources.GetObject("dgvData.ShowHelp"), Boolean))
        '
        'dgvCMain
        '
        resources.ApplyResources(Me.dgvCMain, "dgvCMain")
        Me.dgvCMain.MaxInputLength = 2
        Me.dgvCMain.Name = "dgvCMain"
        Me.dgvCMain.ReadOnly = True
        Me.dgvCMain.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCSub
        '
        resources.ApplyResources(Me.dgvCSub, "dgvCSub")
        Me.dgvCSub.MaxInputLength = 2
        Me.dgvCSub.Name = "dgvCSub"
        Me.dgvCSub.ReadOnly = True
        Me.dgvCSub.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCAssortment
        '
        resources.ApplyResources(Me.dgvCAssortment, "dgvCAssortment")
        Me.dgvCAssortment.MaxInputLength = 2
        Me.dgvCAssortment.Name = "dgvCAssortment"
        Me.dgvCAssortment.ReadOnly = True
        Me.dgvCAssortment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCNo
        '
        resources.ApplyResources(Me.dgvCNo, "dgvCNo")
        Me.dgvCNo.MaxInputLength = 3
        Me.dgvCNo.Name = "dgvCNo"
        Me.dgvCNo.ReadOnly = True
        Me.dgvCNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCName
        '
        resources.ApplyResources(Me.dgvCName, "dgvCName")
        Me.dgvCName.MaxInputLength = 100
        Me.dgvCName.Name = "dgvCName"
        Me.dgvCName.ReadOnly = True
        Me.dgvCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMin_Max
        '
        DataGridViewCellStyle2.Font = New System.Drawing.Font(AppFonts.MiddleFont(False).Name, AppFonts.MiddleFont(False).Size, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dgvCMin_Max.DefaultCellStyle = DataGridViewCellStyle2
        resources.ApplyResources(Me.dgvCMin_Max, "dgvCMin_Max")
        Me.dgvCMin_Max.Name = "dgvCMin_Max"
        Me.dgvCMin_Max.ReadOnly = True
        Me.dgvCMin_Max.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMin
        '
        Me.dgvCMin.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMin, "dgvCMin")
        Me.dgvCMin.MaxInputLength = 11
        Me.dgvCMin.Name = "dgvCMin"
        Me.dgvCMin.ReadOnly = True
        Me.dgvCMin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMax
        '
        Me.dgvCMax.FillWeight = 10.0!
        resources.ApplyResources(Me.dgvCMax, "dgvCMax")
        Me.dgvCMax.MaxInputLength = 10
        Me.dgvCMax.Name = "dgvCMax"
        Me.dgvCMax.ReadOnly = True
        Me.dgvCMax.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCValue
        '
        resources.ApplyResources(Me.dgvCValue, "dgvCValue")
        Me.dgvCValue.MaxInputLength = 11
        Me.dgvCValue.Name = "dgvCValue"
        Me.dgvCValue.ReadOnly = True
        Me.dgvCValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCUnit
        '
        resources.ApplyResources(Me.dgvCUnit, "dgvCUnit")
        Me.dgvCUnit.Name = "dgvCUnit"
        Me.dgvCUnit.ReadOnly = True
        Me.dgvCUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvC
        '
        resources.ApplyResources(Me.dgvC, "dgvC")
        Me.dgvC.MaxInputLength = 4
        Me.dgvC.Name = "dgvC"
        Me.dgvC.ReadOnly = True
        Me.dgvC.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvC.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'PnlBlockEditor
        '
        Me.PnlBlockEditor.Controls.Add(Me.TabBlock)
        resources.ApplyResources(Me.PnlBlockEditor, "PnlBlockEditor")
        Me.PnlBlockEditor.Name = "PnlBlockEditor"
        Me.HelpProvider1.SetShowHelp(Me.PnlBlockEditor, CType(resources.GetObject("PnlBlockEditor.ShowHelp"), Boolean))
        '
        'TimShowValidAfterBoot
        '
        Me.TimShowValidAfterBoot.Interval = 10
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmBlockEditor
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PnlBlockEditor)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmBlockEditor"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.PnlTaskSetting.ResumeLayout(False)
        CType(Me.dgvData_task, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlCustom.ResumeLayout(False)
        CType(Me.dgvData_custom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TabBlock.ResumeLayout(False)
        Me.TabPBlockEdit.ResumeLayout(False)
        CType(Me.dgvBlockEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPProgEdit.ResumeLayout(False)
        CType(Me.dgvProgEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPBlockPara.ResumeLayout(False)
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPCustom.ResumeLayout(False)
        Me.PnlTabPCustom.ResumeLayout(False)
        Me.TabPGMEdit.ResumeLayout(False)
        Me.PnlMemoryEdit.ResumeLayout(False)
        CType(Me.dgvData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlBlockEditor.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
