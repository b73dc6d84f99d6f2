Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMppeCopy
    Inherits System.Windows.Forms.Form

    'Form は dispose をオーバーライドしてコンポーネントリストをクリーンアップします。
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMppeCopy))
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TbxFileName = New System.Windows.Forms.TextBox
        Me.BtnRead = New System.Windows.Forms.Button
        Me.BtnExecute = New System.Windows.Forms.Button
        Me.LblMessage = New System.Windows.Forms.Label
        Me.TbxComment = New System.Windows.Forms.TextBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'TbxFileName
        '
        resources.ApplyResources(Me.TbxFileName, "TbxFileName")
        Me.TbxFileName.Name = "TbxFileName"
        Me.TbxFileName.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.TbxFileName, CType(resources.GetObject("TbxFileName.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TbxFileName, resources.GetString("TbxFileName.ToolTip"))
        '
        'BtnRead
        '
        resources.ApplyResources(Me.BtnRead, "BtnRead")
        Me.BtnRead.Name = "BtnRead"
        Me.HelpProvider1.SetShowHelp(Me.BtnRead, CType(resources.GetObject("BtnRead.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.BtnRead, resources.GetString("BtnRead.ToolTip"))
        Me.BtnRead.UseVisualStyleBackColor = True
        '
        'BtnExecute
        '
        resources.ApplyResources(Me.BtnExecute, "BtnExecute")
        Me.BtnExecute.Name = "BtnExecute"
        Me.HelpProvider1.SetShowHelp(Me.BtnExecute, CType(resources.GetObject("BtnExecute.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.BtnExecute, resources.GetString("BtnExecute.ToolTip"))
        Me.BtnExecute.UseVisualStyleBackColor = True
        '
        'LblMessage
        '
        resources.ApplyResources(Me.LblMessage, "LblMessage")
        Me.LblMessage.AutoEllipsis = True
        Me.LblMessage.Name = "LblMessage"
        Me.HelpProvider1.SetShowHelp(Me.LblMessage, CType(resources.GetObject("LblMessage.ShowHelp"), Boolean))
        '
        'TbxComment
        '
        resources.ApplyResources(Me.TbxComment, "TbxComment")
        Me.TbxComment.Name = "TbxComment"
        Me.TbxComment.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.TbxComment, CType(resources.GetObject("TbxComment.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.TbxComment, resources.GetString("TbxComment.ToolTip"))
        '
        'FrmMppeCopy
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TbxFileName)
        Me.Controls.Add(Me.TbxComment)
        Me.Controls.Add(Me.LblMessage)
        Me.Controls.Add(Me.BtnRead)
        Me.Controls.Add(Me.BtnExecute)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmMppeCopy"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TbxFileName As System.Windows.Forms.TextBox
    Friend WithEvents BtnRead As System.Windows.Forms.Button
    Friend WithEvents BtnExecute As System.Windows.Forms.Button
    Friend WithEvents LblMessage As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TbxComment As System.Windows.Forms.TextBox
End Class
End Namespace
