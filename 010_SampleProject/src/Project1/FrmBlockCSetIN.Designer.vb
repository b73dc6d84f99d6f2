Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBlockCSetIN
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
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlockCSetIN))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dgvCustom = New System.Windows.Forms.DataGridView()
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.dgvCustom, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.CmdCancel, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.CmdOk, 1, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'dgvCustom
        '
        Me.dgvCustom.AllowUserToAddRows = False
        Me.dgvCustom.AllowUserToDeleteRows = False
        Me.dgvCustom.AllowUserToResizeRows = False
        Me.dgvCustom.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvCustom.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvCustom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvCustom.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCustom.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvCustom.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgvCustom, "dgvCustom")
        Me.dgvCustom.Name = "dgvCustom"
        Me.dgvCustom.RowTemplate.Height = 21
        Me.dgvCustom.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvCustom.ShowEditingIcon = False
        Me.dgvCustom.StandardTab = True
        '
        'FrmBlockCSetIN
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.dgvCustom)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlockCSetIN"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.dgvCustom, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents dgvCustom As System.Windows.Forms.DataGridView
    Friend WithEvents TimReDisp As System.Windows.Forms.Timer
End Class
End Namespace
