Namespace Project1
Partial Class FrmPara
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPara))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dvgData = New Project1.DataGridViewEx2()
        Me.dvgCAssortment = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCFrontProtect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dvgCName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMin_Max = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCKigou = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIndexNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCScale = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txbMsg = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbTheme = New System.Windows.Forms.ComboBox()
        Me.trvFile = New Project1.TreeViewEx()
        Me.cbxRangeOut = New System.Windows.Forms.CheckBox()
        Me.Color_Grid = New Project1.DataGridViewEx()
        Me.cbxFrontProtect = New System.Windows.Forms.CheckBox()
        Me.cbxDspDecimal = New System.Windows.Forms.CheckBox()
        Me.CmdUpdVal = New System.Windows.Forms.Button()
        Me.LblMsgWrite = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmHoZonOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmYomiDashiOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmKiTeiChi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuUsrPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSysPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSysEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyuComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInput = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInputBitValue = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.Read = New System.Windows.Forms.ToolStripButton()
        Me.Write = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.Comment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.Recv = New System.Windows.Forms.ToolStripButton()
        Me.Send = New System.Windows.Forms.ToolStripButton()
        Me.Sends = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.EEP = New System.Windows.Forms.ToolStripButton()
        Me.EEPs = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel9 = New System.Windows.Forms.ToolStripLabel()
        Me.Parallel = New System.Windows.Forms.ToolStripButton()
        Me.Primal = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.InputBitValue = New System.Windows.Forms.ToolStripButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TimDispDataSource = New System.Windows.Forms.Timer(Me.components)
        Me.TimReShow = New System.Windows.Forms.Timer(Me.components)
        Me.TimMsgParaNotSend = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowValidAfterBoot = New System.Windows.Forms.Timer(Me.components)
        Me.printDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.TimReSize = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Color_Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.Panel6.SuspendLayout()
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
        Me.SplitContainer1.Panel1.Controls.Add(Me.dvgData)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txbMsg)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'dvgData
        '
        Me.dvgData.AllowUserToAddRows = False
        Me.dvgData.AllowUserToDeleteRows = False
        Me.dvgData.AllowUserToResizeRows = False
        Me.dvgData.BackgroundColor = System.Drawing.Color.White
        Me.dvgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCAssortment, Me.dvgCNo, Me.dvgCFrontProtect, Me.dvgCName, Me.dvgCMin_Max, Me.dvgCMin, Me.dvgCKigou, Me.dvgCMax, Me.dvgCValue, Me.dvgCUnit, Me.dvgC, Me.dvgCIndexNo, Me.dvgCScale})
        resources.ApplyResources(Me.dvgData, "dvgData")
        Me.dvgData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgData.MultiSelect = False
        Me.dvgData.Name = "dvgData"
        Me.dvgData.RowHeadersVisible = False
        Me.dvgData.RowTemplate.Height = 21
        Me.dvgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData, CType(resources.GetObject("dvgData.ShowHelp"), Boolean))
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
        'dvgCFrontProtect
        '
        resources.ApplyResources(Me.dvgCFrontProtect, "dvgCFrontProtect")
        Me.dvgCFrontProtect.Name = "dvgCFrontProtect"
        Me.dvgCFrontProtect.ReadOnly = True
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
        'txbMsg
        '
        Me.txbMsg.AcceptsReturn = True
        Me.txbMsg.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txbMsg, "txbMsg")
        Me.txbMsg.ForeColor = System.Drawing.Color.Black
        Me.txbMsg.Name = "txbMsg"
        Me.txbMsg.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txbMsg, CType(resources.GetObject("txbMsg.ShowHelp"), Boolean))
        '
        'cmbTheme
        '
        Me.cmbTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTheme.FormattingEnabled = True
        resources.ApplyResources(Me.cmbTheme, "cmbTheme")
        Me.cmbTheme.Name = "cmbTheme"
        Me.HelpProvider1.SetShowHelp(Me.cmbTheme, CType(resources.GetObject("cmbTheme.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cmbTheme, resources.GetString("cmbTheme.ToolTip"))
        '
        'trvFile
        '
        resources.ApplyResources(Me.trvFile, "trvFile")
        Me.trvFile.Name = "trvFile"
        Me.trvFile.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("trvFile.Nodes"), System.Windows.Forms.TreeNode), CType(resources.GetObject("trvFile.Nodes1"), System.Windows.Forms.TreeNode)})
        Me.HelpProvider1.SetShowHelp(Me.trvFile, CType(resources.GetObject("trvFile.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.trvFile, resources.GetString("trvFile.ToolTip"))
        '
        'cbxRangeOut
        '
        resources.ApplyResources(Me.cbxRangeOut, "cbxRangeOut")
        Me.cbxRangeOut.Name = "cbxRangeOut"
        Me.HelpProvider1.SetShowHelp(Me.cbxRangeOut, CType(resources.GetObject("cbxRangeOut.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxRangeOut, resources.GetString("cbxRangeOut.ToolTip"))
        Me.cbxRangeOut.UseVisualStyleBackColor = True
        '
        'Color_Grid
        '
        Me.Color_Grid.AllowUserToAddRows = False
        Me.Color_Grid.AllowUserToDeleteRows = False
        Me.Color_Grid.AllowUserToResizeRows = False
        Me.Color_Grid.BackgroundColor = System.Drawing.Color.White
        Me.Color_Grid.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Color_Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.Color_Grid, "Color_Grid")
        Me.Color_Grid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Color_Grid.EnableHeadersVisualStyles = False
        Me.Color_Grid.Name = "Color_Grid"
        Me.Color_Grid.RowTemplate.Height = 20
        Me.Color_Grid.RowTemplate.ReadOnly = True
        Me.Color_Grid.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Color_Grid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Color_Grid.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Color_Grid, CType(resources.GetObject("Color_Grid.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.Color_Grid, resources.GetString("Color_Grid.ToolTip"))
        '
        'cbxFrontProtect
        '
        resources.ApplyResources(Me.cbxFrontProtect, "cbxFrontProtect")
        Me.cbxFrontProtect.Name = "cbxFrontProtect"
        Me.HelpProvider1.SetShowHelp(Me.cbxFrontProtect, CType(resources.GetObject("cbxFrontProtect.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxFrontProtect, resources.GetString("cbxFrontProtect.ToolTip"))
        Me.cbxFrontProtect.UseVisualStyleBackColor = True
        '
        'cbxDspDecimal
        '
        resources.ApplyResources(Me.cbxDspDecimal, "cbxDspDecimal")
        Me.cbxDspDecimal.Name = "cbxDspDecimal"
        Me.HelpProvider1.SetShowHelp(Me.cbxDspDecimal, CType(resources.GetObject("cbxDspDecimal.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxDspDecimal, resources.GetString("cbxDspDecimal.ToolTip"))
        Me.cbxDspDecimal.UseVisualStyleBackColor = True
        '
        'CmdUpdVal
        '
        resources.ApplyResources(Me.CmdUpdVal, "CmdUpdVal")
        Me.CmdUpdVal.Name = "CmdUpdVal"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdVal, CType(resources.GetObject("CmdUpdVal.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdVal, resources.GetString("CmdUpdVal.ToolTip"))
        Me.CmdUpdVal.UseVisualStyleBackColor = False
        '
        'LblMsgWrite
        '
        resources.ApplyResources(Me.LblMsgWrite, "LblMsgWrite")
        Me.LblMsgWrite.AutoEllipsis = True
        Me.LblMsgWrite.Name = "LblMsgWrite"
        Me.HelpProvider1.SetShowHelp(Me.LblMsgWrite, CType(resources.GetObject("LblMsgWrite.ShowHelp"), Boolean))
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHenSyu, Me.MnuInput})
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
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuUsrPrmSouShin, Me.MnuSysPrmSouShin, Me.MnuEepromKakiKomi, Me.MnuSysEepromKakiKomi})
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
        'MnuUsrPrmSouShin
        '
        Me.MnuUsrPrmSouShin.Name = "MnuUsrPrmSouShin"
        resources.ApplyResources(Me.MnuUsrPrmSouShin, "MnuUsrPrmSouShin")
        '
        'MnuSysPrmSouShin
        '
        Me.MnuSysPrmSouShin.Name = "MnuSysPrmSouShin"
        resources.ApplyResources(Me.MnuSysPrmSouShin, "MnuSysPrmSouShin")
        '
        'MnuEepromKakiKomi
        '
        Me.MnuEepromKakiKomi.Name = "MnuEepromKakiKomi"
        resources.ApplyResources(Me.MnuEepromKakiKomi, "MnuEepromKakiKomi")
        '
        'MnuSysEepromKakiKomi
        '
        Me.MnuSysEepromKakiKomi.Name = "MnuSysEepromKakiKomi"
        resources.ApplyResources(Me.MnuSysEepromKakiKomi, "MnuSysEepromKakiKomi")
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
        'MnuHenSyu
        '
        Me.MnuHenSyu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHenSyuComment})
        Me.MnuHenSyu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHenSyu.MergeIndex = 1
        Me.MnuHenSyu.Name = "MnuHenSyu"
        resources.ApplyResources(Me.MnuHenSyu, "MnuHenSyu")
        '
        'MnuHenSyuComment
        '
        Me.MnuHenSyuComment.Name = "MnuHenSyuComment"
        resources.ApplyResources(Me.MnuHenSyuComment, "MnuHenSyuComment")
        '
        'MnuInput
        '
        Me.MnuInput.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuInputBitValue})
        Me.MnuInput.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuInput.MergeIndex = 3
        Me.MnuInput.Name = "MnuInput"
        resources.ApplyResources(Me.MnuInput, "MnuInput")
        '
        'MnuInputBitValue
        '
        Me.MnuInputBitValue.Name = "MnuInputBitValue"
        resources.ApplyResources(Me.MnuInputBitValue, "MnuInputBitValue")
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.SplitContainer1, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.TableLayoutPanel5, 0, 2)
        Me.TableLayoutPanel3.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel3, CType(resources.GetObject("TableLayoutPanel3.ShowHelp"), Boolean))
        '
        'TableLayoutPanel4
        '
        resources.ApplyResources(Me.TableLayoutPanel4, "TableLayoutPanel4")
        Me.TableLayoutPanel4.Controls.Add(Me.LblMsgWrite, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.CmdUpdVal, 1, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel4, CType(resources.GetObject("TableLayoutPanel4.ShowHelp"), Boolean))
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.Color_Grid, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.Panel6, 1, 0)
        Me.TableLayoutPanel5.GrowStyle = System.Windows.Forms.TableLayoutPanelGrowStyle.FixedSize
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel5, CType(resources.GetObject("TableLayoutPanel5.ShowHelp"), Boolean))
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.cbxFrontProtect)
        Me.Panel6.Controls.Add(Me.cbxRangeOut)
        Me.Panel6.Controls.Add(Me.cbxDspDecimal)
        resources.ApplyResources(Me.Panel6, "Panel6")
        Me.Panel6.Name = "Panel6"
        Me.HelpProvider1.SetShowHelp(Me.Panel6, CType(resources.GetObject("Panel6.ShowHelp"), Boolean))
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Read, Me.Write, Me.ToolStripLabel1, Me.Comment, Me.ToolStripLabel2, Me.Recv, Me.Send, Me.Sends, Me.ToolStripLabel3, Me.Print, Me.ToolStripSeparator1, Me.tbExit, Me.ToolStripLabel4, Me.EEP, Me.EEPs, Me.ToolStripSeparator2, Me.ScreenCap, Me.ToolStripLabel9, Me.Parallel, Me.Primal, Me.ToolStripLabel5, Me.InputBitValue})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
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
        'ToolStripLabel1
        '
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'Comment
        '
        resources.ApplyResources(Me.Comment, "Comment")
        Me.Comment.Name = "Comment"
        '
        'ToolStripLabel2
        '
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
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
        'Sends
        '
        resources.ApplyResources(Me.Sends, "Sends")
        Me.Sends.Name = "Sends"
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
        'ToolStripLabel4
        '
        resources.ApplyResources(Me.ToolStripLabel4, "ToolStripLabel4")
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        '
        'EEP
        '
        resources.ApplyResources(Me.EEP, "EEP")
        Me.EEP.Name = "EEP"
        '
        'EEPs
        '
        resources.ApplyResources(Me.EEPs, "EEPs")
        Me.EEPs.Name = "EEPs"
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
        'Parallel
        '
        resources.ApplyResources(Me.Parallel, "Parallel")
        Me.Parallel.Name = "Parallel"
        '
        'Primal
        '
        resources.ApplyResources(Me.Primal, "Primal")
        Me.Primal.Name = "Primal"
        '
        'ToolStripLabel5
        '
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        '
        'InputBitValue
        '
        resources.ApplyResources(Me.InputBitValue, "InputBitValue")
        Me.InputBitValue.Name = "InputBitValue"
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
        'TimReDisp
        '
        Me.TimReDisp.Interval = 10
        '
        'TimDispDataSource
        '
        Me.TimDispDataSource.Interval = 10
        '
        'TimReShow
        '
        Me.TimReShow.Interval = 10
        '
        'TimShowValidAfterBoot
        '
        Me.TimShowValidAfterBoot.Interval = 10
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'TimReSize
        '
        Me.TimReSize.Interval = 10
        '
        'FrmPara
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.cmbTheme)
        Me.Controls.Add(Me.trvFile)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmPara"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Color_Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
