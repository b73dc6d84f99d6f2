Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscAnaCom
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.picGraph = New System.Windows.Forms.PictureBox()
        Me.lblX_Title = New System.Windows.Forms.Label()
        Me.lblY_Title = New System.Windows.Forms.Label()
        Me.pnlMonitor = New System.Windows.Forms.Panel()
        Me.lblMon2Val = New System.Windows.Forms.Label()
        Me.lblMon2Name = New System.Windows.Forms.Label()
        Me.lblMon1Val = New System.Windows.Forms.Label()
        Me.lblMon1Name = New System.Windows.Forms.Label()
        Me.lblMonInfo = New System.Windows.Forms.Label()
        Me.lblMonTitle = New System.Windows.Forms.Label()
        Me.tlpStep = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.cbxReverse = New System.Windows.Forms.CheckBox()
        Me.tlpValue = New System.Windows.Forms.TableLayoutPanel()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lbl1_1 = New System.Windows.Forms.Label()
        Me.lbl1_2 = New System.Windows.Forms.Label()
        Me.lbl1_3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.pnl2_1 = New System.Windows.Forms.Panel()
        Me.lblInverse_1 = New System.Windows.Forms.Label()
        Me.lbl2_1 = New System.Windows.Forms.Label()
        Me.lblUnit_1 = New System.Windows.Forms.Label()
        Me.pnl2_2 = New System.Windows.Forms.Panel()
        Me.lblInverse_2 = New System.Windows.Forms.Label()
        Me.lbl2_2 = New System.Windows.Forms.Label()
        Me.lblUnit_2 = New System.Windows.Forms.Label()
        Me.pnl2_3 = New System.Windows.Forms.Panel()
        Me.lblInverse_3 = New System.Windows.Forms.Label()
        Me.nud2_3 = New System.Windows.Forms.NumericUpDown()
        Me.lblUnit_3 = New System.Windows.Forms.Label()
        Me.cbxSign = New System.Windows.Forms.CheckBox()
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMonitor.SuspendLayout()
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.tlpValue.SuspendLayout()
        Me.pnl2_1.SuspendLayout()
        Me.pnl2_2.SuspendLayout()
        Me.pnl2_3.SuspendLayout()
        CType(Me.nud2_3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picGraph
        '
        Me.picGraph.BackColor = System.Drawing.Color.White
        Me.picGraph.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.picGraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picGraph.Location = New System.Drawing.Point(0, 0)
        Me.picGraph.Name = "picGraph"
        Me.picGraph.Padding = New System.Windows.Forms.Padding(3)
        Me.picGraph.Size = New System.Drawing.Size(384, 392)
        Me.picGraph.TabIndex = 0
        Me.picGraph.TabStop = False
        '
        'lblX_Title
        '
        Me.lblX_Title.AutoEllipsis = True
        Me.lblX_Title.AutoSize = True
        Me.lblX_Title.BackColor = System.Drawing.Color.White
        Me.lblX_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblX_Title.Location = New System.Drawing.Point(271, 152)
        Me.lblX_Title.Name = "lblX_Title"
        Me.lblX_Title.Padding = New System.Windows.Forms.Padding(3)
        Me.lblX_Title.Size = New System.Drawing.Size(47, 20)
        Me.lblX_Title.TabIndex = 1
        Me.lblX_Title.Text = "X_Title"
        Me.lblX_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblY_Title
        '
        Me.lblY_Title.AutoEllipsis = True
        Me.lblY_Title.AutoSize = True
        Me.lblY_Title.BackColor = System.Drawing.Color.White
        Me.lblY_Title.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblY_Title.Location = New System.Drawing.Point(78, 10)
        Me.lblY_Title.Name = "lblY_Title"
        Me.lblY_Title.Padding = New System.Windows.Forms.Padding(3)
        Me.lblY_Title.Size = New System.Drawing.Size(47, 20)
        Me.lblY_Title.TabIndex = 0
        Me.lblY_Title.Text = "Y_Title"
        Me.lblY_Title.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlMonitor
        '
        Me.pnlMonitor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlMonitor.Controls.Add(Me.lblMon2Val)
        Me.pnlMonitor.Controls.Add(Me.lblMon2Name)
        Me.pnlMonitor.Controls.Add(Me.lblMon1Val)
        Me.pnlMonitor.Controls.Add(Me.lblMon1Name)
        Me.pnlMonitor.Controls.Add(Me.lblMonInfo)
        Me.pnlMonitor.Controls.Add(Me.lblMonTitle)
        Me.pnlMonitor.Location = New System.Drawing.Point(393, 202)
        Me.pnlMonitor.Name = "pnlMonitor"
        Me.pnlMonitor.Padding = New System.Windows.Forms.Padding(3)
        Me.pnlMonitor.Size = New System.Drawing.Size(384, 193)
        Me.pnlMonitor.TabIndex = 2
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
        Me.lblMon2Val.Size = New System.Drawing.Size(349, 22)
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
        Me.lblMon1Val.Size = New System.Drawing.Size(349, 22)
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
        Me.tlpStep.Controls.Add(Me.pnlMonitor, 1, 1)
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
        Me.Panel1.Controls.Add(Me.lblY_Title)
        Me.Panel1.Controls.Add(Me.lblX_Title)
        Me.Panel1.Controls.Add(Me.picGraph)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.tlpStep.SetRowSpan(Me.Panel1, 2)
        Me.Panel1.Size = New System.Drawing.Size(384, 392)
        Me.Panel1.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.cbxReverse)
        Me.Panel2.Controls.Add(Me.tlpValue)
        Me.Panel2.Controls.Add(Me.cbxSign)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(393, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel2.Size = New System.Drawing.Size(384, 193)
        Me.Panel2.TabIndex = 1
        '
        'cbxReverse
        '
        Me.cbxReverse.AutoSize = True
        Me.cbxReverse.Location = New System.Drawing.Point(6, 163)
        Me.cbxReverse.Name = "cbxReverse"
        Me.cbxReverse.Size = New System.Drawing.Size(69, 16)
        Me.cbxReverse.TabIndex = 2
        Me.cbxReverse.Text = "Reversal"
        Me.cbxReverse.UseVisualStyleBackColor = True
        '
        'tlpValue
        '
        Me.tlpValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpValue.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.tlpValue.ColumnCount = 2
        Me.tlpValue.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.tlpValue.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.tlpValue.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tlpValue.Controls.Add(Me.lbl1, 0, 0)
        Me.tlpValue.Controls.Add(Me.lbl1_1, 0, 1)
        Me.tlpValue.Controls.Add(Me.lbl1_2, 0, 2)
        Me.tlpValue.Controls.Add(Me.lbl1_3, 0, 3)
        Me.tlpValue.Controls.Add(Me.lbl2, 1, 0)
        Me.tlpValue.Controls.Add(Me.pnl2_1, 1, 1)
        Me.tlpValue.Controls.Add(Me.pnl2_2, 1, 2)
        Me.tlpValue.Controls.Add(Me.pnl2_3, 1, 3)
        Me.tlpValue.Location = New System.Drawing.Point(3, 3)
        Me.tlpValue.Name = "tlpValue"
        Me.tlpValue.Padding = New System.Windows.Forms.Padding(3)
        Me.tlpValue.RowCount = 4
        Me.tlpValue.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpValue.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpValue.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpValue.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.tlpValue.Size = New System.Drawing.Size(376, 126)
        Me.tlpValue.TabIndex = 0
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(8, 8)
        Me.lbl1.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(38, 12)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "Label1"
        '
        'lbl1_1
        '
        Me.lbl1_1.AutoSize = True
        Me.lbl1_1.Location = New System.Drawing.Point(8, 37)
        Me.lbl1_1.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl1_1.Name = "lbl1_1"
        Me.lbl1_1.Size = New System.Drawing.Size(28, 12)
        Me.lbl1_1.TabIndex = 2
        Me.lbl1_1.Text = "X1 ="
        Me.lbl1_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl1_2
        '
        Me.lbl1_2.AutoSize = True
        Me.lbl1_2.Location = New System.Drawing.Point(8, 66)
        Me.lbl1_2.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl1_2.Name = "lbl1_2"
        Me.lbl1_2.Size = New System.Drawing.Size(28, 12)
        Me.lbl1_2.TabIndex = 4
        Me.lbl1_2.Text = "X2 ="
        Me.lbl1_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl1_3
        '
        Me.lbl1_3.AutoSize = True
        Me.lbl1_3.Location = New System.Drawing.Point(8, 95)
        Me.lbl1_3.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl1_3.Name = "lbl1_3"
        Me.lbl1_3.Size = New System.Drawing.Size(28, 12)
        Me.lbl1_3.TabIndex = 6
        Me.lbl1_3.Text = "X3 ="
        Me.lbl1_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(137, 8)
        Me.lbl2.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(38, 12)
        Me.lbl2.TabIndex = 1
        Me.lbl2.Text = "Label2"
        '
        'pnl2_1
        '
        Me.pnl2_1.Controls.Add(Me.lblInverse_1)
        Me.pnl2_1.Controls.Add(Me.lbl2_1)
        Me.pnl2_1.Controls.Add(Me.lblUnit_1)
        Me.pnl2_1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl2_1.Location = New System.Drawing.Point(134, 34)
        Me.pnl2_1.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl2_1.Name = "pnl2_1"
        Me.pnl2_1.Size = New System.Drawing.Size(237, 27)
        Me.pnl2_1.TabIndex = 3
        '
        'lblInverse_1
        '
        Me.lblInverse_1.AutoSize = True
        Me.lblInverse_1.Location = New System.Drawing.Point(3, 5)
        Me.lblInverse_1.Name = "lblInverse_1"
        Me.lblInverse_1.Size = New System.Drawing.Size(11, 12)
        Me.lblInverse_1.TabIndex = 0
        Me.lblInverse_1.Text = "-"
        Me.lblInverse_1.Visible = False
        '
        'lbl2_1
        '
        Me.lbl2_1.AutoSize = True
        Me.lbl2_1.Location = New System.Drawing.Point(25, 3)
        Me.lbl2_1.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl2_1.Name = "lbl2_1"
        Me.lbl2_1.Size = New System.Drawing.Size(18, 12)
        Me.lbl2_1.TabIndex = 1
        Me.lbl2_1.Text = "Y1"
        Me.lbl2_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnit_1
        '
        Me.lblUnit_1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnit_1.AutoSize = True
        Me.lblUnit_1.Location = New System.Drawing.Point(155, 5)
        Me.lblUnit_1.Margin = New System.Windows.Forms.Padding(3)
        Me.lblUnit_1.Name = "lblUnit_1"
        Me.lblUnit_1.Size = New System.Drawing.Size(34, 12)
        Me.lblUnit_1.TabIndex = 2
        Me.lblUnit_1.Text = "[Unit]"
        Me.lblUnit_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl2_2
        '
        Me.pnl2_2.Controls.Add(Me.lblInverse_2)
        Me.pnl2_2.Controls.Add(Me.lbl2_2)
        Me.pnl2_2.Controls.Add(Me.lblUnit_2)
        Me.pnl2_2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl2_2.Location = New System.Drawing.Point(134, 63)
        Me.pnl2_2.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl2_2.Name = "pnl2_2"
        Me.pnl2_2.Size = New System.Drawing.Size(237, 27)
        Me.pnl2_2.TabIndex = 5
        '
        'lblInverse_2
        '
        Me.lblInverse_2.AutoSize = True
        Me.lblInverse_2.Location = New System.Drawing.Point(3, 5)
        Me.lblInverse_2.Name = "lblInverse_2"
        Me.lblInverse_2.Size = New System.Drawing.Size(11, 12)
        Me.lblInverse_2.TabIndex = 0
        Me.lblInverse_2.Text = "-"
        Me.lblInverse_2.Visible = False
        '
        'lbl2_2
        '
        Me.lbl2_2.AutoSize = True
        Me.lbl2_2.Location = New System.Drawing.Point(25, 3)
        Me.lbl2_2.Margin = New System.Windows.Forms.Padding(3)
        Me.lbl2_2.Name = "lbl2_2"
        Me.lbl2_2.Size = New System.Drawing.Size(18, 12)
        Me.lbl2_2.TabIndex = 1
        Me.lbl2_2.Text = "Y2"
        Me.lbl2_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblUnit_2
        '
        Me.lblUnit_2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnit_2.AutoSize = True
        Me.lblUnit_2.Location = New System.Drawing.Point(155, 5)
        Me.lblUnit_2.Margin = New System.Windows.Forms.Padding(3)
        Me.lblUnit_2.Name = "lblUnit_2"
        Me.lblUnit_2.Size = New System.Drawing.Size(34, 12)
        Me.lblUnit_2.TabIndex = 2
        Me.lblUnit_2.Text = "[Unit]"
        Me.lblUnit_2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnl2_3
        '
        Me.pnl2_3.Controls.Add(Me.lblInverse_3)
        Me.pnl2_3.Controls.Add(Me.nud2_3)
        Me.pnl2_3.Controls.Add(Me.lblUnit_3)
        Me.pnl2_3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl2_3.Location = New System.Drawing.Point(134, 92)
        Me.pnl2_3.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl2_3.Name = "pnl2_3"
        Me.pnl2_3.Size = New System.Drawing.Size(237, 29)
        Me.pnl2_3.TabIndex = 7
        '
        'lblInverse_3
        '
        Me.lblInverse_3.AutoSize = True
        Me.lblInverse_3.Location = New System.Drawing.Point(3, 5)
        Me.lblInverse_3.Name = "lblInverse_3"
        Me.lblInverse_3.Size = New System.Drawing.Size(11, 12)
        Me.lblInverse_3.TabIndex = 0
        Me.lblInverse_3.Text = "-"
        Me.lblInverse_3.Visible = False
        '
        'nud2_3
        '
        Me.nud2_3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nud2_3.Location = New System.Drawing.Point(25, 3)
        Me.nud2_3.Name = "nud2_3"
        Me.nud2_3.Size = New System.Drawing.Size(115, 19)
        Me.nud2_3.TabIndex = 1
        '
        'lblUnit_3
        '
        Me.lblUnit_3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUnit_3.AutoSize = True
        Me.lblUnit_3.Location = New System.Drawing.Point(155, 5)
        Me.lblUnit_3.Margin = New System.Windows.Forms.Padding(3)
        Me.lblUnit_3.Name = "lblUnit_3"
        Me.lblUnit_3.Size = New System.Drawing.Size(34, 12)
        Me.lblUnit_3.TabIndex = 2
        Me.lblUnit_3.Text = "[Unit]"
        Me.lblUnit_3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxSign
        '
        Me.cbxSign.AutoSize = True
        Me.cbxSign.Location = New System.Drawing.Point(6, 135)
        Me.cbxSign.Name = "cbxSign"
        Me.cbxSign.Size = New System.Drawing.Size(50, 16)
        Me.cbxSign.TabIndex = 1
        Me.cbxSign.Text = "SIGN"
        Me.cbxSign.UseVisualStyleBackColor = True
        '
        'UscAnaCom
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscAnaCom"
        Me.Size = New System.Drawing.Size(780, 398)
        CType(Me.picGraph, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMonitor.ResumeLayout(False)
        Me.pnlMonitor.PerformLayout()
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.tlpValue.ResumeLayout(False)
        Me.tlpValue.PerformLayout()
        Me.pnl2_1.ResumeLayout(False)
        Me.pnl2_1.PerformLayout()
        Me.pnl2_2.ResumeLayout(False)
        Me.pnl2_2.PerformLayout()
        Me.pnl2_3.ResumeLayout(False)
        Me.pnl2_3.PerformLayout()
        CType(Me.nud2_3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents picGraph As System.Windows.Forms.PictureBox
    Friend WithEvents lblX_Title As System.Windows.Forms.Label
    Friend WithEvents lblY_Title As System.Windows.Forms.Label
    Friend WithEvents tlpStep As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents pnlMonitor As System.Windows.Forms.Panel
    Friend WithEvents lblMon2Val As System.Windows.Forms.Label
    Friend WithEvents lblMon2Name As System.Windows.Forms.Label
    Friend WithEvents lblMon1Val As System.Windows.Forms.Label
    Friend WithEvents lblMon1Name As System.Windows.Forms.Label
    Friend WithEvents lblMonTitle As System.Windows.Forms.Label
    Friend WithEvents lblMonInfo As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents tlpValue As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl1_1 As System.Windows.Forms.Label
    Friend WithEvents lbl1_2 As System.Windows.Forms.Label
    Friend WithEvents lbl1_3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents pnl2_1 As System.Windows.Forms.Panel
    Friend WithEvents lblInverse_1 As System.Windows.Forms.Label
    Friend WithEvents lbl2_1 As System.Windows.Forms.Label
    Friend WithEvents lblUnit_1 As System.Windows.Forms.Label
    Friend WithEvents pnl2_2 As System.Windows.Forms.Panel
    Friend WithEvents lblInverse_2 As System.Windows.Forms.Label
    Friend WithEvents lbl2_2 As System.Windows.Forms.Label
    Friend WithEvents lblUnit_2 As System.Windows.Forms.Label
    Friend WithEvents pnl2_3 As System.Windows.Forms.Panel
    Friend WithEvents lblInverse_3 As System.Windows.Forms.Label
    Friend WithEvents nud2_3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblUnit_3 As System.Windows.Forms.Label
    Friend WithEvents cbxReverse As System.Windows.Forms.CheckBox
    Friend WithEvents cbxSign As System.Windows.Forms.CheckBox

End Class
End Namespace
