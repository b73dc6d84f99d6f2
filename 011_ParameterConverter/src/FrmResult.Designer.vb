<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmResult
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmResult))
        Me.CmbClass = New System.Windows.Forms.ComboBox()
        Me.DgvPara = New System.Windows.Forms.DataGridView()
        Me.CtxtNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CtxtName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CtxtVal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.DgvPara, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmbClass
        '
        Me.CmbClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbClass.FormattingEnabled = True
        resources.ApplyResources(Me.CmbClass, "CmbClass")
        Me.CmbClass.Name = "CmbClass"
        '
        'DgvPara
        '
        Me.DgvPara.AllowUserToAddRows = False
        Me.DgvPara.AllowUserToDeleteRows = False
        Me.DgvPara.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvPara.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CtxtNo, Me.CtxtName, Me.CtxtVal})
        resources.ApplyResources(Me.DgvPara, "DgvPara")
        Me.DgvPara.MultiSelect = False
        Me.DgvPara.Name = "DgvPara"
        Me.DgvPara.ReadOnly = True
        Me.DgvPara.RowHeadersVisible = False
        Me.DgvPara.RowTemplate.Height = 21
        Me.DgvPara.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgvPara.StandardTab = True
        '
        'CtxtNo
        '
        resources.ApplyResources(Me.CtxtNo, "CtxtNo")
        Me.CtxtNo.MaxInputLength = 3
        Me.CtxtNo.Name = "CtxtNo"
        Me.CtxtNo.ReadOnly = True
        Me.CtxtNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CtxtName
        '
        resources.ApplyResources(Me.CtxtName, "CtxtName")
        Me.CtxtName.Name = "CtxtName"
        Me.CtxtName.ReadOnly = True
        Me.CtxtName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CtxtVal
        '
        Me.CtxtVal.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        resources.ApplyResources(Me.CtxtVal, "CtxtVal")
        Me.CtxtVal.Name = "CtxtVal"
        Me.CtxtVal.ReadOnly = True
        Me.CtxtVal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOK
        '
        resources.ApplyResources(Me.CmdOK, "CmdOK")
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.Name = "CmdOK"
        Me.CmdOK.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Yellow
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.CmdCancel)
        Me.Panel1.Controls.Add(Me.CmdOK)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'FrmResult
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DgvPara)
        Me.Controls.Add(Me.CmbClass)
        Me.Name = "FrmResult"
        CType(Me.DgvPara, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CmbClass As System.Windows.Forms.ComboBox
    Friend WithEvents DgvPara As System.Windows.Forms.DataGridView
    Friend WithEvents CmdCancel As System.Windows.Forms.Button
    Friend WithEvents CmdOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CtxtNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CtxtName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CtxtVal As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
