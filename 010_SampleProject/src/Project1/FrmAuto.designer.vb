Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAuto
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
		MdiParent = Panaterm
		Panaterm.Show()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents CmdZikkou As System.Windows.Forms.Button
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents Picture1 As System.Windows.Forms.Panel
    Public WithEvents FrameCaution As System.Windows.Forms.GroupBox
    Public WithEvents LblGouSei As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents _LblParaValAfter_0 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_1 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_2 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_3 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_4 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_5 As System.Windows.Forms.Label
    Public WithEvents _LblParaValAfter_6 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents _LblParaVal_6 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_5 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_4 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_3 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_2 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_1 As System.Windows.Forms.Label
    Public WithEvents _LblParaVal_0 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents _LblPara_2 As System.Windows.Forms.Label
    Public WithEvents _LblPara_1 As System.Windows.Forms.Label
    Public WithEvents _LblPara_0 As System.Windows.Forms.Label
    Public WithEvents _LblPara_6 As System.Windows.Forms.Label
    Public WithEvents _LblPara_5 As System.Windows.Forms.Label
    Public WithEvents _LblPara_4 As System.Windows.Forms.Label
    Public WithEvents _LblPara_3 As System.Windows.Forms.Label
    Public WithEvents FramePara As System.Windows.Forms.GroupBox
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents LblMsgGouSei As System.Windows.Forms.Label
    Public WithEvents LblPara As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents LblParaVal As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents LblParaValAfter As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
    Public WithEvents MnuAutoExec As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuWriteEEP As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAuto))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdZikkou = New System.Windows.Forms.Button
        Me.Picture1 = New System.Windows.Forms.Panel
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.LblGouSei = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._LblParaValAfter_0 = New System.Windows.Forms.Label
        Me._LblParaValAfter_1 = New System.Windows.Forms.Label
        Me._LblParaValAfter_2 = New System.Windows.Forms.Label
        Me._LblParaValAfter_3 = New System.Windows.Forms.Label
        Me._LblParaValAfter_4 = New System.Windows.Forms.Label
        Me._LblParaValAfter_5 = New System.Windows.Forms.Label
        Me._LblParaValAfter_6 = New System.Windows.Forms.Label
        Me._LblParaVal_6 = New System.Windows.Forms.Label
        Me._LblParaVal_5 = New System.Windows.Forms.Label
        Me._LblParaVal_4 = New System.Windows.Forms.Label
        Me._LblParaVal_3 = New System.Windows.Forms.Label
        Me._LblParaVal_2 = New System.Windows.Forms.Label
        Me._LblParaVal_1 = New System.Windows.Forms.Label
        Me._LblParaVal_0 = New System.Windows.Forms.Label
        Me.SldGouSei = New System.Windows.Forms.TrackBar
        Me.FrameCaution = New System.Windows.Forms.GroupBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.FramePara = New System.Windows.Forms.GroupBox
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me._LblPara_2 = New System.Windows.Forms.Label
        Me._LblPara_1 = New System.Windows.Forms.Label
        Me._LblPara_0 = New System.Windows.Forms.Label
        Me._LblPara_6 = New System.Windows.Forms.Label
        Me._LblPara_5 = New System.Windows.Forms.Label
        Me._LblPara_4 = New System.Windows.Forms.Label
        Me._LblPara_3 = New System.Windows.Forms.Label
        Me.LblMsgGouSei = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuAutoExec = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuWriteEEP = New System.Windows.Forms.ToolStripMenuItem
        Me.TBar = New System.Windows.Forms.ToolStrip
        Me.TbStart = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripLabel
        Me.TbExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripLabel
        Me.TbEEP = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LblPara = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblParaVal = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.LblParaValAfter = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.Picture1.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SldGouSei, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FrameCaution.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.FramePara.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.TBar.SuspendLayout()
        CType(Me.LblPara, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblParaVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LblParaValAfter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdZikkou
        '
        resources.ApplyResources(Me.CmdZikkou, "CmdZikkou")
        Me.CmdZikkou.Name = "CmdZikkou"
        Me.ToolTip1.SetToolTip(Me.CmdZikkou, resources.GetString("CmdZikkou.ToolTip"))
        Me.CmdZikkou.UseVisualStyleBackColor = False
        '
        'Picture1
        '
        Me.Picture1.Controls.Add(Me.Image1)
        resources.ApplyResources(Me.Picture1, "Picture1")
        Me.Picture1.Name = "Picture1"
        Me.ToolTip1.SetToolTip(Me.Picture1, resources.GetString("Picture1.ToolTip"))
        '
        'Image1
        '
        Me.Image1.Image = My.Resources.Resources.Caution
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'LblGouSei
        '
        Me.LblGouSei.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblGouSei, "LblGouSei")
        Me.LblGouSei.Name = "LblGouSei"
        Me.ToolTip1.SetToolTip(Me.LblGouSei, resources.GetString("LblGouSei.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
        '
        '_LblParaValAfter_0
        '
        Me._LblParaValAfter_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_0, CType(0, Short))
        resources.ApplyResources(Me._LblParaValAfter_0, "_LblParaValAfter_0")
        Me._LblParaValAfter_0.Name = "_LblParaValAfter_0"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_0, resources.GetString("_LblParaValAfter_0.ToolTip"))
        '
        '_LblParaValAfter_1
        '
        Me._LblParaValAfter_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_1, CType(1, Short))
        resources.ApplyResources(Me._LblParaValAfter_1, "_LblParaValAfter_1")
        Me._LblParaValAfter_1.Name = "_LblParaValAfter_1"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_1, resources.GetString("_LblParaValAfter_1.ToolTip"))
        '
        '_LblParaValAfter_2
        '
        Me._LblParaValAfter_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_2, CType(2, Short))
        resources.ApplyResources(Me._LblParaValAfter_2, "_LblParaValAfter_2")
        Me._LblParaValAfter_2.Name = "_LblParaValAfter_2"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_2, resources.GetString("_LblParaValAfter_2.ToolTip"))
        '
        '_LblParaValAfter_3
        '
        Me._LblParaValAfter_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_3, CType(3, Short))
        resources.ApplyResources(Me._LblParaValAfter_3, "_LblParaValAfter_3")
        Me._LblParaValAfter_3.Name = "_LblParaValAfter_3"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_3, resources.GetString("_LblParaValAfter_3.ToolTip"))
        '
        '_LblParaValAfter_4
        '
        Me._LblParaValAfter_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_4, CType(4, Short))
        resources.ApplyResources(Me._LblParaValAfter_4, "_LblParaValAfter_4")
        Me._LblParaValAfter_4.Name = "_LblParaValAfter_4"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_4, resources.GetString("_LblParaValAfter_4.ToolTip"))
        '
        '_LblParaValAfter_5
        '
        Me._LblParaValAfter_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_5, CType(5, Short))
        resources.ApplyResources(Me._LblParaValAfter_5, "_LblParaValAfter_5")
        Me._LblParaValAfter_5.Name = "_LblParaValAfter_5"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_5, resources.GetString("_LblParaValAfter_5.ToolTip"))
        '
        '_LblParaValAfter_6
        '
        Me._LblParaValAfter_6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaValAfter.SetIndex(Me._LblParaValAfter_6, CType(6, Short))
        resources.ApplyResources(Me._LblParaValAfter_6, "_LblParaValAfter_6")
        Me._LblParaValAfter_6.Name = "_LblParaValAfter_6"
        Me.ToolTip1.SetToolTip(Me._LblParaValAfter_6, resources.GetString("_LblParaValAfter_6.ToolTip"))
        '
        '_LblParaVal_6
        '
        Me._LblParaVal_6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_6, CType(6, Short))
        resources.ApplyResources(Me._LblParaVal_6, "_LblParaVal_6")
        Me._LblParaVal_6.Name = "_LblParaVal_6"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_6, resources.GetString("_LblParaVal_6.ToolTip"))
        '
        '_LblParaVal_5
        '
        Me._LblParaVal_5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_5, CType(5, Short))
        resources.ApplyResources(Me._LblParaVal_5, "_LblParaVal_5")
        Me._LblParaVal_5.Name = "_LblParaVal_5"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_5, resources.GetString("_LblParaVal_5.ToolTip"))
        '
        '_LblParaVal_4
        '
        Me._LblParaVal_4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_4, CType(4, Short))
        resources.ApplyResources(Me._LblParaVal_4, "_LblParaVal_4")
        Me._LblParaVal_4.Name = "_LblParaVal_4"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_4, resources.GetString("_LblParaVal_4.ToolTip"))
        '
        '_LblParaVal_3
        '
        Me._LblParaVal_3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_3, CType(3, Short))
        resources.ApplyResources(Me._LblParaVal_3, "_LblParaVal_3")
        Me._LblParaVal_3.Name = "_LblParaVal_3"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_3, resources.GetString("_LblParaVal_3.ToolTip"))
        '
        '_LblParaVal_2
        '
        Me._LblParaVal_2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_2, CType(2, Short))
        resources.ApplyResources(Me._LblParaVal_2, "_LblParaVal_2")
        Me._LblParaVal_2.Name = "_LblParaVal_2"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_2, resources.GetString("_LblParaVal_2.ToolTip"))
        '
        '_LblParaVal_1
        '
        Me._LblParaVal_1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_1, CType(1, Short))
        resources.ApplyResources(Me._LblParaVal_1, "_LblParaVal_1")
        Me._LblParaVal_1.Name = "_LblParaVal_1"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_1, resources.GetString("_LblParaVal_1.ToolTip"))
        '
        '_LblParaVal_0
        '
        Me._LblParaVal_0.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblParaVal.SetIndex(Me._LblParaVal_0, CType(0, Short))
        resources.ApplyResources(Me._LblParaVal_0, "_LblParaVal_0")
        Me._LblParaVal_0.Name = "_LblParaVal_0"
        Me.ToolTip1.SetToolTip(Me._LblParaVal_0, resources.GetString("_LblParaVal_0.ToolTip"))
        '
        'SldGouSei
        '
        Me.SldGouSei.LargeChange = 1
        resources.ApplyResources(Me.SldGouSei, "SldGouSei")
        Me.SldGouSei.Maximum = 9
        Me.SldGouSei.Minimum = 1
        Me.SldGouSei.Name = "SldGouSei"
        Me.ToolTip1.SetToolTip(Me.SldGouSei, resources.GetString("SldGouSei.ToolTip"))
        Me.SldGouSei.Value = 1
        '
        'FrameCaution
        '
        Me.FrameCaution.Controls.Add(Me.Picture1)
        resources.ApplyResources(Me.FrameCaution, "FrameCaution")
        Me.FrameCaution.Name = "FrameCaution"
        Me.FrameCaution.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.LblGouSei)
        Me.Frame1.Controls.Add(Me.SldGouSei)
        Me.Frame1.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'FramePara
        '
        Me.FramePara.Controls.Add(Me.Frame3)
        Me.FramePara.Controls.Add(Me.Frame2)
        Me.FramePara.Controls.Add(Me._LblPara_2)
        Me.FramePara.Controls.Add(Me._LblPara_1)
        Me.FramePara.Controls.Add(Me._LblPara_0)
        Me.FramePara.Controls.Add(Me._LblPara_6)
        Me.FramePara.Controls.Add(Me._LblPara_5)
        Me.FramePara.Controls.Add(Me._LblPara_4)
        Me.FramePara.Controls.Add(Me._LblPara_3)
        resources.ApplyResources(Me.FramePara, "FramePara")
        Me.FramePara.Name = "FramePara"
        Me.FramePara.TabStop = False
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me._LblParaValAfter_0)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_1)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_2)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_3)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_4)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_5)
        Me.Frame3.Controls.Add(Me._LblParaValAfter_6)
        resources.ApplyResources(Me.Frame3, "Frame3")
        Me.Frame3.Name = "Frame3"
        Me.Frame3.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me._LblParaVal_6)
        Me.Frame2.Controls.Add(Me._LblParaVal_5)
        Me.Frame2.Controls.Add(Me._LblParaVal_4)
        Me.Frame2.Controls.Add(Me._LblParaVal_3)
        Me.Frame2.Controls.Add(Me._LblParaVal_2)
        Me.Frame2.Controls.Add(Me._LblParaVal_1)
        Me.Frame2.Controls.Add(Me._LblParaVal_0)
        resources.ApplyResources(Me.Frame2, "Frame2")
        Me.Frame2.Name = "Frame2"
        Me.Frame2.TabStop = False
        '
        '_LblPara_2
        '
        Me.LblPara.SetIndex(Me._LblPara_2, CType(2, Short))
        resources.ApplyResources(Me._LblPara_2, "_LblPara_2")
        Me._LblPara_2.Name = "_LblPara_2"
        '
        '_LblPara_1
        '
        Me.LblPara.SetIndex(Me._LblPara_1, CType(1, Short))
        resources.ApplyResources(Me._LblPara_1, "_LblPara_1")
        Me._LblPara_1.Name = "_LblPara_1"
        '
        '_LblPara_0
        '
        Me.LblPara.SetIndex(Me._LblPara_0, CType(0, Short))
        resources.ApplyResources(Me._LblPara_0, "_LblPara_0")
        Me._LblPara_0.Name = "_LblPara_0"
        '
        '_LblPara_6
        '
        Me.LblPara.SetIndex(Me._LblPara_6, CType(6, Short))
        resources.ApplyResources(Me._LblPara_6, "_LblPara_6")
        Me._LblPara_6.Name = "_LblPara_6"
        '
        '_LblPara_5
        '
        Me.LblPara.SetIndex(Me._LblPara_5, CType(5, Short))
        resources.ApplyResources(Me._LblPara_5, "_LblPara_5")
        Me._LblPara_5.Name = "_LblPara_5"
        '
        '_LblPara_4
        '
        Me.LblPara.SetIndex(Me._LblPara_4, CType(4, Short))
        resources.ApplyResources(Me._LblPara_4, "_LblPara_4")
        Me._LblPara_4.Name = "_LblPara_4"
        '
        '_LblPara_3
        '
        Me.LblPara.SetIndex(Me._LblPara_3, CType(3, Short))
        resources.ApplyResources(Me._LblPara_3, "_LblPara_3")
        Me._LblPara_3.Name = "_LblPara_3"
        '
        'LblMsgGouSei
        '
        resources.ApplyResources(Me.LblMsgGouSei, "LblMsgGouSei")
        Me.LblMsgGouSei.Name = "LblMsgGouSei"
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil})
        Me.MainMenu1.Name = "MainMenu1"
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAutoExec, Me.MnuWriteEEP})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuAutoExec
        '
        Me.MnuAutoExec.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuAutoExec.MergeIndex = 0
        Me.MnuAutoExec.Name = "MnuAutoExec"
        resources.ApplyResources(Me.MnuAutoExec, "MnuAutoExec")
        '
        'MnuWriteEEP
        '
        Me.MnuWriteEEP.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuWriteEEP.MergeIndex = 1
        Me.MnuWriteEEP.Name = "MnuWriteEEP"
        resources.ApplyResources(Me.MnuWriteEEP, "MnuWriteEEP")
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TbStart, Me.ToolStripSeparator1, Me.TbExit, Me.ToolStripSeparator2, Me.TbEEP})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'TbStart
        '
        resources.ApplyResources(Me.TbStart, "TbStart")
        Me.TbStart.Name = "TbStart"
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
        'TbEEP
        '
        resources.ApplyResources(Me.TbEEP, "TbEEP")
        Me.TbEEP.Name = "TbEEP"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Run.ICO")
        Me.ImageList1.Images.SetKeyName(1, "TRFFC19A.ICO")
        Me.ImageList1.Images.SetKeyName(2, "USREEP.ICO")
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'FrmAuto
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.CmdZikkou)
        Me.Controls.Add(Me.FrameCaution)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.FramePara)
        Me.Controls.Add(Me.LblMsgGouSei)
        Me.Controls.Add(Me.MainMenu1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimizeBox = False
        Me.Name = "FrmAuto"
        Me.Picture1.ResumeLayout(False)
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SldGouSei, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FrameCaution.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.FramePara.ResumeLayout(False)
        Me.Frame3.ResumeLayout(False)
        Me.Frame2.ResumeLayout(False)
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        CType(Me.LblPara, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblParaVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LblParaValAfter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Public WithEvents SldGouSei As System.Windows.Forms.TrackBar
    Friend WithEvents TBar As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TbExit As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TbEEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents TbStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
