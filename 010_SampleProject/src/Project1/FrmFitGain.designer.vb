Namespace Project1
Partial Class FrmFitGain
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BtnStep4_Send = New System.Windows.Forms.Button()
        Me.BtnStep4_Save = New System.Windows.Forms.Button()
        Me.BtnStep4_EEP = New System.Windows.Forms.Button()
        Me.cbxStep1_INP = New System.Windows.Forms.CheckBox()
        Me.cbxStep1_Over = New System.Windows.Forms.CheckBox()
        Me.btnStep1_Other = New System.Windows.Forms.Button()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.dgvStep4 = New System.Windows.Forms.DataGridView()
        Me.dgvCSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dgvCRank = New System.Windows.Forms.DataGridViewImageColumn()
        Me.dgvCRigidity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.lblStep4_Index = New System.Windows.Forms.Label()
        Me.lblStep4_Ext = New System.Windows.Forms.Label()
        Me.lblStep4_Sort = New System.Windows.Forms.Label()
        Me.lblStep4_Limit = New System.Windows.Forms.Label()
        Me.tlpStep4_Condition = New System.Windows.Forms.TableLayoutPanel()
        Me.cobStep4_Index1 = New System.Windows.Forms.ComboBox()
        Me.PnlStep4_Index1 = New System.Windows.Forms.Panel()
        Me.cobStep4_Ext1 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Sort1 = New System.Windows.Forms.ComboBox()
        Me.nudStep4_LimVal1 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep4_LimCond1 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Index2 = New System.Windows.Forms.ComboBox()
        Me.PnlStep4_Index2 = New System.Windows.Forms.Panel()
        Me.cobStep4_Ext2 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Sort2 = New System.Windows.Forms.ComboBox()
        Me.nudStep4_LimVal2 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep4_LimCond2 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Index3 = New System.Windows.Forms.ComboBox()
        Me.PnlStep4_Index3 = New System.Windows.Forms.Panel()
        Me.cobStep4_Ext3 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Sort3 = New System.Windows.Forms.ComboBox()
        Me.nudStep4_LimVal3 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep4_LimCond3 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Index4 = New System.Windows.Forms.ComboBox()
        Me.PnlStep4_Index4 = New System.Windows.Forms.Panel()
        Me.cobStep4_Ext4 = New System.Windows.Forms.ComboBox()
        Me.cobStep4_Sort4 = New System.Windows.Forms.ComboBox()
        Me.nudStep4_LimVal4 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep4_LimCond4 = New System.Windows.Forms.ComboBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFitGainPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblFlow1 = New System.Windows.Forms.Label()
        Me.PicArrow1 = New System.Windows.Forms.PictureBox()
        Me.lblFlow2 = New System.Windows.Forms.Label()
        Me.PicArrow2 = New System.Windows.Forms.PictureBox()
        Me.lblFlow3 = New System.Windows.Forms.Label()
        Me.PicArrow3 = New System.Windows.Forms.PictureBox()
        Me.lblFlow4 = New System.Windows.Forms.Label()
        Me.dgvFitGainMap = New System.Windows.Forms.DataGridView()
        Me.BtnStepBack = New System.Windows.Forms.Button()
        Me.BtnStepNext = New System.Windows.Forms.Button()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.lblStep1_INP = New System.Windows.Forms.Label()
        Me.nudStep1_INP = New System.Windows.Forms.NumericUpDown()
        Me.lblStep1_Time = New System.Windows.Forms.Label()
        Me.nudStep1_Time = New System.Windows.Forms.NumericUpDown()
        Me.gbxStep1 = New System.Windows.Forms.GroupBox()
        Me.lblStep1_Count = New System.Windows.Forms.Label()
        Me.nudStep1_Count = New System.Windows.Forms.NumericUpDown()
        Me.pnlStep1_Info = New System.Windows.Forms.Panel()
        Me.lblStep1_Info = New System.Windows.Forms.Label()
        Me.lblStep1_Info_Pos = New System.Windows.Forms.Label()
        Me.lblStep1_Info_Spe = New System.Windows.Forms.Label()
        Me.lblStep1_Info_INP = New System.Windows.Forms.Label()
        Me.lblStep1_Info_Time = New System.Windows.Forms.Label()
        Me.PicStep1_Info = New System.Windows.Forms.PictureBox()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.lblStep2_StaLbl = New System.Windows.Forms.Label()
        Me.lblStep2_Sta = New System.Windows.Forms.Label()
        Me.lblStep2_MaxLbl = New System.Windows.Forms.Label()
        Me.lblStep2_Max = New System.Windows.Forms.Label()
        Me.lblStep2_AvgLbl = New System.Windows.Forms.Label()
        Me.lblStep2_Avg = New System.Windows.Forms.Label()
        Me.lblStep2_MinLbl = New System.Windows.Forms.Label()
        Me.lblStep2_Min = New System.Windows.Forms.Label()
        Me.dgvStep2 = New System.Windows.Forms.DataGridView()
        Me.dgvCDummy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCState = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCContent = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlStep3 = New System.Windows.Forms.Panel()
        Me.CmdFitGain = New System.Windows.Forms.CheckBox()
        Me.CmdRetry = New System.Windows.Forms.CheckBox()
        Me.CmdRetryAll = New System.Windows.Forms.CheckBox()
        Me.cobStep3_AxisY = New System.Windows.Forms.ComboBox()
        Me.tlpChart = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlStep4 = New System.Windows.Forms.Panel()
        Me.lblStep4_Condition = New System.Windows.Forms.Label()
        Me.cobStep4_Condition = New System.Windows.Forms.ComboBox()
        Me.Tabstrip2 = New System.Windows.Forms.TabControl()
        Me.nudStep_Time = New System.Windows.Forms.NumericUpDown()
        Me.lblStep_Time = New System.Windows.Forms.Label()
        Me.CmsMdChart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmnMdUnZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnMdUnAllZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmsRgChart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmnRgUnZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnRgUnAllZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.PicArrow0 = New System.Windows.Forms.PictureBox()
        Me.PicArrow4 = New System.Windows.Forms.PictureBox()
        Me.tlpFlow = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlFitGain = New System.Windows.Forms.Panel()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TabPage5.SuspendLayout()
        CType(Me.dgvStep4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        Me.tlpStep4_Condition.SuspendLayout()
        Me.PnlStep4_Index1.SuspendLayout()
        CType(Me.nudStep4_LimVal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlStep4_Index2.SuspendLayout()
        CType(Me.nudStep4_LimVal2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlStep4_Index3.SuspendLayout()
        CType(Me.nudStep4_LimVal3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlStep4_Index4.SuspendLayout()
        CType(Me.nudStep4_LimVal4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvFitGainMap, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep1.SuspendLayout()
        CType(Me.nudStep1_INP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep1_Time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxStep1.SuspendLayout()
        CType(Me.nudStep1_Count, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep1_Info.SuspendLayout()
        CType(Me.PicStep1_Info, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep2.SuspendLayout()
        CType(Me.dgvStep2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep3.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.Tabstrip2.SuspendLayout()
        CType(Me.nudStep_Time, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CmsMdChart.SuspendLayout()
        Me.CmsRgChart.SuspendLayout()
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpFlow.SuspendLayout()
        Me.pnlFitGain.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnStep4_Send
        '
        resources.ApplyResources(Me.BtnStep4_Send, "BtnStep4_Send")
        Me.BtnStep4_Send.Name = "BtnStep4_Send"
        Me.HelpProvider1.SetShowHelp(Me.BtnStep4_Send, CType(resources.GetObject("BtnStep4_Send.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.BtnStep4_Send, resources.GetString("BtnStep4_Send.ToolTip"))
        Me.BtnStep4_Send.UseVisualStyleBackColor = True
        '
        'BtnStep4_Save
        '
        resources.ApplyResources(Me.BtnStep4_Save, "BtnStep4_Save")
        Me.BtnStep4_Save.Name = "BtnStep4_Save"
        Me.HelpProvider1.SetShowHelp(Me.BtnStep4_Save, CType(resources.GetObject("BtnStep4_Save.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.BtnStep4_Save, resources.GetString("BtnStep4_Save.ToolTip"))
        Me.BtnStep4_Save.UseVisualStyleBackColor = True
        '
        'BtnStep4_EEP
        '
        resources.ApplyResources(Me.BtnStep4_EEP, "BtnStep4_EEP")
        Me.BtnStep4_EEP.Name = "BtnStep4_EEP"
        Me.HelpProvider1.SetShowHelp(Me.BtnStep4_EEP, CType(resources.GetObject("BtnStep4_EEP.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.BtnStep4_EEP, resources.GetString("BtnStep4_EEP.ToolTip"))
        Me.BtnStep4_EEP.UseVisualStyleBackColor = True
        '
        'cbxStep1_INP
        '
        resources.ApplyResources(Me.cbxStep1_INP, "cbxStep1_INP")
        Me.cbxStep1_INP.Name = "cbxStep1_INP"
        Me.HelpProvider1.SetShowHelp(Me.cbxStep1_INP, CType(resources.GetObject("cbxStep1_INP.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxStep1_INP, resources.GetString("cbxStep1_INP.ToolTip"))
        Me.cbxStep1_INP.UseVisualStyleBackColor = True
        '
        'cbxStep1_Over
        '
        resources.ApplyResources(Me.cbxStep1_Over, "cbxStep1_Over")
        Me.cbxStep1_Over.Name = "cbxStep1_Over"
        Me.HelpProvider1.SetShowHelp(Me.cbxStep1_Over, CType(resources.GetObject("cbxStep1_Over.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxStep1_Over, resources.GetString("cbxStep1_Over.ToolTip"))
        Me.cbxStep1_Over.UseVisualStyleBackColor = True
        '
        'btnStep1_Other
        '
        resources.ApplyResources(Me.btnStep1_Other, "btnStep1_Other")
        Me.btnStep1_Other.Name = "btnStep1_Other"
        Me.HelpProvider1.SetShowHelp(Me.btnStep1_Other, CType(resources.GetObject("btnStep1_Other.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep1_Other, resources.GetString("btnStep1_Other.ToolTip"))
        Me.btnStep1_Other.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.dgvStep4)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, CType(resources.GetObject("TabPage5.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TabPage5, resources.GetString("TabPage5.ToolTip"))
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'dgvStep4
        '
        Me.dgvStep4.AllowUserToAddRows = False
        Me.dgvStep4.AllowUserToDeleteRows = False
        Me.dgvStep4.AllowUserToResizeColumns = False
        Me.dgvStep4.AllowUserToResizeRows = False
        Me.dgvStep4.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep4.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep4.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep4.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCSelect, Me.dgvCRank, Me.dgvCRigidity, Me.dgvCMode, Me.dgvCIndex1, Me.dgvCIndex2, Me.dgvCIndex3, Me.dgvCIndex4})
        resources.ApplyResources(Me.dgvStep4, "dgvStep4")
        Me.dgvStep4.MultiSelect = False
        Me.dgvStep4.Name = "dgvStep4"
        Me.dgvStep4.RowHeadersVisible = False
        Me.dgvStep4.RowTemplate.Height = 21
        Me.dgvStep4.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvStep4, CType(resources.GetObject("dgvStep4.ShowHelp"), Boolean))
        Me.dgvStep4.StandardTab = True
        Me.dgvStep4.TabStop = False
        '
        'dgvCSelect
        '
        Me.dgvCSelect.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCSelect, "dgvCSelect")
        Me.dgvCSelect.Name = "dgvCSelect"
        '
        'dgvCRank
        '
        Me.dgvCRank.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCRank, "dgvCRank")
        Me.dgvCRank.Name = "dgvCRank"
        '
        'dgvCRigidity
        '
        Me.dgvCRigidity.FillWeight = 58.0!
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
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.lblStep4_Index)
        Me.TabPage6.Controls.Add(Me.lblStep4_Ext)
        Me.TabPage6.Controls.Add(Me.lblStep4_Sort)
        Me.TabPage6.Controls.Add(Me.lblStep4_Limit)
        Me.TabPage6.Controls.Add(Me.tlpStep4_Condition)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.HelpProvider1.SetShowHelp(Me.TabPage6, CType(resources.GetObject("TabPage6.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TabPage6, resources.GetString("TabPage6.ToolTip"))
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'lblStep4_Index
        '
        resources.ApplyResources(Me.lblStep4_Index, "lblStep4_Index")
        Me.lblStep4_Index.Name = "lblStep4_Index"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Index, CType(resources.GetObject("lblStep4_Index.ShowHelp"), Boolean))
        '
        'lblStep4_Ext
        '
        resources.ApplyResources(Me.lblStep4_Ext, "lblStep4_Ext")
        Me.lblStep4_Ext.Name = "lblStep4_Ext"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Ext, CType(resources.GetObject("lblStep4_Ext.ShowHelp"), Boolean))
        '
        'lblStep4_Sort
        '
        resources.ApplyResources(Me.lblStep4_Sort, "lblStep4_Sort")
        Me.lblStep4_Sort.Name = "lblStep4_Sort"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Sort, CType(resources.GetObject("lblStep4_Sort.ShowHelp"), Boolean))
        '
        'lblStep4_Limit
        '
        resources.ApplyResources(Me.lblStep4_Limit, "lblStep4_Limit")
        Me.lblStep4_Limit.Name = "lblStep4_Limit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Limit, CType(resources.GetObject("lblStep4_Limit.ShowHelp"), Boolean))
        '
        'tlpStep4_Condition
        '
        resources.ApplyResources(Me.tlpStep4_Condition, "tlpStep4_Condition")
        Me.tlpStep4_Condition.Controls.Add(Me.cobStep4_Index1, 0, 0)
        Me.tlpStep4_Condition.Controls.Add(Me.PnlStep4_Index1, 0, 1)
        Me.tlpStep4_Condition.Controls.Add(Me.cobStep4_Index2, 1, 0)
        Me.tlpStep4_Condition.Controls.Add(Me.PnlStep4_Index2, 1, 1)
        Me.tlpStep4_Condition.Controls.Add(Me.cobStep4_Index3, 2, 0)
        Me.tlpStep4_Condition.Controls.Add(Me.PnlStep4_Index3, 2, 1)
        Me.tlpStep4_Condition.Controls.Add(Me.cobStep4_Index4, 3, 0)
        Me.tlpStep4_Condition.Controls.Add(Me.PnlStep4_Index4, 3, 1)
        Me.tlpStep4_Condition.Name = "tlpStep4_Condition"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep4_Condition, CType(resources.GetObject("tlpStep4_Condition.ShowHelp"), Boolean))
        '
        'cobStep4_Index1
        '
        resources.ApplyResources(Me.cobStep4_Index1, "cobStep4_Index1")
        Me.cobStep4_Index1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Index1.FormattingEnabled = True
        Me.cobStep4_Index1.Name = "cobStep4_Index1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Index1, CType(resources.GetObject("cobStep4_Index1.ShowHelp"), Boolean))
        '
        'PnlStep4_Index1
        '
        Me.PnlStep4_Index1.Controls.Add(Me.cobStep4_Ext1)
        Me.PnlStep4_Index1.Controls.Add(Me.cobStep4_Sort1)
        Me.PnlStep4_Index1.Controls.Add(Me.nudStep4_LimVal1)
        Me.PnlStep4_Index1.Controls.Add(Me.cobStep4_LimCond1)
        resources.ApplyResources(Me.PnlStep4_Index1, "PnlStep4_Index1")
        Me.PnlStep4_Index1.Name = "PnlStep4_Index1"
        Me.HelpProvider1.SetShowHelp(Me.PnlStep4_Index1, CType(resources.GetObject("PnlStep4_Index1.ShowHelp"), Boolean))
        '
        'cobStep4_Ext1
        '
        resources.ApplyResources(Me.cobStep4_Ext1, "cobStep4_Ext1")
        Me.cobStep4_Ext1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Ext1.FormattingEnabled = True
        Me.cobStep4_Ext1.Name = "cobStep4_Ext1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Ext1, CType(resources.GetObject("cobStep4_Ext1.ShowHelp"), Boolean))
        '
        'cobStep4_Sort1
        '
        resources.ApplyResources(Me.cobStep4_Sort1, "cobStep4_Sort1")
        Me.cobStep4_Sort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Sort1.FormattingEnabled = True
        Me.cobStep4_Sort1.Name = "cobStep4_Sort1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Sort1, CType(resources.GetObject("cobStep4_Sort1.ShowHelp"), Boolean))
        '
        'nudStep4_LimVal1
        '
        resources.ApplyResources(Me.nudStep4_LimVal1, "nudStep4_LimVal1")
        Me.nudStep4_LimVal1.Name = "nudStep4_LimVal1"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_LimVal1, CType(resources.GetObject("nudStep4_LimVal1.ShowHelp"), Boolean))
        '
        'cobStep4_LimCond1
        '
        resources.ApplyResources(Me.cobStep4_LimCond1, "cobStep4_LimCond1")
        Me.cobStep4_LimCond1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_LimCond1.FormattingEnabled = True
        Me.cobStep4_LimCond1.Name = "cobStep4_LimCond1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_LimCond1, CType(resources.GetObject("cobStep4_LimCond1.ShowHelp"), Boolean))
        '
        'cobStep4_Index2
        '
        resources.ApplyResources(Me.cobStep4_Index2, "cobStep4_Index2")
        Me.cobStep4_Index2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Index2.FormattingEnabled = True
        Me.cobStep4_Index2.Name = "cobStep4_Index2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Index2, CType(resources.GetObject("cobStep4_Index2.ShowHelp"), Boolean))
        '
        'PnlStep4_Index2
        '
        Me.PnlStep4_Index2.Controls.Add(Me.cobStep4_Ext2)
        Me.PnlStep4_Index2.Controls.Add(Me.cobStep4_Sort2)
        Me.PnlStep4_Index2.Controls.Add(Me.nudStep4_LimVal2)
        Me.PnlStep4_Index2.Controls.Add(Me.cobStep4_LimCond2)
        resources.ApplyResources(Me.PnlStep4_Index2, "PnlStep4_Index2")
        Me.PnlStep4_Index2.Name = "PnlStep4_Index2"
        Me.HelpProvider1.SetShowHelp(Me.PnlStep4_Index2, CType(resources.GetObject("PnlStep4_Index2.ShowHelp"), Boolean))
        '
        'cobStep4_Ext2
        '
        resources.ApplyResources(Me.cobStep4_Ext2, "cobStep4_Ext2")
        Me.cobStep4_Ext2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Ext2.FormattingEnabled = True
        Me.cobStep4_Ext2.Name = "cobStep4_Ext2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Ext2, CType(resources.GetObject("cobStep4_Ext2.ShowHelp"), Boolean))
        '
        'cobStep4_Sort2
        '
        resources.ApplyResources(Me.cobStep4_Sort2, "cobStep4_Sort2")
        Me.cobStep4_Sort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Sort2.FormattingEnabled = True
        Me.cobStep4_Sort2.Name = "cobStep4_Sort2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Sort2, CType(resources.GetObject("cobStep4_Sort2.ShowHelp"), Boolean))
        '
        'nudStep4_LimVal2
        '
        resources.ApplyResources(Me.nudStep4_LimVal2, "nudStep4_LimVal2")
        Me.nudStep4_LimVal2.Name = "nudStep4_LimVal2"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_LimVal2, CType(resources.GetObject("nudStep4_LimVal2.ShowHelp"), Boolean))
        '
        'cobStep4_LimCond2
        '
        resources.ApplyResources(Me.cobStep4_LimCond2, "cobStep4_LimCond2")
        Me.cobStep4_LimCond2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_LimCond2.FormattingEnabled = True
        Me.cobStep4_LimCond2.Name = "cobStep4_LimCond2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_LimCond2, CType(resources.GetObject("cobStep4_LimCond2.ShowHelp"), Boolean))
        '
        'cobStep4_Index3
        '
        resources.ApplyResources(Me.cobStep4_Index3, "cobStep4_Index3")
        Me.cobStep4_Index3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Index3.FormattingEnabled = True
        Me.cobStep4_Index3.Name = "cobStep4_Index3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Index3, CType(resources.GetObject("cobStep4_Index3.ShowHelp"), Boolean))
        '
        'PnlStep4_Index3
        '
        Me.PnlStep4_Index3.Controls.Add(Me.cobStep4_Ext3)
        Me.PnlStep4_Index3.Controls.Add(Me.cobStep4_Sort3)
        Me.PnlStep4_Index3.Controls.Add(Me.nudStep4_LimVal3)
        Me.PnlStep4_Index3.Controls.Add(Me.cobStep4_LimCond3)
        resources.ApplyResources(Me.PnlStep4_Index3, "PnlStep4_Index3")
        Me.PnlStep4_Index3.Name = "PnlStep4_Index3"
        Me.HelpProvider1.SetShowHelp(Me.PnlStep4_Index3, CType(resources.GetObject("PnlStep4_Index3.ShowHelp"), Boolean))
        '
        'cobStep4_Ext3
        '
        resources.ApplyResources(Me.cobStep4_Ext3, "cobStep4_Ext3")
        Me.cobStep4_Ext3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Ext3.FormattingEnabled = True
        Me.cobStep4_Ext3.Name = "cobStep4_Ext3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Ext3, CType(resources.GetObject("cobStep4_Ext3.ShowHelp"), Boolean))
        '
        'cobStep4_Sort3
        '
        resources.ApplyResources(Me.cobStep4_Sort3, "cobStep4_Sort3")
        Me.cobStep4_Sort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Sort3.FormattingEnabled = True
        Me.cobStep4_Sort3.Name = "cobStep4_Sort3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Sort3, CType(resources.GetObject("cobStep4_Sort3.ShowHelp"), Boolean))
        '
        'nudStep4_LimVal3
        '
        resources.ApplyResources(Me.nudStep4_LimVal3, "nudStep4_LimVal3")
        Me.nudStep4_LimVal3.Name = "nudStep4_LimVal3"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_LimVal3, CType(resources.GetObject("nudStep4_LimVal3.ShowHelp"), Boolean))
        '
        'cobStep4_LimCond3
        '
        resources.ApplyResources(Me.cobStep4_LimCond3, "cobStep4_LimCond3")
        Me.cobStep4_LimCond3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_LimCond3.FormattingEnabled = True
        Me.cobStep4_LimCond3.Name = "cobStep4_LimCond3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_LimCond3, CType(resources.GetObject("cobStep4_LimCond3.ShowHelp"), Boolean))
        '
        'cobStep4_Index4
        '
        resources.ApplyResources(Me.cobStep4_Index4, "cobStep4_Index4")
        Me.cobStep4_Index4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Index4.FormattingEnabled = True
        Me.cobStep4_Index4.Name = "cobStep4_Index4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Index4, CType(resources.GetObject("cobStep4_Index4.ShowHelp"), Boolean))
        '
        'PnlStep4_Index4
        '
        Me.PnlStep4_Index4.Controls.Add(Me.cobStep4_Ext4)
        Me.PnlStep4_Index4.Controls.Add(Me.cobStep4_Sort4)
        Me.PnlStep4_Index4.Controls.Add(Me.nudStep4_LimVal4)
        Me.PnlStep4_Index4.Controls.Add(Me.cobStep4_LimCond4)
        resources.ApplyResources(Me.PnlStep4_Index4, "PnlStep4_Index4")
        Me.PnlStep4_Index4.Name = "PnlStep4_Index4"
        Me.HelpProvider1.SetShowHelp(Me.PnlStep4_Index4, CType(resources.GetObject("PnlStep4_Index4.ShowHelp"), Boolean))
        '
        'cobStep4_Ext4
        '
        resources.ApplyResources(Me.cobStep4_Ext4, "cobStep4_Ext4")
        Me.cobStep4_Ext4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Ext4.FormattingEnabled = True
        Me.cobStep4_Ext4.Name = "cobStep4_Ext4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Ext4, CType(resources.GetObject("cobStep4_Ext4.ShowHelp"), Boolean))
        '
        'cobStep4_Sort4
        '
        resources.ApplyResources(Me.cobStep4_Sort4, "cobStep4_Sort4")
        Me.cobStep4_Sort4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Sort4.FormattingEnabled = True
        Me.cobStep4_Sort4.Name = "cobStep4_Sort4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Sort4, CType(resources.GetObject("cobStep4_Sort4.ShowHelp"), Boolean))
        '
        'nudStep4_LimVal4
        '
        resources.ApplyResources(Me.nudStep4_LimVal4, "nudStep4_LimVal4")
        Me.nudStep4_LimVal4.Name = "nudStep4_LimVal4"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_LimVal4, CType(resources.GetObject("nudStep4_LimVal4.ShowHelp"), Boolean))
        '
        'cobStep4_LimCond4
        '
        resources.ApplyResources(Me.cobStep4_LimCond4, "cobStep4_LimCond4")
        Me.cobStep4_LimCond4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_LimCond4.FormattingEnabled = True
        Me.cobStep4_LimCond4.Name = "cobStep4_LimCond4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_LimCond4, CType(resources.GetObject("cobStep4_LimCond4.ShowHelp"), Boolean))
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
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZon, Me.MnuTenSou, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuHoZon
        '
        Me.MnuHoZon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZonDat})
        Me.MnuHoZon.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHoZon.MergeIndex = 0
        Me.MnuHoZon.Name = "MnuHoZon"
        resources.ApplyResources(Me.MnuHoZon, "MnuHoZon")
        '
        'MnuHoZonDat
        '
        Me.MnuHoZonDat.Name = "MnuHoZonDat"
        resources.ApplyResources(Me.MnuHoZonDat, "MnuHoZonDat")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFitGainPrmSouShin, Me.MnuEepromKakiKomi})
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 1
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MnuFitGainPrmSouShin
        '
        Me.MnuFitGainPrmSouShin.Name = "MnuFitGainPrmSouShin"
        resources.ApplyResources(Me.MnuFitGainPrmSouShin, "MnuFitGainPrmSouShin")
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
        'lblFlow1
        '
        Me.lblFlow1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow1, "lblFlow1")
        Me.lblFlow1.Name = "lblFlow1"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow1, CType(resources.GetObject("lblFlow1.ShowHelp"), Boolean))
        '
        'PicArrow1
        '
        resources.ApplyResources(Me.PicArrow1, "PicArrow1")
        Me.PicArrow1.Image = My.Resources.Resources.StepArrow
        Me.PicArrow1.Name = "PicArrow1"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow1, CType(resources.GetObject("PicArrow1.ShowHelp"), Boolean))
        Me.PicArrow1.TabStop = False
        '
        'lblFlow2
        '
        Me.lblFlow2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow2, "lblFlow2")
        Me.lblFlow2.Name = "lblFlow2"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow2, CType(resources.GetObject("lblFlow2.ShowHelp"), Boolean))
        '
        'PicArrow2
        '
        resources.ApplyResources(Me.PicArrow2, "PicArrow2")
        Me.PicArrow2.Image = My.Resources.Resources.StepArrow
        Me.PicArrow2.Name = "PicArrow2"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow2, CType(resources.GetObject("PicArrow2.ShowHelp"), Boolean))
        Me.PicArrow2.TabStop = False
        '
        'lblFlow3
        '
        Me.lblFlow3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow3, "lblFlow3")
        Me.lblFlow3.Name = "lblFlow3"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow3, CType(resources.GetObject("lblFlow3.ShowHelp"), Boolean))
        '
        'PicArrow3
        '
        resources.ApplyResources(Me.PicArrow3, "PicArrow3")
        Me.PicArrow3.Image = My.Resources.Resources.StepArrow
        Me.PicArrow3.Name = "PicArrow3"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow3, CType(resources.GetObject("PicArrow3.ShowHelp"), Boolean))
        Me.PicArrow3.TabStop = False
        '
        'lblFlow4
        '
        Me.lblFlow4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow4, "lblFlow4")
        Me.lblFlow4.Name = "lblFlow4"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow4, CType(resources.GetObject("lblFlow4.ShowHelp"), Boolean))
        '
        'dgvFitGainMap
        '
        Me.dgvFitGainMap.AllowUserToAddRows = False
        Me.dgvFitGainMap.AllowUserToDeleteRows = False
        Me.dgvFitGainMap.AllowUserToResizeColumns = False
        Me.dgvFitGainMap.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvFitGainMap, "dgvFitGainMap")
        Me.dgvFitGainMap.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvFitGainMap.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvFitGainMap.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvFitGainMap.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFitGainMap.GridColor = System.Drawing.Color.DarkGray
        Me.dgvFitGainMap.MultiSelect = False
        Me.dgvFitGainMap.Name = "dgvFitGainMap"
        Me.dgvFitGainMap.ReadOnly = True
        Me.dgvFitGainMap.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvFitGainMap.RowTemplate.Height = 21
        Me.dgvFitGainMap.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvFitGainMap.ShowCellErrors = False
        Me.dgvFitGainMap.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvFitGainMap, CType(resources.GetObject("dgvFitGainMap.ShowHelp"), Boolean))
        Me.dgvFitGainMap.ShowRowErrors = False
        Me.dgvFitGainMap.StandardTab = True
        Me.dgvFitGainMap.TabStop = False
        '
        'BtnStepBack
        '
        resources.ApplyResources(Me.BtnStepBack, "BtnStepBack")
        Me.BtnStepBack.Name = "BtnStepBack"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepBack, CType(resources.GetObject("BtnStepBack.ShowHelp"), Boolean))
        Me.BtnStepBack.UseVisualStyleBackColor = True
        '
        'BtnStepNext
        '
        resources.ApplyResources(Me.BtnStepNext, "BtnStepNext")
        Me.BtnStepNext.Name = "BtnStepNext"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepNext, CType(resources.GetObject("BtnStepNext.ShowHelp"), Boolean))
        Me.BtnStepNext.UseVisualStyleBackColor = True
        '
        'pnlStep1
        '
        resources.ApplyResources(Me.pnlStep1, "pnlStep1")
        Me.pnlStep1.Controls.Add(Me.lblStep1_INP)
        Me.pnlStep1.Controls.Add(Me.nudStep1_INP)
        Me.pnlStep1.Controls.Add(Me.lblStep1_Time)
        Me.pnlStep1.Controls.Add(Me.nudStep1_Time)
        Me.pnlStep1.Controls.Add(Me.gbxStep1)
        Me.pnlStep1.Controls.Add(Me.lblStep1_Count)
        Me.pnlStep1.Controls.Add(Me.nudStep1_Count)
        Me.pnlStep1.Controls.Add(Me.btnStep1_Other)
        Me.pnlStep1.Controls.Add(Me.pnlStep1_Info)
        Me.pnlStep1.Name = "pnlStep1"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep1, CType(resources.GetObject("pnlStep1.ShowHelp"), Boolean))
        '
        'lblStep1_INP
        '
        resources.ApplyResources(Me.lblStep1_INP, "lblStep1_INP")
        Me.lblStep1_INP.Name = "lblStep1_INP"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_INP, CType(resources.GetObject("lblStep1_INP.ShowHelp"), Boolean))
        '
        'nudStep1_INP
        '
        resources.ApplyResources(Me.nudStep1_INP, "nudStep1_INP")
        Me.nudStep1_INP.Name = "nudStep1_INP"
        Me.HelpProvider1.SetShowHelp(Me.nudStep1_INP, CType(resources.GetObject("nudStep1_INP.ShowHelp"), Boolean))
        '
        'lblStep1_Time
        '
        resources.ApplyResources(Me.lblStep1_Time, "lblStep1_Time")
        Me.lblStep1_Time.Name = "lblStep1_Time"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Time, CType(resources.GetObject("lblStep1_Time.ShowHelp"), Boolean))
        '
        'nudStep1_Time
        '
        resources.ApplyResources(Me.nudStep1_Time, "nudStep1_Time")
        Me.nudStep1_Time.Name = "nudStep1_Time"
        Me.HelpProvider1.SetShowHelp(Me.nudStep1_Time, CType(resources.GetObject("nudStep1_Time.ShowHelp"), Boolean))
        '
        'gbxStep1
        '
        Me.gbxStep1.Controls.Add(Me.cbxStep1_INP)
        Me.gbxStep1.Controls.Add(Me.cbxStep1_Over)
        resources.ApplyResources(Me.gbxStep1, "gbxStep1")
        Me.gbxStep1.Name = "gbxStep1"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1, CType(resources.GetObject("gbxStep1.ShowHelp"), Boolean))
        Me.gbxStep1.TabStop = False
        '
        'lblStep1_Count
        '
        resources.ApplyResources(Me.lblStep1_Count, "lblStep1_Count")
        Me.lblStep1_Count.Name = "lblStep1_Count"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Count, CType(resources.GetObject("lblStep1_Count.ShowHelp"), Boolean))
        '
        'nudStep1_Count
        '
        resources.ApplyResources(Me.nudStep1_Count, "nudStep1_Count")
        Me.nudStep1_Count.Name = "nudStep1_Count"
        Me.HelpProvider1.SetShowHelp(Me.nudStep1_Count, CType(resources.GetObject("nudStep1_Count.ShowHelp"), Boolean))
        '
        'pnlStep1_Info
        '
        Me.pnlStep1_Info.BackColor = System.Drawing.Color.White
        Me.pnlStep1_Info.Controls.Add(Me.lblStep1_Info)
        Me.pnlStep1_Info.Controls.Add(Me.lblStep1_Info_Pos)
        Me.pnlStep1_Info.Controls.Add(Me.lblStep1_Info_Spe)
        Me.pnlStep1_Info.Controls.Add(Me.lblStep1_Info_INP)
        Me.pnlStep1_Info.Controls.Add(Me.lblStep1_Info_Time)
        Me.pnlStep1_Info.Controls.Add(Me.PicStep1_Info)
        resources.ApplyResources(Me.pnlStep1_Info, "pnlStep1_Info")
        Me.pnlStep1_Info.Name = "pnlStep1_Info"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep1_Info, CType(resources.GetObject("pnlStep1_Info.ShowHelp"), Boolean))
        '
        'lblStep1_Info
        '
        Me.lblStep1_Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep1_Info, "lblStep1_Info")
        Me.lblStep1_Info.Name = "lblStep1_Info"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Info, CType(resources.GetObject("lblStep1_Info.ShowHelp"), Boolean))
        '
        'lblStep1_Info_Pos
        '
        resources.ApplyResources(Me.lblStep1_Info_Pos, "lblStep1_Info_Pos")
        Me.lblStep1_Info_Pos.Name = "lblStep1_Info_Pos"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Info_Pos, CType(resources.GetObject("lblStep1_Info_Pos.ShowHelp"), Boolean))
        '
        'lblStep1_Info_Spe
        '
        resources.ApplyResources(Me.lblStep1_Info_Spe, "lblStep1_Info_Spe")
        Me.lblStep1_Info_Spe.Name = "lblStep1_Info_Spe"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Info_Spe, CType(resources.GetObject("lblStep1_Info_Spe.ShowHelp"), Boolean))
        '
        'lblStep1_Info_INP
        '
        resources.ApplyResources(Me.lblStep1_Info_INP, "lblStep1_Info_INP")
        Me.lblStep1_Info_INP.Name = "lblStep1_Info_INP"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Info_INP, CType(resources.GetObject("lblStep1_Info_INP.ShowHelp"), Boolean))
        '
        'lblStep1_Info_Time
        '
        resources.ApplyResources(Me.lblStep1_Info_Time, "lblStep1_Info_Time")
        Me.lblStep1_Info_Time.Name = "lblStep1_Info_Time"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Info_Time, CType(resources.GetObject("lblStep1_Info_Time.ShowHelp"), Boolean))
        '
        'PicStep1_Info
        '
        Me.PicStep1_Info.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PicStep1_Info, "PicStep1_Info")
        Me.PicStep1_Info.Name = "PicStep1_Info"
        Me.HelpProvider1.SetShowHelp(Me.PicStep1_Info, CType(resources.GetObject("PicStep1_Info.ShowHelp"), Boolean))
        Me.PicStep1_Info.TabStop = False
        '
        'pnlStep2
        '
        resources.ApplyResources(Me.pnlStep2, "pnlStep2")
        Me.pnlStep2.Controls.Add(Me.lblStep2_StaLbl)
        Me.pnlStep2.Controls.Add(Me.lblStep2_Sta)
        Me.pnlStep2.Controls.Add(Me.lblStep2_MaxLbl)
        Me.pnlStep2.Controls.Add(Me.lblStep2_Max)
        Me.pnlStep2.Controls.Add(Me.lblStep2_AvgLbl)
        Me.pnlStep2.Controls.Add(Me.lblStep2_Avg)
        Me.pnlStep2.Controls.Add(Me.lblStep2_MinLbl)
        Me.pnlStep2.Controls.Add(Me.lblStep2_Min)
        Me.pnlStep2.Controls.Add(Me.dgvStep2)
        Me.pnlStep2.Name = "pnlStep2"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep2, CType(resources.GetObject("pnlStep2.ShowHelp"), Boolean))
        '
        'lblStep2_StaLbl
        '
        resources.ApplyResources(Me.lblStep2_StaLbl, "lblStep2_StaLbl")
        Me.lblStep2_StaLbl.Name = "lblStep2_StaLbl"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_StaLbl, CType(resources.GetObject("lblStep2_StaLbl.ShowHelp"), Boolean))
        '
        'lblStep2_Sta
        '
        Me.lblStep2_Sta.BackColor = System.Drawing.Color.Yellow
        Me.lblStep2_Sta.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep2_Sta.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblStep2_Sta, "lblStep2_Sta")
        Me.lblStep2_Sta.Name = "lblStep2_Sta"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Sta, CType(resources.GetObject("lblStep2_Sta.ShowHelp"), Boolean))
        '
        'lblStep2_MaxLbl
        '
        resources.ApplyResources(Me.lblStep2_MaxLbl, "lblStep2_MaxLbl")
        Me.lblStep2_MaxLbl.Name = "lblStep2_MaxLbl"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_MaxLbl, CType(resources.GetObject("lblStep2_MaxLbl.ShowHelp"), Boolean))
        '
        'lblStep2_Max
        '
        Me.lblStep2_Max.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep2_Max, "lblStep2_Max")
        Me.lblStep2_Max.Name = "lblStep2_Max"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Max, CType(resources.GetObject("lblStep2_Max.ShowHelp"), Boolean))
        '
        'lblStep2_AvgLbl
        '
        resources.ApplyResources(Me.lblStep2_AvgLbl, "lblStep2_AvgLbl")
        Me.lblStep2_AvgLbl.Name = "lblStep2_AvgLbl"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_AvgLbl, CType(resources.GetObject("lblStep2_AvgLbl.ShowHelp"), Boolean))
        '
        'lblStep2_Avg
        '
        Me.lblStep2_Avg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep2_Avg, "lblStep2_Avg")
        Me.lblStep2_Avg.Name = "lblStep2_Avg"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Avg, CType(resources.GetObject("lblStep2_Avg.ShowHelp"), Boolean))
        '
        'lblStep2_MinLbl
        '
        resources.ApplyResources(Me.lblStep2_MinLbl, "lblStep2_MinLbl")
        Me.lblStep2_MinLbl.Name = "lblStep2_MinLbl"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_MinLbl, CType(resources.GetObject("lblStep2_MinLbl.ShowHelp"), Boolean))
        '
        'lblStep2_Min
        '
        Me.lblStep2_Min.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep2_Min, "lblStep2_Min")
        Me.lblStep2_Min.Name = "lblStep2_Min"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Min, CType(resources.GetObject("lblStep2_Min.ShowHelp"), Boolean))
        '
        'dgvStep2
        '
        Me.dgvStep2.AllowUserToAddRows = False
        Me.dgvStep2.AllowUserToDeleteRows = False
        Me.dgvStep2.AllowUserToResizeColumns = False
        Me.dgvStep2.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep2, "dgvStep2")
        Me.dgvStep2.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.dgvStep2.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvStep2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep2.ColumnHeadersVisible = False
        Me.dgvStep2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCDummy, Me.dgvCState, Me.dgvCContent})
        Me.dgvStep2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStep2.GridColor = System.Drawing.SystemColors.ControlText
        Me.dgvStep2.MultiSelect = False
        Me.dgvStep2.Name = "dgvStep2"
        Me.dgvStep2.ReadOnly = True
        Me.dgvStep2.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvStep2.RowHeadersVisible = False
        Me.dgvStep2.RowTemplate.Height = 40
        Me.dgvStep2.RowTemplate.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.dgvStep2, CType(resources.GetObject("dgvStep2.ShowHelp"), Boolean))
        Me.dgvStep2.StandardTab = True
        Me.dgvStep2.TabStop = False
        '
        'dgvCDummy
        '
        Me.dgvCDummy.FillWeight = 2.0!
        resources.ApplyResources(Me.dgvCDummy, "dgvCDummy")
        Me.dgvCDummy.Name = "dgvCDummy"
        Me.dgvCDummy.ReadOnly = True
        Me.dgvCDummy.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvCDummy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCState
        '
        Me.dgvCState.FillWeight = 200.0!
        resources.ApplyResources(Me.dgvCState, "dgvCState")
        Me.dgvCState.Name = "dgvCState"
        Me.dgvCState.ReadOnly = True
        Me.dgvCState.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCContent
        '
        Me.dgvCContent.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvCContent.FillWeight = 5.076141!
        resources.ApplyResources(Me.dgvCContent, "dgvCContent")
        Me.dgvCContent.Name = "dgvCContent"
        Me.dgvCContent.ReadOnly = True
        Me.dgvCContent.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'pnlStep3
        '
        resources.ApplyResources(Me.pnlStep3, "pnlStep3")
        Me.pnlStep3.Controls.Add(Me.CmdFitGain)
        Me.pnlStep3.Controls.Add(Me.CmdRetry)
        Me.pnlStep3.Controls.Add(Me.CmdRetryAll)
        Me.pnlStep3.Controls.Add(Me.cobStep3_AxisY)
        Me.pnlStep3.Controls.Add(Me.tlpChart)
        Me.pnlStep3.Name = "pnlStep3"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep3, CType(resources.GetObject("pnlStep3.ShowHelp"), Boolean))
        '
        'CmdFitGain
        '
        resources.ApplyResources(Me.CmdFitGain, "CmdFitGain")
        Me.CmdFitGain.Name = "CmdFitGain"
        Me.HelpProvider1.SetShowHelp(Me.CmdFitGain, CType(resources.GetObject("CmdFitGain.ShowHelp"), Boolean))
        Me.CmdFitGain.UseVisualStyleBackColor = True
        '
        'CmdRetry
        '
        resources.ApplyResources(Me.CmdRetry, "CmdRetry")
        Me.CmdRetry.Name = "CmdRetry"
        Me.HelpProvider1.SetShowHelp(Me.CmdRetry, CType(resources.GetObject("CmdRetry.ShowHelp"), Boolean))
        Me.CmdRetry.UseVisualStyleBackColor = True
        '
        'CmdRetryAll
        '
        resources.ApplyResources(Me.CmdRetryAll, "CmdRetryAll")
        Me.CmdRetryAll.Name = "CmdRetryAll"
        Me.HelpProvider1.SetShowHelp(Me.CmdRetryAll, CType(resources.GetObject("CmdRetryAll.ShowHelp"), Boolean))
        Me.CmdRetryAll.UseVisualStyleBackColor = True
        '
        'cobStep3_AxisY
        '
        resources.ApplyResources(Me.cobStep3_AxisY, "cobStep3_AxisY")
        Me.cobStep3_AxisY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep3_AxisY.FormattingEnabled = True
        Me.cobStep3_AxisY.Name = "cobStep3_AxisY"
        Me.HelpProvider1.SetShowHelp(Me.cobStep3_AxisY, CType(resources.GetObject("cobStep3_AxisY.ShowHelp"), Boolean))
        '
        'tlpChart
        '
        resources.ApplyResources(Me.tlpChart, "tlpChart")
        Me.tlpChart.Name = "tlpChart"
        Me.HelpProvider1.SetShowHelp(Me.tlpChart, CType(resources.GetObject("tlpChart.ShowHelp"), Boolean))
        '
        'pnlStep4
        '
        resources.ApplyResources(Me.pnlStep4, "pnlStep4")
        Me.pnlStep4.Controls.Add(Me.lblStep4_Condition)
        Me.pnlStep4.Controls.Add(Me.cobStep4_Condition)
        Me.pnlStep4.Controls.Add(Me.BtnStep4_Send)
        Me.pnlStep4.Controls.Add(Me.BtnStep4_EEP)
        Me.pnlStep4.Controls.Add(Me.BtnStep4_Save)
        Me.pnlStep4.Controls.Add(Me.Tabstrip2)
        Me.pnlStep4.Name = "pnlStep4"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep4, CType(resources.GetObject("pnlStep4.ShowHelp"), Boolean))
        '
        'lblStep4_Condition
        '
        resources.ApplyResources(Me.lblStep4_Condition, "lblStep4_Condition")
        Me.lblStep4_Condition.Name = "lblStep4_Condition"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Condition, CType(resources.GetObject("lblStep4_Condition.ShowHelp"), Boolean))
        '
        'cobStep4_Condition
        '
        Me.cobStep4_Condition.FormattingEnabled = True
        resources.ApplyResources(Me.cobStep4_Condition, "cobStep4_Condition")
        Me.cobStep4_Condition.Name = "cobStep4_Condition"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Condition, CType(resources.GetObject("cobStep4_Condition.ShowHelp"), Boolean))
        '
        'Tabstrip2
        '
        resources.ApplyResources(Me.Tabstrip2, "Tabstrip2")
        Me.Tabstrip2.Controls.Add(Me.TabPage5)
        Me.Tabstrip2.Controls.Add(Me.TabPage6)
        Me.Tabstrip2.Name = "Tabstrip2"
        Me.Tabstrip2.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.Tabstrip2, CType(resources.GetObject("Tabstrip2.ShowHelp"), Boolean))
        '
        'nudStep_Time
        '
        resources.ApplyResources(Me.nudStep_Time, "nudStep_Time")
        Me.nudStep_Time.Name = "nudStep_Time"
        Me.HelpProvider1.SetShowHelp(Me.nudStep_Time, CType(resources.GetObject("nudStep_Time.ShowHelp"), Boolean))
        '
        'lblStep_Time
        '
        resources.ApplyResources(Me.lblStep_Time, "lblStep_Time")
        Me.lblStep_Time.Name = "lblStep_Time"
        Me.HelpProvider1.SetShowHelp(Me.lblStep_Time, CType(resources.GetObject("lblStep_Time.ShowHelp"), Boolean))
        '
        'CmsMdChart
        '
        Me.CmsMdChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmnMdUnZoom, Me.CmnMdUnAllZoom})
        Me.CmsMdChart.Name = "CmsMdChart"
        Me.HelpProvider1.SetShowHelp(Me.CmsMdChart, CType(resources.GetObject("CmsMdChart.ShowHelp"), Boolean))
        resources.ApplyResources(Me.CmsMdChart, "CmsMdChart")
        '
        'CmnMdUnZoom
        '
        Me.CmnMdUnZoom.Name = "CmnMdUnZoom"
        resources.ApplyResources(Me.CmnMdUnZoom, "CmnMdUnZoom")
        '
        'CmnMdUnAllZoom
        '
        Me.CmnMdUnAllZoom.Name = "CmnMdUnAllZoom"
        resources.ApplyResources(Me.CmnMdUnAllZoom, "CmnMdUnAllZoom")
        '
        'CmsRgChart
        '
        Me.CmsRgChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmnRgUnZoom, Me.CmnRgUnAllZoom})
        Me.CmsRgChart.Name = "CmsChart"
        Me.HelpProvider1.SetShowHelp(Me.CmsRgChart, CType(resources.GetObject("CmsRgChart.ShowHelp"), Boolean))
        resources.ApplyResources(Me.CmsRgChart, "CmsRgChart")
        '
        'CmnRgUnZoom
        '
        Me.CmnRgUnZoom.Name = "CmnRgUnZoom"
        resources.ApplyResources(Me.CmnRgUnZoom, "CmnRgUnZoom")
        '
        'CmnRgUnAllZoom
        '
        Me.CmnRgUnAllZoom.Name = "CmnRgUnAllZoom"
        resources.ApplyResources(Me.CmnRgUnAllZoom, "CmnRgUnAllZoom")
        '
        'PicArrow0
        '
        resources.ApplyResources(Me.PicArrow0, "PicArrow0")
        Me.PicArrow0.Image = My.Resources.Resources.StepArrow
        Me.PicArrow0.Name = "PicArrow0"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow0, CType(resources.GetObject("PicArrow0.ShowHelp"), Boolean))
        Me.PicArrow0.TabStop = False
        '
        'PicArrow4
        '
        resources.ApplyResources(Me.PicArrow4, "PicArrow4")
        Me.PicArrow4.Image = My.Resources.Resources.StepArrow
        Me.PicArrow4.Name = "PicArrow4"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow4, CType(resources.GetObject("PicArrow4.ShowHelp"), Boolean))
        Me.PicArrow4.TabStop = False
        '
        'tlpFlow
        '
        resources.ApplyResources(Me.tlpFlow, "tlpFlow")
        Me.tlpFlow.Controls.Add(Me.PicArrow0, 0, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow1, 1, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow1, 2, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow2, 3, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow2, 4, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow3, 5, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow3, 6, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow4, 7, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow4, 8, 0)
        Me.tlpFlow.Name = "tlpFlow"
        Me.HelpProvider1.SetShowHelp(Me.tlpFlow, CType(resources.GetObject("tlpFlow.ShowHelp"), Boolean))
        '
        'pnlFitGain
        '
        resources.ApplyResources(Me.pnlFitGain, "pnlFitGain")
        Me.pnlFitGain.Controls.Add(Me.lblStep)
        Me.pnlFitGain.Controls.Add(Me.lblStep_Time)
        Me.pnlFitGain.Controls.Add(Me.nudStep_Time)
        Me.pnlFitGain.Controls.Add(Me.dgvFitGainMap)
        Me.pnlFitGain.Controls.Add(Me.pnlStep1)
        Me.pnlFitGain.Controls.Add(Me.pnlStep2)
        Me.pnlFitGain.Controls.Add(Me.pnlStep3)
        Me.pnlFitGain.Controls.Add(Me.pnlStep4)
        Me.pnlFitGain.Name = "pnlFitGain"
        Me.HelpProvider1.SetShowHelp(Me.pnlFitGain, CType(resources.GetObject("pnlFitGain.ShowHelp"), Boolean))
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.lblStep.Name = "lblStep"
        Me.HelpProvider1.SetShowHelp(Me.lblStep, CType(resources.GetObject("lblStep.ShowHelp"), Boolean))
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
        'FrmFitGain
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tlpFlow)
        Me.Controls.Add(Me.BtnStepBack)
        Me.Controls.Add(Me.BtnStepNext)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.pnlFitGain)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmFitGain"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TabPage5.ResumeLayout(False)
        CType(Me.dgvStep4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.tlpStep4_Condition.ResumeLayout(False)
        Me.PnlStep4_Index1.ResumeLayout(False)
        CType(Me.nudStep4_LimVal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlStep4_Index2.ResumeLayout(False)
        CType(Me.nudStep4_LimVal2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlStep4_Index3.ResumeLayout(False)
        CType(Me.nudStep4_LimVal3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlStep4_Index4.ResumeLayout(False)
        CType(Me.nudStep4_LimVal4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvFitGainMap, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep1.ResumeLayout(False)
        Me.pnlStep1.PerformLayout()
        CType(Me.nudStep1_INP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep1_Time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxStep1.ResumeLayout(False)
        Me.gbxStep1.PerformLayout()
        CType(Me.nudStep1_Count, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep1_Info.ResumeLayout(False)
        Me.pnlStep1_Info.PerformLayout()
        CType(Me.PicStep1_Info, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep2.ResumeLayout(False)
        CType(Me.dgvStep2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep3.ResumeLayout(False)
        Me.pnlStep4.ResumeLayout(False)
        Me.pnlStep4.PerformLayout()
        Me.Tabstrip2.ResumeLayout(False)
        CType(Me.nudStep_Time, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CmsMdChart.ResumeLayout(False)
        Me.CmsRgChart.ResumeLayout(False)
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpFlow.ResumeLayout(False)
        Me.pnlFitGain.ResumeLayout(False)
        Me.pnlFitGain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
