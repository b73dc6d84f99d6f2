Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelretiaSetting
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSelretiaSetting))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblJog = New System.Windows.Forms.Label()
        Me.lblJogCcw = New System.Windows.Forms.Label()
        Me.lblJogCw = New System.Windows.Forms.Label()
        Me.chkJogCcw = New System.Windows.Forms.CheckBox()
        Me.chkJogCcwImage = New System.Windows.Forms.ImageList(Me.components)
        Me.chkJogCw = New System.Windows.Forms.CheckBox()
        Me.chkJogCwImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblStepMax = New System.Windows.Forms.Label()
        Me.lblStepMin = New System.Windows.Forms.Label()
        Me.chkStepMax = New System.Windows.Forms.CheckBox()
        Me.chkStepMaxImage = New System.Windows.Forms.ImageList(Me.components)
        Me.chkStepMin = New System.Windows.Forms.CheckBox()
        Me.chkStepMinImage = New System.Windows.Forms.ImageList(Me.components)
        Me.CmdOn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblPosMax = New System.Windows.Forms.Label()
        Me.lblPosNow = New System.Windows.Forms.Label()
        Me.lblPosMin = New System.Windows.Forms.Label()
        Me.lblMotor = New System.Windows.Forms.Label()
        Me.PicSlider = New System.Windows.Forms.Panel()
        Me.chkOff = New System.Windows.Forms.CheckBox()
        Me.CmdSkip = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.CmdNext = New System.Windows.Forms.Button()
        Me.txtMax = New System.Windows.Forms.TextBox()
        Me.txtMin = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.tlpSTEP = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSTEP1 = New System.Windows.Forms.Label()
        Me.lblSTEP1_info = New System.Windows.Forms.Label()
        Me.lblSTEP2 = New System.Windows.Forms.Label()
        Me.lblSTEP2_info = New System.Windows.Forms.Label()
        Me.lblSTEP3 = New System.Windows.Forms.Label()
        Me.lblSTEP3_info = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.ChkAutoOverSpeed = New System.Windows.Forms.CheckBox()
        Me.dvgProtectSetting = New Project1.DataGridViewEx()
        Me.dvgJogSetting = New Project1.DataGridViewEx()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tlpSTEP.SuspendLayout()
        CType(Me.dvgProtectSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgJogSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.lblJog, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblJogCcw, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.lblJogCw, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkJogCcw, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.chkJogCw, 1, 2)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'lblJog
        '
        resources.ApplyResources(Me.lblJog, "lblJog")
        Me.TableLayoutPanel1.SetColumnSpan(Me.lblJog, 2)
        Me.lblJog.Name = "lblJog"
        Me.HelpProvider1.SetShowHelp(Me.lblJog, CType(resources.GetObject("lblJog.ShowHelp"), Boolean))
        '
        'lblJogCcw
        '
        resources.ApplyResources(Me.lblJogCcw, "lblJogCcw")
        Me.lblJogCcw.Name = "lblJogCcw"
        Me.HelpProvider1.SetShowHelp(Me.lblJogCcw, CType(resources.GetObject("lblJogCcw.ShowHelp"), Boolean))
        '
        'lblJogCw
        '
        resources.ApplyResources(Me.lblJogCw, "lblJogCw")
        Me.lblJogCw.Name = "lblJogCw"
        Me.HelpProvider1.SetShowHelp(Me.lblJogCw, CType(resources.GetObject("lblJogCw.ShowHelp"), Boolean))
        '
        'chkJogCcw
        '
        resources.ApplyResources(Me.chkJogCcw, "chkJogCcw")
        Me.chkJogCcw.AutoCheck = False
        Me.chkJogCcw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkJogCcw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkJogCcw.ImageList = Me.chkJogCcwImage
        Me.chkJogCcw.Name = "chkJogCcw"
        Me.HelpProvider1.SetShowHelp(Me.chkJogCcw, CType(resources.GetObject("chkJogCcw.ShowHelp"), Boolean))
        Me.chkJogCcw.UseVisualStyleBackColor = False
        '
        'chkJogCcwImage
        '
        Me.chkJogCcwImage.ImageStream = CType(resources.GetObject("chkJogCcwImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.chkJogCcwImage.TransparentColor = System.Drawing.Color.Transparent
        Me.chkJogCcwImage.Images.SetKeyName(0, "chkJogCcw1.bmp")
        Me.chkJogCcwImage.Images.SetKeyName(1, "chkJogCcw2.bmp")
        '
        'chkJogCw
        '
        resources.ApplyResources(Me.chkJogCw, "chkJogCw")
        Me.chkJogCw.AutoCheck = False
        Me.chkJogCw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkJogCw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkJogCw.ImageList = Me.chkJogCwImage
        Me.chkJogCw.Name = "chkJogCw"
        Me.HelpProvider1.SetShowHelp(Me.chkJogCw, CType(resources.GetObject("chkJogCw.ShowHelp"), Boolean))
        Me.chkJogCw.UseVisualStyleBackColor = False
        '
        'chkJogCwImage
        '
        Me.chkJogCwImage.ImageStream = CType(resources.GetObject("chkJogCwImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.chkJogCwImage.TransparentColor = System.Drawing.Color.Transparent
        Me.chkJogCwImage.Images.SetKeyName(0, "chkJogCw1.bmp")
        Me.chkJogCwImage.Images.SetKeyName(1, "chkJogCw2.bmp")
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.TableLayoutPanel2.SetColumnSpan(Me.lblStep, 2)
        Me.lblStep.Name = "lblStep"
        Me.HelpProvider1.SetShowHelp(Me.lblStep, CType(resources.GetObject("lblStep.ShowHelp"), Boolean))
        '
        'lblStepMax
        '
        resources.ApplyResources(Me.lblStepMax, "lblStepMax")
        Me.lblStepMax.Name = "lblStepMax"
        Me.HelpProvider1.SetShowHelp(Me.lblStepMax, CType(resources.GetObject("lblStepMax.ShowHelp"), Boolean))
        '
        'lblStepMin
        '
        resources.ApplyResources(Me.lblStepMin, "lblStepMin")
        Me.lblStepMin.Name = "lblStepMin"
        Me.HelpProvider1.SetShowHelp(Me.lblStepMin, CType(resources.GetObject("lblStepMin.ShowHelp"), Boolean))
        '
        'chkStepMax
        '
        resources.ApplyResources(Me.chkStepMax, "chkStepMax")
        Me.chkStepMax.AutoCheck = False
        Me.chkStepMax.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStepMax.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStepMax.ImageList = Me.chkStepMaxImage
        Me.chkStepMax.Name = "chkStepMax"
        Me.HelpProvider1.SetShowHelp(Me.chkStepMax, CType(resources.GetObject("chkStepMax.ShowHelp"), Boolean))
        Me.chkStepMax.UseVisualStyleBackColor = False
        '
        'chkStepMaxImage
        '
        Me.chkStepMaxImage.ImageStream = CType(resources.GetObject("chkStepMaxImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.chkStepMaxImage.TransparentColor = System.Drawing.Color.Transparent
        Me.chkStepMaxImage.Images.SetKeyName(0, "chkStepMax1.bmp")
        Me.chkStepMaxImage.Images.SetKeyName(1, "chkStepMax2.bmp")
        '
        'chkStepMin
        '
        resources.ApplyResources(Me.chkStepMin, "chkStepMin")
        Me.chkStepMin.AutoCheck = False
        Me.chkStepMin.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStepMin.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStepMin.ImageList = Me.chkStepMinImage
        Me.chkStepMin.Name = "chkStepMin"
        Me.HelpProvider1.SetShowHelp(Me.chkStepMin, CType(resources.GetObject("chkStepMin.ShowHelp"), Boolean))
        Me.chkStepMin.UseVisualStyleBackColor = False
        '
        'chkStepMinImage
        '
        Me.chkStepMinImage.ImageStream = CType(resources.GetObject("chkStepMinImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.chkStepMinImage.TransparentColor = System.Drawing.Color.Transparent
        Me.chkStepMinImage.Images.SetKeyName(0, "chkStepMin1.bmp")
        Me.chkStepMinImage.Images.SetKeyName(1, "chkStepMin2.bmp")
        '
        'CmdOn
        '
        resources.ApplyResources(Me.CmdOn, "CmdOn")
        Me.CmdOn.Name = "CmdOn"
        Me.HelpProvider1.SetShowHelp(Me.CmdOn, CType(resources.GetObject("CmdOn.ShowHelp"), Boolean))
        Me.CmdOn.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'lblPosMax
        '
        resources.ApplyResources(Me.lblPosMax, "lblPosMax")
        Me.lblPosMax.Name = "lblPosMax"
        Me.HelpProvider1.SetShowHelp(Me.lblPosMax, CType(resources.GetObject("lblPosMax.ShowHelp"), Boolean))
        '
        'lblPosNow
        '
        resources.ApplyResources(Me.lblPosNow, "lblPosNow")
        Me.lblPosNow.Name = "lblPosNow"
        Me.HelpProvider1.SetShowHelp(Me.lblPosNow, CType(resources.GetObject("lblPosNow.ShowHelp"), Boolean))
        '
        'lblPosMin
        '
        resources.ApplyResources(Me.lblPosMin, "lblPosMin")
        Me.lblPosMin.Name = "lblPosMin"
        Me.HelpProvider1.SetShowHelp(Me.lblPosMin, CType(resources.GetObject("lblPosMin.ShowHelp"), Boolean))
        '
        'lblMotor
        '
        Me.lblMotor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMotor, "lblMotor")
        Me.lblMotor.Name = "lblMotor"
        Me.HelpProvider1.SetShowHelp(Me.lblMotor, CType(resources.GetObject("lblMotor.ShowHelp"), Boolean))
        '
        'PicSlider
        '
        resources.ApplyResources(Me.PicSlider, "PicSlider")
        Me.PicSlider.Name = "PicSlider"
        Me.HelpProvider1.SetShowHelp(Me.PicSlider, CType(resources.GetObject("PicSlider.ShowHelp"), Boolean))
        '
        'chkOff
        '
        resources.ApplyResources(Me.chkOff, "chkOff")
        Me.chkOff.BackColor = System.Drawing.Color.Red
        Me.chkOff.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkOff.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkOff.ForeColor = System.Drawing.Color.Black
        Me.chkOff.Name = "chkOff"
        Me.HelpProvider1.SetShowHelp(Me.chkOff, CType(resources.GetObject("chkOff.ShowHelp"), Boolean))
        Me.chkOff.UseVisualStyleBackColor = False
        '
        'CmdSkip
        '
        resources.ApplyResources(Me.CmdSkip, "CmdSkip")
        Me.CmdSkip.Name = "CmdSkip"
        Me.HelpProvider1.SetShowHelp(Me.CmdSkip, CType(resources.GetObject("CmdSkip.ShowHelp"), Boolean))
        Me.CmdSkip.UseVisualStyleBackColor = False
        '
        'CmdClose
        '
        resources.ApplyResources(Me.CmdClose, "CmdClose")
        Me.CmdClose.Name = "CmdClose"
        Me.HelpProvider1.SetShowHelp(Me.CmdClose, CType(resources.GetObject("CmdClose.ShowHelp"), Boolean))
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'CmdNext
        '
        resources.ApplyResources(Me.CmdNext, "CmdNext")
        Me.CmdNext.Name = "CmdNext"
        Me.HelpProvider1.SetShowHelp(Me.CmdNext, CType(resources.GetObject("CmdNext.ShowHelp"), Boolean))
        Me.CmdNext.UseVisualStyleBackColor = False
        '
        'txtMax
        '
        Me.txtMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtMax, "txtMax")
        Me.txtMax.Name = "txtMax"
        Me.HelpProvider1.SetShowHelp(Me.txtMax, CType(resources.GetObject("txtMax.ShowHelp"), Boolean))
        '
        'txtMin
        '
        Me.txtMin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtMin, "txtMin")
        Me.txtMin.Name = "txtMin"
        Me.HelpProvider1.SetShowHelp(Me.txtMin, CType(resources.GetObject("txtMin.ShowHelp"), Boolean))
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'tlpSTEP
        '
        resources.ApplyResources(Me.tlpSTEP, "tlpSTEP")
        Me.tlpSTEP.Controls.Add(Me.lblSTEP1, 0, 0)
        Me.tlpSTEP.Controls.Add(Me.lblSTEP1_info, 0, 1)
        Me.tlpSTEP.Controls.Add(Me.lblSTEP2, 0, 2)
        Me.tlpSTEP.Controls.Add(Me.lblSTEP2_info, 0, 3)
        Me.tlpSTEP.Controls.Add(Me.lblSTEP3, 0, 4)
        Me.tlpSTEP.Controls.Add(Me.lblSTEP3_info, 0, 5)
        Me.tlpSTEP.Name = "tlpSTEP"
        Me.HelpProvider1.SetShowHelp(Me.tlpSTEP, CType(resources.GetObject("tlpSTEP.ShowHelp"), Boolean))
        '
        'lblSTEP1
        '
        resources.ApplyResources(Me.lblSTEP1, "lblSTEP1")
        Me.lblSTEP1.Name = "lblSTEP1"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP1, CType(resources.GetObject("lblSTEP1.ShowHelp"), Boolean))
        '
        'lblSTEP1_info
        '
        resources.ApplyResources(Me.lblSTEP1_info, "lblSTEP1_info")
        Me.lblSTEP1_info.Name = "lblSTEP1_info"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP1_info, CType(resources.GetObject("lblSTEP1_info.ShowHelp"), Boolean))
        '
        'lblSTEP2
        '
        resources.ApplyResources(Me.lblSTEP2, "lblSTEP2")
        Me.lblSTEP2.Name = "lblSTEP2"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP2, CType(resources.GetObject("lblSTEP2.ShowHelp"), Boolean))
        '
        'lblSTEP2_info
        '
        resources.ApplyResources(Me.lblSTEP2_info, "lblSTEP2_info")
        Me.lblSTEP2_info.Name = "lblSTEP2_info"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP2_info, CType(resources.GetObject("lblSTEP2_info.ShowHelp"), Boolean))
        '
        'lblSTEP3
        '
        resources.ApplyResources(Me.lblSTEP3, "lblSTEP3")
        Me.lblSTEP3.Name = "lblSTEP3"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP3, CType(resources.GetObject("lblSTEP3.ShowHelp"), Boolean))
        '
        'lblSTEP3_info
        '
        resources.ApplyResources(Me.lblSTEP3_info, "lblSTEP3_info")
        Me.lblSTEP3_info.Name = "lblSTEP3_info"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP3_info, CType(resources.GetObject("lblSTEP3_info.ShowHelp"), Boolean))
        '
        'ChkAutoOverSpeed
        '
        resources.ApplyResources(Me.ChkAutoOverSpeed, "ChkAutoOverSpeed")
        Me.ChkAutoOverSpeed.Name = "ChkAutoOverSpeed"
        Me.HelpProvider1.SetShowHelp(Me.ChkAutoOverSpeed, CType(resources.GetObject("ChkAutoOverSpeed.ShowHelp"), Boolean))
        Me.ChkAutoOverSpeed.UseVisualStyleBackColor = True
        '
        'dvgProtectSetting
        '
        Me.dvgProtectSetting.AllowUserToAddRows = False
        Me.dvgProtectSetting.AllowUserToDeleteRows = False
        Me.dvgProtectSetting.AllowUserToResizeRows = False
        Me.dvgProtectSetting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgProtectSetting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgProtectSetting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgProtectSetting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dvgProtectSetting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dvgProtectSetting, "dvgProtectSetting")
        Me.dvgProtectSetting.MultiSelect = False
        Me.dvgProtectSetting.Name = "dvgProtectSetting"
        Me.dvgProtectSetting.RowTemplate.Height = 20
        Me.dvgProtectSetting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvgProtectSetting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgProtectSetting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dvgProtectSetting, CType(resources.GetObject("dvgProtectSetting.ShowHelp"), Boolean))
        Me.dvgProtectSetting.StandardTab = True
        '
        'dvgJogSetting
        '
        Me.dvgJogSetting.AllowUserToAddRows = False
        Me.dvgJogSetting.AllowUserToDeleteRows = False
        Me.dvgJogSetting.AllowUserToResizeRows = False
        Me.dvgJogSetting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgJogSetting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgJogSetting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgJogSetting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dvgJogSetting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dvgJogSetting, "dvgJogSetting")
        Me.dvgJogSetting.MultiSelect = False
        Me.dvgJogSetting.Name = "dvgJogSetting"
        Me.dvgJogSetting.RowTemplate.Height = 20
        Me.dvgJogSetting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvgJogSetting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgJogSetting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dvgJogSetting, CType(resources.GetObject("dvgJogSetting.ShowHelp"), Boolean))
        Me.dvgJogSetting.StandardTab = True
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.lblStep, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblStepMax, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.lblStepMin, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.chkStepMax, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.chkStepMin, 1, 2)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel2, CType(resources.GetObject("TableLayoutPanel2.ShowHelp"), Boolean))
        '
        'FrmSelretiaSetting
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.ChkAutoOverSpeed)
        Me.Controls.Add(Me.tlpSTEP)
        Me.Controls.Add(Me.txtMin)
        Me.Controls.Add(Me.txtMax)
        Me.Controls.Add(Me.CmdSkip)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdNext)
        Me.Controls.Add(Me.chkOff)
        Me.Controls.Add(Me.lblMotor)
        Me.Controls.Add(Me.lblPosMin)
        Me.Controls.Add(Me.lblPosNow)
        Me.Controls.Add(Me.lblPosMax)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdOn)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.TableLayoutPanel2)
        Me.Controls.Add(Me.dvgProtectSetting)
        Me.Controls.Add(Me.dvgJogSetting)
        Me.Controls.Add(Me.PicSlider)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelretiaSetting"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.tlpSTEP.ResumeLayout(False)
        CType(Me.dvgProtectSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgJogSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dvgJogSetting As DataGridViewEx
    Public WithEvents dvgProtectSetting As DataGridViewEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblJog As System.Windows.Forms.Label
    Friend WithEvents lblJogCw As System.Windows.Forms.Label
    Friend WithEvents lblJogCcw As System.Windows.Forms.Label
    Friend WithEvents lblStep As System.Windows.Forms.Label
    Friend WithEvents lblStepMax As System.Windows.Forms.Label
    Friend WithEvents CmdOn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkJogCcw As System.Windows.Forms.CheckBox
    Friend WithEvents chkStepMax As System.Windows.Forms.CheckBox
    Friend WithEvents chkJogCw As System.Windows.Forms.CheckBox
    Friend WithEvents chkJogCcwImage As System.Windows.Forms.ImageList
    Friend WithEvents chkStepMinImage As System.Windows.Forms.ImageList
    Friend WithEvents chkStepMaxImage As System.Windows.Forms.ImageList
    Friend WithEvents chkJogCwImage As System.Windows.Forms.ImageList
    Friend WithEvents lblPosMax As System.Windows.Forms.Label
    Friend WithEvents lblPosNow As System.Windows.Forms.Label
    Friend WithEvents lblPosMin As System.Windows.Forms.Label
    Friend WithEvents lblMotor As System.Windows.Forms.Label
    Public WithEvents PicSlider As System.Windows.Forms.Panel
    Friend WithEvents chkOff As System.Windows.Forms.CheckBox
    Public WithEvents CmdSkip As System.Windows.Forms.Button
    Public WithEvents CmdClose As System.Windows.Forms.Button
    Public WithEvents CmdNext As System.Windows.Forms.Button
    Friend WithEvents txtMax As System.Windows.Forms.TextBox
    Friend WithEvents txtMin As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tlpSTEP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSTEP1 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP2 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP3 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP1_info As System.Windows.Forms.Label
    Friend WithEvents lblSTEP2_info As System.Windows.Forms.Label
    Friend WithEvents lblSTEP3_info As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ChkAutoOverSpeed As System.Windows.Forms.CheckBox
    Friend WithEvents lblStepMin As System.Windows.Forms.Label
    Friend WithEvents chkStepMin As System.Windows.Forms.CheckBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
