Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPopPrn
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'フォーム デザイナをサポートするために必要です。
		InitializeComponent()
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
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents ChkPop32 As System.Windows.Forms.CheckBox
	Public WithEvents _OptStep_2 As System.Windows.Forms.RadioButton
	Public WithEvents _OptStep_1 As System.Windows.Forms.RadioButton
	Public WithEvents _OptStep_0 As System.Windows.Forms.RadioButton
	Public WithEvents TxtNoTo As System.Windows.Forms.TextBox
	Public WithEvents TxtNoFrom As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents FraRange As System.Windows.Forms.GroupBox
	Public WithEvents ChkStep As System.Windows.Forms.CheckBox
	Public WithEvents ChkPop16 As System.Windows.Forms.CheckBox
	Public WithEvents OptStep As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPopPrn))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.ChkPop32 = New System.Windows.Forms.CheckBox
        Me.FraRange = New System.Windows.Forms.GroupBox
        Me._OptStep_2 = New System.Windows.Forms.RadioButton
        Me._OptStep_1 = New System.Windows.Forms.RadioButton
        Me._OptStep_0 = New System.Windows.Forms.RadioButton
        Me.TxtNoTo = New System.Windows.Forms.TextBox
        Me.TxtNoFrom = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.ChkStep = New System.Windows.Forms.CheckBox
        Me.ChkPop16 = New System.Windows.Forms.CheckBox
        Me.OptStep = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.FraRange.SuspendLayout()
        CType(Me.OptStep, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdOk
        '
        Me.CmdOk.CausesValidation = False
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.None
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
        'ChkPop32
        '
        resources.ApplyResources(Me.ChkPop32, "ChkPop32")
        Me.ChkPop32.Checked = True
        Me.ChkPop32.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPop32.Name = "ChkPop32"
        Me.ToolTip1.SetToolTip(Me.ChkPop32, resources.GetString("ChkPop32.ToolTip"))
        Me.ChkPop32.UseVisualStyleBackColor = False
        '
        'FraRange
        '
        Me.FraRange.Controls.Add(Me._OptStep_2)
        Me.FraRange.Controls.Add(Me._OptStep_1)
        Me.FraRange.Controls.Add(Me._OptStep_0)
        Me.FraRange.Controls.Add(Me.TxtNoTo)
        Me.FraRange.Controls.Add(Me.TxtNoFrom)
        Me.FraRange.Controls.Add(Me.Label1)
        resources.ApplyResources(Me.FraRange, "FraRange")
        Me.FraRange.Name = "FraRange"
        Me.FraRange.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FraRange, resources.GetString("FraRange.ToolTip"))
        '
        '_OptStep_2
        '
        resources.ApplyResources(Me._OptStep_2, "_OptStep_2")
        Me.OptStep.SetIndex(Me._OptStep_2, CType(2, Short))
        Me._OptStep_2.Name = "_OptStep_2"
        Me._OptStep_2.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptStep_2, resources.GetString("_OptStep_2.ToolTip"))
        Me._OptStep_2.UseVisualStyleBackColor = False
        '
        '_OptStep_1
        '
        resources.ApplyResources(Me._OptStep_1, "_OptStep_1")
        Me.OptStep.SetIndex(Me._OptStep_1, CType(1, Short))
        Me._OptStep_1.Name = "_OptStep_1"
        Me._OptStep_1.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptStep_1, resources.GetString("_OptStep_1.ToolTip"))
        Me._OptStep_1.UseVisualStyleBackColor = False
        '
        '_OptStep_0
        '
        resources.ApplyResources(Me._OptStep_0, "_OptStep_0")
        Me._OptStep_0.Checked = True
        Me.OptStep.SetIndex(Me._OptStep_0, CType(0, Short))
        Me._OptStep_0.Name = "_OptStep_0"
        Me._OptStep_0.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptStep_0, resources.GetString("_OptStep_0.ToolTip"))
        Me._OptStep_0.UseVisualStyleBackColor = False
        '
        'TxtNoTo
        '
        Me.TxtNoTo.AcceptsReturn = True
        Me.TxtNoTo.CausesValidation = False
        Me.TxtNoTo.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtNoTo, "TxtNoTo")
        Me.TxtNoTo.Name = "TxtNoTo"
        Me.ToolTip1.SetToolTip(Me.TxtNoTo, resources.GetString("TxtNoTo.ToolTip"))
        '
        'TxtNoFrom
        '
        Me.TxtNoFrom.AcceptsReturn = True
        Me.TxtNoFrom.CausesValidation = False
        Me.TxtNoFrom.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtNoFrom, "TxtNoFrom")
        Me.TxtNoFrom.Name = "TxtNoFrom"
        Me.ToolTip1.SetToolTip(Me.TxtNoFrom, resources.GetString("TxtNoFrom.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'ChkStep
        '
        resources.ApplyResources(Me.ChkStep, "ChkStep")
        Me.ChkStep.Checked = True
        Me.ChkStep.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkStep.Name = "ChkStep"
        Me.ToolTip1.SetToolTip(Me.ChkStep, resources.GetString("ChkStep.ToolTip"))
        Me.ChkStep.UseVisualStyleBackColor = False
        '
        'ChkPop16
        '
        resources.ApplyResources(Me.ChkPop16, "ChkPop16")
        Me.ChkPop16.Checked = True
        Me.ChkPop16.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkPop16.Name = "ChkPop16"
        Me.ToolTip1.SetToolTip(Me.ChkPop16, resources.GetString("ChkPop16.ToolTip"))
        Me.ChkPop16.UseVisualStyleBackColor = False
        '
        'OptStep
        '
        '
        'FrmPopPrn
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ChkPop32)
        Me.Controls.Add(Me.FraRange)
        Me.Controls.Add(Me.ChkStep)
        Me.Controls.Add(Me.ChkPop16)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPopPrn"
        Me.FraRange.ResumeLayout(False)
        Me.FraRange.PerformLayout()
        CType(Me.OptStep, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
