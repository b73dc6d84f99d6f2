Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSpsr
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで生成されたコード "

    'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents CmdSearch As System.Windows.Forms.Button
    Public WithEvents CmdClose As System.Windows.Forms.Button
    Public WithEvents CmdSrvOn As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents lblMotor As System.Windows.Forms.Label
    Friend WithEvents PanelSp As System.Windows.Forms.Panel
    Friend WithEvents ImageDial As System.Windows.Forms.ImageList
    Friend WithEvents PanelFront As System.Windows.Forms.Panel
    Friend WithEvents PictureFront As System.Windows.Forms.PictureBox
    Friend WithEvents PanelBack As System.Windows.Forms.Panel
    Friend WithEvents PictureBack As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    '注:以下のプロシージャは Windows フォーム デザイナで必要です。
    '  修正には Windows フォーム デザイナを使用してください。  
    '  コード エディタでは修正しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSpsr))
        Me.CmdSearch = New System.Windows.Forms.Button()
        Me.CmdClose = New System.Windows.Forms.Button()
        Me.CmdSrvOn = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.lblMotor = New System.Windows.Forms.Label()
        Me.PanelSp = New System.Windows.Forms.Panel()
        Me.ImageDial = New System.Windows.Forms.ImageList(Me.components)
        Me.PanelFront = New System.Windows.Forms.Panel()
        Me.PictureFront = New System.Windows.Forms.PictureBox()
        Me.PanelBack = New System.Windows.Forms.Panel()
        Me.PictureBack = New System.Windows.Forms.PictureBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.PanelFront.SuspendLayout()
        CType(Me.PictureFront, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelBack.SuspendLayout()
        CType(Me.PictureBack, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'CmdSearch
        '
        resources.ApplyResources(Me.CmdSearch, "CmdSearch")
        Me.CmdSearch.Name = "CmdSearch"
        Me.HelpProvider1.SetShowHelp(Me.CmdSearch, CType(resources.GetObject("CmdSearch.ShowHelp"), Boolean))
        Me.CmdSearch.UseVisualStyleBackColor = False
        '
        'CmdClose
        '
        resources.ApplyResources(Me.CmdClose, "CmdClose")
        Me.CmdClose.Name = "CmdClose"
        Me.HelpProvider1.SetShowHelp(Me.CmdClose, CType(resources.GetObject("CmdClose.ShowHelp"), Boolean))
        Me.CmdClose.UseVisualStyleBackColor = False
        '
        'CmdSrvOn
        '
        resources.ApplyResources(Me.CmdSrvOn, "CmdSrvOn")
        Me.CmdSrvOn.Name = "CmdSrvOn"
        Me.HelpProvider1.SetShowHelp(Me.CmdSrvOn, CType(resources.GetObject("CmdSrvOn.ShowHelp"), Boolean))
        Me.CmdSrvOn.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        '
        'Timer2
        '
        '
        'lblMotor
        '
        Me.lblMotor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblMotor, "lblMotor")
        Me.lblMotor.Name = "lblMotor"
        Me.HelpProvider1.SetShowHelp(Me.lblMotor, CType(resources.GetObject("lblMotor.ShowHelp"), Boolean))
        '
        'PanelSp
        '
        Me.PanelSp.BackColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.PanelSp, "PanelSp")
        Me.PanelSp.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelSp.Name = "PanelSp"
        Me.HelpProvider1.SetShowHelp(Me.PanelSp, CType(resources.GetObject("PanelSp.ShowHelp"), Boolean))
        '
        'ImageDial
        '
        Me.ImageDial.ImageStream = CType(resources.GetObject("ImageDial.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageDial.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageDial.Images.SetKeyName(0, "SpsrOff3.bmp")
        Me.ImageDial.Images.SetKeyName(1, "SpsrOn3.bmp")
        '
        'PanelFront
        '
        Me.PanelFront.BackColor = System.Drawing.Color.WhiteSmoke
        resources.ApplyResources(Me.PanelFront, "PanelFront")
        Me.PanelFront.Controls.Add(Me.PictureFront)
        Me.PanelFront.Name = "PanelFront"
        Me.HelpProvider1.SetShowHelp(Me.PanelFront, CType(resources.GetObject("PanelFront.ShowHelp"), Boolean))
        '
        'PictureFront
        '
        resources.ApplyResources(Me.PictureFront, "PictureFront")
        Me.PictureFront.Name = "PictureFront"
        Me.HelpProvider1.SetShowHelp(Me.PictureFront, CType(resources.GetObject("PictureFront.ShowHelp"), Boolean))
        Me.PictureFront.TabStop = False
        '
        'PanelBack
        '
        Me.PanelBack.BackColor = System.Drawing.Color.Gainsboro
        resources.ApplyResources(Me.PanelBack, "PanelBack")
        Me.PanelBack.Controls.Add(Me.PictureBack)
        Me.PanelBack.Name = "PanelBack"
        Me.HelpProvider1.SetShowHelp(Me.PanelBack, CType(resources.GetObject("PanelBack.ShowHelp"), Boolean))
        '
        'PictureBack
        '
        resources.ApplyResources(Me.PictureBack, "PictureBack")
        Me.PictureBack.Name = "PictureBack"
        Me.HelpProvider1.SetShowHelp(Me.PictureBack, CType(resources.GetObject("PictureBack.ShowHelp"), Boolean))
        Me.PictureBack.TabStop = False
        '
        'FrmSpsr
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblMotor)
        Me.Controls.Add(Me.PanelFront)
        Me.Controls.Add(Me.PanelBack)
        Me.Controls.Add(Me.PanelSp)
        Me.Controls.Add(Me.CmdSearch)
        Me.Controls.Add(Me.CmdClose)
        Me.Controls.Add(Me.CmdSrvOn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSpsr"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.TopMost = True
        Me.PanelFront.ResumeLayout(False)
        CType(Me.PictureFront, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelBack.ResumeLayout(False)
        CType(Me.PictureBack, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
End Namespace
