Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelretia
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSelretia))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.chkStepMin = New System.Windows.Forms.CheckBox()
        Me.chkStepMinImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblStepMin = New System.Windows.Forms.Label()
        Me.chkStepMax = New System.Windows.Forms.CheckBox()
        Me.chkStepMaxImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblStepMax = New System.Windows.Forms.Label()
        Me.ChkStepRenzoku = New System.Windows.Forms.CheckBox()
        Me.ChkZero = New System.Windows.Forms.CheckBox()
        Me.ChkZeroImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblZero = New System.Windows.Forms.Label()
        Me.ChkStop = New System.Windows.Forms.CheckBox()
        Me.ChkStopImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblPause = New System.Windows.Forms.Label()
        Me.CmdResize = New System.Windows.Forms.Button()
        Me.chkJogCw = New System.Windows.Forms.CheckBox()
        Me.chkJogCwImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblJogCw = New System.Windows.Forms.Label()
        Me.chkJogCcw = New System.Windows.Forms.CheckBox()
        Me.chkJogCcwImage = New System.Windows.Forms.ImageList(Me.components)
        Me.lblJogCcw = New System.Windows.Forms.Label()
        Me.ChkJogRenzoku = New System.Windows.Forms.CheckBox()
        Me.lblPosMax = New System.Windows.Forms.Label()
        Me.lblPosNow = New System.Windows.Forms.Label()
        Me.lblPosMin = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblMotor = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.PicSlider = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CmdPrev = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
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
        Me.CmdOff = New System.Windows.Forms.Button()
        Me.CmdOn = New System.Windows.Forms.Button()
        Me.dvgProtectSetting = New Project1.DataGridViewEx()
        Me.dvgSetting = New Project1.DataGridViewEx()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tlpSTEP.SuspendLayout()
        CType(Me.dvgProtectSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvgSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.chkStepMin, 5, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStepMin, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkStepMax, 4, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblStepMax, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkStepRenzoku, 4, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkZero, 3, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblZero, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkStop, 2, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPause, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.CmdResize, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.chkJogCw, 1, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblJogCw, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.chkJogCcw, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.lblJogCcw, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.ChkJogRenzoku, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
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
        Me.chkStepMinImage.Images.SetKeyName(2, "chkStepCwRenzoku.bmp")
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
        Me.chkStepMaxImage.Images.SetKeyName(2, "chkStepCCWRenzoku.bmp")
        '
        'lblStepMax
        '
        resources.ApplyResources(Me.lblStepMax, "lblStepMax")
        Me.lblStepMax.Name = "lblStepMax"
        Me.HelpProvider1.SetShowHelp(Me.lblStepMax, CType(resources.GetObject("lblStepMax.ShowHelp"), Boolean))
        '
        'ChkStepRenzoku
        '
        resources.ApplyResources(Me.ChkStepRenzoku, "ChkStepRenzoku")
        Me.TableLayoutPanel1.SetColumnSpan(Me.ChkStepRenzoku, 2)
        Me.ChkStepRenzoku.Name = "ChkStepRenzoku"
        Me.HelpProvider1.SetShowHelp(Me.ChkStepRenzoku, CType(resources.GetObject("ChkStepRenzoku.ShowHelp"), Boolean))
        Me.ChkStepRenzoku.UseVisualStyleBackColor = True
        '
        'ChkZero
        '
        resources.ApplyResources(Me.ChkZero, "ChkZero")
        Me.ChkZero.AutoCheck = False
        Me.ChkZero.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.ChkZero.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ChkZero.ImageList = Me.ChkZeroImage
        Me.ChkZero.Name = "ChkZero"
        Me.HelpProvider1.SetShowHelp(Me.ChkZero, CType(resources.GetObject("ChkZero.ShowHelp"), Boolean))
        Me.ChkZero.UseVisualStyleBackColor = False
        '
        'ChkZeroImage
        '
        Me.ChkZeroImage.ImageStream = CType(resources.GetObject("ChkZeroImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ChkZeroImage.TransparentColor = System.Drawing.Color.Transparent
        Me.ChkZeroImage.Images.SetKeyName(0, "chkZero.bmp")
        '
        'lblZero
        '
        resources.ApplyResources(Me.lblZero, "lblZero")
        Me.lblZero.Name = "lblZero"
        Me.HelpProvider1.SetShowHelp(Me.lblZero, CType(resources.GetObject("lblZero.ShowHelp"), Boolean))
        '
        'ChkStop
        '
        resources.ApplyResources(Me.ChkStop, "ChkStop")
        Me.ChkStop.AutoCheck = False
        Me.ChkStop.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.ChkStop.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ChkStop.ImageList = Me.ChkStopImage
        Me.ChkStop.Name = "ChkStop"
        Me.HelpProvider1.SetShowHelp(Me.ChkStop, CType(resources.GetObject("ChkStop.ShowHelp"), Boolean))
        Me.ChkStop.UseVisualStyleBackColor = False
        '
        'ChkStopImage
        '
        Me.ChkStopImage.ImageStream = CType(resources.GetObject("ChkStopImage.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ChkStopImage.TransparentColor = System.Drawing.Color.Transparent
        Me.ChkStopImage.Images.SetKeyName(0, "chkStop2.bmp")
        Me.ChkStopImage.Images.SetKeyName(1, "chkStop1.bmp")
        '
        'lblPause
        '
        resources.ApplyResources(Me.lblPause, "lblPause")
        Me.lblPause.Name = "lblPause"
        Me.HelpProvider1.SetShowHelp(Me.lblPause, CType(resources.GetObject("lblPause.ShowHelp"), Boolean))
        '
        'CmdResize
        '
        resources.ApplyResources(Me.CmdResize, "CmdResize")
        Me.TableLayoutPanel1.SetColumnSpan(Me.CmdResize, 2)
        Me.CmdResize.Image = My.Resources.Resources.cmdResizeMin
        Me.CmdResize.Name = "CmdResize"
        Me.HelpProvider1.SetShowHelp(Me.CmdResize, CType(resources.GetObject("CmdResize.ShowHelp"), Boolean))
        Me.CmdResize.UseVisualStyleBackColor = False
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
        Me.chkJogCwImage.Images.SetKeyName(2, "chkJogCwRenzoku.bmp")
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
        Me.chkJogCcwImage.Images.SetKeyName(2, "chkJogCCWRenzoku.bmp")
        '
        'lblJogCcw
        '
        resources.ApplyResources(Me.lblJogCcw, "lblJogCcw")
        Me.lblJogCcw.Name = "lblJogCcw"
        Me.HelpProvider1.SetShowHelp(Me.lblJogCcw, CType(resources.GetObject("lblJogCcw.ShowHelp"), Boolean))
        '
        'ChkJogRenzoku
        '
        resources.ApplyResources(Me.ChkJogRenzoku, "ChkJogRenzoku")
        Me.TableLayoutPanel1.SetColumnSpan(Me.ChkJogRenzoku, 2)
        Me.ChkJogRenzoku.Name = "ChkJogRenzoku"
        Me.HelpProvider1.SetShowHelp(Me.ChkJogRenzoku, CType(resources.GetObject("ChkJogRenzoku.ShowHelp"), Boolean))
        Me.ChkJogRenzoku.UseVisualStyleBackColor = True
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
        'lblMax
        '
        Me.lblMax.BackColor = System.Drawing.Color.White
        Me.lblMax.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMax, "lblMax")
        Me.lblMax.Name = "lblMax"
        Me.HelpProvider1.SetShowHelp(Me.lblMax, CType(resources.GetObject("lblMax.ShowHelp"), Boolean))
        '
        'lblMotor
        '
        Me.lblMotor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMotor, "lblMotor")
        Me.lblMotor.Name = "lblMotor"
        Me.HelpProvider1.SetShowHelp(Me.lblMotor, CType(resources.GetObject("lblMotor.ShowHelp"), Boolean))
        '
        'lblMin
        '
        Me.lblMin.BackColor = System.Drawing.Color.White
        Me.lblMin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMin, "lblMin")
        Me.lblMin.Name = "lblMin"
        Me.HelpProvider1.SetShowHelp(Me.lblMin, CType(resources.GetObject("lblMin.ShowHelp"), Boolean))
        '
        'PicSlider
        '
        resources.ApplyResources(Me.PicSlider, "PicSlider")
        Me.PicSlider.Name = "PicSlider"
        Me.HelpProvider1.SetShowHelp(Me.PicSlider, CType(resources.GetObject("PicSlider.ShowHelp"), Boolean))
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        Me.HelpProvider1.SetShowHelp(Me.Label1, CType(resources.GetObject("Label1.ShowHelp"), Boolean))
        '
        'CmdPrev
        '
        resources.ApplyResources(Me.CmdPrev, "CmdPrev")
        Me.CmdPrev.Name = "CmdPrev"
        Me.HelpProvider1.SetShowHelp(Me.CmdPrev, CType(resources.GetObject("CmdPrev.ShowHelp"), Boolean))
        Me.CmdPrev.UseVisualStyleBackColor = False
        '
        'CmdClose
        '
        resources.ApplyResources(Me.CmdClose, "CmdClose")
        Me.CmdClose.Name = "CmdClose"
        Me.HelpProvider1.SetShowHelp(Me.CmdClose, CType(resources.GetObject("CmdClose.ShowHelp"), Boolean))
        Me.CmdClose.UseVisualStyleBackColor = False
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
        Me.lblSTEP3.BackColor = System.Drawing.SystemColors.Highlight
        resources.ApplyResources(Me.lblSTEP3, "lblSTEP3")
        Me.lblSTEP3.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblSTEP3.Name = "lblSTEP3"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP3, CType(resources.GetObject("lblSTEP3.ShowHelp"), Boolean))
        '
        'lblSTEP3_info
        '
        Me.lblSTEP3_info.BackColor = System.Drawing.SystemColors.Highlight
        resources.ApplyResources(Me.lblSTEP3_info, "lblSTEP3_info")
        Me.lblSTEP3_info.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblSTEP3_info.Name = "lblSTEP3_info"
        Me.HelpProvider1.SetShowHelp(Me.lblSTEP3_info, CType(resources.GetObject("lblSTEP3_info.ShowHelp"), Boolean))
        '
        'CmdOff
        '
        Me.CmdOff.BackColor = System.Drawing.Color.Red
        Me.CmdOff.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.CmdOff, "CmdOff")
        Me.CmdOff.Name = "CmdOff"
        Me.HelpProvider1.SetShowHelp(Me.CmdOff, CType(resources.GetObject("CmdOff.ShowHelp"), Boolean))
        Me.CmdOff.UseVisualStyleBackColor = False
        '
        'CmdOn
        '
        resources.ApplyResources(Me.CmdOn, "CmdOn")
        Me.CmdOn.Name = "CmdOn"
        Me.HelpProvider1.SetShowHelp(Me.CmdOn, CType(resources.GetObject("CmdOn.ShowHelp"), Boolean))
        Me.CmdOn.UseVisualStyleBackColor = False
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
        'dvgSetting
        '
        Me.dvgSetting.AllowUserToAddRows = False
        Me.dvgSetting.AllowUserToDeleteRows = False
        Me.dvgSetting.AllowUserToResizeRows = False
        Me.dvgSetting.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgSetting.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgSetting.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgSetting.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dvgSetting.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dvgSetting, "dvgSetting")
        Me.dvgSetting.MultiSelect = False
        Me.dvgSetting.Name = "dvgSetting"
        Me.dvgSetting.RowTemplate.Height = 20
        Me.dvgSetting.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dvgSetting.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgSetting.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dvgSetting, CType(resources.GetObject("dvgSetting.ShowHelp"), Boolean))
        Me.dvgSetting.StandardTab = True
        '
        'FrmSelretia
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tlpSTEP)
        Me.Controls.Add(Me.CmdPrev)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CmdOff)
        Me.Controls.Add(Me.lblMin)
        Me.Controls.Add(Me.lblMotor)
        Me.Controls.Add(Me.lblMax)
        Me.Controls.Add(Me.lblPosMin)
        Me.Controls.Add(Me.lblPosNow)
        Me.Controls.Add(Me.lblPosMax)
        Me.Controls.Add(Me.CmdOn)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.dvgProtectSetting)
        Me.Controls.Add(Me.dvgSetting)
        Me.Controls.Add(Me.PicSlider)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSelretia"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.tlpSTEP.ResumeLayout(False)
        CType(Me.dvgProtectSetting, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvgSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents dvgSetting As Project1.DataGridViewEx
    Public WithEvents dvgProtectSetting As Project1.DataGridViewEx
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblStepMin As System.Windows.Forms.Label
    Friend WithEvents lblStepMax As System.Windows.Forms.Label
    Friend WithEvents CmdOn As System.Windows.Forms.Button
    Friend WithEvents chkJogCcw As System.Windows.Forms.CheckBox
    Friend WithEvents chkStepMin As System.Windows.Forms.CheckBox
    Friend WithEvents chkStepMax As System.Windows.Forms.CheckBox
    Friend WithEvents chkJogCw As System.Windows.Forms.CheckBox
    Friend WithEvents chkJogCcwImage As System.Windows.Forms.ImageList
    Friend WithEvents chkStepMinImage As System.Windows.Forms.ImageList
    Friend WithEvents chkStepMaxImage As System.Windows.Forms.ImageList
    Friend WithEvents chkJogCwImage As System.Windows.Forms.ImageList
    Friend WithEvents lblPosMax As System.Windows.Forms.Label
    Friend WithEvents lblPosNow As System.Windows.Forms.Label
    Friend WithEvents lblPosMin As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMotor As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Public WithEvents PicSlider As System.Windows.Forms.Panel
    Friend WithEvents CmdOff As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents CmdPrev As System.Windows.Forms.Button
    Public WithEvents CmdClose As System.Windows.Forms.Button
    Friend WithEvents lblZero As System.Windows.Forms.Label
    Friend WithEvents lblPause As System.Windows.Forms.Label
    Friend WithEvents ChkZero As System.Windows.Forms.CheckBox
    Friend WithEvents ChkStop As System.Windows.Forms.CheckBox
    Friend WithEvents ChkStopImage As System.Windows.Forms.ImageList
    Friend WithEvents ChkZeroImage As System.Windows.Forms.ImageList
    Friend WithEvents ChkStepRenzoku As System.Windows.Forms.CheckBox
    Friend WithEvents ChkJogRenzoku As System.Windows.Forms.CheckBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents tlpSTEP As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblSTEP1 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP1_info As System.Windows.Forms.Label
    Friend WithEvents lblSTEP2 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP2_info As System.Windows.Forms.Label
    Friend WithEvents lblSTEP3 As System.Windows.Forms.Label
    Friend WithEvents lblSTEP3_info As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents lblJogCw As System.Windows.Forms.Label
    Friend WithEvents lblJogCcw As System.Windows.Forms.Label
    Friend WithEvents CmdResize As System.Windows.Forms.Button
End Class
End Namespace
