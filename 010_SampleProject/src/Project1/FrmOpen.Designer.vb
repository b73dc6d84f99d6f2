Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOpen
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
	Public WithEvents Timer1 As System.Windows.Forms.Timer
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOpen))
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.LblVer = New System.Windows.Forms.Label
        Me.LblCopyright = New System.Windows.Forms.Label
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LblServo = New System.Windows.Forms.Label
        Me.LblSeries = New System.Windows.Forms.Label
        Me.LblMinas = New System.Windows.Forms.Label
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Image1
        '
        Me.Image1.Image = My.Resources.Resources.Open_e
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'LblVer
        '
        resources.ApplyResources(Me.LblVer, "LblVer")
        Me.LblVer.Name = "LblVer"
        '
        'LblCopyright
        '
        resources.ApplyResources(Me.LblCopyright, "LblCopyright")
        Me.LblCopyright.Name = "LblCopyright"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 2000
        '
        'LblServo
        '
        resources.ApplyResources(Me.LblServo, "LblServo")
        Me.LblServo.Name = "LblServo"
        '
        'LblSeries
        '
        resources.ApplyResources(Me.LblSeries, "LblSeries")
        Me.LblSeries.Name = "LblSeries"
        '
        'LblMinas
        '
        resources.ApplyResources(Me.LblMinas, "LblMinas")
        Me.LblMinas.ForeColor = System.Drawing.Color.ForestGreen
        Me.LblMinas.Name = "LblMinas"
        '
        'FrmOpen
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LblMinas)
        Me.Controls.Add(Me.LblSeries)
        Me.Controls.Add(Me.LblServo)
        Me.Controls.Add(Me.LblCopyright)
        Me.Controls.Add(Me.LblVer)
        Me.Controls.Add(Me.Image1)
        Me.ForeColor = System.Drawing.Color.MidnightBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmOpen"
        Me.ShowInTaskbar = False
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblVer As System.Windows.Forms.Label
    Friend WithEvents LblCopyright As System.Windows.Forms.Label
    Friend WithEvents LblServo As System.Windows.Forms.Label
    Friend WithEvents LblSeries As System.Windows.Forms.Label
    Friend WithEvents LblMinas As System.Windows.Forms.Label
#End Region 
End Class
End Namespace
