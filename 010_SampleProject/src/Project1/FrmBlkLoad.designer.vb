Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBlkLoad
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents OptDrv As System.Windows.Forms.RadioButton
	Public WithEvents OptFil As System.Windows.Forms.RadioButton
	Public WithEvents OptDefault As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlkLoad))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmdCancel = New System.Windows.Forms.Button
		Me.CmdOk = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.OptDrv = New System.Windows.Forms.RadioButton
		Me.OptFil = New System.Windows.Forms.RadioButton
		Me.OptDefault = New System.Windows.Forms.RadioButton
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'CmdCancel
		'
		Me.CmdCancel.AccessibleDescription = Nothing
		Me.CmdCancel.AccessibleName = Nothing
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.BackgroundImage = Nothing
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.Font = Nothing
		Me.CmdCancel.Name = "CmdCancel"
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'CmdOk
		'
		Me.CmdOk.AccessibleDescription = Nothing
		Me.CmdOk.AccessibleName = Nothing
		resources.ApplyResources(Me.CmdOk, "CmdOk")
		Me.CmdOk.BackgroundImage = Nothing
		Me.CmdOk.Font = Nothing
		Me.CmdOk.Name = "CmdOk"
		Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.AccessibleDescription = Nothing
		Me.Frame1.AccessibleName = Nothing
		resources.ApplyResources(Me.Frame1, "Frame1")
		Me.Frame1.BackgroundImage = Nothing
		Me.Frame1.Controls.Add(Me.OptDrv)
		Me.Frame1.Controls.Add(Me.OptFil)
		Me.Frame1.Controls.Add(Me.OptDefault)
		Me.Frame1.Font = Nothing
		Me.Frame1.Name = "Frame1"
		Me.Frame1.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame1, resources.GetString("Frame1.ToolTip"))
		'
		'OptDrv
		'
		Me.OptDrv.AccessibleDescription = Nothing
		Me.OptDrv.AccessibleName = Nothing
		resources.ApplyResources(Me.OptDrv, "OptDrv")
		Me.OptDrv.BackgroundImage = Nothing
		Me.OptDrv.Checked = True
		Me.OptDrv.Font = Nothing
		Me.OptDrv.Name = "OptDrv"
		Me.OptDrv.TabStop = True
		Me.ToolTip1.SetToolTip(Me.OptDrv, resources.GetString("OptDrv.ToolTip"))
		Me.OptDrv.UseVisualStyleBackColor = False
		'
		'OptFil
		'
		Me.OptFil.AccessibleDescription = Nothing
		Me.OptFil.AccessibleName = Nothing
		resources.ApplyResources(Me.OptFil, "OptFil")
		Me.OptFil.BackgroundImage = Nothing
		Me.OptFil.Font = Nothing
		Me.OptFil.Name = "OptFil"
		Me.OptFil.TabStop = True
		Me.ToolTip1.SetToolTip(Me.OptFil, resources.GetString("OptFil.ToolTip"))
		Me.OptFil.UseVisualStyleBackColor = False
		'
		'OptDefault
		'
		Me.OptDefault.AccessibleDescription = Nothing
		Me.OptDefault.AccessibleName = Nothing
		resources.ApplyResources(Me.OptDefault, "OptDefault")
		Me.OptDefault.BackgroundImage = Nothing
		Me.OptDefault.Font = Nothing
		Me.OptDefault.Name = "OptDefault"
		Me.OptDefault.TabStop = True
		Me.ToolTip1.SetToolTip(Me.OptDefault, resources.GetString("OptDefault.ToolTip"))
		Me.OptDefault.UseVisualStyleBackColor = False
		'
		'FrmBlkLoad
		'
		Me.AcceptButton = Me.CmdOk
		Me.AccessibleDescription = Nothing
		Me.AccessibleName = Nothing
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.BackgroundImage = Nothing
		Me.CancelButton = Me.CmdCancel
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = Nothing
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmBlkLoad"
		Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
