Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmBlockTaskIN
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlockTaskIN))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdReset = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dgvTask = New System.Windows.Forms.DataGridView()
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.txbMsg = New System.Windows.Forms.TextBox()
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.dgvTask, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.CmdReset, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.CmdCancel, 3, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.CmdOk, 2, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'CmdReset
        '
        resources.ApplyResources(Me.CmdReset, "CmdReset")
        Me.CmdReset.Name = "CmdReset"
        Me.ToolTip1.SetToolTip(Me.CmdReset, resources.GetString("CmdReset.ToolTip"))
        Me.CmdReset.UseVisualStyleBackColor = False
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
        'dgvTask
        '
        Me.dgvTask.AllowUserToAddRows = False
        Me.dgvTask.AllowUserToDeleteRows = False
        Me.dgvTask.AllowUserToResizeRows = False
        Me.dgvTask.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvTask.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvTask.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvTask.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvTask.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvTask.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgvTask, "dgvTask")
        Me.dgvTask.Name = "dgvTask"
        Me.dgvTask.RowTemplate.Height = 21
        Me.dgvTask.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvTask.ShowEditingIcon = False
        Me.dgvTask.StandardTab = True
        '
        'TimReDisp
        '
        '
        'txbMsg
        '
        Me.txbMsg.AcceptsReturn = True
        Me.txbMsg.BackColor = System.Drawing.Color.White
        Me.txbMsg.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.txbMsg, "txbMsg")
        Me.txbMsg.Name = "txbMsg"
        Me.txbMsg.ReadOnly = True
        '
        'FrmBlockTaskIN
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.txbMsg)
        Me.Controls.Add(Me.dgvTask)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlockTaskIN"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.dgvTask, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As Button
    Public WithEvents CmdOk As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TimReDisp As Timer
    Private WithEvents dgvTask As DataGridView
    Public WithEvents CmdReset As Button
    Friend WithEvents txbMsg As TextBox
End Class
End Namespace
