Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSokuTei
#Region "Windows フォーム デザイナで生成されたコード "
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
    Public WithEvents TimDatPol As System.Windows.Forms.Timer
    Public WithEvents TimRcvPol As System.Windows.Forms.Timer
	Public WithEvents CmdCyuuShi As System.Windows.Forms.Button
    Public WithEvents ChkFce As System.Windows.Forms.CheckBox
    Public WithEvents TxtAmp As System.Windows.Forms.TextBox
    Public WithEvents TxtOff As System.Windows.Forms.TextBox
	Public WithEvents _Lbl1_7 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_1 As System.Windows.Forms.Label
	Public WithEvents _Lbl1_0 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_4 As System.Windows.Forms.Label
	Public WithEvents _Lbl1_5 As System.Windows.Forms.Label
    Public WithEvents _Lbl1_6 As System.Windows.Forms.Label
	Public WithEvents FramZyouKen As System.Windows.Forms.GroupBox
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdZiKkou As System.Windows.Forms.Button
	Public WithEvents TxtMsg As System.Windows.Forms.TextBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents _Frame1_0 As System.Windows.Forms.GroupBox
    Public WithEvents _LblMsg_0 As System.Windows.Forms.Label
    Public WithEvents _LblMsg_1 As System.Windows.Forms.Label
    Public WithEvents LblResult As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSokuTei))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCyuuShi = New System.Windows.Forms.Button()
        Me.ChkFce = New System.Windows.Forms.CheckBox()
        Me.TxtAmp = New System.Windows.Forms.TextBox()
        Me.TxtOff = New System.Windows.Forms.TextBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdZiKkou = New System.Windows.Forms.Button()
        Me._Frame1_0 = New System.Windows.Forms.GroupBox()
        Me.TxtMsg = New System.Windows.Forms.TextBox()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me._LblMsg_0 = New System.Windows.Forms.Label()
        Me._LblMsg_1 = New System.Windows.Forms.Label()
        Me.TxtSmp = New System.Windows.Forms.NumericUpDown()
        Me.TxtTrq = New System.Windows.Forms.TextBox()
        Me.ChkAuto = New System.Windows.Forms.CheckBox()
        Me.CmdOn = New System.Windows.Forms.Button()
        Me.FramZyouKen = New System.Windows.Forms.GroupBox()
        Me._Lbl1_8 = New System.Windows.Forms.Label()
        Me._Lbl1_0 = New System.Windows.Forms.Label()
        Me._Lbl1_5 = New System.Windows.Forms.Label()
        Me._Lbl1_1 = New System.Windows.Forms.Label()
        Me._Lbl1_6 = New System.Windows.Forms.Label()
        Me._Lbl1_4 = New System.Windows.Forms.Label()
        Me._Lbl1_9 = New System.Windows.Forms.Label()
        Me._Lbl1_7 = New System.Windows.Forms.Label()
        Me.LblResult = New System.Windows.Forms.Label()
        Me.PbrTenSou = New System.Windows.Forms.ProgressBar()
        Me.TimDatPol = New System.Windows.Forms.Timer(Me.components)
        Me.TimRcvPol = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TimHstMnt = New System.Windows.Forms.Timer(Me.components)
        Me._Frame1_0.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TxtSmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FramZyouKen.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdCyuuShi
        '
        resources.ApplyResources(Me.CmdCyuuShi, "CmdCyuuShi")
        Me.CmdCyuuShi.Name = "CmdCyuuShi"
        Me.HelpProvider1.SetShowHelp(Me.CmdCyuuShi, CType(resources.GetObject("CmdCyuuShi.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdCyuuShi, resources.GetString("CmdCyuuShi.ToolTip"))
        Me.CmdCyuuShi.UseVisualStyleBackColor = False
        '
        'ChkFce
        '
        resources.ApplyResources(Me.ChkFce, "ChkFce")
        Me.ChkFce.Name = "ChkFce"
        Me.HelpProvider1.SetShowHelp(Me.ChkFce, CType(resources.GetObject("ChkFce.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkFce, resources.GetString("ChkFce.ToolTip"))
        Me.ChkFce.UseVisualStyleBackColor = False
        '
        'TxtAmp
        '
        Me.TxtAmp.AcceptsReturn = True
        Me.TxtAmp.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtAmp, "TxtAmp")
        Me.TxtAmp.Name = "TxtAmp"
        Me.HelpProvider1.SetShowHelp(Me.TxtAmp, CType(resources.GetObject("TxtAmp.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TxtAmp, resources.GetString("TxtAmp.ToolTip"))
        '
        'TxtOff
        '
        Me.TxtOff.AcceptsReturn = True
        Me.TxtOff.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtOff, "TxtOff")
        Me.TxtOff.Name = "TxtOff"
        Me.HelpProvider1.SetShowHelp(Me.TxtOff, CType(resources.GetObject("TxtOff.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TxtOff, resources.GetString("TxtOff.ToolTip"))
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.HelpProvider1.SetShowHelp(Me.CmdCancel, CType(resources.GetObject("CmdCancel.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdZiKkou
        '
        resources.ApplyResources(Me.CmdZiKkou, "CmdZiKkou")
        Me.CmdZiKkou.Name = "CmdZiKkou"
        Me.HelpProvider1.SetShowHelp(Me.CmdZiKkou, CType(resources.GetObject("CmdZiKkou.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdZiKkou, resources.GetString("CmdZiKkou.ToolTip"))
        Me.CmdZiKkou.UseVisualStyleBackColor = False
        '
        '_Frame1_0
        '
        Me._Frame1_0.Controls.Add(Me.TxtMsg)
        Me._Frame1_0.Controls.Add(Me.Image1)
        resources.ApplyResources(Me._Frame1_0, "_Frame1_0")
        Me._Frame1_0.Name = "_Frame1_0"
        Me.HelpProvider1.SetShowHelp(Me._Frame1_0, CType(resources.GetObject("_Frame1_0.ShowHelp"), Boolean))
        Me._Frame1_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._Frame1_0, resources.GetString("_Frame1_0.ToolTip"))
        '
        'TxtMsg
        '
        Me.TxtMsg.AcceptsReturn = True
        Me.TxtMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtMsg.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtMsg, "TxtMsg")
        Me.TxtMsg.Name = "TxtMsg"
        Me.TxtMsg.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.TxtMsg, CType(resources.GetObject("TxtMsg.ShowHelp"), Boolean))
        Me.TxtMsg.TabStop = False
        Me.ToolTip1.SetToolTip(Me.TxtMsg, resources.GetString("TxtMsg.ToolTip"))
        '
        'Image1
        '
        Me.Image1.Image = Global.My.Resources.Resources.Caution
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.HelpProvider1.SetShowHelp(Me.Image1, CType(resources.GetObject("Image1.ShowHelp"), Boolean))
        Me.Image1.TabStop = False
        '
        '_LblMsg_0
        '
        resources.ApplyResources(Me._LblMsg_0, "_LblMsg_0")
        Me._LblMsg_0.Name = "_LblMsg_0"
        Me.HelpProvider1.SetShowHelp(Me._LblMsg_0, CType(resources.GetObject("_LblMsg_0.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._LblMsg_0, resources.GetString("_LblMsg_0.ToolTip"))
        '
        '_LblMsg_1
        '
        resources.ApplyResources(Me._LblMsg_1, "_LblMsg_1")
        Me._LblMsg_1.Name = "_LblMsg_1"
        Me.HelpProvider1.SetShowHelp(Me._LblMsg_1, CType(resources.GetObject("_LblMsg_1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me._LblMsg_1, resources.GetString("_LblMsg_1.ToolTip"))
        '
        'TxtSmp
        '
        Me.TxtSmp.InterceptArrowKeys = False
        resources.ApplyResources(Me.TxtSmp, "TxtSmp")
        Me.TxtSmp.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.TxtSmp.Name = "TxtSmp"
        Me.HelpProvider1.SetShowHelp(Me.TxtSmp, CType(resources.GetObject("TxtSmp.ShowHelp"), Boolean))
        Me.TxtSmp.Tag = "0"
        Me.ToolTip1.SetToolTip(Me.TxtSmp, resources.GetString("TxtSmp.ToolTip"))
        '
        'TxtTrq
        '
        Me.TxtTrq.AcceptsReturn = True
        Me.TxtTrq.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtTrq, "TxtTrq")
        Me.TxtTrq.Name = "TxtTrq"
        Me.HelpProvider1.SetShowHelp(Me.TxtTrq, CType(resources.GetObject("TxtTrq.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TxtTrq, resources.GetString("TxtTrq.ToolTip"))
        '
        'ChkAuto
        '
        resources.ApplyResources(Me.ChkAuto, "ChkAuto")
        Me.ChkAuto.Name = "ChkAuto"
        Me.HelpProvider1.SetShowHelp(Me.ChkAuto, CType(resources.GetObject("ChkAuto.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.ChkAuto, resources.GetString("ChkAuto.ToolTip"))
        Me.ChkAuto.UseVisualStyleBackColor = False
        '
        'CmdOn
        '
        resources.ApplyResources(Me.CmdOn, "CmdOn")
        Me.CmdOn.Name = "CmdOn"
        Me.HelpProvider1.SetShowHelp(Me.CmdOn, CType(resources.GetObject("CmdOn.ShowHelp"), Boolean))
        Me.CmdOn.Tag = "False"
        Me.ToolTip1.SetToolTip(Me.CmdOn, resources.GetString("CmdOn.ToolTip"))
        Me.CmdOn.UseVisualStyleBackColor = False
        '
        'FramZyouKen
        '
        Me.FramZyouKen.Controls.Add(Me.TxtTrq)
        Me.FramZyouKen.Controls.Add(Me.TxtAmp)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_8)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_0)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_5)
        Me.FramZyouKen.Controls.Add(Me.TxtOff)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_1)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_6)
        Me.FramZyouKen.Controls.Add(Me.TxtSmp)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_4)
        Me.FramZyouKen.Controls.Add(Me.ChkAuto)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_9)
        Me.FramZyouKen.Controls.Add(Me.ChkFce)
        Me.FramZyouKen.Controls.Add(Me._Lbl1_7)
        resources.ApplyResources(Me.FramZyouKen, "FramZyouKen")
        Me.FramZyouKen.Name = "FramZyouKen"
        Me.HelpProvider1.SetShowHelp(Me.FramZyouKen, CType(resources.GetObject("FramZyouKen.ShowHelp"), Boolean))
        Me.FramZyouKen.TabStop = False
        '
        '_Lbl1_8
        '
        Me._Lbl1_8.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_8, "_Lbl1_8")
        Me._Lbl1_8.Name = "_Lbl1_8"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_8, CType(resources.GetObject("_Lbl1_8.ShowHelp"), Boolean))
        '
        '_Lbl1_0
        '
        Me._Lbl1_0.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_0, "_Lbl1_0")
        Me._Lbl1_0.Name = "_Lbl1_0"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_0, CType(resources.GetObject("_Lbl1_0.ShowHelp"), Boolean))
        '
        '_Lbl1_5
        '
        Me._Lbl1_5.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_5, "_Lbl1_5")
        Me._Lbl1_5.Name = "_Lbl1_5"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_5, CType(resources.GetObject("_Lbl1_5.ShowHelp"), Boolean))
        '
        '_Lbl1_1
        '
        Me._Lbl1_1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_1, "_Lbl1_1")
        Me._Lbl1_1.Name = "_Lbl1_1"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_1, CType(resources.GetObject("_Lbl1_1.ShowHelp"), Boolean))
        '
        '_Lbl1_6
        '
        Me._Lbl1_6.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_6, "_Lbl1_6")
        Me._Lbl1_6.Name = "_Lbl1_6"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_6, CType(resources.GetObject("_Lbl1_6.ShowHelp"), Boolean))
        '
        '_Lbl1_4
        '
        Me._Lbl1_4.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_4, "_Lbl1_4")
        Me._Lbl1_4.Name = "_Lbl1_4"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_4, CType(resources.GetObject("_Lbl1_4.ShowHelp"), Boolean))
        '
        '_Lbl1_9
        '
        Me._Lbl1_9.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_9, "_Lbl1_9")
        Me._Lbl1_9.Name = "_Lbl1_9"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_9, CType(resources.GetObject("_Lbl1_9.ShowHelp"), Boolean))
        '
        '_Lbl1_7
        '
        Me._Lbl1_7.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_7, "_Lbl1_7")
        Me._Lbl1_7.Name = "_Lbl1_7"
        Me.HelpProvider1.SetShowHelp(Me._Lbl1_7, CType(resources.GetObject("_Lbl1_7.ShowHelp"), Boolean))
        '
        'LblResult
        '
        Me.LblResult.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblResult, "LblResult")
        Me.LblResult.Name = "LblResult"
        Me.HelpProvider1.SetShowHelp(Me.LblResult, CType(resources.GetObject("LblResult.ShowHelp"), Boolean))
        '
        'PbrTenSou
        '
        resources.ApplyResources(Me.PbrTenSou, "PbrTenSou")
        Me.PbrTenSou.Maximum = 1030
        Me.PbrTenSou.Name = "PbrTenSou"
        Me.HelpProvider1.SetShowHelp(Me.PbrTenSou, CType(resources.GetObject("PbrTenSou.ShowHelp"), Boolean))
        '
        'TimDatPol
        '
        Me.TimDatPol.Interval = 25
        '
        'TimRcvPol
        '
        Me.TimRcvPol.Interval = 25
        '
        'TimHstMnt
        '
        Me.TimHstMnt.Interval = 25
        '
        'FrmSokuTei
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.PbrTenSou)
        Me.Controls.Add(Me.FramZyouKen)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdCyuuShi)
        Me.Controls.Add(Me.CmdZiKkou)
        Me.Controls.Add(Me.CmdOn)
        Me.Controls.Add(Me._Frame1_0)
        Me.Controls.Add(Me.LblResult)
        Me.Controls.Add(Me._LblMsg_1)
        Me.Controls.Add(Me._LblMsg_0)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSokuTei"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me._Frame1_0.ResumeLayout(False)
        Me._Frame1_0.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TxtSmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FramZyouKen.ResumeLayout(False)
        Me.FramZyouKen.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TxtSmp As System.Windows.Forms.NumericUpDown
    Public WithEvents PbrTenSou As System.Windows.Forms.ProgressBar
    Public WithEvents TxtTrq As System.Windows.Forms.TextBox
    Public WithEvents _Lbl1_8 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents ChkAuto As System.Windows.Forms.CheckBox
    Public WithEvents _Lbl1_9 As System.Windows.Forms.Label
    Public WithEvents CmdOn As System.Windows.Forms.Button
    Public WithEvents TimHstMnt As System.Windows.Forms.Timer
#End Region
End Class
End Namespace
