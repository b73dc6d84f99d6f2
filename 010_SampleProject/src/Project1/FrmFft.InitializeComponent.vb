Namespace Project1
Partial Class FrmFft
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFft))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OptLoc = New System.Windows.Forms.RadioButton()
        Me.OptAll = New System.Windows.Forms.RadioButton()
        Me.ChkCov = New System.Windows.Forms.CheckBox()
        Me.LblCovFrq = New System.Windows.Forms.Label()
        Me.FramGrpOpt = New System.Windows.Forms.GroupBox()
        Me.CmbWindow = New Project1.NumericUpDownEx()
        Me.PicGrp = New System.Windows.Forms.Panel()
        Me.VScrool = New System.Windows.Forms.VScrollBar()
        Me.FramCsr = New System.Windows.Forms.GroupBox()
        Me.ChkCsr = New System.Windows.Forms.CheckBox()
        Me.HScrCsr = New System.Windows.Forms.HScrollBar()
        Me.LblLblCurPos = New System.Windows.Forms.Label()
        Me.LblLblFrq = New System.Windows.Forms.Label()
        Me.LblLblGin = New System.Windows.Forms.Label()
        Me.LblLblPas = New System.Windows.Forms.Label()
        Me.LblFrq = New System.Windows.Forms.Label()
        Me.LblPas = New System.Windows.Forms.Label()
        Me.LblGin = New System.Windows.Forms.Label()
        Me.LblFce = New System.Windows.Forms.Label()
        Me._Lbl1_0 = New System.Windows.Forms.Label()
        Me.LblOff = New System.Windows.Forms.Label()
        Me.LblAmp = New System.Windows.Forms.Label()
        Me.LblSmp = New System.Windows.Forms.Label()
        Me._Lbl1_6 = New System.Windows.Forms.Label()
        Me._Lbl1_5 = New System.Windows.Forms.Label()
        Me._Lbl1_4 = New System.Windows.Forms.Label()
        Me._HScr_0 = New System.Windows.Forms.TrackBar()
        Me._HScr_1 = New System.Windows.Forms.TrackBar()
        Me._VScr_0 = New System.Windows.Forms.TrackBar()
        Me._VScr_1 = New System.Windows.Forms.TrackBar()
        Me._VScr_2 = New System.Windows.Forms.TrackBar()
        Me._VScr_3 = New System.Windows.Forms.TrackBar()
        Me.RadioMode2 = New System.Windows.Forms.RadioButton()
        Me.RadioMode1 = New System.Windows.Forms.RadioButton()
        Me.RadioMode0 = New System.Windows.Forms.RadioButton()
        Me.RadioMode3 = New System.Windows.Forms.RadioButton()
        Me.FrmSearch = New System.Windows.Forms.GroupBox()
        Me.CmdPeak = New System.Windows.Forms.Button()
        Me.ChkPeak = New System.Windows.Forms.CheckBox()
        Me.FramCut = New System.Windows.Forms.GroupBox()
        Me.LblBaiRitu = New System.Windows.Forms.Label()
        Me.LblIChi = New System.Windows.Forms.Label()
        Me.LblBaiRitu1 = New System.Windows.Forms.Label()
        Me.LblIChi1 = New System.Windows.Forms.Label()
        Me.LblBui = New System.Windows.Forms.Label()
        Me._Lbl1_3 = New System.Windows.Forms.Label()
        Me.LblKsy = New System.Windows.Forms.Label()
        Me._Lbl1_2 = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me._MnuFil_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonCnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonPrm = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiKomiDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiKomiCnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiKomiPrm = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSouSanSyou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSokuTei = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuKaiseki = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyuComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSyoShiki = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuCov = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDspRef = New System.Windows.Forms.ToolStripMenuItem()
        Me.FramMode = New System.Windows.Forms.GroupBox()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.FileLoad = New System.Windows.Forms.ToolStripButton()
        Me.Save = New System.Windows.Forms.ToolStripButton()
        Me.Comment = New System.Windows.Forms.ToolStripButton()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToReference = New System.Windows.Forms.ToolStripButton()
        Me.EnaRef = New System.Windows.Forms.ToolStripButton()
        Me.Escape = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.SokuTei = New System.Windows.Forms.ToolStripButton()
        Me.Kaiseki = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel()
        Me.callHelp = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel7 = New System.Windows.Forms.ToolStripLabel()
        Me.MesureGet = New System.Windows.Forms.ToolStripButton()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.PrintDialogPrint = New System.Windows.Forms.PrintDialog()
        Me.TimRefreshGraph = New System.Windows.Forms.Timer(Me.components)
        Me.TimMeasurement = New System.Windows.Forms.Timer(Me.components)
        Me.TimGain = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.FramGrpOpt.SuspendLayout()
        CType(Me.CmbWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicGrp.SuspendLayout()
        Me.FramCsr.SuspendLayout()
        CType(Me._HScr_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._HScr_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrmSearch.SuspendLayout()
        Me.FramCut.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.FramMode.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'OptLoc
        '
        resources.ApplyResources(Me.OptLoc, "OptLoc")
        Me.OptLoc.Name = "OptLoc"
        Me.HelpProvider1.SetShowHelp(Me.OptLoc, CType(resources.GetObject("OptLoc.ShowHelp"), Boolean))
        Me.OptLoc.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptLoc, resources.GetString("OptLoc.ToolTip"))
        Me.OptLoc.UseVisualStyleBackColor = False
        '
        'OptAll
        '
        Me.OptAll.Checked = True
        resources.ApplyResources(Me.OptAll, "OptAll")
        Me.OptAll.Name = "OptAll"
        Me.HelpProvider1.SetShowHelp(Me.OptAll, CType(resources.GetObject("OptAll.ShowHelp"), Boolean))
        Me.OptAll.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptAll, resources.GetString("OptAll.ToolTip"))
        Me.OptAll.UseVisualStyleBackColor = False
        '
        'ChkCov
        '
        resources.ApplyResources(Me.ChkCov, "ChkCov")
        Me.ChkCov.Name = "ChkCov"
        Me.HelpProvider1.SetShowHelp(Me.ChkCov, CType(resources.GetObject("ChkCov.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkCov, resources.GetString("ChkCov.ToolTip"))
        Me.ChkCov.UseVisualStyleBackColor = False
        '
        'LblCovFrq
        '
        Me.LblCovFrq.BackColor = System.Drawing.Color.Transparent
        Me.LblCovFrq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblCovFrq, "LblCovFrq")
        Me.LblCovFrq.Name = "LblCovFrq"
        Me.HelpProvider1.SetShowHelp(Me.LblCovFrq, CType(resources.GetObject("LblCovFrq.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblCovFrq, resources.GetString("LblCovFrq.ToolTip"))
        '
        'FramGrpOpt
        '
        Me.FramGrpOpt.Controls.Add(Me.CmbWindow)
        resources.ApplyResources(Me.FramGrpOpt, "FramGrpOpt")
        Me.FramGrpOpt.Name = "FramGrpOpt"
        Me.HelpProvider1.SetShowHelp(Me.FramGrpOpt, CType(resources.GetObject("FramGrpOpt.ShowHelp"), Boolean))
        Me.FramGrpOpt.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FramGrpOpt, resources.GetString("FramGrpOpt.ToolTip"))
        '
        'CmbWindow
        '
        resources.ApplyResources(Me.CmbWindow, "CmbWindow")
        Me.CmbWindow.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.CmbWindow.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.CmbWindow.Name = "CmbWindow"
        Me.HelpProvider1.SetShowHelp(Me.CmbWindow, CType(resources.GetObject("CmbWindow.ShowHelp"), Boolean))
        Me.CmbWindow.Tag = "4"
        Me.ToolTip1.SetToolTip(Me.CmbWindow, resources.GetString("CmbWindow.ToolTip"))
        Me.CmbWindow.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'PicGrp
        '
        Me.PicGrp.BackColor = System.Drawing.Color.White
        Me.PicGrp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicGrp.Controls.Add(Me.VScrool)
        resources.ApplyResources(Me.PicGrp, "PicGrp")
        Me.PicGrp.Name = "PicGrp"
        Me.HelpProvider1.SetShowHelp(Me.PicGrp, CType(resources.GetObject("PicGrp.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.PicGrp, resources.GetString("PicGrp.ToolTip"))
        '
        'VScrool
        '
        Me.VScrool.LargeChange = 500
        resources.ApplyResources(Me.VScrool, "VScrool")
        Me.VScrool.Maximum = 4000
        Me.VScrool.Name = "VScrool"
        Me.HelpProvider1.SetShowHelp(Me.VScrool, CType(resources.GetObject("VScrool.ShowHelp"), Boolean))
        Me.VScrool.SmallChange = 50
        Me.VScrool.TabStop = True
        Me.VScrool.Value = 221
        '
        'FramCsr
        '
        Me.FramCsr.Controls.Add(Me.ChkCsr)
        Me.FramCsr.Controls.Add(Me.HScrCsr)
        Me.FramCsr.Controls.Add(Me.LblLblCurPos)
        Me.FramCsr.Controls.Add(Me.LblLblFrq)
        Me.FramCsr.Controls.Add(Me.LblLblGin)
        Me.FramCsr.Controls.Add(Me.LblLblPas)
        Me.FramCsr.Controls.Add(Me.LblFrq)
        Me.FramCsr.Controls.Add(Me.LblPas)
        Me.FramCsr.Controls.Add(Me.LblGin)
        resources.ApplyResources(Me.FramCsr, "FramCsr")
        Me.FramCsr.Name = "FramCsr"
        Me.HelpProvider1.SetShowHelp(Me.FramCsr, CType(resources.GetObject("FramCsr.ShowHelp"), Boolean))
        Me.FramCsr.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FramCsr, resources.GetString("FramCsr.ToolTip"))
        '
        'ChkCsr
        '
        resources.ApplyResources(Me.ChkCsr, "ChkCsr")
        Me.ChkCsr.Name = "ChkCsr"
        Me.HelpProvider1.SetShowHelp(Me.ChkCsr, CType(resources.GetObject("ChkCsr.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkCsr, resources.GetString("ChkCsr.ToolTip"))
        Me.ChkCsr.UseVisualStyleBackColor = False
        '
        'HScrCsr
        '
        resources.ApplyResources(Me.HScrCsr, "HScrCsr")
        Me.HScrCsr.LargeChange = 100
        Me.HScrCsr.Maximum = 3099
        Me.HScrCsr.Minimum = 1
        Me.HScrCsr.Name = "HScrCsr"
        Me.HelpProvider1.SetShowHelp(Me.HScrCsr, CType(resources.GetObject("HScrCsr.ShowHelp"), Boolean))
        Me.HScrCsr.SmallChange = 10
        Me.HScrCsr.TabStop = True
        Me.HScrCsr.Value = 1500
        '
        'LblLblCurPos
        '
        resources.ApplyResources(Me.LblLblCurPos, "LblLblCurPos")
        Me.LblLblCurPos.BackColor = System.Drawing.Color.Transparent
        Me.LblLblCurPos.Name = "LblLblCurPos"
        Me.HelpProvider1.SetShowHelp(Me.LblLblCurPos, CType(resources.GetObject("LblLblCurPos.ShowHelp"), Boolean))
        '
        'LblLblFrq
        '
        Me.LblLblFrq.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblLblFrq, "LblLblFrq")
        Me.LblLblFrq.Name = "LblLblFrq"
        Me.HelpProvider1.SetShowHelp(Me.LblLblFrq, CType(resources.GetObject("LblLblFrq.ShowHelp"), Boolean))
        '
        'LblLblGin
        '
        Me.LblLblGin.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblLblGin, "LblLblGin")
        Me.LblLblGin.Name = "LblLblGin"
        Me.HelpProvider1.SetShowHelp(Me.LblLblGin, CType(resources.GetObject("LblLblGin.ShowHelp"), Boolean))
        '
        'LblLblPas
        '
        Me.LblLblPas.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblLblPas, "LblLblPas")
        Me.LblLblPas.Name = "LblLblPas"
        Me.HelpProvider1.SetShowHelp(Me.LblLblPas, CType(resources.GetObject("LblLblPas.ShowHelp"), Boolean))
        '
        'LblFrq
        '
        Me.LblFrq.BackColor = System.Drawing.Color.Transparent
        Me.LblFrq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblFrq, "LblFrq")
        Me.LblFrq.Name = "LblFrq"
        Me.HelpProvider1.SetShowHelp(Me.LblFrq, CType(resources.GetObject("LblFrq.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblFrq, resources.GetString("LblFrq.ToolTip"))
        '
        'LblPas
        '
        Me.LblPas.BackColor = System.Drawing.Color.Transparent
        Me.LblPas.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblPas, "LblPas")
        Me.LblPas.Name = "LblPas"
        Me.HelpProvider1.SetShowHelp(Me.LblPas, CType(resources.GetObject("LblPas.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblPas, resources.GetString("LblPas.ToolTip"))
        '
        'LblGin
        '
        Me.LblGin.BackColor = System.Drawing.Color.Transparent
        Me.LblGin.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblGin, "LblGin")
        Me.LblGin.Name = "LblGin"
        Me.HelpProvider1.SetShowHelp(Me.LblGin, CType(resources.GetObject("LblGin.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblGin, resources.GetString("LblGin.ToolTip"))
        '
        'LblFce
        '
        resources.ApplyResources(Me.LblFce, "LblFce")
        Me.LblFce.BackColor = System.Drawing.Color.Transparent
        Me.LblFce.Name = "LblFce"
        Me.HelpProvider1.SetShowHelp(Me.LblFce, CType(resources.GetObject("LblFce.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblFce, resources.GetString("LblFce.ToolTip"))
        '
        '_Lbl1_0
        '
        resources.ApplyResources(Me._Lbl1_0, "_Lbl1_0")
        Me._Lbl1_0.BackColor = System.Drawing.Color.Transparent
        Me._Lbl1_0.Name = "_Lbl1_0"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_0, CType(resources.GetObject("_Lbl1_0.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._Lbl1_0, resources.GetString("_Lbl1_0.ToolTip"))
        '
        'LblOff
        '
        resources.ApplyResources(Me.LblOff, "LblOff")
        Me.LblOff.BackColor = System.Drawing.Color.Transparent
        Me.LblOff.Name = "LblOff"
        Me.HelpProvider1.SetShowHelp(Me.LblOff, CType(resources.GetObject("LblOff.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblOff, resources.GetString("LblOff.ToolTip"))
        '
        'LblAmp
        '
        resources.ApplyResources(Me.LblAmp, "LblAmp")
        Me.LblAmp.BackColor = System.Drawing.Color.Transparent
        Me.LblAmp.Name = "LblAmp"
        Me.HelpProvider1.SetShowHelp(Me.LblAmp, CType(resources.GetObject("LblAmp.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblAmp, resources.GetString("LblAmp.ToolTip"))
        '
        'LblSmp
        '
        resources.ApplyResources(Me.LblSmp, "LblSmp")
        Me.LblSmp.BackColor = System.Drawing.Color.Transparent
        Me.LblSmp.Name = "LblSmp"
        Me.HelpProvider1.SetShowHelp(Me.LblSmp, CType(resources.GetObject("LblSmp.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblSmp, resources.GetString("LblSmp.ToolTip"))
        '
        '_Lbl1_6
        '
        resources.ApplyResources(Me._Lbl1_6, "_Lbl1_6")
        Me._Lbl1_6.BackColor = System.Drawing.Color.Transparent
        Me._Lbl1_6.Name = "_Lbl1_6"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_6, CType(resources.GetObject("_Lbl1_6.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._Lbl1_6, resources.GetString("_Lbl1_6.ToolTip"))
        '
        '_Lbl1_5
        '
        resources.ApplyResources(Me._Lbl1_5, "_Lbl1_5")
        Me._Lbl1_5.BackColor = System.Drawing.Color.Transparent
        Me._Lbl1_5.Name = "_Lbl1_5"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_5, CType(resources.GetObject("_Lbl1_5.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._Lbl1_5, resources.GetString("_Lbl1_5.ToolTip"))
        '
        '_Lbl1_4
        '
        resources.ApplyResources(Me._Lbl1_4, "_Lbl1_4")
        Me._Lbl1_4.BackColor = System.Drawing.Color.Transparent
        Me._Lbl1_4.Name = "_Lbl1_4"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_4, CType(resources.GetObject("_Lbl1_4.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._Lbl1_4, resources.GetString("_Lbl1_4.ToolTip"))
        '
        '_HScr_0
        '
        resources.ApplyResources(Me._HScr_0, "_HScr_0")
        Me._HScr_0.LargeChange = 452
        Me._HScr_0.Maximum = 200
        Me._HScr_0.Minimum = -2060
        Me._HScr_0.Name = "_HScr_0"
        Me.HelpProvider1.SetShowHelp(Me._HScr_0, CType(resources.GetObject("_HScr_0.ShowHelp"), Boolean))
        Me._HScr_0.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._HScr_0, resources.GetString("_HScr_0.ToolTip"))
        Me._HScr_0.Value = -698
        '
        '_HScr_1
        '
        resources.ApplyResources(Me._HScr_1, "_HScr_1")
        Me._HScr_1.LargeChange = 680
        Me._HScr_1.Maximum = 5000
        Me._HScr_1.Minimum = 1600
        Me._HScr_1.Name = "_HScr_1"
        Me.HelpProvider1.SetShowHelp(Me._HScr_1, CType(resources.GetObject("_HScr_1.ShowHelp"), Boolean))
        Me._HScr_1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._HScr_1, resources.GetString("_HScr_1.ToolTip"))
        Me._HScr_1.Value = 1665
        '
        '_VScr_0
        '
        resources.ApplyResources(Me._VScr_0, "_VScr_0")
        Me._VScr_0.LargeChange = 400
        Me._VScr_0.Maximum = 0
        Me._VScr_0.Minimum = -2000
        Me._VScr_0.Name = "_VScr_0"
        Me.HelpProvider1.SetShowHelp(Me._VScr_0, CType(resources.GetObject("_VScr_0.ShowHelp"), Boolean))
        Me._VScr_0.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_0, resources.GetString("_VScr_0.ToolTip"))
        Me._VScr_0.Value = -512
        '
        '_VScr_1
        '
        resources.ApplyResources(Me._VScr_1, "_VScr_1")
        Me._VScr_1.LargeChange = 740
        Me._VScr_1.Maximum = 5000
        Me._VScr_1.Minimum = 1300
        Me._VScr_1.Name = "_VScr_1"
        Me.HelpProvider1.SetShowHelp(Me._VScr_1, CType(resources.GetObject("_VScr_1.ShowHelp"), Boolean))
        Me._VScr_1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_1, resources.GetString("_VScr_1.ToolTip"))
        Me._VScr_1.Value = 2444
        '
        '_VScr_2
        '
        resources.ApplyResources(Me._VScr_2, "_VScr_2")
        Me._VScr_2.LargeChange = 400
        Me._VScr_2.Maximum = 0
        Me._VScr_2.Minimum = -2000
        Me._VScr_2.Name = "_VScr_2"
        Me.HelpProvider1.SetShowHelp(Me._VScr_2, CType(resources.GetObject("_VScr_2.ShowHelp"), Boolean))
        Me._VScr_2.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_2, resources.GetString("_VScr_2.ToolTip"))
        Me._VScr_2.Value = -531
        '
        '_VScr_3
        '
        resources.ApplyResources(Me._VScr_3, "_VScr_3")
        Me._VScr_3.LargeChange = 166
        Me._VScr_3.Maximum = 1110
        Me._VScr_3.Minimum = 280
        Me._VScr_3.Name = "_VScr_3"
        Me.HelpProvider1.SetShowHelp(Me._VScr_3, CType(resources.GetObject("_VScr_3.ShowHelp"), Boolean))
        Me._VScr_3.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_3, resources.GetString("_VScr_3.ToolTip"))
        Me._VScr_3.Value = 529
        '
        'RadioMode2
        '
        resources.ApplyResources(Me.RadioMode2, "RadioMode2")
        Me.RadioMode2.Name = "RadioMode2"
        Me.HelpProvider1.SetShowHelp(Me.RadioMode2, CType(resources.GetObject("RadioMode2.ShowHelp"), Boolean))
        Me.RadioMode2.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioMode2, resources.GetString("RadioMode2.ToolTip"))
        Me.RadioMode2.UseVisualStyleBackColor = True
        '
        'RadioMode1
        '
        resources.ApplyResources(Me.RadioMode1, "RadioMode1")
        Me.RadioMode1.Name = "RadioMode1"
        Me.HelpProvider1.SetShowHelp(Me.RadioMode1, CType(resources.GetObject("RadioMode1.ShowHelp"), Boolean))
        Me.RadioMode1.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioMode1, resources.GetString("RadioMode1.ToolTip"))
        Me.RadioMode1.UseVisualStyleBackColor = True
        '
        'RadioMode0
        '
        resources.ApplyResources(Me.RadioMode0, "RadioMode0")
        Me.RadioMode0.Name = "RadioMode0"
        Me.HelpProvider1.SetShowHelp(Me.RadioMode0, CType(resources.GetObject("RadioMode0.ShowHelp"), Boolean))
        Me.RadioMode0.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioMode0, resources.GetString("RadioMode0.ToolTip"))
        Me.RadioMode0.UseVisualStyleBackColor = True
        '
        'RadioMode3
        '
        resources.ApplyResources(Me.RadioMode3, "RadioMode3")
        Me.RadioMode3.Name = "RadioMode3"
        Me.HelpProvider1.SetShowHelp(Me.RadioMode3, CType(resources.GetObject("RadioMode3.ShowHelp"), Boolean))
        Me.RadioMode3.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioMode3, resources.GetString("RadioMode3.ToolTip"))
        Me.RadioMode3.UseVisualStyleBackColor = True
        '
        'FrmSearch
        '
        Me.FrmSearch.Controls.Add(Me.OptLoc)
        Me.FrmSearch.Controls.Add(Me.OptAll)
        Me.FrmSearch.Controls.Add(Me.CmdPeak)
        Me.FrmSearch.Controls.Add(Me.ChkPeak)
        resources.ApplyResources(Me.FrmSearch, "FrmSearch")
        Me.FrmSearch.Name = "FrmSearch"
        Me.HelpProvider1.SetShowHelp(Me.FrmSearch, CType(resources.GetObject("FrmSearch.ShowHelp"), Boolean))
        Me.FrmSearch.TabStop = False
        '
        'CmdPeak
        '
        resources.ApplyResources(Me.CmdPeak, "CmdPeak")
        Me.CmdPeak.Name = "CmdPeak"
        Me.HelpProvider1.SetShowHelp(Me.CmdPeak, CType(resources.GetObject("CmdPeak.ShowHelp"), Boolean))
        Me.CmdPeak.UseVisualStyleBackColor = False
        '
        'ChkPeak
        '
        Me.ChkPeak.Checked = True
        Me.ChkPeak.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ChkPeak, "ChkPeak")
        Me.ChkPeak.Name = "ChkPeak"
        Me.HelpProvider1.SetShowHelp(Me.ChkPeak, CType(resources.GetObject("ChkPeak.ShowHelp"), Boolean))
        Me.ChkPeak.UseVisualStyleBackColor = False
        '
        'FramCut
        '
        Me.FramCut.Controls.Add(Me.ChkCov)
        Me.FramCut.Controls.Add(Me.LblCovFrq)
        resources.ApplyResources(Me.FramCut, "FramCut")
        Me.FramCut.Name = "FramCut"
        Me.HelpProvider1.SetShowHelp(Me.FramCut, CType(resources.GetObject("FramCut.ShowHelp"), Boolean))
        Me.FramCut.TabStop = False
        '
        'LblBaiRitu
        '
        Me.LblBaiRitu.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblBaiRitu, "LblBaiRitu")
        Me.LblBaiRitu.Name = "LblBaiRitu"
        Me.HelpProvider1.SetShowHelp(Me.LblBaiRitu, CType(resources.GetObject("LblBaiRitu.ShowHelp"), Boolean))
        '
        'LblIChi
        '
        Me.LblIChi.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblIChi, "LblIChi")
        Me.LblIChi.Name = "LblIChi"
        Me.HelpProvider1.SetShowHelp(Me.LblIChi, CType(resources.GetObject("LblIChi.ShowHelp"), Boolean))
        '
        'LblBaiRitu1
        '
        resources.ApplyResources(Me.LblBaiRitu1, "LblBaiRitu1")
        Me.LblBaiRitu1.BackColor = System.Drawing.Color.Transparent
        Me.LblBaiRitu1.Name = "LblBaiRitu1"
        Me.HelpProvider1.SetShowHelp(Me.LblBaiRitu1, CType(resources.GetObject("LblBaiRitu1.ShowHelp"), Boolean))
        '
        'LblIChi1
        '
        resources.ApplyResources(Me.LblIChi1, "LblIChi1")
        Me.LblIChi1.BackColor = System.Drawing.Color.Transparent
        Me.LblIChi1.Name = "LblIChi1"
        Me.HelpProvider1.SetShowHelp(Me.LblIChi1, CType(resources.GetObject("LblIChi1.ShowHelp"), Boolean))
        '
        'LblBui
        '
        Me.LblBui.BackColor = System.Drawing.Color.Transparent
        Me.LblBui.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblBui, "LblBui")
        Me.LblBui.Name = "LblBui"
        Me.HelpProvider1.SetShowHelp(Me.LblBui, CType(resources.GetObject("LblBui.ShowHelp"), Boolean))
        '
        '_Lbl1_3
        '
        Me._Lbl1_3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_3, "_Lbl1_3")
        Me._Lbl1_3.Name = "_Lbl1_3"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_3, CType(resources.GetObject("_Lbl1_3.ShowHelp"), Boolean))
        '
        'LblKsy
        '
        Me.LblKsy.BackColor = System.Drawing.Color.Transparent
        Me.LblKsy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblKsy, "LblKsy")
        Me.LblKsy.Name = "LblKsy"
        Me.HelpProvider1.SetShowHelp(Me.LblKsy, CType(resources.GetObject("LblKsy.ShowHelp"), Boolean))
        '
        '_Lbl1_2
        '
        Me._Lbl1_2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_2, "_Lbl1_2")
        Me._Lbl1_2.Name = "_Lbl1_2"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_2, CType(resources.GetObject("_Lbl1_2.ShowHelp"), Boolean))
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuFil_1, Me.MnuHenSyu, Me.MnuSyoShiki})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        '_MnuFil_1
        '
        Me._MnuFil_1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZon, Me.MnuYomiKomi, Me.MnuTenSouSanSyou, Me.MnuSokuTei, Me.MnuKaiseki, Me.MnuInSatu, Me.MenuScreen})
        Me._MnuFil_1.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me._MnuFil_1.Name = "_MnuFil_1"
        resources.ApplyResources(Me._MnuFil_1, "_MnuFil_1")
        '
        'MnuHoZon
        '
        Me.MnuHoZon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZonDat, Me.MnuHoZonCnd, Me.MnuHoZonPrm})
        resources.ApplyResources(Me.MnuHoZon, "MnuHoZon")
        Me.MnuHoZon.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHoZon.MergeIndex = 0
        Me.MnuHoZon.Name = "MnuHoZon"
        '
        'MnuHoZonDat
        '
        Me.MnuHoZonDat.Name = "MnuHoZonDat"
        resources.ApplyResources(Me.MnuHoZonDat, "MnuHoZonDat")
        '
        'MnuHoZonCnd
        '
        Me.MnuHoZonCnd.Name = "MnuHoZonCnd"
        resources.ApplyResources(Me.MnuHoZonCnd, "MnuHoZonCnd")
        '
        'MnuHoZonPrm
        '
        Me.MnuHoZonPrm.Name = "MnuHoZonPrm"
        resources.ApplyResources(Me.MnuHoZonPrm, "MnuHoZonPrm")
        '
        'MnuYomiKomi
        '
        Me.MnuYomiKomi.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuYomiKomiDat, Me.MnuYomiKomiCnd, Me.MnuYomiKomiPrm})
        Me.MnuYomiKomi.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuYomiKomi.MergeIndex = 1
        Me.MnuYomiKomi.Name = "MnuYomiKomi"
        resources.ApplyResources(Me.MnuYomiKomi, "MnuYomiKomi")
        '
        'MnuYomiKomiDat
        '
        Me.MnuYomiKomiDat.Name = "MnuYomiKomiDat"
        resources.ApplyResources(Me.MnuYomiKomiDat, "MnuYomiKomiDat")
        '
        'MnuYomiKomiCnd
        '
        Me.MnuYomiKomiCnd.Name = "MnuYomiKomiCnd"
        resources.ApplyResources(Me.MnuYomiKomiCnd, "MnuYomiKomiCnd")
        '
        'MnuYomiKomiPrm
        '
        Me.MnuYomiKomiPrm.Name = "MnuYomiKomiPrm"
        resources.ApplyResources(Me.MnuYomiKomiPrm, "MnuYomiKomiPrm")
        '
        'MnuTenSouSanSyou
        '
        Me.MnuTenSouSanSyou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSouSanSyou.MergeIndex = 2
        Me.MnuTenSouSanSyou.Name = "MnuTenSouSanSyou"
        resources.ApplyResources(Me.MnuTenSouSanSyou, "MnuTenSouSanSyou")
        '
        'MnuSokuTei
        '
        Me.MnuSokuTei.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuSokuTei.MergeIndex = 3
        Me.MnuSokuTei.Name = "MnuSokuTei"
        resources.ApplyResources(Me.MnuSokuTei, "MnuSokuTei")
        '
        'MnuKaiseki
        '
        Me.MnuKaiseki.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuKaiseki.MergeIndex = 4
        Me.MnuKaiseki.Name = "MnuKaiseki"
        resources.ApplyResources(Me.MnuKaiseki, "MnuKaiseki")
        '
        'MnuInSatu
        '
        resources.ApplyResources(Me.MnuInSatu, "MnuInSatu")
        Me.MnuInSatu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuInSatu.MergeIndex = 5
        Me.MnuInSatu.Name = "MnuInSatu"
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 7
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
        'MnuSyoShiki
        '
        Me.MnuSyoShiki.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuCov, Me.MnuDspRef})
        Me.MnuSyoShiki.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuSyoShiki.MergeIndex = 3
        Me.MnuSyoShiki.Name = "MnuSyoShiki"
        resources.ApplyResources(Me.MnuSyoShiki, "MnuSyoShiki")
        '
        'MnuCov
        '
        Me.MnuCov.Name = "MnuCov"
        resources.ApplyResources(Me.MnuCov, "MnuCov")
        '
        'MnuDspRef
        '
        Me.MnuDspRef.Checked = True
        Me.MnuDspRef.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MnuDspRef.Name = "MnuDspRef"
        resources.ApplyResources(Me.MnuDspRef, "MnuDspRef")
        '
        'FramMode
        '
        Me.FramMode.Controls.Add(Me.RadioMode3)
        Me.FramMode.Controls.Add(Me.RadioMode2)
        Me.FramMode.Controls.Add(Me.RadioMode1)
        Me.FramMode.Controls.Add(Me.RadioMode0)
        resources.ApplyResources(Me.FramMode, "FramMode")
        Me.FramMode.Name = "FramMode"
        Me.HelpProvider1.SetShowHelp(Me.FramMode, CType(resources.GetObject("FramMode.ShowHelp"), Boolean))
        Me.FramMode.TabStop = False
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileLoad, Me.Save, Me.Comment, Me.Print, Me.ToolStripLabel1, Me.ToReference, Me.EnaRef, Me.Escape, Me.ToolStripLabel4, Me.ToolStripLabel3, Me.ToolStripLabel2, Me.ToolStripSeparator2, Me.SokuTei, Me.Kaiseki, Me.ToolStripLabel6, Me.callHelp, Me.ToolStripLabel5, Me.ScreenCap, Me.ToolStripLabel7, Me.MesureGet})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
        '
        'FileLoad
        '
        resources.ApplyResources(Me.FileLoad, "FileLoad")
        Me.FileLoad.Name = "FileLoad"
        '
        'Save
        '
        resources.ApplyResources(Me.Save, "Save")
        Me.Save.Name = "Save"
        '
        'Comment
        '
        resources.ApplyResources(Me.Comment, "Comment")
        Me.Comment.Name = "Comment"
        '
        'Print
        '
        resources.ApplyResources(Me.Print, "Print")
        Me.Print.Name = "Print"
        '
        'ToolStripLabel1
        '
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'ToReference
        '
        resources.ApplyResources(Me.ToReference, "ToReference")
        Me.ToReference.Name = "ToReference"
        '
        'EnaRef
        '
        resources.ApplyResources(Me.EnaRef, "EnaRef")
        Me.EnaRef.Checked = True
        Me.EnaRef.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EnaRef.Name = "EnaRef"
        '
        'Escape
        '
        resources.ApplyResources(Me.Escape, "Escape")
        Me.Escape.Name = "Escape"
        '
        'ToolStripLabel4
        '
        resources.ApplyResources(Me.ToolStripLabel4, "ToolStripLabel4")
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        '
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        '
        'ToolStripLabel2
        '
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'SokuTei
        '
        resources.ApplyResources(Me.SokuTei, "SokuTei")
        Me.SokuTei.Name = "SokuTei"
        '
        'Kaiseki
        '
        resources.ApplyResources(Me.Kaiseki, "Kaiseki")
        Me.Kaiseki.Name = "Kaiseki"
        '
        'ToolStripLabel6
        '
        resources.ApplyResources(Me.ToolStripLabel6, "ToolStripLabel6")
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        '
        'callHelp
        '
        resources.ApplyResources(Me.callHelp, "callHelp")
        Me.callHelp.Name = "callHelp"
        '
        'ToolStripLabel5
        '
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.AutoToolTip = False
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ToolStripLabel7
        '
        resources.ApplyResources(Me.ToolStripLabel7, "ToolStripLabel7")
        Me.ToolStripLabel7.Name = "ToolStripLabel7"
        '
        'MesureGet
        '
        resources.ApplyResources(Me.MesureGet, "MesureGet")
        Me.MesureGet.Name = "MesureGet"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Disk.ico")
        Me.ImageList1.Images.SetKeyName(1, "comment.ICO")
        Me.ImageList1.Images.SetKeyName(2, "Printer.ico")
        Me.ImageList1.Images.SetKeyName(3, "ToRef.ico")
        Me.ImageList1.Images.SetKeyName(4, "ref.ico")
        Me.ImageList1.Images.SetKeyName(5, "Exit.ico")
        Me.ImageList1.Images.SetKeyName(6, "Sokutei.ico")
        Me.ImageList1.Images.SetKeyName(7, "note.ICO")
        Me.ImageList1.Images.SetKeyName(8, "hatena.ICO")
        Me.ImageList1.Images.SetKeyName(9, "Camera.ICO")
        '
        'TimRefreshGraph
        '
        Me.TimRefreshGraph.Interval = 1
        '
        'TimMeasurement
        '
        Me.TimMeasurement.Interval = 1
        '
        'TimGain
        '
        Me.TimGain.Interval = 25
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmFft
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LblOff)
        Me.Controls.Add(Me.LblAmp)
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.FramMode)
        Me.Controls.Add(Me._Lbl1_4)
        Me.Controls.Add(Me._HScr_1)
        Me.Controls.Add(Me._HScr_0)
        Me.Controls.Add(Me._VScr_3)
        Me.Controls.Add(Me._VScr_2)
        Me.Controls.Add(Me._VScr_1)
        Me.Controls.Add(Me._VScr_0)
        Me.Controls.Add(Me.FrmSearch)
        Me.Controls.Add(Me.FramCut)
        Me.Controls.Add(Me.FramGrpOpt)
        Me.Controls.Add(Me.PicGrp)
        Me.Controls.Add(Me.FramCsr)
        Me.Controls.Add(Me.LblFce)
        Me.Controls.Add(Me._Lbl1_0)
        Me.Controls.Add(Me.LblBaiRitu)
        Me.Controls.Add(Me.LblIChi)
        Me.Controls.Add(Me.LblBaiRitu1)
        Me.Controls.Add(Me.LblIChi1)
        Me.Controls.Add(Me.LblSmp)
        Me.Controls.Add(Me.LblBui)
        Me.Controls.Add(Me._Lbl1_6)
        Me.Controls.Add(Me._Lbl1_5)
        Me.Controls.Add(Me._Lbl1_3)
        Me.Controls.Add(Me.LblKsy)
        Me.Controls.Add(Me._Lbl1_2)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmFft"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.FramGrpOpt.ResumeLayout(False)
        CType(Me.CmbWindow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicGrp.ResumeLayout(False)
        Me.FramCsr.ResumeLayout(False)
        Me.FramCsr.PerformLayout()
        CType(Me._HScr_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._HScr_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrmSearch.ResumeLayout(False)
        Me.FramCut.ResumeLayout(False)
        Me.FramCut.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.FramMode.ResumeLayout(False)
        Me.FramMode.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
