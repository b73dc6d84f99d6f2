Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UscEncTyp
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
        Me.lblTypeNoOff = New System.Windows.Forms.Label()
        Me.lblTypeNoOn = New System.Windows.Forms.Label()
        Me.cobType = New System.Windows.Forms.ComboBox()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.tlpStep.SuspendLayout()
        Me.Panel1.SuspendLayout()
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
        Me.Panel1.Controls.Add(Me.lblTypeNoOff)
        Me.Panel1.Controls.Add(Me.lblTypeNoOn)
        Me.Panel1.Controls.Add(Me.cobType)
        Me.Panel1.Controls.Add(Me.lblInfo)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(384, 193)
        Me.Panel1.TabIndex = 0
        '
        'lblTypeNoOff
        '
        Me.lblTypeNoOff.AutoSize = True
        Me.lblTypeNoOff.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Underline)
        Me.lblTypeNoOff.Location = New System.Drawing.Point(91, 122)
        Me.lblTypeNoOff.Name = "lblTypeNoOff"
        Me.lblTypeNoOff.Size = New System.Drawing.Size(208, 27)
        Me.lblTypeNoOff.TabIndex = 3
        Me.lblTypeNoOff.Text = "Ex) MSDE022G1A"
        '
        'lblTypeNoOn
        '
        Me.lblTypeNoOn.AutoSize = True
        Me.lblTypeNoOn.Font = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Underline)
        Me.lblTypeNoOn.Location = New System.Drawing.Point(91, 122)
        Me.lblTypeNoOn.Name = "lblTypeNoOn"
        Me.lblTypeNoOn.Size = New System.Drawing.Size(188, 27)
        Me.lblTypeNoOn.TabIndex = 2
        Me.lblTypeNoOn.Text = "MSDE012G1Axx"
        '
        'cobType
        '
        Me.cobType.Dock = System.Windows.Forms.DockStyle.Top
        Me.cobType.FormattingEnabled = True
        Me.cobType.Location = New System.Drawing.Point(3, 3)
        Me.cobType.Name = "cobType"
        Me.cobType.Size = New System.Drawing.Size(376, 20)
        Me.cobType.TabIndex = 0
        '
        'lblInfo
        '
        Me.lblInfo.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblInfo.Location = New System.Drawing.Point(20, 49)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(344, 40)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Text = "AutoMessage"
        '
        'UscEncTyp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.tlpStep)
        Me.Name = "UscEncTyp"
        Me.Size = New System.Drawing.Size(780, 398)
        Me.tlpStep.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpStep As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblTypeNoOn As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cobType As System.Windows.Forms.ComboBox
    Friend WithEvents lblTypeNoOff As System.Windows.Forms.Label

End Class
End Namespace
