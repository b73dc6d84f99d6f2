Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscEleGear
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
        Me.pnlMember1 = New System.Windows.Forms.Panel()
        Me.nud1Value = New System.Windows.Forms.NumericUpDown()
        Me.lbl1Name = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.lblNumerator = New System.Windows.Forms.Panel()
        Me.lbl2DenominatorUnit = New System.Windows.Forms.Label()
        Me.nud2Denominator = New System.Windows.Forms.NumericUpDown()
        Me.lbl2Denominator = New System.Windows.Forms.Label()
        Me.lbl2NumeratorUnit = New System.Windows.Forms.Label()
        Me.nud2Numerator = New System.Windows.Forms.NumericUpDown()
        Me.lbl2Numerator = New System.Windows.Forms.Label()
        Me.lbl2Info = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.lblCalcRatioVal = New System.Windows.Forms.Label()
        Me.lblCalcRatio = New System.Windows.Forms.Label()
        Me.lblRatioInfo = New System.Windows.Forms.Label()
        Me.lblRatioTitle = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lblCalcRpm = New System.Windows.Forms.Label()
        Me.lblCalcPps = New System.Windows.Forms.Label()
        Me.lblCalcRpmVal = New System.Windows.Forms.Label()
        Me.nudCalcPpsVal = New System.Windows.Forms.NumericUpDown()
        Me.lblCalcPpsRpm = New System.Windows.Forms.Label()
        Me.lblRpmInfo = New System.Windows.Forms.Label()
        Me.lblRpmTitle = New System.Windows.Forms.Label()
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.pnlMember1.SuspendLayout()
        CType(Me.nud1Value, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.lblNumerator.SuspendLayout()
        CType(Me.nud2Denominator, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nud2Numerator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.nudCalcPpsVal, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlMember1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlMember1.Controls.Add(Me.nud1Value)
        Me.pnlMember1.Controls.Add(Me.lbl1Name)
        Me.pnlMember1.Location = New System.Drawing.Point(6, 34)
        Me.pnlMember1.Name = "pnlMember1"
        Me.pnlMember1.Size = New System.Drawing.Size(370, 151)
        Me.pnlMember1.TabIndex = 1
        '
        'nud1Value
        '
        Me.nud1Value.Location = New System.Drawing.Point(19, 50)
        Me.nud1Value.Name = "nud1Value"
        Me.nud1Value.Size = New System.Drawing.Size(170, 19)
        Me.nud1Value.TabIndex = 1
        '
        'lbl1Name
        '
        Me.lbl1Name.AutoSize = True
        Me.lbl1Name.Location = New System.Drawing.Point(14, 25)
        Me.lbl1Name.Name = "lbl1Name"
        Me.lbl1Name.Size = New System.Drawing.Size(40, 12)
        Me.lbl1Name.TabIndex = 0
        Me.lbl1Name.Text = "Name1"
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.RadioButton2)
        Me.Panel2.Controls.Add(Me.lblNumerator)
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
        'lblNumerator
        '
        Me.lblNumerator.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lblNumerator.Controls.Add(Me.lbl2DenominatorUnit)
        Me.lblNumerator.Controls.Add(Me.nud2Denominator)
        Me.lblNumerator.Controls.Add(Me.lbl2Denominator)
        Me.lblNumerator.Controls.Add(Me.lbl2NumeratorUnit)
        Me.lblNumerator.Controls.Add(Me.nud2Numerator)
        Me.lblNumerator.Controls.Add(Me.lbl2Numerator)
        Me.lblNumerator.Controls.Add(Me.lbl2Info)
        Me.lblNumerator.Location = New System.Drawing.Point(6, 34)
        Me.lblNumerator.Name = "lblNumerator"
        Me.lblNumerator.Size = New System.Drawing.Size(370, 151)
        Me.lblNumerator.TabIndex = 1
        '
        'lbl2DenominatorUnit
        '
        Me.lbl2DenominatorUnit.AutoSize = True
        Me.lbl2DenominatorUnit.Location = New System.Drawing.Point(222, 112)
        Me.lbl2DenominatorUnit.Name = "lbl2DenominatorUnit"
        Me.lbl2DenominatorUnit.Size = New System.Drawing.Size(77, 12)
        Me.lbl2DenominatorUnit.TabIndex = 6
        Me.lbl2DenominatorUnit.Text = "(Denominator)"
        '
        'nud2Denominator
        '
        Me.nud2Denominator.Location = New System.Drawing.Point(45, 110)
        Me.nud2Denominator.Name = "nud2Denominator"
        Me.nud2Denominator.Size = New System.Drawing.Size(170, 19)
        Me.nud2Denominator.TabIndex = 5
        '
        'lbl2Denominator
        '
        Me.lbl2Denominator.AutoSize = True
        Me.lbl2Denominator.Location = New System.Drawing.Point(14, 112)
        Me.lbl2Denominator.Name = "lbl2Denominator"
        Me.lbl2Denominator.Size = New System.Drawing.Size(19, 12)
        Me.lbl2Denominator.TabIndex = 4
        Me.lbl2Denominator.Text = "D="
        '
        'lbl2NumeratorUnit
        '
        Me.lbl2NumeratorUnit.AutoSize = True
        Me.lbl2NumeratorUnit.Location = New System.Drawing.Point(222, 72)
        Me.lbl2NumeratorUnit.Name = "lbl2NumeratorUnit"
        Me.lbl2NumeratorUnit.Size = New System.Drawing.Size(66, 12)
        Me.lbl2NumeratorUnit.TabIndex = 3
        Me.lbl2NumeratorUnit.Text = "(Numerator)"
        '
        'nud2Numerator
        '
        Me.nud2Numerator.Location = New System.Drawing.Point(45, 70)
        Me.nud2Numerator.Name = "nud2Numerator"
        Me.nud2Numerator.Size = New System.Drawing.Size(170, 19)
        Me.nud2Numerator.TabIndex = 2
        '
        'lbl2Numerator
        '
        Me.lbl2Numerator.AutoSize = True
        Me.lbl2Numerator.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lbl2Numerator.Location = New System.Drawing.Point(14, 72)
        Me.lbl2Numerator.Name = "lbl2Numerator"
        Me.lbl2Numerator.Size = New System.Drawing.Size(19, 12)
        Me.lbl2Numerator.TabIndex = 1
        Me.lbl2Numerator.Text = "N="
        '
        'lbl2Info
        '
        Me.lbl2Info.Location = New System.Drawing.Point(14, 10)
        Me.lbl2Info.Name = "lbl2Info"
        Me.lbl2Info.Size = New System.Drawing.Size(343, 60)
        Me.lbl2Info.TabIndex = 0
        Me.lbl2Info.Text = "Infomation2"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lblCalcRatioVal)
        Me.Panel3.Controls.Add(Me.lblCalcRatio)
        Me.Panel3.Controls.Add(Me.lblRatioInfo)
        Me.Panel3.Controls.Add(Me.lblRatioTitle)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 202)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel3.Size = New System.Drawing.Size(384, 193)
        Me.Panel3.TabIndex = 2
        '
        'lblCalcRatioVal
        '
        Me.lblCalcRatioVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCalcRatioVal.AutoEllipsis = True
        Me.lblCalcRatioVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalcRatioVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCalcRatioVal.Location = New System.Drawing.Point(20, 134)
        Me.lblCalcRatioVal.Name = "lblCalcRatioVal"
        Me.lblCalcRatioVal.Size = New System.Drawing.Size(349, 22)
        Me.lblCalcRatioVal.TabIndex = 3
        Me.lblCalcRatioVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblCalcRatio
        '
        Me.lblCalcRatio.AutoSize = True
        Me.lblCalcRatio.Location = New System.Drawing.Point(15, 114)
        Me.lblCalcRatio.Name = "lblCalcRatio"
        Me.lblCalcRatio.Size = New System.Drawing.Size(32, 12)
        Me.lblCalcRatio.TabIndex = 2
        Me.lblCalcRatio.Text = "Ratio"
        '
        'lblRatioInfo
        '
        Me.lblRatioInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRatioInfo.Location = New System.Drawing.Point(15, 30)
        Me.lblRatioInfo.Name = "lblRatioInfo"
        Me.lblRatioInfo.Size = New System.Drawing.Size(354, 83)
        Me.lblRatioInfo.TabIndex = 1
        Me.lblRatioInfo.Text = "Message"
        '
        'lblRatioTitle
        '
        Me.lblRatioTitle.AutoSize = True
        Me.lblRatioTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRatioTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblRatioTitle.Name = "lblRatioTitle"
        Me.lblRatioTitle.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.lblRatioTitle.Size = New System.Drawing.Size(45, 14)
        Me.lblRatioTitle.TabIndex = 0
        Me.lblRatioTitle.Text = "Check"
        Me.lblRatioTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lblCalcRpm)
        Me.Panel4.Controls.Add(Me.lblCalcPps)
        Me.Panel4.Controls.Add(Me.lblCalcRpmVal)
        Me.Panel4.Controls.Add(Me.nudCalcPpsVal)
        Me.Panel4.Controls.Add(Me.lblCalcPpsRpm)
        Me.Panel4.Controls.Add(Me.lblRpmInfo)
        Me.Panel4.Controls.Add(Me.lblRpmTitle)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(393, 202)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel4.Size = New System.Drawing.Size(384, 193)
        Me.Panel4.TabIndex = 3
        '
        'lblCalcRpm
        '
        Me.lblCalcRpm.AutoSize = True
        Me.lblCalcRpm.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCalcRpm.Location = New System.Drawing.Point(20, 166)
        Me.lblCalcRpm.Name = "lblCalcRpm"
        Me.lblCalcRpm.Size = New System.Drawing.Size(19, 12)
        Me.lblCalcRpm.TabIndex = 8
        Me.lblCalcRpm.Text = "N="
        '
        'lblCalcPps
        '
        Me.lblCalcPps.AutoSize = True
        Me.lblCalcPps.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCalcPps.Location = New System.Drawing.Point(20, 136)
        Me.lblCalcPps.Name = "lblCalcPps"
        Me.lblCalcPps.Size = New System.Drawing.Size(18, 12)
        Me.lblCalcPps.TabIndex = 7
        Me.lblCalcPps.Text = "F="
        '
        'lblCalcRpmVal
        '
        Me.lblCalcRpmVal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblCalcRpmVal.AutoEllipsis = True
        Me.lblCalcRpmVal.BackColor = System.Drawing.SystemColors.Control
        Me.lblCalcRpmVal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblCalcRpmVal.Location = New System.Drawing.Point(51, 164)
        Me.lblCalcRpmVal.Name = "lblCalcRpmVal"
        Me.lblCalcRpmVal.Size = New System.Drawing.Size(317, 22)
        Me.lblCalcRpmVal.TabIndex = 4
        Me.lblCalcRpmVal.Text = "0"
        Me.lblCalcRpmVal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'nudCalcPpsVal
        '
        Me.nudCalcPpsVal.Location = New System.Drawing.Point(51, 134)
        Me.nudCalcPpsVal.Name = "nudCalcPpsVal"
        Me.nudCalcPpsVal.Size = New System.Drawing.Size(100, 19)
        Me.nudCalcPpsVal.TabIndex = 3
        '
        'lblCalcPpsRpm
        '
        Me.lblCalcPpsRpm.AutoSize = True
        Me.lblCalcPpsRpm.Location = New System.Drawing.Point(15, 114)
        Me.lblCalcPpsRpm.Name = "lblCalcPpsRpm"
        Me.lblCalcPpsRpm.Size = New System.Drawing.Size(90, 12)
        Me.lblCalcPpsRpm.TabIndex = 2
        Me.lblCalcPpsRpm.Text = "CheckInfomation"
        '
        'lblRpmInfo
        '
        Me.lblRpmInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRpmInfo.Location = New System.Drawing.Point(15, 30)
        Me.lblRpmInfo.Name = "lblRpmInfo"
        Me.lblRpmInfo.Size = New System.Drawing.Size(354, 83)
        Me.lblRpmInfo.TabIndex = 1
        Me.lblRpmInfo.Text = "Message"
        '
        'lblRpmTitle
        '
        Me.lblRpmTitle.AutoSize = True
        Me.lblRpmTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRpmTitle.Location = New System.Drawing.Point(3, 3)
        Me.lblRpmTitle.Name = "lblRpmTitle"
        Me.lblRpmTitle.Padding = New System.Windows.Forms.Padding(3, 0, 3, 0)
        Me.lblRpmTitle.Size = New System.Drawing.Size(45, 14)
        Me.lblRpmTitle.TabIndex = 0
        Me.lblRpmTitle.Text = "Check"
        Me.lblRpmTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UscEleGear
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscEleGear"
        Me.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlMember1.ResumeLayout(False)
        Me.pnlMember1.PerformLayout()
        CType(Me.nud1Value, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.lblNumerator.ResumeLayout(False)
        Me.lblNumerator.PerformLayout()
        CType(Me.nud2Denominator, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nud2Numerator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.nudCalcPpsVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpStep As TableLayoutPanel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents lblCalcRatio As Label
    Friend WithEvents lblCalcRpmVal As Label
    Friend WithEvents lblCalcRatioVal As Label
    Friend WithEvents lblCalcPpsRpm As Label
    Friend WithEvents nudCalcPpsVal As NumericUpDown
    Friend WithEvents nud1Value As NumericUpDown
    Friend WithEvents lbl1Name As Label
    Friend WithEvents lbl2DenominatorUnit As Label
    Friend WithEvents nud2Denominator As NumericUpDown
    Friend WithEvents lbl2Denominator As Label
    Friend WithEvents nud2Numerator As NumericUpDown
    Friend WithEvents lbl2Info As Label
    Friend WithEvents lbl2NumeratorUnit As Label
    Friend WithEvents pnlMember1 As Panel
    Friend WithEvents lblNumerator As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents lbl2Numerator As Label
    Friend WithEvents lblRatioInfo As Label
    Friend WithEvents lblRpmTitle As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents lblRatioTitle As Label
    Friend WithEvents lblRpmInfo As Label
    Friend WithEvents lblCalcPps As Label
    Friend WithEvents lblCalcRpm As Label
End Class
End Namespace
