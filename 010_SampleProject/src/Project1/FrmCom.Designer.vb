Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmCom
#Region "Windows フォーム デザイナで生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'フォームは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents OK As System.Windows.Forms.Button
	Public WithEvents cancel As System.Windows.Forms.Button
	Public WithEvents borate As System.Windows.Forms.ComboBox
	Public WithEvents rs232c As System.Windows.Forms.ComboBox
	Public WithEvents label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents retry As System.Windows.Forms.TextBox
	Public WithEvents time2 As System.Windows.Forms.TextBox
	Public WithEvents time1 As System.Windows.Forms.TextBox
	Public WithEvents _Label3_2 As System.Windows.Forms.Label
	Public WithEvents _Label3_3 As System.Windows.Forms.Label
	Public WithEvents _Label3_1 As System.Windows.Forms.Label
	Public WithEvents label5 As System.Windows.Forms.Label
	Public WithEvents label4 As System.Windows.Forms.Label
	Public WithEvents _Label3_0 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmCom))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.OK = New System.Windows.Forms.Button
		Me.cancel = New System.Windows.Forms.Button
		Me.borate = New System.Windows.Forms.ComboBox
		Me.rs232c = New System.Windows.Forms.ComboBox
		Me.retry = New System.Windows.Forms.TextBox
		Me.time2 = New System.Windows.Forms.TextBox
		Me.time1 = New System.Windows.Forms.TextBox
		Me.retry_485 = New System.Windows.Forms.TextBox
		Me.time2_485 = New System.Windows.Forms.TextBox
		Me.time1_485 = New System.Windows.Forms.TextBox
		Me.Opt232 = New System.Windows.Forms.RadioButton
		Me.OptUSB = New System.Windows.Forms.RadioButton
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me._Label3_2 = New System.Windows.Forms.Label
		Me._Label3_3 = New System.Windows.Forms.Label
		Me._Label3_1 = New System.Windows.Forms.Label
		Me.label5 = New System.Windows.Forms.Label
		Me.label4 = New System.Windows.Forms.Label
		Me._Label3_0 = New System.Windows.Forms.Label
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.lblT2_485unit = New System.Windows.Forms.Label
		Me.lblRetry_485unit = New System.Windows.Forms.Label
		Me.lblT1_485unit = New System.Windows.Forms.Label
		Me.lblRetry_485 = New System.Windows.Forms.Label
		Me.lblT2_485 = New System.Windows.Forms.Label
		Me.lblT1_485 = New System.Windows.Forms.Label
		Me.FrameUsbEnable = New System.Windows.Forms.GroupBox
		Me.lblMessageCom = New System.Windows.Forms.Label
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
		Me.Frame2.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.Frame3.SuspendLayout()
		Me.FrameUsbEnable.SuspendLayout()
		Me.SuspendLayout()
		'
		'OK
		'
		Me.OK.AccessibleDescription = Nothing
		Me.OK.AccessibleName = Nothing
		resources.ApplyResources(Me.OK, "OK")
		Me.OK.BackgroundImage = Nothing
		Me.OK.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.OK, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.OK, CType(resources.GetObject("OK.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.OK, Nothing)
		Me.OK.Name = "OK"
		Me.HelpProvider1.SetShowHelp(Me.OK, CType(resources.GetObject("OK.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.OK, resources.GetString("OK.ToolTip"))
		Me.OK.UseVisualStyleBackColor = False
		'
		'cancel
		'
		Me.cancel.AccessibleDescription = Nothing
		Me.cancel.AccessibleName = Nothing
		resources.ApplyResources(Me.cancel, "cancel")
		Me.cancel.BackgroundImage = Nothing
		Me.cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cancel.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.cancel, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.cancel, CType(resources.GetObject("cancel.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.cancel, Nothing)
		Me.cancel.Name = "cancel"
		Me.HelpProvider1.SetShowHelp(Me.cancel, CType(resources.GetObject("cancel.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.cancel, resources.GetString("cancel.ToolTip"))
		Me.cancel.UseVisualStyleBackColor = False
		'
		'borate
		'
		Me.borate.AccessibleDescription = Nothing
		Me.borate.AccessibleName = Nothing
		resources.ApplyResources(Me.borate, "borate")
		Me.borate.BackgroundImage = Nothing
		Me.borate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.borate.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.borate, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.borate, CType(resources.GetObject("borate.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.borate, Nothing)
		Me.borate.Name = "borate"
		Me.HelpProvider1.SetShowHelp(Me.borate, CType(resources.GetObject("borate.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.borate, resources.GetString("borate.ToolTip"))
		'
		'rs232c
		'
		Me.rs232c.AccessibleDescription = Nothing
		Me.rs232c.AccessibleName = Nothing
		resources.ApplyResources(Me.rs232c, "rs232c")
		Me.rs232c.BackgroundImage = Nothing
		Me.rs232c.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.rs232c.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.rs232c, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.rs232c, CType(resources.GetObject("rs232c.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.rs232c, Nothing)
		Me.rs232c.Name = "rs232c"
		Me.HelpProvider1.SetShowHelp(Me.rs232c, CType(resources.GetObject("rs232c.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.rs232c, resources.GetString("rs232c.ToolTip"))
		'
		'retry
		'
		Me.retry.AcceptsReturn = True
		Me.retry.AccessibleDescription = Nothing
		Me.retry.AccessibleName = Nothing
		resources.ApplyResources(Me.retry, "retry")
		Me.retry.BackgroundImage = Nothing
		Me.retry.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.retry.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.retry, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.retry, CType(resources.GetObject("retry.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.retry, Nothing)
		Me.retry.Name = "retry"
		Me.HelpProvider1.SetShowHelp(Me.retry, CType(resources.GetObject("retry.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.retry, resources.GetString("retry.ToolTip"))
		'
		'time2
		'
		Me.time2.AcceptsReturn = True
		Me.time2.AccessibleDescription = Nothing
		Me.time2.AccessibleName = Nothing
		resources.ApplyResources(Me.time2, "time2")
		Me.time2.BackgroundImage = Nothing
		Me.time2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.time2.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.time2, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.time2, CType(resources.GetObject("time2.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.time2, Nothing)
		Me.time2.Name = "time2"
		Me.HelpProvider1.SetShowHelp(Me.time2, CType(resources.GetObject("time2.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.time2, resources.GetString("time2.ToolTip"))
		'
		'time1
		'
		Me.time1.AcceptsReturn = True
		Me.time1.AccessibleDescription = Nothing
		Me.time1.AccessibleName = Nothing
		resources.ApplyResources(Me.time1, "time1")
		Me.time1.BackgroundImage = Nothing
		Me.time1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.time1.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.time1, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.time1, CType(resources.GetObject("time1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.time1, Nothing)
		Me.time1.Name = "time1"
		Me.HelpProvider1.SetShowHelp(Me.time1, CType(resources.GetObject("time1.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.time1, resources.GetString("time1.ToolTip"))
		'
		'retry_485
		'
		Me.retry_485.AcceptsReturn = True
		Me.retry_485.AccessibleDescription = Nothing
		Me.retry_485.AccessibleName = Nothing
		resources.ApplyResources(Me.retry_485, "retry_485")
		Me.retry_485.BackgroundImage = Nothing
		Me.retry_485.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.retry_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.retry_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.retry_485, CType(resources.GetObject("retry_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.retry_485, Nothing)
		Me.retry_485.Name = "retry_485"
		Me.HelpProvider1.SetShowHelp(Me.retry_485, CType(resources.GetObject("retry_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.retry_485, resources.GetString("retry_485.ToolTip"))
		'
		'time2_485
		'
		Me.time2_485.AcceptsReturn = True
		Me.time2_485.AccessibleDescription = Nothing
		Me.time2_485.AccessibleName = Nothing
		resources.ApplyResources(Me.time2_485, "time2_485")
		Me.time2_485.BackgroundImage = Nothing
		Me.time2_485.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.time2_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.time2_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.time2_485, CType(resources.GetObject("time2_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.time2_485, Nothing)
		Me.time2_485.Name = "time2_485"
		Me.HelpProvider1.SetShowHelp(Me.time2_485, CType(resources.GetObject("time2_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.time2_485, resources.GetString("time2_485.ToolTip"))
		'
		'time1_485
		'
		Me.time1_485.AcceptsReturn = True
		Me.time1_485.AccessibleDescription = Nothing
		Me.time1_485.AccessibleName = Nothing
		resources.ApplyResources(Me.time1_485, "time1_485")
		Me.time1_485.BackgroundImage = Nothing
		Me.time1_485.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.time1_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.time1_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.time1_485, CType(resources.GetObject("time1_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.time1_485, Nothing)
		Me.time1_485.Name = "time1_485"
		Me.HelpProvider1.SetShowHelp(Me.time1_485, CType(resources.GetObject("time1_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.time1_485, resources.GetString("time1_485.ToolTip"))
		'
		'Opt232
		'
		Me.Opt232.AccessibleDescription = Nothing
		Me.Opt232.AccessibleName = Nothing
		resources.ApplyResources(Me.Opt232, "Opt232")
		Me.Opt232.BackgroundImage = Nothing
		Me.Opt232.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.Opt232, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.Opt232, CType(resources.GetObject("Opt232.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.Opt232, Nothing)
		Me.Opt232.Name = "Opt232"
		Me.HelpProvider1.SetShowHelp(Me.Opt232, CType(resources.GetObject("Opt232.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.Opt232, resources.GetString("Opt232.ToolTip"))
		Me.Opt232.UseVisualStyleBackColor = True
		'
		'OptUSB
		'
		Me.OptUSB.AccessibleDescription = Nothing
		Me.OptUSB.AccessibleName = Nothing
		resources.ApplyResources(Me.OptUSB, "OptUSB")
		Me.OptUSB.BackgroundImage = Nothing
		Me.OptUSB.Checked = True
		Me.OptUSB.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.OptUSB, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.OptUSB, CType(resources.GetObject("OptUSB.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.OptUSB, Nothing)
		Me.OptUSB.Name = "OptUSB"
		Me.HelpProvider1.SetShowHelp(Me.OptUSB, CType(resources.GetObject("OptUSB.ShowHelp"), Boolean))
		Me.OptUSB.TabStop = True
		Me.ToolTip1.SetToolTip(Me.OptUSB, resources.GetString("OptUSB.ToolTip"))
		Me.OptUSB.UseVisualStyleBackColor = True
		'
		'Frame2
		'
		Me.Frame2.AccessibleDescription = Nothing
		Me.Frame2.AccessibleName = Nothing
		resources.ApplyResources(Me.Frame2, "Frame2")
		Me.Frame2.BackgroundImage = Nothing
		Me.Frame2.Controls.Add(Me.borate)
		Me.Frame2.Controls.Add(Me.rs232c)
		Me.Frame2.Controls.Add(Me.label2)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.Frame2, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.Frame2, CType(resources.GetObject("Frame2.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.Frame2, Nothing)
		Me.Frame2.Name = "Frame2"
		Me.HelpProvider1.SetShowHelp(Me.Frame2, CType(resources.GetObject("Frame2.ShowHelp"), Boolean))
		Me.Frame2.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame2, resources.GetString("Frame2.ToolTip"))
		'
		'label2
		'
		Me.label2.AccessibleDescription = Nothing
		Me.label2.AccessibleName = Nothing
		resources.ApplyResources(Me.label2, "label2")
		Me.label2.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.label2, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.label2, CType(resources.GetObject("label2.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.label2, Nothing)
		Me.label2.Name = "label2"
		Me.HelpProvider1.SetShowHelp(Me.label2, CType(resources.GetObject("label2.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.label2, resources.GetString("label2.ToolTip"))
		'
		'Label1
		'
		Me.Label1.AccessibleDescription = Nothing
		Me.Label1.AccessibleName = Nothing
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.Label1, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.Label1, CType(resources.GetObject("Label1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.Label1, Nothing)
		Me.Label1.Name = "Label1"
		Me.HelpProvider1.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.Label1, resources.GetString("Label1.ToolTip"))
		'
		'Frame1
		'
		Me.Frame1.AccessibleDescription = Nothing
		Me.Frame1.AccessibleName = Nothing
		resources.ApplyResources(Me.Frame1, "Frame1")
		Me.Frame1.BackgroundImage = Nothing
		Me.Frame1.Controls.Add(Me.retry)
		Me.Frame1.Controls.Add(Me.time2)
		Me.Frame1.Controls.Add(Me.time1)
		Me.Frame1.Controls.Add(Me._Label3_2)
		Me.Frame1.Controls.Add(Me._Label3_3)
		Me.Frame1.Controls.Add(Me._Label3_1)
		Me.Frame1.Controls.Add(Me.label5)
		Me.Frame1.Controls.Add(Me.label4)
		Me.Frame1.Controls.Add(Me._Label3_0)
		Me.Frame1.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.Frame1, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.Frame1, CType(resources.GetObject("Frame1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.Frame1, Nothing)
		Me.Frame1.Name = "Frame1"
		Me.HelpProvider1.SetShowHelp(Me.Frame1, CType(resources.GetObject("Frame1.ShowHelp"), Boolean))
		Me.Frame1.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame1, resources.GetString("Frame1.ToolTip"))
		'
		'_Label3_2
		'
		Me._Label3_2.AccessibleDescription = Nothing
		Me._Label3_2.AccessibleName = Nothing
		resources.ApplyResources(Me._Label3_2, "_Label3_2")
		Me._Label3_2.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me._Label3_2, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me._Label3_2, CType(resources.GetObject("_Label3_2.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me._Label3_2, Nothing)
		Me._Label3_2.Name = "_Label3_2"
		Me.HelpProvider1.SetShowHelp(Me._Label3_2, CType(resources.GetObject("_Label3_2.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me._Label3_2, resources.GetString("_Label3_2.ToolTip"))
		'
		'_Label3_3
		'
		Me._Label3_3.AccessibleDescription = Nothing
		Me._Label3_3.AccessibleName = Nothing
		resources.ApplyResources(Me._Label3_3, "_Label3_3")
		Me._Label3_3.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me._Label3_3, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me._Label3_3, CType(resources.GetObject("_Label3_3.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me._Label3_3, Nothing)
		Me._Label3_3.Name = "_Label3_3"
		Me.HelpProvider1.SetShowHelp(Me._Label3_3, CType(resources.GetObject("_Label3_3.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me._Label3_3, resources.GetString("_Label3_3.ToolTip"))
		'
		'_Label3_1
		'
		Me._Label3_1.AccessibleDescription = Nothing
		Me._Label3_1.AccessibleName = Nothing
		resources.ApplyResources(Me._Label3_1, "_Label3_1")
		Me._Label3_1.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me._Label3_1, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me._Label3_1, CType(resources.GetObject("_Label3_1.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me._Label3_1, Nothing)
		Me._Label3_1.Name = "_Label3_1"
		Me.HelpProvider1.SetShowHelp(Me._Label3_1, CType(resources.GetObject("_Label3_1.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me._Label3_1, resources.GetString("_Label3_1.ToolTip"))
		'
		'label5
		'
		Me.label5.AccessibleDescription = Nothing
		Me.label5.AccessibleName = Nothing
		resources.ApplyResources(Me.label5, "label5")
		Me.label5.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.label5, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.label5, CType(resources.GetObject("label5.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.label5, Nothing)
		Me.label5.Name = "label5"
		Me.HelpProvider1.SetShowHelp(Me.label5, CType(resources.GetObject("label5.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.label5, resources.GetString("label5.ToolTip"))
		'
		'label4
		'
		Me.label4.AccessibleDescription = Nothing
		Me.label4.AccessibleName = Nothing
		resources.ApplyResources(Me.label4, "label4")
		Me.label4.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.label4, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.label4, CType(resources.GetObject("label4.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.label4, Nothing)
		Me.label4.Name = "label4"
		Me.HelpProvider1.SetShowHelp(Me.label4, CType(resources.GetObject("label4.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.label4, resources.GetString("label4.ToolTip"))
		'
		'_Label3_0
		'
		Me._Label3_0.AccessibleDescription = Nothing
		Me._Label3_0.AccessibleName = Nothing
		resources.ApplyResources(Me._Label3_0, "_Label3_0")
		Me._Label3_0.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me._Label3_0, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me._Label3_0, CType(resources.GetObject("_Label3_0.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me._Label3_0, Nothing)
		Me._Label3_0.Name = "_Label3_0"
		Me.HelpProvider1.SetShowHelp(Me._Label3_0, CType(resources.GetObject("_Label3_0.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me._Label3_0, resources.GetString("_Label3_0.ToolTip"))
		'
		'Frame3
		'
		Me.Frame3.AccessibleDescription = Nothing
		Me.Frame3.AccessibleName = Nothing
		resources.ApplyResources(Me.Frame3, "Frame3")
		Me.Frame3.BackgroundImage = Nothing
		Me.Frame3.Controls.Add(Me.retry_485)
		Me.Frame3.Controls.Add(Me.time2_485)
		Me.Frame3.Controls.Add(Me.time1_485)
		Me.Frame3.Controls.Add(Me.lblT2_485unit)
		Me.Frame3.Controls.Add(Me.lblRetry_485unit)
		Me.Frame3.Controls.Add(Me.lblT1_485unit)
		Me.Frame3.Controls.Add(Me.lblRetry_485)
		Me.Frame3.Controls.Add(Me.lblT2_485)
		Me.Frame3.Controls.Add(Me.lblT1_485)
		Me.Frame3.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.Frame3, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.Frame3, CType(resources.GetObject("Frame3.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.Frame3, Nothing)
		Me.Frame3.Name = "Frame3"
		Me.HelpProvider1.SetShowHelp(Me.Frame3, CType(resources.GetObject("Frame3.ShowHelp"), Boolean))
		Me.Frame3.TabStop = False
		Me.ToolTip1.SetToolTip(Me.Frame3, resources.GetString("Frame3.ToolTip"))
		'
		'lblT2_485unit
		'
		Me.lblT2_485unit.AccessibleDescription = Nothing
		Me.lblT2_485unit.AccessibleName = Nothing
		resources.ApplyResources(Me.lblT2_485unit, "lblT2_485unit")
		Me.lblT2_485unit.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblT2_485unit, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblT2_485unit, CType(resources.GetObject("lblT2_485unit.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblT2_485unit, Nothing)
		Me.lblT2_485unit.Name = "lblT2_485unit"
		Me.HelpProvider1.SetShowHelp(Me.lblT2_485unit, CType(resources.GetObject("lblT2_485unit.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblT2_485unit, resources.GetString("lblT2_485unit.ToolTip"))
		'
		'lblRetry_485unit
		'
		Me.lblRetry_485unit.AccessibleDescription = Nothing
		Me.lblRetry_485unit.AccessibleName = Nothing
		resources.ApplyResources(Me.lblRetry_485unit, "lblRetry_485unit")
		Me.lblRetry_485unit.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblRetry_485unit, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblRetry_485unit, CType(resources.GetObject("lblRetry_485unit.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblRetry_485unit, Nothing)
		Me.lblRetry_485unit.Name = "lblRetry_485unit"
		Me.HelpProvider1.SetShowHelp(Me.lblRetry_485unit, CType(resources.GetObject("lblRetry_485unit.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblRetry_485unit, resources.GetString("lblRetry_485unit.ToolTip"))
		'
		'lblT1_485unit
		'
		Me.lblT1_485unit.AccessibleDescription = Nothing
		Me.lblT1_485unit.AccessibleName = Nothing
		resources.ApplyResources(Me.lblT1_485unit, "lblT1_485unit")
		Me.lblT1_485unit.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblT1_485unit, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblT1_485unit, CType(resources.GetObject("lblT1_485unit.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblT1_485unit, Nothing)
		Me.lblT1_485unit.Name = "lblT1_485unit"
		Me.HelpProvider1.SetShowHelp(Me.lblT1_485unit, CType(resources.GetObject("lblT1_485unit.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblT1_485unit, resources.GetString("lblT1_485unit.ToolTip"))
		'
		'lblRetry_485
		'
		Me.lblRetry_485.AccessibleDescription = Nothing
		Me.lblRetry_485.AccessibleName = Nothing
		resources.ApplyResources(Me.lblRetry_485, "lblRetry_485")
		Me.lblRetry_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblRetry_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblRetry_485, CType(resources.GetObject("lblRetry_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblRetry_485, Nothing)
		Me.lblRetry_485.Name = "lblRetry_485"
		Me.HelpProvider1.SetShowHelp(Me.lblRetry_485, CType(resources.GetObject("lblRetry_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblRetry_485, resources.GetString("lblRetry_485.ToolTip"))
		'
		'lblT2_485
		'
		Me.lblT2_485.AccessibleDescription = Nothing
		Me.lblT2_485.AccessibleName = Nothing
		resources.ApplyResources(Me.lblT2_485, "lblT2_485")
		Me.lblT2_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblT2_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblT2_485, CType(resources.GetObject("lblT2_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblT2_485, Nothing)
		Me.lblT2_485.Name = "lblT2_485"
		Me.HelpProvider1.SetShowHelp(Me.lblT2_485, CType(resources.GetObject("lblT2_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblT2_485, resources.GetString("lblT2_485.ToolTip"))
		'
		'lblT1_485
		'
		Me.lblT1_485.AccessibleDescription = Nothing
		Me.lblT1_485.AccessibleName = Nothing
		resources.ApplyResources(Me.lblT1_485, "lblT1_485")
		Me.lblT1_485.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblT1_485, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblT1_485, CType(resources.GetObject("lblT1_485.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblT1_485, Nothing)
		Me.lblT1_485.Name = "lblT1_485"
		Me.HelpProvider1.SetShowHelp(Me.lblT1_485, CType(resources.GetObject("lblT1_485.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblT1_485, resources.GetString("lblT1_485.ToolTip"))
		'
		'FrameUsbEnable
		'
		Me.FrameUsbEnable.AccessibleDescription = Nothing
		Me.FrameUsbEnable.AccessibleName = Nothing
		resources.ApplyResources(Me.FrameUsbEnable, "FrameUsbEnable")
		Me.FrameUsbEnable.BackgroundImage = Nothing
		Me.FrameUsbEnable.Controls.Add(Me.lblMessageCom)
		Me.FrameUsbEnable.Controls.Add(Me.Opt232)
		Me.FrameUsbEnable.Controls.Add(Me.OptUSB)
		Me.FrameUsbEnable.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.FrameUsbEnable, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.FrameUsbEnable, CType(resources.GetObject("FrameUsbEnable.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.FrameUsbEnable, Nothing)
		Me.FrameUsbEnable.Name = "FrameUsbEnable"
		Me.HelpProvider1.SetShowHelp(Me.FrameUsbEnable, CType(resources.GetObject("FrameUsbEnable.ShowHelp"), Boolean))
		Me.FrameUsbEnable.TabStop = False
		Me.ToolTip1.SetToolTip(Me.FrameUsbEnable, resources.GetString("FrameUsbEnable.ToolTip"))
		'
		'lblMessageCom
		'
		Me.lblMessageCom.AccessibleDescription = Nothing
		Me.lblMessageCom.AccessibleName = Nothing
		resources.ApplyResources(Me.lblMessageCom, "lblMessageCom")
		Me.lblMessageCom.Font = Nothing
		Me.HelpProvider1.SetHelpKeyword(Me.lblMessageCom, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me.lblMessageCom, CType(resources.GetObject("lblMessageCom.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me.lblMessageCom, Nothing)
		Me.lblMessageCom.Name = "lblMessageCom"
		Me.HelpProvider1.SetShowHelp(Me.lblMessageCom, CType(resources.GetObject("lblMessageCom.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.lblMessageCom, resources.GetString("lblMessageCom.ToolTip"))
		'
		'HelpProvider1
		'
		Me.HelpProvider1.HelpNamespace = Nothing
		'
		'FrmCom
		'
		Me.AcceptButton = Me.OK
		Me.AccessibleDescription = Nothing
		Me.AccessibleName = Nothing
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.BackgroundImage = Nothing
		Me.CancelButton = Me.cancel
		Me.Controls.Add(Me.FrameUsbEnable)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.OK)
		Me.Controls.Add(Me.cancel)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Frame1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.HelpProvider1.SetHelpKeyword(Me, Nothing)
		Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.HelpProvider1.SetHelpString(Me, Nothing)
		Me.Icon = Nothing
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmCom"
		Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
		Me.Frame2.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.FrameUsbEnable.ResumeLayout(False)
		Me.FrameUsbEnable.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents retry_485 As System.Windows.Forms.TextBox
	Public WithEvents time2_485 As System.Windows.Forms.TextBox
	Public WithEvents time1_485 As System.Windows.Forms.TextBox
	Public WithEvents lblT2_485unit As System.Windows.Forms.Label
	Public WithEvents lblRetry_485unit As System.Windows.Forms.Label
	Public WithEvents lblT1_485unit As System.Windows.Forms.Label
	Public WithEvents lblRetry_485 As System.Windows.Forms.Label
	Public WithEvents lblT2_485 As System.Windows.Forms.Label
	Public WithEvents lblT1_485 As System.Windows.Forms.Label
	Friend WithEvents FrameUsbEnable As System.Windows.Forms.GroupBox
	Friend WithEvents OptUSB As System.Windows.Forms.RadioButton
	Friend WithEvents Opt232 As System.Windows.Forms.RadioButton
	Friend WithEvents lblMessageCom As System.Windows.Forms.Label
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
#End Region
End Class
End Namespace
