<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEnglish = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuJapanese = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpTop = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblDef = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmbA4Enc = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CmbA5Enc = New System.Windows.Forms.ComboBox()
        Me.CmdConvert = New System.Windows.Forms.Button()
        Me.LblStatus = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuLanguage, Me.MnuHelpTop})
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuExit})
        Me.MnuFile.Text = "&File"
        Me.MnuExit.Text = "E&xit"
        Me.MnuLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuEnglish, Me.MnuJapanese})
        Me.MnuLanguage.Text = "&Language"
        Me.MnuEnglish.Text = "English"
        Me.MnuJapanese.Text = "日本語"
        Me.MnuHelpTop.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelp, Me.MnuAbout})
        Me.MnuHelpTop.Text = "&Help"
        Me.MnuHelp.Text = "&Help"
        Me.MnuAbout.Text = "&About"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 40)
        Me.Label1.Size = New System.Drawing.Size(150, 20)
        Me.Label1.Text = "Definition:"
        '
        'LblDef
        '
        Me.LblDef.Location = New System.Drawing.Point(170, 40)
        Me.LblDef.Size = New System.Drawing.Size(260, 20)
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 75)
        Me.Label2.Size = New System.Drawing.Size(150, 20)
        Me.Label2.Text = "Old-series encoder:"
        '
        'CmbA4Enc
        '
        Me.CmbA4Enc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbA4Enc.Location = New System.Drawing.Point(170, 72)
        Me.CmbA4Enc.Size = New System.Drawing.Size(260, 21)
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 110)
        Me.Label3.Size = New System.Drawing.Size(150, 20)
        Me.Label3.Text = "New-series encoder:"
        '
        'CmbA5Enc
        '
        Me.CmbA5Enc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbA5Enc.Location = New System.Drawing.Point(170, 107)
        Me.CmbA5Enc.Size = New System.Drawing.Size(260, 21)
        '
        'CmdConvert
        '
        Me.CmdConvert.Location = New System.Drawing.Point(12, 145)
        Me.CmdConvert.Size = New System.Drawing.Size(150, 30)
        Me.CmdConvert.Text = "&Convert..."
        '
        'LblStatus
        '
        Me.LblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.LblStatus.Location = New System.Drawing.Point(12, 190)
        Me.LblStatus.Size = New System.Drawing.Size(418, 22)
        '
        'FrmMain
        '
        Me.ClientSize = New System.Drawing.Size(444, 225)
        Me.Controls.Add(Me.LblStatus)
        Me.Controls.Add(Me.CmdConvert)
        Me.Controls.Add(Me.CmbA5Enc)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CmbA4Enc)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LblDef)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "FrmMain"
        Me.Text = "Parameter Converter"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuEnglish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuJapanese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelpTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LblDef As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CmbA4Enc As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CmbA5Enc As System.Windows.Forms.ComboBox
    Friend WithEvents CmdConvert As System.Windows.Forms.Button
    Friend WithEvents LblStatus As System.Windows.Forms.Label
End Class
