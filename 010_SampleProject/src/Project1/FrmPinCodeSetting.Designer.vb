Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPinCodeSetting
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents cancel As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPinCodeSetting))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OK = New System.Windows.Forms.Button
        Me.cancel = New System.Windows.Forms.Button
        Me.NewPINCode = New System.Windows.Forms.TextBox
        Me.ConfirmPINCode = New System.Windows.Forms.TextBox
        Me.AmpPINCode = New System.Windows.Forms.TextBox
        Me.FramePINCode = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LabelPINCode = New System.Windows.Forms.Label
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.FramePINCode.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK
        '
        resources.ApplyResources(Me.OK, "OK")
        Me.OK.Name = "OK"
        Me.HelpProvider1.SetShowHelp(Me.OK, CType(resources.GetObject("OK.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.OK, resources.GetString("OK.ToolTip"))
        Me.OK.UseVisualStyleBackColor = False
        '
        'cancel
        '
        Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.cancel, "cancel")
        Me.cancel.Name = "cancel"
        Me.HelpProvider1.SetShowHelp(Me.cancel, CType(resources.GetObject("cancel.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cancel, resources.GetString("cancel.ToolTip"))
        Me.cancel.UseVisualStyleBackColor = False
        '
        'NewPINCode
        '
        Me.NewPINCode.AcceptsReturn = True
        Me.NewPINCode.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.NewPINCode, "NewPINCode")
        Me.NewPINCode.Name = "NewPINCode"
        Me.HelpProvider1.SetShowHelp(Me.NewPINCode, CType(resources.GetObject("NewPINCode.ShowHelp"), Boolean))
        '
        'ConfirmPINCode
        '
        Me.ConfirmPINCode.AcceptsReturn = True
        Me.ConfirmPINCode.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.ConfirmPINCode, "ConfirmPINCode")
        Me.ConfirmPINCode.Name = "ConfirmPINCode"
        Me.HelpProvider1.SetShowHelp(Me.ConfirmPINCode, CType(resources.GetObject("ConfirmPINCode.ShowHelp"), Boolean))
        '
        'AmpPINCode
        '
        Me.AmpPINCode.AcceptsReturn = True
        Me.AmpPINCode.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.AmpPINCode, "AmpPINCode")
        Me.AmpPINCode.Name = "AmpPINCode"
        Me.HelpProvider1.SetShowHelp(Me.AmpPINCode, CType(resources.GetObject("AmpPINCode.ShowHelp"), Boolean))
        '
        'FramePINCode
        '
        resources.ApplyResources(Me.FramePINCode, "FramePINCode")
        Me.FramePINCode.Controls.Add(Me.NewPINCode)
        Me.FramePINCode.Controls.Add(Me.ConfirmPINCode)
        Me.FramePINCode.Controls.Add(Me.Label2)
        Me.FramePINCode.Controls.Add(Me.Label4)
        Me.FramePINCode.Controls.Add(Me.AmpPINCode)
        Me.FramePINCode.Controls.Add(Me.LabelPINCode)
        Me.FramePINCode.Name = "FramePINCode"
        Me.HelpProvider1.SetShowHelp(Me.FramePINCode, CType(resources.GetObject("FramePINCode.ShowHelp"), Boolean))
        Me.FramePINCode.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'LabelPINCode
        '
        resources.ApplyResources(Me.LabelPINCode, "LabelPINCode")
        Me.LabelPINCode.Name = "LabelPINCode"
        Me.HelpProvider1.SetShowHelp(Me.LabelPINCode, CType(resources.GetObject("LabelPINCode.ShowHelp"), Boolean))
        '
        'FrmPinCodeSetting
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.cancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.FramePINCode)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPinCodeSetting"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.FramePINCode.ResumeLayout(False)
        Me.FramePINCode.PerformLayout()
        Me.ResumeLayout(False)

	End Sub
   
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	Friend WithEvents FramePINCode As System.Windows.Forms.GroupBox
	Public WithEvents NewPINCode As System.Windows.Forms.TextBox
	Public WithEvents ConfirmPINCode As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents AmpPINCode As System.Windows.Forms.TextBox
	Public WithEvents LabelPINCode As System.Windows.Forms.Label
End Class
End Namespace
