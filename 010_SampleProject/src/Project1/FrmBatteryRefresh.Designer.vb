Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBatteryRefresh
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBatteryRefresh))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.lblTimeLeft = New System.Windows.Forms.Label()
        Me.ImageDial = New System.Windows.Forms.ImageList(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.CmdZikkou = New System.Windows.Forms.Button()
        Me.CmdStop = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Timer1
        '
        '
        'lblTimeLeft
        '
        Me.lblTimeLeft.AccessibleDescription = Nothing
        Me.lblTimeLeft.AccessibleName = Nothing
        resources.ApplyResources(Me.lblTimeLeft, "lblTimeLeft")
        Me.lblTimeLeft.BackColor = System.Drawing.SystemColors.Window
        Me.lblTimeLeft.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTimeLeft.Font = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me.lblTimeLeft, Nothing)
        Me.HelpProvider1.SetHelpNavigator(Me.lblTimeLeft, CType(resources.GetObject("lblTimeLeft.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.lblTimeLeft, Nothing)
        Me.lblTimeLeft.Name = "lblTimeLeft"
        Me.HelpProvider1.SetShowHelp(Me.lblTimeLeft, CType(resources.GetObject("lblTimeLeft.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblTimeLeft, resources.GetString("lblTimeLeft.ToolTip"))
        '
        'ImageDial
        '
        Me.ImageDial.ImageStream = CType(resources.GetObject("ImageDial.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageDial.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageDial.Images.SetKeyName(0, "SpsrOff3.bmp")
        Me.ImageDial.Images.SetKeyName(1, "SpsrOｎ3.bmp")
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = Nothing
        '
        'CmdZikkou
        '
        Me.CmdZikkou.AccessibleDescription = Nothing
        Me.CmdZikkou.AccessibleName = Nothing
        resources.ApplyResources(Me.CmdZikkou, "CmdZikkou")
        Me.CmdZikkou.BackgroundImage = Nothing
        Me.CmdZikkou.Font = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me.CmdZikkou, Nothing)
        Me.HelpProvider1.SetHelpNavigator(Me.CmdZikkou, CType(resources.GetObject("CmdZikkou.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.CmdZikkou, Nothing)
        Me.CmdZikkou.Name = "CmdZikkou"
        Me.HelpProvider1.SetShowHelp(Me.CmdZikkou, CType(resources.GetObject("CmdZikkou.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdZikkou, resources.GetString("CmdZikkou.ToolTip"))
        Me.CmdZikkou.UseVisualStyleBackColor = False
        '
        'CmdStop
        '
        Me.CmdStop.AccessibleDescription = Nothing
        Me.CmdStop.AccessibleName = Nothing
        resources.ApplyResources(Me.CmdStop, "CmdStop")
        Me.CmdStop.BackgroundImage = Nothing
        Me.CmdStop.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdStop.Font = Nothing
        Me.HelpProvider1.SetHelpKeyword(Me.CmdStop, Nothing)
        Me.HelpProvider1.SetHelpNavigator(Me.CmdStop, CType(resources.GetObject("CmdStop.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me.CmdStop, Nothing)
        Me.CmdStop.Name = "CmdStop"
        Me.HelpProvider1.SetShowHelp(Me.CmdStop, CType(resources.GetObject("CmdStop.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.CmdStop, resources.GetString("CmdStop.ToolTip"))
        Me.CmdStop.UseVisualStyleBackColor = False
        '
        'FrmBatteryRefresh
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.CmdStop)
        Me.Controls.Add(Me.CmdZikkou)
        Me.Controls.Add(Me.lblTimeLeft)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpKeyword(Me, Nothing)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.HelpProvider1.SetHelpString(Me, Nothing)
        Me.Icon = Nothing
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBatteryRefresh"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me, resources.GetString("$this.ToolTip"))
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents lblTimeLeft As System.Windows.Forms.Label
    Friend WithEvents ImageDial As System.Windows.Forms.ImageList
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Public WithEvents CmdZikkou As System.Windows.Forms.Button
    Public WithEvents CmdStop As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
End Namespace
