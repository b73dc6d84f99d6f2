Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBlockMonitor
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlockMonitor))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.PnlBlockMonitor = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlInp = New System.Windows.Forms.Panel()
        Me.tcInpData = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.dvgInpDataDI = New Project1.DataGridViewEx()
        Me.dvgCIPinNameDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIConnectorDI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.dvgInpDataLI = New Project1.DataGridViewEx()
        Me.dvgCIPinNameLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignLI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlExp = New System.Windows.Forms.Panel()
        Me.tcExpData = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.dvgExpDataDO = New Project1.DataGridViewEx()
        Me.dvgCOPinNameDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOPinNoDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOPinSignDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOConnectorDO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.dvgExpDataLO = New Project1.DataGridViewEx()
        Me.dvgCIPinNameLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinNoLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPinSignLO = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnlBlock = New System.Windows.Forms.Panel()
        Me.lblBlockAct = New System.Windows.Forms.Label()
        Me.dgvBlockAct = New System.Windows.Forms.DataGridView()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimGetDate = New System.Windows.Forms.Timer(Me.components)
        Me.PnlBlockMonitor.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.pnlInp.SuspendLayout()
        Me.tcInpData.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.dvgInpDataDI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dvgInpDataLI, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlExp.SuspendLayout()
        Me.tcExpData.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.dvgExpDataDO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.dvgExpDataLO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBlock.SuspendLayout()
        CType(Me.dgvBlockAct, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.PnlBlockMonitor.Controls.Add(Me.TableLayoutPanel1)
        resources.ApplyResources(Me.PnlBlockMonitor, "PnlBlockMonitor")
        Me.PnlBlockMonitor.Name = "PnlBlockMonitor"
        Me.HelpProvider1.SetShowHelp(Me.PnlBlockMonitor, CType(resources.GetObject("PnlBlockMonitor.ShowHelp"), Boolean))
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.pnlInp, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlExp, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.pnlBlock, 0, 1)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'pnlInp
        '
        Me.pnlInp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInp.Controls.Add(Me.tcInpData)
        resources.ApplyResources(Me.pnlInp, "pnlInp")
        Me.pnlInp.Name = "pnlInp"
        Me.HelpProvider1.SetShowHelp(Me.pnlInp, CType(resources.GetObject("pnlInp.ShowHelp"), Boolean))
        '
        'tcInpData
        '
        Me.tcInpData.Controls.Add(Me.TabPage1)
        Me.tcInpData.Controls.Add(Me.TabPage2)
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
        'pnlExp
        '
        Me.pnlExp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlExp.Controls.Add(Me.tcExpData)
        resources.ApplyResources(Me.pnlExp, "pnlExp")
        Me.pnlExp.Name = "pnlExp"
        Me.HelpProvider1.SetShowHelp(Me.pnlExp, CType(resources.GetObject("pnlExp.ShowHelp"), Boolean))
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
        Me.TabPage5.Controls.Add(Me.dvgExpDataDO)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, CType(resources.GetObject("TabPage5.ShowHelp"), Boolean))
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'dvgExpDataDO
        '
        Me.dvgExpDataDO.AllowUserToAddRows = False
        Me.dvgExpDataDO.AllowUserToDeleteRows = False
        Me.dvgExpDataDO.AllowUserToResizeRows = False
        Me.dvgExpDataDO.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgExpDataDO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgExpDataDO.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgExpDataDO.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCOPinNameDO, Me.dvgCOPinNoDO, Me.dvgCOPinSignDO, Me.dvgCOConnectorDO})
        resources.ApplyResources(Me.dvgExpDataDO, "dvgExpDataDO")
        Me.dvgExpDataDO.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgExpDataDO.MultiSelect = False
        Me.dvgExpDataDO.Name = "dvgExpDataDO"
        Me.dvgExpDataDO.RowHeadersVisible = False
        Me.dvgExpDataDO.RowTemplate.Height = 21
        Me.dvgExpDataDO.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgExpDataDO, CType(resources.GetObject("dvgExpDataDO.ShowHelp"), Boolean))
        Me.dvgExpDataDO.TabStop = False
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
        'pnlBlock
        '
        Me.pnlBlock.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TableLayoutPanel1.SetColumnSpan(Me.pnlBlock, 2)
        Me.pnlBlock.Controls.Add(Me.lblBlockAct)
        Me.pnlBlock.Controls.Add(Me.dgvBlockAct)
        resources.ApplyResources(Me.pnlBlock, "pnlBlock")
        Me.pnlBlock.Name = "pnlBlock"
        Me.HelpProvider1.SetShowHelp(Me.pnlBlock, CType(resources.GetObject("pnlBlock.ShowHelp"), Boolean))
        '
        'lblBlockAct
        '
        resources.ApplyResources(Me.lblBlockAct, "lblBlockAct")
        Me.lblBlockAct.Name = "lblBlockAct"
        Me.HelpProvider1.SetShowHelp(Me.lblBlockAct, CType(resources.GetObject("lblBlockAct.ShowHelp"), Boolean))
        '
        'dgvBlockAct
        '
        Me.dgvBlockAct.AllowUserToAddRows = False
        Me.dgvBlockAct.AllowUserToDeleteRows = False
        Me.dgvBlockAct.AllowUserToResizeRows = False
        Me.dgvBlockAct.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.dgvBlockAct.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvBlockAct.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvBlockAct.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvBlockAct.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvBlockAct.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgvBlockAct, "dgvBlockAct")
        Me.dgvBlockAct.Name = "dgvBlockAct"
        Me.dgvBlockAct.ReadOnly = True
        Me.dgvBlockAct.RowTemplate.Height = 21
        Me.dgvBlockAct.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvBlockAct.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvBlockAct, CType(resources.GetObject("dgvBlockAct.ShowHelp"), Boolean))
        Me.dgvBlockAct.StandardTab = True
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
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 1
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'TimGetDate
        '
        Me.TimGetDate.Interval = 1000
        '
        'FrmBlockMonitor
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.PnlBlockMonitor)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlockMonitor"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.PnlBlockMonitor.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.pnlInp.ResumeLayout(False)
        Me.tcInpData.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.dvgInpDataDI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.dvgInpDataLI, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlExp.ResumeLayout(False)
        Me.tcExpData.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        CType(Me.dvgExpDataDO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        CType(Me.dvgExpDataLO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBlock.ResumeLayout(False)
        CType(Me.dgvBlockAct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents PnlBlockMonitor As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents pnlInp As System.Windows.Forms.Panel
    Friend WithEvents pnlExp As System.Windows.Forms.Panel
    Private WithEvents dgvBlockAct As System.Windows.Forms.DataGridView
    Friend WithEvents lblBlockAct As System.Windows.Forms.Label
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimGetDate As System.Windows.Forms.Timer
    Friend WithEvents pnlBlock As System.Windows.Forms.Panel
    Friend WithEvents tcInpData As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents dvgInpDataDI As Project1.DataGridViewEx
    Friend WithEvents dvgCIPinNameDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIConnectorDI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents dvgInpDataLI As Project1.DataGridViewEx
    Friend WithEvents dvgCIPinNameLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignLI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tcExpData As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents dvgExpDataDO As Project1.DataGridViewEx
    Friend WithEvents dvgCOPinNameDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOPinNoDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOPinSignDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOConnectorDO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents dvgExpDataLO As Project1.DataGridViewEx
    Friend WithEvents dvgCIPinNameLO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNoLO As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinSignLO As System.Windows.Forms.DataGridViewTextBoxColumn
#End Region
End Class
End Namespace
