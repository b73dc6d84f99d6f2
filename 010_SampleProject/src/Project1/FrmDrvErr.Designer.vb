Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmDrvErr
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents LstErr As System.Windows.Forms.ListBox
	Public WithEvents CmdExit As System.Windows.Forms.Button
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents LblMsg As System.Windows.Forms.Label
	Public WithEvents LblErrCod As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmDrvErr))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LstErr = New System.Windows.Forms.ListBox()
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.LblMsg = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblErrCod = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LstErr
        '
        resources.ApplyResources(Me.LstErr, "LstErr")
        Me.LstErr.Name = "LstErr"
        Me.LstErr.TabStop = False
        Me.ToolTip1.SetToolTip(Me.LstErr, resources.GetString("LstErr.ToolTip"))
        '
        'CmdExit
        '
        resources.ApplyResources(Me.CmdExit, "CmdExit")
        Me.CmdExit.Name = "CmdExit"
        Me.ToolTip1.SetToolTip(Me.CmdExit, resources.GetString("CmdExit.ToolTip"))
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'LblMsg
        '
        resources.ApplyResources(Me.LblMsg, "LblMsg")
        Me.LblMsg.Name = "LblMsg"
        Me.ToolTip1.SetToolTip(Me.LblMsg, resources.GetString("LblMsg.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LblErrCod
        '
        Me.LblErrCod.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.LblErrCod, "LblErrCod")
        Me.LblErrCod.Name = "LblErrCod"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LstErr)
        Me.Panel1.Controls.Add(Me.LblErrCod)
        Me.Panel1.Controls.Add(Me.LblMsg)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'FrmDrvErr
        '
        Me.AcceptButton = Me.CmdExit
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdExit)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmDrvErr"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region 
End Class
End Namespace
