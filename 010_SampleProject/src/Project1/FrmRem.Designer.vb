Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRem
#Region "Windows Form ??"
    Inherits System.Windows.Forms.Form
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents _TxtCmt_0 As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents LblFoot As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRem))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me._TxtCmt_0 = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.LblFoot = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.lblExplanation1 = New System.Windows.Forms.Label
        Me.lblExplanation2 = New System.Windows.Forms.Label
        Me.lblWaku = New System.Windows.Forms.Label
        Me.SuspendLayout()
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
        '_TxtCmt_0
        '
        Me._TxtCmt_0.AcceptsReturn = True
        Me._TxtCmt_0.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me._TxtCmt_0, "_TxtCmt_0")
        Me._TxtCmt_0.Name = "_TxtCmt_0"
        Me.ToolTip1.SetToolTip(Me._TxtCmt_0, resources.GetString("_TxtCmt_0.ToolTip"))
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'LblFoot
        '
        resources.ApplyResources(Me.LblFoot, "LblFoot")
        Me.LblFoot.Name = "LblFoot"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'lblExplanation1
        '
        resources.ApplyResources(Me.lblExplanation1, "lblExplanation1")
        Me.lblExplanation1.Name = "lblExplanation1"
        '
        'lblExplanation2
        '
        resources.ApplyResources(Me.lblExplanation2, "lblExplanation2")
        Me.lblExplanation2.Name = "lblExplanation2"
        '
        'lblWaku
        '
        Me.lblWaku.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblWaku, "lblWaku")
        Me.lblWaku.Name = "lblWaku"
        '
        'FrmRem
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblExplanation2)
        Me.Controls.Add(Me.lblExplanation1)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me._TxtCmt_0)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.LblFoot)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.lblWaku)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRem"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents lblExplanation1 As System.Windows.Forms.Label
    Public WithEvents lblExplanation2 As System.Windows.Forms.Label
    Public WithEvents lblWaku As System.Windows.Forms.Label
    Private WithEvents Label11 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
