Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmAssign
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAssign))
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.dvgExpData = New Project1.DataGridViewEx()
        Me.dvgCOPinNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOSpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCOToruku = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblHedInp = New System.Windows.Forms.Label()
        Me.dvgInpData = New Project1.DataGridViewEx()
        Me.dvgCIPinNo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIPosition = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCISpeed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dvgCIToruku = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblHedExp = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuAssignHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.TBar = New System.Windows.Forms.ToolStrip()
        Me.tbInfo = New System.Windows.Forms.ToolStripButton()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.dvgExpData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        Me.TBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel2, CType(resources.GetObject("TableLayoutPanel2.ShowHelp"), Boolean))
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 8)
        Me.TableLayoutPanel1.Controls.Add(Me.dvgExpData, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.lblHedInp, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.dvgInpData, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lblHedExp, 0, 5)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'TableLayoutPanel3
        '
        resources.ApplyResources(Me.TableLayoutPanel3, "TableLayoutPanel3")
        Me.TableLayoutPanel3.Controls.Add(Me.CmdCancel, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.CmdOk, 1, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel3, CType(resources.GetObject("TableLayoutPanel3.ShowHelp"), Boolean))
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.HelpProvider1.SetShowHelp(Me.CmdCancel, CType(resources.GetObject("CmdCancel.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOk.Name = "CmdOk"
        Me.HelpProvider1.SetShowHelp(Me.CmdOk, CType(resources.GetObject("CmdOk.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'dvgExpData
        '
        Me.dvgExpData.AllowUserToAddRows = False
        Me.dvgExpData.AllowUserToDeleteRows = False
        Me.dvgExpData.AllowUserToResizeRows = False
        Me.dvgExpData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgExpData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgExpData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgExpData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCOPinNo, Me.dvgCOPosition, Me.dvgCOSpeed, Me.dvgCOToruku})
        resources.ApplyResources(Me.dvgExpData, "dvgExpData")
        Me.dvgExpData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgExpData.MultiSelect = False
        Me.dvgExpData.Name = "dvgExpData"
        Me.dvgExpData.RowHeadersVisible = False
        Me.dvgExpData.RowTemplate.Height = 21
        Me.dvgExpData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgExpData, CType(resources.GetObject("dvgExpData.ShowHelp"), Boolean))
        Me.dvgExpData.StandardTab = True
        '
        'dvgCOPinNo
        '
        resources.ApplyResources(Me.dvgCOPinNo, "dvgCOPinNo")
        Me.dvgCOPinNo.MaxInputLength = 20
        Me.dvgCOPinNo.Name = "dvgCOPinNo"
        Me.dvgCOPinNo.ReadOnly = True
        Me.dvgCOPinNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOPosition
        '
        resources.ApplyResources(Me.dvgCOPosition, "dvgCOPosition")
        Me.dvgCOPosition.MaxInputLength = 100
        Me.dvgCOPosition.Name = "dvgCOPosition"
        Me.dvgCOPosition.ReadOnly = True
        Me.dvgCOPosition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOSpeed
        '
        resources.ApplyResources(Me.dvgCOSpeed, "dvgCOSpeed")
        Me.dvgCOSpeed.MaxInputLength = 100
        Me.dvgCOSpeed.Name = "dvgCOSpeed"
        Me.dvgCOSpeed.ReadOnly = True
        Me.dvgCOSpeed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOToruku
        '
        resources.ApplyResources(Me.dvgCOToruku, "dvgCOToruku")
        Me.dvgCOToruku.MaxInputLength = 100
        Me.dvgCOToruku.Name = "dvgCOToruku"
        Me.dvgCOToruku.ReadOnly = True
        Me.dvgCOToruku.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lblHedInp
        '
        resources.ApplyResources(Me.lblHedInp, "lblHedInp")
        Me.lblHedInp.Name = "lblHedInp"
        Me.HelpProvider1.SetShowHelp(Me.lblHedInp, CType(resources.GetObject("lblHedInp.ShowHelp"), Boolean))
        '
        'dvgInpData
        '
        Me.dvgInpData.AllowUserToAddRows = False
        Me.dvgInpData.AllowUserToDeleteRows = False
        Me.dvgInpData.AllowUserToResizeRows = False
        Me.dvgInpData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCIPinNo, Me.dvgCIPoint, Me.dvgCIPosition, Me.dvgCISpeed, Me.dvgCIToruku})
        resources.ApplyResources(Me.dvgInpData, "dvgInpData")
        Me.dvgInpData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgInpData.MultiSelect = False
        Me.dvgInpData.Name = "dvgInpData"
        Me.dvgInpData.RowHeadersVisible = False
        Me.dvgInpData.RowTemplate.Height = 21
        Me.dvgInpData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgInpData, CType(resources.GetObject("dvgInpData.ShowHelp"), Boolean))
        Me.dvgInpData.StandardTab = True
        '
        'dvgCIPinNo
        '
        resources.ApplyResources(Me.dvgCIPinNo, "dvgCIPinNo")
        Me.dvgCIPinNo.MaxInputLength = 20
        Me.dvgCIPinNo.Name = "dvgCIPinNo"
        Me.dvgCIPinNo.ReadOnly = True
        Me.dvgCIPinNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPoint
        '
        resources.ApplyResources(Me.dvgCIPoint, "dvgCIPoint")
        Me.dvgCIPoint.Name = "dvgCIPoint"
        Me.dvgCIPoint.ReadOnly = True
        Me.dvgCIPoint.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIPosition
        '
        resources.ApplyResources(Me.dvgCIPosition, "dvgCIPosition")
        Me.dvgCIPosition.MaxInputLength = 100
        Me.dvgCIPosition.Name = "dvgCIPosition"
        Me.dvgCIPosition.ReadOnly = True
        Me.dvgCIPosition.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCISpeed
        '
        resources.ApplyResources(Me.dvgCISpeed, "dvgCISpeed")
        Me.dvgCISpeed.MaxInputLength = 100
        Me.dvgCISpeed.Name = "dvgCISpeed"
        Me.dvgCISpeed.ReadOnly = True
        Me.dvgCISpeed.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCIToruku
        '
        resources.ApplyResources(Me.dvgCIToruku, "dvgCIToruku")
        Me.dvgCIToruku.MaxInputLength = 100
        Me.dvgCIToruku.Name = "dvgCIToruku"
        Me.dvgCIToruku.ReadOnly = True
        Me.dvgCIToruku.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'lblHedExp
        '
        resources.ApplyResources(Me.lblHedExp, "lblHedExp")
        Me.lblHedExp.Name = "lblHedExp"
        Me.HelpProvider1.SetShowHelp(Me.lblHedExp, CType(resources.GetObject("lblHedExp.ShowHelp"), Boolean))
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelp})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuAssignHelp})
        Me.MnuHelp.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuHelp.Name = "MnuHelp"
        resources.ApplyResources(Me.MnuHelp, "MnuHelp")
        '
        'MnuAssignHelp
        '
        Me.MnuAssignHelp.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuAssignHelp.MergeIndex = 3
        Me.MnuAssignHelp.Name = "MnuAssignHelp"
        resources.ApplyResources(Me.MnuAssignHelp, "MnuAssignHelp")
        '
        'TBar
        '
        resources.ApplyResources(Me.TBar, "TBar")
        Me.TBar.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbInfo})
        Me.TBar.Name = "TBar"
        Me.TBar.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.TBar, CType(resources.GetObject("TBar.ShowHelp"), Boolean))
        '
        'tbInfo
        '
        resources.ApplyResources(Me.tbInfo, "tbInfo")
        Me.tbInfo.Name = "tbInfo"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "TRFFC19A.ICO")
        Me.ImageList1.Images.SetKeyName(1, "Camera.ICO")
        Me.ImageList1.Images.SetKeyName(2, "hatena.ICO")
        '
        'FrmAssign
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.TBar)
        Me.Controls.Add(Me.MainMenu1)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAssign"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TopMost = True
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        CType(Me.dvgExpData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.TBar.ResumeLayout(False)
        Me.TBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblHedInp As System.Windows.Forms.Label
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblHedExp As System.Windows.Forms.Label
    Friend WithEvents dvgInpData As DataGridViewEx
    Friend WithEvents dvgExpData As DataGridViewEx
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents MainMenu1 As MenuStrip
    Public WithEvents MnuHelp As ToolStripMenuItem
    Public WithEvents MnuAssignHelp As ToolStripMenuItem
    Friend WithEvents TBar As ToolStrip
    Friend WithEvents tbInfo As ToolStripButton
    Friend WithEvents ImageList1 As ImageList
    Friend WithEvents dvgCOPinNo As DataGridViewTextBoxColumn
    Friend WithEvents dvgCOPosition As DataGridViewTextBoxColumn
    Friend WithEvents dvgCOSpeed As DataGridViewTextBoxColumn
    Friend WithEvents dvgCOToruku As DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPinNo As DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPoint As DataGridViewTextBoxColumn
    Friend WithEvents dvgCIPosition As DataGridViewTextBoxColumn
    Friend WithEvents dvgCISpeed As DataGridViewTextBoxColumn
    Friend WithEvents dvgCIToruku As DataGridViewTextBoxColumn
End Class
End Namespace
