Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmVersion
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents picIcon As System.Windows.Forms.PictureBox
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Public WithEvents lblTitle1 As System.Windows.Forms.Label
    Public WithEvents lblTitle2 As System.Windows.Forms.Label
    Public WithEvents lblVersion As System.Windows.Forms.Label
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmVersion))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.picIcon = New System.Windows.Forms.PictureBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblTitle1 = New System.Windows.Forms.Label()
        Me.lblTitle2 = New System.Windows.Forms.Label()
        Me.lblOxyPlot = New System.Windows.Forms.Label()
        Me.VersionPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.dvgVer = New Project1.DataGridViewEx()
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VersionPanel1.SuspendLayout()
        CType(Me.dvgVer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picIcon
        '
        Me.picIcon.Image = My.Resources.PANATERM
        resources.ApplyResources(Me.picIcon, "picIcon")
        Me.picIcon.Name = "picIcon"
        Me.picIcon.TabStop = False
        Me.ToolTip1.SetToolTip(Me.picIcon, resources.GetString("picIcon.ToolTip"))
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdOK.Name = "cmdOK"
        Me.ToolTip1.SetToolTip(Me.cmdOK, resources.GetString("cmdOK.ToolTip"))
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'lblVersion
        '
        resources.ApplyResources(Me.lblVersion, "lblVersion")
        Me.lblVersion.Name = "lblVersion"
        Me.ToolTip1.SetToolTip(Me.lblVersion, resources.GetString("lblVersion.ToolTip"))
        '
        'lblTitle1
        '
        resources.ApplyResources(Me.lblTitle1, "lblTitle1")
        Me.lblTitle1.ForeColor = System.Drawing.Color.Black
        Me.lblTitle1.Name = "lblTitle1"
        '
        'lblTitle2
        '
        resources.ApplyResources(Me.lblTitle2, "lblTitle2")
        Me.lblTitle2.Name = "lblTitle2"
        '
        'lblOxyPlot
        '
        resources.ApplyResources(Me.lblOxyPlot, "lblOxyPlot")
        Me.lblOxyPlot.Name = "lblOxyPlot"
        '
        'VersionPanel1
        '
        resources.ApplyResources(Me.VersionPanel1, "VersionPanel1")
        Me.VersionPanel1.Controls.Add(Me.dvgVer, 0, 3)
        Me.VersionPanel1.Controls.Add(Me.cmdOK, 0, 5)
        Me.VersionPanel1.Controls.Add(Me.lblTitle2, 0, 1)
        Me.VersionPanel1.Controls.Add(Me.lblVersion, 0, 2)
        Me.VersionPanel1.Controls.Add(Me.lblOxyPlot, 0, 4)
        Me.VersionPanel1.Name = "VersionPanel1"
        '
        'dvgVer
        '
        Me.dvgVer.AllowUserToAddRows = False
        Me.dvgVer.AllowUserToDeleteRows = False
        Me.dvgVer.AllowUserToResizeRows = False
        Me.dvgVer.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgVer.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgVer.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.dvgVer, "dvgVer")
        Me.dvgVer.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgVer.EnableHeadersVisualStyles = False
        Me.dvgVer.MultiSelect = False
        Me.dvgVer.Name = "dvgVer"
        Me.dvgVer.RowTemplate.Height = 20
        Me.dvgVer.RowTemplate.ReadOnly = True
        Me.dvgVer.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvgVer.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgVer.ShowEditingIcon = False
        Me.dvgVer.StandardTab = True
        '
        'FrmVersion
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.picIcon)
        Me.Controls.Add(Me.VersionPanel1)
        Me.Controls.Add(Me.lblTitle1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmVersion"
        CType(Me.picIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VersionPanel1.ResumeLayout(False)
        Me.VersionPanel1.PerformLayout()
        CType(Me.dvgVer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dvgVer As DataGridViewEx
    Friend WithEvents lblOxyPlot As Label
    Friend WithEvents VersionPanel1 As TableLayoutPanel
End Class
End Namespace
