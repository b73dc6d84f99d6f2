Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelretiaErr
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
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CmdExit As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSelretiaErr))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdExit = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.dgvErrorMessage = New Project1.DataGridViewEx()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvErrorMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdExit
        '
        resources.ApplyResources(Me.CmdExit, "CmdExit")
        Me.CmdExit.Name = "CmdExit"
        Me.ToolTip1.SetToolTip(Me.CmdExit, resources.GetString("CmdExit.ToolTip"))
        Me.CmdExit.UseVisualStyleBackColor = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.ToolTip1.SetToolTip(Me.Button1, resources.GetString("Button1.ToolTip"))
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.dgvErrorMessage)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'dgvErrorMessage
        '
        Me.dgvErrorMessage.AllowUserToAddRows = False
        Me.dgvErrorMessage.AllowUserToDeleteRows = False
        Me.dgvErrorMessage.AllowUserToResizeRows = False
        Me.dgvErrorMessage.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvErrorMessage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvErrorMessage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dgvErrorMessage, "dgvErrorMessage")
        Me.dgvErrorMessage.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvErrorMessage.MultiSelect = False
        Me.dgvErrorMessage.Name = "dgvErrorMessage"
        Me.dgvErrorMessage.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgvErrorMessage.RowHeadersVisible = False
        Me.dgvErrorMessage.RowTemplate.Height = 21
        Me.dgvErrorMessage.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvErrorMessage.StandardTab = True
        Me.dgvErrorMessage.Tag = "dgvErrorCasus"
        '
        'FrmSelretiaErr
        '
        Me.AcceptButton = Me.CmdExit
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.CmdExit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelretiaErr"
        Me.Panel1.ResumeLayout(False)
        CType(Me.dgvErrorMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dgvErrorMessage As Project1.DataGridViewEx
    Public WithEvents Button1 As System.Windows.Forms.Button
End Class
End Namespace
