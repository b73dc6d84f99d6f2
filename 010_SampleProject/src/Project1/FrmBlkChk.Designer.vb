Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBlkChk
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlkChk))
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblInfo = New System.Windows.Forms.Label()
        Me.LblStartup = New System.Windows.Forms.Label()
        Me.LblStartPara = New System.Windows.Forms.Label()
        Me.LblChange = New System.Windows.Forms.Label()
        Me.CbSelect = New System.Windows.Forms.ComboBox()
        Me.LblParaName = New System.Windows.Forms.Label()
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
        'LblInfo
        '
        resources.ApplyResources(Me.LblInfo, "LblInfo")
        Me.LblInfo.Name = "LblInfo"
        '
        'LblStartup
        '
        resources.ApplyResources(Me.LblStartup, "LblStartup")
        Me.LblStartup.Name = "LblStartup"
        '
        'LblStartPara
        '
        resources.ApplyResources(Me.LblStartPara, "LblStartPara")
        Me.LblStartPara.Name = "LblStartPara"
        '
        'LblChange
        '
        resources.ApplyResources(Me.LblChange, "LblChange")
        Me.LblChange.Name = "LblChange"
        '
        'CbSelect
        '
        resources.ApplyResources(Me.CbSelect, "CbSelect")
        Me.CbSelect.Name = "CbSelect"
        '
        'LblParaName
        '
        resources.ApplyResources(Me.LblParaName, "LblParaName")
        Me.LblParaName.Name = "LblParaName"
        '
        'FrmBlkChk
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LblParaName)
        Me.Controls.Add(Me.CbSelect)
        Me.Controls.Add(Me.LblChange)
        Me.Controls.Add(Me.LblStartPara)
        Me.Controls.Add(Me.LblStartup)
        Me.Controls.Add(Me.LblInfo)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlkChk"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents LblInfo As System.Windows.Forms.Label
    Friend WithEvents LblStartup As System.Windows.Forms.Label
    Friend WithEvents LblStartPara As System.Windows.Forms.Label
    Friend WithEvents LblChange As System.Windows.Forms.Label
    Friend WithEvents CbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents LblParaName As System.Windows.Forms.Label
End Class
End Namespace
