Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscVelIntCom
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.tlpStep = New System.Windows.Forms.TableLayoutPanel
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.dgvSetting1 = New Project1.DataGridViewEx
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.dgvSetting2 = New Project1.DataGridViewEx
        Me.Label2 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.lblMessage = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.dgvMonitor = New System.Windows.Forms.DataGridView
        Me.dgvCPinName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCPinNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCSign = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lblMonName = New System.Windows.Forms.Label
        Me.lblMonTitle = New System.Windows.Forms.Label
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.dgvSetting1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.dgvSetting2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.dgvMonitor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpStep
        '
        Me.tlpStep.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpStep.ColumnCount = 2
        Me.tlpStep.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.Controls.Add(Me.Panel1, 0, 0)
        Me.tlpStep.Controls.Add(Me.Panel2, 1, 0)
        Me.tlpStep.Controls.Add(Me.Panel3, 0, 1)
        Me.tlpStep.Controls.Add(Me.Panel4, 1, 1)
        Me.tlpStep.Location = New System.Drawing.Point(0, 0)
        Me.tlpStep.Name = "tlpStep"
        Me.tlpStep.RowCount = 2
        Me.tlpStep.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.dgvSetting1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(384, 193)
        Me.Panel1.TabIndex = 0
        '
        'dgvSetting1
        '
        Me.dgvSetting1.AllowUserToAddRows = False
        Me.dgvSetting1.AllowUserToDeleteRows = False
        Me.dgvSetting1.AllowUserToResizeRows = False
        Me.dgvSetting1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSetting1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvSetting1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvSetting1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSetting1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSetting1.GridColor = System.Drawing.SystemColors.ControlText
        Me.dgvSetting1.Location = New System.Drawing.Point(6, 34)
        Me.dgvSetting1.MultiSelect = False
        Me.dgvSetting1.Name = "dgvSetting1"
        Me.dgvSetting1.RowHeadersVisible = False
        Me.dgvSetting1.RowTemplate.Height = 21
        Me.dgvSetting1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvSetting1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSetting1.ShowEditingIcon = False
        Me.dgvSetting1.Size = New System.Drawing.Size(370, 151)
        Me.dgvSetting1.StandardTab = True
        Me.dgvSetting1.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(79, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "INTSPD3=OFF"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.dgvSetting2)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(393, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(384, 193)
        Me.Panel2.TabIndex = 1
        '
        'dgvSetting2
        '
        Me.dgvSetting2.AllowUserToAddRows = False
        Me.dgvSetting2.AllowUserToDeleteRows = False
        Me.dgvSetting2.AllowUserToResizeRows = False
        Me.dgvSetting2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvSetting2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvSetting2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvSetting2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvSetting2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvSetting2.GridColor = System.Drawing.SystemColors.ControlText
        Me.dgvSetting2.Location = New System.Drawing.Point(6, 34)
        Me.dgvSetting2.MultiSelect = False
        Me.dgvSetting2.Name = "dgvSetting2"
        Me.dgvSetting2.RowHeadersVisible = False
        Me.dgvSetting2.RowTemplate.Height = 21
        Me.dgvSetting2.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.dgvSetting2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvSetting2.ShowEditingIcon = False
        Me.dgvSetting2.Size = New System.Drawing.Size(370, 151)
        Me.dgvSetting2.StandardTab = True
        Me.dgvSetting2.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(73, 12)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "INTSPD3=ON"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.PictureBox3)
        Me.Panel3.Controls.Add(Me.lblMessage)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 202)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel3.Size = New System.Drawing.Size(384, 193)
        Me.Panel3.TabIndex = 2
        '
        'PictureBox3
        '
        Me.PictureBox3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox3.Location = New System.Drawing.Point(5, 43)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(372, 144)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMessage.Location = New System.Drawing.Point(3, 3)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(378, 40)
        Me.lblMessage.TabIndex = 0
        Me.lblMessage.Text = "Message"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.dgvMonitor)
        Me.Panel4.Controls.Add(Me.lblMonName)
        Me.Panel4.Controls.Add(Me.lblMonTitle)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(393, 202)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel4.Size = New System.Drawing.Size(384, 193)
        Me.Panel4.TabIndex = 3
        '
        'dgvMonitor
        '
        Me.dgvMonitor.AllowUserToAddRows = False
        Me.dgvMonitor.AllowUserToDeleteRows = False
        Me.dgvMonitor.AllowUserToResizeRows = False
        Me.dgvMonitor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMonitor.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvMonitor.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvMonitor.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dgvMonitor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMonitor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCPinName, Me.dgvCPinNo, Me.dgvCSign})
        Me.dgvMonitor.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvMonitor.GridColor = System.Drawing.SystemColors.ControlText
        Me.dgvMonitor.Location = New System.Drawing.Point(15, 50)
        Me.dgvMonitor.MultiSelect = False
        Me.dgvMonitor.Name = "dgvMonitor"
        Me.dgvMonitor.ReadOnly = True
        Me.dgvMonitor.RowHeadersVisible = False
        Me.dgvMonitor.RowTemplate.Height = 21
        Me.dgvMonitor.Size = New System.Drawing.Size(352, 100)
        Me.dgvMonitor.TabIndex = 2
        Me.dgvMonitor.TabStop = False
        '
        'dgvCPinName
        '
        Me.dgvCPinName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvCPinName.HeaderText = "Signal Name"
        Me.dgvCPinName.Name = "dgvCPinName"
        Me.dgvCPinName.ReadOnly = True
        Me.dgvCPinName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCPinNo
        '
        Me.dgvCPinNo.HeaderText = "No."
        Me.dgvCPinNo.Name = "dgvCPinNo"
        Me.dgvCPinNo.ReadOnly = True
        Me.dgvCPinNo.Width = 40
        '
        'dgvCSign
        '
        Me.dgvCSign.HeaderText = "Code"
        Me.dgvCSign.Name = "dgvCSign"
        Me.dgvCSign.ReadOnly = True
        Me.dgvCSign.Width = 80
        '
        'lblMonName
        '
        Me.lblMonName.AutoSize = True
        Me.lblMonName.Location = New System.Drawing.Point(15, 30)
        Me.lblMonName.Name = "lblMonName"
        Me.lblMonName.Size = New System.Drawing.Size(72, 12)
        Me.lblMonName.TabIndex = 1
        Me.lblMonName.Text = "MonitorName"
        '
        'lblMonTitle
        '
        Me.lblMonTitle.AutoSize = True
        Me.lblMonTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblMonTitle.Name = "lblMonTitle"
        Me.lblMonTitle.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.lblMonTitle.Size = New System.Drawing.Size(45, 14)
        Me.lblMonTitle.TabIndex = 0
        Me.lblMonTitle.Text = "Check"
        Me.lblMonTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UscVelIntCom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscVelIntCom"
        Me.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.dgvSetting1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.dgvSetting2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.dgvMonitor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpStep As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblMonTitle As System.Windows.Forms.Label
    Friend WithEvents lblMonName As System.Windows.Forms.Label
    Friend WithEvents dgvMonitor As System.Windows.Forms.DataGridView
    Friend WithEvents dgvCPinName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCPinNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCSign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents dgvSetting1 As Project1.DataGridViewEx
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dgvSetting2 As Project1.DataGridViewEx
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

End Class
End Namespace
