Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmEEPPrn
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmEEPPrn))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.rdbSelectParam = New System.Windows.Forms.RadioButton
        Me.rdbAllParam = New System.Windows.Forms.RadioButton
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.grbRead = New System.Windows.Forms.GroupBox
        Me.grbRead.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdOk
        '
        Me.CmdOk.CausesValidation = False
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
        'rdbSelectParam
        '
        resources.ApplyResources(Me.rdbSelectParam, "rdbSelectParam")
        Me.rdbSelectParam.Name = "rdbSelectParam"
        Me.rdbSelectParam.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdbSelectParam, resources.GetString("rdbSelectParam.ToolTip"))
        Me.rdbSelectParam.UseVisualStyleBackColor = True
        '
        'rdbAllParam
        '
        resources.ApplyResources(Me.rdbAllParam, "rdbAllParam")
        Me.rdbAllParam.Name = "rdbAllParam"
        Me.rdbAllParam.TabStop = True
        Me.ToolTip1.SetToolTip(Me.rdbAllParam, resources.GetString("rdbAllParam.ToolTip"))
        Me.rdbAllParam.UseVisualStyleBackColor = True
        '
        'lblExplanation
        '
        resources.ApplyResources(Me.lblExplanation, "lblExplanation")
        Me.lblExplanation.Name = "lblExplanation"
        '
        'grbRead
        '
        Me.grbRead.Controls.Add(Me.rdbSelectParam)
        Me.grbRead.Controls.Add(Me.rdbAllParam)
        resources.ApplyResources(Me.grbRead, "grbRead")
        Me.grbRead.Name = "grbRead"
        Me.grbRead.TabStop = False
        '
        'FrmEEPPrn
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
        Me.Name = "FrmEEPPrn"
        Me.grbRead.ResumeLayout(False)
        Me.grbRead.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents rdbAllParam As System.Windows.Forms.RadioButton
    Friend WithEvents rdbSelectParam As System.Windows.Forms.RadioButton
    Friend WithEvents grbRead As System.Windows.Forms.GroupBox
End Class
End Namespace
