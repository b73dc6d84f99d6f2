Namespace Project1
Partial Class Panaterm
    Inherits System.Windows.Forms.Form

    'メモ : 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Panaterm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblStat = New System.Windows.Forms.Label()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.lblComStatus = New System.Windows.Forms.Label()
        Me.lblMesText = New System.Windows.Forms.Label()
        Me.PicStat = New System.Windows.Forms.Panel()
        Me.PicComDisconnect = New System.Windows.Forms.PictureBox()
        Me.PicComWaiting = New System.Windows.Forms.PictureBox()
        Me.PicComConnect = New System.Windows.Forms.PictureBox()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSeTteiOya = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuSeTtei_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuCulture_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuCulture_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuCulture_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuCulture_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSyuuRyou = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_Oya_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_12 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_15 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_10 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_11 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_13 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_14 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_16 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_18 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_22 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_19 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_26 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_27 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_20 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_21 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_23 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_24 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_25 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_28 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuHyouji_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuWindow = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuWin_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuWin_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me._MnuWin_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTool_Oya = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_0 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_3 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_6 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_7 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_8 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_9 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuTool_9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuDspWelcome = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuToClipBoard = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSepa_A = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuMelbetecHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuVerGrp = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem20 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ComDlgPreview = New System.Windows.Forms.PrintPreviewDialog()
        Me.TimAllClose = New System.Windows.Forms.Timer(Me.components)
        Me.TimFrmPopEEPDisable = New System.Windows.Forms.Timer(Me.components)
        Me.TimFrmEEPDisable = New System.Windows.Forms.Timer(Me.components)
        Me.ComDlgOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ComDlgSave = New System.Windows.Forms.SaveFileDialog()
        Me.ComDlgFont = New System.Windows.Forms.FontDialog()
        Me.ComDlgColor = New System.Windows.Forms.ColorDialog()
        Me.ComDlgPrint = New System.Windows.Forms.PrintDialog()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.CDHelpOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CDHelpSave = New System.Windows.Forms.SaveFileDialog()
        Me.CDHelpFont = New System.Windows.Forms.FontDialog()
        Me.CDHelpColor = New System.Windows.Forms.ColorDialog()
        Me.CDHelpPrint = New System.Windows.Forms.PrintDialog()
        Me.ComHeartBeat = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ComRetry = New System.Windows.Forms.Timer(Me.components)
        Me.PicStat.SuspendLayout()
        CType(Me.PicComDisconnect, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicComWaiting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicComConnect, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        'LblStat
        resources.ApplyResources(Me.LblStat, "LblStat")
        Me.LblStat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HelpProvider1.SetHelpKeyword(Me.LblStat, resources.GetString("LblStat.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.LblStat, CType(resources.GetObject("LblStat.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.LblStat, resources.GetString("LblStat.HelpString"))
        Me.LblStat.Name = "LblStat"
        Me.HelpProvider1.SetShowHelp(Me.LblStat, CType(resources.GetObject("LblStat.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.LblStat, resources.GetString("LblStat.ToolTip"))
        'PBar
        resources.ApplyResources(Me.PBar, "PBar")
        Me.HelpProvider1.SetHelpKeyword(Me.PBar, resources.GetString("PBar.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.PBar, CType(resources.GetObject("PBar.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.PBar, resources.GetString("PBar.HelpString"))
        Me.PBar.Name = "PBar"
        Me.HelpProvider1.SetShowHelp(Me.PBar, CType(resources.GetObject("PBar.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.PBar, resources.GetString("PBar.ToolTip"))
        'lblComStatus
        resources.ApplyResources(Me.lblComStatus, "lblComStatus")
        Me.lblComStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HelpProvider1.SetHelpKeyword(Me.lblComStatus, resources.GetString("lblComStatus.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.lblComStatus, CType(resources.GetObject("lblComStatus.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.lblComStatus, resources.GetString("lblComStatus.HelpString"))
        Me.lblComStatus.Name = "lblComStatus"
        Me.HelpProvider1.SetShowHelp(Me.lblComStatus, CType(resources.GetObject("lblComStatus.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblComStatus, resources.GetString("lblComStatus.ToolTip"))
        'lblMesText
        resources.ApplyResources(Me.lblMesText, "lblMesText")
        Me.lblMesText.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.HelpProvider1.SetHelpKeyword(Me.lblMesText, resources.GetString("lblMesText.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.lblMesText, CType(resources.GetObject("lblMesText.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.lblMesText, resources.GetString("lblMesText.HelpString"))
        Me.lblMesText.Name = "lblMesText"
        Me.HelpProvider1.SetShowHelp(Me.lblMesText, CType(resources.GetObject("lblMesText.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblMesText, resources.GetString("lblMesText.ToolTip"))
        'PicStat
        resources.ApplyResources(Me.PicStat, "PicStat")
        Me.PicStat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicStat.Controls.Add(Me.PicComDisconnect)
        Me.PicStat.Controls.Add(Me.PicComWaiting)
        Me.PicStat.Controls.Add(Me.PicComConnect)
        Me.PicStat.Controls.Add(Me.lblComStatus)
        Me.PicStat.Controls.Add(Me.PBar)
        Me.PicStat.Controls.Add(Me.LblStat)
        Me.HelpProvider1.SetHelpKeyword(Me.PicStat, resources.GetString("PicStat.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.PicStat, CType(resources.GetObject("PicStat.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.PicStat, resources.GetString("PicStat.HelpString"))
        Me.PicStat.Name = "PicStat"
        Me.HelpProvider1.SetShowHelp(Me.PicStat, CType(resources.GetObject("PicStat.ShowHelp"), Boolean))
        Me.PicStat.TabStop = True
        Me.ToolTip1.SetToolTip(Me.PicStat, resources.GetString("PicStat.ToolTip"))
        'PicComDisconnect
        resources.ApplyResources(Me.PicComDisconnect, "PicComDisconnect")
        Me.HelpProvider1.SetHelpKeyword(Me.PicComDisconnect, resources.GetString("PicComDisconnect.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.PicComDisconnect, CType(resources.GetObject("PicComDisconnect.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.PicComDisconnect, resources.GetString("PicComDisconnect.HelpString"))
        Me.PicComDisconnect.Name = "PicComDisconnect"
        Me.HelpProvider1.SetShowHelp(Me.PicComDisconnect, CType(resources.GetObject("PicComDisconnect.ShowHelp"), Boolean))
        Me.PicComDisconnect.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicComDisconnect, resources.GetString("PicComDisconnect.ToolTip"))
        'PicComWaiting
        resources.ApplyResources(Me.PicComWaiting, "PicComWaiting")
        Me.HelpProvider1.SetHelpKeyword(Me.PicComWaiting, resources.GetString("PicComWaiting.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.PicComWaiting, CType(resources.GetObject("PicComWaiting.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.PicComWaiting, resources.GetString("PicComWaiting.HelpString"))
        Me.PicComWaiting.Name = "PicComWaiting"
        Me.HelpProvider1.SetShowHelp(Me.PicComWaiting, CType(resources.GetObject("PicComWaiting.ShowHelp"), Boolean))
        Me.PicComWaiting.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicComWaiting, resources.GetString("PicComWaiting.ToolTip"))
        'PicComConnect
        resources.ApplyResources(Me.PicComConnect, "PicComConnect")
        Me.HelpProvider1.SetHelpKeyword(Me.PicComConnect, resources.GetString("PicComConnect.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.PicComConnect, CType(resources.GetObject("PicComConnect.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.PicComConnect, resources.GetString("PicComConnect.HelpString"))
        Me.PicComConnect.Name = "PicComConnect"
        Me.HelpProvider1.SetShowHelp(Me.PicComConnect, CType(resources.GetObject("PicComConnect.ShowHelp"), Boolean))
        Me.PicComConnect.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicComConnect, resources.GetString("PicComConnect.ToolTip"))
        'MainMenu1
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.HelpProvider1.SetHelpKeyword(Me.MainMenu1, resources.GetString("MainMenu1.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.MainMenu1, CType(resources.GetObject("MainMenu1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.MainMenu1, resources.GetString("MainMenu1.HelpString"))
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me._MnuHyouji_Oya_0, Me.MnuWindow, Me.MnuTool_Oya, Me.MnuHelp})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.MainMenu1, resources.GetString("MainMenu1.ToolTip"))
        'MnuFil
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuSeTteiOya, Me.MnuClose, Me.MnuSyuuRyou})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me.MnuFil.Name = "MnuFil"
        'MnuSeTteiOya
        resources.ApplyResources(Me.MnuSeTteiOya, "MnuSeTteiOya")
        Me.MnuSeTteiOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuSeTtei_0, Me._MnuSeTtei_1, Me._MnuSeTtei_2, Me._MnuSeTtei_3, Me._MnuSeTtei_6, Me._MnuSeTtei_5, Me._MnuSeTtei_4})
        Me.MnuSeTteiOya.Name = "MnuSeTteiOya"
        '_MnuSeTtei_0
        resources.ApplyResources(Me._MnuSeTtei_0, "_MnuSeTtei_0")
        Me._MnuSeTtei_0.Name = "_MnuSeTtei_0"
        '_MnuSeTtei_1
        resources.ApplyResources(Me._MnuSeTtei_1, "_MnuSeTtei_1")
        Me._MnuSeTtei_1.Name = "_MnuSeTtei_1"
        '_MnuSeTtei_2
        resources.ApplyResources(Me._MnuSeTtei_2, "_MnuSeTtei_2")
        Me._MnuSeTtei_2.Name = "_MnuSeTtei_2"
        '_MnuSeTtei_3
        resources.ApplyResources(Me._MnuSeTtei_3, "_MnuSeTtei_3")
        Me._MnuSeTtei_3.Name = "_MnuSeTtei_3"
        '_MnuSeTtei_6
        resources.ApplyResources(Me._MnuSeTtei_6, "_MnuSeTtei_6")
        Me._MnuSeTtei_6.Name = "_MnuSeTtei_6"
        '_MnuSeTtei_5
        resources.ApplyResources(Me._MnuSeTtei_5, "_MnuSeTtei_5")
        Me._MnuSeTtei_5.Name = "_MnuSeTtei_5"
        '_MnuSeTtei_4
        resources.ApplyResources(Me._MnuSeTtei_4, "_MnuSeTtei_4")
        Me._MnuSeTtei_4.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuCulture_0, Me._MnuCulture_1, Me._MnuCulture_2, Me._MnuCulture_3})
        Me._MnuSeTtei_4.Name = "_MnuSeTtei_4"
        '_MnuCulture_0
        resources.ApplyResources(Me._MnuCulture_0, "_MnuCulture_0")
        Me._MnuCulture_0.Name = "_MnuCulture_0"
        '_MnuCulture_1
        resources.ApplyResources(Me._MnuCulture_1, "_MnuCulture_1")
        Me._MnuCulture_1.Name = "_MnuCulture_1"
        '_MnuCulture_2
        resources.ApplyResources(Me._MnuCulture_2, "_MnuCulture_2")
        Me._MnuCulture_2.Name = "_MnuCulture_2"
        '_MnuCulture_3
        resources.ApplyResources(Me._MnuCulture_3, "_MnuCulture_3")
        Me._MnuCulture_3.Name = "_MnuCulture_3"
        'MnuClose
        resources.ApplyResources(Me.MnuClose, "MnuClose")
        Me.MnuClose.Name = "MnuClose"
        'MnuSyuuRyou
        resources.ApplyResources(Me.MnuSyuuRyou, "MnuSyuuRyou")
        Me.MnuSyuuRyou.Name = "MnuSyuuRyou"
        '_MnuHyouji_Oya_0
        resources.ApplyResources(Me._MnuHyouji_Oya_0, "_MnuHyouji_Oya_0")
        Me._MnuHyouji_Oya_0.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuHyouji_0, Me._MnuHyouji_1, Me._MnuHyouji_2, Me._MnuHyouji_3, Me._MnuHyouji_5, Me._MnuHyouji_4, Me._MnuHyouji_12, Me._MnuHyouji_15, Me._MnuHyouji_6, Me._MnuHyouji_10, Me._MnuHyouji_11, Me._MnuHyouji_13, Me._MnuHyouji_14, Me._MnuHyouji_16, Me._MnuHyouji_18, Me._MnuHyouji_22, Me._MnuHyouji_19, Me._MnuHyouji_26, Me._MnuHyouji_27, Me._MnuHyouji_20, Me._MnuHyouji_21, Me._MnuHyouji_23, Me._MnuHyouji_24, Me._MnuHyouji_25, Me._MnuHyouji_28, Me._MnuHyouji_7, Me._MnuHyouji_9})
        Me._MnuHyouji_Oya_0.MergeAction = System.Windows.Forms.MergeAction.Remove
        Me._MnuHyouji_Oya_0.Name = "_MnuHyouji_Oya_0"
        '_MnuHyouji_0
        resources.ApplyResources(Me._MnuHyouji_0, "_MnuHyouji_0")
        Me._MnuHyouji_0.Name = "_MnuHyouji_0"
        '_MnuHyouji_1
        resources.ApplyResources(Me._MnuHyouji_1, "_MnuHyouji_1")
        Me._MnuHyouji_1.Name = "_MnuHyouji_1"
        '_MnuHyouji_2
        resources.ApplyResources(Me._MnuHyouji_2, "_MnuHyouji_2")
        Me._MnuHyouji_2.Name = "_MnuHyouji_2"
        '_MnuHyouji_3
        resources.ApplyResources(Me._MnuHyouji_3, "_MnuHyouji_3")
        Me._MnuHyouji_3.Name = "_MnuHyouji_3"
        '_MnuHyouji_5
        resources.ApplyResources(Me._MnuHyouji_5, "_MnuHyouji_5")
        Me._MnuHyouji_5.Name = "_MnuHyouji_5"
        '_MnuHyouji_4
        resources.ApplyResources(Me._MnuHyouji_4, "_MnuHyouji_4")
        Me._MnuHyouji_4.Name = "_MnuHyouji_4"
        '_MnuHyouji_12
        resources.ApplyResources(Me._MnuHyouji_12, "_MnuHyouji_12")
        Me._MnuHyouji_12.Name = "_MnuHyouji_12"
        '_MnuHyouji_15
        resources.ApplyResources(Me._MnuHyouji_15, "_MnuHyouji_15")
        Me._MnuHyouji_15.Name = "_MnuHyouji_15"
        '_MnuHyouji_6
        resources.ApplyResources(Me._MnuHyouji_6, "_MnuHyouji_6")
        Me._MnuHyouji_6.Name = "_MnuHyouji_6"
        '_MnuHyouji_10
        resources.ApplyResources(Me._MnuHyouji_10, "_MnuHyouji_10")
        Me._MnuHyouji_10.Name = "_MnuHyouji_10"
        '_MnuHyouji_11
        resources.ApplyResources(Me._MnuHyouji_11, "_MnuHyouji_11")
        Me._MnuHyouji_11.Name = "_MnuHyouji_11"
        '_MnuHyouji_13
        resources.ApplyResources(Me._MnuHyouji_13, "_MnuHyouji_13")
        Me._MnuHyouji_13.Name = "_MnuHyouji_13"
        '_MnuHyouji_14
        resources.ApplyResources(Me._MnuHyouji_14, "_MnuHyouji_14")
        Me._MnuHyouji_14.Name = "_MnuHyouji_14"
        '_MnuHyouji_16
        resources.ApplyResources(Me._MnuHyouji_16, "_MnuHyouji_16")
        Me._MnuHyouji_16.Name = "_MnuHyouji_16"
        '_MnuHyouji_18
        resources.ApplyResources(Me._MnuHyouji_18, "_MnuHyouji_18")
        Me._MnuHyouji_18.Name = "_MnuHyouji_18"
        '_MnuHyouji_22
        resources.ApplyResources(Me._MnuHyouji_22, "_MnuHyouji_22")
        Me._MnuHyouji_22.Name = "_MnuHyouji_22"
        '_MnuHyouji_19
        resources.ApplyResources(Me._MnuHyouji_19, "_MnuHyouji_19")
        Me._MnuHyouji_19.Name = "_MnuHyouji_19"
        '_MnuHyouji_26
        resources.ApplyResources(Me._MnuHyouji_26, "_MnuHyouji_26")
        Me._MnuHyouji_26.Name = "_MnuHyouji_26"
        '_MnuHyouji_27
        resources.ApplyResources(Me._MnuHyouji_27, "_MnuHyouji_27")
        Me._MnuHyouji_27.Name = "_MnuHyouji_27"
        '_MnuHyouji_20
        resources.ApplyResources(Me._MnuHyouji_20, "_MnuHyouji_20")
        Me._MnuHyouji_20.Name = "_MnuHyouji_20"
        '_MnuHyouji_21
        resources.ApplyResources(Me._MnuHyouji_21, "_MnuHyouji_21")
        Me._MnuHyouji_21.Name = "_MnuHyouji_21"
        '_MnuHyouji_23
        resources.ApplyResources(Me._MnuHyouji_23, "_MnuHyouji_23")
        Me._MnuHyouji_23.Name = "_MnuHyouji_23"
        '_MnuHyouji_24
        resources.ApplyResources(Me._MnuHyouji_24, "_MnuHyouji_24")
        Me._MnuHyouji_24.Name = "_MnuHyouji_24"
        '_MnuHyouji_25
        resources.ApplyResources(Me._MnuHyouji_25, "_MnuHyouji_25")
        Me._MnuHyouji_25.Name = "_MnuHyouji_25"
        '_MnuHyouji_28
        resources.ApplyResources(Me._MnuHyouji_28, "_MnuHyouji_28")
        Me._MnuHyouji_28.Name = "_MnuHyouji_28"
        '_MnuHyouji_7
        resources.ApplyResources(Me._MnuHyouji_7, "_MnuHyouji_7")
        Me._MnuHyouji_7.Name = "_MnuHyouji_7"
        '_MnuHyouji_9
        resources.ApplyResources(Me._MnuHyouji_9, "_MnuHyouji_9")
        Me._MnuHyouji_9.Name = "_MnuHyouji_9"
        'MnuWindow
        resources.ApplyResources(Me.MnuWindow, "MnuWindow")
        Me.MnuWindow.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuWin_1, Me._MnuWin_2, Me._MnuWin_0})
        Me.MnuWindow.Name = "MnuWindow"
        '_MnuWin_1
        resources.ApplyResources(Me._MnuWin_1, "_MnuWin_1")
        Me._MnuWin_1.Name = "_MnuWin_1"
        '_MnuWin_2
        resources.ApplyResources(Me._MnuWin_2, "_MnuWin_2")
        Me._MnuWin_2.Name = "_MnuWin_2"
        '_MnuWin_0
        resources.ApplyResources(Me._MnuWin_0, "_MnuWin_0")
        Me._MnuWin_0.Name = "_MnuWin_0"
        'MnuTool_Oya
        resources.ApplyResources(Me.MnuTool_Oya, "MnuTool_Oya")
        Me.MnuTool_Oya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuSepa_0, Me.MnuTool_0, Me.MnuSepa_1, Me.MnuTool_1, Me.MnuSepa_2, Me.MnuTool_2, Me.MnuSepa_3, Me.MnuTool_3, Me.MnuSepa_4, Me.MnuTool_4, Me.MnuSepa_5, Me.MnuTool_5, Me.MnuSepa_6, Me.MnuTool_6, Me.MnuSepa_7, Me.MnuTool_7, Me.MnuSepa_8, Me.MnuTool_8, Me.MnuSepa_9, Me.MnuTool_9})
        Me.MnuTool_Oya.Name = "MnuTool_Oya"
        'MnuSepa_0
        resources.ApplyResources(Me.MnuSepa_0, "MnuSepa_0")
        Me.MnuSepa_0.Name = "MnuSepa_0"
        'MnuTool_0
        resources.ApplyResources(Me.MnuTool_0, "MnuTool_0")
        Me.MnuTool_0.Name = "MnuTool_0"
        'MnuSepa_1
        resources.ApplyResources(Me.MnuSepa_1, "MnuSepa_1")
        Me.MnuSepa_1.Name = "MnuSepa_1"
        'MnuTool_1
        resources.ApplyResources(Me.MnuTool_1, "MnuTool_1")
        Me.MnuTool_1.Name = "MnuTool_1"
        'MnuSepa_2
        resources.ApplyResources(Me.MnuSepa_2, "MnuSepa_2")
        Me.MnuSepa_2.Name = "MnuSepa_2"
        'MnuTool_2
        resources.ApplyResources(Me.MnuTool_2, "MnuTool_2")
        Me.MnuTool_2.Name = "MnuTool_2"
        'MnuSepa_3
        resources.ApplyResources(Me.MnuSepa_3, "MnuSepa_3")
        Me.MnuSepa_3.Name = "MnuSepa_3"
        'MnuTool_3
        resources.ApplyResources(Me.MnuTool_3, "MnuTool_3")
        Me.MnuTool_3.Name = "MnuTool_3"
        'MnuSepa_4
        resources.ApplyResources(Me.MnuSepa_4, "MnuSepa_4")
        Me.MnuSepa_4.Name = "MnuSepa_4"
        'MnuTool_4
        resources.ApplyResources(Me.MnuTool_4, "MnuTool_4")
        Me.MnuTool_4.Name = "MnuTool_4"
        'MnuSepa_5
        resources.ApplyResources(Me.MnuSepa_5, "MnuSepa_5")
        Me.MnuSepa_5.Name = "MnuSepa_5"
        'MnuTool_5
        resources.ApplyResources(Me.MnuTool_5, "MnuTool_5")
        Me.MnuTool_5.Name = "MnuTool_5"
        'MnuSepa_6
        resources.ApplyResources(Me.MnuSepa_6, "MnuSepa_6")
        Me.MnuSepa_6.Name = "MnuSepa_6"
        'MnuTool_6
        resources.ApplyResources(Me.MnuTool_6, "MnuTool_6")
        Me.MnuTool_6.Name = "MnuTool_6"
        'MnuSepa_7
        resources.ApplyResources(Me.MnuSepa_7, "MnuSepa_7")
        Me.MnuSepa_7.Name = "MnuSepa_7"
        'MnuTool_7
        resources.ApplyResources(Me.MnuTool_7, "MnuTool_7")
        Me.MnuTool_7.Name = "MnuTool_7"
        'MnuSepa_8
        resources.ApplyResources(Me.MnuSepa_8, "MnuSepa_8")
        Me.MnuSepa_8.Name = "MnuSepa_8"
        'MnuTool_8
        resources.ApplyResources(Me.MnuTool_8, "MnuTool_8")
        Me.MnuTool_8.Name = "MnuTool_8"
        'MnuSepa_9
        resources.ApplyResources(Me.MnuSepa_9, "MnuSepa_9")
        Me.MnuSepa_9.Name = "MnuSepa_9"
        'MnuTool_9
        resources.ApplyResources(Me.MnuTool_9, "MnuTool_9")
        Me.MnuTool_9.Name = "MnuTool_9"
        'MnuHelp
        resources.ApplyResources(Me.MnuHelp, "MnuHelp")
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuDspWelcome, Me.MnuToClipBoard, Me.MnuSepa_A, Me.MnuMelbetecHelp, Me.MnuVerGrp})
        Me.MnuHelp.Name = "MnuHelp"
        'MnuDspWelcome
        resources.ApplyResources(Me.MnuDspWelcome, "MnuDspWelcome")
        Me.MnuDspWelcome.Checked = True
        Me.MnuDspWelcome.CheckState = System.Windows.Forms.CheckState.Checked
        Me.MnuDspWelcome.Name = "MnuDspWelcome"
        'MnuToClipBoard
        resources.ApplyResources(Me.MnuToClipBoard, "MnuToClipBoard")
        Me.MnuToClipBoard.Name = "MnuToClipBoard"
        'MnuSepa_A
        resources.ApplyResources(Me.MnuSepa_A, "MnuSepa_A")
        Me.MnuSepa_A.Name = "MnuSepa_A"
        'MnuMelbetecHelp
        resources.ApplyResources(Me.MnuMelbetecHelp, "MnuMelbetecHelp")
        Me.MnuMelbetecHelp.Name = "MnuMelbetecHelp"
        'MnuVerGrp
        resources.ApplyResources(Me.MnuVerGrp, "MnuVerGrp")
        Me.MnuVerGrp.Name = "MnuVerGrp"
        'ToolStrip1
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.HelpProvider1.SetHelpKeyword(Me.ToolStrip1, resources.GetString("ToolStrip1.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.ToolStrip1, resources.GetString("ToolStrip1.HelpString"))
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton8, Me.ToolStripButton11, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton4, Me.ToolStripButton12, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripSeparator1, Me.ToolStripDropDownButton1, Me.ToolStripSeparator3, Me.ToolStripButton7})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ToolStrip1, resources.GetString("ToolStrip1.ToolTip"))
        'ToolStripButton8
        resources.ApplyResources(Me.ToolStripButton8, "ToolStripButton8")
        Me.ToolStripButton8.Image = My.Resources.Resources.USBconnect256
        Me.ToolStripButton8.Name = "ToolStripButton8"
        'ToolStripButton11
        resources.ApplyResources(Me.ToolStripButton11, "ToolStripButton11")
        Me.ToolStripButton11.Image = My.Resources.Resources.AxisID256
        Me.ToolStripButton11.Name = "ToolStripButton11"
        'ToolStripSeparator2
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        'ToolStripButton1
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Image = My.Resources.Resources.Parameter256
        Me.ToolStripButton1.Name = "ToolStripButton1"
        'ToolStripButton2
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.Image = My.Resources.Resources.Monitor256
        Me.ToolStripButton2.Name = "ToolStripButton2"
        'ToolStripButton3
        resources.ApplyResources(Me.ToolStripButton3, "ToolStripButton3")
        Me.ToolStripButton3.Image = My.Resources.Resources.Alarm256
        Me.ToolStripButton3.Name = "ToolStripButton3"
        'ToolStripButton5
        resources.ApplyResources(Me.ToolStripButton5, "ToolStripButton5")
        Me.ToolStripButton5.Image = My.Resources.Resources.GainTuning256
        Me.ToolStripButton5.Name = "ToolStripButton5"
        'ToolStripButton6
        resources.ApplyResources(Me.ToolStripButton6, "ToolStripButton6")
        Me.ToolStripButton6.Image = My.Resources.Resources.WaveGraphic256
        Me.ToolStripButton6.Name = "ToolStripButton6"
        'ToolStripButton4
        resources.ApplyResources(Me.ToolStripButton4, "ToolStripButton4")
        Me.ToolStripButton4.Image = My.Resources.Resources.TrialRun256
        Me.ToolStripButton4.Name = "ToolStripButton4"
        'ToolStripButton12
        resources.ApplyResources(Me.ToolStripButton12, "ToolStripButton12")
        Me.ToolStripButton12.Image = My.Resources.Resources.FitGain256
        Me.ToolStripButton12.Name = "ToolStripButton12"
        'ToolStripButton9
        resources.ApplyResources(Me.ToolStripButton9, "ToolStripButton9")
        Me.ToolStripButton9.Image = My.Resources.Resources.FrequencySpecific256
        Me.ToolStripButton9.Name = "ToolStripButton9"
        'ToolStripButton10
        resources.ApplyResources(Me.ToolStripButton10, "ToolStripButton10")
        Me.ToolStripButton10.Image = My.Resources.Resources.PinAssign256
        Me.ToolStripButton10.Name = "ToolStripButton10"
        'ToolStripSeparator1
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        'ToolStripDropDownButton1
        resources.ApplyResources(Me.ToolStripDropDownButton1, "ToolStripDropDownButton1")
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.[Text]
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem9, Me.ToolStripMenuItem5, Me.ToolStripMenuItem3, Me.ToolStripMenuItem1, Me.ToolStripMenuItem4, Me.ToolStripMenuItem2, Me.ToolStripMenuItem8, Me.ToolStripMenuItem10, Me.ToolStripMenuItem14, Me.ToolStripMenuItem11, Me.ToolStripMenuItem18, Me.ToolStripMenuItem19, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem15, Me.ToolStripMenuItem16, Me.ToolStripMenuItem17, Me.ToolStripMenuItem20, Me.ToolStripMenuItem7})
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        'ToolStripMenuItem6
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        Me.ToolStripMenuItem6.Image = My.Resources.Resources.GainTuning256
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        'ToolStripMenuItem9
        resources.ApplyResources(Me.ToolStripMenuItem9, "ToolStripMenuItem9")
        Me.ToolStripMenuItem9.Image = My.Resources.Resources.TrialRun256
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        'ToolStripMenuItem5
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        Me.ToolStripMenuItem5.Image = My.Resources.Resources.FrequencySpecific256
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        'ToolStripMenuItem3
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        Me.ToolStripMenuItem3.Image = My.Resources.Resources.PinAssign256
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        'ToolStripMenuItem1
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        Me.ToolStripMenuItem1.Image = My.Resources.Resources.TroubleShooting256
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        'ToolStripMenuItem4
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        Me.ToolStripMenuItem4.Image = My.Resources.Resources.AnalogInputAdjust256
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        'ToolStripMenuItem2
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        Me.ToolStripMenuItem2.Image = My.Resources.Resources.SearchOrigin256
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        'ToolStripMenuItem8
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        Me.ToolStripMenuItem8.Image = My.Resources.Resources.SetupWizard256
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        'ToolStripMenuItem10
        resources.ApplyResources(Me.ToolStripMenuItem10, "ToolStripMenuItem10")
        Me.ToolStripMenuItem10.Image = My.Resources.Resources.Parameter256
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        'ToolStripMenuItem14
        resources.ApplyResources(Me.ToolStripMenuItem14, "ToolStripMenuItem14")
        Me.ToolStripMenuItem14.Image = My.Resources.Resources.BatteryRefresh256
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        'ToolStripMenuItem11
        resources.ApplyResources(Me.ToolStripMenuItem11, "ToolStripMenuItem11")
        Me.ToolStripMenuItem11.Image = My.Resources.Resources.BlockEditor256
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        'ToolStripMenuItem18
        resources.ApplyResources(Me.ToolStripMenuItem18, "ToolStripMenuItem18")
        Me.ToolStripMenuItem18.Image = My.Resources.Resources.BlockEditor_2_256
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        'ToolStripMenuItem19
        resources.ApplyResources(Me.ToolStripMenuItem19, "ToolStripMenuItem19")
        Me.ToolStripMenuItem19.Image = My.Resources.Resources.Parameter256
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        'ToolStripMenuItem12
        resources.ApplyResources(Me.ToolStripMenuItem12, "ToolStripMenuItem12")
        Me.ToolStripMenuItem12.Image = My.Resources.Resources.PinAssign256
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        'ToolStripMenuItem13
        resources.ApplyResources(Me.ToolStripMenuItem13, "ToolStripMenuItem13")
        Me.ToolStripMenuItem13.Image = My.Resources.Resources.BlockMonitor256
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        'ToolStripMenuItem15
        resources.ApplyResources(Me.ToolStripMenuItem15, "ToolStripMenuItem15")
        Me.ToolStripMenuItem15.Image = My.Resources.Resources.DeteriorationDiagnosis256
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        'ToolStripMenuItem16
        resources.ApplyResources(Me.ToolStripMenuItem16, "ToolStripMenuItem16")
        Me.ToolStripMenuItem16.Image = My.Resources.Resources.RtexSetting256
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        'ToolStripMenuItem17
        resources.ApplyResources(Me.ToolStripMenuItem17, "ToolStripMenuItem17")
        Me.ToolStripMenuItem17.Image = My.Resources.Resources.BatteryRefresh256
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        'ToolStripMenuItem20
        resources.ApplyResources(Me.ToolStripMenuItem20, "ToolStripMenuItem20")
        Me.ToolStripMenuItem20.Image = My.Resources.Resources.MotorAutoSetup256
        Me.ToolStripMenuItem20.Name = "ToolStripMenuItem20"
        'ToolStripMenuItem7
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        'ToolStripSeparator3
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(3)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        'ToolStripButton7
        resources.ApplyResources(Me.ToolStripButton7, "ToolStripButton7")
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.[Text]
        Me.ToolStripButton7.Name = "ToolStripButton7"
        'ComDlgPreview
        resources.ApplyResources(Me.ComDlgPreview, "ComDlgPreview")
        Me.HelpProvider1.SetHelpKeyword(Me.ComDlgPreview, resources.GetString("ComDlgPreview.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me.ComDlgPreview, CType(resources.GetObject("ComDlgPreview.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.ComDlgPreview, resources.GetString("ComDlgPreview.HelpString"))
        Me.ComDlgPreview.Name = "ComDlgPreview"
        Me.HelpProvider1.SetShowHelp(Me.ComDlgPreview, CType(resources.GetObject("ComDlgPreview.ShowHelp"), Boolean))
        Me.ComDlgPreview.ShowIcon = False
        Me.ToolTip1.SetToolTip(Me.ComDlgPreview, resources.GetString("ComDlgPreview.ToolTip"))
        'ComDlgOpen
        resources.ApplyResources(Me.ComDlgOpen, "ComDlgOpen")
        'ComDlgSave
        resources.ApplyResources(Me.ComDlgSave, "ComDlgSave")
        'ComDlgFont
        Me.ComDlgFont.Font = AppFonts.SmallFont(False)
        'Timer1
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = HeartBeat_WIFI
        'CDHelpOpen
        resources.ApplyResources(Me.CDHelpOpen, "CDHelpOpen")
        'CDHelpSave
        resources.ApplyResources(Me.CDHelpSave, "CDHelpSave")
        'CDHelpFont
        Me.CDHelpFont.Font = AppFonts.SmallFont(False)
        'ComHeartBeat
        Me.ComHeartBeat.Interval = HeartBeat_USB
        'HelpProvider1
        resources.ApplyResources(Me.HelpProvider1, "HelpProvider1")
        'ComRetry
        Me.ComRetry.Interval = HeartBeat_WIFI
        'Welvarex
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.PicStat)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.lblMesText)
        Me.HelpProvider1.SetHelpKeyword(Me, resources.GetString("$this.HelpKeyword"))
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me, resources.GetString("$this.HelpString"))
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MainMenu1
        Me.Name = "Welvarex"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.PicStat.ResumeLayout(False)
        CType(Me.PicComDisconnect, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicComWaiting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicComConnect, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
