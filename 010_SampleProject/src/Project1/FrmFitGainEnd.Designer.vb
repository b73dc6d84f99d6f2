Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFitGainEnd
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGainEnd))
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OptExit = New System.Windows.Forms.RadioButton()
        Me.OptFitGain = New System.Windows.Forms.RadioButton()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'OptExit
        '
        resources.ApplyResources(Me.OptExit, "OptExit")
        Me.OptExit.Checked = True
        Me.OptExit.Name = "OptExit"
        Me.OptExit.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptExit, resources.GetString("OptExit.ToolTip"))
        Me.OptExit.UseVisualStyleBackColor = False
        '
        'OptFitGain
        '
        resources.ApplyResources(Me.OptFitGain, "OptFitGain")
        Me.OptFitGain.Name = "OptFitGain"
        Me.OptFitGain.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptFitGain, resources.GetString("OptFitGain.ToolTip"))
        Me.OptFitGain.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.OptExit)
        Me.Frame1.Controls.Add(Me.OptFitGain)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabStop = False
        '
        'FrmFitGainEnd
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFitGainEnd"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents CmdCancel As Button
    Public WithEvents CmdOk As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Frame1 As GroupBox
    Public WithEvents OptExit As RadioButton
    Public WithEvents OptFitGain As RadioButton
End Class
End Namespace
