Namespace Project1
Partial Friend Class FrmPop
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード"
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPop))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdUpdVal32 = New System.Windows.Forms.Button
        Me.Picture2 = New System.Windows.Forms.Panel
        Me._msg32_0 = New System.Windows.Forms.Label
        Me._msg32_1 = New System.Windows.Forms.Label
        Me._msg32_2 = New System.Windows.Forms.Label
        Me._msg32_3 = New System.Windows.Forms.Label
        Me._LblPMin32_0 = New System.Windows.Forms.Label
        Me._LblPMin32_1 = New System.Windows.Forms.Label
        Me._LblPMin32_2 = New System.Windows.Forms.Label
        Me._LblPMin32_3 = New System.Windows.Forms.Label
        Me._LblPMin32_4 = New System.Windows.Forms.Label
        Me._LblPMin32_5 = New System.Windows.Forms.Label
        Me._LblPMin32_6 = New System.Windows.Forms.Label
        Me._LblPMin32_7 = New System.Windows.Forms.Label
        Me._LblPKara32_0 = New System.Windows.Forms.Label
        Me._LblPNo32_0 = New System.Windows.Forms.Label
        Me._LblPName32_0 = New System.Windows.Forms.Label
        Me._LblPMax32_0 = New System.Windows.Forms.Label
        Me._LblPKara32_1 = New System.Windows.Forms.Label
        Me._LblPMax32_1 = New System.Windows.Forms.Label
        Me._LblPName32_1 = New System.Windows.Forms.Label
        Me._LblPNo32_1 = New System.Windows.Forms.Label
        Me._LblPKara32_2 = New System.Windows.Forms.Label
        Me._LblPMax32_2 = New System.Windows.Forms.Label
        Me._LblPName32_2 = New System.Windows.Forms.Label
        Me._LblPNo32_2 = New System.Windows.Forms.Label
        Me._LblPKara32_3 = New System.Windows.Forms.Label
        Me._LblPMax32_3 = New System.Windows.Forms.Label
        Me._LblPName32_3 = New System.Windows.Forms.Label
        Me._LblPNo32_3 = New System.Windows.Forms.Label
        Me._LblPKara32_4 = New System.Windows.Forms.Label
        Me._LblPMax32_4 = New System.Windows.Forms.Label
        Me._LblPName32_4 = New System.Windows.Forms.Label
        Me._LblPNo32_4 = New System.Windows.Forms.Label
        Me._LblPKara32_5 = New System.Windows.Forms.Label
        Me._LblPMax32_5 = New System.Windows.Forms.Label
        Me._LblPName32_5 = New System.Windows.Forms.Label
        Me._LblPNo32_5 = New System.Windows.Forms.Label
        Me._LblPKara32_6 = New System.Windows.Forms.Label
        Me._LblPMax32_6 = New System.Windows.Forms.Label
        Me._LblPName32_6 = New System.Windows.Forms.Label
        Me._LblPNo32_6 = New System.Windows.Forms.Label
        Me._LblPKara32_7 = New System.Windows.Forms.Label
        Me._LblPMax32_7 = New System.Windows.Forms.Label
        Me._LblPName32_7 = New System.Windows.Forms.Label
        Me._LblPNo32_7 = New System.Windows.Forms.Label
        Me._LblPNo_7 = New System.Windows.Forms.Label
        Me._LblPName_7 = New System.Windows.Forms.Label
        Me._LblPMin_7 = New System.Windows.Forms.Label
        Me._LblPMax_7 = New System.Windows.Forms.Label
        Me._LblPKara_7 = New System.Windows.Forms.Label
        Me._LblPNo_6 = New System.Windows.Forms.Label
        Me._LblPName_6 = New System.Windows.Forms.Label
        Me._LblPMin_6 = New System.Windows.Forms.Label
        Me._LblPMax_6 = New System.Windows.Forms.Label
        Me._LblPKara_6 = New System.Windows.Forms.Label
        Me._LblPNo_5 = New System.Windows.Forms.Label
        Me._LblPName_5 = New System.Windows.Forms.Label
        Me._LblPMin_5 = New System.Windows.Forms.Label
        Me._LblPMax_5 = New System.Windows.Forms.Label
        Me._LblPKara_5 = New System.Windows.Forms.Label
        Me._LblPNo_4 = New System.Windows.Forms.Label
        Me._LblPName_4 = New System.Windows.Forms.Label
        Me._LblPMin_4 = New System.Windows.Forms.Label
        Me._LblPMax_4 = New System.Windows.Forms.Label
        Me._LblPKara_4 = New System.Windows.Forms.Label
        Me._LblPNo_3 = New System.Windows.Forms.Label
        Me._LblPName_3 = New System.Windows.Forms.Label
        Me._LblPMin_3 = New System.Windows.Forms.Label
        Me._LblPMax_3 = New System.Windows.Forms.Label
        Me._LblPKara_3 = New System.Windows.Forms.Label
        Me._LblPNo_2 = New System.Windows.Forms.Label
        Me._LblPName_2 = New System.Windows.Forms.Label
        Me._LblPMin_2 = New System.Windows.Forms.Label
        Me._LblPMax_2 = New System.Windows.Forms.Label
        Me._LblPKara_2 = New System.Windows.Forms.Label
        Me._LblPNo_1 = New System.Windows.Forms.Label
        Me._LblPName_1 = New System.Windows.Forms.Label
        Me._LblPMin_1 = New System.Windows.Forms.Label
        Me._LblPMax_1 = New System.Windows.Forms.Label
        Me._LblPKara_1 = New System.Windows.Forms.Label
        Me._LblPKara_0 = New System.Windows.Forms.Label
        Me._LblPMax_0 = New System.Windows.Forms.Label
        Me._LblPMin_0 = New System.Windows.Forms.Label
        Me._LblPName_0 = New System.Windows.Forms.Label
        Me._LblPNo_0 = New System.Windows.Forms.Label
        Me.Picture1 = New System.Windows.Forms.Panel
        Me._msg16_3 = New System.Windows.Forms.Label
        Me._msg16_2 = New System.Windows.Forms.Label
        Me._msg16_1 = New System.Windows.Forms.Label
        Me._msg16_0 = New System.Windows.Forms.Label
        Me.CmdUpdVal = New System.Windows.Forms.Button
        Me.TxtStpCmt = New System.Windows.Forms.TextBox
        Me.CmdStpUpdVal = New System.Windows.Forms.Button
        Me._CmbBlk_7 = New System.Windows.Forms.ComboBox
        Me._CmbMod_7 = New System.Windows.Forms.ComboBox
        Me._CmbDec_7 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_7 = New System.Windows.Forms.ComboBox
        Me._CmbVel_7 = New System.Windows.Forms.ComboBox
        Me._TxtPos_7 = New System.Windows.Forms.TextBox
        Me._CmbBlk_6 = New System.Windows.Forms.ComboBox
        Me._CmbMod_6 = New System.Windows.Forms.ComboBox
        Me._CmbDec_6 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_6 = New System.Windows.Forms.ComboBox
        Me._CmbVel_6 = New System.Windows.Forms.ComboBox
        Me._TxtPos_6 = New System.Windows.Forms.TextBox
        Me._CmbBlk_5 = New System.Windows.Forms.ComboBox
        Me._CmbMod_5 = New System.Windows.Forms.ComboBox
        Me._CmbDec_5 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_5 = New System.Windows.Forms.ComboBox
        Me._CmbVel_5 = New System.Windows.Forms.ComboBox
        Me._TxtPos_5 = New System.Windows.Forms.TextBox
        Me._CmbBlk_4 = New System.Windows.Forms.ComboBox
        Me._CmbMod_4 = New System.Windows.Forms.ComboBox
        Me._CmbDec_4 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_4 = New System.Windows.Forms.ComboBox
        Me._CmbVel_4 = New System.Windows.Forms.ComboBox
        Me._TxtPos_4 = New System.Windows.Forms.TextBox
        Me._CmbBlk_3 = New System.Windows.Forms.ComboBox
        Me._CmbMod_3 = New System.Windows.Forms.ComboBox
        Me._CmbDec_3 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_3 = New System.Windows.Forms.ComboBox
        Me._CmbVel_3 = New System.Windows.Forms.ComboBox
        Me._TxtPos_3 = New System.Windows.Forms.TextBox
        Me._CmbBlk_2 = New System.Windows.Forms.ComboBox
        Me._CmbMod_2 = New System.Windows.Forms.ComboBox
        Me._CmbDec_2 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_2 = New System.Windows.Forms.ComboBox
        Me._CmbVel_2 = New System.Windows.Forms.ComboBox
        Me._TxtPos_2 = New System.Windows.Forms.TextBox
        Me._CmbBlk_1 = New System.Windows.Forms.ComboBox
        Me._CmbMod_1 = New System.Windows.Forms.ComboBox
        Me._CmbDec_1 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_1 = New System.Windows.Forms.ComboBox
        Me._CmbVel_1 = New System.Windows.Forms.ComboBox
        Me._TxtPos_1 = New System.Windows.Forms.TextBox
        Me._CmbBlk_0 = New System.Windows.Forms.ComboBox
        Me._CmbMod_0 = New System.Windows.Forms.ComboBox
        Me._CmbDec_0 = New System.Windows.Forms.ComboBox
        Me._CmbAcc_0 = New System.Windows.Forms.ComboBox
        Me._CmbVel_0 = New System.Windows.Forms.ComboBox
        Me._TxtPos_0 = New System.Windows.Forms.TextBox
        Me._LblSNo_0 = New System.Windows.Forms.Label
        Me._LblSNo_1 = New System.Windows.Forms.Label
        Me._LblSNo_2 = New System.Windows.Forms.Label
        Me._LblSNo_3 = New System.Windows.Forms.Label
        Me._LblSNo_4 = New System.Windows.Forms.Label
        Me._LblSNo_5 = New System.Windows.Forms.Label
        Me._LblSNo_6 = New System.Windows.Forms.Label
        Me._LblSNo_7 = New System.Windows.Forms.Label
        Me.PicGuide = New System.Windows.Forms.Panel
        Me._LblMsgStep_0 = New System.Windows.Forms.Label
        Me._LblMsgStep_1 = New System.Windows.Forms.Label
        Me._LblMsgStep_2 = New System.Windows.Forms.Label
        Me._LblMsgStep_3 = New System.Windows.Forms.Label
        Me._msg_8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me._Label5_1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._LblNo_1 = New System.Windows.Forms.Label
        Me._TxtPVal_0 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_1 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_2 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_3 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_4 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_5 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_6 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal_7 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_0 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_1 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_2 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_3 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_4 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_5 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_6 = New System.Windows.Forms.NumericUpDown
        Me._TxtPVal32_7 = New System.Windows.Forms.NumericUpDown
        Me._FraPage_2 = New System.Windows.Forms.Panel
        Me.VScrPrm32 = New System.Windows.Forms.VScrollBar
        Me.FraPCtl32 = New System.Windows.Forms.Panel
        Me._LblPTitle_7 = New System.Windows.Forms.Label
        Me._LblPTitle_6 = New System.Windows.Forms.Label
        Me._LblPTitle_5 = New System.Windows.Forms.Label
        Me._LblPTitle_4 = New System.Windows.Forms.Label
        Me._LblMsgWrite_2 = New System.Windows.Forms.Label
        Me._FraPage_1 = New System.Windows.Forms.Panel
        Me.FraPCtl = New System.Windows.Forms.Panel
        Me.VScrPrm = New System.Windows.Forms.VScrollBar
        Me._LblMsgWrite_0 = New System.Windows.Forms.Label
        Me._LblPTitle_0 = New System.Windows.Forms.Label
        Me._LblPTitle_1 = New System.Windows.Forms.Label
        Me._LblPTitle_2 = New System.Windows.Forms.Label
        Me._LblPTitle_3 = New System.Windows.Forms.Label
        Me._FraPage_0 = New System.Windows.Forms.Panel
        Me.PicChkLen = New System.Windows.Forms.PictureBox
        Me.FraSctl = New System.Windows.Forms.Panel
        Me.VScrStep = New System.Windows.Forms.VScrollBar
        Me._LblMsgWrite_1 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmHoZonOya = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmHoZon = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmYomiDashiOya = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmYomiDashi = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmKiTeiChi = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmZyuShin = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuPrmSouShin = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSeTteiOya = New System.Windows.Forms.ToolStripMenuItem
        Me._MnuSeTtei_0 = New System.Windows.Forms.ToolStripMenuItem
        Me._MnuSeTtei_1 = New System.Windows.Forms.ToolStripMenuItem
        Me._MnuSeTtei_2 = New System.Windows.Forms.ToolStripMenuItem
        Me._MnuSeTtei_3 = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuTojiru = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuSyuuRyou = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuHenSyu = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuHenSyuComment = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuInput = New System.Windows.Forms.ToolStripMenuItem
        Me.bit_value = New System.Windows.Forms.ToolStripMenuItem
        Me.Toolbar1 = New System.Windows.Forms.ToolBar
        Me.Read = New System.Windows.Forms.ToolBarButton
        Me.Save = New System.Windows.Forms.ToolBarButton
        Me.Sep3 = New System.Windows.Forms.ToolBarButton
        Me.Cmnt = New System.Windows.Forms.ToolBarButton
        Me.Sep5 = New System.Windows.Forms.ToolBarButton
        Me.Recv = New System.Windows.Forms.ToolBarButton
        Me.Send = New System.Windows.Forms.ToolBarButton
        Me.Sep8 = New System.Windows.Forms.ToolBarButton
        Me.Prnt = New System.Windows.Forms.ToolBarButton
        Me.Sep10 = New System.Windows.Forms.ToolBarButton
        Me.tbExit = New System.Windows.Forms.ToolBarButton
        Me.Sep12 = New System.Windows.Forms.ToolBarButton
        Me.Sep13 = New System.Windows.Forms.ToolBarButton
        Me.Sep14 = New System.Windows.Forms.ToolBarButton
        Me.Sep15 = New System.Windows.Forms.ToolBarButton
        Me.Sep16 = New System.Windows.Forms.ToolBarButton
        Me.EEP = New System.Windows.Forms.ToolBarButton
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton
        Me.ScreenCap = New System.Windows.Forms.ToolBarButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabStrip1 = New System.Windows.Forms.TabControl
        Me.TimSldRefresh = New System.Windows.Forms.Timer(Me.components)
        Me.TimMsgParaNotSend = New System.Windows.Forms.Timer(Me.components)
        Me.TimDispDataSource = New System.Windows.Forms.Timer(Me.components)
        Me.TimReShow = New System.Windows.Forms.Timer(Me.components)
        Me.TimShowValidAfterBoot = New System.Windows.Forms.Timer(Me.components)
        Me.TimLockOff = New System.Windows.Forms.Timer(Me.components)
        Me.printDialog1Print = New System.Windows.Forms.PrintDialog
        Me.fopenDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.fopenDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.fopenDialog1Font = New System.Windows.Forms.FontDialog
        Me.fopenDialog1Color = New System.Windows.Forms.ColorDialog
        Me.fopenDialog1Print = New System.Windows.Forms.PrintDialog
        Me.CmbAcc = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CmbBlk = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CmbDec = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CmbMod = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.CmbVel = New Microsoft.VisualBasic.Compatibility.VB6.ComboBoxArray(Me.components)
        Me.FraPage = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.Label5 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblMsgStep = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblMsgWrite = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblNo = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPKara = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPKara32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPMax = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPMax32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPMin = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPMin32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPName = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPName32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPNo = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPNo32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPTitle = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblSNo = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.MnuSeTtei = New Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray(Me.components)
        Me.TxtPos = New Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray(Me.components)
        Me.msg = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.msg16 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.msg32 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.TimTxtPValLeave = New System.Windows.Forms.Timer(Me.components)
        Me.TimTxtPVal32Leave = New System.Windows.Forms.Timer(Me.components)
        Me.Picture2.SuspendLayout()
        Me.Picture1.SuspendLayout()
        Me.PicGuide.SuspendLayout()
        CType(Me._TxtPVal_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal_7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._TxtPVal32_7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._FraPage_2.SuspendLayout()
        Me.FraPCtl32.SuspendLayout()
        Me._FraPage_1.SuspendLayout()
        Me.FraPCtl.SuspendLayout()
        Me._FraPage_0.SuspendLayout()
        CType(Me.PicChkLen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FraSctl.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.TabStrip1.SuspendLayout()
        CType(Me.CmbAcc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmbBlk, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmbDec, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmbMod, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CmbVel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FraPage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblMsgStep, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblMsgWrite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPKara, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPKara32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPMax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPMax32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPMin32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPName, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPName32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPNo32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblSNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MnuSeTtei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtPos, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msg16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.msg32, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdUpdVal32
        '
        resources.ApplyResources(Me.CmdUpdVal32, "CmdUpdVal32")
        Me.CmdUpdVal32.Name = "CmdUpdVal32"
        Me.ToolTip1.SetToolTip(Me.CmdUpdVal32, resources.GetString("CmdUpdVal32.ToolTip"))
        Me.CmdUpdVal32.UseVisualStyleBackColor = False
        '
        'Picture2
        '
        Me.Picture2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture2.Controls.Add(Me._msg32_0)
        Me.Picture2.Controls.Add(Me._msg32_1)
        Me.Picture2.Controls.Add(Me._msg32_2)
        Me.Picture2.Controls.Add(Me._msg32_3)
        resources.ApplyResources(Me.Picture2, "Picture2")
        Me.Picture2.Name = "Picture2"
        Me.ToolTip1.SetToolTip(Me.Picture2, resources.GetString("Picture2.ToolTip"))
        '
        '_msg32_0
        '
        Me.msg32.SetIndex(Me._msg32_0, CType(0, Short))
        resources.ApplyResources(Me._msg32_0, "_msg32_0")
        Me._msg32_0.Name = "_msg32_0"
        Me.ToolTip1.SetToolTip(Me._msg32_0, resources.GetString("_msg32_0.ToolTip"))
        '
        '_msg32_1
        '
        Me.msg32.SetIndex(Me._msg32_1, CType(1, Short))
        resources.ApplyResources(Me._msg32_1, "_msg32_1")
        Me._msg32_1.Name = "_msg32_1"
        Me.ToolTip1.SetToolTip(Me._msg32_1, resources.GetString("_msg32_1.ToolTip"))
        '
        '_msg32_2
        '
        Me.msg32.SetIndex(Me._msg32_2, CType(2, Short))
        resources.ApplyResources(Me._msg32_2, "_msg32_2")
        Me._msg32_2.Name = "_msg32_2"
        Me.ToolTip1.SetToolTip(Me._msg32_2, resources.GetString("_msg32_2.ToolTip"))
        '
        '_msg32_3
        '
        Me.msg32.SetIndex(Me._msg32_3, CType(3, Short))
        resources.ApplyResources(Me._msg32_3, "_msg32_3")
        Me._msg32_3.Name = "_msg32_3"
        Me.ToolTip1.SetToolTip(Me._msg32_3, resources.GetString("_msg32_3.ToolTip"))
        '
        '_LblPMin32_0
        '
        resources.ApplyResources(Me._LblPMin32_0, "_LblPMin32_0")
        Me.LblPMin32.SetIndex(Me._LblPMin32_0, CType(0, Short))
        Me._LblPMin32_0.Name = "_LblPMin32_0"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_0, resources.GetString("_LblPMin32_0.ToolTip"))
        '
        '_LblPMin32_1
        '
        resources.ApplyResources(Me._LblPMin32_1, "_LblPMin32_1")
        Me.LblPMin32.SetIndex(Me._LblPMin32_1, CType(1, Short))
        Me._LblPMin32_1.Name = "_LblPMin32_1"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_1, resources.GetString("_LblPMin32_1.ToolTip"))
        '
        '_LblPMin32_2
        '
        resources.ApplyResources(Me._LblPMin32_2, "_LblPMin32_2")
        Me.LblPMin32.SetIndex(Me._LblPMin32_2, CType(2, Short))
        Me._LblPMin32_2.Name = "_LblPMin32_2"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_2, resources.GetString("_LblPMin32_2.ToolTip"))
        '
        '_LblPMin32_3
        '
        resources.ApplyResources(Me._LblPMin32_3, "_LblPMin32_3")
        Me.LblPMin32.SetIndex(Me._LblPMin32_3, CType(3, Short))
        Me._LblPMin32_3.Name = "_LblPMin32_3"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_3, resources.GetString("_LblPMin32_3.ToolTip"))
        '
        '_LblPMin32_4
        '
        resources.ApplyResources(Me._LblPMin32_4, "_LblPMin32_4")
        Me.LblPMin32.SetIndex(Me._LblPMin32_4, CType(4, Short))
        Me._LblPMin32_4.Name = "_LblPMin32_4"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_4, resources.GetString("_LblPMin32_4.ToolTip"))
        '
        '_LblPMin32_5
        '
        resources.ApplyResources(Me._LblPMin32_5, "_LblPMin32_5")
        Me.LblPMin32.SetIndex(Me._LblPMin32_5, CType(5, Short))
        Me._LblPMin32_5.Name = "_LblPMin32_5"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_5, resources.GetString("_LblPMin32_5.ToolTip"))
        '
        '_LblPMin32_6
        '
        resources.ApplyResources(Me._LblPMin32_6, "_LblPMin32_6")
        Me.LblPMin32.SetIndex(Me._LblPMin32_6, CType(6, Short))
        Me._LblPMin32_6.Name = "_LblPMin32_6"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_6, resources.GetString("_LblPMin32_6.ToolTip"))
        '
        '_LblPMin32_7
        '
        resources.ApplyResources(Me._LblPMin32_7, "_LblPMin32_7")
        Me.LblPMin32.SetIndex(Me._LblPMin32_7, CType(7, Short))
        Me._LblPMin32_7.Name = "_LblPMin32_7"
        Me.ToolTip1.SetToolTip(Me._LblPMin32_7, resources.GetString("_LblPMin32_7.ToolTip"))
        '
        '_LblPKara32_0
        '
        resources.ApplyResources(Me._LblPKara32_0, "_LblPKara32_0")
        Me.LblPKara32.SetIndex(Me._LblPKara32_0, CType(0, Short))
        Me._LblPKara32_0.Name = "_LblPKara32_0"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_0, resources.GetString("_LblPKara32_0.ToolTip"))
        '
        '_LblPNo32_0
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_0, CType(0, Short))
        resources.ApplyResources(Me._LblPNo32_0, "_LblPNo32_0")
        Me._LblPNo32_0.Name = "_LblPNo32_0"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_0, resources.GetString("_LblPNo32_0.ToolTip"))
        '
        '_LblPName32_0
        '
        Me._LblPName32_0.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_0, CType(0, Short))
        resources.ApplyResources(Me._LblPName32_0, "_LblPName32_0")
        Me._LblPName32_0.Name = "_LblPName32_0"
        Me.ToolTip1.SetToolTip(Me._LblPName32_0, resources.GetString("_LblPName32_0.ToolTip"))
        '
        '_LblPMax32_0
        '
        resources.ApplyResources(Me._LblPMax32_0, "_LblPMax32_0")
        Me.LblPMax32.SetIndex(Me._LblPMax32_0, CType(0, Short))
        Me._LblPMax32_0.Name = "_LblPMax32_0"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_0, resources.GetString("_LblPMax32_0.ToolTip"))
        '
        '_LblPKara32_1
        '
        resources.ApplyResources(Me._LblPKara32_1, "_LblPKara32_1")
        Me.LblPKara32.SetIndex(Me._LblPKara32_1, CType(1, Short))
        Me._LblPKara32_1.Name = "_LblPKara32_1"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_1, resources.GetString("_LblPKara32_1.ToolTip"))
        '
        '_LblPMax32_1
        '
        resources.ApplyResources(Me._LblPMax32_1, "_LblPMax32_1")
        Me.LblPMax32.SetIndex(Me._LblPMax32_1, CType(1, Short))
        Me._LblPMax32_1.Name = "_LblPMax32_1"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_1, resources.GetString("_LblPMax32_1.ToolTip"))
        '
        '_LblPName32_1
        '
        Me._LblPName32_1.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_1, CType(1, Short))
        resources.ApplyResources(Me._LblPName32_1, "_LblPName32_1")
        Me._LblPName32_1.Name = "_LblPName32_1"
        Me.ToolTip1.SetToolTip(Me._LblPName32_1, resources.GetString("_LblPName32_1.ToolTip"))
        '
        '_LblPNo32_1
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_1, CType(1, Short))
        resources.ApplyResources(Me._LblPNo32_1, "_LblPNo32_1")
        Me._LblPNo32_1.Name = "_LblPNo32_1"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_1, resources.GetString("_LblPNo32_1.ToolTip"))
        '
        '_LblPKara32_2
        '
        resources.ApplyResources(Me._LblPKara32_2, "_LblPKara32_2")
        Me.LblPKara32.SetIndex(Me._LblPKara32_2, CType(2, Short))
        Me._LblPKara32_2.Name = "_LblPKara32_2"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_2, resources.GetString("_LblPKara32_2.ToolTip"))
        '
        '_LblPMax32_2
        '
        resources.ApplyResources(Me._LblPMax32_2, "_LblPMax32_2")
        Me.LblPMax32.SetIndex(Me._LblPMax32_2, CType(2, Short))
        Me._LblPMax32_2.Name = "_LblPMax32_2"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_2, resources.GetString("_LblPMax32_2.ToolTip"))
        '
        '_LblPName32_2
        '
        Me._LblPName32_2.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_2, CType(2, Short))
        resources.ApplyResources(Me._LblPName32_2, "_LblPName32_2")
        Me._LblPName32_2.Name = "_LblPName32_2"
        Me.ToolTip1.SetToolTip(Me._LblPName32_2, resources.GetString("_LblPName32_2.ToolTip"))
        '
        '_LblPNo32_2
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_2, CType(2, Short))
        resources.ApplyResources(Me._LblPNo32_2, "_LblPNo32_2")
        Me._LblPNo32_2.Name = "_LblPNo32_2"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_2, resources.GetString("_LblPNo32_2.ToolTip"))
        '
        '_LblPKara32_3
        '
        resources.ApplyResources(Me._LblPKara32_3, "_LblPKara32_3")
        Me.LblPKara32.SetIndex(Me._LblPKara32_3, CType(3, Short))
        Me._LblPKara32_3.Name = "_LblPKara32_3"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_3, resources.GetString("_LblPKara32_3.ToolTip"))
        '
        '_LblPMax32_3
        '
        resources.ApplyResources(Me._LblPMax32_3, "_LblPMax32_3")
        Me.LblPMax32.SetIndex(Me._LblPMax32_3, CType(3, Short))
        Me._LblPMax32_3.Name = "_LblPMax32_3"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_3, resources.GetString("_LblPMax32_3.ToolTip"))
        '
        '_LblPName32_3
        '
        Me._LblPName32_3.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_3, CType(3, Short))
        resources.ApplyResources(Me._LblPName32_3, "_LblPName32_3")
        Me._LblPName32_3.Name = "_LblPName32_3"
        Me.ToolTip1.SetToolTip(Me._LblPName32_3, resources.GetString("_LblPName32_3.ToolTip"))
        '
        '_LblPNo32_3
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_3, CType(3, Short))
        resources.ApplyResources(Me._LblPNo32_3, "_LblPNo32_3")
        Me._LblPNo32_3.Name = "_LblPNo32_3"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_3, resources.GetString("_LblPNo32_3.ToolTip"))
        '
        '_LblPKara32_4
        '
        resources.ApplyResources(Me._LblPKara32_4, "_LblPKara32_4")
        Me.LblPKara32.SetIndex(Me._LblPKara32_4, CType(4, Short))
        Me._LblPKara32_4.Name = "_LblPKara32_4"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_4, resources.GetString("_LblPKara32_4.ToolTip"))
        '
        '_LblPMax32_4
        '
        resources.ApplyResources(Me._LblPMax32_4, "_LblPMax32_4")
        Me.LblPMax32.SetIndex(Me._LblPMax32_4, CType(4, Short))
        Me._LblPMax32_4.Name = "_LblPMax32_4"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_4, resources.GetString("_LblPMax32_4.ToolTip"))
        '
        '_LblPName32_4
        '
        Me._LblPName32_4.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_4, CType(4, Short))
        resources.ApplyResources(Me._LblPName32_4, "_LblPName32_4")
        Me._LblPName32_4.Name = "_LblPName32_4"
        Me.ToolTip1.SetToolTip(Me._LblPName32_4, resources.GetString("_LblPName32_4.ToolTip"))
        '
        '_LblPNo32_4
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_4, CType(4, Short))
        resources.ApplyResources(Me._LblPNo32_4, "_LblPNo32_4")
        Me._LblPNo32_4.Name = "_LblPNo32_4"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_4, resources.GetString("_LblPNo32_4.ToolTip"))
        '
        '_LblPKara32_5
        '
        resources.ApplyResources(Me._LblPKara32_5, "_LblPKara32_5")
        Me.LblPKara32.SetIndex(Me._LblPKara32_5, CType(5, Short))
        Me._LblPKara32_5.Name = "_LblPKara32_5"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_5, resources.GetString("_LblPKara32_5.ToolTip"))
        '
        '_LblPMax32_5
        '
        resources.ApplyResources(Me._LblPMax32_5, "_LblPMax32_5")
        Me.LblPMax32.SetIndex(Me._LblPMax32_5, CType(5, Short))
        Me._LblPMax32_5.Name = "_LblPMax32_5"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_5, resources.GetString("_LblPMax32_5.ToolTip"))
        '
        '_LblPName32_5
        '
        Me._LblPName32_5.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_5, CType(5, Short))
        resources.ApplyResources(Me._LblPName32_5, "_LblPName32_5")
        Me._LblPName32_5.Name = "_LblPName32_5"
        Me.ToolTip1.SetToolTip(Me._LblPName32_5, resources.GetString("_LblPName32_5.ToolTip"))
        '
        '_LblPNo32_5
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_5, CType(5, Short))
        resources.ApplyResources(Me._LblPNo32_5, "_LblPNo32_5")
        Me._LblPNo32_5.Name = "_LblPNo32_5"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_5, resources.GetString("_LblPNo32_5.ToolTip"))
        '
        '_LblPKara32_6
        '
        resources.ApplyResources(Me._LblPKara32_6, "_LblPKara32_6")
        Me.LblPKara32.SetIndex(Me._LblPKara32_6, CType(6, Short))
        Me._LblPKara32_6.Name = "_LblPKara32_6"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_6, resources.GetString("_LblPKara32_6.ToolTip"))
        '
        '_LblPMax32_6
        '
        resources.ApplyResources(Me._LblPMax32_6, "_LblPMax32_6")
        Me.LblPMax32.SetIndex(Me._LblPMax32_6, CType(6, Short))
        Me._LblPMax32_6.Name = "_LblPMax32_6"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_6, resources.GetString("_LblPMax32_6.ToolTip"))
        '
        '_LblPName32_6
        '
        Me._LblPName32_6.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_6, CType(6, Short))
        resources.ApplyResources(Me._LblPName32_6, "_LblPName32_6")
        Me._LblPName32_6.Name = "_LblPName32_6"
        Me.ToolTip1.SetToolTip(Me._LblPName32_6, resources.GetString("_LblPName32_6.ToolTip"))
        '
        '_LblPNo32_6
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_6, CType(6, Short))
        resources.ApplyResources(Me._LblPNo32_6, "_LblPNo32_6")
        Me._LblPNo32_6.Name = "_LblPNo32_6"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_6, resources.GetString("_LblPNo32_6.ToolTip"))
        '
        '_LblPKara32_7
        '
        resources.ApplyResources(Me._LblPKara32_7, "_LblPKara32_7")
        Me.LblPKara32.SetIndex(Me._LblPKara32_7, CType(7, Short))
        Me._LblPKara32_7.Name = "_LblPKara32_7"
        Me.ToolTip1.SetToolTip(Me._LblPKara32_7, resources.GetString("_LblPKara32_7.ToolTip"))
        '
        '_LblPMax32_7
        '
        resources.ApplyResources(Me._LblPMax32_7, "_LblPMax32_7")
        Me.LblPMax32.SetIndex(Me._LblPMax32_7, CType(7, Short))
        Me._LblPMax32_7.Name = "_LblPMax32_7"
        Me.ToolTip1.SetToolTip(Me._LblPMax32_7, resources.GetString("_LblPMax32_7.ToolTip"))
        '
        '_LblPName32_7
        '
        Me._LblPName32_7.ForeColor = System.Drawing.Color.Black
        Me.LblPName32.SetIndex(Me._LblPName32_7, CType(7, Short))
        resources.ApplyResources(Me._LblPName32_7, "_LblPName32_7")
        Me._LblPName32_7.Name = "_LblPName32_7"
        Me.ToolTip1.SetToolTip(Me._LblPName32_7, resources.GetString("_LblPName32_7.ToolTip"))
        '
        '_LblPNo32_7
        '
        Me.LblPNo32.SetIndex(Me._LblPNo32_7, CType(7, Short))
        resources.ApplyResources(Me._LblPNo32_7, "_LblPNo32_7")
        Me._LblPNo32_7.Name = "_LblPNo32_7"
        Me.ToolTip1.SetToolTip(Me._LblPNo32_7, resources.GetString("_LblPNo32_7.ToolTip"))
        '
        '_LblPNo_7
        '
        Me.LblPNo.SetIndex(Me._LblPNo_7, CType(7, Short))
        resources.ApplyResources(Me._LblPNo_7, "_LblPNo_7")
        Me._LblPNo_7.Name = "_LblPNo_7"
        Me.ToolTip1.SetToolTip(Me._LblPNo_7, resources.GetString("_LblPNo_7.ToolTip"))
        '
        '_LblPName_7
        '
        Me._LblPName_7.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_7, CType(7, Short))
        resources.ApplyResources(Me._LblPName_7, "_LblPName_7")
        Me._LblPName_7.Name = "_LblPName_7"
        Me.ToolTip1.SetToolTip(Me._LblPName_7, resources.GetString("_LblPName_7.ToolTip"))
        '
        '_LblPMin_7
        '
        resources.ApplyResources(Me._LblPMin_7, "_LblPMin_7")
        Me.LblPMin.SetIndex(Me._LblPMin_7, CType(7, Short))
        Me._LblPMin_7.Name = "_LblPMin_7"
        Me.ToolTip1.SetToolTip(Me._LblPMin_7, resources.GetString("_LblPMin_7.ToolTip"))
        '
        '_LblPMax_7
        '
        resources.ApplyResources(Me._LblPMax_7, "_LblPMax_7")
        Me.LblPMax.SetIndex(Me._LblPMax_7, CType(7, Short))
        Me._LblPMax_7.Name = "_LblPMax_7"
        Me.ToolTip1.SetToolTip(Me._LblPMax_7, resources.GetString("_LblPMax_7.ToolTip"))
        '
        '_LblPKara_7
        '
        resources.ApplyResources(Me._LblPKara_7, "_LblPKara_7")
        Me.LblPKara.SetIndex(Me._LblPKara_7, CType(7, Short))
        Me._LblPKara_7.Name = "_LblPKara_7"
        Me.ToolTip1.SetToolTip(Me._LblPKara_7, resources.GetString("_LblPKara_7.ToolTip"))
        '
        '_LblPNo_6
        '
        Me.LblPNo.SetIndex(Me._LblPNo_6, CType(6, Short))
        resources.ApplyResources(Me._LblPNo_6, "_LblPNo_6")
        Me._LblPNo_6.Name = "_LblPNo_6"
        Me.ToolTip1.SetToolTip(Me._LblPNo_6, resources.GetString("_LblPNo_6.ToolTip"))
        '
        '_LblPName_6
        '
        Me._LblPName_6.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_6, CType(6, Short))
        resources.ApplyResources(Me._LblPName_6, "_LblPName_6")
        Me._LblPName_6.Name = "_LblPName_6"
        Me.ToolTip1.SetToolTip(Me._LblPName_6, resources.GetString("_LblPName_6.ToolTip"))
        '
        '_LblPMin_6
        '
        resources.ApplyResources(Me._LblPMin_6, "_LblPMin_6")
        Me.LblPMin.SetIndex(Me._LblPMin_6, CType(6, Short))
        Me._LblPMin_6.Name = "_LblPMin_6"
        Me.ToolTip1.SetToolTip(Me._LblPMin_6, resources.GetString("_LblPMin_6.ToolTip"))
        '
        '_LblPMax_6
        '
        resources.ApplyResources(Me._LblPMax_6, "_LblPMax_6")
        Me.LblPMax.SetIndex(Me._LblPMax_6, CType(6, Short))
        Me._LblPMax_6.Name = "_LblPMax_6"
        Me.ToolTip1.SetToolTip(Me._LblPMax_6, resources.GetString("_LblPMax_6.ToolTip"))
        '
        '_LblPKara_6
        '
        resources.ApplyResources(Me._LblPKara_6, "_LblPKara_6")
        Me.LblPKara.SetIndex(Me._LblPKara_6, CType(6, Short))
        Me._LblPKara_6.Name = "_LblPKara_6"
        Me.ToolTip1.SetToolTip(Me._LblPKara_6, resources.GetString("_LblPKara_6.ToolTip"))
        '
        '_LblPNo_5
        '
        Me.LblPNo.SetIndex(Me._LblPNo_5, CType(5, Short))
        resources.ApplyResources(Me._LblPNo_5, "_LblPNo_5")
        Me._LblPNo_5.Name = "_LblPNo_5"
        Me.ToolTip1.SetToolTip(Me._LblPNo_5, resources.GetString("_LblPNo_5.ToolTip"))
        '
        '_LblPName_5
        '
        Me._LblPName_5.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_5, CType(5, Short))
        resources.ApplyResources(Me._LblPName_5, "_LblPName_5")
        Me._LblPName_5.Name = "_LblPName_5"
        Me.ToolTip1.SetToolTip(Me._LblPName_5, resources.GetString("_LblPName_5.ToolTip"))
        '
        '_LblPMin_5
        '
        resources.ApplyResources(Me._LblPMin_5, "_LblPMin_5")
        Me.LblPMin.SetIndex(Me._LblPMin_5, CType(5, Short))
        Me._LblPMin_5.Name = "_LblPMin_5"
        Me.ToolTip1.SetToolTip(Me._LblPMin_5, resources.GetString("_LblPMin_5.ToolTip"))
        '
        '_LblPMax_5
        '
        resources.ApplyResources(Me._LblPMax_5, "_LblPMax_5")
        Me.LblPMax.SetIndex(Me._LblPMax_5, CType(5, Short))
        Me._LblPMax_5.Name = "_LblPMax_5"
        Me.ToolTip1.SetToolTip(Me._LblPMax_5, resources.GetString("_LblPMax_5.ToolTip"))
        '
        '_LblPKara_5
        '
        resources.ApplyResources(Me._LblPKara_5, "_LblPKara_5")
        Me.LblPKara.SetIndex(Me._LblPKara_5, CType(5, Short))
        Me._LblPKara_5.Name = "_LblPKara_5"
        Me.ToolTip1.SetToolTip(Me._LblPKara_5, resources.GetString("_LblPKara_5.ToolTip"))
        '
        '_LblPNo_4
        '
        Me.LblPNo.SetIndex(Me._LblPNo_4, CType(4, Short))
        resources.ApplyResources(Me._LblPNo_4, "_LblPNo_4")
        Me._LblPNo_4.Name = "_LblPNo_4"
        Me.ToolTip1.SetToolTip(Me._LblPNo_4, resources.GetString("_LblPNo_4.ToolTip"))
        '
        '_LblPName_4
        '
        Me._LblPName_4.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_4, CType(4, Short))
        resources.ApplyResources(Me._LblPName_4, "_LblPName_4")
        Me._LblPName_4.Name = "_LblPName_4"
        Me.ToolTip1.SetToolTip(Me._LblPName_4, resources.GetString("_LblPName_4.ToolTip"))
        '
        '_LblPMin_4
        '
        resources.ApplyResources(Me._LblPMin_4, "_LblPMin_4")
        Me.LblPMin.SetIndex(Me._LblPMin_4, CType(4, Short))
        Me._LblPMin_4.Name = "_LblPMin_4"
        Me.ToolTip1.SetToolTip(Me._LblPMin_4, resources.GetString("_LblPMin_4.ToolTip"))
        '
        '_LblPMax_4
        '
        resources.ApplyResources(Me._LblPMax_4, "_LblPMax_4")
        Me.LblPMax.SetIndex(Me._LblPMax_4, CType(4, Short))
        Me._LblPMax_4.Name = "_LblPMax_4"
        Me.ToolTip1.SetToolTip(Me._LblPMax_4, resources.GetString("_LblPMax_4.ToolTip"))
        '
        '_LblPKara_4
        '
        resources.ApplyResources(Me._LblPKara_4, "_LblPKara_4")
        Me.LblPKara.SetIndex(Me._LblPKara_4, CType(4, Short))
        Me._LblPKara_4.Name = "_LblPKara_4"
        Me.ToolTip1.SetToolTip(Me._LblPKara_4, resources.GetString("_LblPKara_4.ToolTip"))
        '
        '_LblPNo_3
        '
        Me.LblPNo.SetIndex(Me._LblPNo_3, CType(3, Short))
        resources.ApplyResources(Me._LblPNo_3, "_LblPNo_3")
        Me._LblPNo_3.Name = "_LblPNo_3"
        Me.ToolTip1.SetToolTip(Me._LblPNo_3, resources.GetString("_LblPNo_3.ToolTip"))
        '
        '_LblPName_3
        '
        Me._LblPName_3.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_3, CType(3, Short))
        resources.ApplyResources(Me._LblPName_3, "_LblPName_3")
        Me._LblPName_3.Name = "_LblPName_3"
        Me.ToolTip1.SetToolTip(Me._LblPName_3, resources.GetString("_LblPName_3.ToolTip"))
        '
        '_LblPMin_3
        '
        resources.ApplyResources(Me._LblPMin_3, "_LblPMin_3")
        Me.LblPMin.SetIndex(Me._LblPMin_3, CType(3, Short))
        Me._LblPMin_3.Name = "_LblPMin_3"
        Me.ToolTip1.SetToolTip(Me._LblPMin_3, resources.GetString("_LblPMin_3.ToolTip"))
        '
        '_LblPMax_3
        '
        resources.ApplyResources(Me._LblPMax_3, "_LblPMax_3")
        Me.LblPMax.SetIndex(Me._LblPMax_3, CType(3, Short))
        Me._LblPMax_3.Name = "_LblPMax_3"
        Me.ToolTip1.SetToolTip(Me._LblPMax_3, resources.GetString("_LblPMax_3.ToolTip"))
        '
        '_LblPKara_3
        '
        resources.ApplyResources(Me._LblPKara_3, "_LblPKara_3")
        Me.LblPKara.SetIndex(Me._LblPKara_3, CType(3, Short))
        Me._LblPKara_3.Name = "_LblPKara_3"
        Me.ToolTip1.SetToolTip(Me._LblPKara_3, resources.GetString("_LblPKara_3.ToolTip"))
        '
        '_LblPNo_2
        '
        Me.LblPNo.SetIndex(Me._LblPNo_2, CType(2, Short))
        resources.ApplyResources(Me._LblPNo_2, "_LblPNo_2")
        Me._LblPNo_2.Name = "_LblPNo_2"
        Me.ToolTip1.SetToolTip(Me._LblPNo_2, resources.GetString("_LblPNo_2.ToolTip"))
        '
        '_LblPName_2
        '
        Me._LblPName_2.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_2, CType(2, Short))
        resources.ApplyResources(Me._LblPName_2, "_LblPName_2")
        Me._LblPName_2.Name = "_LblPName_2"
        Me.ToolTip1.SetToolTip(Me._LblPName_2, resources.GetString("_LblPName_2.ToolTip"))
        '
        '_LblPMin_2
        '
        resources.ApplyResources(Me._LblPMin_2, "_LblPMin_2")
        Me.LblPMin.SetIndex(Me._LblPMin_2, CType(2, Short))
        Me._LblPMin_2.Name = "_LblPMin_2"
        Me.ToolTip1.SetToolTip(Me._LblPMin_2, resources.GetString("_LblPMin_2.ToolTip"))
        '
        '_LblPMax_2
        '
        resources.ApplyResources(Me._LblPMax_2, "_LblPMax_2")
        Me.LblPMax.SetIndex(Me._LblPMax_2, CType(2, Short))
        Me._LblPMax_2.Name = "_LblPMax_2"
        Me.ToolTip1.SetToolTip(Me._LblPMax_2, resources.GetString("_LblPMax_2.ToolTip"))
        '
        '_LblPKara_2
        '
        resources.ApplyResources(Me._LblPKara_2, "_LblPKara_2")
        Me.LblPKara.SetIndex(Me._LblPKara_2, CType(2, Short))
        Me._LblPKara_2.Name = "_LblPKara_2"
        Me.ToolTip1.SetToolTip(Me._LblPKara_2, resources.GetString("_LblPKara_2.ToolTip"))
        '
        '_LblPNo_1
        '
        Me.LblPNo.SetIndex(Me._LblPNo_1, CType(1, Short))
        resources.ApplyResources(Me._LblPNo_1, "_LblPNo_1")
        Me._LblPNo_1.Name = "_LblPNo_1"
        Me.ToolTip1.SetToolTip(Me._LblPNo_1, resources.GetString("_LblPNo_1.ToolTip"))
        '
        '_LblPName_1
        '
        Me._LblPName_1.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_1, CType(1, Short))
        resources.ApplyResources(Me._LblPName_1, "_LblPName_1")
        Me._LblPName_1.Name = "_LblPName_1"
        Me.ToolTip1.SetToolTip(Me._LblPName_1, resources.GetString("_LblPName_1.ToolTip"))
        '
        '_LblPMin_1
        '
        resources.ApplyResources(Me._LblPMin_1, "_LblPMin_1")
        Me.LblPMin.SetIndex(Me._LblPMin_1, CType(1, Short))
        Me._LblPMin_1.Name = "_LblPMin_1"
        Me.ToolTip1.SetToolTip(Me._LblPMin_1, resources.GetString("_LblPMin_1.ToolTip"))
        '
        '_LblPMax_1
        '
        resources.ApplyResources(Me._LblPMax_1, "_LblPMax_1")
        Me.LblPMax.SetIndex(Me._LblPMax_1, CType(1, Short))
        Me._LblPMax_1.Name = "_LblPMax_1"
        Me.ToolTip1.SetToolTip(Me._LblPMax_1, resources.GetString("_LblPMax_1.ToolTip"))
        '
        '_LblPKara_1
        '
        resources.ApplyResources(Me._LblPKara_1, "_LblPKara_1")
        Me.LblPKara.SetIndex(Me._LblPKara_1, CType(1, Short))
        Me._LblPKara_1.Name = "_LblPKara_1"
        Me.ToolTip1.SetToolTip(Me._LblPKara_1, resources.GetString("_LblPKara_1.ToolTip"))
        '
        '_LblPKara_0
        '
        resources.ApplyResources(Me._LblPKara_0, "_LblPKara_0")
        Me.LblPKara.SetIndex(Me._LblPKara_0, CType(0, Short))
        Me._LblPKara_0.Name = "_LblPKara_0"
        Me.ToolTip1.SetToolTip(Me._LblPKara_0, resources.GetString("_LblPKara_0.ToolTip"))
        '
        '_LblPMax_0
        '
        resources.ApplyResources(Me._LblPMax_0, "_LblPMax_0")
        Me.LblPMax.SetIndex(Me._LblPMax_0, CType(0, Short))
        Me._LblPMax_0.Name = "_LblPMax_0"
        Me.ToolTip1.SetToolTip(Me._LblPMax_0, resources.GetString("_LblPMax_0.ToolTip"))
        '
        '_LblPMin_0
        '
        resources.ApplyResources(Me._LblPMin_0, "_LblPMin_0")
        Me.LblPMin.SetIndex(Me._LblPMin_0, CType(0, Short))
        Me._LblPMin_0.Name = "_LblPMin_0"
        Me.ToolTip1.SetToolTip(Me._LblPMin_0, resources.GetString("_LblPMin_0.ToolTip"))
        '
        '_LblPName_0
        '
        Me._LblPName_0.ForeColor = System.Drawing.Color.Black
        Me.LblPName.SetIndex(Me._LblPName_0, CType(0, Short))
        resources.ApplyResources(Me._LblPName_0, "_LblPName_0")
        Me._LblPName_0.Name = "_LblPName_0"
        Me.ToolTip1.SetToolTip(Me._LblPName_0, resources.GetString("_LblPName_0.ToolTip"))
        '
        '_LblPNo_0
        '
        Me.LblPNo.SetIndex(Me._LblPNo_0, CType(0, Short))
        resources.ApplyResources(Me._LblPNo_0, "_LblPNo_0")
        Me._LblPNo_0.Name = "_LblPNo_0"
        Me.ToolTip1.SetToolTip(Me._LblPNo_0, resources.GetString("_LblPNo_0.ToolTip"))
        '
        'Picture1
        '
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Controls.Add(Me._msg16_3)
        Me.Picture1.Controls.Add(Me._msg16_2)
        Me.Picture1.Controls.Add(Me._msg16_1)
        Me.Picture1.Controls.Add(Me._msg16_0)
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.ToolTip1.SetToolTip(Me.Picture1, resources.GetString("Picture1.ToolTip"))
        '
        '_msg16_3
        '
        Me.msg16.SetIndex(Me._msg16_3, CType(3, Short))
        resources.ApplyResources(Me._msg16_3, "_msg16_3")
        Me._msg16_3.Name = "_msg16_3"
        Me.ToolTip1.SetToolTip(Me._msg16_3, resources.GetString("_msg16_3.ToolTip"))
        '
        '_msg16_2
        '
        Me.msg16.SetIndex(Me._msg16_2, CType(2, Short))
        resources.ApplyResources(Me._msg16_2, "_msg16_2")
        Me._msg16_2.Name = "_msg16_2"
        Me.ToolTip1.SetToolTip(Me._msg16_2, resources.GetString("_msg16_2.ToolTip"))
        '
        '_msg16_1
        '
        Me.msg16.SetIndex(Me._msg16_1, CType(1, Short))
        resources.ApplyResources(Me._msg16_1, "_msg16_1")
        Me._msg16_1.Name = "_msg16_1"
        Me.ToolTip1.SetToolTip(Me._msg16_1, resources.GetString("_msg16_1.ToolTip"))
        '
        '_msg16_0
        '
        Me.msg16.SetIndex(Me._msg16_0, CType(0, Short))
        resources.ApplyResources(Me._msg16_0, "_msg16_0")
        Me._msg16_0.Name = "_msg16_0"
        Me.ToolTip1.SetToolTip(Me._msg16_0, resources.GetString("_msg16_0.ToolTip"))
        '
        'CmdUpdVal
        '
        resources.ApplyResources(Me.CmdUpdVal, "CmdUpdVal")
        Me.CmdUpdVal.Name = "CmdUpdVal"
        Me.ToolTip1.SetToolTip(Me.CmdUpdVal, resources.GetString("CmdUpdVal.ToolTip"))
        Me.CmdUpdVal.UseVisualStyleBackColor = False
        '
        'TxtStpCmt
        '
        Me.TxtStpCmt.AcceptsReturn = True
        Me.TxtStpCmt.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtStpCmt, "TxtStpCmt")
        Me.TxtStpCmt.Name = "TxtStpCmt"
        Me.ToolTip1.SetToolTip(Me.TxtStpCmt, resources.GetString("TxtStpCmt.ToolTip"))
        '
        'CmdStpUpdVal
        '
        resources.ApplyResources(Me.CmdStpUpdVal, "CmdStpUpdVal")
        Me.CmdStpUpdVal.Name = "CmdStpUpdVal"
        Me.ToolTip1.SetToolTip(Me.CmdStpUpdVal, resources.GetString("CmdStpUpdVal.ToolTip"))
        Me.CmdStpUpdVal.UseVisualStyleBackColor = False
        '
        '_CmbBlk_7
        '
        Me._CmbBlk_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_7, CType(7, Short))
        resources.ApplyResources(Me._CmbBlk_7, "_CmbBlk_7")
        Me._CmbBlk_7.Name = "_CmbBlk_7"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_7, resources.GetString("_CmbBlk_7.ToolTip"))
        '
        '_CmbMod_7
        '
        Me._CmbMod_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_7, CType(7, Short))
        resources.ApplyResources(Me._CmbMod_7, "_CmbMod_7")
        Me._CmbMod_7.Name = "_CmbMod_7"
        Me.ToolTip1.SetToolTip(Me._CmbMod_7, resources.GetString("_CmbMod_7.ToolTip"))
        '
        '_CmbDec_7
        '
        Me._CmbDec_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_7, CType(7, Short))
        resources.ApplyResources(Me._CmbDec_7, "_CmbDec_7")
        Me._CmbDec_7.Name = "_CmbDec_7"
        Me.ToolTip1.SetToolTip(Me._CmbDec_7, resources.GetString("_CmbDec_7.ToolTip"))
        '
        '_CmbAcc_7
        '
        Me._CmbAcc_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_7, CType(7, Short))
        resources.ApplyResources(Me._CmbAcc_7, "_CmbAcc_7")
        Me._CmbAcc_7.Name = "_CmbAcc_7"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_7, resources.GetString("_CmbAcc_7.ToolTip"))
        '
        '_CmbVel_7
        '
        Me._CmbVel_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_7, CType(7, Short))
        resources.ApplyResources(Me._CmbVel_7, "_CmbVel_7")
        Me._CmbVel_7.Name = "_CmbVel_7"
        Me.ToolTip1.SetToolTip(Me._CmbVel_7, resources.GetString("_CmbVel_7.ToolTip"))
        '
        '_TxtPos_7
        '
        Me._TxtPos_7.AcceptsReturn = True
        Me._TxtPos_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_7, CType(7, Short))
        resources.ApplyResources(Me._TxtPos_7, "_TxtPos_7")
        Me._TxtPos_7.Name = "_TxtPos_7"
        Me.ToolTip1.SetToolTip(Me._TxtPos_7, resources.GetString("_TxtPos_7.ToolTip"))
        '
        '_CmbBlk_6
        '
        Me._CmbBlk_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_6, CType(6, Short))
        resources.ApplyResources(Me._CmbBlk_6, "_CmbBlk_6")
        Me._CmbBlk_6.Name = "_CmbBlk_6"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_6, resources.GetString("_CmbBlk_6.ToolTip"))
        '
        '_CmbMod_6
        '
        Me._CmbMod_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_6, CType(6, Short))
        resources.ApplyResources(Me._CmbMod_6, "_CmbMod_6")
        Me._CmbMod_6.Name = "_CmbMod_6"
        Me.ToolTip1.SetToolTip(Me._CmbMod_6, resources.GetString("_CmbMod_6.ToolTip"))
        '
        '_CmbDec_6
        '
        Me._CmbDec_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_6, CType(6, Short))
        resources.ApplyResources(Me._CmbDec_6, "_CmbDec_6")
        Me._CmbDec_6.Name = "_CmbDec_6"
        Me.ToolTip1.SetToolTip(Me._CmbDec_6, resources.GetString("_CmbDec_6.ToolTip"))
        '
        '_CmbAcc_6
        '
        Me._CmbAcc_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_6, CType(6, Short))
        resources.ApplyResources(Me._CmbAcc_6, "_CmbAcc_6")
        Me._CmbAcc_6.Name = "_CmbAcc_6"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_6, resources.GetString("_CmbAcc_6.ToolTip"))
        '
        '_CmbVel_6
        '
        Me._CmbVel_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_6, CType(6, Short))
        resources.ApplyResources(Me._CmbVel_6, "_CmbVel_6")
        Me._CmbVel_6.Name = "_CmbVel_6"
        Me.ToolTip1.SetToolTip(Me._CmbVel_6, resources.GetString("_CmbVel_6.ToolTip"))
        '
        '_TxtPos_6
        '
        Me._TxtPos_6.AcceptsReturn = True
        Me._TxtPos_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_6, CType(6, Short))
        resources.ApplyResources(Me._TxtPos_6, "_TxtPos_6")
        Me._TxtPos_6.Name = "_TxtPos_6"
        Me.ToolTip1.SetToolTip(Me._TxtPos_6, resources.GetString("_TxtPos_6.ToolTip"))
        '
        '_CmbBlk_5
        '
        Me._CmbBlk_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_5, CType(5, Short))
        resources.ApplyResources(Me._CmbBlk_5, "_CmbBlk_5")
        Me._CmbBlk_5.Name = "_CmbBlk_5"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_5, resources.GetString("_CmbBlk_5.ToolTip"))
        '
        '_CmbMod_5
        '
        Me._CmbMod_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_5, CType(5, Short))
        resources.ApplyResources(Me._CmbMod_5, "_CmbMod_5")
        Me._CmbMod_5.Name = "_CmbMod_5"
        Me.ToolTip1.SetToolTip(Me._CmbMod_5, resources.GetString("_CmbMod_5.ToolTip"))
        '
        '_CmbDec_5
        '
        Me._CmbDec_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_5, CType(5, Short))
        resources.ApplyResources(Me._CmbDec_5, "_CmbDec_5")
        Me._CmbDec_5.Name = "_CmbDec_5"
        Me.ToolTip1.SetToolTip(Me._CmbDec_5, resources.GetString("_CmbDec_5.ToolTip"))
        '
        '_CmbAcc_5
        '
        Me._CmbAcc_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_5, CType(5, Short))
        resources.ApplyResources(Me._CmbAcc_5, "_CmbAcc_5")
        Me._CmbAcc_5.Name = "_CmbAcc_5"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_5, resources.GetString("_CmbAcc_5.ToolTip"))
        '
        '_CmbVel_5
        '
        Me._CmbVel_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_5, CType(5, Short))
        resources.ApplyResources(Me._CmbVel_5, "_CmbVel_5")
        Me._CmbVel_5.Name = "_CmbVel_5"
        Me.ToolTip1.SetToolTip(Me._CmbVel_5, resources.GetString("_CmbVel_5.ToolTip"))
        '
        '_TxtPos_5
        '
        Me._TxtPos_5.AcceptsReturn = True
        Me._TxtPos_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_5, CType(5, Short))
        resources.ApplyResources(Me._TxtPos_5, "_TxtPos_5")
        Me._TxtPos_5.Name = "_TxtPos_5"
        Me.ToolTip1.SetToolTip(Me._TxtPos_5, resources.GetString("_TxtPos_5.ToolTip"))
        '
        '_CmbBlk_4
        '
        Me._CmbBlk_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_4, CType(4, Short))
        resources.ApplyResources(Me._CmbBlk_4, "_CmbBlk_4")
        Me._CmbBlk_4.Name = "_CmbBlk_4"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_4, resources.GetString("_CmbBlk_4.ToolTip"))
        '
        '_CmbMod_4
        '
        Me._CmbMod_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_4, CType(4, Short))
        resources.ApplyResources(Me._CmbMod_4, "_CmbMod_4")
        Me._CmbMod_4.Name = "_CmbMod_4"
        Me.ToolTip1.SetToolTip(Me._CmbMod_4, resources.GetString("_CmbMod_4.ToolTip"))
        '
        '_CmbDec_4
        '
        Me._CmbDec_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_4, CType(4, Short))
        resources.ApplyResources(Me._CmbDec_4, "_CmbDec_4")
        Me._CmbDec_4.Name = "_CmbDec_4"
        Me.ToolTip1.SetToolTip(Me._CmbDec_4, resources.GetString("_CmbDec_4.ToolTip"))
        '
        '_CmbAcc_4
        '
        Me._CmbAcc_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_4, CType(4, Short))
        resources.ApplyResources(Me._CmbAcc_4, "_CmbAcc_4")
        Me._CmbAcc_4.Name = "_CmbAcc_4"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_4, resources.GetString("_CmbAcc_4.ToolTip"))
        '
        '_CmbVel_4
        '
        Me._CmbVel_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_4, CType(4, Short))
        resources.ApplyResources(Me._CmbVel_4, "_CmbVel_4")
        Me._CmbVel_4.Name = "_CmbVel_4"
        Me.ToolTip1.SetToolTip(Me._CmbVel_4, resources.GetString("_CmbVel_4.ToolTip"))
        '
        '_TxtPos_4
        '
        Me._TxtPos_4.AcceptsReturn = True
        Me._TxtPos_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_4, CType(4, Short))
        resources.ApplyResources(Me._TxtPos_4, "_TxtPos_4")
        Me._TxtPos_4.Name = "_TxtPos_4"
        Me.ToolTip1.SetToolTip(Me._TxtPos_4, resources.GetString("_TxtPos_4.ToolTip"))
        '
        '_CmbBlk_3
        '
        Me._CmbBlk_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_3, CType(3, Short))
        resources.ApplyResources(Me._CmbBlk_3, "_CmbBlk_3")
        Me._CmbBlk_3.Name = "_CmbBlk_3"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_3, resources.GetString("_CmbBlk_3.ToolTip"))
        '
        '_CmbMod_3
        '
        Me._CmbMod_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_3, CType(3, Short))
        resources.ApplyResources(Me._CmbMod_3, "_CmbMod_3")
        Me._CmbMod_3.Name = "_CmbMod_3"
        Me.ToolTip1.SetToolTip(Me._CmbMod_3, resources.GetString("_CmbMod_3.ToolTip"))
        '
        '_CmbDec_3
        '
        Me._CmbDec_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_3, CType(3, Short))
        resources.ApplyResources(Me._CmbDec_3, "_CmbDec_3")
        Me._CmbDec_3.Name = "_CmbDec_3"
        Me.ToolTip1.SetToolTip(Me._CmbDec_3, resources.GetString("_CmbDec_3.ToolTip"))
        '
        '_CmbAcc_3
        '
        Me._CmbAcc_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_3, CType(3, Short))
        resources.ApplyResources(Me._CmbAcc_3, "_CmbAcc_3")
        Me._CmbAcc_3.Name = "_CmbAcc_3"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_3, resources.GetString("_CmbAcc_3.ToolTip"))
        '
        '_CmbVel_3
        '
        Me._CmbVel_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_3, CType(3, Short))
        resources.ApplyResources(Me._CmbVel_3, "_CmbVel_3")
        Me._CmbVel_3.Name = "_CmbVel_3"
        Me.ToolTip1.SetToolTip(Me._CmbVel_3, resources.GetString("_CmbVel_3.ToolTip"))
        '
        '_TxtPos_3
        '
        Me._TxtPos_3.AcceptsReturn = True
        Me._TxtPos_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_3, CType(3, Short))
        resources.ApplyResources(Me._TxtPos_3, "_TxtPos_3")
        Me._TxtPos_3.Name = "_TxtPos_3"
        Me.ToolTip1.SetToolTip(Me._TxtPos_3, resources.GetString("_TxtPos_3.ToolTip"))
        '
        '_CmbBlk_2
        '
        Me._CmbBlk_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_2, CType(2, Short))
        resources.ApplyResources(Me._CmbBlk_2, "_CmbBlk_2")
        Me._CmbBlk_2.Name = "_CmbBlk_2"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_2, resources.GetString("_CmbBlk_2.ToolTip"))
        '
        '_CmbMod_2
        '
        Me._CmbMod_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_2, CType(2, Short))
        resources.ApplyResources(Me._CmbMod_2, "_CmbMod_2")
        Me._CmbMod_2.Name = "_CmbMod_2"
        Me.ToolTip1.SetToolTip(Me._CmbMod_2, resources.GetString("_CmbMod_2.ToolTip"))
        '
        '_CmbDec_2
        '
        Me._CmbDec_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_2, CType(2, Short))
        resources.ApplyResources(Me._CmbDec_2, "_CmbDec_2")
        Me._CmbDec_2.Name = "_CmbDec_2"
        Me.ToolTip1.SetToolTip(Me._CmbDec_2, resources.GetString("_CmbDec_2.ToolTip"))
        '
        '_CmbAcc_2
        '
        Me._CmbAcc_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_2, CType(2, Short))
        resources.ApplyResources(Me._CmbAcc_2, "_CmbAcc_2")
        Me._CmbAcc_2.Name = "_CmbAcc_2"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_2, resources.GetString("_CmbAcc_2.ToolTip"))
        '
        '_CmbVel_2
        '
        Me._CmbVel_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_2, CType(2, Short))
        resources.ApplyResources(Me._CmbVel_2, "_CmbVel_2")
        Me._CmbVel_2.Name = "_CmbVel_2"
        Me.ToolTip1.SetToolTip(Me._CmbVel_2, resources.GetString("_CmbVel_2.ToolTip"))
        '
        '_TxtPos_2
        '
        Me._TxtPos_2.AcceptsReturn = True
        Me._TxtPos_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_2, CType(2, Short))
        resources.ApplyResources(Me._TxtPos_2, "_TxtPos_2")
        Me._TxtPos_2.Name = "_TxtPos_2"
        Me.ToolTip1.SetToolTip(Me._TxtPos_2, resources.GetString("_TxtPos_2.ToolTip"))
        '
        '_CmbBlk_1
        '
        Me._CmbBlk_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_1, CType(1, Short))
        resources.ApplyResources(Me._CmbBlk_1, "_CmbBlk_1")
        Me._CmbBlk_1.Name = "_CmbBlk_1"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_1, resources.GetString("_CmbBlk_1.ToolTip"))
        '
        '_CmbMod_1
        '
        Me._CmbMod_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_1, CType(1, Short))
        resources.ApplyResources(Me._CmbMod_1, "_CmbMod_1")
        Me._CmbMod_1.Name = "_CmbMod_1"
        Me.ToolTip1.SetToolTip(Me._CmbMod_1, resources.GetString("_CmbMod_1.ToolTip"))
        '
        '_CmbDec_1
        '
        Me._CmbDec_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_1, CType(1, Short))
        resources.ApplyResources(Me._CmbDec_1, "_CmbDec_1")
        Me._CmbDec_1.Name = "_CmbDec_1"
        Me.ToolTip1.SetToolTip(Me._CmbDec_1, resources.GetString("_CmbDec_1.ToolTip"))
        '
        '_CmbAcc_1
        '
        Me._CmbAcc_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_1, CType(1, Short))
        resources.ApplyResources(Me._CmbAcc_1, "_CmbAcc_1")
        Me._CmbAcc_1.Name = "_CmbAcc_1"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_1, resources.GetString("_CmbAcc_1.ToolTip"))
        '
        '_CmbVel_1
        '
        Me._CmbVel_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_1, CType(1, Short))
        resources.ApplyResources(Me._CmbVel_1, "_CmbVel_1")
        Me._CmbVel_1.Name = "_CmbVel_1"
        Me.ToolTip1.SetToolTip(Me._CmbVel_1, resources.GetString("_CmbVel_1.ToolTip"))
        '
        '_TxtPos_1
        '
        Me._TxtPos_1.AcceptsReturn = True
        Me._TxtPos_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_1, CType(1, Short))
        resources.ApplyResources(Me._TxtPos_1, "_TxtPos_1")
        Me._TxtPos_1.Name = "_TxtPos_1"
        Me.ToolTip1.SetToolTip(Me._TxtPos_1, resources.GetString("_TxtPos_1.ToolTip"))
        '
        '_CmbBlk_0
        '
        Me._CmbBlk_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbBlk.SetIndex(Me._CmbBlk_0, CType(0, Short))
        resources.ApplyResources(Me._CmbBlk_0, "_CmbBlk_0")
        Me._CmbBlk_0.Name = "_CmbBlk_0"
        Me.ToolTip1.SetToolTip(Me._CmbBlk_0, resources.GetString("_CmbBlk_0.ToolTip"))
        '
        '_CmbMod_0
        '
        Me._CmbMod_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMod.SetIndex(Me._CmbMod_0, CType(0, Short))
        resources.ApplyResources(Me._CmbMod_0, "_CmbMod_0")
        Me._CmbMod_0.Name = "_CmbMod_0"
        Me.ToolTip1.SetToolTip(Me._CmbMod_0, resources.GetString("_CmbMod_0.ToolTip"))
        '
        '_CmbDec_0
        '
        Me._CmbDec_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbDec.SetIndex(Me._CmbDec_0, CType(0, Short))
        resources.ApplyResources(Me._CmbDec_0, "_CmbDec_0")
        Me._CmbDec_0.Name = "_CmbDec_0"
        Me.ToolTip1.SetToolTip(Me._CmbDec_0, resources.GetString("_CmbDec_0.ToolTip"))
        '
        '_CmbAcc_0
        '
        Me._CmbAcc_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbAcc.SetIndex(Me._CmbAcc_0, CType(0, Short))
        resources.ApplyResources(Me._CmbAcc_0, "_CmbAcc_0")
        Me._CmbAcc_0.Name = "_CmbAcc_0"
        Me.ToolTip1.SetToolTip(Me._CmbAcc_0, resources.GetString("_CmbAcc_0.ToolTip"))
        '
        '_CmbVel_0
        '
        Me._CmbVel_0.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbVel.SetIndex(Me._CmbVel_0, CType(0, Short))
        resources.ApplyResources(Me._CmbVel_0, "_CmbVel_0")
        Me._CmbVel_0.Name = "_CmbVel_0"
        Me.ToolTip1.SetToolTip(Me._CmbVel_0, resources.GetString("_CmbVel_0.ToolTip"))
        '
        '_TxtPos_0
        '
        Me._TxtPos_0.AcceptsReturn = True
        Me._TxtPos_0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TxtPos.SetIndex(Me._TxtPos_0, CType(0, Short))
        resources.ApplyResources(Me._TxtPos_0, "_TxtPos_0")
        Me._TxtPos_0.Name = "_TxtPos_0"
        Me.ToolTip1.SetToolTip(Me._TxtPos_0, resources.GetString("_TxtPos_0.ToolTip"))
        '
        '_LblSNo_0
        '
        Me.LblSNo.SetIndex(Me._LblSNo_0, CType(0, Short))
        resources.ApplyResources(Me._LblSNo_0, "_LblSNo_0")
        Me._LblSNo_0.Name = "_LblSNo_0"
        Me.ToolTip1.SetToolTip(Me._LblSNo_0, resources.GetString("_LblSNo_0.ToolTip"))
        '
        '_LblSNo_1
        '
        Me.LblSNo.SetIndex(Me._LblSNo_1, CType(1, Short))
        resources.ApplyResources(Me._LblSNo_1, "_LblSNo_1")
        Me._LblSNo_1.Name = "_LblSNo_1"
        Me.ToolTip1.SetToolTip(Me._LblSNo_1, resources.GetString("_LblSNo_1.ToolTip"))
        '
        '_LblSNo_2
        '
        Me.LblSNo.SetIndex(Me._LblSNo_2, CType(2, Short))
        resources.ApplyResources(Me._LblSNo_2, "_LblSNo_2")
        Me._LblSNo_2.Name = "_LblSNo_2"
        Me.ToolTip1.SetToolTip(Me._LblSNo_2, resources.GetString("_LblSNo_2.ToolTip"))
        '
        '_LblSNo_3
        '
        Me.LblSNo.SetIndex(Me._LblSNo_3, CType(3, Short))
        resources.ApplyResources(Me._LblSNo_3, "_LblSNo_3")
        Me._LblSNo_3.Name = "_LblSNo_3"
        Me.ToolTip1.SetToolTip(Me._LblSNo_3, resources.GetString("_LblSNo_3.ToolTip"))
        '
        '_LblSNo_4
        '
        Me.LblSNo.SetIndex(Me._LblSNo_4, CType(4, Short))
        resources.ApplyResources(Me._LblSNo_4, "_LblSNo_4")
        Me._LblSNo_4.Name = "_LblSNo_4"
        Me.ToolTip1.SetToolTip(Me._LblSNo_4, resources.GetString("_LblSNo_4.ToolTip"))
        '
        '_LblSNo_5
        '
        Me.LblSNo.SetIndex(Me._LblSNo_5, CType(5, Short))
        resources.ApplyResources(Me._LblSNo_5, "_LblSNo_5")
        Me._LblSNo_5.Name = "_LblSNo_5"
        Me.ToolTip1.SetToolTip(Me._LblSNo_5, resources.GetString("_LblSNo_5.ToolTip"))
        '
        '_LblSNo_6
        '
        Me.LblSNo.SetIndex(Me._LblSNo_6, CType(6, Short))
        resources.ApplyResources(Me._LblSNo_6, "_LblSNo_6")
        Me._LblSNo_6.Name = "_LblSNo_6"
        Me.ToolTip1.SetToolTip(Me._LblSNo_6, resources.GetString("_LblSNo_6.ToolTip"))
        '
        '_LblSNo_7
        '
        Me.LblSNo.SetIndex(Me._LblSNo_7, CType(7, Short))
        resources.ApplyResources(Me._LblSNo_7, "_LblSNo_7")
        Me._LblSNo_7.Name = "_LblSNo_7"
        Me.ToolTip1.SetToolTip(Me._LblSNo_7, resources.GetString("_LblSNo_7.ToolTip"))
        '
        'PicGuide
        '
        Me.PicGuide.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicGuide.Controls.Add(Me._LblMsgStep_0)
        Me.PicGuide.Controls.Add(Me._LblMsgStep_1)
        Me.PicGuide.Controls.Add(Me._LblMsgStep_2)
        Me.PicGuide.Controls.Add(Me._LblMsgStep_3)
        resources.ApplyResources(Me.PicGuide, "PicGuide")
        Me.PicGuide.Name = "PicGuide"
        Me.ToolTip1.SetToolTip(Me.PicGuide, resources.GetString("PicGuide.ToolTip"))
        '
        '_LblMsgStep_0
        '
        Me.LblMsgStep.SetIndex(Me._LblMsgStep_0, CType(0, Short))
        resources.ApplyResources(Me._LblMsgStep_0, "_LblMsgStep_0")
        Me._LblMsgStep_0.Name = "_LblMsgStep_0"
        Me.ToolTip1.SetToolTip(Me._LblMsgStep_0, resources.GetString("_LblMsgStep_0.ToolTip"))
        '
        '_LblMsgStep_1
        '
        Me.LblMsgStep.SetIndex(Me._LblMsgStep_1, CType(1, Short))
        resources.ApplyResources(Me._LblMsgStep_1, "_LblMsgStep_1")
        Me._LblMsgStep_1.Name = "_LblMsgStep_1"
        Me.ToolTip1.SetToolTip(Me._LblMsgStep_1, resources.GetString("_LblMsgStep_1.ToolTip"))
        '
        '_LblMsgStep_2
        '
        Me.LblMsgStep.SetIndex(Me._LblMsgStep_2, CType(2, Short))
        resources.ApplyResources(Me._LblMsgStep_2, "_LblMsgStep_2")
        Me._LblMsgStep_2.Name = "_LblMsgStep_2"
        Me.ToolTip1.SetToolTip(Me._LblMsgStep_2, resources.GetString("_LblMsgStep_2.ToolTip"))
        '
        '_LblMsgStep_3
        '
        Me.LblMsgStep.SetIndex(Me._LblMsgStep_3, CType(3, Short))
        resources.ApplyResources(Me._LblMsgStep_3, "_LblMsgStep_3")
        Me._LblMsgStep_3.Name = "_LblMsgStep_3"
        Me.ToolTip1.SetToolTip(Me._LblMsgStep_3, resources.GetString("_LblMsgStep_3.ToolTip"))
        '
        '_msg_8
        '
        Me.msg.SetIndex(Me._msg_8, CType(8, Short))
        resources.ApplyResources(Me._msg_8, "_msg_8")
        Me._msg_8.Name = "_msg_8"
        Me.ToolTip1.SetToolTip(Me._msg_8, resources.GetString("_msg_8.ToolTip"))
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.ToolTip1.SetToolTip(Me.Label6, resources.GetString("Label6.ToolTip"))
        '
        '_Label5_1
        '
        Me._Label5_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.SetIndex(Me._Label5_1, CType(1, Short))
        resources.ApplyResources(Me._Label5_1, "_Label5_1")
        Me._Label5_1.Name = "_Label5_1"
        Me.ToolTip1.SetToolTip(Me._Label5_1, resources.GetString("_Label5_1.ToolTip"))
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.ToolTip1.SetToolTip(Me.Label4, resources.GetString("Label4.ToolTip"))
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.ToolTip1.SetToolTip(Me.Label3, resources.GetString("Label3.ToolTip"))
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.ToolTip1.SetToolTip(Me.Label2, resources.GetString("Label2.ToolTip"))
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        '_LblNo_1
        '
        Me._LblNo_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblNo.SetIndex(Me._LblNo_1, CType(1, Short))
        resources.ApplyResources(Me._LblNo_1, "_LblNo_1")
        Me._LblNo_1.Name = "_LblNo_1"
        Me.ToolTip1.SetToolTip(Me._LblNo_1, resources.GetString("_LblNo_1.ToolTip"))
        '
        '_TxtPVal_0
        '
        Me._TxtPVal_0.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_0, "_TxtPVal_0")
        Me._TxtPVal_0.Name = "_TxtPVal_0"
        Me._TxtPVal_0.Tag = "0"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_0, resources.GetString("_TxtPVal_0.ToolTip"))
        '
        '_TxtPVal_1
        '
        Me._TxtPVal_1.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_1, "_TxtPVal_1")
        Me._TxtPVal_1.Name = "_TxtPVal_1"
        Me._TxtPVal_1.Tag = "1"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_1, resources.GetString("_TxtPVal_1.ToolTip"))
        '
        '_TxtPVal_2
        '
        Me._TxtPVal_2.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_2, "_TxtPVal_2")
        Me._TxtPVal_2.Name = "_TxtPVal_2"
        Me._TxtPVal_2.Tag = "2"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_2, resources.GetString("_TxtPVal_2.ToolTip"))
        '
        '_TxtPVal_3
        '
        Me._TxtPVal_3.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_3, "_TxtPVal_3")
        Me._TxtPVal_3.Name = "_TxtPVal_3"
        Me._TxtPVal_3.Tag = "3"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_3, resources.GetString("_TxtPVal_3.ToolTip"))
        '
        '_TxtPVal_4
        '
        Me._TxtPVal_4.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_4, "_TxtPVal_4")
        Me._TxtPVal_4.Name = "_TxtPVal_4"
        Me._TxtPVal_4.Tag = "4"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_4, resources.GetString("_TxtPVal_4.ToolTip"))
        '
        '_TxtPVal_5
        '
        Me._TxtPVal_5.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_5, "_TxtPVal_5")
        Me._TxtPVal_5.Name = "_TxtPVal_5"
        Me._TxtPVal_5.Tag = "5"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_5, resources.GetString("_TxtPVal_5.ToolTip"))
        '
        '_TxtPVal_6
        '
        Me._TxtPVal_6.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_6, "_TxtPVal_6")
        Me._TxtPVal_6.Name = "_TxtPVal_6"
        Me._TxtPVal_6.Tag = "6"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_6, resources.GetString("_TxtPVal_6.ToolTip"))
        '
        '_TxtPVal_7
        '
        Me._TxtPVal_7.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal_7, "_TxtPVal_7")
        Me._TxtPVal_7.Name = "_TxtPVal_7"
        Me._TxtPVal_7.Tag = "7"
        Me.ToolTip1.SetToolTip(Me._TxtPVal_7, resources.GetString("_TxtPVal_7.ToolTip"))
        '
        '_TxtPVal32_0
        '
        Me._TxtPVal32_0.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_0, "_TxtPVal32_0")
        Me._TxtPVal32_0.Name = "_TxtPVal32_0"
        Me._TxtPVal32_0.Tag = "0"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_0, resources.GetString("_TxtPVal32_0.ToolTip"))
        '
        '_TxtPVal32_1
        '
        Me._TxtPVal32_1.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_1, "_TxtPVal32_1")
        Me._TxtPVal32_1.Name = "_TxtPVal32_1"
        Me._TxtPVal32_1.Tag = "1"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_1, resources.GetString("_TxtPVal32_1.ToolTip"))
        '
        '_TxtPVal32_2
        '
        Me._TxtPVal32_2.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_2, "_TxtPVal32_2")
        Me._TxtPVal32_2.Name = "_TxtPVal32_2"
        Me._TxtPVal32_2.Tag = "2"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_2, resources.GetString("_TxtPVal32_2.ToolTip"))
        '
        '_TxtPVal32_3
        '
        Me._TxtPVal32_3.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_3, "_TxtPVal32_3")
        Me._TxtPVal32_3.Name = "_TxtPVal32_3"
        Me._TxtPVal32_3.Tag = "3"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_3, resources.GetString("_TxtPVal32_3.ToolTip"))
        '
        '_TxtPVal32_4
        '
        Me._TxtPVal32_4.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_4, "_TxtPVal32_4")
        Me._TxtPVal32_4.Name = "_TxtPVal32_4"
        Me._TxtPVal32_4.Tag = "4"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_4, resources.GetString("_TxtPVal32_4.ToolTip"))
        '
        '_TxtPVal32_5
        '
        Me._TxtPVal32_5.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_5, "_TxtPVal32_5")
        Me._TxtPVal32_5.Name = "_TxtPVal32_5"
        Me._TxtPVal32_5.Tag = "5"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_5, resources.GetString("_TxtPVal32_5.ToolTip"))
        '
        '_TxtPVal32_6
        '
        Me._TxtPVal32_6.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_6, "_TxtPVal32_6")
        Me._TxtPVal32_6.Name = "_TxtPVal32_6"
        Me._TxtPVal32_6.Tag = "6"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_6, resources.GetString("_TxtPVal32_6.ToolTip"))
        '
        '_TxtPVal32_7
        '
        Me._TxtPVal32_7.InterceptArrowKeys = False
        resources.ApplyResources(Me._TxtPVal32_7, "_TxtPVal32_7")
        Me._TxtPVal32_7.Name = "_TxtPVal32_7"
        Me._TxtPVal32_7.Tag = "7"
        Me.ToolTip1.SetToolTip(Me._TxtPVal32_7, resources.GetString("_TxtPVal32_7.ToolTip"))
        '
        '_FraPage_2
        '
        Me._FraPage_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._FraPage_2.Controls.Add(Me.VScrPrm32)
        Me._FraPage_2.Controls.Add(Me.CmdUpdVal32)
        Me._FraPage_2.Controls.Add(Me.Picture2)
        Me._FraPage_2.Controls.Add(Me.FraPCtl32)
        Me._FraPage_2.Controls.Add(Me._LblPTitle_7)
        Me._FraPage_2.Controls.Add(Me._LblPTitle_6)
        Me._FraPage_2.Controls.Add(Me._LblPTitle_5)
        Me._FraPage_2.Controls.Add(Me._LblPTitle_4)
        Me._FraPage_2.Controls.Add(Me._LblMsgWrite_2)
        Me.FraPage.SetIndex(Me._FraPage_2, CType(2, Short))
        resources.ApplyResources(Me._FraPage_2, "_FraPage_2")
        Me._FraPage_2.Name = "_FraPage_2"
        '
        'VScrPrm32
        '
        Me.VScrPrm32.LargeChange = 8
        resources.ApplyResources(Me.VScrPrm32, "VScrPrm32")
        Me.VScrPrm32.Maximum = 32774
        Me.VScrPrm32.Name = "VScrPrm32"
        Me.VScrPrm32.TabStop = True
        '
        'FraPCtl32
        '
        Me.FraPCtl32.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_7)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_6)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_5)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_4)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_3)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_2)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_1)
        Me.FraPCtl32.Controls.Add(Me._TxtPVal32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_1)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_2)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_3)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_4)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_5)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_6)
        Me.FraPCtl32.Controls.Add(Me._LblPMin32_7)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_0)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_1)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_1)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_1)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_1)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_2)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_2)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_2)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_2)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_3)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_3)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_3)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_3)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_4)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_4)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_4)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_4)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_5)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_5)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_5)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_5)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_6)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_6)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_6)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_6)
        Me.FraPCtl32.Controls.Add(Me._LblPKara32_7)
        Me.FraPCtl32.Controls.Add(Me._LblPMax32_7)
        Me.FraPCtl32.Controls.Add(Me._LblPName32_7)
        Me.FraPCtl32.Controls.Add(Me._LblPNo32_7)
        resources.ApplyResources(Me.FraPCtl32, "FraPCtl32")
        Me.FraPCtl32.Name = "FraPCtl32"
        '
        '_LblPTitle_7
        '
        Me._LblPTitle_7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_7, CType(7, Short))
        resources.ApplyResources(Me._LblPTitle_7, "_LblPTitle_7")
        Me._LblPTitle_7.Name = "_LblPTitle_7"
        '
        '_LblPTitle_6
        '
        Me._LblPTitle_6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_6, CType(6, Short))
        resources.ApplyResources(Me._LblPTitle_6, "_LblPTitle_6")
        Me._LblPTitle_6.Name = "_LblPTitle_6"
        '
        '_LblPTitle_5
        '
        Me._LblPTitle_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_5, CType(5, Short))
        resources.ApplyResources(Me._LblPTitle_5, "_LblPTitle_5")
        Me._LblPTitle_5.Name = "_LblPTitle_5"
        '
        '_LblPTitle_4
        '
        Me._LblPTitle_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_4, CType(4, Short))
        resources.ApplyResources(Me._LblPTitle_4, "_LblPTitle_4")
        Me._LblPTitle_4.Name = "_LblPTitle_4"
        '
        '_LblMsgWrite_2
        '
        Me.LblMsgWrite.SetIndex(Me._LblMsgWrite_2, CType(2, Short))
        resources.ApplyResources(Me._LblMsgWrite_2, "_LblMsgWrite_2")
        Me._LblMsgWrite_2.Name = "_LblMsgWrite_2"
        '
        '_FraPage_1
        '
        Me._FraPage_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._FraPage_1.Controls.Add(Me.FraPCtl)
        Me._FraPage_1.Controls.Add(Me.Picture1)
        Me._FraPage_1.Controls.Add(Me.CmdUpdVal)
        Me._FraPage_1.Controls.Add(Me.VScrPrm)
        Me._FraPage_1.Controls.Add(Me._LblMsgWrite_0)
        Me._FraPage_1.Controls.Add(Me._LblPTitle_0)
        Me._FraPage_1.Controls.Add(Me._LblPTitle_1)
        Me._FraPage_1.Controls.Add(Me._LblPTitle_2)
        Me._FraPage_1.Controls.Add(Me._LblPTitle_3)
        Me.FraPage.SetIndex(Me._FraPage_1, CType(1, Short))
        resources.ApplyResources(Me._FraPage_1, "_FraPage_1")
        Me._FraPage_1.Name = "_FraPage_1"
        '
        'FraPCtl
        '
        Me.FraPCtl.Controls.Add(Me._TxtPVal_7)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_6)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_5)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_4)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_3)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_2)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_1)
        Me.FraPCtl.Controls.Add(Me._TxtPVal_0)
        Me.FraPCtl.Controls.Add(Me._LblPNo_7)
        Me.FraPCtl.Controls.Add(Me._LblPName_7)
        Me.FraPCtl.Controls.Add(Me._LblPMin_7)
        Me.FraPCtl.Controls.Add(Me._LblPMax_7)
        Me.FraPCtl.Controls.Add(Me._LblPKara_7)
        Me.FraPCtl.Controls.Add(Me._LblPNo_6)
        Me.FraPCtl.Controls.Add(Me._LblPName_6)
        Me.FraPCtl.Controls.Add(Me._LblPMin_6)
        Me.FraPCtl.Controls.Add(Me._LblPMax_6)
        Me.FraPCtl.Controls.Add(Me._LblPKara_6)
        Me.FraPCtl.Controls.Add(Me._LblPNo_5)
        Me.FraPCtl.Controls.Add(Me._LblPName_5)
        Me.FraPCtl.Controls.Add(Me._LblPMin_5)
        Me.FraPCtl.Controls.Add(Me._LblPMax_5)
        Me.FraPCtl.Controls.Add(Me._LblPKara_5)
        Me.FraPCtl.Controls.Add(Me._LblPNo_4)
        Me.FraPCtl.Controls.Add(Me._LblPName_4)
        Me.FraPCtl.Controls.Add(Me._LblPMin_4)
        Me.FraPCtl.Controls.Add(Me._LblPMax_4)
        Me.FraPCtl.Controls.Add(Me._LblPKara_4)
        Me.FraPCtl.Controls.Add(Me._LblPNo_3)
        Me.FraPCtl.Controls.Add(Me._LblPName_3)
        Me.FraPCtl.Controls.Add(Me._LblPMin_3)
        Me.FraPCtl.Controls.Add(Me._LblPMax_3)
        Me.FraPCtl.Controls.Add(Me._LblPKara_3)
        Me.FraPCtl.Controls.Add(Me._LblPNo_2)
        Me.FraPCtl.Controls.Add(Me._LblPName_2)
        Me.FraPCtl.Controls.Add(Me._LblPMin_2)
        Me.FraPCtl.Controls.Add(Me._LblPMax_2)
        Me.FraPCtl.Controls.Add(Me._LblPKara_2)
        Me.FraPCtl.Controls.Add(Me._LblPNo_1)
        Me.FraPCtl.Controls.Add(Me._LblPName_1)
        Me.FraPCtl.Controls.Add(Me._LblPMin_1)
        Me.FraPCtl.Controls.Add(Me._LblPMax_1)
        Me.FraPCtl.Controls.Add(Me._LblPKara_1)
        Me.FraPCtl.Controls.Add(Me._LblPKara_0)
        Me.FraPCtl.Controls.Add(Me._LblPMax_0)
        Me.FraPCtl.Controls.Add(Me._LblPMin_0)
        Me.FraPCtl.Controls.Add(Me._LblPName_0)
        Me.FraPCtl.Controls.Add(Me._LblPNo_0)
        resources.ApplyResources(Me.FraPCtl, "FraPCtl")
        Me.FraPCtl.Name = "FraPCtl"
        '
        'VScrPrm
        '
        Me.VScrPrm.LargeChange = 8
        resources.ApplyResources(Me.VScrPrm, "VScrPrm")
        Me.VScrPrm.Maximum = 32774
        Me.VScrPrm.Name = "VScrPrm"
        Me.VScrPrm.TabStop = True
        '
        '_LblMsgWrite_0
        '
        Me.LblMsgWrite.SetIndex(Me._LblMsgWrite_0, CType(0, Short))
        resources.ApplyResources(Me._LblMsgWrite_0, "_LblMsgWrite_0")
        Me._LblMsgWrite_0.Name = "_LblMsgWrite_0"
        '
        '_LblPTitle_0
        '
        Me._LblPTitle_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_0, CType(0, Short))
        resources.ApplyResources(Me._LblPTitle_0, "_LblPTitle_0")
        Me._LblPTitle_0.Name = "_LblPTitle_0"
        '
        '_LblPTitle_1
        '
        Me._LblPTitle_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_1, CType(1, Short))
        resources.ApplyResources(Me._LblPTitle_1, "_LblPTitle_1")
        Me._LblPTitle_1.Name = "_LblPTitle_1"
        '
        '_LblPTitle_2
        '
        Me._LblPTitle_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_2, CType(2, Short))
        resources.ApplyResources(Me._LblPTitle_2, "_LblPTitle_2")
        Me._LblPTitle_2.Name = "_LblPTitle_2"
        '
        '_LblPTitle_3
        '
        Me._LblPTitle_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblPTitle.SetIndex(Me._LblPTitle_3, CType(3, Short))
        resources.ApplyResources(Me._LblPTitle_3, "_LblPTitle_3")
        Me._LblPTitle_3.Name = "_LblPTitle_3"
        '
        '_FraPage_0
        '
        Me._FraPage_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me._FraPage_0.Controls.Add(Me.PicChkLen)
        Me._FraPage_0.Controls.Add(Me.TxtStpCmt)
        Me._FraPage_0.Controls.Add(Me.CmdStpUpdVal)
        Me._FraPage_0.Controls.Add(Me.FraSctl)
        Me._FraPage_0.Controls.Add(Me.PicGuide)
        Me._FraPage_0.Controls.Add(Me.VScrStep)
        Me._FraPage_0.Controls.Add(Me._msg_8)
        Me._FraPage_0.Controls.Add(Me._LblMsgWrite_1)
        Me._FraPage_0.Controls.Add(Me.Label6)
        Me._FraPage_0.Controls.Add(Me._Label5_1)
        Me._FraPage_0.Controls.Add(Me.Label4)
        Me._FraPage_0.Controls.Add(Me.Label3)
        Me._FraPage_0.Controls.Add(Me.Label2)
        Me._FraPage_0.Controls.Add(Me.Label1)
        Me._FraPage_0.Controls.Add(Me._LblNo_1)
        Me.FraPage.SetIndex(Me._FraPage_0, CType(0, Short))
        resources.ApplyResources(Me._FraPage_0, "_FraPage_0")
        Me._FraPage_0.Name = "_FraPage_0"
        '
        'PicChkLen
        '
        Me.PicChkLen.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        resources.ApplyResources(Me.PicChkLen, "PicChkLen")
        Me.PicChkLen.Name = "PicChkLen"
        Me.PicChkLen.TabStop = False
        '
        'FraSctl
        '
        Me.FraSctl.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FraSctl.Controls.Add(Me._CmbBlk_7)
        Me.FraSctl.Controls.Add(Me._CmbMod_7)
        Me.FraSctl.Controls.Add(Me._CmbDec_7)
        Me.FraSctl.Controls.Add(Me._CmbAcc_7)
        Me.FraSctl.Controls.Add(Me._CmbVel_7)
        Me.FraSctl.Controls.Add(Me._TxtPos_7)
        Me.FraSctl.Controls.Add(Me._CmbBlk_6)
        Me.FraSctl.Controls.Add(Me._CmbMod_6)
        Me.FraSctl.Controls.Add(Me._CmbDec_6)
        Me.FraSctl.Controls.Add(Me._CmbAcc_6)
        Me.FraSctl.Controls.Add(Me._CmbVel_6)
        Me.FraSctl.Controls.Add(Me._TxtPos_6)
        Me.FraSctl.Controls.Add(Me._CmbBlk_5)
        Me.FraSctl.Controls.Add(Me._CmbMod_5)
        Me.FraSctl.Controls.Add(Me._CmbDec_5)
        Me.FraSctl.Controls.Add(Me._CmbAcc_5)
        Me.FraSctl.Controls.Add(Me._CmbVel_5)
        Me.FraSctl.Controls.Add(Me._TxtPos_5)
        Me.FraSctl.Controls.Add(Me._CmbBlk_4)
        Me.FraSctl.Controls.Add(Me._CmbMod_4)
        Me.FraSctl.Controls.Add(Me._CmbDec_4)
        Me.FraSctl.Controls.Add(Me._CmbAcc_4)
        Me.FraSctl.Controls.Add(Me._CmbVel_4)
        Me.FraSctl.Controls.Add(Me._TxtPos_4)
        Me.FraSctl.Controls.Add(Me._CmbBlk_3)
        Me.FraSctl.Controls.Add(Me._CmbMod_3)
        Me.FraSctl.Controls.Add(Me._CmbDec_3)
        Me.FraSctl.Controls.Add(Me._CmbAcc_3)
        Me.FraSctl.Controls.Add(Me._CmbVel_3)
        Me.FraSctl.Controls.Add(Me._TxtPos_3)
        Me.FraSctl.Controls.Add(Me._CmbBlk_2)
        Me.FraSctl.Controls.Add(Me._CmbMod_2)
        Me.FraSctl.Controls.Add(Me._CmbDec_2)
        Me.FraSctl.Controls.Add(Me._CmbAcc_2)
        Me.FraSctl.Controls.Add(Me._CmbVel_2)
        Me.FraSctl.Controls.Add(Me._TxtPos_2)
        Me.FraSctl.Controls.Add(Me._CmbBlk_1)
        Me.FraSctl.Controls.Add(Me._CmbMod_1)
        Me.FraSctl.Controls.Add(Me._CmbDec_1)
        Me.FraSctl.Controls.Add(Me._CmbAcc_1)
        Me.FraSctl.Controls.Add(Me._CmbVel_1)
        Me.FraSctl.Controls.Add(Me._TxtPos_1)
        Me.FraSctl.Controls.Add(Me._CmbBlk_0)
        Me.FraSctl.Controls.Add(Me._CmbMod_0)
        Me.FraSctl.Controls.Add(Me._CmbDec_0)
        Me.FraSctl.Controls.Add(Me._CmbAcc_0)
        Me.FraSctl.Controls.Add(Me._CmbVel_0)
        Me.FraSctl.Controls.Add(Me._TxtPos_0)
        Me.FraSctl.Controls.Add(Me._LblSNo_0)
        Me.FraSctl.Controls.Add(Me._LblSNo_1)
        Me.FraSctl.Controls.Add(Me._LblSNo_2)
        Me.FraSctl.Controls.Add(Me._LblSNo_3)
        Me.FraSctl.Controls.Add(Me._LblSNo_4)
        Me.FraSctl.Controls.Add(Me._LblSNo_5)
        Me.FraSctl.Controls.Add(Me._LblSNo_6)
        Me.FraSctl.Controls.Add(Me._LblSNo_7)
        resources.ApplyResources(Me.FraSctl, "FraSctl")
        Me.FraSctl.Name = "FraSctl"
        '
        'VScrStep
        '
        Me.VScrStep.LargeChange = 8
        resources.ApplyResources(Me.VScrStep, "VScrStep")
        Me.VScrStep.Maximum = 32774
        Me.VScrStep.Name = "VScrStep"
        Me.VScrStep.TabStop = True
        '
        '_LblMsgWrite_1
        '
        Me.LblMsgWrite.SetIndex(Me._LblMsgWrite_1, CType(1, Short))
        resources.ApplyResources(Me._LblMsgWrite_1, "_LblMsgWrite_1")
        Me._LblMsgWrite_1.Name = "_LblMsgWrite_1"
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHenSyu, Me.MnuInput})
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Name = "MainMenu1"
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmHoZonOya, Me.MnuPrmYomiDashiOya, Me.MnuPrmKiTeiChi, Me.MnuTenSou, Me.MnuInSatu, Me.MnuSeTteiOya, Me.MenuScreen, Me.MnuTojiru, Me.MnuSyuuRyou})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.Replace
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuPrmHoZonOya
        '
        Me.MnuPrmHoZonOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmHoZon})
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
        Me.MnuPrmKiTeiChi.Name = "MnuPrmKiTeiChi"
        resources.ApplyResources(Me.MnuPrmKiTeiChi, "MnuPrmKiTeiChi")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuPrmZyuShin, Me.MnuPrmSouShin, Me.MnuEepromKakiKomi})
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
        'MnuInSatu
        '
        Me.MnuInSatu.Name = "MnuInSatu"
        resources.ApplyResources(Me.MnuInSatu, "MnuInSatu")
        '
        'MnuSeTteiOya
        '
        Me.MnuSeTteiOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me._MnuSeTtei_0, Me._MnuSeTtei_1, Me._MnuSeTtei_2, Me._MnuSeTtei_3})
        Me.MnuSeTteiOya.Name = "MnuSeTteiOya"
        resources.ApplyResources(Me.MnuSeTteiOya, "MnuSeTteiOya")
        '
        '_MnuSeTtei_0
        '
        Me.MnuSeTtei.SetIndex(Me._MnuSeTtei_0, CType(0, Short))
        Me._MnuSeTtei_0.Name = "_MnuSeTtei_0"
        resources.ApplyResources(Me._MnuSeTtei_0, "_MnuSeTtei_0")
        '
        '_MnuSeTtei_1
        '
        Me.MnuSeTtei.SetIndex(Me._MnuSeTtei_1, CType(1, Short))
        Me._MnuSeTtei_1.Name = "_MnuSeTtei_1"
        resources.ApplyResources(Me._MnuSeTtei_1, "_MnuSeTtei_1")
        '
        '_MnuSeTtei_2
        '
        Me.MnuSeTtei.SetIndex(Me._MnuSeTtei_2, CType(2, Short))
        Me._MnuSeTtei_2.Name = "_MnuSeTtei_2"
        resources.ApplyResources(Me._MnuSeTtei_2, "_MnuSeTtei_2")
        '
        '_MnuSeTtei_3
        '
        Me.MnuSeTtei.SetIndex(Me._MnuSeTtei_3, CType(3, Short))
        Me._MnuSeTtei_3.Name = "_MnuSeTtei_3"
        resources.ApplyResources(Me._MnuSeTtei_3, "_MnuSeTtei_3")
        '
        'MenuScreen
        '
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'MnuTojiru
        '
        Me.MnuTojiru.Name = "MnuTojiru"
        resources.ApplyResources(Me.MnuTojiru, "MnuTojiru")
        '
        'MnuSyuuRyou
        '
        Me.MnuSyuuRyou.Name = "MnuSyuuRyou"
        resources.ApplyResources(Me.MnuSyuuRyou, "MnuSyuuRyou")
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
        Me.MnuInput.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.bit_value})
        resources.ApplyResources(Me.MnuInput, "MnuInput")
        Me.MnuInput.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuInput.MergeIndex = 3
        Me.MnuInput.Name = "MnuInput"
        '
        'bit_value
        '
        Me.bit_value.Name = "bit_value"
        resources.ApplyResources(Me.bit_value, "bit_value")
        '
        'Toolbar1
        '
        resources.ApplyResources(Me.Toolbar1, "Toolbar1")
        Me.Toolbar1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Toolbar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Read, Me.Save, Me.Sep3, Me.Cmnt, Me.Sep5, Me.Recv, Me.Send, Me.Sep8, Me.Prnt, Me.Sep10, Me.tbExit, Me.Sep12, Me.Sep13, Me.Sep14, Me.Sep15, Me.Sep16, Me.EEP, Me.ToolBarButton1, Me.ScreenCap})
        Me.Toolbar1.ImageList = Me.ImageList1
        Me.Toolbar1.Name = "Toolbar1"
        '
        'Read
        '
        resources.ApplyResources(Me.Read, "Read")
        Me.Read.Name = "Read"
        '
        'Save
        '
        resources.ApplyResources(Me.Save, "Save")
        Me.Save.Name = "Save"
        '
        'Sep3
        '
        Me.Sep3.Name = "Sep3"
        Me.Sep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Cmnt
        '
        resources.ApplyResources(Me.Cmnt, "Cmnt")
        Me.Cmnt.Name = "Cmnt"
        '
        'Sep5
        '
        Me.Sep5.Name = "Sep5"
        Me.Sep5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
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
        'Sep8
        '
        Me.Sep8.Name = "Sep8"
        Me.Sep8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Prnt
        '
        resources.ApplyResources(Me.Prnt, "Prnt")
        Me.Prnt.Name = "Prnt"
        '
        'Sep10
        '
        Me.Sep10.Name = "Sep10"
        Me.Sep10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbExit
        '
        resources.ApplyResources(Me.tbExit, "tbExit")
        Me.tbExit.Name = "tbExit"
        '
        'Sep12
        '
        Me.Sep12.Name = "Sep12"
        Me.Sep12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep13
        '
        Me.Sep13.Name = "Sep13"
        Me.Sep13.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep14
        '
        Me.Sep14.Name = "Sep14"
        Me.Sep14.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep15
        '
        Me.Sep15.Name = "Sep15"
        Me.Sep15.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Sep16
        '
        Me.Sep16.Name = "Sep16"
        Me.Sep16.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'EEP
        '
        resources.ApplyResources(Me.EEP, "EEP")
        Me.EEP.Name = "EEP"
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "DISK06.ICO")
        Me.ImageList1.Images.SetKeyName(1, "comment.ICO")
        Me.ImageList1.Images.SetKeyName(2, "Rcv.ico")
        Me.ImageList1.Images.SetKeyName(3, "PRINT.ICO")
        Me.ImageList1.Images.SetKeyName(4, "TRFFC19A.ICO")
        Me.ImageList1.Images.SetKeyName(5, "USREEP.ICO")
        Me.ImageList1.Images.SetKeyName(6, "USRSND.ICO")
        Me.ImageList1.Images.SetKeyName(7, "Camera.ICO")
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabStrip1
        '
        Me.TabStrip1.Controls.Add(Me.TabPage1)
        resources.ApplyResources(Me.TabStrip1, "TabStrip1")
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedIndex = 0
        '
        'TimSldRefresh
        '
        Me.TimSldRefresh.Interval = 10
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
        Me.TimShowValidAfterBoot.Interval = 1
        '
        'TimLockOff
        '
        Me.TimLockOff.Interval = 1
        '
        'fopenDialog1Font
        '
        Me.fopenDialog1Font.Font = New System.Drawing.Font("ＭＳ Ｐゴシック", 9.0!)
        '
        'FrmPop
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Toolbar1)
        Me.Controls.Add(Me._FraPage_2)
        Me.Controls.Add(Me._FraPage_1)
        Me.Controls.Add(Me._FraPage_0)
        Me.Controls.Add(Me.TabStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "FrmPop"
        Me.Picture2.ResumeLayout(False)
        Me.Picture1.ResumeLayout(False)
        Me.PicGuide.ResumeLayout(False)
        CType(Me._TxtPVal_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal_7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._TxtPVal32_7, System.ComponentModel.ISupportInitialize).EndInit()
        Me._FraPage_2.ResumeLayout(False)
        Me.FraPCtl32.ResumeLayout(False)
        Me._FraPage_1.ResumeLayout(False)
        Me.FraPCtl.ResumeLayout(False)
        Me._FraPage_0.ResumeLayout(False)
        Me._FraPage_0.PerformLayout()
        CType(Me.PicChkLen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FraSctl.ResumeLayout(False)
        Me.FraSctl.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TabStrip1.ResumeLayout(False)
        CType(Me.CmbAcc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmbBlk, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmbDec, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmbMod, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CmbVel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FraPage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblMsgStep, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblMsgWrite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPKara, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPKara32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPMax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPMax32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPMin32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPName, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPName32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPNo32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblSNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MnuSeTtei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtPos, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msg16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.msg32, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region

End Class
End Namespace
