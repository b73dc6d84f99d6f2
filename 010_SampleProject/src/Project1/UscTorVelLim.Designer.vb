Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscTorVelLim
    Inherits System.Windows.Forms.UserControl

    'UserControl は Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.pnlMember1 = New System.Windows.Forms.Panel
        Me.lbl1PpsUnit = New System.Windows.Forms.Label
        Me.nud1LimVal = New System.Windows.Forms.NumericUpDown
        Me.lbl1Lim = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.pnlMember2 = New System.Windows.Forms.Panel
        Me.lbl2LimNegUnit = New System.Windows.Forms.Label
        Me.nud2LimNegVal = New System.Windows.Forms.NumericUpDown
        Me.lbl2LimNeg = New System.Windows.Forms.Label
        Me.lbl2LimPosUnit = New System.Windows.Forms.Label
        Me.nud2LimPosVal = New System.Windows.Forms.NumericUpDown
        Me.lbl2LimPos = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.PictureBox3 = New System.Windows.Forms.PictureBox
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMember1.SuspendLayout()
        CType(Me.nud1LimVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.pnlMember2.SuspendLayout()
        CType(Me.nud2LimNegVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud2LimPosVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Controls.Add(Me.pnlMember1)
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
        'pnlMember1
        '
        Me.pnlMember1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMember1.Controls.Add(Me.lbl1PpsUnit)
        Me.pnlMember1.Controls.Add(Me.nud1LimVal)
        Me.pnlMember1.Controls.Add(Me.lbl1Lim)
        Me.pnlMember1.Location = New System.Drawing.Point(6, 34)
        Me.pnlMember1.Name = "pnlMember1"
        Me.pnlMember1.Size = New System.Drawing.Size(370, 151)
        Me.pnlMember1.TabIndex = 1
        '
        'lbl1PpsUnit
        '
        Me.lbl1PpsUnit.AutoSize = True
        Me.lbl1PpsUnit.Location = New System.Drawing.Point(200, 52)
        Me.lbl1PpsUnit.Name = "lbl1PpsUnit"
        Me.lbl1PpsUnit.Size = New System.Drawing.Size(26, 12)
        Me.lbl1PpsUnit.TabIndex = 2
        Me.lbl1PpsUnit.Text = "Unit"
        '
        'nud1LimVal
        '
        Me.nud1LimVal.Location = New System.Drawing.Point(19, 50)
        Me.nud1LimVal.Name = "nud1LimVal"
        Me.nud1LimVal.Size = New System.Drawing.Size(170, 19)
        Me.nud1LimVal.TabIndex = 1
        '
        'lbl1Lim
        '
        Me.lbl1Lim.AutoSize = True
        Me.lbl1Lim.Location = New System.Drawing.Point(14, 25)
        Me.lbl1Lim.Name = "lbl1Lim"
        Me.lbl1Lim.Size = New System.Drawing.Size(40, 12)
        Me.lbl1Lim.TabIndex = 0
        Me.lbl1Lim.Text = "Value1"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Controls.Add(Me.pnlMember2)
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
        'pnlMember2
        '
        Me.pnlMember2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMember2.Controls.Add(Me.lbl2LimNegUnit)
        Me.pnlMember2.Controls.Add(Me.nud2LimNegVal)
        Me.pnlMember2.Controls.Add(Me.lbl2LimNeg)
        Me.pnlMember2.Controls.Add(Me.lbl2LimPosUnit)
        Me.pnlMember2.Controls.Add(Me.nud2LimPosVal)
        Me.pnlMember2.Controls.Add(Me.lbl2LimPos)
        Me.pnlMember2.Location = New System.Drawing.Point(6, 34)
        Me.pnlMember2.Name = "pnlMember2"
        Me.pnlMember2.Size = New System.Drawing.Size(370, 151)
        Me.pnlMember2.TabIndex = 1
        '
        'lbl2LimNegUnit
        '
        Me.lbl2LimNegUnit.AutoSize = True
        Me.lbl2LimNegUnit.Location = New System.Drawing.Point(200, 102)
        Me.lbl2LimNegUnit.Name = "lbl2LimNegUnit"
        Me.lbl2LimNegUnit.Size = New System.Drawing.Size(26, 12)
        Me.lbl2LimNegUnit.TabIndex = 5
        Me.lbl2LimNegUnit.Text = "Unit"
        '
        'nud2LimNegVal
        '
        Me.nud2LimNegVal.Location = New System.Drawing.Point(19, 100)
        Me.nud2LimNegVal.Name = "nud2LimNegVal"
        Me.nud2LimNegVal.Size = New System.Drawing.Size(170, 19)
        Me.nud2LimNegVal.TabIndex = 4
        '
        'lbl2LimNeg
        '
        Me.lbl2LimNeg.AutoSize = True
        Me.lbl2LimNeg.Location = New System.Drawing.Point(14, 80)
        Me.lbl2LimNeg.Name = "lbl2LimNeg"
        Me.lbl2LimNeg.Size = New System.Drawing.Size(40, 12)
        Me.lbl2LimNeg.TabIndex = 3
        Me.lbl2LimNeg.Text = "Value3"
        '
        'lbl2LimPosUnit
        '
        Me.lbl2LimPosUnit.AutoSize = True
        Me.lbl2LimPosUnit.Location = New System.Drawing.Point(200, 52)
        Me.lbl2LimPosUnit.Name = "lbl2LimPosUnit"
        Me.lbl2LimPosUnit.Size = New System.Drawing.Size(26, 12)
        Me.lbl2LimPosUnit.TabIndex = 2
        Me.lbl2LimPosUnit.Text = "Unit"
        '
        'nud2LimPosVal
        '
        Me.nud2LimPosVal.Location = New System.Drawing.Point(19, 50)
        Me.nud2LimPosVal.Name = "nud2LimPosVal"
        Me.nud2LimPosVal.Size = New System.Drawing.Size(170, 19)
        Me.nud2LimPosVal.TabIndex = 1
        '
        'lbl2LimPos
        '
        Me.lbl2LimPos.AutoSize = True
        Me.lbl2LimPos.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl2LimPos.Location = New System.Drawing.Point(14, 25)
        Me.lbl2LimPos.Name = "lbl2LimPos"
        Me.lbl2LimPos.Size = New System.Drawing.Size(40, 12)
        Me.lbl2LimPos.TabIndex = 0
        Me.lbl2LimPos.Text = "Value2"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.PictureBox3)
        Me.Panel3.Controls.Add(Me.RadioButton3)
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
        Me.PictureBox3.Location = New System.Drawing.Point(5, 34)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(372, 151)
        Me.PictureBox3.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'RadioButton3
        '
        Me.RadioButton3.Appearance = System.Windows.Forms.Appearance.Button
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Dock = System.Windows.Forms.DockStyle.Top
        Me.RadioButton3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RadioButton3.Location = New System.Drawing.Point(3, 3)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(376, 22)
        Me.RadioButton3.TabIndex = 0
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "RadioButton3"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'UscTorVelLim
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscTorVelLim"
        Me.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlMember1.ResumeLayout(False)
        Me.pnlMember1.PerformLayout()
        CType(Me.nud1LimVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.pnlMember2.ResumeLayout(False)
        Me.pnlMember2.PerformLayout()
        CType(Me.nud2LimNegVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud2LimPosVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpStep As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents nud1LimVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl1PpsUnit As System.Windows.Forms.Label
    Friend WithEvents lbl1Lim As System.Windows.Forms.Label
    Friend WithEvents lbl2LimNegUnit As System.Windows.Forms.Label
    Friend WithEvents nud2LimNegVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl2LimNeg As System.Windows.Forms.Label
    Friend WithEvents nud2LimPosVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents lbl2LimPosUnit As System.Windows.Forms.Label
    Friend WithEvents pnlMember1 As System.Windows.Forms.Panel
    Friend WithEvents pnlMember2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents lbl2LimPos As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox

End Class
End Namespace
