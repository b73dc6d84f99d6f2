Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmParaPrn
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmParaPrn))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.CmdOk = New System.Windows.Forms.Button()
		Me.ChkPara32 = New System.Windows.Forms.CheckBox()
		Me.ChkPara16 = New System.Windows.Forms.CheckBox()
		Me.SuspendLayout()
		'
		'CmdCancel
		'
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.Name = "CmdCancel"
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'CmdOk
		'
		Me.CmdOk.CausesValidation = False
		resources.ApplyResources(Me.CmdOk, "CmdOk")
		Me.CmdOk.Name = "CmdOk"
		Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'ChkPara32
		'
		resources.ApplyResources(Me.ChkPara32, "ChkPara32")
		Me.ChkPara32.Checked = True
		Me.ChkPara32.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ChkPara32.Name = "ChkPara32"
		Me.ToolTip1.SetToolTip(Me.ChkPara32, resources.GetString("ChkPara32.ToolTip"))
		Me.ChkPara32.UseVisualStyleBackColor = False
		'
		'ChkPara16
		'
		resources.ApplyResources(Me.ChkPara16, "ChkPara16")
		Me.ChkPara16.Checked = True
		Me.ChkPara16.CheckState = System.Windows.Forms.CheckState.Checked
		Me.ChkPara16.Name = "ChkPara16"
		Me.ToolTip1.SetToolTip(Me.ChkPara16, resources.GetString("ChkPara16.ToolTip"))
		Me.ChkPara16.UseVisualStyleBackColor = False
		'
		'FrmParaPrn
		'
		Me.AcceptButton = Me.CmdOk
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdCancel
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.ChkPara16)
		Me.Controls.Add(Me.ChkPara32)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmParaPrn"
		Me.ResumeLayout(False)
		Me.PerformLayout()

End Sub
	Public WithEvents ChkPara32 As System.Windows.Forms.CheckBox
	Public WithEvents ChkPara16 As System.Windows.Forms.CheckBox
#End Region 
End Class
End Namespace
