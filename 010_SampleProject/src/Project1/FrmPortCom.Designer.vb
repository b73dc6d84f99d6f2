Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPortCom
#Region "Windows フォーム デザイナーで生成されたコード "

	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナーで必要です。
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

	'Windows フォーム デザイナーで必要です。
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdDataCheck As System.Windows.Forms.Button
	Public WithEvents OptUsb As System.Windows.Forms.RadioButton
	Public WithEvents OptNoDrv As System.Windows.Forms.RadioButton
	Public WithEvents Lbl232Msg As System.Windows.Forms.Label
	Public WithEvents LblNoDrvMsg As System.Windows.Forms.Label
	Public WithEvents FrmDrv As System.Windows.Forms.GroupBox
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents CmdCancel As System.Windows.Forms.Button
    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPortCom))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdDataCheck = New System.Windows.Forms.Button()
        Me.OptUsb = New System.Windows.Forms.RadioButton()
        Me.OptNoDrv = New System.Windows.Forms.RadioButton()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdUpdate = New System.Windows.Forms.Button()
	Me.OptWifi = New System.Windows.Forms.RadioButton
	Me.CmdNickName = New System.Windows.Forms.Button
	Me.FrmDrv = New System.Windows.Forms.GroupBox()
	Me.LblWifiMsg = New System.Windows.Forms.Label
	Me.lblSeriesAutoSet = New System.Windows.Forms.Label
	Me.ChkSeriesAutoSet = New System.Windows.Forms.CheckBox
        Me.dvgSelectAmp = New Project1.DataGridViewEx()
        Me.Lbl232Msg = New System.Windows.Forms.Label()
        Me.LblNoDrvMsg = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FrmDrv.SuspendLayout()
        CType(Me.dvgSelectAmp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdDataCheck
        '
        resources.ApplyResources(Me.CmdDataCheck, "CmdDataCheck")
        Me.CmdDataCheck.Name = "CmdDataCheck"
        Me.HelpProvider1.SetShowHelp(Me.CmdDataCheck, CType(resources.GetObject("CmdDataCheck.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdDataCheck, resources.GetString("CmdDataCheck.ToolTip"))
        Me.CmdDataCheck.UseVisualStyleBackColor = False
        '
        'OptUsb
        '
        resources.ApplyResources(Me.OptUsb, "OptUsb")
        Me.OptUsb.Checked = True
        Me.OptUsb.Name = "OptUsb"
        Me.HelpProvider1.SetShowHelp(Me.OptUsb, CType(resources.GetObject("OptUsb.ShowHelp"), Boolean))
        Me.OptUsb.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptUsb, resources.GetString("OptUsb.ToolTip"))
        Me.OptUsb.UseVisualStyleBackColor = False
        '
        'OptNoDrv
        '
        resources.ApplyResources(Me.OptNoDrv, "OptNoDrv")
        Me.OptNoDrv.Name = "OptNoDrv"
        Me.HelpProvider1.SetShowHelp(Me.OptNoDrv, CType(resources.GetObject("OptNoDrv.ShowHelp"), Boolean))
        Me.OptNoDrv.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptNoDrv, resources.GetString("OptNoDrv.ToolTip"))
        Me.OptNoDrv.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.HelpProvider1.SetShowHelp(Me.CmdOk, CType(resources.GetObject("CmdOk.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.HelpProvider1.SetShowHelp(Me.CmdCancel, CType(resources.GetObject("CmdCancel.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdUpdate
        '
        resources.ApplyResources(Me.CmdUpdate, "CmdUpdate")
        Me.CmdUpdate.Name = "CmdUpdate"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdate, CType(resources.GetObject("CmdUpdate.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdUpdate, resources.GetString("CmdUpdate.ToolTip"))
        Me.CmdUpdate.UseVisualStyleBackColor = False
        '
        'OptWifi
        '
        resources.ApplyResources(Me.OptWifi, "OptWifi")
        Me.OptWifi.Name = "OptWifi"
        Me.HelpProvider1.SetShowHelp(Me.OptWifi, CType(resources.GetObject("OptWifi.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.OptWifi, resources.GetString("OptWifi.ToolTip"))
        Me.OptWifi.UseVisualStyleBackColor = False
        '
        'CmdNickName
        '
        resources.ApplyResources(Me.CmdNickName, "CmdNickName")
        Me.CmdNickName.Name = "CmdNickName"
        Me.HelpProvider1.SetShowHelp(Me.CmdNickName, CType(resources.GetObject("CmdNickName.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdNickName, resources.GetString("CmdNickName.ToolTip"))
        Me.CmdNickName.UseVisualStyleBackColor = False
        '
        'FrmDrv
        '
        resources.ApplyResources(Me.FrmDrv, "FrmDrv")
        Me.FrmDrv.Controls.Add(Me.LblWifiMsg)
        Me.FrmDrv.Controls.Add(Me.OptWifi)
        Me.FrmDrv.Controls.Add(Me.lblSeriesAutoSet)
        Me.FrmDrv.Controls.Add(Me.ChkSeriesAutoSet)
        Me.FrmDrv.Controls.Add(Me.dvgSelectAmp)
        Me.FrmDrv.Controls.Add(Me.OptUsb)
        Me.FrmDrv.Controls.Add(Me.OptNoDrv)
        Me.FrmDrv.Controls.Add(Me.Lbl232Msg)
        Me.FrmDrv.Controls.Add(Me.LblNoDrvMsg)
        Me.FrmDrv.Name = "FrmDrv"
        Me.HelpProvider1.SetShowHelp(Me.FrmDrv, CType(resources.GetObject("FrmDrv.ShowHelp"), Boolean))
        Me.FrmDrv.TabStop = False
        '
        'LblWifiMsg
        '
        resources.ApplyResources(Me.LblWifiMsg, "LblWifiMsg")
        Me.LblWifiMsg.Name = "LblWifiMsg"
        Me.HelpProvider1.SetShowHelp(Me.LblWifiMsg, CType(resources.GetObject("LblWifiMsg.ShowHelp"), Boolean))
        '
        'lblSeriesAutoSet
        '
        resources.ApplyResources(Me.lblSeriesAutoSet, "lblSeriesAutoSet")
        Me.lblSeriesAutoSet.Name = "lblSeriesAutoSet"
        Me.HelpProvider1.SetShowHelp(Me.lblSeriesAutoSet, CType(resources.GetObject("lblSeriesAutoSet.ShowHelp"), Boolean))
        '
        'ChkSeriesAutoSet
        '
        resources.ApplyResources(Me.ChkSeriesAutoSet, "ChkSeriesAutoSet")
        Me.ChkSeriesAutoSet.Name = "ChkSeriesAutoSet"
        Me.HelpProvider1.SetShowHelp(Me.ChkSeriesAutoSet, CType(resources.GetObject("ChkSeriesAutoSet.ShowHelp"), Boolean))
        Me.ChkSeriesAutoSet.UseCompatibleTextRendering = True
        Me.ChkSeriesAutoSet.UseVisualStyleBackColor = True
        '
        'dvgSelectAmp
        '
        Me.dvgSelectAmp.AllowUserToAddRows = False
        Me.dvgSelectAmp.AllowUserToDeleteRows = False
        Me.dvgSelectAmp.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dvgSelectAmp, "dvgSelectAmp")
        Me.dvgSelectAmp.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgSelectAmp.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgSelectAmp.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgSelectAmp.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgSelectAmp.EnableHeadersVisualStyles = False
        Me.dvgSelectAmp.MultiSelect = False
        Me.dvgSelectAmp.Name = "dvgSelectAmp"
        Me.dvgSelectAmp.RowTemplate.Height = 20
        Me.dvgSelectAmp.RowTemplate.ReadOnly = True
        Me.dvgSelectAmp.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvgSelectAmp.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dvgSelectAmp, CType(resources.GetObject("dvgSelectAmp.ShowHelp"), Boolean))
        Me.dvgSelectAmp.StandardTab = True
        '
        'Lbl232Msg
        '
        resources.ApplyResources(Me.Lbl232Msg, "Lbl232Msg")
        Me.Lbl232Msg.Name = "Lbl232Msg"
        Me.HelpProvider1.SetShowHelp(Me.Lbl232Msg, CType(resources.GetObject("Lbl232Msg.ShowHelp"), Boolean))
        '
        'LblNoDrvMsg
        '
        resources.ApplyResources(Me.LblNoDrvMsg, "LblNoDrvMsg")
        Me.LblNoDrvMsg.Name = "LblNoDrvMsg"
        Me.HelpProvider1.SetShowHelp(Me.LblNoDrvMsg, CType(resources.GetObject("LblNoDrvMsg.ShowHelp"), Boolean))
        '
        'Timer1
        '
        Me.Timer1.Interval = 10
        '
        'FrmPortCom
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.CmdNickName)
        Me.Controls.Add(Me.CmdUpdate)
        Me.Controls.Add(Me.CmdDataCheck)
        Me.Controls.Add(Me.FrmDrv)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdCancel)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPortCom"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.FrmDrv.ResumeLayout(False)
        Me.FrmDrv.PerformLayout()
        CType(Me.dvgSelectAmp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

	End Sub
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents dvgSelectAmp As DataGridViewEx
	Friend WithEvents CmdUpdate As System.Windows.Forms.Button
    Friend WithEvents ChkSeriesAutoSet As System.Windows.Forms.CheckBox
	Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents lblSeriesAutoSet As System.Windows.Forms.Label
	Public WithEvents OptWifi As System.Windows.Forms.RadioButton
    Public WithEvents LblWifiMsg As System.Windows.Forms.Label
	Friend WithEvents CmdNickName As System.Windows.Forms.Button
#End Region
End Class
End Namespace
