Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmMenu
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdModel As System.Windows.Forms.Button
	Public WithEvents CmdAxis As System.Windows.Forms.Button
	Public WithEvents CmdSetuZoku As System.Windows.Forms.Button
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents _CmdGo_9 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_1 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_2 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_3 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_5 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_4 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_6 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_15 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _CmdGo_10 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_11 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_12 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_13 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_14 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_16 As System.Windows.Forms.Button
	'** 注意 **
	'次のプロシジャはWindows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmMenu))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.CmdSetuZoku = New System.Windows.Forms.Button()
		Me.CmdModel = New System.Windows.Forms.Button()
		Me.CmdAxis = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._CmdGo_9 = New System.Windows.Forms.Button()
		Me._CmdGo_25 = New System.Windows.Forms.Button()
		Me._CmdGo_24 = New System.Windows.Forms.Button()
		Me._CmdGo_23 = New System.Windows.Forms.Button()
		Me._CmdGo_21 = New System.Windows.Forms.Button()
		Me._CmdGo_20 = New System.Windows.Forms.Button()
		Me._CmdGo_19 = New System.Windows.Forms.Button()
		Me._CmdGo_22 = New System.Windows.Forms.Button()
		Me._CmdGo_18 = New System.Windows.Forms.Button()
		Me._CmdGo_16 = New System.Windows.Forms.Button()
		Me._CmdGo_14 = New System.Windows.Forms.Button()
		Me._CmdGo_13 = New System.Windows.Forms.Button()
		Me._CmdGo_11 = New System.Windows.Forms.Button()
		Me._CmdGo_10 = New System.Windows.Forms.Button()
		Me._CmdGo_6 = New System.Windows.Forms.Button()
		Me._CmdGo_15 = New System.Windows.Forms.Button()
		Me._CmdGo_12 = New System.Windows.Forms.Button()
		Me._CmdGo_4 = New System.Windows.Forms.Button()
		Me._CmdGo_5 = New System.Windows.Forms.Button()
		Me._CmdGo_3 = New System.Windows.Forms.Button()
		Me._CmdGo_2 = New System.Windows.Forms.Button()
		Me._CmdGo_1 = New System.Windows.Forms.Button()
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame2
		'
		resources.ApplyResources(Me.Frame2, "Frame2")
		Me.Frame2.Controls.Add(Me.CmdSetuZoku)
		Me.Frame2.Controls.Add(Me.CmdModel)
		Me.Frame2.Controls.Add(Me.CmdAxis)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame2, resources.GetString("Frame2.ToolTip"))
		'
		'CmdSetuZoku
		'
		resources.ApplyResources(Me.CmdSetuZoku, "CmdSetuZoku")
		Me.CmdSetuZoku.Name = "CmdSetuZoku"
		Me.ToolTip1.SetToolTip(Me.CmdSetuZoku, resources.GetString("CmdSetuZoku.ToolTip"))
		Me.CmdSetuZoku.UseVisualStyleBackColor = False
		'
		'CmdModel
		'
		resources.ApplyResources(Me.CmdModel, "CmdModel")
		Me.CmdModel.Name = "CmdModel"
		Me.ToolTip1.SetToolTip(Me.CmdModel, resources.GetString("CmdModel.ToolTip"))
		Me.CmdModel.UseVisualStyleBackColor = False
		'
		'CmdAxis
		'
		resources.ApplyResources(Me.CmdAxis, "CmdAxis")
		Me.CmdAxis.Name = "CmdAxis"
		Me.ToolTip1.SetToolTip(Me.CmdAxis, resources.GetString("CmdAxis.ToolTip"))
		Me.CmdAxis.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		resources.ApplyResources(Me.Frame1, "Frame1")
		Me.Frame1.Controls.Add(Me._CmdGo_9)
		Me.Frame1.Controls.Add(Me._CmdGo_25)
		Me.Frame1.Controls.Add(Me._CmdGo_24)
		Me.Frame1.Controls.Add(Me._CmdGo_23)
		Me.Frame1.Controls.Add(Me._CmdGo_21)
		Me.Frame1.Controls.Add(Me._CmdGo_20)
		Me.Frame1.Controls.Add(Me._CmdGo_19)
		Me.Frame1.Controls.Add(Me._CmdGo_22)
		Me.Frame1.Controls.Add(Me._CmdGo_18)
		Me.Frame1.Controls.Add(Me._CmdGo_16)
		Me.Frame1.Controls.Add(Me._CmdGo_14)
		Me.Frame1.Controls.Add(Me._CmdGo_13)
		Me.Frame1.Controls.Add(Me._CmdGo_11)
		Me.Frame1.Controls.Add(Me._CmdGo_10)
		Me.Frame1.Controls.Add(Me._CmdGo_6)
		Me.Frame1.Controls.Add(Me._CmdGo_15)
		Me.Frame1.Controls.Add(Me._CmdGo_12)
		Me.Frame1.Controls.Add(Me._CmdGo_4)
		Me.Frame1.Controls.Add(Me._CmdGo_5)
		Me.Frame1.Controls.Add(Me._CmdGo_3)
		Me.Frame1.Controls.Add(Me._CmdGo_2)
		Me.Frame1.Controls.Add(Me._CmdGo_1)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame1, resources.GetString("Frame1.ToolTip"))
		'
		'_CmdGo_9
		'
		resources.ApplyResources(Me._CmdGo_9, "_CmdGo_9")
		Me._CmdGo_9.Name = "_CmdGo_9"
		Me.ToolTip1.SetToolTip(Me._CmdGo_9, resources.GetString("_CmdGo_9.ToolTip"))
		Me._CmdGo_9.UseVisualStyleBackColor = False
		'
		'_CmdGo_25
		'
		resources.ApplyResources(Me._CmdGo_25, "_CmdGo_25")
		Me._CmdGo_25.Name = "_CmdGo_25"
		Me.ToolTip1.SetToolTip(Me._CmdGo_25, resources.GetString("_CmdGo_25.ToolTip"))
		Me._CmdGo_25.UseVisualStyleBackColor = False
		'
		'_CmdGo_24
		'
		resources.ApplyResources(Me._CmdGo_24, "_CmdGo_24")
		Me._CmdGo_24.Name = "_CmdGo_24"
		Me.ToolTip1.SetToolTip(Me._CmdGo_24, resources.GetString("_CmdGo_24.ToolTip"))
		Me._CmdGo_24.UseVisualStyleBackColor = False
		'
		'_CmdGo_23
		'
		resources.ApplyResources(Me._CmdGo_23, "_CmdGo_23")
		Me._CmdGo_23.Name = "_CmdGo_23"
		Me.ToolTip1.SetToolTip(Me._CmdGo_23, resources.GetString("_CmdGo_23.ToolTip"))
		Me._CmdGo_23.UseVisualStyleBackColor = False
		'
		'_CmdGo_21
		'
		resources.ApplyResources(Me._CmdGo_21, "_CmdGo_21")
		Me._CmdGo_21.Name = "_CmdGo_21"
		Me.ToolTip1.SetToolTip(Me._CmdGo_21, resources.GetString("_CmdGo_21.ToolTip"))
		Me._CmdGo_21.UseVisualStyleBackColor = False
		'
		'_CmdGo_20
		'
		resources.ApplyResources(Me._CmdGo_20, "_CmdGo_20")
		Me._CmdGo_20.Name = "_CmdGo_20"
		Me.ToolTip1.SetToolTip(Me._CmdGo_20, resources.GetString("_CmdGo_20.ToolTip"))
		Me._CmdGo_20.UseVisualStyleBackColor = False
		'
		'_CmdGo_19
		'
		resources.ApplyResources(Me._CmdGo_19, "_CmdGo_19")
		Me._CmdGo_19.Name = "_CmdGo_19"
		Me.ToolTip1.SetToolTip(Me._CmdGo_19, resources.GetString("_CmdGo_19.ToolTip"))
		Me._CmdGo_19.UseVisualStyleBackColor = False
		'
		'_CmdGo_22
		'
		resources.ApplyResources(Me._CmdGo_22, "_CmdGo_22")
		Me._CmdGo_22.Name = "_CmdGo_22"
		Me.ToolTip1.SetToolTip(Me._CmdGo_22, resources.GetString("_CmdGo_22.ToolTip"))
		Me._CmdGo_22.UseVisualStyleBackColor = False
		'
		'_CmdGo_18
		'
		resources.ApplyResources(Me._CmdGo_18, "_CmdGo_18")
		Me._CmdGo_18.Name = "_CmdGo_18"
		Me.ToolTip1.SetToolTip(Me._CmdGo_18, resources.GetString("_CmdGo_18.ToolTip"))
		Me._CmdGo_18.UseVisualStyleBackColor = False
		'
		'_CmdGo_16
		'
		resources.ApplyResources(Me._CmdGo_16, "_CmdGo_16")
		Me._CmdGo_16.Name = "_CmdGo_16"
		Me.ToolTip1.SetToolTip(Me._CmdGo_16, resources.GetString("_CmdGo_16.ToolTip"))
		Me._CmdGo_16.UseVisualStyleBackColor = False
		'
		'_CmdGo_14
		'
		resources.ApplyResources(Me._CmdGo_14, "_CmdGo_14")
		Me._CmdGo_14.Name = "_CmdGo_14"
		Me.ToolTip1.SetToolTip(Me._CmdGo_14, resources.GetString("_CmdGo_14.ToolTip"))
		Me._CmdGo_14.UseVisualStyleBackColor = False
		'
		'_CmdGo_13
		'
		resources.ApplyResources(Me._CmdGo_13, "_CmdGo_13")
		Me._CmdGo_13.Name = "_CmdGo_13"
		Me.ToolTip1.SetToolTip(Me._CmdGo_13, resources.GetString("_CmdGo_13.ToolTip"))
		Me._CmdGo_13.UseVisualStyleBackColor = False
		'
		'_CmdGo_11
		'
		resources.ApplyResources(Me._CmdGo_11, "_CmdGo_11")
		Me._CmdGo_11.Name = "_CmdGo_11"
		Me.ToolTip1.SetToolTip(Me._CmdGo_11, resources.GetString("_CmdGo_11.ToolTip"))
		Me._CmdGo_11.UseVisualStyleBackColor = False
		'
		'_CmdGo_10
		'
		resources.ApplyResources(Me._CmdGo_10, "_CmdGo_10")
		Me._CmdGo_10.Name = "_CmdGo_10"
		Me.ToolTip1.SetToolTip(Me._CmdGo_10, resources.GetString("_CmdGo_10.ToolTip"))
		Me._CmdGo_10.UseVisualStyleBackColor = False
		'
		'_CmdGo_6
		'
		resources.ApplyResources(Me._CmdGo_6, "_CmdGo_6")
		Me._CmdGo_6.Name = "_CmdGo_6"
		Me.ToolTip1.SetToolTip(Me._CmdGo_6, resources.GetString("_CmdGo_6.ToolTip"))
		Me._CmdGo_6.UseVisualStyleBackColor = False
		'
		'_CmdGo_15
		'
		resources.ApplyResources(Me._CmdGo_15, "_CmdGo_15")
		Me._CmdGo_15.Name = "_CmdGo_15"
		Me.ToolTip1.SetToolTip(Me._CmdGo_15, resources.GetString("_CmdGo_15.ToolTip"))
		Me._CmdGo_15.UseVisualStyleBackColor = False
		'
		'_CmdGo_12
		'
		resources.ApplyResources(Me._CmdGo_12, "_CmdGo_12")
		Me._CmdGo_12.Name = "_CmdGo_12"
		Me.ToolTip1.SetToolTip(Me._CmdGo_12, resources.GetString("_CmdGo_12.ToolTip"))
		Me._CmdGo_12.UseVisualStyleBackColor = False
		'
		'_CmdGo_4
		'
		resources.ApplyResources(Me._CmdGo_4, "_CmdGo_4")
		Me._CmdGo_4.Name = "_CmdGo_4"
		Me.ToolTip1.SetToolTip(Me._CmdGo_4, resources.GetString("_CmdGo_4.ToolTip"))
		Me._CmdGo_4.UseVisualStyleBackColor = False
		'
		'_CmdGo_5
		'
		resources.ApplyResources(Me._CmdGo_5, "_CmdGo_5")
		Me._CmdGo_5.Name = "_CmdGo_5"
		Me.ToolTip1.SetToolTip(Me._CmdGo_5, resources.GetString("_CmdGo_5.ToolTip"))
		Me._CmdGo_5.UseVisualStyleBackColor = False
		'
		'_CmdGo_3
		'
		resources.ApplyResources(Me._CmdGo_3, "_CmdGo_3")
		Me._CmdGo_3.Name = "_CmdGo_3"
		Me.ToolTip1.SetToolTip(Me._CmdGo_3, resources.GetString("_CmdGo_3.ToolTip"))
		Me._CmdGo_3.UseVisualStyleBackColor = False
		'
		'_CmdGo_2
		'
		resources.ApplyResources(Me._CmdGo_2, "_CmdGo_2")
		Me._CmdGo_2.Name = "_CmdGo_2"
		Me.ToolTip1.SetToolTip(Me._CmdGo_2, resources.GetString("_CmdGo_2.ToolTip"))
		Me._CmdGo_2.UseVisualStyleBackColor = False
		'
		'_CmdGo_1
		'
		resources.ApplyResources(Me._CmdGo_1, "_CmdGo_1")
		Me._CmdGo_1.Name = "_CmdGo_1"
		Me.ToolTip1.SetToolTip(Me._CmdGo_1, resources.GetString("_CmdGo_1.ToolTip"))
		Me._CmdGo_1.UseVisualStyleBackColor = False
		'
		'FrmMenu
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MinimizeBox = False
		Me.Name = "FrmMenu"
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents _CmdGo_18 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_19 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_22 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_20 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_21 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_23 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_24 As System.Windows.Forms.Button
	Public WithEvents _CmdGo_25 As System.Windows.Forms.Button
#End Region
End Class
End Namespace
