Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLog
#Region "Windows Form Designer generated code "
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
    Public WithEvents _ChkLogMode_4 As System.Windows.Forms.CheckBox
    Public WithEvents CmdEdt As System.Windows.Forms.Button
    Public WithEvents _ChkLogMode_3 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLogMode_2 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLogMode_1 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLogMode_0 As System.Windows.Forms.CheckBox
    Public WithEvents CmdClear As System.Windows.Forms.Button
    Public WithEvents TxtLog As System.Windows.Forms.TextBox
    Public WithEvents LblMem As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLog))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.TxtLog = New System.Windows.Forms.TextBox
        Me._ChkLogMode_4 = New System.Windows.Forms.CheckBox
        Me.CmdEdt = New System.Windows.Forms.Button
        Me._ChkLogMode_3 = New System.Windows.Forms.CheckBox
        Me._ChkLogMode_2 = New System.Windows.Forms.CheckBox
        Me._ChkLogMode_1 = New System.Windows.Forms.CheckBox
        Me._ChkLogMode_0 = New System.Windows.Forms.CheckBox
        Me.CmdClear = New System.Windows.Forms.Button
        Me.LblMem = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'TxtLog
        '
        Me.TxtLog.AcceptsReturn = True
        Me.TxtLog.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtLog, "TxtLog")
        Me.TxtLog.Name = "TxtLog"
        Me.ToolTip1.SetToolTip(Me.TxtLog, resources.GetString("TxtLog.ToolTip"))
        '
        '_ChkLogMode_4
        '
        resources.ApplyResources(Me._ChkLogMode_4, "_ChkLogMode_4")
        Me._ChkLogMode_4.Name = "_ChkLogMode_4"
        Me._ChkLogMode_4.UseVisualStyleBackColor = False
        '
        'CmdEdt
        '
        resources.ApplyResources(Me.CmdEdt, "CmdEdt")
        Me.CmdEdt.Name = "CmdEdt"
        Me.CmdEdt.UseVisualStyleBackColor = False
        '
        '_ChkLogMode_3
        '
        resources.ApplyResources(Me._ChkLogMode_3, "_ChkLogMode_3")
        Me._ChkLogMode_3.Name = "_ChkLogMode_3"
        Me._ChkLogMode_3.UseVisualStyleBackColor = False
        '
        '_ChkLogMode_2
        '
        resources.ApplyResources(Me._ChkLogMode_2, "_ChkLogMode_2")
        Me._ChkLogMode_2.Name = "_ChkLogMode_2"
        Me._ChkLogMode_2.UseVisualStyleBackColor = False
        '
        '_ChkLogMode_1
        '
        resources.ApplyResources(Me._ChkLogMode_1, "_ChkLogMode_1")
        Me._ChkLogMode_1.Name = "_ChkLogMode_1"
        Me._ChkLogMode_1.UseVisualStyleBackColor = False
        '
        '_ChkLogMode_0
        '
        resources.ApplyResources(Me._ChkLogMode_0, "_ChkLogMode_0")
        Me._ChkLogMode_0.Name = "_ChkLogMode_0"
        Me._ChkLogMode_0.UseVisualStyleBackColor = False
        '
        'CmdClear
        '
        resources.ApplyResources(Me.CmdClear, "CmdClear")
        Me.CmdClear.Name = "CmdClear"
        Me.CmdClear.UseVisualStyleBackColor = False
        '
        'LblMem
        '
        resources.ApplyResources(Me.LblMem, "LblMem")
        Me.LblMem.Name = "LblMem"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FrmLog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me._ChkLogMode_4)
        Me.Controls.Add(Me.CmdEdt)
        Me.Controls.Add(Me._ChkLogMode_3)
        Me.Controls.Add(Me._ChkLogMode_2)
        Me.Controls.Add(Me._ChkLogMode_1)
        Me.Controls.Add(Me._ChkLogMode_0)
        Me.Controls.Add(Me.CmdClear)
        Me.Controls.Add(Me.TxtLog)
        Me.Controls.Add(Me.LblMem)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmLog"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
