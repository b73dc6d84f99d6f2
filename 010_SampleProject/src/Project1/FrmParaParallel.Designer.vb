Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmParaParallel
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォームデザイナで必要です。
		InitializeComponent()
	End Sub
	'Form は、コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents rdbFile As System.Windows.Forms.RadioButton
    Friend WithEvents rdbAmpl As System.Windows.Forms.RadioButton
    Friend WithEvents grbRead As System.Windows.Forms.GroupBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmParaParallel))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.rdbAmpl = New System.Windows.Forms.RadioButton()
        Me.rdbFile = New System.Windows.Forms.RadioButton()
        Me.lblExplanation = New System.Windows.Forms.Label()
        Me.grbRead = New System.Windows.Forms.GroupBox()
        Me.grbRead.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdOk
        '
        Me.CmdOk.CausesValidation = False
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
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
        'rdbAmpl
        '
        resources.ApplyResources(Me.rdbAmpl, "rdbAmpl")
        Me.rdbAmpl.Name = "rdbAmpl"
        Me.rdbAmpl.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdbAmpl, resources.GetString("rdbAmpl.ToolTip"))
        Me.rdbAmpl.UseVisualStyleBackColor = True
        '
        'rdbFile
        '
        resources.ApplyResources(Me.rdbFile, "rdbFile")
        Me.rdbFile.Name = "rdbFile"
        Me.rdbFile.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdbFile, resources.GetString("rdbFile.ToolTip"))
        Me.rdbFile.UseVisualStyleBackColor = True
        '
        'lblExplanation
        '
        resources.ApplyResources(Me.lblExplanation, "lblExplanation")
        Me.lblExplanation.Name = "lblExplanation"
        '
        'grbRead
        '
        Me.grbRead.Controls.Add(Me.rdbAmpl)
        Me.grbRead.Controls.Add(Me.rdbFile)
        resources.ApplyResources(Me.grbRead, "grbRead")
        Me.grbRead.Name = "grbRead"
        Me.grbRead.TabStop = False
        '
        'FrmParaParallel
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblExplanation)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.grbRead)
        Me.Controls.Add(Me.CmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmParaParallel"
        Me.grbRead.ResumeLayout(False)
        Me.grbRead.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
