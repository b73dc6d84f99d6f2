Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscSel2Mon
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
        Me.tlpStep = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblMonTitle = New System.Windows.Forms.Label()
        Me.lblMonVal = New System.Windows.Forms.Label()
        Me.lblMonName = New System.Windows.Forms.Label()
        Me.lblMonInfo = New System.Windows.Forms.Label()
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpStep
        '
        Me.tlpStep.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlpStep.ColumnCount = 2
        Me.tlpStep.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.Controls.Add(Me.Panel1, 0, 0)
        Me.tlpStep.Controls.Add(Me.Panel2, 1, 0)
        Me.tlpStep.Controls.Add(Me.lblMessage, 0, 1)
        Me.tlpStep.Controls.Add(Me.Panel4, 1, 1)
        Me.tlpStep.Location = New System.Drawing.Point(0, 0)
        Me.tlpStep.Name = "tlpStep"
        Me.tlpStep.RowCount = 2
        Me.tlpStep.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpStep.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpStep.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Controls.Add(Me.PictureBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(384, 193)
        Me.Panel1.TabIndex = 0
        '
        'RadioButton1
        '
        Me.RadioButton1.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadioButton1.Location = New System.Drawing.Point(3, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(376, 22)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "RadioButton1"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.Location = New System.Drawing.Point(5, 34)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(372, 151)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(393, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(384, 193)
        Me.Panel2.TabIndex = 1
        '
        'RadioButton2
        '
        Me.RadioButton2.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadioButton2.Location = New System.Drawing.Point(3, 3)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(376, 22)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "RadioButton2"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Location = New System.Drawing.Point(5, 34)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(372, 151)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'lblMessage
        '
        Me.lblMessage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblMessage.Location = New System.Drawing.Point(3, 202)
        Me.lblMessage.Margin = New System.Windows.Forms.Padding(3)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Padding = New System.Windows.Forms.Padding(3)
        Me.lblMessage.Size = New System.Drawing.Size(384, 193)
        Me.lblMessage.TabIndex = 2
        Me.lblMessage.Text = "Message"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblMonTitle)
        Me.Panel4.Controls.Add(Me.lblMonVal)
        Me.Panel4.Controls.Add(Me.lblMonName)
        Me.Panel4.Controls.Add(Me.lblMonInfo)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(393, 202)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel4.Size = New System.Drawing.Size(384, 193)
        Me.Panel4.TabIndex = 3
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
        'lblMonVal
        '
        Me.lblMonVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMonVal.AutoEllipsis = True
        Me.lblMonVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblMonVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMonVal.Location = New System.Drawing.Point(20, 134)
        Me.lblMonVal.Name = "lblMonVal"
        Me.lblMonVal.Size = New System.Drawing.Size(349, 22)
        Me.lblMonVal.TabIndex = 3
        Me.lblMonVal.Text = "0"
        Me.lblMonVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMonName
        '
        Me.lblMonName.AutoSize = True
        Me.lblMonName.Location = New System.Drawing.Point(15, 114)
        Me.lblMonName.Name = "lblMonName"
        Me.lblMonName.Size = New System.Drawing.Size(72, 12)
        Me.lblMonName.TabIndex = 2
        Me.lblMonName.Text = "MonitorName"
        '
        'lblMonInfo
        '
        Me.lblMonInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMonInfo.Location = New System.Drawing.Point(15, 30)
        Me.lblMonInfo.Name = "lblMonInfo"
        Me.lblMonInfo.Size = New System.Drawing.Size(354, 83)
        Me.lblMonInfo.TabIndex = 1
        Me.lblMonInfo.Text = "Infomation"
        '
        'UscSel2Mon
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscSel2Mon"
        Me.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpStep As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblMonVal As System.Windows.Forms.Label
    Friend WithEvents lblMonName As System.Windows.Forms.Label
    Friend WithEvents lblMonInfo As System.Windows.Forms.Label
    Friend WithEvents lblMonTitle As System.Windows.Forms.Label
    Friend WithEvents lblMessage As Label
End Class
End Namespace
