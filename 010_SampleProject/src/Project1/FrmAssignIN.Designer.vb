Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAssignIN
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAssignIN))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblToruku = New System.Windows.Forms.Label()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rboConnectionPosB = New System.Windows.Forms.RadioButton()
        Me.rboConnectionPosA = New System.Windows.Forms.RadioButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rboConnectionSpeB = New System.Windows.Forms.RadioButton()
        Me.rboConnectionSpeA = New System.Windows.Forms.RadioButton()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rboConnectionTorA = New System.Windows.Forms.RadioButton()
        Me.rboConnectionTorB = New System.Windows.Forms.RadioButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.dvgInpData = New Project1.DataGridViewEx()
        Me.dvgCIPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCISpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIToruku = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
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
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.lblToruku, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lblPosition, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblSpeed, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel1, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel2, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel3, 1, 2)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        '
        'lblToruku
        '
        resources.ApplyResources(Me.lblToruku, "lblToruku")
        Me.lblToruku.Name = "lblToruku"
        '
        'lblPosition
        '
        resources.ApplyResources(Me.lblPosition, "lblPosition")
        Me.lblPosition.Name = "lblPosition"
        '
        'lblSpeed
        '
        resources.ApplyResources(Me.lblSpeed, "lblSpeed")
        Me.lblSpeed.Name = "lblSpeed"
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.rboConnectionPosB)
        Me.Panel1.Controls.Add(Me.rboConnectionPosA)
        Me.Panel1.Name = "Panel1"
        '
        'rboConnectionPosB
        '
        resources.ApplyResources(Me.rboConnectionPosB, "rboConnectionPosB")
        Me.rboConnectionPosB.Name = "rboConnectionPosB"
        Me.rboConnectionPosB.TabStop = True
        Me.rboConnectionPosB.UseVisualStyleBackColor = True
        '
        'rboConnectionPosA
        '
        resources.ApplyResources(Me.rboConnectionPosA, "rboConnectionPosA")
        Me.rboConnectionPosA.Name = "rboConnectionPosA"
        Me.rboConnectionPosA.TabStop = True
        Me.rboConnectionPosA.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Controls.Add(Me.rboConnectionSpeB)
        Me.Panel2.Controls.Add(Me.rboConnectionSpeA)
        Me.Panel2.Name = "Panel2"
        '
        'rboConnectionSpeB
        '
        resources.ApplyResources(Me.rboConnectionSpeB, "rboConnectionSpeB")
        Me.rboConnectionSpeB.Name = "rboConnectionSpeB"
        Me.rboConnectionSpeB.TabStop = True
        Me.rboConnectionSpeB.UseVisualStyleBackColor = True
        '
        'rboConnectionSpeA
        '
        resources.ApplyResources(Me.rboConnectionSpeA, "rboConnectionSpeA")
        Me.rboConnectionSpeA.Name = "rboConnectionSpeA"
        Me.rboConnectionSpeA.TabStop = True
        Me.rboConnectionSpeA.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        resources.ApplyResources(Me.Panel3, "Panel3")
        Me.Panel3.Controls.Add(Me.rboConnectionTorA)
        Me.Panel3.Controls.Add(Me.rboConnectionTorB)
        Me.Panel3.Name = "Panel3"
        '
        'rboConnectionTorA
        '
        resources.ApplyResources(Me.rboConnectionTorA, "rboConnectionTorA")
        Me.rboConnectionTorA.Name = "rboConnectionTorA"
        Me.rboConnectionTorA.TabStop = True
        Me.rboConnectionTorA.UseVisualStyleBackColor = True
        '
        'rboConnectionTorB
        '
        resources.ApplyResources(Me.rboConnectionTorB, "rboConnectionTorB")
        Me.rboConnectionTorB.Name = "rboConnectionTorB"
        Me.rboConnectionTorB.TabStop = True
        Me.rboConnectionTorB.UseVisualStyleBackColor = True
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
        'FrmAssignIN
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.Controls.Add(Me.dvgInpData)
        Me.Controls.Add(Me.TableLayoutPanel3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAssignIN"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dvgInpData As Project1.DataGridViewEx
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents rboConnectionPosA As System.Windows.Forms.RadioButton
    Friend WithEvents rboConnectionPosB As System.Windows.Forms.RadioButton
    Friend WithEvents rboConnectionSpeA As System.Windows.Forms.RadioButton
    Friend WithEvents rboConnectionSpeB As System.Windows.Forms.RadioButton
    Friend WithEvents rboConnectionTorA As System.Windows.Forms.RadioButton
    Friend WithEvents rboConnectionTorB As System.Windows.Forms.RadioButton
    Public WithEvents lblToruku As Label
    Public WithEvents lblPosition As Label
    Public WithEvents lblSpeed As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents dvgCIPosition As DataGridViewTextBoxColumn
    Friend WithEvents dvgCISpeed As DataGridViewTextBoxColumn
    Friend WithEvents dvgCIToruku As DataGridViewTextBoxColumn
End Class
End Namespace
