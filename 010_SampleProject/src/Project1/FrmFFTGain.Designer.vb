Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmFFTGain
#Region "Inserted by Designer"
	Inherits System.Windows.Forms.Form

	'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents TimDatPol As System.Windows.Forms.Timer
	Public WithEvents TimExecPol As System.Windows.Forms.Timer
    Public WithEvents CmdTekiyou As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFFTGain))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdTekiyou = New System.Windows.Forms.Button()
        Me.TxtInarsha = New System.Windows.Forms.TextBox()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdZiKkou = New System.Windows.Forms.Button()
        Me._Frame1_0 = New System.Windows.Forms.GroupBox()
        Me.FramMode = New System.Windows.Forms.GroupBox()
        Me.RadioFilter2 = New System.Windows.Forms.RadioButton()
        Me.RadioFilter1 = New System.Windows.Forms.RadioButton()
        Me.RadioFilter0 = New System.Windows.Forms.RadioButton()
        Me.ChkAuto = New System.Windows.Forms.CheckBox()
        Me.OutputParam = New Project1.DataGridViewEx()
        Me.Outputfpfz = New Project1.DataGridViewEx()
        Me.FramInarsha = New System.Windows.Forms.GroupBox()
        Me._Lbl1_0 = New System.Windows.Forms.Label()
        Me.FramOutput = New System.Windows.Forms.GroupBox()
        Me.LblResult = New System.Windows.Forms.Label()
        Me.LblBui = New System.Windows.Forms.Label()
        Me._Lbl1_3 = New System.Windows.Forms.Label()
        Me.LblKsy = New System.Windows.Forms.Label()
        Me._Lbl1_2 = New System.Windows.Forms.Label()
        Me.TimDatPol = New System.Windows.Forms.Timer(Me.components)
        Me.TimExecPol = New System.Windows.Forms.Timer(Me.components)
        Me._Frame1_0.SuspendLayout()
        Me.FramMode.SuspendLayout()
        CType(Me.OutputParam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Outputfpfz, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FramInarsha.SuspendLayout()
        Me.FramOutput.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmdTekiyou
        '
        resources.ApplyResources(Me.CmdTekiyou, "CmdTekiyou")
        Me.CmdTekiyou.Name = "CmdTekiyou"
        Me.ToolTip1.SetToolTip(Me.CmdTekiyou, resources.GetString("CmdTekiyou.ToolTip"))
        Me.CmdTekiyou.UseVisualStyleBackColor = False
        '
        'TxtInarsha
        '
        Me.TxtInarsha.AcceptsReturn = True
        Me.TxtInarsha.Cursor = System.Windows.Forms.Cursors.IBeam
        resources.ApplyResources(Me.TxtInarsha, "TxtInarsha")
        Me.TxtInarsha.Name = "TxtInarsha"
        Me.ToolTip1.SetToolTip(Me.TxtInarsha, resources.GetString("TxtInarsha.ToolTip"))
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdZiKkou
        '
        resources.ApplyResources(Me.CmdZiKkou, "CmdZiKkou")
        Me.CmdZiKkou.Name = "CmdZiKkou"
        Me.ToolTip1.SetToolTip(Me.CmdZiKkou, resources.GetString("CmdZiKkou.ToolTip"))
        Me.CmdZiKkou.UseVisualStyleBackColor = False
        '
        '_Frame1_0
        '
        Me._Frame1_0.Controls.Add(Me.FramMode)
        resources.ApplyResources(Me._Frame1_0, "_Frame1_0")
        Me._Frame1_0.Name = "_Frame1_0"
        Me._Frame1_0.TabStop = False
        Me.ToolTip1.SetToolTip(Me._Frame1_0, resources.GetString("_Frame1_0.ToolTip"))
        '
        'FramMode
        '
        Me.FramMode.Controls.Add(Me.RadioFilter2)
        Me.FramMode.Controls.Add(Me.RadioFilter1)
        Me.FramMode.Controls.Add(Me.RadioFilter0)
        resources.ApplyResources(Me.FramMode, "FramMode")
        Me.FramMode.Name = "FramMode"
        Me.FramMode.TabStop = False
        '
        'RadioFilter2
        '
        resources.ApplyResources(Me.RadioFilter2, "RadioFilter2")
        Me.RadioFilter2.Name = "RadioFilter2"
        Me.RadioFilter2.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioFilter2, resources.GetString("RadioFilter2.ToolTip"))
        Me.RadioFilter2.UseVisualStyleBackColor = True
        '
        'RadioFilter1
        '
        resources.ApplyResources(Me.RadioFilter1, "RadioFilter1")
        Me.RadioFilter1.Name = "RadioFilter1"
        Me.RadioFilter1.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioFilter1, resources.GetString("RadioFilter1.ToolTip"))
        Me.RadioFilter1.UseVisualStyleBackColor = True
        '
        'RadioFilter0
        '
        resources.ApplyResources(Me.RadioFilter0, "RadioFilter0")
        Me.RadioFilter0.Name = "RadioFilter0"
        Me.RadioFilter0.TabStop = True
        Me.ToolTip1.SetToolTip(Me.RadioFilter0, resources.GetString("RadioFilter0.ToolTip"))
        Me.RadioFilter0.UseVisualStyleBackColor = True
        '
        'ChkAuto
        '
        resources.ApplyResources(Me.ChkAuto, "ChkAuto")
        Me.ChkAuto.Name = "ChkAuto"
        Me.ToolTip1.SetToolTip(Me.ChkAuto, resources.GetString("ChkAuto.ToolTip"))
        Me.ChkAuto.UseVisualStyleBackColor = False
        '
        'OutputParam
        '
        Me.OutputParam.AllowUserToAddRows = False
        Me.OutputParam.AllowUserToDeleteRows = False
        Me.OutputParam.AllowUserToResizeRows = False
        Me.OutputParam.BackgroundColor = System.Drawing.SystemColors.Window
        Me.OutputParam.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.OutputParam.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.OutputParam.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.OutputParam.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.OutputParam, "OutputParam")
        Me.OutputParam.Name = "OutputParam"
        Me.OutputParam.RowTemplate.Height = 20
        Me.OutputParam.RowTemplate.ReadOnly = True
        Me.OutputParam.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.OutputParam.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.OutputParam.ShowEditingIcon = False
        Me.OutputParam.StandardTab = True
        Me.ToolTip1.SetToolTip(Me.OutputParam, resources.GetString("OutputParam.ToolTip"))
        '
        'Outputfpfz
        '
        Me.Outputfpfz.AllowUserToAddRows = False
        Me.Outputfpfz.AllowUserToDeleteRows = False
        Me.Outputfpfz.AllowUserToResizeRows = False
        Me.Outputfpfz.BackgroundColor = System.Drawing.SystemColors.Window
        Me.Outputfpfz.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Outputfpfz.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Outputfpfz.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.Outputfpfz.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.Outputfpfz, "Outputfpfz")
        Me.Outputfpfz.MultiSelect = False
        Me.Outputfpfz.Name = "Outputfpfz"
        Me.Outputfpfz.RowTemplate.Height = 20
        Me.Outputfpfz.RowTemplate.ReadOnly = True
        Me.Outputfpfz.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Outputfpfz.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.Outputfpfz.ShowEditingIcon = False
        Me.Outputfpfz.StandardTab = True
        Me.ToolTip1.SetToolTip(Me.Outputfpfz, resources.GetString("Outputfpfz.ToolTip"))
        '
        'FramInarsha
        '
        Me.FramInarsha.Controls.Add(Me.ChkAuto)
        Me.FramInarsha.Controls.Add(Me.TxtInarsha)
        Me.FramInarsha.Controls.Add(Me._Lbl1_0)
        resources.ApplyResources(Me.FramInarsha, "FramInarsha")
        Me.FramInarsha.Name = "FramInarsha"
        Me.FramInarsha.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FramInarsha, resources.GetString("FramInarsha.ToolTip"))
        '
        '_Lbl1_0
        '
        Me._Lbl1_0.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_0, "_Lbl1_0")
        Me._Lbl1_0.Name = "_Lbl1_0"
        '
        'FramOutput
        '
        Me.FramOutput.Controls.Add(Me.LblResult)
        Me.FramOutput.Controls.Add(Me.Outputfpfz)
        Me.FramOutput.Controls.Add(Me.OutputParam)
        Me.FramOutput.Controls.Add(Me.CmdTekiyou)
        resources.ApplyResources(Me.FramOutput, "FramOutput")
        Me.FramOutput.Name = "FramOutput"
        Me.FramOutput.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FramOutput, resources.GetString("FramOutput.ToolTip"))
        '
        'LblResult
        '
        Me.LblResult.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.LblResult, "LblResult")
        Me.LblResult.Name = "LblResult"
        '
        'LblBui
        '
        Me.LblBui.BackColor = System.Drawing.Color.Transparent
        Me.LblBui.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblBui, "LblBui")
        Me.LblBui.Name = "LblBui"
        '
        '_Lbl1_3
        '
        Me._Lbl1_3.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_3, "_Lbl1_3")
        Me._Lbl1_3.Name = "_Lbl1_3"
        '
        'LblKsy
        '
        Me.LblKsy.BackColor = System.Drawing.Color.Transparent
        Me.LblKsy.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        resources.ApplyResources(Me.LblKsy, "LblKsy")
        Me.LblKsy.Name = "LblKsy"
        '
        '_Lbl1_2
        '
        Me._Lbl1_2.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me._Lbl1_2, "_Lbl1_2")
        Me._Lbl1_2.Name = "_Lbl1_2"
        '
        'TimDatPol
        '
        Me.TimDatPol.Interval = 25
        '
        'TimExecPol
        '
        Me.TimExecPol.Interval = 25
        '
        'FrmFFTGain
        '
        Me.AcceptButton = Me.CmdZiKkou
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.FramOutput)
        Me.Controls.Add(Me.FramInarsha)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdZiKkou)
        Me.Controls.Add(Me._Frame1_0)
        Me.Controls.Add(Me.LblBui)
        Me.Controls.Add(Me._Lbl1_3)
        Me.Controls.Add(Me.LblKsy)
        Me.Controls.Add(Me._Lbl1_2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFFTGain"
        Me._Frame1_0.ResumeLayout(False)
        Me.FramMode.ResumeLayout(False)
        CType(Me.OutputParam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Outputfpfz, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FramInarsha.ResumeLayout(False)
        Me.FramInarsha.PerformLayout()
        Me.FramOutput.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TxtInarsha As System.Windows.Forms.TextBox
    Public WithEvents _Lbl1_0 As System.Windows.Forms.Label
    Public WithEvents FramInarsha As System.Windows.Forms.GroupBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdZiKkou As System.Windows.Forms.Button
    Public WithEvents _Frame1_0 As System.Windows.Forms.GroupBox
    Public WithEvents LblBui As System.Windows.Forms.Label
    Public WithEvents _Lbl1_3 As System.Windows.Forms.Label
    Public WithEvents LblKsy As System.Windows.Forms.Label
    Public WithEvents _Lbl1_2 As System.Windows.Forms.Label
    Public WithEvents FramMode As System.Windows.Forms.GroupBox
    Friend WithEvents RadioFilter2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFilter1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioFilter0 As System.Windows.Forms.RadioButton
    Public WithEvents ChkAuto As System.Windows.Forms.CheckBox
    Public WithEvents FramOutput As System.Windows.Forms.GroupBox
    Public WithEvents Outputfpfz As Project1.DataGridViewEx
    Public WithEvents OutputParam As Project1.DataGridViewEx
    Public WithEvents LblResult As System.Windows.Forms.Label
#End Region
End Class
End Namespace
