Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmWavSav
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'この呼び出しは、Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ChkVer2 As System.Windows.Forms.CheckBox
	Public WithEvents _OptSaveMode_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptSaveMode_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptSaveMode_0 As System.Windows.Forms.RadioButton
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWavSav))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ChkVer2 = New System.Windows.Forms.CheckBox()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._OptSaveMode_2 = New System.Windows.Forms.RadioButton()
		Me._OptSaveMode_1 = New System.Windows.Forms.RadioButton()
		Me._OptSaveMode_0 = New System.Windows.Forms.RadioButton()
		Me.CmdOk = New System.Windows.Forms.Button()
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'ChkVer2
		'
		resources.ApplyResources(Me.ChkVer2, "ChkVer2")
		Me.ChkVer2.Name = "ChkVer2"
		Me.ToolTip1.SetToolTip(Me.ChkVer2, resources.GetString("ChkVer2.ToolTip"))
		Me.ChkVer2.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me._OptSaveMode_2)
		Me.Frame1.Controls.Add(Me._OptSaveMode_1)
		Me.Frame1.Controls.Add(Me._OptSaveMode_0)
		resources.ApplyResources(Me.Frame1, "Frame1")
		Me.Frame1.Name = "Frame1"
		Me.Frame1.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame1, resources.GetString("Frame1.ToolTip"))
		'
		'_OptSaveMode_2
		'
		resources.ApplyResources(Me._OptSaveMode_2, "_OptSaveMode_2")
		Me._OptSaveMode_2.Checked = True
		Me._OptSaveMode_2.Name = "_OptSaveMode_2"
		Me._OptSaveMode_2.TabStop = True
		Me.ToolTip1.SetToolTip(Me._OptSaveMode_2, resources.GetString("_OptSaveMode_2.ToolTip"))
		Me._OptSaveMode_2.UseVisualStyleBackColor = False
		'
		'_OptSaveMode_1
		'
		resources.ApplyResources(Me._OptSaveMode_1, "_OptSaveMode_1")
		Me._OptSaveMode_1.Name = "_OptSaveMode_1"
		Me.ToolTip1.SetToolTip(Me._OptSaveMode_1, resources.GetString("_OptSaveMode_1.ToolTip"))
		Me._OptSaveMode_1.UseVisualStyleBackColor = False
		'
		'_OptSaveMode_0
		'
		resources.ApplyResources(Me._OptSaveMode_0, "_OptSaveMode_0")
		Me._OptSaveMode_0.Name = "_OptSaveMode_0"
		Me.ToolTip1.SetToolTip(Me._OptSaveMode_0, resources.GetString("_OptSaveMode_0.ToolTip"))
		Me._OptSaveMode_0.UseVisualStyleBackColor = False
		'
		'CmdOk
		'
		resources.ApplyResources(Me.CmdOk, "CmdOk")
		Me.CmdOk.Name = "CmdOk"
		Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'CmdCancel
		'
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.Name = "CmdCancel"
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'FrmWavSav
		'
		Me.AcceptButton = Me.CmdOk
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdCancel
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.ChkVer2)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmWavSav"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
