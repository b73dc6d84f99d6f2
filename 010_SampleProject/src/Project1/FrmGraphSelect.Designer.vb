Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmGraphSelect
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmGraphSelect))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.CmdOK = New System.Windows.Forms.Button()
		Me.cmdRight = New System.Windows.Forms.Button()
		Me.cmdLeft = New System.Windows.Forms.Button()
		Me.lblSize = New System.Windows.Forms.Label()
		Me.Measuring_Size = New Project1.DataGridViewEx()
		Me.Measuring_Select = New Project1.DataGridViewEx()
		Me.Measuring_List = New Project1.DataGridViewEx()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		CType(Me.Measuring_Size, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Measuring_Select, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.Measuring_List, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'CmdCancel
		'
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.Name = "CmdCancel"
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = False
		'
		'CmdOK
		'
		resources.ApplyResources(Me.CmdOK, "CmdOK")
		Me.CmdOK.Name = "CmdOK"
		Me.ToolTip1.SetToolTip(Me.CmdOK, resources.GetString("CmdOK.ToolTip"))
		Me.CmdOK.UseVisualStyleBackColor = False
		'
		'cmdRight
		'
		resources.ApplyResources(Me.cmdRight, "cmdRight")
		Me.cmdRight.Name = "cmdRight"
		Me.ToolTip1.SetToolTip(Me.cmdRight, resources.GetString("cmdRight.ToolTip"))
		Me.cmdRight.UseVisualStyleBackColor = False
		'
		'cmdLeft
		'
		resources.ApplyResources(Me.cmdLeft, "cmdLeft")
		Me.cmdLeft.Name = "cmdLeft"
		Me.ToolTip1.SetToolTip(Me.cmdLeft, resources.GetString("cmdLeft.ToolTip"))
		Me.cmdLeft.UseVisualStyleBackColor = False
		'
		'lblSize
		'
		Me.lblSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		resources.ApplyResources(Me.lblSize, "lblSize")
		Me.lblSize.Name = "lblSize"
		Me.ToolTip1.SetToolTip(Me.lblSize, resources.GetString("lblSize.ToolTip"))
		'
		'Measuring_Size
		'
		Me.Measuring_Size.AllowUserToAddRows = False
		Me.Measuring_Size.AllowUserToDeleteRows = False
		Me.Measuring_Size.AllowUserToResizeRows = False
		Me.Measuring_Size.BackgroundColor = System.Drawing.SystemColors.Control
		Me.Measuring_Size.BorderStyle = System.Windows.Forms.BorderStyle.None
		Me.Measuring_Size.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Measuring_Size.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Measuring_Size.EnableHeadersVisualStyles = False
		resources.ApplyResources(Me.Measuring_Size, "Measuring_Size")
		Me.Measuring_Size.MultiSelect = False
		Me.Measuring_Size.Name = "Measuring_Size"
		Me.Measuring_Size.RowTemplate.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopLeft
		Me.Measuring_Size.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
		Me.Measuring_Size.RowTemplate.Height = 20
		Me.Measuring_Size.RowTemplate.ReadOnly = True
		Me.Measuring_Size.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Measuring_Size.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.Measuring_Size.ShowEditingIcon = False
		Me.ToolTip1.SetToolTip(Me.Measuring_Size, resources.GetString("Measuring_Size.ToolTip"))
		'
		'Measuring_Select
		'
		Me.Measuring_Select.AllowUserToAddRows = False
		Me.Measuring_Select.AllowUserToDeleteRows = False
		Me.Measuring_Select.AllowUserToResizeRows = False
		Me.Measuring_Select.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Measuring_Select.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Measuring_Select.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Measuring_Select.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Measuring_Select.EnableHeadersVisualStyles = False
		resources.ApplyResources(Me.Measuring_Select, "Measuring_Select")
		Me.Measuring_Select.Name = "Measuring_Select"
		Me.Measuring_Select.RowTemplate.Height = 20
		Me.Measuring_Select.RowTemplate.ReadOnly = True
		Me.Measuring_Select.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Measuring_Select.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.Measuring_Select.ShowEditingIcon = False
		Me.Measuring_Select.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Measuring_Select, resources.GetString("Measuring_Select.ToolTip"))
		'
		'Measuring_List
		'
		Me.Measuring_List.AllowUserToAddRows = False
		Me.Measuring_List.AllowUserToDeleteRows = False
		Me.Measuring_List.AllowUserToResizeRows = False
		Me.Measuring_List.BackgroundColor = System.Drawing.SystemColors.Window
		Me.Measuring_List.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.Measuring_List.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.Measuring_List.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.Measuring_List.EnableHeadersVisualStyles = False
		resources.ApplyResources(Me.Measuring_List, "Measuring_List")
		Me.Measuring_List.Name = "Measuring_List"
		Me.Measuring_List.RowTemplate.Height = 20
		Me.Measuring_List.RowTemplate.ReadOnly = True
		Me.Measuring_List.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.Measuring_List.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
		Me.Measuring_List.ShowEditingIcon = False
		Me.Measuring_List.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.Measuring_List, resources.GetString("Measuring_List.ToolTip"))
		'
		'Label1
		'
		Me.Label1.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'Label2
		'
		Me.Label2.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.Label2, "Label2")
		Me.Label2.Name = "Label2"
		'
		'Label3
		'
		Me.Label3.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.Label3, "Label3")
		Me.Label3.Name = "Label3"
		'
		'FrmGraphSelect
		'
		Me.AcceptButton = Me.CmdOK
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdCancel
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.lblSize)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Measuring_Size)
		Me.Controls.Add(Me.cmdLeft)
		Me.Controls.Add(Me.cmdRight)
		Me.Controls.Add(Me.CmdCancel)
		Me.Controls.Add(Me.CmdOK)
		Me.Controls.Add(Me.Measuring_Select)
		Me.Controls.Add(Me.Measuring_List)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmGraphSelect"
		CType(Me.Measuring_Size, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Measuring_Select, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.Measuring_List, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
    Public WithEvents Measuring_List As DataGridViewEx
    Public WithEvents Measuring_Select As DataGridViewEx
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOK As System.Windows.Forms.Button
    Public WithEvents cmdRight As System.Windows.Forms.Button
    Public WithEvents cmdLeft As System.Windows.Forms.Button
    Public WithEvents Measuring_Size As DataGridViewEx
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblSize As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
