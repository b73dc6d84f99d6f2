Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmPrmSel
#Region "Windows フォーム デザイナで必要です。"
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

    '必要です。
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As ToolTip
    Public WithEvents TimInit As System.Windows.Forms.Timer
    Public WithEvents TimSearch As System.Windows.Forms.Timer
    Public WithEvents FolderSearch As System.Windows.Forms.Timer
    Public WithEvents Drive1 As System.Windows.Forms.ComboBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents Dir1 As System.Windows.Forms.TreeView
    Public WithEvents LstFile As System.Windows.Forms.ListBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmPrmSel))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Dir1 = New System.Windows.Forms.TreeView()
        Me.Drive1 = New System.Windows.Forms.ComboBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.cbxAllDisplay = New System.Windows.Forms.CheckBox()
        Me.LstFile = New System.Windows.Forms.ListBox()
        Me.TimInit = New System.Windows.Forms.Timer(Me.components)
        Me.TimSearch = New System.Windows.Forms.Timer(Me.components)
        Me.FolderSearch = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Dir1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Drive1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ListView1)
        '
        'Dir1
        '
        resources.ApplyResources(Me.Dir1, "Dir1")
        Me.Dir1.Name = "Dir1"
        Me.ToolTip1.SetToolTip(Me.Dir1, resources.GetString("Dir1.ToolTip"))
        '
        'Drive1
        '
        resources.ApplyResources(Me.Drive1, "Drive1")
        Me.Drive1.FormattingEnabled = True
        Me.Drive1.Name = "Drive1"
        Me.ToolTip1.SetToolTip(Me.Drive1, resources.GetString("Drive1.ToolTip"))
        '
        'ListView1
        '
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.HideSelection = False
        Me.ListView1.LargeImageList = Me.ImageList1
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.SmallImageList = Me.ImageList2
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FilPrm.ICO")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "FilPrm.ICO")
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'cbxAllDisplay
        '
        resources.ApplyResources(Me.cbxAllDisplay, "cbxAllDisplay")
        Me.cbxAllDisplay.Name = "cbxAllDisplay"
        Me.ToolTip1.SetToolTip(Me.cbxAllDisplay, resources.GetString("cbxAllDisplay.ToolTip"))
        Me.cbxAllDisplay.UseVisualStyleBackColor = True
        '
        'LstFile
        '
        resources.ApplyResources(Me.LstFile, "LstFile")
        Me.LstFile.Name = "LstFile"
        '
        'TimInit
        '
        Me.TimInit.Enabled = True
        Me.TimInit.Interval = 1
        '
        'TimSearch
        '
        Me.TimSearch.Interval = 50
        '
        'FolderSearch
        '
        Me.FolderSearch.Interval = 50
        '
        'FrmPrmSel
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cbxAllDisplay)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.LstFile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmPrmSel"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ListView1 As ListView
    Public WithEvents ImageList1 As ImageList
    Public WithEvents ImageList2 As ImageList
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents cbxAllDisplay As CheckBox
#End Region
End Class
End Namespace
