Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmWifi
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWifi))
        Me.tlp = New System.Windows.Forms.TableLayoutPanel
        Me.pnl = New System.Windows.Forms.FlowLayoutPanel
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.tlp.SuspendLayout()
        Me.pnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlp
        '
        Me.tlp.AutoSize = True
        Me.tlp.ColumnCount = 2
        Me.tlp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlp.Name = "tlp"
        '
        'pnl
        '
        Me.pnl.AutoSize = True
        Me.pnl.Controls.Add(Me.CmdOk)
        Me.pnl.Controls.Add(Me.CmdCancel)
        Me.pnl.Name = "pnl"
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        '
        'FrmWifi
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.CancelButton = Me.CmdCancel
        Me.Controls.Add(Me.tlp)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmWifi"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.tlp.ResumeLayout(False)
        Me.tlp.PerformLayout()
        Me.pnl.ResumeLayout(False)
        Me.pnl.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents tlp As System.Windows.Forms.TableLayoutPanel
    Private WithEvents pnl As System.Windows.Forms.FlowLayoutPanel
    Private WithEvents CmdOk As System.Windows.Forms.Button
    Private WithEvents CmdCancel As System.Windows.Forms.Button
End Class
End Namespace
