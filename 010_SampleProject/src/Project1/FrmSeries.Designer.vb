Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSeries
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "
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
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CmdCancel As System.Windows.Forms.Button
	'メモ:
	'以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSeries))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.cmdToNS = New System.Windows.Forms.Button()
		Me.cmdToES = New System.Windows.Forms.Button()
		Me.CmdCancel = New System.Windows.Forms.Button()
		Me.grbNoEffect = New System.Windows.Forms.GroupBox()
		Me.dgvSeries_NS = New System.Windows.Forms.DataGridView()
		Me.dgvCIndex_NS = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCName_NS = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCState_NS = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCFlag_NS = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCPath_NS = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.grbEffect = New System.Windows.Forms.GroupBox()
		Me.dgvSeries_ES = New System.Windows.Forms.DataGridView()
		Me.dgvCIndex_ES = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCName_ES = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCState_ES = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCFlag_ES = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.dgvCPath_ES = New System.Windows.Forms.DataGridViewTextBoxColumn()
		Me.Reference = New System.Windows.Forms.Button()
		Me.CmdApp = New System.Windows.Forms.Button()
		Me.tbxRefPath = New System.Windows.Forms.TextBox()
		Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
		Me.pnlCmd = New System.Windows.Forms.Panel()
		Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
		Me.tlpSeries = New System.Windows.Forms.TableLayoutPanel()
		Me.pnlReferance = New System.Windows.Forms.Panel()
		Me.pnlCmdTo = New System.Windows.Forms.Panel()
		Me.grbNoEffect.SuspendLayout()
		CType(Me.dgvSeries_NS, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.grbEffect.SuspendLayout()
		CType(Me.dgvSeries_ES, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.pnlCmd.SuspendLayout()
		Me.tlpSeries.SuspendLayout()
		Me.pnlReferance.SuspendLayout()
		Me.pnlCmdTo.SuspendLayout()
		Me.SuspendLayout()
		'
		'cmdToNS
		'
		resources.ApplyResources(Me.cmdToNS, "cmdToNS")
		Me.cmdToNS.Name = "cmdToNS"
		Me.HelpProvider1.SetShowHelp(Me.cmdToNS, CType(resources.GetObject("cmdToNS.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.cmdToNS, resources.GetString("cmdToNS.ToolTip"))
		Me.cmdToNS.UseVisualStyleBackColor = false
		'
		'cmdToES
		'
		resources.ApplyResources(Me.cmdToES, "cmdToES")
		Me.cmdToES.Name = "cmdToES"
		Me.HelpProvider1.SetShowHelp(Me.cmdToES, CType(resources.GetObject("cmdToES.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.cmdToES, resources.GetString("cmdToES.ToolTip"))
		Me.cmdToES.UseVisualStyleBackColor = false
		'
		'CmdCancel
		'
		resources.ApplyResources(Me.CmdCancel, "CmdCancel")
		Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.CmdCancel.Name = "CmdCancel"
		Me.HelpProvider1.SetShowHelp(Me.CmdCancel, CType(resources.GetObject("CmdCancel.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
		Me.CmdCancel.UseVisualStyleBackColor = false
		'
		'grbNoEffect
		'
		resources.ApplyResources(Me.grbNoEffect, "grbNoEffect")
		Me.grbNoEffect.Controls.Add(Me.dgvSeries_NS)
		Me.grbNoEffect.Name = "grbNoEffect"
		Me.tlpSeries.SetRowSpan(Me.grbNoEffect, 3)
		Me.HelpProvider1.SetShowHelp(Me.grbNoEffect, CType(resources.GetObject("grbNoEffect.ShowHelp"), Boolean))
		Me.grbNoEffect.TabStop = false
		Me.ToolTip1.SetToolTip(Me.grbNoEffect, resources.GetString("grbNoEffect.ToolTip"))
		'
		'dgvSeries_NS
		'
		Me.dgvSeries_NS.AllowUserToAddRows = false
		Me.dgvSeries_NS.AllowUserToDeleteRows = false
		Me.dgvSeries_NS.AllowUserToResizeRows = false
		Me.dgvSeries_NS.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dgvSeries_NS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dgvSeries_NS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvSeries_NS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCIndex_NS, Me.dgvCName_NS, Me.dgvCState_NS, Me.dgvCFlag_NS, Me.dgvCPath_NS})
		resources.ApplyResources(Me.dgvSeries_NS, "dgvSeries_NS")
		Me.dgvSeries_NS.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.dgvSeries_NS.Name = "dgvSeries_NS"
		Me.dgvSeries_NS.RowHeadersVisible = false
		Me.dgvSeries_NS.RowTemplate.Height = 21
		Me.HelpProvider1.SetShowHelp(Me.dgvSeries_NS, CType(resources.GetObject("dgvSeries_NS.ShowHelp"), Boolean))
		'
		'dgvCIndex_NS
		'
		Me.dgvCIndex_NS.FillWeight = 5!
		resources.ApplyResources(Me.dgvCIndex_NS, "dgvCIndex_NS")
		Me.dgvCIndex_NS.Name = "dgvCIndex_NS"
		Me.dgvCIndex_NS.ReadOnly = true
		Me.dgvCIndex_NS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCIndex_NS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCName_NS
		'
		Me.dgvCName_NS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
		Me.dgvCName_NS.FillWeight = 200!
		resources.ApplyResources(Me.dgvCName_NS, "dgvCName_NS")
		Me.dgvCName_NS.Name = "dgvCName_NS"
		Me.dgvCName_NS.ReadOnly = true
		Me.dgvCName_NS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCName_NS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCState_NS
		'
		Me.dgvCState_NS.FillWeight = 5!
		resources.ApplyResources(Me.dgvCState_NS, "dgvCState_NS")
		Me.dgvCState_NS.Name = "dgvCState_NS"
		Me.dgvCState_NS.ReadOnly = true
		Me.dgvCState_NS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCState_NS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCFlag_NS
		'
		Me.dgvCFlag_NS.FillWeight = 5!
		resources.ApplyResources(Me.dgvCFlag_NS, "dgvCFlag_NS")
		Me.dgvCFlag_NS.Name = "dgvCFlag_NS"
		Me.dgvCFlag_NS.ReadOnly = true
		Me.dgvCFlag_NS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCFlag_NS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCPath_NS
		'
		Me.dgvCPath_NS.FillWeight = 5!
		resources.ApplyResources(Me.dgvCPath_NS, "dgvCPath_NS")
		Me.dgvCPath_NS.Name = "dgvCPath_NS"
		Me.dgvCPath_NS.ReadOnly = true
		Me.dgvCPath_NS.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCPath_NS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'grbEffect
		'
		resources.ApplyResources(Me.grbEffect, "grbEffect")
		Me.grbEffect.Controls.Add(Me.dgvSeries_ES)
		Me.grbEffect.Name = "grbEffect"
		Me.tlpSeries.SetRowSpan(Me.grbEffect, 3)
		Me.HelpProvider1.SetShowHelp(Me.grbEffect, CType(resources.GetObject("grbEffect.ShowHelp"), Boolean))
		Me.grbEffect.TabStop = false
		Me.ToolTip1.SetToolTip(Me.grbEffect, resources.GetString("grbEffect.ToolTip"))
		'
		'dgvSeries_ES
		'
		Me.dgvSeries_ES.AllowUserToAddRows = false
		Me.dgvSeries_ES.AllowUserToDeleteRows = false
		Me.dgvSeries_ES.AllowUserToResizeRows = false
		Me.dgvSeries_ES.BackgroundColor = System.Drawing.SystemColors.Window
		Me.dgvSeries_ES.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
		Me.dgvSeries_ES.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
		Me.dgvSeries_ES.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCIndex_ES, Me.dgvCName_ES, Me.dgvCState_ES, Me.dgvCFlag_ES, Me.dgvCPath_ES})
		resources.ApplyResources(Me.dgvSeries_ES, "dgvSeries_ES")
		Me.dgvSeries_ES.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.dgvSeries_ES.Name = "dgvSeries_ES"
		Me.dgvSeries_ES.RowHeadersVisible = false
		Me.dgvSeries_ES.RowTemplate.Height = 21
		Me.HelpProvider1.SetShowHelp(Me.dgvSeries_ES, CType(resources.GetObject("dgvSeries_ES.ShowHelp"), Boolean))
		'
		'dgvCIndex_ES
		'
		Me.dgvCIndex_ES.FillWeight = 5!
		resources.ApplyResources(Me.dgvCIndex_ES, "dgvCIndex_ES")
		Me.dgvCIndex_ES.Name = "dgvCIndex_ES"
		Me.dgvCIndex_ES.ReadOnly = true
		Me.dgvCIndex_ES.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCIndex_ES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCName_ES
		'
		Me.dgvCName_ES.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
		Me.dgvCName_ES.FillWeight = 200!
		resources.ApplyResources(Me.dgvCName_ES, "dgvCName_ES")
		Me.dgvCName_ES.Name = "dgvCName_ES"
		Me.dgvCName_ES.ReadOnly = true
		Me.dgvCName_ES.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCName_ES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCState_ES
		'
		Me.dgvCState_ES.FillWeight = 5!
		resources.ApplyResources(Me.dgvCState_ES, "dgvCState_ES")
		Me.dgvCState_ES.Name = "dgvCState_ES"
		Me.dgvCState_ES.ReadOnly = true
		Me.dgvCState_ES.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCState_ES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCFlag_ES
		'
		Me.dgvCFlag_ES.FillWeight = 5!
		resources.ApplyResources(Me.dgvCFlag_ES, "dgvCFlag_ES")
		Me.dgvCFlag_ES.Name = "dgvCFlag_ES"
		Me.dgvCFlag_ES.ReadOnly = true
		Me.dgvCFlag_ES.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCFlag_ES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'dgvCPath_ES
		'
		Me.dgvCPath_ES.FillWeight = 5!
		resources.ApplyResources(Me.dgvCPath_ES, "dgvCPath_ES")
		Me.dgvCPath_ES.Name = "dgvCPath_ES"
		Me.dgvCPath_ES.ReadOnly = true
		Me.dgvCPath_ES.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
		Me.dgvCPath_ES.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
		'
		'Reference
		'
		resources.ApplyResources(Me.Reference, "Reference")
		Me.Reference.Name = "Reference"
		Me.HelpProvider1.SetShowHelp(Me.Reference, CType(resources.GetObject("Reference.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.Reference, resources.GetString("Reference.ToolTip"))
		Me.Reference.UseVisualStyleBackColor = false
		'
		'CmdApp
		'
		resources.ApplyResources(Me.CmdApp, "CmdApp")
		Me.CmdApp.Name = "CmdApp"
		Me.HelpProvider1.SetShowHelp(Me.CmdApp, CType(resources.GetObject("CmdApp.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.CmdApp, resources.GetString("CmdApp.ToolTip"))
		Me.CmdApp.UseVisualStyleBackColor = false
		'
		'tbxRefPath
		'
		resources.ApplyResources(Me.tbxRefPath, "tbxRefPath")
		Me.tbxRefPath.Name = "tbxRefPath"
		Me.HelpProvider1.SetShowHelp(Me.tbxRefPath, CType(resources.GetObject("tbxRefPath.ShowHelp"), Boolean))
		Me.ToolTip1.SetToolTip(Me.tbxRefPath, resources.GetString("tbxRefPath.ToolTip"))
		'
		'pnlCmd
		'
		Me.pnlCmd.Controls.Add(Me.CmdApp)
		Me.pnlCmd.Controls.Add(Me.CmdCancel)
		resources.ApplyResources(Me.pnlCmd, "pnlCmd")
		Me.pnlCmd.Name = "pnlCmd"
		Me.HelpProvider1.SetShowHelp(Me.pnlCmd, CType(resources.GetObject("pnlCmd.ShowHelp"), Boolean))
		'
		'tlpSeries
		'
		resources.ApplyResources(Me.tlpSeries, "tlpSeries")
		Me.tlpSeries.Controls.Add(Me.pnlReferance, 0, 3)
		Me.tlpSeries.Controls.Add(Me.grbNoEffect, 0, 0)
		Me.tlpSeries.Controls.Add(Me.pnlCmdTo, 1, 1)
		Me.tlpSeries.Controls.Add(Me.grbEffect, 2, 0)
		Me.tlpSeries.Controls.Add(Me.pnlCmd, 2, 3)
		Me.tlpSeries.Name = "tlpSeries"
		'
		'pnlReferance
		'
		Me.pnlReferance.Controls.Add(Me.Reference)
		Me.pnlReferance.Controls.Add(Me.tbxRefPath)
		resources.ApplyResources(Me.pnlReferance, "pnlReferance")
		Me.pnlReferance.Name = "pnlReferance"
		'
		'pnlCmdTo
		'
		Me.pnlCmdTo.Controls.Add(Me.cmdToES)
		Me.pnlCmdTo.Controls.Add(Me.cmdToNS)
		resources.ApplyResources(Me.pnlCmdTo, "pnlCmdTo")
		Me.pnlCmdTo.Name = "pnlCmdTo"
		'
		'FrmSeries
		'
		Me.AcceptButton = Me.CmdApp
		Me.CancelButton = Me.CmdCancel
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
		resources.ApplyResources(Me, "$this")
		Me.Controls.Add(Me.tlpSeries)
		Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
		Me.MaximizeBox = false
		Me.MinimizeBox = false
		Me.Name = "FrmSeries"
		Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
		Me.grbNoEffect.ResumeLayout(false)
		CType(Me.dgvSeries_NS, System.ComponentModel.ISupportInitialize).EndInit()
		Me.grbEffect.ResumeLayout(false)
		CType(Me.dgvSeries_ES, System.ComponentModel.ISupportInitialize).EndInit()
		Me.pnlCmd.ResumeLayout(false)
		Me.tlpSeries.ResumeLayout(false)
		Me.tlpSeries.PerformLayout
		Me.pnlReferance.ResumeLayout(false)
		Me.pnlReferance.PerformLayout
		Me.pnlCmdTo.ResumeLayout(false)
		Me.ResumeLayout(false)
		Me.PerformLayout

End Sub
#End Region
	Friend WithEvents grbEffect As System.Windows.Forms.GroupBox
	Public WithEvents Reference As System.Windows.Forms.Button
	Friend WithEvents dgvSeries_NS As System.Windows.Forms.DataGridView
	Friend WithEvents dgvSeries_ES As System.Windows.Forms.DataGridView
	Public WithEvents cmdToNS As System.Windows.Forms.Button
	Public WithEvents cmdToES As System.Windows.Forms.Button
	Public WithEvents CmdApp As System.Windows.Forms.Button
	Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents tbxRefPath As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents dgvCIndex_NS As DataGridViewTextBoxColumn
    Friend WithEvents dgvCName_NS As DataGridViewTextBoxColumn
    Friend WithEvents dgvCState_NS As DataGridViewTextBoxColumn
    Friend WithEvents dgvCFlag_NS As DataGridViewTextBoxColumn
    Friend WithEvents dgvCPath_NS As DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex_ES As DataGridViewTextBoxColumn
    Friend WithEvents dgvCName_ES As DataGridViewTextBoxColumn
    Friend WithEvents dgvCState_ES As DataGridViewTextBoxColumn
    Friend WithEvents dgvCFlag_ES As DataGridViewTextBoxColumn
    Friend WithEvents dgvCPath_ES As DataGridViewTextBoxColumn
    Friend WithEvents grbNoEffect As GroupBox
    Friend WithEvents tlpSeries As TableLayoutPanel
    Friend WithEvents pnlCmdTo As Panel
    Friend WithEvents pnlReferance As Panel
    Friend WithEvents pnlCmd As Panel
End Class
End Namespace
