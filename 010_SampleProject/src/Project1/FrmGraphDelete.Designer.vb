Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmGraphDelete
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントをクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGraphDelete))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.Ref_List = New Project1.DataGridViewEx()
        CType(Me.Ref_List, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'Ref_List
        '
        Me.Ref_List.AllowUserToAddRows = False
        Me.Ref_List.AllowUserToDeleteRows = False
        Me.Ref_List.AllowUserToResizeRows = False
        Me.Ref_List.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Ref_List.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Ref_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Ref_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Ref_List.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Ref_List, "Ref_List")
        Me.Ref_List.Name = "Ref_List"
        Me.Ref_List.RowTemplate.Height = 20
        Me.Ref_List.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Ref_List.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Ref_List.ShowEditingIcon = False
        Me.Ref_List.StandardTab = True
        Me.ToolTip1.SetToolTip(Me.Ref_List, resources.GetString("Ref_List.ToolTip"))
        '
        'FrmGraphDelete
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOK)
        Me.Controls.Add(Me.Ref_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmGraphDelete"
        CType(Me.Ref_List, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Ref_List As Project1.DataGridViewEx
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
End Class
End Namespace
