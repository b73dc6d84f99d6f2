Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmHanTei
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(Disposing As Boolean)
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents LblPort As System.Windows.Forms.Label
#End Region
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmHanTei))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.LblPort = New System.Windows.Forms.Label()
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
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
		'
		'LblPort
		'
		resources.ApplyResources(Me.LblPort, "LblPort")
		Me.LblPort.Name = "LblPort"
		Me.ToolTip1.SetToolTip(Me.LblPort, resources.GetString("LblPort.ToolTip"))
		'
		'FrmHanTei
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdCancel
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.LblPort)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmHanTei"
		Me.ResumeLayout(False)

	End Sub
End Class
End Namespace
