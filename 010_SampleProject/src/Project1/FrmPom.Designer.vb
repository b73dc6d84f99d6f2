Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPom
#Region "Windows フォーム デザイナで生成されたコード"

    ' この呼び出しは、Windows フォーム デザイナで必要です。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        MdiParent = Project1.Panaterm : Project1.Panaterm.Show()

    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents LblTgtBlk As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_9 As System.Windows.Forms.Label
    Public WithEvents LblTgtDeS As System.Windows.Forms.Label
    Public WithEvents LblTgtDeSNam As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_8 As System.Windows.Forms.Label
    Public WithEvents LblTgtDec As System.Windows.Forms.Label
    Public WithEvents LblTgtDecNam As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_7 As System.Windows.Forms.Label
    Public WithEvents LblTgtAcS As System.Windows.Forms.Label
    Public WithEvents LblTgtAcSNam As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_6 As System.Windows.Forms.Label
    Public WithEvents LblTgtAcc As System.Windows.Forms.Label
    Public WithEvents LblTgtAccNam As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_5 As System.Windows.Forms.Label
    Public WithEvents LblTgtVel As System.Windows.Forms.Label
    Public WithEvents LblTgtVelNam As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_4 As System.Windows.Forms.Label
    Public WithEvents LblTgtTim As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_3 As System.Windows.Forms.Label
    Public WithEvents LblTgtPos As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_2 As System.Windows.Forms.Label
    Public WithEvents LblTgtMod As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_1 As System.Windows.Forms.Label
    Public WithEvents LblTgtStp As System.Windows.Forms.Label
    Public WithEvents _LblTgtMsg_0 As System.Windows.Forms.Label
    Public WithEvents _Frame4_2 As System.Windows.Forms.Panel
    Public WithEvents LblLoadMsg As System.Windows.Forms.Label
    Public WithEvents LblKaiseiMsg As System.Windows.Forms.Label
    Public WithEvents LblKaisei As System.Windows.Forms.Label
    Public WithEvents LblLoad As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents _Label8_0 As System.Windows.Forms.Label
    Public WithEvents _Frame4_1 As System.Windows.Forms.Panel
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents PicAlart As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
    Public WithEvents _LblPom_8 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.Panel
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
    Public WithEvents _LblPom_9 As System.Windows.Forms.Label
    Public WithEvents _Frame2_73 As System.Windows.Forms.Panel
    Public WithEvents _Frame4_0 As System.Windows.Forms.Panel
    Public WithEvents LblFce As System.Windows.Forms.Label
    Public WithEvents LblCmdPos As System.Windows.Forms.Label
    Public WithEvents LblWork As System.Windows.Forms.Label
    Public WithEvents LblActPos As System.Windows.Forms.Label
    Public WithEvents speed As System.Windows.Forms.Label
    Public WithEvents LblTrq As System.Windows.Forms.Label
    Public WithEvents LblErr As System.Windows.Forms.Label
    Public WithEvents LblAlmMsgNow As System.Windows.Forms.Label
    Public WithEvents _LblPom_7 As System.Windows.Forms.Label
    Public WithEvents _LblPom_2 As System.Windows.Forms.Label
    Public WithEvents _LblPom_3 As System.Windows.Forms.Label
    Public WithEvents _LblPom_0 As System.Windows.Forms.Label
    Public WithEvents _LblPom_1 As System.Windows.Forms.Label
    Public WithEvents _LblPom_6 As System.Windows.Forms.Label
    Public WithEvents _LblPom_4 As System.Windows.Forms.Label
    Public WithEvents _LblPom_5 As System.Windows.Forms.Label
    Public WithEvents Frame2 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents Frame4 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents Label8 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents LblPom As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents LblTgtMsg As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPom))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblTgtBlk = New System.Windows.Forms.Label
        Me._LblTgtMsg_9 = New System.Windows.Forms.Label
        Me.LblTgtDeS = New System.Windows.Forms.Label
        Me.LblTgtDeSNam = New System.Windows.Forms.Label
        Me._LblTgtMsg_8 = New System.Windows.Forms.Label
        Me.LblTgtDec = New System.Windows.Forms.Label
        Me.LblTgtDecNam = New System.Windows.Forms.Label
        Me._LblTgtMsg_7 = New System.Windows.Forms.Label
        Me.LblTgtAcS = New System.Windows.Forms.Label
        Me.LblTgtAcSNam = New System.Windows.Forms.Label
        Me._LblTgtMsg_6 = New System.Windows.Forms.Label
        Me.LblTgtAcc = New System.Windows.Forms.Label
        Me.LblTgtAccNam = New System.Windows.Forms.Label
        Me._LblTgtMsg_5 = New System.Windows.Forms.Label
        Me.LblTgtVel = New System.Windows.Forms.Label
        Me.LblTgtVelNam = New System.Windows.Forms.Label
        Me._LblTgtMsg_4 = New System.Windows.Forms.Label
        Me.LblTgtTim = New System.Windows.Forms.Label
        Me._LblTgtMsg_3 = New System.Windows.Forms.Label
        Me.LblTgtPos = New System.Windows.Forms.Label
        Me._LblTgtMsg_2 = New System.Windows.Forms.Label
        Me.LblTgtMod = New System.Windows.Forms.Label
        Me._LblTgtMsg_1 = New System.Windows.Forms.Label
        Me.LblTgtStp = New System.Windows.Forms.Label
        Me._LblTgtMsg_0 = New System.Windows.Forms.Label
        Me.LblLoadMsg = New System.Windows.Forms.Label
        Me.LblKaiseiMsg = New System.Windows.Forms.Label
        Me.LblKaisei = New System.Windows.Forms.Label
        Me.LblLoad = New System.Windows.Forms.Label
        Me.PicAlart = New System.Windows.Forms.PictureBox
        Me.Picture1 = New System.Windows.Forms.PictureBox
        Me._LblPom_8 = New System.Windows.Forms.Label
        Me.Picture2 = New System.Windows.Forms.PictureBox
        Me._LblPom_9 = New System.Windows.Forms.Label
        Me.LblFce = New System.Windows.Forms.Label
        Me.LblCmdPos = New System.Windows.Forms.Label
        Me.LblWork = New System.Windows.Forms.Label
        Me.LblActPos = New System.Windows.Forms.Label
        Me.speed = New System.Windows.Forms.Label
        Me.LblTrq = New System.Windows.Forms.Label
        Me.LblErr = New System.Windows.Forms.Label
        Me.LblAlmMsgNow = New System.Windows.Forms.Label
        Me._LblPom_7 = New System.Windows.Forms.Label
        Me._LblPom_2 = New System.Windows.Forms.Label
        Me._LblPom_3 = New System.Windows.Forms.Label
        Me._LblPom_0 = New System.Windows.Forms.Label
        Me._LblPom_1 = New System.Windows.Forms.Label
        Me._LblPom_6 = New System.Windows.Forms.Label
        Me._LblPom_4 = New System.Windows.Forms.Label
        Me._LblPom_5 = New System.Windows.Forms.Label
        Me._Frame4_2 = New System.Windows.Forms.Panel
        Me._Frame4_1 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me._Label8_0 = New System.Windows.Forms.Label
        Me._Frame4_0 = New System.Windows.Forms.Panel
        Me.Frame1 = New System.Windows.Forms.Panel
        Me._Frame2_73 = New System.Windows.Forms.Panel
        Me.Tabstrip1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel
        Me.tbExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame2 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.Frame4 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.Label8 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblPom = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblTgtMsg = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.PicAlart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._Frame4_2.SuspendLayout()
        Me._Frame4_1.SuspendLayout()
        Me._Frame4_0.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me._Frame2_73.SuspendLayout()
        Me.Tabstrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Frame4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblPom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblTgtMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblTgtBlk
        '
        Me.LblTgtBlk.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtBlk, "LblTgtBlk")
        Me.LblTgtBlk.Name = "LblTgtBlk"
        Me.ToolTip1.SetToolTip(Me.LblTgtBlk, resources.GetString("LblTgtBlk.ToolTip"))
        '
        '_LblTgtMsg_9
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_9, CType(9, Short))
        resources.ApplyResources(Me._LblTgtMsg_9, "_LblTgtMsg_9")
        Me._LblTgtMsg_9.Name = "_LblTgtMsg_9"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_9, resources.GetString("_LblTgtMsg_9.ToolTip"))
        '
        'LblTgtDeS
        '
        Me.LblTgtDeS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtDeS, "LblTgtDeS")
        Me.LblTgtDeS.Name = "LblTgtDeS"
        Me.ToolTip1.SetToolTip(Me.LblTgtDeS, resources.GetString("LblTgtDeS.ToolTip"))
        '
        'LblTgtDeSNam
        '
        Me.LblTgtDeSNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtDeSNam, "LblTgtDeSNam")
        Me.LblTgtDeSNam.Name = "LblTgtDeSNam"
        Me.ToolTip1.SetToolTip(Me.LblTgtDeSNam, resources.GetString("LblTgtDeSNam.ToolTip"))
        '
        '_LblTgtMsg_8
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_8, CType(8, Short))
        resources.ApplyResources(Me._LblTgtMsg_8, "_LblTgtMsg_8")
        Me._LblTgtMsg_8.Name = "_LblTgtMsg_8"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_8, resources.GetString("_LblTgtMsg_8.ToolTip"))
        '
        'LblTgtDec
        '
        Me.LblTgtDec.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtDec, "LblTgtDec")
        Me.LblTgtDec.Name = "LblTgtDec"
        Me.ToolTip1.SetToolTip(Me.LblTgtDec, resources.GetString("LblTgtDec.ToolTip"))
        '
        'LblTgtDecNam
        '
        Me.LblTgtDecNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtDecNam, "LblTgtDecNam")
        Me.LblTgtDecNam.Name = "LblTgtDecNam"
        Me.ToolTip1.SetToolTip(Me.LblTgtDecNam, resources.GetString("LblTgtDecNam.ToolTip"))
        '
        '_LblTgtMsg_7
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_7, CType(7, Short))
        resources.ApplyResources(Me._LblTgtMsg_7, "_LblTgtMsg_7")
        Me._LblTgtMsg_7.Name = "_LblTgtMsg_7"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_7, resources.GetString("_LblTgtMsg_7.ToolTip"))
        '
        'LblTgtAcS
        '
        Me.LblTgtAcS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtAcS, "LblTgtAcS")
        Me.LblTgtAcS.Name = "LblTgtAcS"
        Me.ToolTip1.SetToolTip(Me.LblTgtAcS, resources.GetString("LblTgtAcS.ToolTip"))
        '
        'LblTgtAcSNam
        '
        Me.LblTgtAcSNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtAcSNam, "LblTgtAcSNam")
        Me.LblTgtAcSNam.Name = "LblTgtAcSNam"
        Me.ToolTip1.SetToolTip(Me.LblTgtAcSNam, resources.GetString("LblTgtAcSNam.ToolTip"))
        '
        '_LblTgtMsg_6
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_6, CType(6, Short))
        resources.ApplyResources(Me._LblTgtMsg_6, "_LblTgtMsg_6")
        Me._LblTgtMsg_6.Name = "_LblTgtMsg_6"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_6, resources.GetString("_LblTgtMsg_6.ToolTip"))
        '
        'LblTgtAcc
        '
        Me.LblTgtAcc.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtAcc, "LblTgtAcc")
        Me.LblTgtAcc.Name = "LblTgtAcc"
        Me.ToolTip1.SetToolTip(Me.LblTgtAcc, resources.GetString("LblTgtAcc.ToolTip"))
        '
        'LblTgtAccNam
        '
        Me.LblTgtAccNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtAccNam, "LblTgtAccNam")
        Me.LblTgtAccNam.Name = "LblTgtAccNam"
        Me.ToolTip1.SetToolTip(Me.LblTgtAccNam, resources.GetString("LblTgtAccNam.ToolTip"))
        '
        '_LblTgtMsg_5
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_5, CType(5, Short))
        resources.ApplyResources(Me._LblTgtMsg_5, "_LblTgtMsg_5")
        Me._LblTgtMsg_5.Name = "_LblTgtMsg_5"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_5, resources.GetString("_LblTgtMsg_5.ToolTip"))
        '
        'LblTgtVel
        '
        Me.LblTgtVel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtVel, "LblTgtVel")
        Me.LblTgtVel.Name = "LblTgtVel"
        Me.ToolTip1.SetToolTip(Me.LblTgtVel, resources.GetString("LblTgtVel.ToolTip"))
        '
        'LblTgtVelNam
        '
        Me.LblTgtVelNam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtVelNam, "LblTgtVelNam")
        Me.LblTgtVelNam.Name = "LblTgtVelNam"
        Me.ToolTip1.SetToolTip(Me.LblTgtVelNam, resources.GetString("LblTgtVelNam.ToolTip"))
        '
        '_LblTgtMsg_4
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_4, CType(4, Short))
        resources.ApplyResources(Me._LblTgtMsg_4, "_LblTgtMsg_4")
        Me._LblTgtMsg_4.Name = "_LblTgtMsg_4"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_4, resources.GetString("_LblTgtMsg_4.ToolTip"))
        '
        'LblTgtTim
        '
        Me.LblTgtTim.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtTim, "LblTgtTim")
        Me.LblTgtTim.Name = "LblTgtTim"
        Me.ToolTip1.SetToolTip(Me.LblTgtTim, resources.GetString("LblTgtTim.ToolTip"))
        '
        '_LblTgtMsg_3
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_3, CType(3, Short))
        resources.ApplyResources(Me._LblTgtMsg_3, "_LblTgtMsg_3")
        Me._LblTgtMsg_3.Name = "_LblTgtMsg_3"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_3, resources.GetString("_LblTgtMsg_3.ToolTip"))
        '
        'LblTgtPos
        '
        Me.LblTgtPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtPos, "LblTgtPos")
        Me.LblTgtPos.Name = "LblTgtPos"
        Me.ToolTip1.SetToolTip(Me.LblTgtPos, resources.GetString("LblTgtPos.ToolTip"))
        '
        '_LblTgtMsg_2
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_2, CType(2, Short))
        resources.ApplyResources(Me._LblTgtMsg_2, "_LblTgtMsg_2")
        Me._LblTgtMsg_2.Name = "_LblTgtMsg_2"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_2, resources.GetString("_LblTgtMsg_2.ToolTip"))
        '
        'LblTgtMod
        '
        Me.LblTgtMod.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtMod, "LblTgtMod")
        Me.LblTgtMod.Name = "LblTgtMod"
        Me.ToolTip1.SetToolTip(Me.LblTgtMod, resources.GetString("LblTgtMod.ToolTip"))
        '
        '_LblTgtMsg_1
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_1, CType(1, Short))
        resources.ApplyResources(Me._LblTgtMsg_1, "_LblTgtMsg_1")
        Me._LblTgtMsg_1.Name = "_LblTgtMsg_1"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_1, resources.GetString("_LblTgtMsg_1.ToolTip"))
        '
        'LblTgtStp
        '
        Me.LblTgtStp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTgtStp, "LblTgtStp")
        Me.LblTgtStp.Name = "LblTgtStp"
        Me.ToolTip1.SetToolTip(Me.LblTgtStp, resources.GetString("LblTgtStp.ToolTip"))
        '
        '_LblTgtMsg_0
        '
        Me.LblTgtMsg.SetIndex(Me._LblTgtMsg_0, CType(0, Short))
        resources.ApplyResources(Me._LblTgtMsg_0, "_LblTgtMsg_0")
        Me._LblTgtMsg_0.Name = "_LblTgtMsg_0"
        Me.ToolTip1.SetToolTip(Me._LblTgtMsg_0, resources.GetString("_LblTgtMsg_0.ToolTip"))
        '
        'LblLoadMsg
        '
        resources.ApplyResources(Me.LblLoadMsg, "LblLoadMsg")
        Me.LblLoadMsg.Name = "LblLoadMsg"
        Me.ToolTip1.SetToolTip(Me.LblLoadMsg, resources.GetString("LblLoadMsg.ToolTip"))
        '
        'LblKaiseiMsg
        '
        resources.ApplyResources(Me.LblKaiseiMsg, "LblKaiseiMsg")
        Me.LblKaiseiMsg.Name = "LblKaiseiMsg"
        Me.ToolTip1.SetToolTip(Me.LblKaiseiMsg, resources.GetString("LblKaiseiMsg.ToolTip"))
        '
        'LblKaisei
        '
        Me.LblKaisei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblKaisei, "LblKaisei")
        Me.LblKaisei.Name = "LblKaisei"
        Me.ToolTip1.SetToolTip(Me.LblKaisei, resources.GetString("LblKaisei.ToolTip"))
        '
        'LblLoad
        '
        Me.LblLoad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblLoad, "LblLoad")
        Me.LblLoad.Name = "LblLoad"
        Me.ToolTip1.SetToolTip(Me.LblLoad, resources.GetString("LblLoad.ToolTip"))
        '
        'PicAlart
        '
        Me.PicAlart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PicAlart, "PicAlart")
        Me.PicAlart.Name = "PicAlart"
        Me.PicAlart.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicAlart, resources.GetString("PicAlart.ToolTip"))
        '
        'Picture1
        '
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.Picture1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture1, resources.GetString("Picture1.ToolTip"))
        '
        '_LblPom_8
        '
        Me.LblPom.SetIndex(Me._LblPom_8, CType(8, Short))
        resources.ApplyResources(Me._LblPom_8, "_LblPom_8")
        Me._LblPom_8.Name = "_LblPom_8"
        Me.ToolTip1.SetToolTip(Me._LblPom_8, resources.GetString("_LblPom_8.ToolTip"))
        '
        'Picture2
        '
        Me.Picture2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Picture2, "Picture2")
        Me.Picture2.Name = "Picture2"
        Me.Picture2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture2, resources.GetString("Picture2.ToolTip"))
        '
        '_LblPom_9
        '
        Me.LblPom.SetIndex(Me._LblPom_9, CType(9, Short))
        resources.ApplyResources(Me._LblPom_9, "_LblPom_9")
        Me._LblPom_9.Name = "_LblPom_9"
        Me.ToolTip1.SetToolTip(Me._LblPom_9, resources.GetString("_LblPom_9.ToolTip"))
        '
        'LblFce
        '
        Me.LblFce.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblFce, "LblFce")
        Me.LblFce.Name = "LblFce"
        Me.ToolTip1.SetToolTip(Me.LblFce, resources.GetString("LblFce.ToolTip"))
        '
        'LblCmdPos
        '
        Me.LblCmdPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblCmdPos, "LblCmdPos")
        Me.LblCmdPos.Name = "LblCmdPos"
        Me.ToolTip1.SetToolTip(Me.LblCmdPos, resources.GetString("LblCmdPos.ToolTip"))
        '
        'LblWork
        '
        resources.ApplyResources(Me.LblWork, "LblWork")
        Me.LblWork.Name = "LblWork"
        Me.ToolTip1.SetToolTip(Me.LblWork, resources.GetString("LblWork.ToolTip"))
        '
        'LblActPos
        '
        Me.LblActPos.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblActPos, "LblActPos")
        Me.LblActPos.Name = "LblActPos"
        Me.ToolTip1.SetToolTip(Me.LblActPos, resources.GetString("LblActPos.ToolTip"))
        '
        'speed
        '
        Me.speed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.speed, "speed")
        Me.speed.Name = "speed"
        Me.ToolTip1.SetToolTip(Me.speed, resources.GetString("speed.ToolTip"))
        '
        'LblTrq
        '
        Me.LblTrq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblTrq, "LblTrq")
        Me.LblTrq.Name = "LblTrq"
        Me.ToolTip1.SetToolTip(Me.LblTrq, resources.GetString("LblTrq.ToolTip"))
        '
        'LblErr
        '
        Me.LblErr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblErr, "LblErr")
        Me.LblErr.Name = "LblErr"
        Me.ToolTip1.SetToolTip(Me.LblErr, resources.GetString("LblErr.ToolTip"))
        '
        'LblAlmMsgNow
        '
        Me.LblAlmMsgNow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblAlmMsgNow, "LblAlmMsgNow")
        Me.LblAlmMsgNow.Name = "LblAlmMsgNow"
        Me.ToolTip1.SetToolTip(Me.LblAlmMsgNow, resources.GetString("LblAlmMsgNow.ToolTip"))
        '
        '_LblPom_7
        '
        Me.LblPom.SetIndex(Me._LblPom_7, CType(7, Short))
        resources.ApplyResources(Me._LblPom_7, "_LblPom_7")
        Me._LblPom_7.Name = "_LblPom_7"
        Me.ToolTip1.SetToolTip(Me._LblPom_7, resources.GetString("_LblPom_7.ToolTip"))
        '
        '_LblPom_2
        '
        Me.LblPom.SetIndex(Me._LblPom_2, CType(2, Short))
        resources.ApplyResources(Me._LblPom_2, "_LblPom_2")
        Me._LblPom_2.Name = "_LblPom_2"
        Me.ToolTip1.SetToolTip(Me._LblPom_2, resources.GetString("_LblPom_2.ToolTip"))
        '
        '_LblPom_3
        '
        Me.LblPom.SetIndex(Me._LblPom_3, CType(3, Short))
        resources.ApplyResources(Me._LblPom_3, "_LblPom_3")
        Me._LblPom_3.Name = "_LblPom_3"
        Me.ToolTip1.SetToolTip(Me._LblPom_3, resources.GetString("_LblPom_3.ToolTip"))
        '
        '_LblPom_0
        '
        Me.LblPom.SetIndex(Me._LblPom_0, CType(0, Short))
        resources.ApplyResources(Me._LblPom_0, "_LblPom_0")
        Me._LblPom_0.Name = "_LblPom_0"
        Me.ToolTip1.SetToolTip(Me._LblPom_0, resources.GetString("_LblPom_0.ToolTip"))
        '
        '_LblPom_1
        '
        Me.LblPom.SetIndex(Me._LblPom_1, CType(1, Short))
        resources.ApplyResources(Me._LblPom_1, "_LblPom_1")
        Me._LblPom_1.Name = "_LblPom_1"
        Me.ToolTip1.SetToolTip(Me._LblPom_1, resources.GetString("_LblPom_1.ToolTip"))
        '
        '_LblPom_6
        '
        Me.LblPom.SetIndex(Me._LblPom_6, CType(6, Short))
        resources.ApplyResources(Me._LblPom_6, "_LblPom_6")
        Me._LblPom_6.Name = "_LblPom_6"
        Me.ToolTip1.SetToolTip(Me._LblPom_6, resources.GetString("_LblPom_6.ToolTip"))
        '
        '_LblPom_4
        '
        Me.LblPom.SetIndex(Me._LblPom_4, CType(4, Short))
        resources.ApplyResources(Me._LblPom_4, "_LblPom_4")
        Me._LblPom_4.Name = "_LblPom_4"
        Me.ToolTip1.SetToolTip(Me._LblPom_4, resources.GetString("_LblPom_4.ToolTip"))
        '
        '_LblPom_5
        '
        Me.LblPom.SetIndex(Me._LblPom_5, CType(5, Short))
        resources.ApplyResources(Me._LblPom_5, "_LblPom_5")
        Me._LblPom_5.Name = "_LblPom_5"
        Me.ToolTip1.SetToolTip(Me._LblPom_5, resources.GetString("_LblPom_5.ToolTip"))
        '
        '_Frame4_2
        '
        Me._Frame4_2.Controls.Add(Me.LblTgtBlk)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_9)
        Me._Frame4_2.Controls.Add(Me.LblTgtDeS)
        Me._Frame4_2.Controls.Add(Me.LblTgtDeSNam)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_8)
        Me._Frame4_2.Controls.Add(Me.LblTgtDec)
        Me._Frame4_2.Controls.Add(Me.LblTgtDecNam)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_7)
        Me._Frame4_2.Controls.Add(Me.LblTgtAcS)
        Me._Frame4_2.Controls.Add(Me.LblTgtAcSNam)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_6)
        Me._Frame4_2.Controls.Add(Me.LblTgtAcc)
        Me._Frame4_2.Controls.Add(Me.LblTgtAccNam)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_5)
        Me._Frame4_2.Controls.Add(Me.LblTgtVel)
        Me._Frame4_2.Controls.Add(Me.LblTgtVelNam)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_4)
        Me._Frame4_2.Controls.Add(Me.LblTgtTim)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_3)
        Me._Frame4_2.Controls.Add(Me.LblTgtPos)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_2)
        Me._Frame4_2.Controls.Add(Me.LblTgtMod)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_1)
        Me._Frame4_2.Controls.Add(Me.LblTgtStp)
        Me._Frame4_2.Controls.Add(Me._LblTgtMsg_0)
        Me.Frame4.SetIndex(Me._Frame4_2, CType(2, Short))
        resources.ApplyResources(Me._Frame4_2, "_Frame4_2")
        Me._Frame4_2.Name = "_Frame4_2"
        '
        '_Frame4_1
        '
        Me._Frame4_1.Controls.Add(Me.LblLoadMsg)
        Me._Frame4_1.Controls.Add(Me.LblKaiseiMsg)
        Me._Frame4_1.Controls.Add(Me.LblKaisei)
        Me._Frame4_1.Controls.Add(Me.LblLoad)
        Me._Frame4_1.Controls.Add(Me.Label7)
        Me._Frame4_1.Controls.Add(Me._Label8_0)
        Me.Frame4.SetIndex(Me._Frame4_1, CType(1, Short))
        resources.ApplyResources(Me._Frame4_1, "_Frame4_1")
        Me._Frame4_1.Name = "_Frame4_1"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        '_Label8_0
        '
        Me.Label8.SetIndex(Me._Label8_0, CType(0, Short))
        resources.ApplyResources(Me._Label8_0, "_Label8_0")
        Me._Label8_0.Name = "_Label8_0"
        '
        '_Frame4_0
        '
        Me._Frame4_0.Controls.Add(Me.Frame1)
        Me._Frame4_0.Controls.Add(Me._Frame2_73)
        resources.ApplyResources(Me._Frame4_0, "_Frame4_0")
        Me.Frame4.SetIndex(Me._Frame4_0, CType(0, Short))
        Me._Frame4_0.Name = "_Frame4_0"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Picture1)
        Me.Frame1.Controls.Add(Me._LblPom_8)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        '
        '_Frame2_73
        '
        Me._Frame2_73.Controls.Add(Me.Picture2)
        Me._Frame2_73.Controls.Add(Me._LblPom_9)
        Me.Frame2.SetIndex(Me._Frame2_73, CType(73, Short))
        resources.ApplyResources(Me._Frame2_73, "_Frame2_73")
        Me._Frame2_73.Name = "_Frame2_73"
        '
        'Tabstrip1
        '
        Me.Tabstrip1.Controls.Add(Me.TabPage1)
        resources.ApplyResources(Me.Tabstrip1, "Tabstrip1")
        Me.Tabstrip1.Name = "Tabstrip1"
        Me.Tabstrip1.SelectedIndex = 0
        '
        'TabPage1
        '
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.tbExit, Me.ToolStripSeparator2, Me.ScreenCap})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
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
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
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
        Me.ImageList1.Images.SetKeyName(0, "TRFFC19A.ICO")
        Me.ImageList1.Images.SetKeyName(1, "Camera.ICO")
        '
        'FrmPom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me._Frame4_2)
        Me.Controls.Add(Me._Frame4_1)
        Me.Controls.Add(Me.PicAlart)
        Me.Controls.Add(Me._Frame4_0)
        Me.Controls.Add(Me.LblFce)
        Me.Controls.Add(Me.LblCmdPos)
        Me.Controls.Add(Me.LblWork)
        Me.Controls.Add(Me.LblActPos)
        Me.Controls.Add(Me.speed)
        Me.Controls.Add(Me.LblTrq)
        Me.Controls.Add(Me.LblErr)
        Me.Controls.Add(Me.LblAlmMsgNow)
        Me.Controls.Add(Me._LblPom_7)
        Me.Controls.Add(Me._LblPom_2)
        Me.Controls.Add(Me._LblPom_3)
        Me.Controls.Add(Me._LblPom_0)
        Me.Controls.Add(Me._LblPom_1)
        Me.Controls.Add(Me._LblPom_6)
        Me.Controls.Add(Me._LblPom_4)
        Me.Controls.Add(Me._LblPom_5)
        Me.Controls.Add(Me.Tabstrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "FrmPom"
        CType(Me.PicAlart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._Frame4_2.ResumeLayout(False)
        Me._Frame4_1.ResumeLayout(False)
        Me._Frame4_0.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me._Frame2_73.ResumeLayout(False)
        Me.Tabstrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.Frame2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Frame4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblPom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblTgtMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Tabstrip1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
#End Region
End Class
End Namespace
