Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FrmIchiran
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
	Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIchiran))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.layout_Renamed = New DataGridViewEx()
		Me.Label1 = New System.Windows.Forms.Label
		CType(Me.layout_Renamed, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'layout_Renamed
		'
		Me.layout_Renamed.AllowUserToAddRows = False
		Me.layout_Renamed.AllowUserToDeleteRows = False
		Me.layout_Renamed.AllowUserToResizeRows = False
		Me.layout_Renamed.BackgroundColor = System.Drawing.SystemColors.Window
		Me.layout_Renamed.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		resources.ApplyResources(Me.layout_Renamed, "layout_Renamed")
		Me.layout_Renamed.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
		Me.layout_Renamed.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.layout_Renamed.EnableHeadersVisualStyles = False
		Me.layout_Renamed.Name = "layout_Renamed"
		Me.layout_Renamed.RowTemplate.Height = 20
		Me.layout_Renamed.RowTemplate.ReadOnly = True
		Me.layout_Renamed.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.layout_Renamed.ShowEditingIcon = False
		Me.ToolTip1.SetToolTip(Me.layout_Renamed, resources.GetString("layout_Renamed.ToolTip"))
		'
		'Label1
		'
		Me.Label1.ForeColor = System.Drawing.Color.Black
		resources.ApplyResources(Me.Label1, "Label1")
		Me.Label1.Name = "Label1"
		'
		'FrmIchiran
		'
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.layout_Renamed)
		Me.Controls.Add(Me.Label1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmIchiran"
		CType(Me.layout_Renamed, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
	End Sub
	Public WithEvents layout_Renamed As DataGridViewEx
#End Region 
End Class
End Namespace
