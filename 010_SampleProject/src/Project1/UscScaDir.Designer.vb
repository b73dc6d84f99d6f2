Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscScaDir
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

    'Windows フォーム デザイナに必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナに必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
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
        Me.chkReset = New System.Windows.Forms.CheckBox()
        Me.lblMon2Val = New System.Windows.Forms.Label()
        Me.lblMon2Name = New System.Windows.Forms.Label()
        Me.lblMon1Val = New System.Windows.Forms.Label()
        Me.lblMon1Name = New System.Windows.Forms.Label()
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
        Me.Panel4.Controls.Add(Me.chkReset)
        Me.Panel4.Controls.Add(Me.lblMon2Val)
        Me.Panel4.Controls.Add(Me.lblMon2Name)
        Me.Panel4.Controls.Add(Me.lblMon1Val)
        Me.Panel4.Controls.Add(Me.lblMon1Name)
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
        'chkReset
        '
        Me.chkReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkReset.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkReset.BackColor = System.Drawing.SystemColors.Control
        Me.chkReset.Location = New System.Drawing.Point(274, 161)
        Me.chkReset.Name = "chkReset"
        Me.chkReset.Size = New System.Drawing.Size(95, 29)
        Me.chkReset.TabIndex = 6
        Me.chkReset.Text = "Reset"
        Me.chkReset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkReset.UseVisualStyleBackColor = True
        '
        'lblMon2Val
        '
        Me.lblMon2Val.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMon2Val.AutoEllipsis = True
        Me.lblMon2Val.BackColor = System.Drawing.SystemColors.Control
        Me.lblMon2Val.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMon2Val.Location = New System.Drawing.Point(20, 164)
        Me.lblMon2Val.Name = "lblMon2Val"
        Me.lblMon2Val.Size = New System.Drawing.Size(239, 22)
        Me.lblMon2Val.TabIndex = 5
        Me.lblMon2Val.Text = "0"
        Me.lblMon2Val.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMon2Name
        '
        Me.lblMon2Name.AutoSize = True
        Me.lblMon2Name.Location = New System.Drawing.Point(15, 144)
        Me.lblMon2Name.Name = "lblMon2Name"
        Me.lblMon2Name.Size = New System.Drawing.Size(78, 12)
        Me.lblMon2Name.TabIndex = 4
        Me.lblMon2Name.Text = "Monitor2Name"
        '
        'lblMon1Val
        '
        Me.lblMon1Val.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMon1Val.AutoEllipsis = True
        Me.lblMon1Val.BackColor = System.Drawing.SystemColors.Control
        Me.lblMon1Val.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMon1Val.Location = New System.Drawing.Point(20, 114)
        Me.lblMon1Val.Name = "lblMon1Val"
        Me.lblMon1Val.Size = New System.Drawing.Size(239, 22)
        Me.lblMon1Val.TabIndex = 3
        Me.lblMon1Val.Text = "0"
        Me.lblMon1Val.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblMon1Name
        '
        Me.lblMon1Name.AutoSize = True
        Me.lblMon1Name.Location = New System.Drawing.Point(15, 94)
        Me.lblMon1Name.Name = "lblMon1Name"
        Me.lblMon1Name.Size = New System.Drawing.Size(78, 12)
        Me.lblMon1Name.TabIndex = 2
        Me.lblMon1Name.Text = "Monitor1Name"
        '
        'lblMonInfo
        '
        Me.lblMonInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMonInfo.Location = New System.Drawing.Point(15, 30)
        Me.lblMonInfo.Name = "lblMonInfo"
        Me.lblMonInfo.Size = New System.Drawing.Size(354, 67)
        Me.lblMonInfo.TabIndex = 1
        Me.lblMonInfo.Text = "Infomation"
        '
        'UscScaDir
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscScaDir"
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
    Friend WithEvents Panel4 As Panel
    Friend WithEvents lblMon1Val As Label
    Friend WithEvents lblMon1Name As Label
    Friend WithEvents lblMonInfo As Label
    Friend WithEvents lblMonTitle As Label
    Friend WithEvents lblMon2Val As Label
    Friend WithEvents lblMon2Name As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents chkReset As CheckBox
End Class
End Namespace
