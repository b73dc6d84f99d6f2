Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmLzfOverWrite
#Region "Windows フォーム デザイナーで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()>
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents _CmdBtn_3 As System.Windows.Forms.Button
	Public WithEvents _CmdBtn_1 As System.Windows.Forms.Button
	Public WithEvents _CmdBtn_2 As System.Windows.Forms.Button
	Public WithEvents _CmdBtn_0 As System.Windows.Forms.Button
	Public WithEvents Image3 As System.Windows.Forms.PictureBox
	Public WithEvents Image2 As System.Windows.Forms.PictureBox
	Public WithEvents Image1 As System.Windows.Forms.PictureBox
	Public WithEvents LblSrcDate As System.Windows.Forms.Label
	Public WithEvents LblDstDate As System.Windows.Forms.Label
	Public WithEvents LblSrcSize As System.Windows.Forms.Label
	Public WithEvents LblDstSize As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents LblTitle As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
	'Windows フォーム デザイナーを使用して変更できます。  
	'コード エディターを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLzfOverWrite))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me._CmdBtn_3 = New System.Windows.Forms.Button()
		Me._CmdBtn_1 = New System.Windows.Forms.Button()
		Me._CmdBtn_2 = New System.Windows.Forms.Button()
		Me._CmdBtn_0 = New System.Windows.Forms.Button()
		Me.Image3 = New System.Windows.Forms.PictureBox()
		Me.Image2 = New System.Windows.Forms.PictureBox()
		Me.Image1 = New System.Windows.Forms.PictureBox()
		Me.LblSrcDate = New System.Windows.Forms.Label()
		Me.LblDstDate = New System.Windows.Forms.Label()
		Me.LblSrcSize = New System.Windows.Forms.Label()
		Me.LblDstSize = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.LblTitle = New System.Windows.Forms.Label()
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'_CmdBtn_3
		'
		Me._CmdBtn_3.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me._CmdBtn_3, "_CmdBtn_3")
		Me._CmdBtn_3.Name = "_CmdBtn_3"
		Me._CmdBtn_3.UseVisualStyleBackColor = False
		'
		'_CmdBtn_1
		'
		resources.ApplyResources(Me._CmdBtn_1, "_CmdBtn_1")
		Me._CmdBtn_1.Name = "_CmdBtn_1"
		Me._CmdBtn_1.UseVisualStyleBackColor = False
		'
		'_CmdBtn_2
		'
		resources.ApplyResources(Me._CmdBtn_2, "_CmdBtn_2")
		Me._CmdBtn_2.Name = "_CmdBtn_2"
		Me._CmdBtn_2.UseVisualStyleBackColor = False
		'
		'_CmdBtn_0
		'
		resources.ApplyResources(Me._CmdBtn_0, "_CmdBtn_0")
		Me._CmdBtn_0.Name = "_CmdBtn_0"
		Me._CmdBtn_0.UseVisualStyleBackColor = False
		'
		'Image3
		'
		Me.Image3.Image = My.Resources.Resources.WELVAREX
		resources.ApplyResources(Me.Image3, "Image3")
		Me.Image3.Name = "Image3"
		Me.Image3.TabStop = False
		'
		'Image2
		'
		Me.Image2.Image = My.Resources.Resources.WELVAREX
		resources.ApplyResources(Me.Image2, "Image2")
		Me.Image2.Name = "Image2"
		Me.Image2.TabStop = False
		'
		'Image1
		'
		Me.Image1.Image = My.Resources.Resources.WELVAREX
		resources.ApplyResources(Me.Image1, "Image1")
		Me.Image1.Name = "Image1"
		Me.Image1.TabStop = False
		'
		'LblSrcDate
		'
		resources.ApplyResources(Me.LblSrcDate, "LblSrcDate")
		Me.LblSrcDate.Name = "LblSrcDate"
		'
		'LblDstDate
		'
		resources.ApplyResources(Me.LblDstDate, "LblDstDate")
		Me.LblDstDate.Name = "LblDstDate"
		'
		'LblSrcSize
		'
		resources.ApplyResources(Me.LblSrcSize, "LblSrcSize")
		Me.LblSrcSize.Name = "LblSrcSize"
		'
		'LblDstSize
		'
		resources.ApplyResources(Me.LblDstSize, "LblDstSize")
		Me.LblDstSize.Name = "LblDstSize"
		'
		'Label5
		'
		resources.ApplyResources(Me.Label5, "Label5")
		Me.Label5.Name = "Label5"
		'
		'Label4
		'
		resources.ApplyResources(Me.Label4, "Label4")
		Me.Label4.Name = "Label4"
		'
		'LblTitle
		'
		resources.ApplyResources(Me.LblTitle, "LblTitle")
		Me.LblTitle.Name = "LblTitle"
		'
		'FrmLzfOverWrite
		'
		Me.AcceptButton = Me._CmdBtn_0
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me._CmdBtn_3
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me._CmdBtn_3)
		Me.Controls.Add(Me._CmdBtn_1)
		Me.Controls.Add(Me._CmdBtn_2)
		Me.Controls.Add(Me._CmdBtn_0)
		Me.Controls.Add(Me.Image3)
		Me.Controls.Add(Me.Image2)
		Me.Controls.Add(Me.Image1)
		Me.Controls.Add(Me.LblSrcDate)
		Me.Controls.Add(Me.LblDstDate)
		Me.Controls.Add(Me.LblSrcSize)
		Me.Controls.Add(Me.LblDstSize)
		Me.Controls.Add(Me.Label5)
		Me.Controls.Add(Me.Label4)
		Me.Controls.Add(Me.LblTitle)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmLzfOverWrite"
		CType(Me.Image3, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
End Namespace
