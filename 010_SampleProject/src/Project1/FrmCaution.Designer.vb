Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCaution
#Region "Windows フォーム デザイナで生成されたコード "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents ChkVoid As System.Windows.Forms.CheckBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents LblMsg As System.Windows.Forms.Label
    '注意: 以下のプロシージャは Windows フォーム デザイナで必要です
    '修正するには、Windows フォーム デザイナを使用して行ってください。
    '他の方法で修正しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCaution))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command1 = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.ChkVoid = New System.Windows.Forms.CheckBox
        Me.LblMsg = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.Command1, "Command1")
        Me.Command1.Name = "Command1"
        Me.ToolTip1.SetToolTip(Me.Command1, resources.GetString("Command1.ToolTip"))
        Me.Command1.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'ChkVoid
        '
        resources.ApplyResources(Me.ChkVoid, "ChkVoid")
        Me.ChkVoid.Name = "ChkVoid"
        Me.ToolTip1.SetToolTip(Me.ChkVoid, resources.GetString("ChkVoid.ToolTip"))
        Me.ChkVoid.UseVisualStyleBackColor = False
        '
        'LblMsg
        '
        resources.ApplyResources(Me.LblMsg, "LblMsg")
        Me.LblMsg.Name = "LblMsg"
        Me.ToolTip1.SetToolTip(Me.LblMsg, resources.GetString("LblMsg.ToolTip"))
        '
        'Image1
        '
        Me.Image1.Image = My.Resources.Resources.Caution
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'FrmCaution
        '
        Me.AcceptButton = Me.Command1
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Command1
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.ChkVoid)
        Me.Controls.Add(Me.Image1)
        Me.Controls.Add(Me.LblMsg)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmCaution"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
