Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSysCon
#Region "Windows フォーム デザイナによって生成されたコード "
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Chk485Err As System.Windows.Forms.CheckBox
	Public WithEvents CmdSetkiSyuMei As System.Windows.Forms.Button
	Public WithEvents CmdSavePmt As System.Windows.Forms.Button
	Public WithEvents ChkBlkLog As System.Windows.Forms.CheckBox
	Public WithEvents ChkDmyCom As System.Windows.Forms.CheckBox
	Public WithEvents CmdSave As System.Windows.Forms.Button
	Public WithEvents CmdComTest As System.Windows.Forms.Button
	Public WithEvents ChkLogWin As System.Windows.Forms.CheckBox
	Public WithEvents ChkComLog As System.Windows.Forms.CheckBox
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSysCon))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Chk485Err = New System.Windows.Forms.CheckBox()
        Me.CmdSetkiSyuMei = New System.Windows.Forms.Button()
        Me.CmdSavePmt = New System.Windows.Forms.Button()
        Me.ChkBlkLog = New System.Windows.Forms.CheckBox()
        Me.ChkDmyCom = New System.Windows.Forms.CheckBox()
        Me.CmdSave = New System.Windows.Forms.Button()
        Me.CmdComTest = New System.Windows.Forms.Button()
        Me.ChkLogWin = New System.Windows.Forms.CheckBox()
        Me.ChkComLog = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Chk485Err
        '
        resources.ApplyResources(Me.Chk485Err, "Chk485Err")
        Me.Chk485Err.Name = "Chk485Err"
        Me.Chk485Err.UseVisualStyleBackColor = False
        '
        'CmdSetkiSyuMei
        '
        resources.ApplyResources(Me.CmdSetkiSyuMei, "CmdSetkiSyuMei")
        Me.CmdSetkiSyuMei.Name = "CmdSetkiSyuMei"
        Me.CmdSetkiSyuMei.UseVisualStyleBackColor = False
        '
        'CmdSavePmt
        '
        resources.ApplyResources(Me.CmdSavePmt, "CmdSavePmt")
        Me.CmdSavePmt.Name = "CmdSavePmt"
        Me.CmdSavePmt.UseVisualStyleBackColor = False
        '
        'ChkBlkLog
        '
        resources.ApplyResources(Me.ChkBlkLog, "ChkBlkLog")
        Me.ChkBlkLog.Name = "ChkBlkLog"
        Me.ChkBlkLog.UseVisualStyleBackColor = False
        '
        'ChkDmyCom
        '
        resources.ApplyResources(Me.ChkDmyCom, "ChkDmyCom")
        Me.ChkDmyCom.Name = "ChkDmyCom"
        Me.ChkDmyCom.UseVisualStyleBackColor = False
        '
        'CmdSave
        '
        resources.ApplyResources(Me.CmdSave, "CmdSave")
        Me.CmdSave.Name = "CmdSave"
        Me.CmdSave.UseVisualStyleBackColor = False
        '
        'CmdComTest
        '
        resources.ApplyResources(Me.CmdComTest, "CmdComTest")
        Me.CmdComTest.Name = "CmdComTest"
        Me.CmdComTest.UseVisualStyleBackColor = False
        '
        'ChkLogWin
        '
        resources.ApplyResources(Me.ChkLogWin, "ChkLogWin")
        Me.ChkLogWin.Name = "ChkLogWin"
        Me.ChkLogWin.UseVisualStyleBackColor = False
        '
        'ChkComLog
        '
        resources.ApplyResources(Me.ChkComLog, "ChkComLog")
        Me.ChkComLog.Name = "ChkComLog"
        Me.ChkComLog.UseVisualStyleBackColor = False
        '
        'FrmSysCon
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.Chk485Err)
        Me.Controls.Add(Me.CmdSetkiSyuMei)
        Me.Controls.Add(Me.CmdSavePmt)
        Me.Controls.Add(Me.ChkBlkLog)
        Me.Controls.Add(Me.ChkDmyCom)
        Me.Controls.Add(Me.CmdSave)
        Me.Controls.Add(Me.CmdComTest)
        Me.Controls.Add(Me.ChkLogWin)
        Me.Controls.Add(Me.ChkComLog)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSysCon"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
