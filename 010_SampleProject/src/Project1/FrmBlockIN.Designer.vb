Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmBlockIN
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBlockIN))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdReset = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.dgvEdit = New System.Windows.Forms.DataGridView()
        Me.CmbCommand = New System.Windows.Forms.ComboBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.dgvEdit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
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
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button1.Name = "Button1"
        Me.ToolTip1.SetToolTip(Me.Button1, resources.GetString("Button1.ToolTip"))
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Button2.Name = "Button2"
        Me.ToolTip1.SetToolTip(Me.Button2, resources.GetString("Button2.ToolTip"))
        Me.Button2.UseVisualStyleBackColor = False
        '
        'dgvEdit
        '
        Me.dgvEdit.AllowUserToAddRows = False
        Me.dgvEdit.AllowUserToDeleteRows = False
        Me.dgvEdit.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvEdit, "dgvEdit")
        Me.dgvEdit.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvEdit.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvEdit.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvEdit.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEdit.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvEdit.EnableHeadersVisualStyles = False
        Me.dgvEdit.Name = "dgvEdit"
        Me.dgvEdit.RowTemplate.Height = 21
        Me.dgvEdit.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvEdit.ShowEditingIcon = False
        Me.dgvEdit.StandardTab = True
        '
        'CmbCommand
        '
        Me.CmbCommand.FormattingEnabled = True
        resources.ApplyResources(Me.CmbCommand, "CmbCommand")
        Me.CmbCommand.Name = "CmbCommand"
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.Button1, 2, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'TimReDisp
        '
        '
        'FrmBlockIN
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmbCommand)
        Me.Controls.Add(Me.dgvEdit)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBlockIN"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.dgvEdit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel5 As TableLayoutPanel
    Public WithEvents CmdCancel As Button
    Public WithEvents CmdOk As Button
    Friend WithEvents ToolTip1 As ToolTip
    Private WithEvents dgvEdit As DataGridView
    Friend WithEvents CmbCommand As ComboBox
    Friend WithEvents TimReDisp As Timer
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Public WithEvents Button1 As Button
    Public WithEvents Button2 As Button
    Public WithEvents CmdReset As Button
End Class
End Namespace
