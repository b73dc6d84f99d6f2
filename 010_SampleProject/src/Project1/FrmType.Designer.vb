Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmType
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents List1 As System.Windows.Forms.ListBox
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	Public WithEvents CmdOK As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents BtnSeries As System.Windows.Forms.Button
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmType))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.List1 = New System.Windows.Forms.ListBox()
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.CmdOK = New System.Windows.Forms.Button()
		Me.BtnSeries = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.SuspendLayout()
		'
		'List1
		'
		resources.ApplyResources(Me.List1, "List1")
		Me.List1.Name = "List1"
		Me.ToolTip1.SetToolTip(Me.List1, resources.GetString("List1.ToolTip"))
		'
		'CmdCancel
		'
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.Name = "CmdCancel"
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'CmdOK
		'
		resources.ApplyResources(Me.CmdOK, "CmdOK")
		Me.CmdOK.Name = "CmdOK"
		Me.ToolTip1.SetToolTip(Me.CmdOK, resources.GetString("CmdOK.ToolTip"))
		Me.CmdOK.UseVisualStyleBackColor = False
		'
		'BtnSeries
		'
		resources.ApplyResources(Me.BtnSeries, "BtnSeries")
		Me.BtnSeries.Name = "BtnSeries"
		Me.ToolTip1.SetToolTip(Me.BtnSeries, resources.GetString("BtnSeries.ToolTip"))
		Me.BtnSeries.UseVisualStyleBackColor = False
		'
		'Label1
		'
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'FrmType
		'
		Me.AcceptButton = Me.CmdOK
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdCancel
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.List1)
		Me.Controls.Add(Me.BtnSeries)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdOK)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmType"
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
