Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPort
#Region "Windows フォーム デザイナー生成コード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームは、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents CmdDataInstall As System.Windows.Forms.Button
	Public WithEvents CmbPort As System.Windows.Forms.ComboBox
	Public WithEvents LblComMsg As System.Windows.Forms.Label
	Public WithEvents LblDrv As System.Windows.Forms.Label
	Public WithEvents FramPort As System.Windows.Forms.GroupBox
	Public WithEvents Opt232 As System.Windows.Forms.RadioButton
	Public WithEvents OptNoDrv As System.Windows.Forms.RadioButton
	Public WithEvents OptDrv As System.Windows.Forms.RadioButton
	Public WithEvents Lbl232Msg As System.Windows.Forms.Label
	Public WithEvents LblNoDrvMsg As System.Windows.Forms.Label
	Public WithEvents LblDrvMsg As System.Windows.Forms.Label
	Public WithEvents FrmDrv As System.Windows.Forms.GroupBox
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
Me.components = New System.ComponentModel.Container()
Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPort))
Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
Me.CmdDataInstall = New System.Windows.Forms.Button
Me.CmbPort = New System.Windows.Forms.ComboBox
Me.Opt232 = New System.Windows.Forms.RadioButton
Me.OptNoDrv = New System.Windows.Forms.RadioButton
Me.OptDrv = New System.Windows.Forms.RadioButton
Me.CmdOk = New System.Windows.Forms.Button
Me.CmdCancel = New System.Windows.Forms.Button
Me.FramPort = New System.Windows.Forms.GroupBox
Me.LblComMsg = New System.Windows.Forms.Label
Me.LblDrv = New System.Windows.Forms.Label
Me.FrmDrv = New System.Windows.Forms.GroupBox
Me.Lbl232Msg = New System.Windows.Forms.Label
Me.LblNoDrvMsg = New System.Windows.Forms.Label
Me.LblDrvMsg = New System.Windows.Forms.Label
Me.ChkSeriesAutoSet = New System.Windows.Forms.CheckBox
Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
Me.FramPort.SuspendLayout()
Me.FrmDrv.SuspendLayout()
Me.SuspendLayout()
'
'CmdDataInstall
'
resources.ApplyResources(Me.CmdDataInstall, "CmdDataInstall")
Me.CmdDataInstall.Name = "CmdDataInstall"
Me.HelpProvider1.SetShowHelp(Me.CmdDataInstall, CType(resources.GetObject("CmdDataInstall.ShowHelp"), Boolean))
Me.ToolTip1.SetToolTip(Me.CmdDataInstall, resources.GetString("CmdDataInstall.ToolTip"))
Me.CmdDataInstall.UseVisualStyleBackColor = False
'
'CmbPort
'
Me.CmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
resources.ApplyResources(Me.CmbPort, "CmbPort")
Me.CmbPort.Name = "CmbPort"
Me.HelpProvider1.SetShowHelp(Me.CmbPort, CType(resources.GetObject("CmbPort.ShowHelp"), Boolean))
Me.ToolTip1.SetToolTip(Me.CmbPort, resources.GetString("CmbPort.ToolTip"))
'
'Opt232
'
resources.ApplyResources(Me.Opt232, "Opt232")
Me.Opt232.Checked = True
Me.Opt232.Name = "Opt232"
Me.HelpProvider1.SetShowHelp(Me.Opt232, CType(resources.GetObject("Opt232.ShowHelp"), Boolean))
Me.Opt232.TabStop = True
Me.ToolTip1.SetToolTip(Me.Opt232, resources.GetString("Opt232.ToolTip"))
Me.Opt232.UseVisualStyleBackColor = False
'
'OptNoDrv
'
resources.ApplyResources(Me.OptNoDrv, "OptNoDrv")
Me.OptNoDrv.Name = "OptNoDrv"
Me.HelpProvider1.SetShowHelp(Me.OptNoDrv, CType(resources.GetObject("OptNoDrv.ShowHelp"), Boolean))
Me.OptNoDrv.TabStop = True
Me.ToolTip1.SetToolTip(Me.OptNoDrv, resources.GetString("OptNoDrv.ToolTip"))
Me.OptNoDrv.UseVisualStyleBackColor = False
'
'OptDrv
'
resources.ApplyResources(Me.OptDrv, "OptDrv")
Me.OptDrv.Name = "OptDrv"
Me.HelpProvider1.SetShowHelp(Me.OptDrv, CType(resources.GetObject("OptDrv.ShowHelp"), Boolean))
Me.OptDrv.TabStop = True
Me.ToolTip1.SetToolTip(Me.OptDrv, resources.GetString("OptDrv.ToolTip"))
Me.OptDrv.UseVisualStyleBackColor = False
'
'CmdOk
'
resources.ApplyResources(Me.CmdOk, "CmdOk")
Me.CmdOk.Name = "CmdOk"
Me.HelpProvider1.SetShowHelp(Me.CmdOk, CType(resources.GetObject("CmdOk.ShowHelp"), Boolean))
Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
Me.CmdOk.UseVisualStyleBackColor = False
'
'CmdCancel
'
Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
resources.ApplyResources(Me.CmdCancel, "CmdCancel")
Me.CmdCancel.Name = "CmdCancel"
Me.HelpProvider1.SetShowHelp(Me.CmdCancel, CType(resources.GetObject("CmdCancel.ShowHelp"), Boolean))
Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
Me.CmdCancel.UseVisualStyleBackColor = False
'
'FramPort
'
Me.FramPort.Controls.Add(Me.CmbPort)
Me.FramPort.Controls.Add(Me.LblComMsg)
Me.FramPort.Controls.Add(Me.LblDrv)
resources.ApplyResources(Me.FramPort, "FramPort")
Me.FramPort.Name = "FramPort"
Me.HelpProvider1.SetShowHelp(Me.FramPort, CType(resources.GetObject("FramPort.ShowHelp"), Boolean))
Me.FramPort.TabStop = False
'
'LblComMsg
'
resources.ApplyResources(Me.LblComMsg, "LblComMsg")
Me.LblComMsg.Name = "LblComMsg"
Me.HelpProvider1.SetShowHelp(Me.LblComMsg, CType(resources.GetObject("LblComMsg.ShowHelp"), Boolean))
'
'LblDrv
'
resources.ApplyResources(Me.LblDrv, "LblDrv")
Me.LblDrv.Name = "LblDrv"
Me.HelpProvider1.SetShowHelp(Me.LblDrv, CType(resources.GetObject("LblDrv.ShowHelp"), Boolean))
'
'FrmDrv
'
Me.FrmDrv.Controls.Add(Me.Opt232)
Me.FrmDrv.Controls.Add(Me.OptNoDrv)
Me.FrmDrv.Controls.Add(Me.Lbl232Msg)
Me.FrmDrv.Controls.Add(Me.LblNoDrvMsg)
Me.FrmDrv.Controls.Add(Me.LblDrvMsg)
Me.FrmDrv.Controls.Add(Me.OptDrv)
resources.ApplyResources(Me.FrmDrv, "FrmDrv")
Me.FrmDrv.Name = "FrmDrv"
Me.HelpProvider1.SetShowHelp(Me.FrmDrv, CType(resources.GetObject("FrmDrv.ShowHelp"), Boolean))
Me.FrmDrv.TabStop = False
'
'Lbl232Msg
'
resources.ApplyResources(Me.Lbl232Msg, "Lbl232Msg")
Me.Lbl232Msg.Name = "Lbl232Msg"
Me.HelpProvider1.SetShowHelp(Me.Lbl232Msg, CType(resources.GetObject("Lbl232Msg.ShowHelp"), Boolean))
'
'LblNoDrvMsg
'
resources.ApplyResources(Me.LblNoDrvMsg, "LblNoDrvMsg")
Me.LblNoDrvMsg.Name = "LblNoDrvMsg"
Me.HelpProvider1.SetShowHelp(Me.LblNoDrvMsg, CType(resources.GetObject("LblNoDrvMsg.ShowHelp"), Boolean))
'
'LblDrvMsg
'
resources.ApplyResources(Me.LblDrvMsg, "LblDrvMsg")
Me.LblDrvMsg.Name = "LblDrvMsg"
Me.HelpProvider1.SetShowHelp(Me.LblDrvMsg, CType(resources.GetObject("LblDrvMsg.ShowHelp"), Boolean))
'
'ChkSeriesAutoSet
'
resources.ApplyResources(Me.ChkSeriesAutoSet, "ChkSeriesAutoSet")
Me.ChkSeriesAutoSet.Name = "ChkSeriesAutoSet"
Me.HelpProvider1.SetShowHelp(Me.ChkSeriesAutoSet, CType(resources.GetObject("ChkSeriesAutoSet.ShowHelp"), Boolean))
Me.ChkSeriesAutoSet.UseVisualStyleBackColor = True
'
'FrmPort
'
Me.AcceptButton = Me.CmdOk
Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
Me.CancelButton = Me.CmdCancel
resources.ApplyResources(Me, "$this")
Me.Controls.Add(Me.ChkSeriesAutoSet)
Me.Controls.Add(Me.CmdDataInstall)
Me.Controls.Add(Me.FramPort)
Me.Controls.Add(Me.FrmDrv)
Me.Controls.Add(Me.CmdOk)
Me.Controls.Add(Me.CmdCancel)
Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
Me.KeyPreview = True
Me.MaximizeBox = False
Me.MinimizeBox = False
Me.Name = "FrmPort"
Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
Me.FramPort.ResumeLayout(False)
Me.FrmDrv.ResumeLayout(False)
Me.FrmDrv.PerformLayout()
Me.ResumeLayout(False)
Me.PerformLayout()

End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ChkSeriesAutoSet As System.Windows.Forms.CheckBox
#End Region 
End Class
End Namespace
