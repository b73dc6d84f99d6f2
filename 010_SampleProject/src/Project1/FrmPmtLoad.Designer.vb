Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPmtLoad
#Region "Windows フォーム デザイナで生成されたコード "
	Public Sub New()
		MyBase.New()
		'このコールは、Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'フォームが Dispose されるときに、コンポーネント一覧をクリーン アップするために
	'Dispose はオーバーライドされます。
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents ChkRecvByPage As System.Windows.Forms.CheckBox
	Public WithEvents ChkRecvByAxis As System.Windows.Forms.CheckBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Public WithEvents OptDrv As System.Windows.Forms.RadioButton
	Public WithEvents OptFil As System.Windows.Forms.RadioButton
	Public WithEvents OptDefault As System.Windows.Forms.RadioButton
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。 
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPmtLoad))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkRecvByPage = New System.Windows.Forms.CheckBox()
        Me.ChkRecvByAxis = New System.Windows.Forms.CheckBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.OptDrv = New System.Windows.Forms.RadioButton()
        Me.OptFil = New System.Windows.Forms.RadioButton()
        Me.OptDefault = New System.Windows.Forms.RadioButton()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkRecvByPage
        '
        resources.ApplyResources(Me.ChkRecvByPage, "ChkRecvByPage")
        Me.ChkRecvByPage.Checked = True
        Me.ChkRecvByPage.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRecvByPage.Name = "ChkRecvByPage"
        Me.ToolTip1.SetToolTip(Me.ChkRecvByPage, resources.GetString("ChkRecvByPage.ToolTip"))
        Me.ChkRecvByPage.UseVisualStyleBackColor = False
        '
        'ChkRecvByAxis
        '
        resources.ApplyResources(Me.ChkRecvByAxis, "ChkRecvByAxis")
        Me.ChkRecvByAxis.Checked = True
        Me.ChkRecvByAxis.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkRecvByAxis.Name = "ChkRecvByAxis"
        Me.ToolTip1.SetToolTip(Me.ChkRecvByAxis, resources.GetString("ChkRecvByAxis.ToolTip"))
        Me.ChkRecvByAxis.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.Command1, "Command1")
        Me.Command1.Name = "Command1"
        Me.ToolTip1.SetToolTip(Me.Command1, resources.GetString("Command1.ToolTip"))
        Me.Command1.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.OptDrv)
        Me.Frame1.Controls.Add(Me.OptFil)
        Me.Frame1.Controls.Add(Me.OptDefault)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabStop = False
        Me.ToolTip1.SetToolTip(Me.Frame1, resources.GetString("Frame1.ToolTip"))
        '
        'OptDrv
        '
        resources.ApplyResources(Me.OptDrv, "OptDrv")
        Me.OptDrv.Checked = True
        Me.OptDrv.Name = "OptDrv"
        Me.OptDrv.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptDrv, resources.GetString("OptDrv.ToolTip"))
        Me.OptDrv.UseVisualStyleBackColor = False
        '
        'OptFil
        '
        resources.ApplyResources(Me.OptFil, "OptFil")
        Me.OptFil.Name = "OptFil"
        Me.OptFil.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptFil, resources.GetString("OptFil.ToolTip"))
        Me.OptFil.UseVisualStyleBackColor = False
        '
        'OptDefault
        '
        resources.ApplyResources(Me.OptDefault, "OptDefault")
        Me.OptDefault.Name = "OptDefault"
        Me.OptDefault.TabStop = True
        Me.ToolTip1.SetToolTip(Me.OptDefault, resources.GetString("OptDefault.ToolTip"))
        Me.OptDefault.UseVisualStyleBackColor = False
        '
        'FrmPmtLoad
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.Command1
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ChkRecvByPage)
        Me.Controls.Add(Me.ChkRecvByAxis)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.Frame1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPmtLoad"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
