Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMoni
    Inherits System.Windows.Forms.Form

    'フォームは dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents _LblForDeveloper_2 As System.Windows.Forms.Label
    Public WithEvents _Label8_0 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents LblLoad As System.Windows.Forms.Label
    Public WithEvents LblKaisei As System.Windows.Forms.Label
    Public WithEvents LblKaiseiMsg As System.Windows.Forms.Label
    Public WithEvents LblLoadMsg As System.Windows.Forms.Label
    Public WithEvents _Frame4_1 As System.Windows.Forms.Panel
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents LblCmdCnt2 As System.Windows.Forms.Label
    Public WithEvents _Label3_6 As System.Windows.Forms.Label
    Public WithEvents _LblForDeveloper_0 As System.Windows.Forms.Label
    Public WithEvents Label15b As System.Windows.Forms.Label
    Public WithEvents Label15a As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents LblExtFBErr As System.Windows.Forms.Label
    Public WithEvents LblExtFBPSum As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents _Frame4_4 As System.Windows.Forms.Panel
    Public WithEvents _LblForDeveloper_1 As System.Windows.Forms.Label
    Public WithEvents _Label3_3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents LblFBCnt As System.Windows.Forms.Label
    Public WithEvents LblCmdCnt As System.Windows.Forms.Label
    Public WithEvents _Label3_4 As System.Windows.Forms.Label
    Public WithEvents _Label3_5 As System.Windows.Forms.Label
    Public WithEvents _Frame4_3 As System.Windows.Forms.Panel
    Public WithEvents PicAlart As System.Windows.Forms.PictureBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents CmdBatClr As System.Windows.Forms.Button
    Public WithEvents CmdClr As System.Windows.Forms.Button
    Public WithEvents _LblForDeveloper_3 As System.Windows.Forms.Label
    Public WithEvents PicAbsoStat As System.Windows.Forms.Panel
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents LblAbsoType As System.Windows.Forms.Label
    Public WithEvents LblAbsoPosM As System.Windows.Forms.Label
    Public WithEvents LblAbsoPosS As System.Windows.Forms.Label
    Public WithEvents LblAbsoPosSMsg As System.Windows.Forms.Label
    Public WithEvents LblAbsoPosMMsg As System.Windows.Forms.Label
    Public WithEvents LblAbsoStatMsg As System.Windows.Forms.Label
    Public WithEvents LblAbsoTypeMsg As System.Windows.Forms.Label
    Public WithEvents _Frame4_2 As System.Windows.Forms.Panel
    Public WithEvents Picture2 As System.Windows.Forms.PictureBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents _LblForDeveloper_4 As System.Windows.Forms.Label
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.Panel
    Public WithEvents _Frame4_0 As System.Windows.Forms.Panel
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents LblAlmMsgNow As System.Windows.Forms.Label
    Public WithEvents LblKeiKoku As System.Windows.Forms.Label
    Public WithEvents err_cnt As System.Windows.Forms.Label
    Public WithEvents trq As System.Windows.Forms.Label
    Public WithEvents speed As System.Windows.Forms.Label
    Public WithEvents LblCtrlMode As System.Windows.Forms.Label
    Public WithEvents LblWork As System.Windows.Forms.Label
    Public WithEvents LblCtrlModeMsg As System.Windows.Forms.Label
    Public WithEvents _Label3_2 As System.Windows.Forms.Label
    Public WithEvents _Label3_1 As System.Windows.Forms.Label
    Public WithEvents _Label3_0 As System.Windows.Forms.Label
    Public WithEvents Frame4 As Microsoft.VisualBasic.Compatibility.VB6.PanelArray
    Public WithEvents Label3 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents Label8 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents LblForDeveloper As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMoni))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblLoad = New System.Windows.Forms.Label
        Me.LblKaisei = New System.Windows.Forms.Label
        Me.LblKaiseiMsg = New System.Windows.Forms.Label
        Me.LblLoadMsg = New System.Windows.Forms.Label
        Me.LblCmdCnt2 = New System.Windows.Forms.Label
        Me._Label3_6 = New System.Windows.Forms.Label
        Me.Label15b = New System.Windows.Forms.Label
        Me.Label15a = New System.Windows.Forms.Label
        Me.LblExtFBErr = New System.Windows.Forms.Label
        Me.LblExtFBPSum = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me._Label3_3 = New System.Windows.Forms.Label
        Me.LblFBCnt = New System.Windows.Forms.Label
        Me.LblCmdCnt = New System.Windows.Forms.Label
        Me._Label3_4 = New System.Windows.Forms.Label
        Me._Label3_5 = New System.Windows.Forms.Label
        Me.PicAlart = New System.Windows.Forms.PictureBox
        Me.CmdBatClr = New System.Windows.Forms.Button
        Me.CmdClr = New System.Windows.Forms.Button
        Me.PicAbsoStat = New System.Windows.Forms.Panel
        Me._LblForDeveloper_3 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.LblAbsoType = New System.Windows.Forms.Label
        Me.LblAbsoPosM = New System.Windows.Forms.Label
        Me.LblAbsoPosS = New System.Windows.Forms.Label
        Me.LblAbsoPosSMsg = New System.Windows.Forms.Label
        Me.LblAbsoPosMMsg = New System.Windows.Forms.Label
        Me.LblAbsoStatMsg = New System.Windows.Forms.Label
        Me.LblAbsoTypeMsg = New System.Windows.Forms.Label
        Me.Picture2 = New System.Windows.Forms.PictureBox
        Me.Picture1 = New System.Windows.Forms.Panel
        Me._LblForDeveloper_4 = New System.Windows.Forms.Label
        Me.LblAlmMsgNow = New System.Windows.Forms.Label
        Me.LblKeiKoku = New System.Windows.Forms.Label
        Me.err_cnt = New System.Windows.Forms.Label
        Me.trq = New System.Windows.Forms.Label
        Me.speed = New System.Windows.Forms.Label
        Me.LblCtrlMode = New System.Windows.Forms.Label
        Me.LblWork = New System.Windows.Forms.Label
        Me.LblCtrlModeMsg = New System.Windows.Forms.Label
        Me._Label3_2 = New System.Windows.Forms.Label
        Me._Label3_1 = New System.Windows.Forms.Label
        Me._Label3_0 = New System.Windows.Forms.Label
        Me.LblNotAbsoPosS = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me._Label3_8 = New System.Windows.Forms.Label
        Me._Label3_7 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Reset2 = New System.Windows.Forms.Button
        Me.reset1 = New System.Windows.Forms.Button
        Me._Frame4_1 = New System.Windows.Forms.Panel
        Me._LblForDeveloper_2 = New System.Windows.Forms.Label
        Me._Label8_0 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me._Frame4_4 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me._LblForDeveloper_0 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me._Frame4_3 = New System.Windows.Forms.Panel
        Me._LblForDeveloper_1 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me._Frame4_2 = New System.Windows.Forms.Panel
        Me._Frame4_0 = New System.Windows.Forms.Panel
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Tabstrip1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TBar = New System.Windows.Forms.ToolStrip
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel
        Me.TbExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame4 = New Microsoft.VisualBasic.Compatibility.VB6.PanelArray(Me.components)
        Me.Label3 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Label8 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblForDeveloper = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        CType(Me.PicAlart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicAbsoStat.SuspendLayout()
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Picture1.SuspendLayout()
        Me._Frame4_1.SuspendLayout()
        Me._Frame4_4.SuspendLayout()
        Me._Frame4_3.SuspendLayout()
        Me._Frame4_2.SuspendLayout()
        Me._Frame4_0.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Tabstrip1.SuspendLayout()
        Me.TBar.SuspendLayout()
        CType(Me.Frame4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblForDeveloper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LblLoad
        '
        Me.LblLoad.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblLoad, "LblLoad")
        Me.LblLoad.Name = "LblLoad"
        Me.ToolTip1.SetToolTip(Me.LblLoad, resources.GetString("LblLoad.ToolTip"))
        '
        'LblKaisei
        '
        Me.LblKaisei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblKaisei, "LblKaisei")
        Me.LblKaisei.Name = "LblKaisei"
        Me.ToolTip1.SetToolTip(Me.LblKaisei, resources.GetString("LblKaisei.ToolTip"))
        '
        'LblKaiseiMsg
        '
        resources.ApplyResources(Me.LblKaiseiMsg, "LblKaiseiMsg")
        Me.LblKaiseiMsg.Name = "LblKaiseiMsg"
        Me.ToolTip1.SetToolTip(Me.LblKaiseiMsg, resources.GetString("LblKaiseiMsg.ToolTip"))
        '
        'LblLoadMsg
        '
        resources.ApplyResources(Me.LblLoadMsg, "LblLoadMsg")
        Me.LblLoadMsg.Name = "LblLoadMsg"
        Me.ToolTip1.SetToolTip(Me.LblLoadMsg, resources.GetString("LblLoadMsg.ToolTip"))
        '
        'LblCmdCnt2
        '
        Me.LblCmdCnt2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblCmdCnt2, "LblCmdCnt2")
        Me.LblCmdCnt2.Name = "LblCmdCnt2"
        Me.ToolTip1.SetToolTip(Me.LblCmdCnt2, resources.GetString("LblCmdCnt2.ToolTip"))
        '
        '_Label3_6
        '
        Me.Label3.SetIndex(Me._Label3_6, CType(6, Short))
        resources.ApplyResources(Me._Label3_6, "_Label3_6")
        Me._Label3_6.Name = "_Label3_6"
        Me.ToolTip1.SetToolTip(Me._Label3_6, resources.GetString("_Label3_6.ToolTip"))
        '
        'Label15b
        '
        resources.ApplyResources(Me.Label15b, "Label15b")
        Me.Label15b.Name = "Label15b"
        Me.ToolTip1.SetToolTip(Me.Label15b, resources.GetString("Label15b.ToolTip"))
        '
        'Label15a
        '
        resources.ApplyResources(Me.Label15a, "Label15a")
        Me.Label15a.Name = "Label15a"
        Me.ToolTip1.SetToolTip(Me.Label15a, resources.GetString("Label15a.ToolTip"))
        '
        'LblExtFBErr
        '
        Me.LblExtFBErr.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblExtFBErr, "LblExtFBErr")
        Me.LblExtFBErr.Name = "LblExtFBErr"
        Me.ToolTip1.SetToolTip(Me.LblExtFBErr, resources.GetString("LblExtFBErr.ToolTip"))
        '
        'LblExtFBPSum
        '
        Me.LblExtFBPSum.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblExtFBPSum, "LblExtFBPSum")
        Me.LblExtFBPSum.Name = "LblExtFBPSum"
        Me.ToolTip1.SetToolTip(Me.LblExtFBPSum, resources.GetString("LblExtFBPSum.ToolTip"))
        '
        'Label15
        '
        resources.ApplyResources(Me.Label15, "Label15")
        Me.Label15.Name = "Label15"
        Me.ToolTip1.SetToolTip(Me.Label15, resources.GetString("Label15.ToolTip"))
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        Me.ToolTip1.SetToolTip(Me.Label14, resources.GetString("Label14.ToolTip"))
        '
        '_Label3_3
        '
        Me.Label3.SetIndex(Me._Label3_3, CType(3, Short))
        resources.ApplyResources(Me._Label3_3, "_Label3_3")
        Me._Label3_3.Name = "_Label3_3"
        Me.ToolTip1.SetToolTip(Me._Label3_3, resources.GetString("_Label3_3.ToolTip"))
        '
        'LblFBCnt
        '
        Me.LblFBCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblFBCnt, "LblFBCnt")
        Me.LblFBCnt.Name = "LblFBCnt"
        Me.ToolTip1.SetToolTip(Me.LblFBCnt, resources.GetString("LblFBCnt.ToolTip"))
        '
        'LblCmdCnt
        '
        Me.LblCmdCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblCmdCnt, "LblCmdCnt")
        Me.LblCmdCnt.Name = "LblCmdCnt"
        Me.ToolTip1.SetToolTip(Me.LblCmdCnt, resources.GetString("LblCmdCnt.ToolTip"))
        '
        '_Label3_4
        '
        Me.Label3.SetIndex(Me._Label3_4, CType(4, Short))
        resources.ApplyResources(Me._Label3_4, "_Label3_4")
        Me._Label3_4.Name = "_Label3_4"
        Me.ToolTip1.SetToolTip(Me._Label3_4, resources.GetString("_Label3_4.ToolTip"))
        '
        '_Label3_5
        '
        Me.Label3.SetIndex(Me._Label3_5, CType(5, Short))
        resources.ApplyResources(Me._Label3_5, "_Label3_5")
        Me._Label3_5.Name = "_Label3_5"
        Me.ToolTip1.SetToolTip(Me._Label3_5, resources.GetString("_Label3_5.ToolTip"))
        '
        'PicAlart
        '
        Me.PicAlart.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.PicAlart, "PicAlart")
        Me.PicAlart.Name = "PicAlart"
        Me.PicAlart.TabStop = False
        Me.ToolTip1.SetToolTip(Me.PicAlart, resources.GetString("PicAlart.ToolTip"))
        '
        'CmdBatClr
        '
        resources.ApplyResources(Me.CmdBatClr, "CmdBatClr")
        Me.CmdBatClr.Name = "CmdBatClr"
        Me.ToolTip1.SetToolTip(Me.CmdBatClr, resources.GetString("CmdBatClr.ToolTip"))
        Me.CmdBatClr.UseVisualStyleBackColor = False
        '
        'CmdClr
        '
        resources.ApplyResources(Me.CmdClr, "CmdClr")
        Me.CmdClr.Name = "CmdClr"
        Me.ToolTip1.SetToolTip(Me.CmdClr, resources.GetString("CmdClr.ToolTip"))
        Me.CmdClr.UseVisualStyleBackColor = False
        '
        'PicAbsoStat
        '
        Me.PicAbsoStat.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicAbsoStat.Controls.Add(Me._LblForDeveloper_3)
        resources.ApplyResources(Me.PicAbsoStat, "PicAbsoStat")
        Me.PicAbsoStat.Name = "PicAbsoStat"
        Me.ToolTip1.SetToolTip(Me.PicAbsoStat, resources.GetString("PicAbsoStat.ToolTip"))
        '
        '_LblForDeveloper_3
        '
        Me._LblForDeveloper_3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblForDeveloper.SetIndex(Me._LblForDeveloper_3, CType(3, Short))
        resources.ApplyResources(Me._LblForDeveloper_3, "_LblForDeveloper_3")
        Me._LblForDeveloper_3.Name = "_LblForDeveloper_3"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.ToolTip1.SetToolTip(Me.Label10, resources.GetString("Label10.ToolTip"))
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.ToolTip1.SetToolTip(Me.Label9, resources.GetString("Label9.ToolTip"))
        '
        'LblAbsoType
        '
        Me.LblAbsoType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblAbsoType, "LblAbsoType")
        Me.LblAbsoType.Name = "LblAbsoType"
        Me.ToolTip1.SetToolTip(Me.LblAbsoType, resources.GetString("LblAbsoType.ToolTip"))
        '
        'LblAbsoPosM
        '
        Me.LblAbsoPosM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblAbsoPosM, "LblAbsoPosM")
        Me.LblAbsoPosM.Name = "LblAbsoPosM"
        Me.ToolTip1.SetToolTip(Me.LblAbsoPosM, resources.GetString("LblAbsoPosM.ToolTip"))
        '
        'LblAbsoPosS
        '
        Me.LblAbsoPosS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblAbsoPosS, "LblAbsoPosS")
        Me.LblAbsoPosS.Name = "LblAbsoPosS"
        Me.ToolTip1.SetToolTip(Me.LblAbsoPosS, resources.GetString("LblAbsoPosS.ToolTip"))
        '
        'LblAbsoPosSMsg
        '
        resources.ApplyResources(Me.LblAbsoPosSMsg, "LblAbsoPosSMsg")
        Me.LblAbsoPosSMsg.Name = "LblAbsoPosSMsg"
        Me.ToolTip1.SetToolTip(Me.LblAbsoPosSMsg, resources.GetString("LblAbsoPosSMsg.ToolTip"))
        '
        'LblAbsoPosMMsg
        '
        resources.ApplyResources(Me.LblAbsoPosMMsg, "LblAbsoPosMMsg")
        Me.LblAbsoPosMMsg.Name = "LblAbsoPosMMsg"
        Me.ToolTip1.SetToolTip(Me.LblAbsoPosMMsg, resources.GetString("LblAbsoPosMMsg.ToolTip"))
        '
        'LblAbsoStatMsg
        '
        resources.ApplyResources(Me.LblAbsoStatMsg, "LblAbsoStatMsg")
        Me.LblAbsoStatMsg.Name = "LblAbsoStatMsg"
        Me.ToolTip1.SetToolTip(Me.LblAbsoStatMsg, resources.GetString("LblAbsoStatMsg.ToolTip"))
        '
        'LblAbsoTypeMsg
        '
        resources.ApplyResources(Me.LblAbsoTypeMsg, "LblAbsoTypeMsg")
        Me.LblAbsoTypeMsg.Name = "LblAbsoTypeMsg"
        Me.ToolTip1.SetToolTip(Me.LblAbsoTypeMsg, resources.GetString("LblAbsoTypeMsg.ToolTip"))
        '
        'Picture2
        '
        Me.Picture2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.Picture2, "Picture2")
        Me.Picture2.Name = "Picture2"
        Me.Picture2.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Picture2, resources.GetString("Picture2.ToolTip"))
        '
        'Picture1
        '
        Me.Picture1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Picture1.Controls.Add(Me._LblForDeveloper_4)
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.ToolTip1.SetToolTip(Me.Picture1, resources.GetString("Picture1.ToolTip"))
        '
        '_LblForDeveloper_4
        '
        Me._LblForDeveloper_4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblForDeveloper.SetIndex(Me._LblForDeveloper_4, CType(4, Short))
        resources.ApplyResources(Me._LblForDeveloper_4, "_LblForDeveloper_4")
        Me._LblForDeveloper_4.Name = "_LblForDeveloper_4"
        '
        'LblAlmMsgNow
        '
        Me.LblAlmMsgNow.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblAlmMsgNow, "LblAlmMsgNow")
        Me.LblAlmMsgNow.Name = "LblAlmMsgNow"
        Me.ToolTip1.SetToolTip(Me.LblAlmMsgNow, resources.GetString("LblAlmMsgNow.ToolTip"))
        '
        'LblKeiKoku
        '
        resources.ApplyResources(Me.LblKeiKoku, "LblKeiKoku")
        Me.LblKeiKoku.Name = "LblKeiKoku"
        Me.ToolTip1.SetToolTip(Me.LblKeiKoku, resources.GetString("LblKeiKoku.ToolTip"))
        '
        'err_cnt
        '
        Me.err_cnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.err_cnt, "err_cnt")
        Me.err_cnt.Name = "err_cnt"
        Me.ToolTip1.SetToolTip(Me.err_cnt, resources.GetString("err_cnt.ToolTip"))
        '
        'trq
        '
        Me.trq.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.trq, "trq")
        Me.trq.Name = "trq"
        Me.ToolTip1.SetToolTip(Me.trq, resources.GetString("trq.ToolTip"))
        '
        'speed
        '
        Me.speed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.speed, "speed")
        Me.speed.Name = "speed"
        Me.ToolTip1.SetToolTip(Me.speed, resources.GetString("speed.ToolTip"))
        '
        'LblCtrlMode
        '
        Me.LblCtrlMode.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblCtrlMode, "LblCtrlMode")
        Me.LblCtrlMode.Name = "LblCtrlMode"
        Me.ToolTip1.SetToolTip(Me.LblCtrlMode, resources.GetString("LblCtrlMode.ToolTip"))
        '
        'LblWork
        '
        resources.ApplyResources(Me.LblWork, "LblWork")
        Me.LblWork.Name = "LblWork"
        Me.ToolTip1.SetToolTip(Me.LblWork, resources.GetString("LblWork.ToolTip"))
        '
        'LblCtrlModeMsg
        '
        resources.ApplyResources(Me.LblCtrlModeMsg, "LblCtrlModeMsg")
        Me.LblCtrlModeMsg.Name = "LblCtrlModeMsg"
        Me.ToolTip1.SetToolTip(Me.LblCtrlModeMsg, resources.GetString("LblCtrlModeMsg.ToolTip"))
        '
        '_Label3_2
        '
        Me.Label3.SetIndex(Me._Label3_2, CType(2, Short))
        resources.ApplyResources(Me._Label3_2, "_Label3_2")
        Me._Label3_2.Name = "_Label3_2"
        Me.ToolTip1.SetToolTip(Me._Label3_2, resources.GetString("_Label3_2.ToolTip"))
        '
        '_Label3_1
        '
        Me.Label3.SetIndex(Me._Label3_1, CType(1, Short))
        resources.ApplyResources(Me._Label3_1, "_Label3_1")
        Me._Label3_1.Name = "_Label3_1"
        Me.ToolTip1.SetToolTip(Me._Label3_1, resources.GetString("_Label3_1.ToolTip"))
        '
        '_Label3_0
        '
        Me.Label3.SetIndex(Me._Label3_0, CType(0, Short))
        resources.ApplyResources(Me._Label3_0, "_Label3_0")
        Me._Label3_0.Name = "_Label3_0"
        Me.ToolTip1.SetToolTip(Me._Label3_0, resources.GetString("_Label3_0.ToolTip"))
        '
        'LblNotAbsoPosS
        '
        Me.LblNotAbsoPosS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblNotAbsoPosS, "LblNotAbsoPosS")
        Me.LblNotAbsoPosS.Name = "LblNotAbsoPosS"
        Me.ToolTip1.SetToolTip(Me.LblNotAbsoPosS, resources.GetString("LblNotAbsoPosS.ToolTip"))
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        Me.ToolTip1.SetToolTip(Me.Label13, resources.GetString("Label13.ToolTip"))
        '
        '_Label3_8
        '
        resources.ApplyResources(Me._Label3_8, "_Label3_8")
        Me._Label3_8.Name = "_Label3_8"
        Me.ToolTip1.SetToolTip(Me._Label3_8, resources.GetString("_Label3_8.ToolTip"))
        '
        '_Label3_7
        '
        resources.ApplyResources(Me._Label3_7, "_Label3_7")
        Me._Label3_7.Name = "_Label3_7"
        Me.ToolTip1.SetToolTip(Me._Label3_7, resources.GetString("_Label3_7.ToolTip"))
        '
        'Label18
        '
        resources.ApplyResources(Me.Label18, "Label18")
        Me.Label18.Name = "Label18"
        Me.ToolTip1.SetToolTip(Me.Label18, resources.GetString("Label18.ToolTip"))
        '
        'Label17
        '
        resources.ApplyResources(Me.Label17, "Label17")
        Me.Label17.Name = "Label17"
        Me.ToolTip1.SetToolTip(Me.Label17, resources.GetString("Label17.ToolTip"))
        '
        'Reset2
        '
        resources.ApplyResources(Me.Reset2, "Reset2")
        Me.Reset2.Name = "Reset2"
        Me.ToolTip1.SetToolTip(Me.Reset2, resources.GetString("Reset2.ToolTip"))
        Me.Reset2.UseVisualStyleBackColor = False
        '
        'reset1
        '
        resources.ApplyResources(Me.reset1, "reset1")
        Me.reset1.Name = "reset1"
        Me.ToolTip1.SetToolTip(Me.reset1, resources.GetString("reset1.ToolTip"))
        Me.reset1.UseVisualStyleBackColor = False
        '
        '_Frame4_1
        '
        Me._Frame4_1.Controls.Add(Me._LblForDeveloper_2)
        Me._Frame4_1.Controls.Add(Me._Label8_0)
        Me._Frame4_1.Controls.Add(Me.Label7)
        Me._Frame4_1.Controls.Add(Me.LblLoad)
        Me._Frame4_1.Controls.Add(Me.LblKaisei)
        Me._Frame4_1.Controls.Add(Me.LblKaiseiMsg)
        Me._Frame4_1.Controls.Add(Me.LblLoadMsg)
        Me.Frame4.SetIndex(Me._Frame4_1, CType(1, Short))
        resources.ApplyResources(Me._Frame4_1, "_Frame4_1")
        Me._Frame4_1.Name = "_Frame4_1"
        '
        '_LblForDeveloper_2
        '
        Me._LblForDeveloper_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblForDeveloper.SetIndex(Me._LblForDeveloper_2, CType(2, Short))
        resources.ApplyResources(Me._LblForDeveloper_2, "_LblForDeveloper_2")
        Me._LblForDeveloper_2.Name = "_LblForDeveloper_2"
        '
        '_Label8_0
        '
        Me.Label8.SetIndex(Me._Label8_0, CType(0, Short))
        resources.ApplyResources(Me._Label8_0, "_Label8_0")
        Me._Label8_0.Name = "_Label8_0"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        '_Frame4_4
        '
        Me._Frame4_4.Controls.Add(Me.Reset2)
        Me._Frame4_4.Controls.Add(Me.Label18)
        Me._Frame4_4.Controls.Add(Me.Label17)
        Me._Frame4_4.Controls.Add(Me.Label16)
        Me._Frame4_4.Controls.Add(Me.LblCmdCnt2)
        Me._Frame4_4.Controls.Add(Me._Label3_6)
        Me._Frame4_4.Controls.Add(Me._LblForDeveloper_0)
        Me._Frame4_4.Controls.Add(Me.Label15a)
        Me._Frame4_4.Controls.Add(Me.Label12)
        Me._Frame4_4.Controls.Add(Me.LblExtFBErr)
        Me._Frame4_4.Controls.Add(Me.LblExtFBPSum)
        Me._Frame4_4.Controls.Add(Me.Label15)
        Me._Frame4_4.Controls.Add(Me.Label14)
        Me._Frame4_4.Controls.Add(Me.Label11)
        Me._Frame4_4.Controls.Add(Me.Label15b)
        Me.Frame4.SetIndex(Me._Frame4_4, CType(4, Short))
        resources.ApplyResources(Me._Frame4_4, "_Frame4_4")
        Me._Frame4_4.Name = "_Frame4_4"
        '
        'Label16
        '
        resources.ApplyResources(Me.Label16, "Label16")
        Me.Label16.Name = "Label16"
        '
        '_LblForDeveloper_0
        '
        Me._LblForDeveloper_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblForDeveloper.SetIndex(Me._LblForDeveloper_0, CType(0, Short))
        resources.ApplyResources(Me._LblForDeveloper_0, "_LblForDeveloper_0")
        Me._LblForDeveloper_0.Name = "_LblForDeveloper_0"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        '_Frame4_3
        '
        Me._Frame4_3.Controls.Add(Me.reset1)
        Me._Frame4_3.Controls.Add(Me._Label3_8)
        Me._Frame4_3.Controls.Add(Me._Label3_7)
        Me._Frame4_3.Controls.Add(Me.LblNotAbsoPosS)
        Me._Frame4_3.Controls.Add(Me.Label13)
        Me._Frame4_3.Controls.Add(Me._LblForDeveloper_1)
        Me._Frame4_3.Controls.Add(Me._Label3_3)
        Me._Frame4_3.Controls.Add(Me.Label6)
        Me._Frame4_3.Controls.Add(Me.Label5)
        Me._Frame4_3.Controls.Add(Me.LblFBCnt)
        Me._Frame4_3.Controls.Add(Me.LblCmdCnt)
        Me._Frame4_3.Controls.Add(Me._Label3_4)
        Me._Frame4_3.Controls.Add(Me._Label3_5)
        Me.Frame4.SetIndex(Me._Frame4_3, CType(3, Short))
        resources.ApplyResources(Me._Frame4_3, "_Frame4_3")
        Me._Frame4_3.Name = "_Frame4_3"
        '
        '_LblForDeveloper_1
        '
        Me._LblForDeveloper_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LblForDeveloper.SetIndex(Me._LblForDeveloper_1, CType(1, Short))
        resources.ApplyResources(Me._LblForDeveloper_1, "_LblForDeveloper_1")
        Me._LblForDeveloper_1.Name = "_LblForDeveloper_1"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        '_Frame4_2
        '
        Me._Frame4_2.Controls.Add(Me.CmdBatClr)
        Me._Frame4_2.Controls.Add(Me.CmdClr)
        Me._Frame4_2.Controls.Add(Me.PicAbsoStat)
        Me._Frame4_2.Controls.Add(Me.Label10)
        Me._Frame4_2.Controls.Add(Me.Label9)
        Me._Frame4_2.Controls.Add(Me.LblAbsoType)
        Me._Frame4_2.Controls.Add(Me.LblAbsoPosM)
        Me._Frame4_2.Controls.Add(Me.LblAbsoPosS)
        Me._Frame4_2.Controls.Add(Me.LblAbsoPosSMsg)
        Me._Frame4_2.Controls.Add(Me.LblAbsoPosMMsg)
        Me._Frame4_2.Controls.Add(Me.LblAbsoStatMsg)
        Me._Frame4_2.Controls.Add(Me.LblAbsoTypeMsg)
        Me.Frame4.SetIndex(Me._Frame4_2, CType(2, Short))
        resources.ApplyResources(Me._Frame4_2, "_Frame4_2")
        Me._Frame4_2.Name = "_Frame4_2"
        '
        '_Frame4_0
        '
        Me._Frame4_0.Controls.Add(Me.Frame2)
        Me._Frame4_0.Controls.Add(Me.Frame1)
        Me.Frame4.SetIndex(Me._Frame4_0, CType(0, Short))
        resources.ApplyResources(Me._Frame4_0, "_Frame4_0")
        Me._Frame4_0.Name = "_Frame4_0"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Picture2)
        Me.Frame2.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Frame2, "Frame2")
        Me.Frame2.Name = "Frame2"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Picture1)
        Me.Frame1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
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
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.TbExit, Me.ToolStripSeparator2, Me.ScreenCap})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'TbExit
        '
        resources.ApplyResources(Me.TbExit, "TbExit")
        Me.TbExit.Name = "TbExit"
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
        'FrmMoni
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me._Frame4_4)
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me._Frame4_1)
        Me.Controls.Add(Me._Frame4_3)
        Me.Controls.Add(Me.PicAlart)
        Me.Controls.Add(Me._Frame4_2)
        Me.Controls.Add(Me._Frame4_0)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.LblAlmMsgNow)
        Me.Controls.Add(Me.LblKeiKoku)
        Me.Controls.Add(Me.err_cnt)
        Me.Controls.Add(Me.trq)
        Me.Controls.Add(Me.speed)
        Me.Controls.Add(Me.LblCtrlMode)
        Me.Controls.Add(Me.LblWork)
        Me.Controls.Add(Me.LblCtrlModeMsg)
        Me.Controls.Add(Me._Label3_2)
        Me.Controls.Add(Me._Label3_1)
        Me.Controls.Add(Me._Label3_0)
        Me.Controls.Add(Me.Tabstrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "FrmMoni"
        CType(Me.PicAlart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicAbsoStat.ResumeLayout(False)
        CType(Me.Picture2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Picture1.ResumeLayout(False)
        Me._Frame4_1.ResumeLayout(False)
        Me._Frame4_4.ResumeLayout(False)
        Me._Frame4_3.ResumeLayout(False)
        Me._Frame4_2.ResumeLayout(False)
        Me._Frame4_0.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Tabstrip1.ResumeLayout(False)
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        CType(Me.Frame4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Label8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblForDeveloper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Tabstrip1 As System.Windows.Forms.TabControl
    Public WithEvents LblNotAbsoPosS As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents _Label3_8 As System.Windows.Forms.Label
    Public WithEvents _Label3_7 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Reset2 As System.Windows.Forms.Button
    Public WithEvents reset1 As System.Windows.Forms.Button
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
End Class
End Namespace
