Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGraph))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdToTrig = New System.Windows.Forms.Button()
        Me.ChkCsr = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ChkProhibition = New System.Windows.Forms.CheckBox()
        Me.SelectObject = New System.Windows.Forms.ComboBox()
        Me.CmdAuto = New System.Windows.Forms.Button()
        Me.CmdGenTen = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Picture1 = New System.Windows.Forms.PictureBox()
        Me._VScr_1 = New System.Windows.Forms.TrackBar()
        Me._VScr_0 = New System.Windows.Forms.TrackBar()
        Me._HScr_1 = New System.Windows.Forms.TrackBar()
        Me._HScr_0 = New System.Windows.Forms.TrackBar()
        Me.Frame5 = New System.Windows.Forms.GroupBox()
        Me.SldSmp = New System.Windows.Forms.TrackBar()
        Me.LblSmpInt = New System.Windows.Forms.Label()
        Me.LblSmpTim = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LblDate = New System.Windows.Forms.Label()
        Me.TSPageUpDown = New System.Windows.Forms.Button()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CmbWindow = New Project1.NumericUpDownEx()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Frame6 = New System.Windows.Forms.GroupBox()
        Me.LblSmpTimA6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.nudSampling = New System.Windows.Forms.NumericUpDown()
        Me.lblSmpIntA6 = New System.Windows.Forms.Label()
        Me.LblSmpTimHdA6 = New System.Windows.Forms.Label()
        Me.Result_Dsp = New Project1.DataGridViewEx()
        Me.Style_Setting = New Project1.DataGridViewEx()
        Me.Measuring_Select = New Project1.DataGridViewEx()
        Me.Trg_Setting = New Project1.DataGridViewEx()
        Me.Sub_Setting = New Project1.DataGridViewEx()
        Me._PicPage_4 = New System.Windows.Forms.Panel()
        Me._PicPage_3 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._HScrCur_1 = New System.Windows.Forms.HScrollBar()
        Me._HScrCur_0 = New System.Windows.Forms.HScrollBar()
        Me._LblCsrName_1 = New System.Windows.Forms.Label()
        Me._LblCsrName_0 = New System.Windows.Forms.Label()
        Me._PicPage_2 = New System.Windows.Forms.Panel()
        Me._PicPage_5 = New System.Windows.Forms.Panel()
        Me._PicPage_1 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.BtnDefault = New System.Windows.Forms.Button()
        Me.ChkRegist = New System.Windows.Forms.CheckBox()
        Me.OmakaseButton3 = New System.Windows.Forms.Button()
        Me.OmakaseButton2 = New System.Windows.Forms.Button()
        Me.OmakaseButton1 = New System.Windows.Forms.Button()
        Me.OmakaseButton0 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.ImgSenHoSo = New System.Windows.Forms.PictureBox()
        Me.ImgSenFuTo = New System.Windows.Forms.PictureBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuKeKKaHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZyouKenHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuKeKKaPrmHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuKeKKaYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuZyouKenYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuKeKKaPrmYomiDashi = New System.Windows.Forms.ToolStripMenuItem()
        Me.SanSyouTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSokuTei = New System.Windows.Forms.ToolStripMenuItem()
        Me.g_print = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHenSyuComment = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSPage = New System.Windows.Forms.TabControl()
        Me.KouMoku = New System.Windows.Forms.TabPage()
        Me.Jiku = New System.Windows.Forms.TabPage()
        Me.Cursor_setting = New System.Windows.Forms.TabPage()
        Me.Format = New System.Windows.Forms.TabPage()
        Me.LblBaiRitu1 = New System.Windows.Forms.Label()
        Me.LblIChi1 = New System.Windows.Forms.Label()
        Me.LblBaiRitu = New System.Windows.Forms.Label()
        Me.LblIChi = New System.Windows.Forms.Label()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.FileLoad = New System.Windows.Forms.ToolStripButton()
        Me.Save = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.Comment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.ToRef = New System.Windows.Forms.ToolStripButton()
        Me.DelRef = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel()
        Me.Escape = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel()
        Me.Mesure = New System.Windows.Forms.ToolStripButton()
        Me.Off = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel()
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel()
        Me.TrigerSet = New System.Windows.Forms.ToolStripButton()
        Me.TrigerGet = New System.Windows.Forms.ToolStripButton()
        Me.MesureGet = New System.Windows.Forms.ToolStripButton()
        Me.TimReDraw = New System.Windows.Forms.Timer(Me.components)
        Me.CmnDlgColColor = New System.Windows.Forms.ColorDialog()
        Me.CmnDlgColPrint = New System.Windows.Forms.PrintDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TimReSize = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimResult = New System.Windows.Forms.Timer(Me.components)
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        Me.GroupBox3.SuspendLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._VScr_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._HScr_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._HScr_0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame5.SuspendLayout()
        CType(Me.SldSmp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmbWindow, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame4.SuspendLayout()
        Me.Frame6.SuspendLayout()
        CType(Me.nudSampling, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Result_Dsp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Style_Setting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Measuring_Select, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Trg_Setting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Sub_Setting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._PicPage_4.SuspendLayout()
        Me._PicPage_3.SuspendLayout()
        Me._PicPage_2.SuspendLayout()
        Me._PicPage_1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.ImgSenHoSo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImgSenFuTo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TSPage.SuspendLayout()
        Me.KouMoku.SuspendLayout()
        Me.Jiku.SuspendLayout()
        Me.Cursor_setting.SuspendLayout()
        Me.Format.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdToTrig
        '
        resources.ApplyResources(Me.CmdToTrig, "CmdToTrig")
        Me.CmdToTrig.Name = "CmdToTrig"
        Me.HelpProvider1.SetShowHelp(Me.CmdToTrig, CType(resources.GetObject("CmdToTrig.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdToTrig, resources.GetString("CmdToTrig.ToolTip"))
        Me.CmdToTrig.UseVisualStyleBackColor = False
        '
        'ChkCsr
        '
        resources.ApplyResources(Me.ChkCsr, "ChkCsr")
        Me.ChkCsr.Name = "ChkCsr"
        Me.HelpProvider1.SetShowHelp(Me.ChkCsr, CType(resources.GetObject("ChkCsr.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkCsr, resources.GetString("ChkCsr.ToolTip"))
        Me.ChkCsr.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ChkProhibition)
        Me.GroupBox3.Controls.Add(Me.SelectObject)
        Me.GroupBox3.Controls.Add(Me.CmdAuto)
        Me.GroupBox3.Controls.Add(Me.CmdGenTen)
        Me.GroupBox3.Controls.Add(Me.Label9)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, CType(resources.GetObject("GroupBox3.ShowHelp"), Boolean))
        Me.GroupBox3.TabStop = False
        Me.ToolTip1.SetToolTip(Me.GroupBox3, resources.GetString("GroupBox3.ToolTip"))
        '
        'ChkProhibition
        '
        resources.ApplyResources(Me.ChkProhibition, "ChkProhibition")
        Me.ChkProhibition.Name = "ChkProhibition"
        Me.HelpProvider1.SetShowHelp(Me.ChkProhibition, CType(resources.GetObject("ChkProhibition.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkProhibition, resources.GetString("ChkProhibition.ToolTip"))
        Me.ChkProhibition.UseVisualStyleBackColor = False
        '
        'SelectObject
        '
        Me.SelectObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.SelectObject, "SelectObject")
        Me.SelectObject.Name = "SelectObject"
        Me.HelpProvider1.SetShowHelp(Me.SelectObject, CType(resources.GetObject("SelectObject.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.SelectObject, resources.GetString("SelectObject.ToolTip"))
        '
        'CmdAuto
        '
        resources.ApplyResources(Me.CmdAuto, "CmdAuto")
        Me.CmdAuto.Name = "CmdAuto"
        Me.HelpProvider1.SetShowHelp(Me.CmdAuto, CType(resources.GetObject("CmdAuto.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdAuto, resources.GetString("CmdAuto.ToolTip"))
        Me.CmdAuto.UseVisualStyleBackColor = False
        '
        'CmdGenTen
        '
        resources.ApplyResources(Me.CmdGenTen, "CmdGenTen")
        Me.CmdGenTen.Name = "CmdGenTen"
        Me.HelpProvider1.SetShowHelp(Me.CmdGenTen, CType(resources.GetObject("CmdGenTen.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdGenTen, resources.GetString("CmdGenTen.ToolTip"))
        Me.CmdGenTen.UseVisualStyleBackColor = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.HelpProvider1.SetShowHelp(Me.Label9, CType(resources.GetObject("Label9.ShowHelp"), Boolean))
        '
        'Picture1
        '
        Me.Picture1.BackColor = System.Drawing.Color.White
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.HelpProvider1.SetShowHelp(Me.Picture1, CType(resources.GetObject("Picture1.ShowHelp"), Boolean))
        Me.Picture1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture1, resources.GetString("Picture1.ToolTip"))
        '
        '_VScr_1
        '
        resources.ApplyResources(Me._VScr_1, "_VScr_1")
        Me._VScr_1.LargeChange = 1
        Me._VScr_1.Maximum = 0
        Me._VScr_1.Minimum = -39
        Me._VScr_1.Name = "_VScr_1"
        Me.HelpProvider1.SetShowHelp(Me._VScr_1, CType(resources.GetObject("_VScr_1.ShowHelp"), Boolean))
        Me._VScr_1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_1, resources.GetString("_VScr_1.ToolTip"))
        Me._VScr_1.Value = -12
        '
        '_VScr_0
        '
        resources.ApplyResources(Me._VScr_0, "_VScr_0")
        Me._VScr_0.LargeChange = 1
        Me._VScr_0.Minimum = -10
        Me._VScr_0.Name = "_VScr_0"
        Me.HelpProvider1.SetShowHelp(Me._VScr_0, CType(resources.GetObject("_VScr_0.ShowHelp"), Boolean))
        Me._VScr_0.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._VScr_0, resources.GetString("_VScr_0.ToolTip"))
        '
        '_HScr_1
        '
        resources.ApplyResources(Me._HScr_1, "_HScr_1")
        Me._HScr_1.LargeChange = 1
        Me._HScr_1.Maximum = 6
        Me._HScr_1.Name = "_HScr_1"
        Me.HelpProvider1.SetShowHelp(Me._HScr_1, CType(resources.GetObject("_HScr_1.ShowHelp"), Boolean))
        Me._HScr_1.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._HScr_1, resources.GetString("_HScr_1.ToolTip"))
        Me._HScr_1.Value = 6
        '
        '_HScr_0
        '
        resources.ApplyResources(Me._HScr_0, "_HScr_0")
        Me._HScr_0.LargeChange = 50
        Me._HScr_0.Maximum = 1024
        Me._HScr_0.Name = "_HScr_0"
        Me.HelpProvider1.SetShowHelp(Me._HScr_0, CType(resources.GetObject("_HScr_0.ShowHelp"), Boolean))
        Me._HScr_0.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me._HScr_0, resources.GetString("_HScr_0.ToolTip"))
        '
        'Frame5
        '
        Me.Frame5.Controls.Add(Me.SldSmp)
        Me.Frame5.Controls.Add(Me.LblSmpInt)
        Me.Frame5.Controls.Add(Me.LblSmpTim)
        Me.Frame5.Controls.Add(Me.Label6)
        Me.Frame5.Controls.Add(Me.Label7)
        resources.ApplyResources(Me.Frame5, "Frame5")
        Me.Frame5.Name = "Frame5"
        Me.HelpProvider1.SetShowHelp(Me.Frame5, CType(resources.GetObject("Frame5.ShowHelp"), Boolean))
        Me.Frame5.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Frame5, resources.GetString("Frame5.ToolTip"))
        '
        'SldSmp
        '
        resources.ApplyResources(Me.SldSmp, "SldSmp")
        Me.SldSmp.LargeChange = 1
        Me.SldSmp.Maximum = 255
        Me.SldSmp.Minimum = 1
        Me.SldSmp.Name = "SldSmp"
        Me.HelpProvider1.SetShowHelp(Me.SldSmp, CType(resources.GetObject("SldSmp.ShowHelp"), Boolean))
        Me.SldSmp.TickStyle = System.Windows.Forms.TickStyle.None
        Me.ToolTip1.SetToolTip(Me.SldSmp, resources.GetString("SldSmp.ToolTip"))
        Me.SldSmp.Value = 1
        '
        'LblSmpInt
        '
        resources.ApplyResources(Me.LblSmpInt, "LblSmpInt")
        Me.LblSmpInt.Name = "LblSmpInt"
        Me.HelpProvider1.SetShowHelp(Me.LblSmpInt, CType(resources.GetObject("LblSmpInt.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblSmpInt, resources.GetString("LblSmpInt.ToolTip"))
        '
        'LblSmpTim
        '
        resources.ApplyResources(Me.LblSmpTim, "LblSmpTim")
        Me.LblSmpTim.Name = "LblSmpTim"
        Me.HelpProvider1.SetShowHelp(Me.LblSmpTim, CType(resources.GetObject("LblSmpTim.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblSmpTim, resources.GetString("LblSmpTim.ToolTip"))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.HelpProvider1.SetShowHelp(Me.Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.HelpProvider1.SetShowHelp(Me.Label7, CType(resources.GetObject("Label7.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.Label7, resources.GetString("Label7.ToolTip"))
        '
        'LblDate
        '
        Me.LblDate.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblDate, "LblDate")
        Me.LblDate.Name = "LblDate"
        Me.HelpProvider1.SetShowHelp(Me.LblDate, CType(resources.GetObject("LblDate.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblDate, resources.GetString("LblDate.ToolTip"))
        '
        'TSPageUpDown
        '
        resources.ApplyResources(Me.TSPageUpDown, "TSPageUpDown")
        Me.TSPageUpDown.ImageList = Me.ImageList1
        Me.TSPageUpDown.Name = "TSPageUpDown"
        Me.HelpProvider1.SetShowHelp(Me.TSPageUpDown, CType(resources.GetObject("TSPageUpDown.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TSPageUpDown, resources.GetString("TSPageUpDown.ToolTip"))
        Me.TSPageUpDown.UseVisualStyleBackColor = True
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
        Me.ImageList1.Images.SetKeyName(11, "hikari.ICO")
        Me.ImageList1.Images.SetKeyName(12, "")
        Me.ImageList1.Images.SetKeyName(13, "Hakei_siro.ICO")
        Me.ImageList1.Images.SetKeyName(14, "Hakei.ICO")
        Me.ImageList1.Images.SetKeyName(15, "")
        Me.ImageList1.Images.SetKeyName(16, "")
        Me.ImageList1.Images.SetKeyName(17, "")
        Me.ImageList1.Images.SetKeyName(18, "")
        Me.ImageList1.Images.SetKeyName(19, "")
        Me.ImageList1.Images.SetKeyName(20, "")
        Me.ImageList1.Images.SetKeyName(21, "")
        Me.ImageList1.Images.SetKeyName(22, "Camera.ICO")
        Me.ImageList1.Images.SetKeyName(23, "UP.ico")
        Me.ImageList1.Images.SetKeyName(24, "down.ico")
        '
        'CmbWindow
        '
        resources.ApplyResources(Me.CmbWindow, "CmbWindow")
        Me.CmbWindow.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.CmbWindow.Name = "CmbWindow"
        Me.HelpProvider1.SetShowHelp(Me.CmbWindow, CType(resources.GetObject("CmbWindow.ShowHelp"), Boolean))
        Me.CmbWindow.Tag = "4"
        Me.ToolTip1.SetToolTip(Me.CmbWindow, resources.GetString("CmbWindow.ToolTip"))
        Me.CmbWindow.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.LblDate)
        resources.ApplyResources(Me.Frame4, "Frame4")
        Me.Frame4.Name = "Frame4"
        Me.HelpProvider1.SetShowHelp(Me.Frame4, CType(resources.GetObject("Frame4.ShowHelp"), Boolean))
        Me.Frame4.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Frame4, resources.GetString("Frame4.ToolTip"))
        '
        'Frame6
        '
        Me.Frame6.Controls.Add(Me.LblSmpTimA6)
        Me.Frame6.Controls.Add(Me.Label2)
        Me.Frame6.Controls.Add(Me.nudSampling)
        Me.Frame6.Controls.Add(Me.lblSmpIntA6)
        Me.Frame6.Controls.Add(Me.LblSmpTimHdA6)
        resources.ApplyResources(Me.Frame6, "Frame6")
        Me.Frame6.Name = "Frame6"
        Me.HelpProvider1.SetShowHelp(Me.Frame6, CType(resources.GetObject("Frame6.ShowHelp"), Boolean))
        Me.Frame6.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Frame6, resources.GetString("Frame6.ToolTip"))
        '
        'LblSmpTimA6
        '
        resources.ApplyResources(Me.LblSmpTimA6, "LblSmpTimA6")
        Me.LblSmpTimA6.Name = "LblSmpTimA6"
        Me.HelpProvider1.SetShowHelp(Me.LblSmpTimA6, CType(resources.GetObject("LblSmpTimA6.ShowHelp"), Boolean))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'nudSampling
        '
        Me.nudSampling.DecimalPlaces = 3
        resources.ApplyResources(Me.nudSampling, "nudSampling")
        Me.nudSampling.Maximum = New Decimal(New Integer() {32000, 0, 0, 0})
        Me.nudSampling.Name = "nudSampling"
        Me.HelpProvider1.SetShowHelp(Me.nudSampling, CType(resources.GetObject("nudSampling.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.nudSampling, resources.GetString("nudSampling.ToolTip"))
        Me.nudSampling.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblSmpIntA6
        '
        resources.ApplyResources(Me.lblSmpIntA6, "lblSmpIntA6")
        Me.lblSmpIntA6.Name = "lblSmpIntA6"
        Me.HelpProvider1.SetShowHelp(Me.lblSmpIntA6, CType(resources.GetObject("lblSmpIntA6.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblSmpIntA6, resources.GetString("lblSmpIntA6.ToolTip"))
        '
        'LblSmpTimHdA6
        '
        resources.ApplyResources(Me.LblSmpTimHdA6, "LblSmpTimHdA6")
        Me.LblSmpTimHdA6.Name = "LblSmpTimHdA6"
        Me.HelpProvider1.SetShowHelp(Me.LblSmpTimHdA6, CType(resources.GetObject("LblSmpTimHdA6.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblSmpTimHdA6, resources.GetString("LblSmpTimHdA6.ToolTip"))
        '
        'Result_Dsp
        '
        Me.Result_Dsp.AllowUserToAddRows = False
        Me.Result_Dsp.AllowUserToDeleteRows = False
        Me.Result_Dsp.AllowUserToResizeRows = False
        Me.Result_Dsp.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Result_Dsp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Result_Dsp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Result_Dsp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Result_Dsp.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Result_Dsp, "Result_Dsp")
        Me.Result_Dsp.Name = "Result_Dsp"
        Me.Result_Dsp.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.Result_Dsp.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        Me.Result_Dsp.RowTemplate.Height = 20
        Me.Result_Dsp.RowTemplate.ReadOnly = True
        Me.Result_Dsp.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Result_Dsp.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Result_Dsp.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Result_Dsp, CType(resources.GetObject("Result_Dsp.ShowHelp"), Boolean))
        '
        'Style_Setting
        '
        Me.Style_Setting.AllowUserToAddRows = False
        Me.Style_Setting.AllowUserToDeleteRows = False
        Me.Style_Setting.AllowUserToResizeRows = False
        Me.Style_Setting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Style_Setting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Style_Setting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Style_Setting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Style_Setting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Style_Setting, "Style_Setting")
        Me.Style_Setting.Name = "Style_Setting"
        Me.Style_Setting.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.Style_Setting.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        Me.Style_Setting.RowTemplate.Height = 20
        Me.Style_Setting.RowTemplate.ReadOnly = True
        Me.Style_Setting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Style_Setting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Style_Setting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Style_Setting, CType(resources.GetObject("Style_Setting.ShowHelp"), Boolean))
        '
        'Measuring_Select
        '
        Me.Measuring_Select.AllowUserToAddRows = False
        Me.Measuring_Select.AllowUserToDeleteRows = False
        Me.Measuring_Select.AllowUserToResizeRows = False
        Me.Measuring_Select.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Measuring_Select.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Measuring_Select.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Measuring_Select.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Measuring_Select.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Measuring_Select, "Measuring_Select")
        Me.Measuring_Select.Name = "Measuring_Select"
        Me.Measuring_Select.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.Measuring_Select.RowTemplate.Height = 20
        Me.Measuring_Select.RowTemplate.ReadOnly = True
        Me.Measuring_Select.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Measuring_Select.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Measuring_Select.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Measuring_Select, CType(resources.GetObject("Measuring_Select.ShowHelp"), Boolean))
        '
        'Trg_Setting
        '
        Me.Trg_Setting.AllowUserToAddRows = False
        Me.Trg_Setting.AllowUserToDeleteRows = False
        Me.Trg_Setting.AllowUserToResizeRows = False
        Me.Trg_Setting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Trg_Setting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Trg_Setting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Trg_Setting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Trg_Setting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Trg_Setting, "Trg_Setting")
        Me.Trg_Setting.Name = "Trg_Setting"
        Me.Trg_Setting.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.Trg_Setting.RowTemplate.Height = 20
        Me.Trg_Setting.RowTemplate.ReadOnly = True
        Me.Trg_Setting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Trg_Setting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Trg_Setting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Trg_Setting, CType(resources.GetObject("Trg_Setting.ShowHelp"), Boolean))
        '
        'Sub_Setting
        '
        Me.Sub_Setting.AllowUserToAddRows = False
        Me.Sub_Setting.AllowUserToDeleteRows = False
        Me.Sub_Setting.AllowUserToResizeRows = False
        Me.Sub_Setting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Sub_Setting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Sub_Setting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Sub_Setting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Sub_Setting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Sub_Setting, "Sub_Setting")
        Me.Sub_Setting.Name = "Sub_Setting"
        Me.Sub_Setting.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
        Me.Sub_Setting.RowTemplate.Height = 20
        Me.Sub_Setting.RowTemplate.ReadOnly = True
        Me.Sub_Setting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Sub_Setting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Sub_Setting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.Sub_Setting, CType(resources.GetObject("Sub_Setting.ShowHelp"), Boolean))
        '
        '_PicPage_4
        '
        Me._PicPage_4.Controls.Add(Me.Style_Setting)
        resources.ApplyResources(Me._PicPage_4, "_PicPage_4")
        Me._PicPage_4.Name = "_PicPage_4"
        Me.HelpProvider1.SetShowHelp(Me._PicPage_4, CType(resources.GetObject("_PicPage_4.ShowHelp"), Boolean))
        '
        '_PicPage_3
        '
        Me._PicPage_3.Controls.Add(Me.Result_Dsp)
        Me._PicPage_3.Controls.Add(Me.CmbWindow)
        Me._PicPage_3.Controls.Add(Me.Label1)
        Me._PicPage_3.Controls.Add(Me.CmdToTrig)
        Me._PicPage_3.Controls.Add(Me._HScrCur_1)
        Me._PicPage_3.Controls.Add(Me._HScrCur_0)
        Me._PicPage_3.Controls.Add(Me._LblCsrName_1)
        Me._PicPage_3.Controls.Add(Me._LblCsrName_0)
        Me._PicPage_3.Controls.Add(Me.ChkCsr)
        resources.ApplyResources(Me._PicPage_3, "_PicPage_3")
        Me._PicPage_3.Name = "_PicPage_3"
        Me.HelpProvider1.SetShowHelp(Me._PicPage_3, CType(resources.GetObject("_PicPage_3.ShowHelp"), Boolean))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        '_HScrCur_1
        '
        resources.ApplyResources(Me._HScrCur_1, "_HScrCur_1")
        Me._HScrCur_1.Maximum = 1032
        Me._HScrCur_1.Name = "_HScrCur_1"
        Me.HelpProvider1.SetShowHelp(Me._HScrCur_1, CType(resources.GetObject("_HScrCur_1.ShowHelp"), Boolean))
        Me._HScrCur_1.TabStop = True
        '
        '_HScrCur_0
        '
        resources.ApplyResources(Me._HScrCur_0, "_HScrCur_0")
        Me._HScrCur_0.Maximum = 1032
        Me._HScrCur_0.Name = "_HScrCur_0"
        Me.HelpProvider1.SetShowHelp(Me._HScrCur_0, CType(resources.GetObject("_HScrCur_0.ShowHelp"), Boolean))
        Me._HScrCur_0.TabStop = True
        '
        '_LblCsrName_1
        '
        resources.ApplyResources(Me._LblCsrName_1, "_LblCsrName_1")
        Me._LblCsrName_1.Name = "_LblCsrName_1"
        Me.HelpProvider1.SetShowHelp(Me._LblCsrName_1, CType(resources.GetObject("_LblCsrName_1.ShowHelp"), Boolean))
        '
        '_LblCsrName_0
        '
        resources.ApplyResources(Me._LblCsrName_0, "_LblCsrName_0")
        Me._LblCsrName_0.Name = "_LblCsrName_0"
        Me.HelpProvider1.SetShowHelp(Me._LblCsrName_0, CType(resources.GetObject("_LblCsrName_0.ShowHelp"), Boolean))
        '
        '_PicPage_2
        '
        Me._PicPage_2.Controls.Add(Me.GroupBox3)
        resources.ApplyResources(Me._PicPage_2, "_PicPage_2")
        Me._PicPage_2.Name = "_PicPage_2"
        Me.HelpProvider1.SetShowHelp(Me._PicPage_2, CType(resources.GetObject("_PicPage_2.ShowHelp"), Boolean))
        '
        '_PicPage_5
        '
        resources.ApplyResources(Me._PicPage_5, "_PicPage_5")
        Me._PicPage_5.Name = "_PicPage_5"
        Me.HelpProvider1.SetShowHelp(Me._PicPage_5, CType(resources.GetObject("_PicPage_5.ShowHelp"), Boolean))
        '
        '_PicPage_1
        '
        Me._PicPage_1.Controls.Add(Me.GroupBox1)
        Me._PicPage_1.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me._PicPage_1, "_PicPage_1")
        Me._PicPage_1.Name = "_PicPage_1"
        Me.HelpProvider1.SetShowHelp(Me._PicPage_1, CType(resources.GetObject("_PicPage_1.ShowHelp"), Boolean))
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.BtnDefault)
        Me.GroupBox1.Controls.Add(Me.ChkRegist)
        Me.GroupBox1.Controls.Add(Me.OmakaseButton3)
        Me.GroupBox1.Controls.Add(Me.OmakaseButton2)
        Me.GroupBox1.Controls.Add(Me.OmakaseButton1)
        Me.GroupBox1.Controls.Add(Me.OmakaseButton0)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'BtnDefault
        '
        resources.ApplyResources(Me.BtnDefault, "BtnDefault")
        Me.BtnDefault.AutoEllipsis = True
        Me.BtnDefault.Name = "BtnDefault"
        Me.HelpProvider1.SetShowHelp(Me.BtnDefault, CType(resources.GetObject("BtnDefault.ShowHelp"), Boolean))
        Me.BtnDefault.UseVisualStyleBackColor = True
        '
        'ChkRegist
        '
        resources.ApplyResources(Me.ChkRegist, "ChkRegist")
        Me.ChkRegist.Name = "ChkRegist"
        Me.HelpProvider1.SetShowHelp(Me.ChkRegist, CType(resources.GetObject("ChkRegist.ShowHelp"), Boolean))
        Me.ChkRegist.UseVisualStyleBackColor = True
        '
        'OmakaseButton3
        '
        resources.ApplyResources(Me.OmakaseButton3, "OmakaseButton3")
        Me.OmakaseButton3.AutoEllipsis = True
        Me.OmakaseButton3.Name = "OmakaseButton3"
        Me.HelpProvider1.SetShowHelp(Me.OmakaseButton3, CType(resources.GetObject("OmakaseButton3.ShowHelp"), Boolean))
        Me.OmakaseButton3.UseVisualStyleBackColor = True
        '
        'OmakaseButton2
        '
        resources.ApplyResources(Me.OmakaseButton2, "OmakaseButton2")
        Me.OmakaseButton2.AutoEllipsis = True
        Me.OmakaseButton2.Name = "OmakaseButton2"
        Me.HelpProvider1.SetShowHelp(Me.OmakaseButton2, CType(resources.GetObject("OmakaseButton2.ShowHelp"), Boolean))
        Me.OmakaseButton2.UseVisualStyleBackColor = True
        '
        'OmakaseButton1
        '
        resources.ApplyResources(Me.OmakaseButton1, "OmakaseButton1")
        Me.OmakaseButton1.AutoEllipsis = True
        Me.OmakaseButton1.Name = "OmakaseButton1"
        Me.HelpProvider1.SetShowHelp(Me.OmakaseButton1, CType(resources.GetObject("OmakaseButton1.ShowHelp"), Boolean))
        Me.OmakaseButton1.UseVisualStyleBackColor = True
        '
        'OmakaseButton0
        '
        resources.ApplyResources(Me.OmakaseButton0, "OmakaseButton0")
        Me.OmakaseButton0.AutoEllipsis = True
        Me.OmakaseButton0.Name = "OmakaseButton0"
        Me.HelpProvider1.SetShowHelp(Me.OmakaseButton0, CType(resources.GetObject("OmakaseButton0.ShowHelp"), Boolean))
        Me.OmakaseButton0.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Sub_Setting)
        Me.GroupBox2.Controls.Add(Me.Trg_Setting)
        Me.GroupBox2.Controls.Add(Me.Frame6)
        Me.GroupBox2.Controls.Add(Me.Measuring_Select)
        Me.GroupBox2.Controls.Add(Me.Frame4)
        Me.GroupBox2.Controls.Add(Me.Frame5)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, CType(resources.GetObject("GroupBox2.ShowHelp"), Boolean))
        Me.GroupBox2.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.ImgSenHoSo)
        Me.Frame3.Controls.Add(Me.ImgSenFuTo)
        resources.ApplyResources(Me.Frame3, "Frame3")
        Me.Frame3.Name = "Frame3"
        Me.HelpProvider1.SetShowHelp(Me.Frame3, CType(resources.GetObject("Frame3.ShowHelp"), Boolean))
        Me.Frame3.TabStop = False
        '
        'ImgSenHoSo
        '
        resources.ApplyResources(Me.ImgSenHoSo, "ImgSenHoSo")
        Me.ImgSenHoSo.Name = "ImgSenHoSo"
        Me.HelpProvider1.SetShowHelp(Me.ImgSenHoSo, CType(resources.GetObject("ImgSenHoSo.ShowHelp"), Boolean))
        Me.ImgSenHoSo.TabStop = False
        '
        'ImgSenFuTo
        '
        resources.ApplyResources(Me.ImgSenFuTo, "ImgSenFuTo")
        Me.ImgSenFuTo.Name = "ImgSenFuTo"
        Me.HelpProvider1.SetShowHelp(Me.ImgSenFuTo, CType(resources.GetObject("ImgSenFuTo.ShowHelp"), Boolean))
        Me.ImgSenFuTo.TabStop = False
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
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZon, Me.MnuYomiDashi, Me.SanSyouTenSou, Me.MnuSokuTei, Me.g_print, Me.MnuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuHoZon
        '
        Me.MnuHoZon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuKeKKaHoZon, Me.MnuZyouKenHoZon, Me.MnuKeKKaPrmHoZon})
        Me.MnuHoZon.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHoZon.MergeIndex = 0
        Me.MnuHoZon.Name = "MnuHoZon"
        resources.ApplyResources(Me.MnuHoZon, "MnuHoZon")
        '
        'MnuKeKKaHoZon
        '
        Me.MnuKeKKaHoZon.Name = "MnuKeKKaHoZon"
        resources.ApplyResources(Me.MnuKeKKaHoZon, "MnuKeKKaHoZon")
        '
        'MnuZyouKenHoZon
        '
        Me.MnuZyouKenHoZon.Name = "MnuZyouKenHoZon"
        resources.ApplyResources(Me.MnuZyouKenHoZon, "MnuZyouKenHoZon")
        '
        'MnuKeKKaPrmHoZon
        '
        Me.MnuKeKKaPrmHoZon.Name = "MnuKeKKaPrmHoZon"
        resources.ApplyResources(Me.MnuKeKKaPrmHoZon, "MnuKeKKaPrmHoZon")
        '
        'MnuYomiDashi
        '
        Me.MnuYomiDashi.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuKeKKaYomiDashi, Me.MnuZyouKenYomiDashi, Me.MnuKeKKaPrmYomiDashi})
        Me.MnuYomiDashi.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuYomiDashi.MergeIndex = 1
        Me.MnuYomiDashi.Name = "MnuYomiDashi"
        resources.ApplyResources(Me.MnuYomiDashi, "MnuYomiDashi")
        '
        'MnuKeKKaYomiDashi
        '
        Me.MnuKeKKaYomiDashi.Name = "MnuKeKKaYomiDashi"
        resources.ApplyResources(Me.MnuKeKKaYomiDashi, "MnuKeKKaYomiDashi")
        '
        'MnuZyouKenYomiDashi
        '
        Me.MnuZyouKenYomiDashi.Name = "MnuZyouKenYomiDashi"
        resources.ApplyResources(Me.MnuZyouKenYomiDashi, "MnuZyouKenYomiDashi")
        '
        'MnuKeKKaPrmYomiDashi
        '
        Me.MnuKeKKaPrmYomiDashi.Name = "MnuKeKKaPrmYomiDashi"
        resources.ApplyResources(Me.MnuKeKKaPrmYomiDashi, "MnuKeKKaPrmYomiDashi")
        '
        'SanSyouTenSou
        '
        Me.SanSyouTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.SanSyouTenSou.MergeIndex = 2
        Me.SanSyouTenSou.Name = "SanSyouTenSou"
        resources.ApplyResources(Me.SanSyouTenSou, "SanSyouTenSou")
        '
        'MnuSokuTei
        '
        Me.MnuSokuTei.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuSokuTei.MergeIndex = 3
        Me.MnuSokuTei.Name = "MnuSokuTei"
        resources.ApplyResources(Me.MnuSokuTei, "MnuSokuTei")
        '
        'g_print
        '
        resources.ApplyResources(Me.g_print, "g_print")
        Me.g_print.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.g_print.MergeIndex = 4
        Me.g_print.Name = "g_print"
        '
        'MnuScreen
        '
        Me.MnuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuScreen.MergeIndex = 6
        Me.MnuScreen.Name = "MnuScreen"
        resources.ApplyResources(Me.MnuScreen, "MnuScreen")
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
        'TSPage
        '
        Me.TSPage.Controls.Add(Me.KouMoku)
        Me.TSPage.Controls.Add(Me.Jiku)
        Me.TSPage.Controls.Add(Me.Cursor_setting)
        Me.TSPage.Controls.Add(Me.Format)
        resources.ApplyResources(Me.TSPage, "TSPage")
        Me.TSPage.Name = "TSPage"
        Me.TSPage.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TSPage, CType(resources.GetObject("TSPage.ShowHelp"), Boolean))
        '
        'KouMoku
        '
        Me.KouMoku.Controls.Add(Me._PicPage_1)
        resources.ApplyResources(Me.KouMoku, "KouMoku")
        Me.KouMoku.Name = "KouMoku"
        Me.HelpProvider1.SetShowHelp(Me.KouMoku, CType(resources.GetObject("KouMoku.ShowHelp"), Boolean))
        Me.KouMoku.UseVisualStyleBackColor = True
        '
        'Jiku
        '
        Me.Jiku.Controls.Add(Me._PicPage_2)
        resources.ApplyResources(Me.Jiku, "Jiku")
        Me.Jiku.Name = "Jiku"
        Me.HelpProvider1.SetShowHelp(Me.Jiku, CType(resources.GetObject("Jiku.ShowHelp"), Boolean))
        Me.Jiku.UseVisualStyleBackColor = True
        '
        'Cursor_setting
        '
        Me.Cursor_setting.Controls.Add(Me._PicPage_3)
        resources.ApplyResources(Me.Cursor_setting, "Cursor_setting")
        Me.Cursor_setting.Name = "Cursor_setting"
        Me.HelpProvider1.SetShowHelp(Me.Cursor_setting, CType(resources.GetObject("Cursor_setting.ShowHelp"), Boolean))
        Me.Cursor_setting.UseVisualStyleBackColor = True
        '
        'Format
        '
        Me.Format.Controls.Add(Me._PicPage_4)
        resources.ApplyResources(Me.Format, "Format")
        Me.Format.Name = "Format"
        Me.HelpProvider1.SetShowHelp(Me.Format, CType(resources.GetObject("Format.ShowHelp"), Boolean))
        Me.Format.UseVisualStyleBackColor = True
        '
        'LblBaiRitu1
        '
        Me.LblBaiRitu1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblBaiRitu1, "LblBaiRitu1")
        Me.LblBaiRitu1.Name = "LblBaiRitu1"
        Me.HelpProvider1.SetShowHelp(Me.LblBaiRitu1, CType(resources.GetObject("LblBaiRitu1.ShowHelp"), Boolean))
        '
        'LblIChi1
        '
        Me.LblIChi1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblIChi1, "LblIChi1")
        Me.LblIChi1.Name = "LblIChi1"
        Me.HelpProvider1.SetShowHelp(Me.LblIChi1, CType(resources.GetObject("LblIChi1.ShowHelp"), Boolean))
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
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileLoad, Me.Save, Me.ToolStripLabel1, Me.Comment, Me.ToolStripLabel2, Me.Print, Me.ToolStripLabel3, Me.ToRef, Me.DelRef, Me.ToolStripSeparator1, Me.Escape, Me.ToolStripSeparator2, Me.Mesure, Me.Off, Me.ToolStripLabel4, Me.ScreenCap, Me.ToolStripLabel5, Me.TrigerSet, Me.TrigerGet, Me.MesureGet})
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
        'Print
        '
        resources.ApplyResources(Me.Print, "Print")
        Me.Print.Name = "Print"
        '
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        '
        'ToRef
        '
        resources.ApplyResources(Me.ToRef, "ToRef")
        Me.ToRef.Name = "ToRef"
        '
        'DelRef
        '
        resources.ApplyResources(Me.DelRef, "DelRef")
        Me.DelRef.Name = "DelRef"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'Escape
        '
        resources.ApplyResources(Me.Escape, "Escape")
        Me.Escape.Name = "Escape"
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
        'ToolStripLabel4
        '
        resources.ApplyResources(Me.ToolStripLabel4, "ToolStripLabel4")
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.AutoToolTip = False
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ToolStripLabel5
        '
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        '
        'TrigerSet
        '
        resources.ApplyResources(Me.TrigerSet, "TrigerSet")
        Me.TrigerSet.Name = "TrigerSet"
        '
        'TrigerGet
        '
        resources.ApplyResources(Me.TrigerGet, "TrigerGet")
        Me.TrigerGet.Name = "TrigerGet"
        '
        'MesureGet
        '
        resources.ApplyResources(Me.MesureGet, "MesureGet")
        Me.MesureGet.Name = "MesureGet"
        '
        'TimReDraw
        '
        Me.TimReDraw.Interval = 10
        '
        'Timer1
        '
        Me.Timer1.Interval = 50
        '
        'TimReSize
        '
        Me.TimReSize.Interval = 10
        '
        'Timer2
        '
        Me.Timer2.Interval = 50
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmGraph
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.TSPageUpDown)
        Me.Controls.Add(Me.Picture1)
        Me.Controls.Add(Me._HScr_1)
        Me.Controls.Add(Me._HScr_0)
        Me.Controls.Add(Me.LblBaiRitu)
        Me.Controls.Add(Me.LblIChi)
        Me.Controls.Add(Me._VScr_1)
        Me.Controls.Add(Me._VScr_0)
        Me.Controls.Add(Me.LblBaiRitu1)
        Me.Controls.Add(Me.LblIChi1)
        Me.Controls.Add(Me.TSPage)
        Me.Controls.Add(Me._PicPage_5)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmGraph"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._VScr_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._HScr_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._HScr_0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame5.ResumeLayout(False)
        CType(Me.SldSmp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmbWindow, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame4.ResumeLayout(False)
        Me.Frame6.ResumeLayout(False)
        CType(Me.nudSampling, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Result_Dsp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Style_Setting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Measuring_Select, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Trg_Setting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Sub_Setting, System.ComponentModel.ISupportInitialize).EndInit()
        Me._PicPage_4.ResumeLayout(False)
        Me._PicPage_3.ResumeLayout(False)
        Me._PicPage_3.PerformLayout()
        Me._PicPage_2.ResumeLayout(False)
        Me._PicPage_1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        CType(Me.ImgSenHoSo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImgSenFuTo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TSPage.ResumeLayout(False)
        Me.KouMoku.ResumeLayout(False)
        Me.Jiku.ResumeLayout(False)
        Me.Cursor_setting.ResumeLayout(False)
        Me.Format.ResumeLayout(False)
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region
End Class
End Namespace
