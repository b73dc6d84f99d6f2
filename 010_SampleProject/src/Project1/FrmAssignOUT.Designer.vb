Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAssignOUT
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAssignOUT))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.dvgInpData = New Project1.DataGridViewEx()
        Me.dvgCIPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCISpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIToruku = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'dvgInpData
        '
        Me.dvgInpData.AllowUserToAddRows = False
        Me.dvgInpData.AllowUserToDeleteRows = False
        Me.dvgInpData.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dvgInpData, "dvgInpData")
        Me.dvgInpData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPosition, Me.dvgCISpeed, Me.dvgCIToruku})
        Me.dvgInpData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgInpData.Name = "dvgInpData"
        Me.dvgInpData.ReadOnly = True
        Me.dvgInpData.RowHeadersVisible = False
        Me.dvgInpData.RowTemplate.Height = 21
        Me.dvgInpData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgInpData.StandardTab = True
        '
        'dvgCIPosition
        '
        resources.ApplyResources(Me.dvgCIPosition, "dvgCIPosition")
        Me.dvgCIPosition.MaxInputLength = 100
        Me.dvgCIPosition.Name = "dvgCIPosition"
        Me.dvgCIPosition.ReadOnly = True
        Me.dvgCIPosition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCISpeed
        '
        resources.ApplyResources(Me.dvgCISpeed, "dvgCISpeed")
        Me.dvgCISpeed.MaxInputLength = 100
        Me.dvgCISpeed.Name = "dvgCISpeed"
        Me.dvgCISpeed.ReadOnly = True
        Me.dvgCISpeed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIToruku
        '
        resources.ApplyResources(Me.dvgCIToruku, "dvgCIToruku")
        Me.dvgCIToruku.MaxInputLength = 100
        Me.dvgCIToruku.Name = "dvgCIToruku"
        Me.dvgCIToruku.ReadOnly = True
        Me.dvgCIToruku.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'FrmAssignOUT
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.dvgInpData)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAssignOUT"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dvgInpData As Project1.DataGridViewEx
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents dvgCIPosition As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCISpeed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCIToruku As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
