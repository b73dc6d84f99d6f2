Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFitGain2Option
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGain2Option))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdOK = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.tlpButton = New System.Windows.Forms.TableLayoutPanel
        Me.dgvOption = New System.Windows.Forms.DataGridView
        Me.dgvCName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCRecomm = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCIndex = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCAssort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCKind = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCObjective = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dgvCCaution = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tlpButton.SuspendLayout()
        CType(Me.dgvOption, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdOK
        '
        resources.ApplyResources(Me.CmdOK, "CmdOK")
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.Name = "CmdOK"
        Me.ToolTip1.SetToolTip(Me.CmdOK, resources.GetString("CmdOK.ToolTip"))
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        '
        'tlpButton
        '
        resources.ApplyResources(Me.tlpButton, "tlpButton")
        Me.tlpButton.Controls.Add(Me.CmdOK, 0, 0)
        Me.tlpButton.Controls.Add(Me.CmdCancel, 1, 0)
        Me.tlpButton.Name = "tlpButton"
        '
        'dgvOption
        '
        Me.dgvOption.AllowUserToAddRows = False
        Me.dgvOption.AllowUserToDeleteRows = False
        Me.dgvOption.AllowUserToResizeColumns = False
        Me.dgvOption.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvOption, "dgvOption")
        Me.dgvOption.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvOption.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvOption.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvOption.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOption.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCName, Me.dgvCRecomm, Me.dgvCIndex, Me.dgvCAssort, Me.dgvCNo, Me.dgvCKind, Me.dgvCValue, Me.dgvCUnit, Me.dgvCObjective, Me.dgvCCaution})
        Me.dgvOption.MultiSelect = False
        Me.dgvOption.Name = "dgvOption"
        Me.dgvOption.RowHeadersVisible = False
        Me.dgvOption.RowTemplate.Height = 21
        Me.dgvOption.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvOption.StandardTab = True
        Me.dgvOption.TabStop = False
        '
        'dgvCName
        '
        Me.dgvCName.FillWeight = 123.8554!
        resources.ApplyResources(Me.dgvCName, "dgvCName")
        Me.dgvCName.Name = "dgvCName"
        Me.dgvCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCRecomm
        '
        Me.dgvCRecomm.FillWeight = 65.37434!
        resources.ApplyResources(Me.dgvCRecomm, "dgvCRecomm")
        Me.dgvCRecomm.Name = "dgvCRecomm"
        Me.dgvCRecomm.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex
        '
        resources.ApplyResources(Me.dgvCIndex, "dgvCIndex")
        Me.dgvCIndex.Name = "dgvCIndex"
        '
        'dgvCAssort
        '
        resources.ApplyResources(Me.dgvCAssort, "dgvCAssort")
        Me.dgvCAssort.Name = "dgvCAssort"
        '
        'dgvCNo
        '
        resources.ApplyResources(Me.dgvCNo, "dgvCNo")
        Me.dgvCNo.Name = "dgvCNo"
        '
        'dgvCKind
        '
        resources.ApplyResources(Me.dgvCKind, "dgvCKind")
        Me.dgvCKind.Name = "dgvCKind"
        '
        'dgvCValue
        '
        Me.dgvCValue.FillWeight = 57.89495!
        resources.ApplyResources(Me.dgvCValue, "dgvCValue")
        Me.dgvCValue.Name = "dgvCValue"
        Me.dgvCValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCUnit
        '
        Me.dgvCUnit.FillWeight = 85.75508!
        resources.ApplyResources(Me.dgvCUnit, "dgvCUnit")
        Me.dgvCUnit.Name = "dgvCUnit"
        Me.dgvCUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCObjective
        '
        Me.dgvCObjective.FillWeight = 98.86295!
        resources.ApplyResources(Me.dgvCObjective, "dgvCObjective")
        Me.dgvCObjective.Name = "dgvCObjective"
        Me.dgvCObjective.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCCaution
        '
        Me.dgvCCaution.FillWeight = 117.2573!
        resources.ApplyResources(Me.dgvCCaution, "dgvCCaution")
        Me.dgvCCaution.Name = "dgvCCaution"
        '
        'FrmFitGain2Option
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tlpButton)
        Me.Controls.Add(Me.dgvOption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFitGain2Option"
        Me.tlpButton.ResumeLayout(False)
        CType(Me.dgvOption, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents tlpButton As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Private WithEvents dgvOption As System.Windows.Forms.DataGridView
    Friend WithEvents dgvCName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCRecomm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCIndex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCAssort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCKind As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCObjective As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvCCaution As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
