Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmHexBit
#Region "Windows フォーム デザイナで生成されたコード "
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
	Public WithEvents _CmdBits_0 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_1 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_2 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_3 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_4 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_5 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_6 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_7 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_8 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_9 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_10 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_11 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_12 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_13 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_14 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_15 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_28 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_29 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_30 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_31 As System.Windows.Forms.Button
	Public WithEvents T_16 As System.Windows.Forms.TextBox
	Public WithEvents T_10 As System.Windows.Forms.TextBox
	Public WithEvents cancel As System.Windows.Forms.Button
	Public WithEvents ok As System.Windows.Forms.Button
	Public WithEvents _CmdBits_16 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_17 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_18 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_19 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_20 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_21 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_22 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_23 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_24 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_25 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_26 As System.Windows.Forms.Button
	Public WithEvents _CmdBits_27 As System.Windows.Forms.Button
	Friend WithEvents lblOverValue As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents _Label2_0 As System.Windows.Forms.Label
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents _Label2_2 As System.Windows.Forms.Label
	Public WithEvents _Label2_3 As System.Windows.Forms.Label
	Public WithEvents _Label2_4 As System.Windows.Forms.Label
	Public WithEvents _Label2_5 As System.Windows.Forms.Label
	Public WithEvents _Label2_6 As System.Windows.Forms.Label
	Public WithEvents _Label2_7 As System.Windows.Forms.Label
	Public WithEvents _Label2_8 As System.Windows.Forms.Label
	Public WithEvents _Label2_9 As System.Windows.Forms.Label
	Public WithEvents _Label2_10 As System.Windows.Forms.Label
	Public WithEvents _Label2_11 As System.Windows.Forms.Label
	Public WithEvents _Label2_12 As System.Windows.Forms.Label
	Public WithEvents _Label2_13 As System.Windows.Forms.Label
	Public WithEvents _Label2_14 As System.Windows.Forms.Label
	Public WithEvents _Label2_15 As System.Windows.Forms.Label
	Public WithEvents _Label2_16 As System.Windows.Forms.Label
	Public WithEvents _Label2_17 As System.Windows.Forms.Label
	Public WithEvents _Label2_18 As System.Windows.Forms.Label
	Public WithEvents _Label2_19 As System.Windows.Forms.Label
	Public WithEvents _Label2_20 As System.Windows.Forms.Label
	Public WithEvents _Label2_21 As System.Windows.Forms.Label
	Public WithEvents _Label2_22 As System.Windows.Forms.Label
	Public WithEvents _Label2_23 As System.Windows.Forms.Label
	Public WithEvents _Label2_24 As System.Windows.Forms.Label
	Public WithEvents _Label2_25 As System.Windows.Forms.Label
	Public WithEvents _Label2_26 As System.Windows.Forms.Label
	Public WithEvents _Label2_27 As System.Windows.Forms.Label
	Public WithEvents _Label2_28 As System.Windows.Forms.Label
	Public WithEvents _Label2_29 As System.Windows.Forms.Label
	Public WithEvents _Label2_30 As System.Windows.Forms.Label
	Public WithEvents _Label2_31 As System.Windows.Forms.Label
	Public WithEvents msg As System.Windows.Forms.Label
	Public WithEvents L_16 As System.Windows.Forms.Label
	Public WithEvents L_10 As System.Windows.Forms.Label
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmHexBit))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me._CmdBits_0 = New System.Windows.Forms.Button()
		Me._CmdBits_1 = New System.Windows.Forms.Button()
		Me._CmdBits_2 = New System.Windows.Forms.Button()
		Me._CmdBits_3 = New System.Windows.Forms.Button()
		Me._CmdBits_4 = New System.Windows.Forms.Button()
		Me._CmdBits_5 = New System.Windows.Forms.Button()
		Me._CmdBits_6 = New System.Windows.Forms.Button()
		Me._CmdBits_7 = New System.Windows.Forms.Button()
		Me._CmdBits_8 = New System.Windows.Forms.Button()
		Me._CmdBits_9 = New System.Windows.Forms.Button()
		Me._CmdBits_10 = New System.Windows.Forms.Button()
		Me._CmdBits_11 = New System.Windows.Forms.Button()
		Me._CmdBits_12 = New System.Windows.Forms.Button()
		Me._CmdBits_13 = New System.Windows.Forms.Button()
		Me._CmdBits_14 = New System.Windows.Forms.Button()
		Me._CmdBits_15 = New System.Windows.Forms.Button()
		Me._CmdBits_28 = New System.Windows.Forms.Button()
		Me._CmdBits_29 = New System.Windows.Forms.Button()
		Me._CmdBits_30 = New System.Windows.Forms.Button()
		Me._CmdBits_31 = New System.Windows.Forms.Button()
		Me.T_16 = New System.Windows.Forms.TextBox()
		Me.T_10 = New System.Windows.Forms.TextBox()
		Me.cancel = New System.Windows.Forms.Button()
		Me.ok = New System.Windows.Forms.Button()
		Me._CmdBits_16 = New System.Windows.Forms.Button()
		Me._CmdBits_17 = New System.Windows.Forms.Button()
		Me._CmdBits_18 = New System.Windows.Forms.Button()
		Me._CmdBits_19 = New System.Windows.Forms.Button()
		Me._CmdBits_20 = New System.Windows.Forms.Button()
		Me._CmdBits_21 = New System.Windows.Forms.Button()
		Me._CmdBits_22 = New System.Windows.Forms.Button()
		Me._CmdBits_23 = New System.Windows.Forms.Button()
		Me._CmdBits_24 = New System.Windows.Forms.Button()
		Me._CmdBits_25 = New System.Windows.Forms.Button()
		Me._CmdBits_26 = New System.Windows.Forms.Button()
		Me._CmdBits_27 = New System.Windows.Forms.Button()
		Me.lblOverValue = New System.Windows.Forms.Label()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me._Label2_0 = New System.Windows.Forms.Label()
		Me._Label2_1 = New System.Windows.Forms.Label()
		Me._Label2_2 = New System.Windows.Forms.Label()
		Me._Label2_3 = New System.Windows.Forms.Label()
		Me._Label2_4 = New System.Windows.Forms.Label()
		Me._Label2_5 = New System.Windows.Forms.Label()
		Me._Label2_6 = New System.Windows.Forms.Label()
		Me._Label2_7 = New System.Windows.Forms.Label()
		Me._Label2_8 = New System.Windows.Forms.Label()
		Me._Label2_9 = New System.Windows.Forms.Label()
		Me._Label2_10 = New System.Windows.Forms.Label()
		Me._Label2_11 = New System.Windows.Forms.Label()
		Me._Label2_12 = New System.Windows.Forms.Label()
		Me._Label2_13 = New System.Windows.Forms.Label()
		Me._Label2_14 = New System.Windows.Forms.Label()
		Me._Label2_15 = New System.Windows.Forms.Label()
		Me._Label2_16 = New System.Windows.Forms.Label()
		Me._Label2_17 = New System.Windows.Forms.Label()
		Me._Label2_18 = New System.Windows.Forms.Label()
		Me._Label2_19 = New System.Windows.Forms.Label()
		Me._Label2_20 = New System.Windows.Forms.Label()
		Me._Label2_21 = New System.Windows.Forms.Label()
		Me._Label2_22 = New System.Windows.Forms.Label()
		Me._Label2_23 = New System.Windows.Forms.Label()
		Me._Label2_24 = New System.Windows.Forms.Label()
		Me._Label2_25 = New System.Windows.Forms.Label()
		Me._Label2_26 = New System.Windows.Forms.Label()
		Me._Label2_27 = New System.Windows.Forms.Label()
		Me._Label2_28 = New System.Windows.Forms.Label()
		Me._Label2_29 = New System.Windows.Forms.Label()
		Me._Label2_30 = New System.Windows.Forms.Label()
		Me._Label2_31 = New System.Windows.Forms.Label()
		Me.msg = New System.Windows.Forms.Label()
		Me.L_16 = New System.Windows.Forms.Label()
		Me.L_10 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'_CmdBits_0
		'
		resources.ApplyResources(Me._CmdBits_0, "_CmdBits_0")
		Me._CmdBits_0.Name = "_CmdBits_0"
		Me.ToolTip1.SetToolTip(Me._CmdBits_0, resources.GetString("_CmdBits_0.ToolTip"))
		Me._CmdBits_0.UseVisualStyleBackColor = False
		'
		'_CmdBits_1
		'
		resources.ApplyResources(Me._CmdBits_1, "_CmdBits_1")
		Me._CmdBits_1.Name = "_CmdBits_1"
		Me.ToolTip1.SetToolTip(Me._CmdBits_1, resources.GetString("_CmdBits_1.ToolTip"))
		Me._CmdBits_1.UseVisualStyleBackColor = False
		'
		'_CmdBits_2
		'
		resources.ApplyResources(Me._CmdBits_2, "_CmdBits_2")
		Me._CmdBits_2.Name = "_CmdBits_2"
		Me.ToolTip1.SetToolTip(Me._CmdBits_2, resources.GetString("_CmdBits_2.ToolTip"))
		Me._CmdBits_2.UseVisualStyleBackColor = False
		'
		'_CmdBits_3
		'
		resources.ApplyResources(Me._CmdBits_3, "_CmdBits_3")
		Me._CmdBits_3.Name = "_CmdBits_3"
		Me.ToolTip1.SetToolTip(Me._CmdBits_3, resources.GetString("_CmdBits_3.ToolTip"))
		Me._CmdBits_3.UseVisualStyleBackColor = False
		'
		'_CmdBits_4
		'
		resources.ApplyResources(Me._CmdBits_4, "_CmdBits_4")
		Me._CmdBits_4.Name = "_CmdBits_4"
		Me.ToolTip1.SetToolTip(Me._CmdBits_4, resources.GetString("_CmdBits_4.ToolTip"))
		Me._CmdBits_4.UseVisualStyleBackColor = False
		'
		'_CmdBits_5
		'
		resources.ApplyResources(Me._CmdBits_5, "_CmdBits_5")
		Me._CmdBits_5.Name = "_CmdBits_5"
		Me.ToolTip1.SetToolTip(Me._CmdBits_5, resources.GetString("_CmdBits_5.ToolTip"))
		Me._CmdBits_5.UseVisualStyleBackColor = False
		'
		'_CmdBits_6
		'
		resources.ApplyResources(Me._CmdBits_6, "_CmdBits_6")
		Me._CmdBits_6.Name = "_CmdBits_6"
		Me.ToolTip1.SetToolTip(Me._CmdBits_6, resources.GetString("_CmdBits_6.ToolTip"))
		Me._CmdBits_6.UseVisualStyleBackColor = False
		'
		'_CmdBits_7
		'
		resources.ApplyResources(Me._CmdBits_7, "_CmdBits_7")
		Me._CmdBits_7.Name = "_CmdBits_7"
		Me.ToolTip1.SetToolTip(Me._CmdBits_7, resources.GetString("_CmdBits_7.ToolTip"))
		Me._CmdBits_7.UseVisualStyleBackColor = False
		'
		'_CmdBits_8
		'
		resources.ApplyResources(Me._CmdBits_8, "_CmdBits_8")
		Me._CmdBits_8.Name = "_CmdBits_8"
		Me.ToolTip1.SetToolTip(Me._CmdBits_8, resources.GetString("_CmdBits_8.ToolTip"))
		Me._CmdBits_8.UseVisualStyleBackColor = False
		'
		'_CmdBits_9
		'
		resources.ApplyResources(Me._CmdBits_9, "_CmdBits_9")
		Me._CmdBits_9.Name = "_CmdBits_9"
		Me.ToolTip1.SetToolTip(Me._CmdBits_9, resources.GetString("_CmdBits_9.ToolTip"))
		Me._CmdBits_9.UseVisualStyleBackColor = False
		'
		'_CmdBits_10
		'
		resources.ApplyResources(Me._CmdBits_10, "_CmdBits_10")
		Me._CmdBits_10.Name = "_CmdBits_10"
		Me.ToolTip1.SetToolTip(Me._CmdBits_10, resources.GetString("_CmdBits_10.ToolTip"))
		Me._CmdBits_10.UseVisualStyleBackColor = False
		'
		'_CmdBits_11
		'
		resources.ApplyResources(Me._CmdBits_11, "_CmdBits_11")
		Me._CmdBits_11.Name = "_CmdBits_11"
		Me.ToolTip1.SetToolTip(Me._CmdBits_11, resources.GetString("_CmdBits_11.ToolTip"))
		Me._CmdBits_11.UseVisualStyleBackColor = False
		'
		'_CmdBits_12
		'
		resources.ApplyResources(Me._CmdBits_12, "_CmdBits_12")
		Me._CmdBits_12.Name = "_CmdBits_12"
		Me.ToolTip1.SetToolTip(Me._CmdBits_12, resources.GetString("_CmdBits_12.ToolTip"))
		Me._CmdBits_12.UseVisualStyleBackColor = False
		'
		'_CmdBits_13
		'
		resources.ApplyResources(Me._CmdBits_13, "_CmdBits_13")
		Me._CmdBits_13.Name = "_CmdBits_13"
		Me.ToolTip1.SetToolTip(Me._CmdBits_13, resources.GetString("_CmdBits_13.ToolTip"))
		Me._CmdBits_13.UseVisualStyleBackColor = False
		'
		'_CmdBits_14
		'
		resources.ApplyResources(Me._CmdBits_14, "_CmdBits_14")
		Me._CmdBits_14.Name = "_CmdBits_14"
		Me.ToolTip1.SetToolTip(Me._CmdBits_14, resources.GetString("_CmdBits_14.ToolTip"))
		Me._CmdBits_14.UseVisualStyleBackColor = False
		'
		'_CmdBits_15
		'
		resources.ApplyResources(Me._CmdBits_15, "_CmdBits_15")
		Me._CmdBits_15.Name = "_CmdBits_15"
		Me.ToolTip1.SetToolTip(Me._CmdBits_15, resources.GetString("_CmdBits_15.ToolTip"))
		Me._CmdBits_15.UseVisualStyleBackColor = False
		'
		'_CmdBits_28
		'
		resources.ApplyResources(Me._CmdBits_28, "_CmdBits_28")
		Me._CmdBits_28.Name = "_CmdBits_28"
		Me.ToolTip1.SetToolTip(Me._CmdBits_28, resources.GetString("_CmdBits_28.ToolTip"))
		Me._CmdBits_28.UseVisualStyleBackColor = False
		'
		'_CmdBits_29
		'
		resources.ApplyResources(Me._CmdBits_29, "_CmdBits_29")
		Me._CmdBits_29.Name = "_CmdBits_29"
		Me.ToolTip1.SetToolTip(Me._CmdBits_29, resources.GetString("_CmdBits_29.ToolTip"))
		Me._CmdBits_29.UseVisualStyleBackColor = False
		'
		'_CmdBits_30
		'
		resources.ApplyResources(Me._CmdBits_30, "_CmdBits_30")
		Me._CmdBits_30.Name = "_CmdBits_30"
		Me.ToolTip1.SetToolTip(Me._CmdBits_30, resources.GetString("_CmdBits_30.ToolTip"))
		Me._CmdBits_30.UseVisualStyleBackColor = False
		'
		'_CmdBits_31
		'
		resources.ApplyResources(Me._CmdBits_31, "_CmdBits_31")
		Me._CmdBits_31.Name = "_CmdBits_31"
		Me.ToolTip1.SetToolTip(Me._CmdBits_31, resources.GetString("_CmdBits_31.ToolTip"))
		Me._CmdBits_31.UseVisualStyleBackColor = False
		'
		'T_16
		'
		Me.T_16.AcceptsReturn = True
		Me.T_16.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.T_16, "T_16")
		Me.T_16.Name = "T_16"
		Me.ToolTip1.SetToolTip(Me.T_16, resources.GetString("T_16.ToolTip"))
		'
		'T_10
		'
		Me.T_10.AcceptsReturn = True
		Me.T_10.Cursor = System.Windows.Forms.Cursors.IBeam
		resources.ApplyResources(Me.T_10, "T_10")
		Me.T_10.Name = "T_10"
		Me.T_10.ReadOnly = True
		Me.T_10.TabStop = False
		Me.ToolTip1.SetToolTip(Me.T_10, resources.GetString("T_10.ToolTip"))
		'
		'cancel
		'
		Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.cancel, "cancel")
		Me.cancel.Name = "cancel"
		Me.ToolTip1.SetToolTip(Me.cancel, resources.GetString("cancel.ToolTip"))
		Me.cancel.UseVisualStyleBackColor = False
		'
		'ok
		'
		resources.ApplyResources(Me.ok, "ok")
		Me.ok.Name = "ok"
		Me.ToolTip1.SetToolTip(Me.ok, resources.GetString("ok.ToolTip"))
		Me.ok.UseVisualStyleBackColor = False
		'
		'_CmdBits_16
		'
		resources.ApplyResources(Me._CmdBits_16, "_CmdBits_16")
		Me._CmdBits_16.Name = "_CmdBits_16"
		Me.ToolTip1.SetToolTip(Me._CmdBits_16, resources.GetString("_CmdBits_16.ToolTip"))
		Me._CmdBits_16.UseVisualStyleBackColor = False
		'
		'_CmdBits_17
		'
		resources.ApplyResources(Me._CmdBits_17, "_CmdBits_17")
		Me._CmdBits_17.Name = "_CmdBits_17"
		Me.ToolTip1.SetToolTip(Me._CmdBits_17, resources.GetString("_CmdBits_17.ToolTip"))
		Me._CmdBits_17.UseVisualStyleBackColor = False
		'
		'_CmdBits_18
		'
		resources.ApplyResources(Me._CmdBits_18, "_CmdBits_18")
		Me._CmdBits_18.Name = "_CmdBits_18"
		Me.ToolTip1.SetToolTip(Me._CmdBits_18, resources.GetString("_CmdBits_18.ToolTip"))
		Me._CmdBits_18.UseVisualStyleBackColor = False
		'
		'_CmdBits_19
		'
		resources.ApplyResources(Me._CmdBits_19, "_CmdBits_19")
		Me._CmdBits_19.Name = "_CmdBits_19"
		Me.ToolTip1.SetToolTip(Me._CmdBits_19, resources.GetString("_CmdBits_19.ToolTip"))
		Me._CmdBits_19.UseVisualStyleBackColor = False
		'
		'_CmdBits_20
		'
		resources.ApplyResources(Me._CmdBits_20, "_CmdBits_20")
		Me._CmdBits_20.Name = "_CmdBits_20"
		Me.ToolTip1.SetToolTip(Me._CmdBits_20, resources.GetString("_CmdBits_20.ToolTip"))
		Me._CmdBits_20.UseVisualStyleBackColor = False
		'
		'_CmdBits_21
		'
		resources.ApplyResources(Me._CmdBits_21, "_CmdBits_21")
		Me._CmdBits_21.Name = "_CmdBits_21"
		Me.ToolTip1.SetToolTip(Me._CmdBits_21, resources.GetString("_CmdBits_21.ToolTip"))
		Me._CmdBits_21.UseVisualStyleBackColor = False
		'
		'_CmdBits_22
		'
		resources.ApplyResources(Me._CmdBits_22, "_CmdBits_22")
		Me._CmdBits_22.Name = "_CmdBits_22"
		Me.ToolTip1.SetToolTip(Me._CmdBits_22, resources.GetString("_CmdBits_22.ToolTip"))
		Me._CmdBits_22.UseVisualStyleBackColor = False
		'
		'_CmdBits_23
		'
		resources.ApplyResources(Me._CmdBits_23, "_CmdBits_23")
		Me._CmdBits_23.Name = "_CmdBits_23"
		Me.ToolTip1.SetToolTip(Me._CmdBits_23, resources.GetString("_CmdBits_23.ToolTip"))
		Me._CmdBits_23.UseVisualStyleBackColor = False
		'
		'_CmdBits_24
		'
		resources.ApplyResources(Me._CmdBits_24, "_CmdBits_24")
		Me._CmdBits_24.Name = "_CmdBits_24"
		Me.ToolTip1.SetToolTip(Me._CmdBits_24, resources.GetString("_CmdBits_24.ToolTip"))
		Me._CmdBits_24.UseVisualStyleBackColor = False
		'
		'_CmdBits_25
		'
		resources.ApplyResources(Me._CmdBits_25, "_CmdBits_25")
		Me._CmdBits_25.Name = "_CmdBits_25"
		Me.ToolTip1.SetToolTip(Me._CmdBits_25, resources.GetString("_CmdBits_25.ToolTip"))
		Me._CmdBits_25.UseVisualStyleBackColor = False
		'
		'_CmdBits_26
		'
		resources.ApplyResources(Me._CmdBits_26, "_CmdBits_26")
		Me._CmdBits_26.Name = "_CmdBits_26"
		Me.ToolTip1.SetToolTip(Me._CmdBits_26, resources.GetString("_CmdBits_26.ToolTip"))
		Me._CmdBits_26.UseVisualStyleBackColor = False
		'
		'_CmdBits_27
		'
		resources.ApplyResources(Me._CmdBits_27, "_CmdBits_27")
		Me._CmdBits_27.Name = "_CmdBits_27"
		Me.ToolTip1.SetToolTip(Me._CmdBits_27, resources.GetString("_CmdBits_27.ToolTip"))
		Me._CmdBits_27.UseVisualStyleBackColor = False
		'
		'lblOverValue
		'
		resources.ApplyResources(Me.lblOverValue, "lblOverValue")
		Me.lblOverValue.Name = "lblOverValue"
		Me.ToolTip1.SetToolTip(Me.lblOverValue, resources.GetString("lblOverValue.ToolTip"))
		'
		'Frame1
		'
		Me.Frame1.Controls.Add(Me._CmdBits_0)
		Me.Frame1.Controls.Add(Me._CmdBits_1)
		Me.Frame1.Controls.Add(Me._CmdBits_2)
		Me.Frame1.Controls.Add(Me._CmdBits_3)
		Me.Frame1.Controls.Add(Me._CmdBits_4)
		Me.Frame1.Controls.Add(Me._CmdBits_5)
		Me.Frame1.Controls.Add(Me._CmdBits_6)
		Me.Frame1.Controls.Add(Me._CmdBits_7)
		Me.Frame1.Controls.Add(Me._CmdBits_8)
		Me.Frame1.Controls.Add(Me._CmdBits_9)
		Me.Frame1.Controls.Add(Me._CmdBits_10)
		Me.Frame1.Controls.Add(Me._CmdBits_11)
		Me.Frame1.Controls.Add(Me._CmdBits_12)
		Me.Frame1.Controls.Add(Me._CmdBits_13)
		Me.Frame1.Controls.Add(Me._CmdBits_14)
		Me.Frame1.Controls.Add(Me._CmdBits_15)
		Me.Frame1.Controls.Add(Me._CmdBits_16)
		Me.Frame1.Controls.Add(Me._CmdBits_17)
		Me.Frame1.Controls.Add(Me._CmdBits_18)
		Me.Frame1.Controls.Add(Me._CmdBits_19)
		Me.Frame1.Controls.Add(Me._CmdBits_20)
		Me.Frame1.Controls.Add(Me._CmdBits_21)
		Me.Frame1.Controls.Add(Me._CmdBits_22)
		Me.Frame1.Controls.Add(Me._CmdBits_23)
		Me.Frame1.Controls.Add(Me._CmdBits_24)
		Me.Frame1.Controls.Add(Me._CmdBits_25)
		Me.Frame1.Controls.Add(Me._CmdBits_26)
		Me.Frame1.Controls.Add(Me._CmdBits_27)
		Me.Frame1.Controls.Add(Me._CmdBits_28)
		Me.Frame1.Controls.Add(Me._CmdBits_29)
		Me.Frame1.Controls.Add(Me._CmdBits_30)
		Me.Frame1.Controls.Add(Me._CmdBits_31)
		Me.Frame1.Controls.Add(Me._Label2_0)
		Me.Frame1.Controls.Add(Me._Label2_1)
		Me.Frame1.Controls.Add(Me._Label2_2)
		Me.Frame1.Controls.Add(Me._Label2_3)
		Me.Frame1.Controls.Add(Me._Label2_4)
		Me.Frame1.Controls.Add(Me._Label2_5)
		Me.Frame1.Controls.Add(Me._Label2_6)
		Me.Frame1.Controls.Add(Me._Label2_7)
		Me.Frame1.Controls.Add(Me._Label2_8)
		Me.Frame1.Controls.Add(Me._Label2_9)
		Me.Frame1.Controls.Add(Me._Label2_10)
		Me.Frame1.Controls.Add(Me._Label2_11)
		Me.Frame1.Controls.Add(Me._Label2_12)
		Me.Frame1.Controls.Add(Me._Label2_13)
		Me.Frame1.Controls.Add(Me._Label2_14)
		Me.Frame1.Controls.Add(Me._Label2_15)
		Me.Frame1.Controls.Add(Me._Label2_16)
		Me.Frame1.Controls.Add(Me._Label2_17)
		Me.Frame1.Controls.Add(Me._Label2_18)
		Me.Frame1.Controls.Add(Me._Label2_19)
		Me.Frame1.Controls.Add(Me._Label2_20)
		Me.Frame1.Controls.Add(Me._Label2_21)
		Me.Frame1.Controls.Add(Me._Label2_22)
		Me.Frame1.Controls.Add(Me._Label2_23)
		Me.Frame1.Controls.Add(Me._Label2_24)
		Me.Frame1.Controls.Add(Me._Label2_25)
		Me.Frame1.Controls.Add(Me._Label2_26)
		Me.Frame1.Controls.Add(Me._Label2_27)
		Me.Frame1.Controls.Add(Me._Label2_28)
		Me.Frame1.Controls.Add(Me._Label2_29)
		Me.Frame1.Controls.Add(Me._Label2_30)
		Me.Frame1.Controls.Add(Me._Label2_31)
		resources.ApplyResources(Me.Frame1, "Frame1")
		Me.Frame1.Name = "Frame1"
		Me.Frame1.TabStop = False
		'
		'_Label2_0
		'
		Me._Label2_0.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_0, "_Label2_0")
		Me._Label2_0.Name = "_Label2_0"
		'
		'_Label2_1
		'
		Me._Label2_1.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_1, "_Label2_1")
		Me._Label2_1.Name = "_Label2_1"
		'
		'_Label2_2
		'
		Me._Label2_2.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_2, "_Label2_2")
		Me._Label2_2.Name = "_Label2_2"
		'
		'_Label2_3
		'
		Me._Label2_3.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_3, "_Label2_3")
		Me._Label2_3.Name = "_Label2_3"
		'
		'_Label2_4
		'
		Me._Label2_4.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_4, "_Label2_4")
		Me._Label2_4.Name = "_Label2_4"
		'
		'_Label2_5
		'
		Me._Label2_5.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_5, "_Label2_5")
		Me._Label2_5.Name = "_Label2_5"
		'
		'_Label2_6
		'
		Me._Label2_6.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_6, "_Label2_6")
		Me._Label2_6.Name = "_Label2_6"
		'
		'_Label2_7
		'
		Me._Label2_7.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_7, "_Label2_7")
		Me._Label2_7.Name = "_Label2_7"
		'
		'_Label2_8
		'
		Me._Label2_8.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_8, "_Label2_8")
		Me._Label2_8.Name = "_Label2_8"
		'
		'_Label2_9
		'
		Me._Label2_9.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_9, "_Label2_9")
		Me._Label2_9.Name = "_Label2_9"
		'
		'_Label2_10
		'
		Me._Label2_10.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_10, "_Label2_10")
		Me._Label2_10.Name = "_Label2_10"
		'
		'_Label2_11
		'
		Me._Label2_11.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_11, "_Label2_11")
		Me._Label2_11.Name = "_Label2_11"
		'
		'_Label2_12
		'
		Me._Label2_12.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_12, "_Label2_12")
		Me._Label2_12.Name = "_Label2_12"
		'
		'_Label2_13
		'
		Me._Label2_13.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_13, "_Label2_13")
		Me._Label2_13.Name = "_Label2_13"
		'
		'_Label2_14
		'
		Me._Label2_14.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_14, "_Label2_14")
		Me._Label2_14.Name = "_Label2_14"
		'
		'_Label2_15
		'
		Me._Label2_15.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_15, "_Label2_15")
		Me._Label2_15.Name = "_Label2_15"
		'
		'_Label2_16
		'
		Me._Label2_16.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_16, "_Label2_16")
		Me._Label2_16.Name = "_Label2_16"
		'
		'_Label2_17
		'
		Me._Label2_17.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_17, "_Label2_17")
		Me._Label2_17.Name = "_Label2_17"
		'
		'_Label2_18
		'
		Me._Label2_18.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_18, "_Label2_18")
		Me._Label2_18.Name = "_Label2_18"
		'
		'_Label2_19
		'
		Me._Label2_19.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_19, "_Label2_19")
		Me._Label2_19.Name = "_Label2_19"
		'
		'_Label2_20
		'
		Me._Label2_20.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_20, "_Label2_20")
		Me._Label2_20.Name = "_Label2_20"
		'
		'_Label2_21
		'
		Me._Label2_21.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_21, "_Label2_21")
		Me._Label2_21.Name = "_Label2_21"
		'
		'_Label2_22
		'
		Me._Label2_22.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_22, "_Label2_22")
		Me._Label2_22.Name = "_Label2_22"
		'
		'_Label2_23
		'
		Me._Label2_23.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_23, "_Label2_23")
		Me._Label2_23.Name = "_Label2_23"
		'
		'_Label2_24
		'
		Me._Label2_24.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_24, "_Label2_24")
		Me._Label2_24.Name = "_Label2_24"
		'
		'_Label2_25
		'
		Me._Label2_25.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_25, "_Label2_25")
		Me._Label2_25.Name = "_Label2_25"
		'
		'_Label2_26
		'
		Me._Label2_26.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_26, "_Label2_26")
		Me._Label2_26.Name = "_Label2_26"
		'
		'_Label2_27
		'
		Me._Label2_27.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_27, "_Label2_27")
		Me._Label2_27.Name = "_Label2_27"
		'
		'_Label2_28
		'
		Me._Label2_28.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_28, "_Label2_28")
		Me._Label2_28.Name = "_Label2_28"
		'
		'_Label2_29
		'
		Me._Label2_29.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_29, "_Label2_29")
		Me._Label2_29.Name = "_Label2_29"
		'
		'_Label2_30
		'
		Me._Label2_30.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_30, "_Label2_30")
		Me._Label2_30.Name = "_Label2_30"
		'
		'_Label2_31
		'
		Me._Label2_31.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me._Label2_31, "_Label2_31")
		Me._Label2_31.Name = "_Label2_31"
		'
		'msg
		'
		resources.ApplyResources(Me.msg, "msg")
		Me.msg.Name = "msg"
		'
		'L_16
		'
		Me.L_16.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.L_16, "L_16")
		Me.L_16.Name = "L_16"
		'
		'L_10
		'
		Me.L_10.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.L_10, "L_10")
		Me.L_10.Name = "L_10"
		'
		'FrmHexBit
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.lblOverValue)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.T_16)
		Me.Controls.Add(Me.T_10)
		Me.Controls.Add(Me.cancel)
		Me.Controls.Add(Me.ok)
		Me.Controls.Add(Me.msg)
		Me.Controls.Add(Me.L_16)
		Me.Controls.Add(Me.L_10)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmHexBit"
		Me.Frame1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
End Namespace
