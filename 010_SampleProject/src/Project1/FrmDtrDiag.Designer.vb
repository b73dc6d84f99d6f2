Namespace Project1
Partial Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDtrDiag))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblTorqueTime = New System.Windows.Forms.Label()
        Me.lblDecisionTime = New System.Windows.Forms.Label()
        Me.dgv_DiagMon_Torque = New DataGridViewEx()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuUsrPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.Recv = New System.Windows.Forms.ToolStripButton()
        Me.Send = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
        Me.tbExit = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.EEP = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.Pnl_Diagnosis1 = New System.Windows.Forms.Panel()
        Me.grbTorque = New System.Windows.Forms.GroupBox()
        Me.lblVelocity = New System.Windows.Forms.Label()
        Me.nudVelocity = New FrmDtrDiag.NumericUpDownEx2()
        Me.tblSlider00 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWarn00 = New System.Windows.Forms.Label()
        Me.lblNowValue00 = New System.Windows.Forms.Label()
        Me.PicSlider00 = New System.Windows.Forms.Panel()
        Me.lblSliderName00 = New System.Windows.Forms.Label()
        Me.lblLimitMax00 = New System.Windows.Forms.Label()
        Me.lblSliderUnit00 = New System.Windows.Forms.Label()
        Me.lblNowValueTxt00 = New System.Windows.Forms.Label()
        Me.nudLimitMax00 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblLimitMin00 = New System.Windows.Forms.Label()
        Me.nudLimitMin00 = New FrmDtrDiag.NumericUpDownEx2()
        Me.nudTorqueTime = New FrmDtrDiag.NumericUpDownEx2()
        Me.grbInertia = New System.Windows.Forms.GroupBox()
        Me.dgv_DiagMon_Inertia = New DataGridViewEx()
        Me.nudDecisionTime = New FrmDtrDiag.NumericUpDownEx2()
        Me.tblSlider04 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWarn04 = New System.Windows.Forms.Label()
        Me.lblNowValue04 = New System.Windows.Forms.Label()
        Me.PicSlider04 = New System.Windows.Forms.Panel()
        Me.lblSliderName04 = New System.Windows.Forms.Label()
        Me.lblLimitMax04 = New System.Windows.Forms.Label()
        Me.lblNowValueTxt04 = New System.Windows.Forms.Label()
        Me.nudLimitMax04 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblLimitMin04 = New System.Windows.Forms.Label()
        Me.lblSliderUnit04 = New System.Windows.Forms.Label()
        Me.nudLimitMin04 = New FrmDtrDiag.NumericUpDownEx2()
        Me.tblSlider03 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWarn03 = New System.Windows.Forms.Label()
        Me.lblNowValue03 = New System.Windows.Forms.Label()
        Me.PicSlider03 = New System.Windows.Forms.Panel()
        Me.lblSliderName03 = New System.Windows.Forms.Label()
        Me.lblLimitMax03 = New System.Windows.Forms.Label()
        Me.nudLimitMax03 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblNowValueTxt03 = New System.Windows.Forms.Label()
        Me.lblLimitMin03 = New System.Windows.Forms.Label()
        Me.lblSliderUnit03 = New System.Windows.Forms.Label()
        Me.nudLimitMin03 = New FrmDtrDiag.NumericUpDownEx2()
        Me.tblSlider02 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWarn02 = New System.Windows.Forms.Label()
        Me.lblNowValue02 = New System.Windows.Forms.Label()
        Me.PicSlider02 = New System.Windows.Forms.Panel()
        Me.lblSliderName02 = New System.Windows.Forms.Label()
        Me.lblSliderUnit02 = New System.Windows.Forms.Label()
        Me.lblNowValueTxt02 = New System.Windows.Forms.Label()
        Me.lblLimitMax02 = New System.Windows.Forms.Label()
        Me.nudLimitMax02 = New FrmDtrDiag.NumericUpDownEx2()
        Me.nudLimitMin02 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblLimitMin02 = New System.Windows.Forms.Label()
        Me.tblSlider01 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblWarn01 = New System.Windows.Forms.Label()
        Me.PicSlider01 = New System.Windows.Forms.Panel()
        Me.lblSliderName01 = New System.Windows.Forms.Label()
        Me.lblLimitMax01 = New System.Windows.Forms.Label()
        Me.nudLimitMax01 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblLimitMin01 = New System.Windows.Forms.Label()
        Me.nudLimitMin01 = New FrmDtrDiag.NumericUpDownEx2()
        Me.lblSliderUnit01 = New System.Windows.Forms.Label()
        Me.lblNowValueTxt01 = New System.Windows.Forms.Label()
        Me.lblNowValue01 = New System.Windows.Forms.Label()
        Me.grbSetting = New System.Windows.Forms.GroupBox()
        Me.rbtnEnable = New System.Windows.Forms.RadioButton()
        Me.rbtnDisable = New System.Windows.Forms.RadioButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.printDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimPolling = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowData = New System.Windows.Forms.Timer(Me.components)
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        CType(Me.dgv_DiagMon_Torque, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.Pnl_Diagnosis1.SuspendLayout()
        Me.grbTorque.SuspendLayout()
        CType(Me.nudVelocity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblSlider00.SuspendLayout()
        CType(Me.nudLimitMax00, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimitMin00, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTorqueTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbInertia.SuspendLayout()
        CType(Me.dgv_DiagMon_Inertia, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudDecisionTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblSlider04.SuspendLayout()
        CType(Me.nudLimitMax04, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimitMin04, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblSlider03.SuspendLayout()
        CType(Me.nudLimitMax03, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimitMin03, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblSlider02.SuspendLayout()
        CType(Me.nudLimitMax02, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimitMin02, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tblSlider01.SuspendLayout()
        CType(Me.nudLimitMax01, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudLimitMin01, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTorqueTime
        '
        resources.ApplyResources(Me.lblTorqueTime, "lblTorqueTime")
        Me.lblTorqueTime.Name = "lblTorqueTime"
        Me.HelpProvider1.SetShowHelp(Me.lblTorqueTime, CType(resources.GetObject("lblTorqueTime.ShowHelp"), Boolean))
        '
        'lblDecisionTime
        '
        resources.ApplyResources(Me.lblDecisionTime, "lblDecisionTime")
        Me.lblDecisionTime.Name = "lblDecisionTime"
        Me.HelpProvider1.SetShowHelp(Me.lblDecisionTime, CType(resources.GetObject("lblDecisionTime.ShowHelp"), Boolean))
        '
        'dgv_DiagMon_Torque
        '
        Me.dgv_DiagMon_Torque.AllowUserToAddRows = False
        Me.dgv_DiagMon_Torque.AllowUserToDeleteRows = False
        Me.dgv_DiagMon_Torque.AllowUserToResizeRows = False
        Me.dgv_DiagMon_Torque.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_DiagMon_Torque.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = AppFonts.MiddleFont(False)
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_DiagMon_Torque.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_DiagMon_Torque.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_DiagMon_Torque.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_DiagMon_Torque.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgv_DiagMon_Torque, "dgv_DiagMon_Torque")
        Me.dgv_DiagMon_Torque.Name = "dgv_DiagMon_Torque"
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_DiagMon_Torque.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_DiagMon_Torque.RowTemplate.Height = 20
        Me.dgv_DiagMon_Torque.RowTemplate.ReadOnly = True
        Me.dgv_DiagMon_Torque.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HelpProvider1.SetShowHelp(Me.dgv_DiagMon_Torque, CType(resources.GetObject("dgv_DiagMon_Torque.ShowHelp"), Boolean))
        Me.dgv_DiagMon_Torque.StandardTab = True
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
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuTenSou, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuUsrPrmSouShin, Me.MnuEepromKakiKomi})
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
        'MnuUsrPrmSouShin
        '
        Me.MnuUsrPrmSouShin.Name = "MnuUsrPrmSouShin"
        resources.ApplyResources(Me.MnuUsrPrmSouShin, "MnuUsrPrmSouShin")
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
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Recv, Me.Send, Me.ToolStripSeparator1, Me.tbExit, Me.ToolStripLabel4, Me.EEP, Me.ToolStripSeparator2, Me.ScreenCap})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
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
        'Pnl_Diagnosis1
        '
        Me.Pnl_Diagnosis1.BackColor = System.Drawing.SystemColors.Control
        Me.Pnl_Diagnosis1.Controls.Add(Me.grbTorque)
        Me.Pnl_Diagnosis1.Controls.Add(Me.grbInertia)
        resources.ApplyResources(Me.Pnl_Diagnosis1, "Pnl_Diagnosis1")
        Me.Pnl_Diagnosis1.Name = "Pnl_Diagnosis1"
        Me.HelpProvider1.SetShowHelp(Me.Pnl_Diagnosis1, CType(resources.GetObject("Pnl_Diagnosis1.ShowHelp"), Boolean))
        '
        'grbTorque
        '
        Me.grbTorque.Controls.Add(Me.lblVelocity)
        Me.grbTorque.Controls.Add(Me.lblTorqueTime)
        Me.grbTorque.Controls.Add(Me.nudVelocity)
        Me.grbTorque.Controls.Add(Me.tblSlider00)
        Me.grbTorque.Controls.Add(Me.dgv_DiagMon_Torque)
        Me.grbTorque.Controls.Add(Me.nudTorqueTime)
        resources.ApplyResources(Me.grbTorque, "grbTorque")
        Me.grbTorque.Name = "grbTorque"
        Me.HelpProvider1.SetShowHelp(Me.grbTorque, CType(resources.GetObject("grbTorque.ShowHelp"), Boolean))
        Me.grbTorque.TabStop = False
        '
        'lblVelocity
        '
        resources.ApplyResources(Me.lblVelocity, "lblVelocity")
        Me.lblVelocity.Name = "lblVelocity"
        Me.HelpProvider1.SetShowHelp(Me.lblVelocity, CType(resources.GetObject("lblVelocity.ShowHelp"), Boolean))
        '
        'nudVelocity
        '
        resources.ApplyResources(Me.nudVelocity, "nudVelocity")
        Me.nudVelocity.Name = "nudVelocity"
        Me.HelpProvider1.SetShowHelp(Me.nudVelocity, CType(resources.GetObject("nudVelocity.ShowHelp"), Boolean))
        '
        'tblSlider00
        '
        resources.ApplyResources(Me.tblSlider00, "tblSlider00")
        Me.tblSlider00.Controls.Add(Me.lblWarn00, 0, 8)
        Me.tblSlider00.Controls.Add(Me.lblNowValue00, 0, 7)
        Me.tblSlider00.Controls.Add(Me.PicSlider00, 1, 1)
        Me.tblSlider00.Controls.Add(Me.lblSliderName00, 0, 0)
        Me.tblSlider00.Controls.Add(Me.lblLimitMax00, 0, 1)
        Me.tblSlider00.Controls.Add(Me.lblSliderUnit00, 0, 5)
        Me.tblSlider00.Controls.Add(Me.lblNowValueTxt00, 0, 6)
        Me.tblSlider00.Controls.Add(Me.nudLimitMax00, 0, 2)
        Me.tblSlider00.Controls.Add(Me.lblLimitMin00, 0, 3)
        Me.tblSlider00.Controls.Add(Me.nudLimitMin00, 0, 4)
        Me.tblSlider00.Name = "tblSlider00"
        Me.HelpProvider1.SetShowHelp(Me.tblSlider00, CType(resources.GetObject("tblSlider00.ShowHelp"), Boolean))
        '
        'lblWarn00
        '
        resources.ApplyResources(Me.lblWarn00, "lblWarn00")
        Me.lblWarn00.Name = "lblWarn00"
        Me.HelpProvider1.SetShowHelp(Me.lblWarn00, CType(resources.GetObject("lblWarn00.ShowHelp"), Boolean))
        '
        'lblNowValue00
        '
        Me.lblNowValue00.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lblNowValue00, "lblNowValue00")
        Me.lblNowValue00.Name = "lblNowValue00"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValue00, CType(resources.GetObject("lblNowValue00.ShowHelp"), Boolean))
        '
        'PicSlider00
        '
        resources.ApplyResources(Me.PicSlider00, "PicSlider00")
        Me.PicSlider00.Name = "PicSlider00"
        Me.tblSlider00.SetRowSpan(Me.PicSlider00, 8)
        Me.HelpProvider1.SetShowHelp(Me.PicSlider00, CType(resources.GetObject("PicSlider00.ShowHelp"), Boolean))
        '
        'lblSliderName00
        '
        Me.lblSliderName00.AutoEllipsis = True
        Me.tblSlider00.SetColumnSpan(Me.lblSliderName00, 2)
        resources.ApplyResources(Me.lblSliderName00, "lblSliderName00")
        Me.lblSliderName00.Name = "lblSliderName00"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderName00, CType(resources.GetObject("lblSliderName00.ShowHelp"), Boolean))
        '
        'lblLimitMax00
        '
        resources.ApplyResources(Me.lblLimitMax00, "lblLimitMax00")
        Me.lblLimitMax00.Name = "lblLimitMax00"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMax00, CType(resources.GetObject("lblLimitMax00.ShowHelp"), Boolean))
        '
        'lblSliderUnit00
        '
        resources.ApplyResources(Me.lblSliderUnit00, "lblSliderUnit00")
        Me.lblSliderUnit00.Name = "lblSliderUnit00"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderUnit00, CType(resources.GetObject("lblSliderUnit00.ShowHelp"), Boolean))
        '
        'lblNowValueTxt00
        '
        resources.ApplyResources(Me.lblNowValueTxt00, "lblNowValueTxt00")
        Me.lblNowValueTxt00.Name = "lblNowValueTxt00"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValueTxt00, CType(resources.GetObject("lblNowValueTxt00.ShowHelp"), Boolean))
        '
        'nudLimitMax00
        '
        resources.ApplyResources(Me.nudLimitMax00, "nudLimitMax00")
        Me.nudLimitMax00.Name = "nudLimitMax00"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMax00, CType(resources.GetObject("nudLimitMax00.ShowHelp"), Boolean))
        '
        'lblLimitMin00
        '
        resources.ApplyResources(Me.lblLimitMin00, "lblLimitMin00")
        Me.lblLimitMin00.Name = "lblLimitMin00"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMin00, CType(resources.GetObject("lblLimitMin00.ShowHelp"), Boolean))
        '
        'nudLimitMin00
        '
        resources.ApplyResources(Me.nudLimitMin00, "nudLimitMin00")
        Me.nudLimitMin00.Name = "nudLimitMin00"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMin00, CType(resources.GetObject("nudLimitMin00.ShowHelp"), Boolean))
        '
        'nudTorqueTime
        '
        resources.ApplyResources(Me.nudTorqueTime, "nudTorqueTime")
        Me.nudTorqueTime.Name = "nudTorqueTime"
        Me.HelpProvider1.SetShowHelp(Me.nudTorqueTime, CType(resources.GetObject("nudTorqueTime.ShowHelp"), Boolean))
        '
        'grbInertia
        '
        Me.grbInertia.Controls.Add(Me.lblDecisionTime)
        Me.grbInertia.Controls.Add(Me.dgv_DiagMon_Inertia)
        Me.grbInertia.Controls.Add(Me.nudDecisionTime)
        Me.grbInertia.Controls.Add(Me.tblSlider04)
        Me.grbInertia.Controls.Add(Me.tblSlider03)
        Me.grbInertia.Controls.Add(Me.tblSlider02)
        Me.grbInertia.Controls.Add(Me.tblSlider01)
        resources.ApplyResources(Me.grbInertia, "grbInertia")
        Me.grbInertia.Name = "grbInertia"
        Me.HelpProvider1.SetShowHelp(Me.grbInertia, CType(resources.GetObject("grbInertia.ShowHelp"), Boolean))
        Me.grbInertia.TabStop = False
        '
        'dgv_DiagMon_Inertia
        '
        Me.dgv_DiagMon_Inertia.AllowUserToAddRows = False
        Me.dgv_DiagMon_Inertia.AllowUserToDeleteRows = False
        Me.dgv_DiagMon_Inertia.AllowUserToResizeRows = False
        Me.dgv_DiagMon_Inertia.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgv_DiagMon_Inertia.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = AppFonts.MiddleFont(False)
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_DiagMon_Inertia.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dgv_DiagMon_Inertia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_DiagMon_Inertia.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_DiagMon_Inertia.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgv_DiagMon_Inertia, "dgv_DiagMon_Inertia")
        Me.dgv_DiagMon_Inertia.Name = "dgv_DiagMon_Inertia"
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgv_DiagMon_Inertia.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.dgv_DiagMon_Inertia.RowTemplate.Height = 20
        Me.dgv_DiagMon_Inertia.RowTemplate.ReadOnly = True
        Me.dgv_DiagMon_Inertia.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.HelpProvider1.SetShowHelp(Me.dgv_DiagMon_Inertia, CType(resources.GetObject("dgv_DiagMon_Inertia.ShowHelp"), Boolean))
        Me.dgv_DiagMon_Inertia.StandardTab = True
        '
        'nudDecisionTime
        '
        resources.ApplyResources(Me.nudDecisionTime, "nudDecisionTime")
        Me.nudDecisionTime.Name = "nudDecisionTime"
        Me.HelpProvider1.SetShowHelp(Me.nudDecisionTime, CType(resources.GetObject("nudDecisionTime.ShowHelp"), Boolean))
        '
        'tblSlider04
        '
        resources.ApplyResources(Me.tblSlider04, "tblSlider04")
        Me.tblSlider04.Controls.Add(Me.lblWarn04, 0, 8)
        Me.tblSlider04.Controls.Add(Me.lblNowValue04, 0, 7)
        Me.tblSlider04.Controls.Add(Me.PicSlider04, 1, 1)
        Me.tblSlider04.Controls.Add(Me.lblSliderName04, 0, 0)
        Me.tblSlider04.Controls.Add(Me.lblLimitMax04, 0, 1)
        Me.tblSlider04.Controls.Add(Me.lblNowValueTxt04, 0, 6)
        Me.tblSlider04.Controls.Add(Me.nudLimitMax04, 0, 2)
        Me.tblSlider04.Controls.Add(Me.lblLimitMin04, 0, 3)
        Me.tblSlider04.Controls.Add(Me.lblSliderUnit04, 0, 5)
        Me.tblSlider04.Controls.Add(Me.nudLimitMin04, 0, 4)
        Me.tblSlider04.Name = "tblSlider04"
        Me.HelpProvider1.SetShowHelp(Me.tblSlider04, CType(resources.GetObject("tblSlider04.ShowHelp"), Boolean))
        '
        'lblWarn04
        '
        resources.ApplyResources(Me.lblWarn04, "lblWarn04")
        Me.lblWarn04.Name = "lblWarn04"
        Me.HelpProvider1.SetShowHelp(Me.lblWarn04, CType(resources.GetObject("lblWarn04.ShowHelp"), Boolean))
        '
        'lblNowValue04
        '
        Me.lblNowValue04.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lblNowValue04, "lblNowValue04")
        Me.lblNowValue04.Name = "lblNowValue04"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValue04, CType(resources.GetObject("lblNowValue04.ShowHelp"), Boolean))
        '
        'PicSlider04
        '
        resources.ApplyResources(Me.PicSlider04, "PicSlider04")
        Me.PicSlider04.Name = "PicSlider04"
        Me.tblSlider04.SetRowSpan(Me.PicSlider04, 8)
        Me.HelpProvider1.SetShowHelp(Me.PicSlider04, CType(resources.GetObject("PicSlider04.ShowHelp"), Boolean))
        '
        'lblSliderName04
        '
        Me.lblSliderName04.AutoEllipsis = True
        Me.tblSlider04.SetColumnSpan(Me.lblSliderName04, 2)
        resources.ApplyResources(Me.lblSliderName04, "lblSliderName04")
        Me.lblSliderName04.Name = "lblSliderName04"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderName04, CType(resources.GetObject("lblSliderName04.ShowHelp"), Boolean))
        '
        'lblLimitMax04
        '
        resources.ApplyResources(Me.lblLimitMax04, "lblLimitMax04")
        Me.lblLimitMax04.Name = "lblLimitMax04"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMax04, CType(resources.GetObject("lblLimitMax04.ShowHelp"), Boolean))
        '
        'lblNowValueTxt04
        '
        resources.ApplyResources(Me.lblNowValueTxt04, "lblNowValueTxt04")
        Me.lblNowValueTxt04.Name = "lblNowValueTxt04"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValueTxt04, CType(resources.GetObject("lblNowValueTxt04.ShowHelp"), Boolean))
        '
        'nudLimitMax04
        '
        resources.ApplyResources(Me.nudLimitMax04, "nudLimitMax04")
        Me.nudLimitMax04.Name = "nudLimitMax04"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMax04, CType(resources.GetObject("nudLimitMax04.ShowHelp"), Boolean))
        '
        'lblLimitMin04
        '
        resources.ApplyResources(Me.lblLimitMin04, "lblLimitMin04")
        Me.lblLimitMin04.Name = "lblLimitMin04"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMin04, CType(resources.GetObject("lblLimitMin04.ShowHelp"), Boolean))
        '
        'lblSliderUnit04
        '
        resources.ApplyResources(Me.lblSliderUnit04, "lblSliderUnit04")
        Me.lblSliderUnit04.Name = "lblSliderUnit04"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderUnit04, CType(resources.GetObject("lblSliderUnit04.ShowHelp"), Boolean))
        '
        'nudLimitMin04
        '
        resources.ApplyResources(Me.nudLimitMin04, "nudLimitMin04")
        Me.nudLimitMin04.Name = "nudLimitMin04"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMin04, CType(resources.GetObject("nudLimitMin04.ShowHelp"), Boolean))
        '
        'tblSlider03
        '
        resources.ApplyResources(Me.tblSlider03, "tblSlider03")
        Me.tblSlider03.Controls.Add(Me.lblWarn03, 0, 8)
        Me.tblSlider03.Controls.Add(Me.lblNowValue03, 0, 7)
        Me.tblSlider03.Controls.Add(Me.PicSlider03, 1, 1)
        Me.tblSlider03.Controls.Add(Me.lblSliderName03, 0, 0)
        Me.tblSlider03.Controls.Add(Me.lblLimitMax03, 0, 1)
        Me.tblSlider03.Controls.Add(Me.nudLimitMax03, 0, 2)
        Me.tblSlider03.Controls.Add(Me.lblNowValueTxt03, 0, 6)
        Me.tblSlider03.Controls.Add(Me.lblLimitMin03, 0, 3)
        Me.tblSlider03.Controls.Add(Me.lblSliderUnit03, 0, 5)
        Me.tblSlider03.Controls.Add(Me.nudLimitMin03, 0, 4)
        Me.tblSlider03.Name = "tblSlider03"
        Me.HelpProvider1.SetShowHelp(Me.tblSlider03, CType(resources.GetObject("tblSlider03.ShowHelp"), Boolean))
        '
        'lblWarn03
        '
        resources.ApplyResources(Me.lblWarn03, "lblWarn03")
        Me.lblWarn03.Name = "lblWarn03"
        Me.HelpProvider1.SetShowHelp(Me.lblWarn03, CType(resources.GetObject("lblWarn03.ShowHelp"), Boolean))
        '
        'lblNowValue03
        '
        Me.lblNowValue03.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lblNowValue03, "lblNowValue03")
        Me.lblNowValue03.Name = "lblNowValue03"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValue03, CType(resources.GetObject("lblNowValue03.ShowHelp"), Boolean))
        '
        'PicSlider03
        '
        resources.ApplyResources(Me.PicSlider03, "PicSlider03")
        Me.PicSlider03.Name = "PicSlider03"
        Me.tblSlider03.SetRowSpan(Me.PicSlider03, 8)
        Me.HelpProvider1.SetShowHelp(Me.PicSlider03, CType(resources.GetObject("PicSlider03.ShowHelp"), Boolean))
        '
        'lblSliderName03
        '
        Me.lblSliderName03.AutoEllipsis = True
        Me.tblSlider03.SetColumnSpan(Me.lblSliderName03, 2)
        resources.ApplyResources(Me.lblSliderName03, "lblSliderName03")
        Me.lblSliderName03.Name = "lblSliderName03"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderName03, CType(resources.GetObject("lblSliderName03.ShowHelp"), Boolean))
        '
        'lblLimitMax03
        '
        resources.ApplyResources(Me.lblLimitMax03, "lblLimitMax03")
        Me.lblLimitMax03.Name = "lblLimitMax03"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMax03, CType(resources.GetObject("lblLimitMax03.ShowHelp"), Boolean))
        '
        'nudLimitMax03
        '
        resources.ApplyResources(Me.nudLimitMax03, "nudLimitMax03")
        Me.nudLimitMax03.Name = "nudLimitMax03"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMax03, CType(resources.GetObject("nudLimitMax03.ShowHelp"), Boolean))
        '
        'lblNowValueTxt03
        '
        resources.ApplyResources(Me.lblNowValueTxt03, "lblNowValueTxt03")
        Me.lblNowValueTxt03.Name = "lblNowValueTxt03"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValueTxt03, CType(resources.GetObject("lblNowValueTxt03.ShowHelp"), Boolean))
        '
        'lblLimitMin03
        '
        resources.ApplyResources(Me.lblLimitMin03, "lblLimitMin03")
        Me.lblLimitMin03.Name = "lblLimitMin03"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMin03, CType(resources.GetObject("lblLimitMin03.ShowHelp"), Boolean))
        '
        'lblSliderUnit03
        '
        resources.ApplyResources(Me.lblSliderUnit03, "lblSliderUnit03")
        Me.lblSliderUnit03.Name = "lblSliderUnit03"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderUnit03, CType(resources.GetObject("lblSliderUnit03.ShowHelp"), Boolean))
        '
        'nudLimitMin03
        '
        resources.ApplyResources(Me.nudLimitMin03, "nudLimitMin03")
        Me.nudLimitMin03.Name = "nudLimitMin03"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMin03, CType(resources.GetObject("nudLimitMin03.ShowHelp"), Boolean))
        '
        'tblSlider02
        '
        resources.ApplyResources(Me.tblSlider02, "tblSlider02")
        Me.tblSlider02.Controls.Add(Me.lblWarn02, 0, 8)
        Me.tblSlider02.Controls.Add(Me.lblNowValue02, 0, 7)
        Me.tblSlider02.Controls.Add(Me.PicSlider02, 1, 1)
        Me.tblSlider02.Controls.Add(Me.lblSliderName02, 0, 0)
        Me.tblSlider02.Controls.Add(Me.lblSliderUnit02, 0, 5)
        Me.tblSlider02.Controls.Add(Me.lblNowValueTxt02, 0, 6)
        Me.tblSlider02.Controls.Add(Me.lblLimitMax02, 0, 1)
        Me.tblSlider02.Controls.Add(Me.nudLimitMax02, 0, 2)
        Me.tblSlider02.Controls.Add(Me.nudLimitMin02, 0, 4)
        Me.tblSlider02.Controls.Add(Me.lblLimitMin02, 0, 3)
        Me.tblSlider02.Name = "tblSlider02"
        Me.HelpProvider1.SetShowHelp(Me.tblSlider02, CType(resources.GetObject("tblSlider02.ShowHelp"), Boolean))
        '
        'lblWarn02
        '
        resources.ApplyResources(Me.lblWarn02, "lblWarn02")
        Me.lblWarn02.Name = "lblWarn02"
        Me.HelpProvider1.SetShowHelp(Me.lblWarn02, CType(resources.GetObject("lblWarn02.ShowHelp"), Boolean))
        '
        'lblNowValue02
        '
        Me.lblNowValue02.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lblNowValue02, "lblNowValue02")
        Me.lblNowValue02.Name = "lblNowValue02"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValue02, CType(resources.GetObject("lblNowValue02.ShowHelp"), Boolean))
        '
        'PicSlider02
        '
        resources.ApplyResources(Me.PicSlider02, "PicSlider02")
        Me.PicSlider02.Name = "PicSlider02"
        Me.tblSlider02.SetRowSpan(Me.PicSlider02, 8)
        Me.HelpProvider1.SetShowHelp(Me.PicSlider02, CType(resources.GetObject("PicSlider02.ShowHelp"), Boolean))
        '
        'lblSliderName02
        '
        Me.lblSliderName02.AutoEllipsis = True
        Me.tblSlider02.SetColumnSpan(Me.lblSliderName02, 2)
        resources.ApplyResources(Me.lblSliderName02, "lblSliderName02")
        Me.lblSliderName02.Name = "lblSliderName02"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderName02, CType(resources.GetObject("lblSliderName02.ShowHelp"), Boolean))
        '
        'lblSliderUnit02
        '
        resources.ApplyResources(Me.lblSliderUnit02, "lblSliderUnit02")
        Me.lblSliderUnit02.Name = "lblSliderUnit02"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderUnit02, CType(resources.GetObject("lblSliderUnit02.ShowHelp"), Boolean))
        '
        'lblNowValueTxt02
        '
        resources.ApplyResources(Me.lblNowValueTxt02, "lblNowValueTxt02")
        Me.lblNowValueTxt02.Name = "lblNowValueTxt02"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValueTxt02, CType(resources.GetObject("lblNowValueTxt02.ShowHelp"), Boolean))
        '
        'lblLimitMax02
        '
        resources.ApplyResources(Me.lblLimitMax02, "lblLimitMax02")
        Me.lblLimitMax02.Name = "lblLimitMax02"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMax02, CType(resources.GetObject("lblLimitMax02.ShowHelp"), Boolean))
        '
        'nudLimitMax02
        '
        resources.ApplyResources(Me.nudLimitMax02, "nudLimitMax02")
        Me.nudLimitMax02.Name = "nudLimitMax02"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMax02, CType(resources.GetObject("nudLimitMax02.ShowHelp"), Boolean))
        '
        'nudLimitMin02
        '
        resources.ApplyResources(Me.nudLimitMin02, "nudLimitMin02")
        Me.nudLimitMin02.Name = "nudLimitMin02"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMin02, CType(resources.GetObject("nudLimitMin02.ShowHelp"), Boolean))
        '
        'lblLimitMin02
        '
        resources.ApplyResources(Me.lblLimitMin02, "lblLimitMin02")
        Me.lblLimitMin02.Name = "lblLimitMin02"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMin02, CType(resources.GetObject("lblLimitMin02.ShowHelp"), Boolean))
        '
        'tblSlider01
        '
        resources.ApplyResources(Me.tblSlider01, "tblSlider01")
        Me.tblSlider01.Controls.Add(Me.lblWarn01, 0, 8)
        Me.tblSlider01.Controls.Add(Me.PicSlider01, 1, 1)
        Me.tblSlider01.Controls.Add(Me.lblSliderName01, 0, 0)
        Me.tblSlider01.Controls.Add(Me.lblLimitMax01, 0, 1)
        Me.tblSlider01.Controls.Add(Me.nudLimitMax01, 0, 2)
        Me.tblSlider01.Controls.Add(Me.lblLimitMin01, 0, 3)
        Me.tblSlider01.Controls.Add(Me.nudLimitMin01, 0, 4)
        Me.tblSlider01.Controls.Add(Me.lblSliderUnit01, 0, 5)
        Me.tblSlider01.Controls.Add(Me.lblNowValueTxt01, 0, 6)
        Me.tblSlider01.Controls.Add(Me.lblNowValue01, 0, 7)
        Me.tblSlider01.Name = "tblSlider01"
        Me.HelpProvider1.SetShowHelp(Me.tblSlider01, CType(resources.GetObject("tblSlider01.ShowHelp"), Boolean))
        '
        'lblWarn01
        '
        resources.ApplyResources(Me.lblWarn01, "lblWarn01")
        Me.lblWarn01.Name = "lblWarn01"
        Me.HelpProvider1.SetShowHelp(Me.lblWarn01, CType(resources.GetObject("lblWarn01.ShowHelp"), Boolean))
        '
        'PicSlider01
        '
        resources.ApplyResources(Me.PicSlider01, "PicSlider01")
        Me.PicSlider01.Name = "PicSlider01"
        Me.tblSlider01.SetRowSpan(Me.PicSlider01, 8)
        Me.HelpProvider1.SetShowHelp(Me.PicSlider01, CType(resources.GetObject("PicSlider01.ShowHelp"), Boolean))
        '
        'lblSliderName01
        '
        Me.lblSliderName01.AutoEllipsis = True
        Me.tblSlider01.SetColumnSpan(Me.lblSliderName01, 2)
        resources.ApplyResources(Me.lblSliderName01, "lblSliderName01")
        Me.lblSliderName01.Name = "lblSliderName01"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderName01, CType(resources.GetObject("lblSliderName01.ShowHelp"), Boolean))
        '
        'lblLimitMax01
        '
        resources.ApplyResources(Me.lblLimitMax01, "lblLimitMax01")
        Me.lblLimitMax01.Name = "lblLimitMax01"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMax01, CType(resources.GetObject("lblLimitMax01.ShowHelp"), Boolean))
        '
        'nudLimitMax01
        '
        resources.ApplyResources(Me.nudLimitMax01, "nudLimitMax01")
        Me.nudLimitMax01.Name = "nudLimitMax01"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMax01, CType(resources.GetObject("nudLimitMax01.ShowHelp"), Boolean))
        '
        'lblLimitMin01
        '
        resources.ApplyResources(Me.lblLimitMin01, "lblLimitMin01")
        Me.lblLimitMin01.Name = "lblLimitMin01"
        Me.HelpProvider1.SetShowHelp(Me.lblLimitMin01, CType(resources.GetObject("lblLimitMin01.ShowHelp"), Boolean))
        '
        'nudLimitMin01
        '
        resources.ApplyResources(Me.nudLimitMin01, "nudLimitMin01")
        Me.nudLimitMin01.Name = "nudLimitMin01"
        Me.HelpProvider1.SetShowHelp(Me.nudLimitMin01, CType(resources.GetObject("nudLimitMin01.ShowHelp"), Boolean))
        '
        'lblSliderUnit01
        '
        resources.ApplyResources(Me.lblSliderUnit01, "lblSliderUnit01")
        Me.lblSliderUnit01.Name = "lblSliderUnit01"
        Me.HelpProvider1.SetShowHelp(Me.lblSliderUnit01, CType(resources.GetObject("lblSliderUnit01.ShowHelp"), Boolean))
        '
        'lblNowValueTxt01
        '
        resources.ApplyResources(Me.lblNowValueTxt01, "lblNowValueTxt01")
        Me.lblNowValueTxt01.Name = "lblNowValueTxt01"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValueTxt01, CType(resources.GetObject("lblNowValueTxt01.ShowHelp"), Boolean))
        '
        'lblNowValue01
        '
        Me.lblNowValue01.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.lblNowValue01, "lblNowValue01")
        Me.lblNowValue01.Name = "lblNowValue01"
        Me.HelpProvider1.SetShowHelp(Me.lblNowValue01, CType(resources.GetObject("lblNowValue01.ShowHelp"), Boolean))
        '
        'grbSetting
        '
        Me.grbSetting.Controls.Add(Me.rbtnEnable)
        Me.grbSetting.Controls.Add(Me.rbtnDisable)
        resources.ApplyResources(Me.grbSetting, "grbSetting")
        Me.grbSetting.Name = "grbSetting"
        Me.HelpProvider1.SetShowHelp(Me.grbSetting, CType(resources.GetObject("grbSetting.ShowHelp"), Boolean))
        Me.grbSetting.TabStop = False
        '
        'rbtnEnable
        '
        resources.ApplyResources(Me.rbtnEnable, "rbtnEnable")
        Me.rbtnEnable.Checked = True
        Me.rbtnEnable.Name = "rbtnEnable"
        Me.HelpProvider1.SetShowHelp(Me.rbtnEnable, CType(resources.GetObject("rbtnEnable.ShowHelp"), Boolean))
        Me.rbtnEnable.TabStop = True
        Me.rbtnEnable.UseVisualStyleBackColor = True
        '
        'rbtnDisable
        '
        resources.ApplyResources(Me.rbtnDisable, "rbtnDisable")
        Me.rbtnDisable.Name = "rbtnDisable"
        Me.HelpProvider1.SetShowHelp(Me.rbtnDisable, CType(resources.GetObject("rbtnDisable.ShowHelp"), Boolean))
        Me.rbtnDisable.UseVisualStyleBackColor = True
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
        'TimPolling
        '
        Me.TimPolling.Interval = 1000
        '
        'TimShowData
        '
        Me.TimShowData.Interval = 10
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmDtrDiag
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.grbSetting)
        Me.Controls.Add(Me.Pnl_Diagnosis1)
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDtrDiag"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        CType(Me.dgv_DiagMon_Torque, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.Pnl_Diagnosis1.ResumeLayout(False)
        Me.grbTorque.ResumeLayout(False)
        CType(Me.nudVelocity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblSlider00.ResumeLayout(False)
        CType(Me.nudLimitMax00, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimitMin00, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTorqueTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbInertia.ResumeLayout(False)
        CType(Me.dgv_DiagMon_Inertia, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudDecisionTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblSlider04.ResumeLayout(False)
        CType(Me.nudLimitMax04, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimitMin04, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblSlider03.ResumeLayout(False)
        CType(Me.nudLimitMax03, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimitMin03, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblSlider02.ResumeLayout(False)
        CType(Me.nudLimitMax02, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimitMin02, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tblSlider01.ResumeLayout(False)
        CType(Me.nudLimitMax01, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudLimitMin01, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbSetting.ResumeLayout(False)
        Me.grbSetting.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
