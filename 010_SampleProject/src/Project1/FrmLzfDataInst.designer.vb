Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmLzfDataInst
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
	Public WithEvents CmdExec As System.Windows.Forms.Button
	Public WithEvents CmdCansel As System.Windows.Forms.Button
	Public WithEvents LblPath As System.Windows.Forms.Label
	Public WithEvents LblReboot As System.Windows.Forms.Label
    Public WithEvents LblInsert As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLzfDataInst))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdExec = New System.Windows.Forms.Button()
        Me.CmdCansel = New System.Windows.Forms.Button()
        Me.LblPath = New System.Windows.Forms.Label()
        Me.LblReboot = New System.Windows.Forms.Label()
        Me.LblInsert = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CmdExec
        '
        resources.ApplyResources(Me.CmdExec, "CmdExec")
        Me.CmdExec.Name = "CmdExec"
        Me.CmdExec.UseVisualStyleBackColor = False
        '
        'CmdCansel
        '
        Me.CmdCansel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCansel, "CmdCansel")
        Me.CmdCansel.Name = "CmdCansel"
        Me.CmdCansel.UseVisualStyleBackColor = False
        '
        'LblPath
        '
        resources.ApplyResources(Me.LblPath, "LblPath")
        Me.LblPath.Name = "LblPath"
        '
        'LblReboot
        '
        resources.ApplyResources(Me.LblReboot, "LblReboot")
        Me.LblReboot.Name = "LblReboot"
        '
        'LblInsert
        '
        resources.ApplyResources(Me.LblInsert, "LblInsert")
        Me.LblInsert.Name = "LblInsert"
        '
        'FrmLzfDataInst
        '
        Me.AcceptButton = Me.CmdExec
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCansel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdExec)
        Me.Controls.Add(Me.CmdCansel)
        Me.Controls.Add(Me.LblPath)
        Me.Controls.Add(Me.LblReboot)
        Me.Controls.Add(Me.LblInsert)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLzfDataInst"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
End Namespace
