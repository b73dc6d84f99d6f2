Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmLzfCopy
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents TimBlink As System.Windows.Forms.Timer
    Public WithEvents PicDirMsg As System.Windows.Forms.PictureBox
    Public WithEvents ShpWork As System.Windows.Forms.Label
    Public WithEvents PicWork As System.Windows.Forms.Panel
    Public WithEvents TimCopyFile As System.Windows.Forms.Timer
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents ImgArrow As System.Windows.Forms.PictureBox
    Public WithEvents LblCnt As System.Windows.Forms.Label
    Public WithEvents LblFileName As System.Windows.Forms.Label
    Public WithEvents Image2 As System.Windows.Forms.PictureBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmLzfCopy))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.PicDirMsg = New System.Windows.Forms.PictureBox()
        Me.PicWork = New System.Windows.Forms.Panel()
        Me.ShpWork = New System.Windows.Forms.Label()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.ImgArrow = New System.Windows.Forms.PictureBox()
        Me.LblCnt = New System.Windows.Forms.Label()
        Me.LblFileName = New System.Windows.Forms.Label()
        Me.Image2 = New System.Windows.Forms.PictureBox()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.TimBlink = New System.Windows.Forms.Timer(Me.components)
        Me.TimCopyFile = New System.Windows.Forms.Timer(Me.components)
        CType(Me.PicDirMsg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PicWork.SuspendLayout()
        CType(Me.ImgArrow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PicDirMsg
        '
        resources.ApplyResources(Me.PicDirMsg, "PicDirMsg")
        Me.PicDirMsg.Name = "PicDirMsg"
        Me.PicDirMsg.TabStop = False
        '
        'PicWork
        '
        Me.PicWork.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PicWork.Controls.Add(Me.ShpWork)
        resources.ApplyResources(Me.PicWork, "PicWork")
        Me.PicWork.Name = "PicWork"
        Me.PicWork.TabStop = True
        '
        'ShpWork
        '
        Me.ShpWork.BackColor = System.Drawing.Color.Blue
        Me.ShpWork.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.ShpWork, "ShpWork")
        Me.ShpWork.Name = "ShpWork"
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'ImgArrow
        '
        Me.ImgArrow.Image = My.Resources.Resources.LzfArrow
        resources.ApplyResources(Me.ImgArrow, "ImgArrow")
        Me.ImgArrow.Name = "ImgArrow"
        Me.ImgArrow.TabStop = False
        '
        'LblCnt
        '
        resources.ApplyResources(Me.LblCnt, "LblCnt")
        Me.LblCnt.Name = "LblCnt"
        '
        'LblFileName
        '
        resources.ApplyResources(Me.LblFileName, "LblFileName")
        Me.LblFileName.Name = "LblFileName"
        '
        'Image2
        '
        Me.Image2.Image = My.Resources.Resources.PANATERM
        resources.ApplyResources(Me.Image2, "Image2")
        Me.Image2.Name = "Image2"
        Me.Image2.TabStop = False
        '
        'Image1
        '
        Me.Image1.Image = My.Resources.Resources.LzfDisk
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'TimBlink
        '
        Me.TimBlink.Enabled = True
        Me.TimBlink.Interval = 250
        '
        'TimCopyFile
        '
        Me.TimCopyFile.Interval = 500
        '
        'FrmLzfCopy
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.PicDirMsg)
        Me.Controls.Add(Me.PicWork)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.ImgArrow)
        Me.Controls.Add(Me.LblCnt)
        Me.Controls.Add(Me.LblFileName)
        Me.Controls.Add(Me.Image2)
        Me.Controls.Add(Me.Image1)
        Me.Name = "FrmLzfCopy"
        CType(Me.PicDirMsg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PicWork.ResumeLayout(False)
        CType(Me.ImgArrow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
