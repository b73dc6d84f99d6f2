Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmParaParallelItiran
#Region "Windows フォーム デザイナーで生成されたコード "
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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmParaParallelItiran))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.CmdOk = New System.Windows.Forms.Button()
		Me.dvgData = New System.Windows.Forms.DataGridView()
		Me.dvgCAssortment = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dvgCNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dvgCName = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dvgCFromValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dvgCToValue = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dvgCIndexNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.cbxDspDecimal = New System.Windows.Forms.CheckBox()
		Me.CmdSave = New System.Windows.Forms.Button()
		Me.lblExplanation = New System.Windows.Forms.Label()
		Me.TableLayoutPanel6 = New System.Windows.Forms.TableLayoutPanel()
		Me.txtCompareTo = New System.Windows.Forms.TextBox()
		Me.lblCompareTo = New System.Windows.Forms.Label()
		Me.lblCompareFrom = New System.Windows.Forms.Label()
		Me.txtCompareFrom = New System.Windows.Forms.TextBox()
		Me.Panel1 = New System.Windows.Forms.Panel()
		CType(Me.dvgData, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.TableLayoutPanel6.SuspendLayout()
		Me.Panel1.SuspendLayout()
		Me.SuspendLayout()
		resources.ApplyResources(Me.CmdOk, "CmdOk")
		Me.CmdOk.CausesValidation = False
		Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdOk.Name = "CmdOk"
		Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
		Me.CmdOk.UseVisualStyleBackColor = False
		'
		'dvgData
		'
		Me.dvgData.AllowUserToAddRows = False
		Me.dvgData.AllowUserToDeleteRows = False
		Me.dvgData.AllowUserToResizeRows = False
		Me.dvgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dvgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dvgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCAssortment, Me.dvgCNo, Me.dvgCName, Me.dvgCFromValue, Me.dvgCToValue, Me.dvgCIndexNo})
		resources.ApplyResources(Me.dvgData, "dvgData")
		Me.dvgData.MultiSelect = False
		Me.dvgData.Name = "dvgData"
		Me.dvgData.ReadOnly = True
		Me.dvgData.RowHeadersVisible = False
		Me.dvgData.RowTemplate.Height = 21
		Me.dvgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.dvgData.StandardTab = True
		Me.ToolTip1.SetToolTip(Me.dvgData, resources.GetString("dvgData.ToolTip"))
		'
		'dvgCAssortment
		'
		resources.ApplyResources(Me.dvgCAssortment, "dvgCAssortment")
		Me.dvgCAssortment.MaxInputLength = 2
		Me.dvgCAssortment.Name = "dvgCAssortment"
		Me.dvgCAssortment.ReadOnly = True
		Me.dvgCAssortment.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dvgCAssortment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dvgCNo
		'
		resources.ApplyResources(Me.dvgCNo, "dvgCNo")
		Me.dvgCNo.MaxInputLength = 3
		Me.dvgCNo.Name = "dvgCNo"
		Me.dvgCNo.ReadOnly = True
		Me.dvgCNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dvgCNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dvgCName
		'
		resources.ApplyResources(Me.dvgCName, "dvgCName")
		Me.dvgCName.MaxInputLength = 100
		Me.dvgCName.Name = "dvgCName"
		Me.dvgCName.ReadOnly = True
		Me.dvgCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dvgCFromValue
		'
		resources.ApplyResources(Me.dvgCFromValue, "dvgCFromValue")
		Me.dvgCFromValue.MaxInputLength = 11
		Me.dvgCFromValue.Name = "dvgCFromValue"
		Me.dvgCFromValue.ReadOnly = True
		Me.dvgCFromValue.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dvgCFromValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dvgCToValue
		'
		resources.ApplyResources(Me.dvgCToValue, "dvgCToValue")
		Me.dvgCToValue.MaxInputLength = 11
		Me.dvgCToValue.Name = "dvgCToValue"
		Me.dvgCToValue.ReadOnly = True
		Me.dvgCToValue.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dvgCToValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dvgCIndexNo
		'
		resources.ApplyResources(Me.dvgCIndexNo, "dvgCIndexNo")
		Me.dvgCIndexNo.MaxInputLength = 4
		Me.dvgCIndexNo.Name = "dvgCIndexNo"
		Me.dvgCIndexNo.ReadOnly = True
		Me.dvgCIndexNo.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dvgCIndexNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'cbxDspDecimal
		'
		resources.ApplyResources(Me.cbxDspDecimal, "cbxDspDecimal")
		Me.cbxDspDecimal.Name = "cbxDspDecimal"
		Me.ToolTip1.SetToolTip(Me.cbxDspDecimal, resources.GetString("cbxDspDecimal.ToolTip"))
		Me.cbxDspDecimal.UseVisualStyleBackColor = True
		'
		'CmdSave
		'
		resources.ApplyResources(Me.CmdSave, "CmdSave")
		Me.CmdSave.Name = "CmdSave"
		Me.ToolTip1.SetToolTip(Me.CmdSave, resources.GetString("CmdSave.ToolTip"))
		Me.CmdSave.UseVisualStyleBackColor = False
		'
		'lblExplanation
		'
		resources.ApplyResources(Me.lblExplanation, "lblExplanation")
		Me.lblExplanation.Name = "lblExplanation"
		'
		'TableLayoutPanel6
		'
		resources.ApplyResources(Me.TableLayoutPanel6, "TableLayoutPanel6")
		Me.TableLayoutPanel6.Controls.Add(Me.txtCompareTo, 1, 1)
		Me.TableLayoutPanel6.Controls.Add(Me.lblCompareTo, 0, 1)
		Me.TableLayoutPanel6.Controls.Add(Me.lblCompareFrom, 0, 0)
		Me.TableLayoutPanel6.Controls.Add(Me.txtCompareFrom, 1, 0)
		Me.TableLayoutPanel6.Name = "TableLayoutPanel6"
		'
		'txtCompareTo
		'
		Me.txtCompareTo.AcceptsReturn = True
		resources.ApplyResources(Me.txtCompareTo, "txtCompareTo")
		Me.txtCompareTo.Name = "txtCompareTo"
		Me.txtCompareTo.ReadOnly = True
		Me.txtCompareTo.TabStop = False
		'
		'lblCompareTo
		'
		resources.ApplyResources(Me.lblCompareTo, "lblCompareTo")
		Me.lblCompareTo.Name = "lblCompareTo"
		'
		'lblCompareFrom
		'
		resources.ApplyResources(Me.lblCompareFrom, "lblCompareFrom")
		Me.lblCompareFrom.Name = "lblCompareFrom"
		'
		'txtCompareFrom
		'
		resources.ApplyResources(Me.txtCompareFrom, "txtCompareFrom")
		Me.txtCompareFrom.Name = "txtCompareFrom"
		Me.txtCompareFrom.ReadOnly = True
		Me.txtCompareFrom.TabStop = False
		'
		'Panel1
		'
		Me.Panel1.Controls.Add(Me.dvgData)
		resources.ApplyResources(Me.Panel1, "Panel1")
		Me.Panel1.Name = "Panel1"
		'
		'FrmParaParallelItiran
		'
		Me.AcceptButton = Me.CmdOk
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		Me.CancelButton = Me.CmdOk
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.CmdOk)
		Me.Controls.Add(Me.CmdSave)
		Me.Controls.Add(Me.cbxDspDecimal)
		Me.Controls.Add(Me.TableLayoutPanel6)
		Me.Controls.Add(Me.lblExplanation)
		Me.Controls.Add(Me.Panel1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmParaParallelItiran"
		CType(Me.dvgData, System.ComponentModel.ISupportInitialize).EndInit()
		Me.TableLayoutPanel6.ResumeLayout(False)
		Me.TableLayoutPanel6.PerformLayout()
		Me.Panel1.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents CmdOk As System.Windows.Forms.Button
	Friend WithEvents lblExplanation As System.Windows.Forms.Label
	Friend WithEvents TableLayoutPanel6 As System.Windows.Forms.TableLayoutPanel
	Friend WithEvents lblCompareTo As System.Windows.Forms.Label
	Friend WithEvents lblCompareFrom As System.Windows.Forms.Label
	Friend WithEvents txtCompareTo As System.Windows.Forms.TextBox
	Friend WithEvents txtCompareFrom As System.Windows.Forms.TextBox
	Friend WithEvents dvgData As System.Windows.Forms.DataGridView
	Friend WithEvents cbxDspDecimal As System.Windows.Forms.CheckBox
	Friend WithEvents dvgCAssortment As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dvgCNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dvgCName As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dvgCFromValue As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dvgCToValue As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents dvgCIndexNo As System.Windows.Forms.DataGridViewTextBoxColumn
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Public WithEvents CmdSave As System.Windows.Forms.Button
#End Region
End Class
End Namespace
