Namespace Project1
Partial Class FrmFitGain2Result
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGain2Result))
        Me.grbRecommend = New System.Windows.Forms.GroupBox()
        Me.tabRecommend = New System.Windows.Forms.TabControl()
        Me.tpData = New System.Windows.Forms.TabPage()
        Me.dgvStep5 = New System.Windows.Forms.DataGridView()
        Me.dgvCSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dgvCSuggest = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCRigidity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCPattern = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tpManual = New System.Windows.Forms.TabPage()
        Me.dgvManual = New System.Windows.Forms.DataGridView()
        Me.dgvCResponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblManual = New System.Windows.Forms.Label()
        Me.cobManual_Index = New System.Windows.Forms.ComboBox()
        Me.cobManual_Ext = New System.Windows.Forms.ComboBox()
        Me.dgvManual_Legend = New System.Windows.Forms.DataGridView()
        Me.tpSetting = New System.Windows.Forms.TabPage()
        Me.lblIndex = New System.Windows.Forms.Label()
        Me.lblExt = New System.Windows.Forms.Label()
        Me.lblSort = New System.Windows.Forms.Label()
        Me.lblLimit = New System.Windows.Forms.Label()
        Me.tlpCondition = New System.Windows.Forms.TableLayoutPanel()
        Me.cobIndex1 = New System.Windows.Forms.ComboBox()
        Me.pnlIndex1 = New System.Windows.Forms.Panel()
        Me.cobExt1 = New System.Windows.Forms.ComboBox()
        Me.cobSort1 = New System.Windows.Forms.ComboBox()
        Me.nudLimVal1 = New System.Windows.Forms.NumericUpDown()
        Me.cobLimCond1 = New System.Windows.Forms.ComboBox()
        Me.cobIndex2 = New System.Windows.Forms.ComboBox()
        Me.pnlIndex2 = New System.Windows.Forms.Panel()
        Me.cobExt2 = New System.Windows.Forms.ComboBox()
        Me.cobSort2 = New System.Windows.Forms.ComboBox()
        Me.nudLimVal2 = New System.Windows.Forms.NumericUpDown()
        Me.cobLimCond2 = New System.Windows.Forms.ComboBox()
        Me.cobIndex3 = New System.Windows.Forms.ComboBox()
        Me.pnlIndex3 = New System.Windows.Forms.Panel()
        Me.cobExt3 = New System.Windows.Forms.ComboBox()
        Me.cobSort3 = New System.Windows.Forms.ComboBox()
        Me.nudLimVal3 = New System.Windows.Forms.NumericUpDown()
        Me.cobLimCond3 = New System.Windows.Forms.ComboBox()
        Me.cobIndex4 = New System.Windows.Forms.ComboBox()
        Me.pnlIndex4 = New System.Windows.Forms.Panel()
        Me.cobExt4 = New System.Windows.Forms.ComboBox()
        Me.cobSort4 = New System.Windows.Forms.ComboBox()
        Me.nudLimVal4 = New System.Windows.Forms.NumericUpDown()
        Me.cobLimCond4 = New System.Windows.Forms.ComboBox()
        Me.txtTrial = New System.Windows.Forms.TextBox()
        Me.nud_Over = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Over = New System.Windows.Forms.Label()
        Me.nud_Time = New System.Windows.Forms.NumericUpDown()
        Me.lbl_Time = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFitGainSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.Read = New System.Windows.Forms.ToolStripButton()
        Me.Send = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.EEP = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel9 = New System.Windows.Forms.ToolStripLabel()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.grbRecommend.SuspendLayout()
        Me.tabRecommend.SuspendLayout()
        Me.tpData.SuspendLayout()
        CType(Me.dgvStep5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpManual.SuspendLayout()
        CType(Me.dgvManual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvManual_Legend, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpSetting.SuspendLayout()
        Me.tlpCondition.SuspendLayout()
        Me.pnlIndex1.SuspendLayout()
        CType(Me.nudLimVal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndex2.SuspendLayout()
        CType(Me.nudLimVal2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndex3.SuspendLayout()
        CType(Me.nudLimVal3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlIndex4.SuspendLayout()
        CType(Me.nudLimVal4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_Over, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud_Time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbRecommend
        '
        resources.ApplyResources(Me.grbRecommend, "grbRecommend")
        Me.grbRecommend.Controls.Add(Me.tabRecommend)
        Me.grbRecommend.Controls.Add(Me.txtTrial)
        Me.grbRecommend.Controls.Add(Me.nud_Over)
        Me.grbRecommend.Controls.Add(Me.lbl_Over)
        Me.grbRecommend.Controls.Add(Me.nud_Time)
        Me.grbRecommend.Controls.Add(Me.lbl_Time)
        Me.grbRecommend.Name = "grbRecommend"
        Me.HelpProvider1.SetShowHelp(Me.grbRecommend, CType(resources.GetObject("grbRecommend.ShowHelp"), Boolean))
        Me.grbRecommend.TabStop = False
        '
        'tabRecommend
        '
        resources.ApplyResources(Me.tabRecommend, "tabRecommend")
        Me.tabRecommend.Controls.Add(Me.tpData)
        Me.tabRecommend.Controls.Add(Me.tpManual)
        Me.tabRecommend.Controls.Add(Me.tpSetting)
        Me.tabRecommend.Name = "tabRecommend"
        Me.tabRecommend.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tabRecommend, CType(resources.GetObject("tabRecommend.ShowHelp"), Boolean))
        '
        'tpData
        '
        Me.tpData.Controls.Add(Me.dgvStep5)
        resources.ApplyResources(Me.tpData, "tpData")
        Me.tpData.Name = "tpData"
        Me.HelpProvider1.SetShowHelp(Me.tpData, CType(resources.GetObject("tpData.ShowHelp"), Boolean))
        Me.tpData.UseVisualStyleBackColor = True
        '
        'dgvStep5
        '
        Me.dgvStep5.AllowUserToAddRows = False
        Me.dgvStep5.AllowUserToDeleteRows = False
        Me.dgvStep5.AllowUserToResizeColumns = False
        Me.dgvStep5.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep5, "dgvStep5")
        Me.dgvStep5.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep5.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCSelect, Me.dgvCSuggest, Me.dgvCRigidity, Me.dgvCMode, Me.dgvCPattern, Me.dgvCIndex1, Me.dgvCIndex2, Me.dgvCIndex3, Me.dgvCIndex4})
        Me.dgvStep5.MultiSelect = False
        Me.dgvStep5.Name = "dgvStep5"
        Me.dgvStep5.RowHeadersVisible = False
        Me.dgvStep5.RowTemplate.Height = 21
        Me.dgvStep5.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvStep5, CType(resources.GetObject("dgvStep5.ShowHelp"), Boolean))
        Me.dgvStep5.StandardTab = True
        Me.dgvStep5.TabStop = False
        '
        'dgvCSelect
        '
        Me.dgvCSelect.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCSelect, "dgvCSelect")
        Me.dgvCSelect.Name = "dgvCSelect"
        '
        'dgvCSuggest
        '
        Me.dgvCSuggest.FillWeight = 180.0!
        resources.ApplyResources(Me.dgvCSuggest, "dgvCSuggest")
        Me.dgvCSuggest.Name = "dgvCSuggest"
        Me.dgvCSuggest.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCRigidity
        '
        Me.dgvCRigidity.FillWeight = 63.0!
        resources.ApplyResources(Me.dgvCRigidity, "dgvCRigidity")
        Me.dgvCRigidity.Name = "dgvCRigidity"
        Me.dgvCRigidity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMode
        '
        Me.dgvCMode.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCMode, "dgvCMode")
        Me.dgvCMode.Name = "dgvCMode"
        Me.dgvCMode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCPattern
        '
        Me.dgvCPattern.FillWeight = 110.0!
        resources.ApplyResources(Me.dgvCPattern, "dgvCPattern")
        Me.dgvCPattern.Name = "dgvCPattern"
        Me.dgvCPattern.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex1
        '
        Me.dgvCIndex1.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex1, "dgvCIndex1")
        Me.dgvCIndex1.Name = "dgvCIndex1"
        Me.dgvCIndex1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex2
        '
        Me.dgvCIndex2.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex2, "dgvCIndex2")
        Me.dgvCIndex2.Name = "dgvCIndex2"
        Me.dgvCIndex2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex3
        '
        Me.dgvCIndex3.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex3, "dgvCIndex3")
        Me.dgvCIndex3.Name = "dgvCIndex3"
        Me.dgvCIndex3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex4
        '
        Me.dgvCIndex4.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex4, "dgvCIndex4")
        Me.dgvCIndex4.Name = "dgvCIndex4"
        Me.dgvCIndex4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tpManual
        '
        Me.tpManual.Controls.Add(Me.dgvManual)
        Me.tpManual.Controls.Add(Me.lblManual)
        Me.tpManual.Controls.Add(Me.cobManual_Index)
        Me.tpManual.Controls.Add(Me.cobManual_Ext)
        Me.tpManual.Controls.Add(Me.dgvManual_Legend)
        resources.ApplyResources(Me.tpManual, "tpManual")
        Me.tpManual.Name = "tpManual"
        Me.HelpProvider1.SetShowHelp(Me.tpManual, CType(resources.GetObject("tpManual.ShowHelp"), Boolean))
        Me.tpManual.UseVisualStyleBackColor = True
        '
        'dgvManual
        '
        Me.dgvManual.AllowUserToAddRows = False
        Me.dgvManual.AllowUserToDeleteRows = False
        Me.dgvManual.AllowUserToResizeColumns = False
        Me.dgvManual.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvManual, "dgvManual")
        Me.dgvManual.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvManual.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvManual.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvManual.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCResponse})
        Me.dgvManual.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvManual.Name = "dgvManual"
        Me.dgvManual.ReadOnly = True
        Me.dgvManual.RowHeadersVisible = False
        Me.dgvManual.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvManual.RowTemplate.Height = 21
        Me.dgvManual.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvManual, CType(resources.GetObject("dgvManual.ShowHelp"), Boolean))
        '
        'dgvCResponse
        '
        resources.ApplyResources(Me.dgvCResponse, "dgvCResponse")
        Me.dgvCResponse.Name = "dgvCResponse"
        Me.dgvCResponse.ReadOnly = True
        '
        'lblManual
        '
        resources.ApplyResources(Me.lblManual, "lblManual")
        Me.lblManual.Name = "lblManual"
        Me.HelpProvider1.SetShowHelp(Me.lblManual, CType(resources.GetObject("lblManual.ShowHelp"), Boolean))
        '
        'cobManual_Index
        '
        Me.cobManual_Index.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobManual_Index.FormattingEnabled = True
        resources.ApplyResources(Me.cobManual_Index, "cobManual_Index")
        Me.cobManual_Index.Name = "cobManual_Index"
        Me.HelpProvider1.SetShowHelp(Me.cobManual_Index, CType(resources.GetObject("cobManual_Index.ShowHelp"), Boolean))
        '
        'cobManual_Ext
        '
        Me.cobManual_Ext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobManual_Ext.FormattingEnabled = True
        resources.ApplyResources(Me.cobManual_Ext, "cobManual_Ext")
        Me.cobManual_Ext.Name = "cobManual_Ext"
        Me.HelpProvider1.SetShowHelp(Me.cobManual_Ext, CType(resources.GetObject("cobManual_Ext.ShowHelp"), Boolean))
        '
        'dgvManual_Legend
        '
        Me.dgvManual_Legend.AllowUserToAddRows = False
        Me.dgvManual_Legend.AllowUserToDeleteRows = False
        Me.dgvManual_Legend.AllowUserToResizeColumns = False
        Me.dgvManual_Legend.AllowUserToResizeRows = False
        Me.dgvManual_Legend.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvManual_Legend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvManual_Legend.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgvManual_Legend.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvManual_Legend.ColumnHeadersVisible = False
        Me.dgvManual_Legend.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dgvManual_Legend, "dgvManual_Legend")
        Me.dgvManual_Legend.Name = "dgvManual_Legend"
        Me.dgvManual_Legend.ReadOnly = True
        Me.dgvManual_Legend.RowHeadersVisible = False
        Me.dgvManual_Legend.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvManual_Legend.RowTemplate.Height = 21
        Me.dgvManual_Legend.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvManual_Legend, CType(resources.GetObject("dgvManual_Legend.ShowHelp"), Boolean))
        Me.dgvManual_Legend.StandardTab = True
        '
        'tpSetting
        '
        Me.tpSetting.Controls.Add(Me.lblIndex)
        Me.tpSetting.Controls.Add(Me.lblExt)
        Me.tpSetting.Controls.Add(Me.lblSort)
        Me.tpSetting.Controls.Add(Me.lblLimit)
        Me.tpSetting.Controls.Add(Me.tlpCondition)
        resources.ApplyResources(Me.tpSetting, "tpSetting")
        Me.tpSetting.Name = "tpSetting"
        Me.HelpProvider1.SetShowHelp(Me.tpSetting, CType(resources.GetObject("tpSetting.ShowHelp"), Boolean))
        Me.tpSetting.UseVisualStyleBackColor = True
        '
        'lblIndex
        '
        resources.ApplyResources(Me.lblIndex, "lblIndex")
        Me.lblIndex.Name = "lblIndex"
        Me.HelpProvider1.SetShowHelp(Me.lblIndex, CType(resources.GetObject("lblIndex.ShowHelp"), Boolean))
        '
        'lblExt
        '
        resources.ApplyResources(Me.lblExt, "lblExt")
        Me.lblExt.Name = "lblExt"
        Me.HelpProvider1.SetShowHelp(Me.lblExt, CType(resources.GetObject("lblExt.ShowHelp"), Boolean))
        '
        'lblSort
        '
        resources.ApplyResources(Me.lblSort, "lblSort")
        Me.lblSort.Name = "lblSort"
        Me.HelpProvider1.SetShowHelp(Me.lblSort, CType(resources.GetObject("lblSort.ShowHelp"), Boolean))
        '
        'lblLimit
        '
        resources.ApplyResources(Me.lblLimit, "lblLimit")
        Me.lblLimit.Name = "lblLimit"
        Me.HelpProvider1.SetShowHelp(Me.lblLimit, CType(resources.GetObject("lblLimit.ShowHelp"), Boolean))
        '
        'tlpCondition
        '
        resources.ApplyResources(Me.tlpCondition, "tlpCondition")
        Me.tlpCondition.Controls.Add(Me.cobIndex1, 0, 0)
        Me.tlpCondition.Controls.Add(Me.pnlIndex1, 0, 1)
        Me.tlpCondition.Controls.Add(Me.cobIndex2, 1, 0)
        Me.tlpCondition.Controls.Add(Me.pnlIndex2, 1, 1)
        Me.tlpCondition.Controls.Add(Me.cobIndex3, 2, 0)
        Me.tlpCondition.Controls.Add(Me.pnlIndex3, 2, 1)
        Me.tlpCondition.Controls.Add(Me.cobIndex4, 3, 0)
        Me.tlpCondition.Controls.Add(Me.pnlIndex4, 3, 1)
        Me.tlpCondition.Name = "tlpCondition"
        Me.HelpProvider1.SetShowHelp(Me.tlpCondition, CType(resources.GetObject("tlpCondition.ShowHelp"), Boolean))
        '
        'cobIndex1
        '
        resources.ApplyResources(Me.cobIndex1, "cobIndex1")
        Me.cobIndex1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobIndex1.FormattingEnabled = True
        Me.cobIndex1.Name = "cobIndex1"
        Me.HelpProvider1.SetShowHelp(Me.cobIndex1, CType(resources.GetObject("cobIndex1.ShowHelp"), Boolean))
        '
        'pnlIndex1
        '
        Me.pnlIndex1.Controls.Add(Me.cobExt1)
        Me.pnlIndex1.Controls.Add(Me.cobSort1)
        Me.pnlIndex1.Controls.Add(Me.nudLimVal1)
        Me.pnlIndex1.Controls.Add(Me.cobLimCond1)
        resources.ApplyResources(Me.pnlIndex1, "pnlIndex1")
        Me.pnlIndex1.Name = "pnlIndex1"
        Me.HelpProvider1.SetShowHelp(Me.pnlIndex1, CType(resources.GetObject("pnlIndex1.ShowHelp"), Boolean))
        '
        'cobExt1
        '
        resources.ApplyResources(Me.cobExt1, "cobExt1")
        Me.cobExt1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobExt1.FormattingEnabled = True
        Me.cobExt1.Name = "cobExt1"
        Me.HelpProvider1.SetShowHelp(Me.cobExt1, CType(resources.GetObject("cobExt1.ShowHelp"), Boolean))
        '
        'cobSort1
        '
        resources.ApplyResources(Me.cobSort1, "cobSort1")
        Me.cobSort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobSort1.FormattingEnabled = True
        Me.cobSort1.Name = "cobSort1"
        Me.HelpProvider1.SetShowHelp(Me.cobSort1, CType(resources.GetObject("cobSort1.ShowHelp"), Boolean))
        '
        'nudLimVal1
        '
        resources.ApplyResources(Me.nudLimVal1, "nudLimVal1")
        Me.nudLimVal1.Name = "nudLimVal1"
        Me.HelpProvider1.SetShowHelp(Me.nudLimVal1, CType(resources.GetObject("nudLimVal1.ShowHelp"), Boolean))
        '
        'cobLimCond1
        '
        resources.ApplyResources(Me.cobLimCond1, "cobLimCond1")
        Me.cobLimCond1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobLimCond1.FormattingEnabled = True
        Me.cobLimCond1.Name = "cobLimCond1"
        Me.HelpProvider1.SetShowHelp(Me.cobLimCond1, CType(resources.GetObject("cobLimCond1.ShowHelp"), Boolean))
        '
        'cobIndex2
        '
        resources.ApplyResources(Me.cobIndex2, "cobIndex2")
        Me.cobIndex2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobIndex2.FormattingEnabled = True
        Me.cobIndex2.Name = "cobIndex2"
        Me.HelpProvider1.SetShowHelp(Me.cobIndex2, CType(resources.GetObject("cobIndex2.ShowHelp"), Boolean))
        '
        'pnlIndex2
        '
        Me.pnlIndex2.Controls.Add(Me.cobExt2)
        Me.pnlIndex2.Controls.Add(Me.cobSort2)
        Me.pnlIndex2.Controls.Add(Me.nudLimVal2)
        Me.pnlIndex2.Controls.Add(Me.cobLimCond2)
        resources.ApplyResources(Me.pnlIndex2, "pnlIndex2")
        Me.pnlIndex2.Name = "pnlIndex2"
        Me.HelpProvider1.SetShowHelp(Me.pnlIndex2, CType(resources.GetObject("pnlIndex2.ShowHelp"), Boolean))
        '
        'cobExt2
        '
        resources.ApplyResources(Me.cobExt2, "cobExt2")
        Me.cobExt2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobExt2.FormattingEnabled = True
        Me.cobExt2.Name = "cobExt2"
        Me.HelpProvider1.SetShowHelp(Me.cobExt2, CType(resources.GetObject("cobExt2.ShowHelp"), Boolean))
        '
        'cobSort2
        '
        resources.ApplyResources(Me.cobSort2, "cobSort2")
        Me.cobSort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobSort2.FormattingEnabled = True
        Me.cobSort2.Name = "cobSort2"
        Me.HelpProvider1.SetShowHelp(Me.cobSort2, CType(resources.GetObject("cobSort2.ShowHelp"), Boolean))
        '
        'nudLimVal2
        '
        resources.ApplyResources(Me.nudLimVal2, "nudLimVal2")
        Me.nudLimVal2.Name = "nudLimVal2"
        Me.HelpProvider1.SetShowHelp(Me.nudLimVal2, CType(resources.GetObject("nudLimVal2.ShowHelp"), Boolean))
        '
        'cobLimCond2
        '
        resources.ApplyResources(Me.cobLimCond2, "cobLimCond2")
        Me.cobLimCond2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobLimCond2.FormattingEnabled = True
        Me.cobLimCond2.Name = "cobLimCond2"
        Me.HelpProvider1.SetShowHelp(Me.cobLimCond2, CType(resources.GetObject("cobLimCond2.ShowHelp"), Boolean))
        '
        'cobIndex3
        '
        resources.ApplyResources(Me.cobIndex3, "cobIndex3")
        Me.cobIndex3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobIndex3.FormattingEnabled = True
        Me.cobIndex3.Name = "cobIndex3"
        Me.HelpProvider1.SetShowHelp(Me.cobIndex3, CType(resources.GetObject("cobIndex3.ShowHelp"), Boolean))
        '
        'pnlIndex3
        '
        Me.pnlIndex3.Controls.Add(Me.cobExt3)
        Me.pnlIndex3.Controls.Add(Me.cobSort3)
        Me.pnlIndex3.Controls.Add(Me.nudLimVal3)
        Me.pnlIndex3.Controls.Add(Me.cobLimCond3)
        resources.ApplyResources(Me.pnlIndex3, "pnlIndex3")
        Me.pnlIndex3.Name = "pnlIndex3"
        Me.HelpProvider1.SetShowHelp(Me.pnlIndex3, CType(resources.GetObject("pnlIndex3.ShowHelp"), Boolean))
        '
        'cobExt3
        '
        resources.ApplyResources(Me.cobExt3, "cobExt3")
        Me.cobExt3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobExt3.FormattingEnabled = True
        Me.cobExt3.Name = "cobExt3"
        Me.HelpProvider1.SetShowHelp(Me.cobExt3, CType(resources.GetObject("cobExt3.ShowHelp"), Boolean))
        '
        'cobSort3
        '
        resources.ApplyResources(Me.cobSort3, "cobSort3")
        Me.cobSort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobSort3.FormattingEnabled = True
        Me.cobSort3.Name = "cobSort3"
        Me.HelpProvider1.SetShowHelp(Me.cobSort3, CType(resources.GetObject("cobSort3.ShowHelp"), Boolean))
        '
        'nudLimVal3
        '
        resources.ApplyResources(Me.nudLimVal3, "nudLimVal3")
        Me.nudLimVal3.Name = "nudLimVal3"
        Me.HelpProvider1.SetShowHelp(Me.nudLimVal3, CType(resources.GetObject("nudLimVal3.ShowHelp"), Boolean))
        '
        'cobLimCond3
        '
        resources.ApplyResources(Me.cobLimCond3, "cobLimCond3")
        Me.cobLimCond3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobLimCond3.FormattingEnabled = True
        Me.cobLimCond3.Name = "cobLimCond3"
        Me.HelpProvider1.SetShowHelp(Me.cobLimCond3, CType(resources.GetObject("cobLimCond3.ShowHelp"), Boolean))
        '
        'cobIndex4
        '
        resources.ApplyResources(Me.cobIndex4, "cobIndex4")
        Me.cobIndex4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobIndex4.FormattingEnabled = True
        Me.cobIndex4.Name = "cobIndex4"
        Me.HelpProvider1.SetShowHelp(Me.cobIndex4, CType(resources.GetObject("cobIndex4.ShowHelp"), Boolean))
        '
        'pnlIndex4
        '
        Me.pnlIndex4.Controls.Add(Me.cobExt4)
        Me.pnlIndex4.Controls.Add(Me.cobSort4)
        Me.pnlIndex4.Controls.Add(Me.nudLimVal4)
        Me.pnlIndex4.Controls.Add(Me.cobLimCond4)
        resources.ApplyResources(Me.pnlIndex4, "pnlIndex4")
        Me.pnlIndex4.Name = "pnlIndex4"
        Me.HelpProvider1.SetShowHelp(Me.pnlIndex4, CType(resources.GetObject("pnlIndex4.ShowHelp"), Boolean))
        '
        'cobExt4
        '
        resources.ApplyResources(Me.cobExt4, "cobExt4")
        Me.cobExt4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobExt4.FormattingEnabled = True
        Me.cobExt4.Name = "cobExt4"
        Me.HelpProvider1.SetShowHelp(Me.cobExt4, CType(resources.GetObject("cobExt4.ShowHelp"), Boolean))
        '
        'cobSort4
        '
        resources.ApplyResources(Me.cobSort4, "cobSort4")
        Me.cobSort4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobSort4.FormattingEnabled = True
        Me.cobSort4.Name = "cobSort4"
        Me.HelpProvider1.SetShowHelp(Me.cobSort4, CType(resources.GetObject("cobSort4.ShowHelp"), Boolean))
        '
        'nudLimVal4
        '
        resources.ApplyResources(Me.nudLimVal4, "nudLimVal4")
        Me.nudLimVal4.Name = "nudLimVal4"
        Me.HelpProvider1.SetShowHelp(Me.nudLimVal4, CType(resources.GetObject("nudLimVal4.ShowHelp"), Boolean))
        '
        'cobLimCond4
        '
        resources.ApplyResources(Me.cobLimCond4, "cobLimCond4")
        Me.cobLimCond4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobLimCond4.FormattingEnabled = True
        Me.cobLimCond4.Name = "cobLimCond4"
        Me.HelpProvider1.SetShowHelp(Me.cobLimCond4, CType(resources.GetObject("cobLimCond4.ShowHelp"), Boolean))
        '
        'txtTrial
        '
        Me.txtTrial.AcceptsReturn = True
        resources.ApplyResources(Me.txtTrial, "txtTrial")
        Me.txtTrial.Name = "txtTrial"
        Me.txtTrial.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtTrial, CType(resources.GetObject("txtTrial.ShowHelp"), Boolean))
        '
        'nud_Over
        '
        resources.ApplyResources(Me.nud_Over, "nud_Over")
        Me.nud_Over.Name = "nud_Over"
        Me.HelpProvider1.SetShowHelp(Me.nud_Over, CType(resources.GetObject("nud_Over.ShowHelp"), Boolean))
        '
        'lbl_Over
        '
        resources.ApplyResources(Me.lbl_Over, "lbl_Over")
        Me.lbl_Over.Name = "lbl_Over"
        Me.HelpProvider1.SetShowHelp(Me.lbl_Over, CType(resources.GetObject("lbl_Over.ShowHelp"), Boolean))
        '
        'nud_Time
        '
        resources.ApplyResources(Me.nud_Time, "nud_Time")
        Me.nud_Time.Name = "nud_Time"
        Me.HelpProvider1.SetShowHelp(Me.nud_Time, CType(resources.GetObject("nud_Time.ShowHelp"), Boolean))
        '
        'lbl_Time
        '
        resources.ApplyResources(Me.lbl_Time, "lbl_Time")
        Me.lbl_Time.Name = "lbl_Time"
        Me.HelpProvider1.SetShowHelp(Me.lbl_Time, CType(resources.GetObject("lbl_Time.ShowHelp"), Boolean))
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
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuYomiDashi, Me.MnuTenSou, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuYomiDashi
        '
        Me.MnuYomiDashi.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuYomiDashi.MergeIndex = 0
        Me.MnuYomiDashi.Name = "MnuYomiDashi"
        resources.ApplyResources(Me.MnuYomiDashi, "MnuYomiDashi")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFitGainSouShin, Me.MnuEepromKakiKomi})
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 1
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MnuFitGainSouShin
        '
        Me.MnuFitGainSouShin.Name = "MnuFitGainSouShin"
        resources.ApplyResources(Me.MnuFitGainSouShin, "MnuFitGainSouShin")
        '
        'MnuEepromKakiKomi
        '
        Me.MnuEepromKakiKomi.Name = "MnuEepromKakiKomi"
        resources.ApplyResources(Me.MnuEepromKakiKomi, "MnuEepromKakiKomi")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 3
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Read, Me.Send, Me.ToolStripLabel2, Me.EEP, Me.ToolStripLabel4, Me.tbExit, Me.ToolStripSeparator2, Me.ScreenCap, Me.ToolStripLabel9})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
        '
        'Read
        '
        resources.ApplyResources(Me.Read, "Read")
        Me.Read.Name = "Read"
        '
        'Send
        '
        resources.ApplyResources(Me.Send, "Send")
        Me.Send.Name = "Send"
        '
        'ToolStripLabel2
        '
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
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
        'ToolStripLabel9
        '
        resources.ApplyResources(Me.ToolStripLabel9, "ToolStripLabel9")
        Me.ToolStripLabel9.Name = "ToolStripLabel9"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "USREEP.ICO")
        Me.ImageList1.Images.SetKeyName(4, "Camera.ICO")
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmFitGain2Result
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.grbRecommend)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmFitGain2Result"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.grbRecommend.ResumeLayout(False)
        Me.grbRecommend.PerformLayout()
        Me.tabRecommend.ResumeLayout(False)
        Me.tpData.ResumeLayout(False)
        CType(Me.dgvStep5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpManual.ResumeLayout(False)
        CType(Me.dgvManual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvManual_Legend, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpSetting.ResumeLayout(False)
        Me.tlpCondition.ResumeLayout(False)
        Me.pnlIndex1.ResumeLayout(False)
        CType(Me.nudLimVal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndex2.ResumeLayout(False)
        CType(Me.nudLimVal2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndex3.ResumeLayout(False)
        CType(Me.nudLimVal3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlIndex4.ResumeLayout(False)
        CType(Me.nudLimVal4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_Over, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud_Time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
