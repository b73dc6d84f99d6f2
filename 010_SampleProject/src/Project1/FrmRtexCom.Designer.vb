Namespace Project1
Partial Class FrmRtexCom
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRtexCom))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.dgvSetting = New FrmRtexCom.DataGridViewExRTEX()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdUpdVal = New System.Windows.Forms.Button()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiDashiOya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmKiTeiChi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSokuTei = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyuComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.Read = New System.Windows.Forms.ToolStripButton()
        Me.Write = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.Comment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.Recv = New System.Windows.Forms.ToolStripButton()
        Me.Send = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.EEP = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.Mesure = New System.Windows.Forms.ToolStripButton()
        Me.Off = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel9 = New System.Windows.Forms.ToolStripLabel()
        Me.pnlCycle = New System.Windows.Forms.Panel()
        Me.lblMonitorNote = New System.Windows.Forms.Label()
        Me.grbCycleMon = New System.Windows.Forms.GroupBox()
        Me.lblCycleData_Now = New System.Windows.Forms.Label()
        Me.chbCycleAutoStop = New System.Windows.Forms.CheckBox()
        Me.tlpCycleSet_1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCycleTitle_1 = New System.Windows.Forms.Label()
        Me.lblCycleData_1 = New System.Windows.Forms.Label()
        Me.lblCycleUnit_1 = New System.Windows.Forms.Label()
        Me.tlpCycleSet_2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCycleTitle_2 = New System.Windows.Forms.Label()
        Me.lblCycleData_2 = New System.Windows.Forms.Label()
        Me.lblCycleUnit_2 = New System.Windows.Forms.Label()
        Me.tlpCycleSet_3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCycleTitle_3 = New System.Windows.Forms.Label()
        Me.lblCycleData_3 = New System.Windows.Forms.Label()
        Me.lblCycleUnit_3 = New System.Windows.Forms.Label()
        Me.grbCycleInfo = New System.Windows.Forms.GroupBox()
        Me.lblCycleNote = New System.Windows.Forms.Label()
        Me.tlpCycleSet_4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCycleTitle_4 = New System.Windows.Forms.Label()
        Me.lblCycleData_4 = New System.Windows.Forms.Label()
        Me.lblCycleUnit_4 = New System.Windows.Forms.Label()
        Me.chbInclude = New System.Windows.Forms.CheckBox()
        Me.tlpCycleSet_5 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblCycleTitle_5 = New System.Windows.Forms.Label()
        Me.lblCycleData_5 = New System.Windows.Forms.Label()
        Me.lblCycleUnit_5 = New System.Windows.Forms.Label()
        Me.picCycleMon = New System.Windows.Forms.Panel()
        Me.lblCycleInfo = New System.Windows.Forms.Label()
        Me.TabRTEX = New System.Windows.Forms.TabControl()
        Me.tpSetting = New System.Windows.Forms.TabPage()
        Me.pnlBasic = New System.Windows.Forms.Panel()
        Me.lblComRate = New System.Windows.Forms.Label()
        Me.cmbComRate = New System.Windows.Forms.ComboBox()
        Me.tpCycle = New System.Windows.Forms.TabPage()
        Me.pnlRtexCom = New System.Windows.Forms.Panel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TimPolling = New System.Windows.Forms.Timer(Me.components)
        Me.TimReDraw = New System.Windows.Forms.Timer(Me.components)
        Me.TimMsg = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowInit = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowDataSource = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowNotSend = New System.Windows.Forms.Timer(Me.components)
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.dgvSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.pnlCycle.SuspendLayout()
        Me.grbCycleMon.SuspendLayout()
        Me.tlpCycleSet_1.SuspendLayout()
        Me.tlpCycleSet_2.SuspendLayout()
        Me.tlpCycleSet_3.SuspendLayout()
        Me.grbCycleInfo.SuspendLayout()
        Me.tlpCycleSet_4.SuspendLayout()
        Me.tlpCycleSet_5.SuspendLayout()
        Me.TabRTEX.SuspendLayout()
        Me.tpSetting.SuspendLayout()
        Me.pnlBasic.SuspendLayout()
        Me.tpCycle.SuspendLayout()
        Me.pnlRtexCom.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.dgvSetting)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel1, CType(resources.GetObject("SplitContainer1.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.txtMsg)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1.Panel2, CType(resources.GetObject("SplitContainer1.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer1, CType(resources.GetObject("SplitContainer1.ShowHelp"), Boolean))
        '
        'dgvSetting
        '
        Me.dgvSetting.AllowUserToAddRows = False
        Me.dgvSetting.AllowUserToDeleteRows = False
        Me.dgvSetting.AllowUserToResizeRows = False
        Me.dgvSetting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvSetting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvSetting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvSetting, "dgvSetting")
        Me.dgvSetting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvSetting.MultiSelect = False
        Me.dgvSetting.Name = "dgvSetting"
        Me.dgvSetting.RowTemplate.Height = 21
        Me.dgvSetting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSetting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvSetting, CType(resources.GetObject("dgvSetting.ShowHelp"), Boolean))
        '
        'txtMsg
        '
        Me.txtMsg.AcceptsReturn = True
        Me.txtMsg.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me.txtMsg, "txtMsg")
        Me.txtMsg.ForeColor = System.Drawing.Color.Black
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.txtMsg, CType(resources.GetObject("txtMsg.ShowHelp"), Boolean))
        '
        'CmdUpdVal
        '
        resources.ApplyResources(Me.CmdUpdVal, "CmdUpdVal")
        Me.CmdUpdVal.Name = "CmdUpdVal"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdVal, CType(resources.GetObject("CmdUpdVal.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdVal, resources.GetString("CmdUpdVal.ToolTip"))
        Me.CmdUpdVal.UseVisualStyleBackColor = False
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHenSyu})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZonOya, Me.MnuYomiDashiOya, Me.MnuTenSou, Me.MnuPrmKiTeiChi, Me.MnuSokuTei, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuHoZonOya
        '
        Me.MnuHoZonOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmHoZon})
        Me.MnuHoZonOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHoZonOya.MergeIndex = 0
        Me.MnuHoZonOya.Name = "MnuHoZonOya"
        resources.ApplyResources(Me.MnuHoZonOya, "MnuHoZonOya")
        '
        'MnuPrmHoZon
        '
        Me.MnuPrmHoZon.Name = "MnuPrmHoZon"
        resources.ApplyResources(Me.MnuPrmHoZon, "MnuPrmHoZon")
        '
        'MnuYomiDashiOya
        '
        Me.MnuYomiDashiOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmYomiDashi})
        resources.ApplyResources(Me.MnuYomiDashiOya, "MnuYomiDashiOya")
        Me.MnuYomiDashiOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuYomiDashiOya.MergeIndex = 1
        Me.MnuYomiDashiOya.Name = "MnuYomiDashiOya"
        '
        'MnuPrmYomiDashi
        '
        resources.ApplyResources(Me.MnuPrmYomiDashi, "MnuPrmYomiDashi")
        Me.MnuPrmYomiDashi.Name = "MnuPrmYomiDashi"
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuPrmSouShin, Me.MnuEepromKakiKomi})
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 2
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MnuPrmZyuShin
        '
        Me.MnuPrmZyuShin.Name = "MnuPrmZyuShin"
        resources.ApplyResources(Me.MnuPrmZyuShin, "MnuPrmZyuShin")
        '
        'MnuPrmSouShin
        '
        Me.MnuPrmSouShin.Name = "MnuPrmSouShin"
        resources.ApplyResources(Me.MnuPrmSouShin, "MnuPrmSouShin")
        '
        'MnuEepromKakiKomi
        '
        Me.MnuEepromKakiKomi.Name = "MnuEepromKakiKomi"
        resources.ApplyResources(Me.MnuEepromKakiKomi, "MnuEepromKakiKomi")
        '
        'MnuPrmKiTeiChi
        '
        resources.ApplyResources(Me.MnuPrmKiTeiChi, "MnuPrmKiTeiChi")
        Me.MnuPrmKiTeiChi.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuPrmKiTeiChi.MergeIndex = 3
        Me.MnuPrmKiTeiChi.Name = "MnuPrmKiTeiChi"
        '
        'MnuSokuTei
        '
        Me.MnuSokuTei.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuSokuTei.MergeIndex = 4
        Me.MnuSokuTei.Name = "MnuSokuTei"
        resources.ApplyResources(Me.MnuSokuTei, "MnuSokuTei")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 5
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'MnuHenSyu
        '
        Me.MnuHenSyu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHenSyuComment})
        resources.ApplyResources(Me.MnuHenSyu, "MnuHenSyu")
        Me.MnuHenSyu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHenSyu.MergeIndex = 1
        Me.MnuHenSyu.Name = "MnuHenSyu"
        '
        'MnuHenSyuComment
        '
        resources.ApplyResources(Me.MnuHenSyuComment, "MnuHenSyuComment")
        Me.MnuHenSyuComment.Name = "MnuHenSyuComment"
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Read, Me.Write, Me.ToolStripLabel1, Me.Comment, Me.ToolStripLabel2, Me.Recv, Me.Send, Me.ToolStripLabel3, Me.tbExit, Me.ToolStripLabel4, Me.EEP, Me.ToolStripSeparator1, Me.ScreenCap, Me.ToolStripSeparator2, Me.Mesure, Me.Off, Me.ToolStripLabel9})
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
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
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
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.AutoToolTip = False
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'Mesure
        '
        resources.ApplyResources(Me.Mesure, "Mesure")
        Me.Mesure.Name = "Mesure"
        '
        'Off
        '
        resources.ApplyResources(Me.Off, "Off")
        Me.Off.Name = "Off"
        '
        'ToolStripLabel9
        '
        resources.ApplyResources(Me.ToolStripLabel9, "ToolStripLabel9")
        Me.ToolStripLabel9.Name = "ToolStripLabel9"
        '
        'pnlCycle
        '
        Me.pnlCycle.BackColor = System.Drawing.SystemColors.Control
        Me.pnlCycle.Controls.Add(Me.lblMonitorNote)
        Me.pnlCycle.Controls.Add(Me.grbCycleMon)
        Me.pnlCycle.Controls.Add(Me.grbCycleInfo)
        resources.ApplyResources(Me.pnlCycle, "pnlCycle")
        Me.pnlCycle.Name = "pnlCycle"
        Me.HelpProvider1.SetShowHelp(Me.pnlCycle, CType(resources.GetObject("pnlCycle.ShowHelp"), Boolean))
        '
        'lblMonitorNote
        '
        resources.ApplyResources(Me.lblMonitorNote, "lblMonitorNote")
        Me.lblMonitorNote.Name = "lblMonitorNote"
        Me.HelpProvider1.SetShowHelp(Me.lblMonitorNote, CType(resources.GetObject("lblMonitorNote.ShowHelp"), Boolean))
        '
        'grbCycleMon
        '
        Me.grbCycleMon.Controls.Add(Me.lblCycleData_Now)
        Me.grbCycleMon.Controls.Add(Me.chbCycleAutoStop)
        Me.grbCycleMon.Controls.Add(Me.tlpCycleSet_1)
        Me.grbCycleMon.Controls.Add(Me.tlpCycleSet_2)
        Me.grbCycleMon.Controls.Add(Me.tlpCycleSet_3)
        resources.ApplyResources(Me.grbCycleMon, "grbCycleMon")
        Me.grbCycleMon.Name = "grbCycleMon"
        Me.HelpProvider1.SetShowHelp(Me.grbCycleMon, CType(resources.GetObject("grbCycleMon.ShowHelp"), Boolean))
        Me.grbCycleMon.TabStop = False
        '
        'lblCycleData_Now
        '
        resources.ApplyResources(Me.lblCycleData_Now, "lblCycleData_Now")
        Me.lblCycleData_Now.Name = "lblCycleData_Now"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_Now, CType(resources.GetObject("lblCycleData_Now.ShowHelp"), Boolean))
        '
        'chbCycleAutoStop
        '
        Me.chbCycleAutoStop.AutoEllipsis = True
        resources.ApplyResources(Me.chbCycleAutoStop, "chbCycleAutoStop")
        Me.chbCycleAutoStop.Name = "chbCycleAutoStop"
        Me.HelpProvider1.SetShowHelp(Me.chbCycleAutoStop, CType(resources.GetObject("chbCycleAutoStop.ShowHelp"), Boolean))
        Me.chbCycleAutoStop.UseVisualStyleBackColor = True
        '
        'tlpCycleSet_1
        '
        resources.ApplyResources(Me.tlpCycleSet_1, "tlpCycleSet_1")
        Me.tlpCycleSet_1.Controls.Add(Me.lblCycleTitle_1, 0, 0)
        Me.tlpCycleSet_1.Controls.Add(Me.lblCycleData_1, 1, 0)
        Me.tlpCycleSet_1.Controls.Add(Me.lblCycleUnit_1, 2, 0)
        Me.tlpCycleSet_1.Name = "tlpCycleSet_1"
        Me.HelpProvider1.SetShowHelp(Me.tlpCycleSet_1, CType(resources.GetObject("tlpCycleSet_1.ShowHelp"), Boolean))
        '
        'lblCycleTitle_1
        '
        resources.ApplyResources(Me.lblCycleTitle_1, "lblCycleTitle_1")
        Me.lblCycleTitle_1.Name = "lblCycleTitle_1"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleTitle_1, CType(resources.GetObject("lblCycleTitle_1.ShowHelp"), Boolean))
        '
        'lblCycleData_1
        '
        Me.lblCycleData_1.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleData_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCycleData_1, "lblCycleData_1")
        Me.lblCycleData_1.Name = "lblCycleData_1"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_1, CType(resources.GetObject("lblCycleData_1.ShowHelp"), Boolean))
        '
        'lblCycleUnit_1
        '
        resources.ApplyResources(Me.lblCycleUnit_1, "lblCycleUnit_1")
        Me.lblCycleUnit_1.Name = "lblCycleUnit_1"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleUnit_1, CType(resources.GetObject("lblCycleUnit_1.ShowHelp"), Boolean))
        '
        'tlpCycleSet_2
        '
        resources.ApplyResources(Me.tlpCycleSet_2, "tlpCycleSet_2")
        Me.tlpCycleSet_2.Controls.Add(Me.lblCycleTitle_2, 0, 0)
        Me.tlpCycleSet_2.Controls.Add(Me.lblCycleData_2, 1, 0)
        Me.tlpCycleSet_2.Controls.Add(Me.lblCycleUnit_2, 2, 0)
        Me.tlpCycleSet_2.Name = "tlpCycleSet_2"
        Me.HelpProvider1.SetShowHelp(Me.tlpCycleSet_2, CType(resources.GetObject("tlpCycleSet_2.ShowHelp"), Boolean))
        '
        'lblCycleTitle_2
        '
        resources.ApplyResources(Me.lblCycleTitle_2, "lblCycleTitle_2")
        Me.lblCycleTitle_2.Name = "lblCycleTitle_2"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleTitle_2, CType(resources.GetObject("lblCycleTitle_2.ShowHelp"), Boolean))
        '
        'lblCycleData_2
        '
        Me.lblCycleData_2.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleData_2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCycleData_2, "lblCycleData_2")
        Me.lblCycleData_2.Name = "lblCycleData_2"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_2, CType(resources.GetObject("lblCycleData_2.ShowHelp"), Boolean))
        '
        'lblCycleUnit_2
        '
        resources.ApplyResources(Me.lblCycleUnit_2, "lblCycleUnit_2")
        Me.lblCycleUnit_2.Name = "lblCycleUnit_2"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleUnit_2, CType(resources.GetObject("lblCycleUnit_2.ShowHelp"), Boolean))
        '
        'tlpCycleSet_3
        '
        resources.ApplyResources(Me.tlpCycleSet_3, "tlpCycleSet_3")
        Me.tlpCycleSet_3.Controls.Add(Me.lblCycleTitle_3, 0, 0)
        Me.tlpCycleSet_3.Controls.Add(Me.lblCycleData_3, 1, 0)
        Me.tlpCycleSet_3.Controls.Add(Me.lblCycleUnit_3, 2, 0)
        Me.tlpCycleSet_3.Name = "tlpCycleSet_3"
        Me.HelpProvider1.SetShowHelp(Me.tlpCycleSet_3, CType(resources.GetObject("tlpCycleSet_3.ShowHelp"), Boolean))
        '
        'lblCycleTitle_3
        '
        resources.ApplyResources(Me.lblCycleTitle_3, "lblCycleTitle_3")
        Me.lblCycleTitle_3.Name = "lblCycleTitle_3"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleTitle_3, CType(resources.GetObject("lblCycleTitle_3.ShowHelp"), Boolean))
        '
        'lblCycleData_3
        '
        Me.lblCycleData_3.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleData_3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCycleData_3, "lblCycleData_3")
        Me.lblCycleData_3.Name = "lblCycleData_3"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_3, CType(resources.GetObject("lblCycleData_3.ShowHelp"), Boolean))
        '
        'lblCycleUnit_3
        '
        resources.ApplyResources(Me.lblCycleUnit_3, "lblCycleUnit_3")
        Me.lblCycleUnit_3.Name = "lblCycleUnit_3"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleUnit_3, CType(resources.GetObject("lblCycleUnit_3.ShowHelp"), Boolean))
        '
        'grbCycleInfo
        '
        Me.grbCycleInfo.Controls.Add(Me.lblCycleNote)
        Me.grbCycleInfo.Controls.Add(Me.tlpCycleSet_4)
        Me.grbCycleInfo.Controls.Add(Me.chbInclude)
        Me.grbCycleInfo.Controls.Add(Me.tlpCycleSet_5)
        Me.grbCycleInfo.Controls.Add(Me.picCycleMon)
        Me.grbCycleInfo.Controls.Add(Me.lblCycleInfo)
        resources.ApplyResources(Me.grbCycleInfo, "grbCycleInfo")
        Me.grbCycleInfo.Name = "grbCycleInfo"
        Me.HelpProvider1.SetShowHelp(Me.grbCycleInfo, CType(resources.GetObject("grbCycleInfo.ShowHelp"), Boolean))
        Me.grbCycleInfo.TabStop = False
        '
        'lblCycleNote
        '
        resources.ApplyResources(Me.lblCycleNote, "lblCycleNote")
        Me.lblCycleNote.Name = "lblCycleNote"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleNote, CType(resources.GetObject("lblCycleNote.ShowHelp"), Boolean))
        '
        'tlpCycleSet_4
        '
        resources.ApplyResources(Me.tlpCycleSet_4, "tlpCycleSet_4")
        Me.tlpCycleSet_4.Controls.Add(Me.lblCycleTitle_4, 0, 0)
        Me.tlpCycleSet_4.Controls.Add(Me.lblCycleData_4, 1, 0)
        Me.tlpCycleSet_4.Controls.Add(Me.lblCycleUnit_4, 2, 0)
        Me.tlpCycleSet_4.Name = "tlpCycleSet_4"
        Me.HelpProvider1.SetShowHelp(Me.tlpCycleSet_4, CType(resources.GetObject("tlpCycleSet_4.ShowHelp"), Boolean))
        '
        'lblCycleTitle_4
        '
        resources.ApplyResources(Me.lblCycleTitle_4, "lblCycleTitle_4")
        Me.lblCycleTitle_4.Name = "lblCycleTitle_4"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleTitle_4, CType(resources.GetObject("lblCycleTitle_4.ShowHelp"), Boolean))
        '
        'lblCycleData_4
        '
        Me.lblCycleData_4.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleData_4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCycleData_4, "lblCycleData_4")
        Me.lblCycleData_4.Name = "lblCycleData_4"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_4, CType(resources.GetObject("lblCycleData_4.ShowHelp"), Boolean))
        '
        'lblCycleUnit_4
        '
        resources.ApplyResources(Me.lblCycleUnit_4, "lblCycleUnit_4")
        Me.lblCycleUnit_4.Name = "lblCycleUnit_4"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleUnit_4, CType(resources.GetObject("lblCycleUnit_4.ShowHelp"), Boolean))
        '
        'chbInclude
        '
        resources.ApplyResources(Me.chbInclude, "chbInclude")
        Me.chbInclude.Name = "chbInclude"
        Me.HelpProvider1.SetShowHelp(Me.chbInclude, CType(resources.GetObject("chbInclude.ShowHelp"), Boolean))
        Me.chbInclude.UseVisualStyleBackColor = True
        '
        'tlpCycleSet_5
        '
        resources.ApplyResources(Me.tlpCycleSet_5, "tlpCycleSet_5")
        Me.tlpCycleSet_5.Controls.Add(Me.lblCycleTitle_5, 0, 0)
        Me.tlpCycleSet_5.Controls.Add(Me.lblCycleData_5, 1, 0)
        Me.tlpCycleSet_5.Controls.Add(Me.lblCycleUnit_5, 2, 0)
        Me.tlpCycleSet_5.Name = "tlpCycleSet_5"
        Me.HelpProvider1.SetShowHelp(Me.tlpCycleSet_5, CType(resources.GetObject("tlpCycleSet_5.ShowHelp"), Boolean))
        '
        'lblCycleTitle_5
        '
        resources.ApplyResources(Me.lblCycleTitle_5, "lblCycleTitle_5")
        Me.lblCycleTitle_5.Name = "lblCycleTitle_5"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleTitle_5, CType(resources.GetObject("lblCycleTitle_5.ShowHelp"), Boolean))
        '
        'lblCycleData_5
        '
        Me.lblCycleData_5.BackColor = System.Drawing.SystemColors.Control
        Me.lblCycleData_5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblCycleData_5, "lblCycleData_5")
        Me.lblCycleData_5.Name = "lblCycleData_5"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleData_5, CType(resources.GetObject("lblCycleData_5.ShowHelp"), Boolean))
        '
        'lblCycleUnit_5
        '
        resources.ApplyResources(Me.lblCycleUnit_5, "lblCycleUnit_5")
        Me.lblCycleUnit_5.Name = "lblCycleUnit_5"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleUnit_5, CType(resources.GetObject("lblCycleUnit_5.ShowHelp"), Boolean))
        '
        'picCycleMon
        '
        resources.ApplyResources(Me.picCycleMon, "picCycleMon")
        Me.picCycleMon.Name = "picCycleMon"
        Me.HelpProvider1.SetShowHelp(Me.picCycleMon, CType(resources.GetObject("picCycleMon.ShowHelp"), Boolean))
        '
        'lblCycleInfo
        '
        resources.ApplyResources(Me.lblCycleInfo, "lblCycleInfo")
        Me.lblCycleInfo.Name = "lblCycleInfo"
        Me.HelpProvider1.SetShowHelp(Me.lblCycleInfo, CType(resources.GetObject("lblCycleInfo.ShowHelp"), Boolean))
        '
        'TabRTEX
        '
        resources.ApplyResources(Me.TabRTEX, "TabRTEX")
        Me.TabRTEX.Controls.Add(Me.tpSetting)
        Me.TabRTEX.Controls.Add(Me.tpCycle)
        Me.TabRTEX.Name = "TabRTEX"
        Me.TabRTEX.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TabRTEX, CType(resources.GetObject("TabRTEX.ShowHelp"), Boolean))
        '
        'tpSetting
        '
        Me.tpSetting.Controls.Add(Me.pnlBasic)
        resources.ApplyResources(Me.tpSetting, "tpSetting")
        Me.tpSetting.Name = "tpSetting"
        Me.HelpProvider1.SetShowHelp(Me.tpSetting, CType(resources.GetObject("tpSetting.ShowHelp"), Boolean))
        Me.tpSetting.UseVisualStyleBackColor = True
        '
        'pnlBasic
        '
        Me.pnlBasic.BackColor = System.Drawing.SystemColors.Control
        Me.pnlBasic.Controls.Add(Me.SplitContainer1)
        Me.pnlBasic.Controls.Add(Me.CmdUpdVal)
        Me.pnlBasic.Controls.Add(Me.lblComRate)
        Me.pnlBasic.Controls.Add(Me.cmbComRate)
        resources.ApplyResources(Me.pnlBasic, "pnlBasic")
        Me.pnlBasic.Name = "pnlBasic"
        Me.HelpProvider1.SetShowHelp(Me.pnlBasic, CType(resources.GetObject("pnlBasic.ShowHelp"), Boolean))
        '
        'lblComRate
        '
        resources.ApplyResources(Me.lblComRate, "lblComRate")
        Me.lblComRate.Name = "lblComRate"
        Me.HelpProvider1.SetShowHelp(Me.lblComRate, CType(resources.GetObject("lblComRate.ShowHelp"), Boolean))
        '
        'cmbComRate
        '
        Me.cmbComRate.FormattingEnabled = True
        resources.ApplyResources(Me.cmbComRate, "cmbComRate")
        Me.cmbComRate.Name = "cmbComRate"
        Me.HelpProvider1.SetShowHelp(Me.cmbComRate, CType(resources.GetObject("cmbComRate.ShowHelp"), Boolean))
        '
        'tpCycle
        '
        Me.tpCycle.Controls.Add(Me.pnlCycle)
        resources.ApplyResources(Me.tpCycle, "tpCycle")
        Me.tpCycle.Name = "tpCycle"
        Me.HelpProvider1.SetShowHelp(Me.tpCycle, CType(resources.GetObject("tpCycle.ShowHelp"), Boolean))
        Me.tpCycle.UseVisualStyleBackColor = True
        '
        'pnlRtexCom
        '
        resources.ApplyResources(Me.pnlRtexCom, "pnlRtexCom")
        Me.pnlRtexCom.Controls.Add(Me.TabRTEX)
        Me.pnlRtexCom.Name = "pnlRtexCom"
        Me.HelpProvider1.SetShowHelp(Me.pnlRtexCom, CType(resources.GetObject("pnlRtexCom.ShowHelp"), Boolean))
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
        Me.ImageList1.Images.SetKeyName(5, "USREEP.ICO")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "Escape.ICO")
        Me.ImageList1.Images.SetKeyName(8, "Camera.ICO")
        '
        'TimPolling
        '
        Me.TimPolling.Interval = mCycle_Time_1000
        '
        'TimReDraw
        '
        Me.TimReDraw.Interval = 10
        '
        'TimMsg
        '
        Me.TimMsg.Interval = 10
        '
        'TimShowInit
        '
        Me.TimShowInit.Interval = 10
        '
        'TimShowDataSource
        '
        Me.TimShowDataSource.Interval = 10
        '
        'TimShowNotSend
        '
        Me.TimShowNotSend.Interval = 10
        '
        'TimReDisp
        '
        Me.TimReDisp.Interval = 10
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmRtexCom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.pnlRtexCom)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRtexCom"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TopMost = True
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.dgvSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.pnlCycle.ResumeLayout(False)
        Me.grbCycleMon.ResumeLayout(False)
        Me.tlpCycleSet_1.ResumeLayout(False)
        Me.tlpCycleSet_2.ResumeLayout(False)
        Me.tlpCycleSet_3.ResumeLayout(False)
        Me.grbCycleInfo.ResumeLayout(False)
        Me.grbCycleInfo.PerformLayout()
        Me.tlpCycleSet_4.ResumeLayout(False)
        Me.tlpCycleSet_5.ResumeLayout(False)
        Me.TabRTEX.ResumeLayout(False)
        Me.tpSetting.ResumeLayout(False)
        Me.pnlBasic.ResumeLayout(False)
        Me.tpCycle.ResumeLayout(False)
        Me.pnlRtexCom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
