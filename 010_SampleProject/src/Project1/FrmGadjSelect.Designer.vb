Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmGadjSelect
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Custom_List As Project1.DataGridViewEx
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblCustom As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGadjSelect))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdOK = New System.Windows.Forms.Button
        Me.lblCustom = New System.Windows.Forms.Label
        Me.Custom_List = New Project1.DataGridViewEx
        Me.Label1 = New System.Windows.Forms.Label
        CType(Me.Custom_List, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'CmdOK
        '
        resources.ApplyResources(Me.CmdOK, "CmdOK")
        Me.CmdOK.Name = "CmdOK"
        Me.ToolTip1.SetToolTip(Me.CmdOK, resources.GetString("CmdOK.ToolTip"))
        Me.CmdOK.UseVisualStyleBackColor = False
        '
        'lblCustom
        '
        Me.lblCustom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.lblCustom, "lblCustom")
        Me.lblCustom.Name = "lblCustom"
        Me.ToolTip1.SetToolTip(Me.lblCustom, resources.GetString("lblCustom.ToolTip"))
        '
        'Custom_List
        '
        Me.Custom_List.AllowUserToAddRows = False
        Me.Custom_List.AllowUserToDeleteRows = False
        Me.Custom_List.AllowUserToResizeRows = False
        Me.Custom_List.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Custom_List.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Custom_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Custom_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.Custom_List.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Custom_List, "Custom_List")
        Me.Custom_List.Name = "Custom_List"
        Me.Custom_List.RowTemplate.Height = 20
        Me.Custom_List.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Custom_List.ShowEditingIcon = False
        Me.Custom_List.StandardTab = True
        Me.ToolTip1.SetToolTip(Me.Custom_List, resources.GetString("Custom_List.ToolTip"))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Name = "Label1"
        '
        'FrmGadjSelect
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblCustom)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.Custom_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGadjSelect"
        CType(Me.Custom_List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
