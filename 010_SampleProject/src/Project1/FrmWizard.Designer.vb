Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmWizard))
        Me.tlpFlow = New System.Windows.Forms.TableLayoutPanel()
        Me.PicArrow0 = New System.Windows.Forms.PictureBox()
        Me.lblFlow1 = New System.Windows.Forms.Label()
        Me.PicArrow1 = New System.Windows.Forms.PictureBox()
        Me.lblFlow2 = New System.Windows.Forms.Label()
        Me.PicArrow2 = New System.Windows.Forms.PictureBox()
        Me.lblFlow3 = New System.Windows.Forms.Label()
        Me.PicArrow3 = New System.Windows.Forms.PictureBox()
        Me.lblFlow4 = New System.Windows.Forms.Label()
        Me.PicArrow4 = New System.Windows.Forms.PictureBox()
        Me.BtnStepBack = New System.Windows.Forms.Button()
        Me.BtnStepNext = New System.Windows.Forms.Button()
        Me.lblStepInfo = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.tlpMain = New System.Windows.Forms.TableLayoutPanel()
        Me.lblMain1 = New System.Windows.Forms.Label()
        Me.lblMain1Info = New System.Windows.Forms.Label()
        Me.lblMain2 = New System.Windows.Forms.Label()
        Me.lblMain2Info = New System.Windows.Forms.Label()
        Me.lblMain3 = New System.Windows.Forms.Label()
        Me.lblMain3Info = New System.Windows.Forms.Label()
        Me.lblStepNo = New System.Windows.Forms.Label()
        Me.tlpFooter = New System.Windows.Forms.TableLayoutPanel()
        Me.TimMonitorCommand = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.tlpFlow.SuspendLayout()
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlMain.SuspendLayout()
        Me.tlpMain.SuspendLayout()
        Me.tlpFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpFlow
        '
        resources.ApplyResources(Me.tlpFlow, "tlpFlow")
        Me.tlpFlow.Controls.Add(Me.PicArrow0, 0, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow1, 1, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow1, 2, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow2, 3, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow2, 4, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow3, 5, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow3, 6, 0)
        Me.tlpFlow.Controls.Add(Me.lblFlow4, 7, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow4, 8, 0)
        Me.tlpFlow.Name = "tlpFlow"
        Me.HelpProvider1.SetShowHelp(Me.tlpFlow, CType(resources.GetObject("tlpFlow.ShowHelp"), Boolean))
        '
        'PicArrow0
        '
        resources.ApplyResources(Me.PicArrow0, "PicArrow0")
        Me.PicArrow0.Image = My.Resources.Resources.StepArrow
        Me.PicArrow0.Name = "PicArrow0"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow0, CType(resources.GetObject("PicArrow0.ShowHelp"), Boolean))
        Me.PicArrow0.TabStop = False
        '
        'lblFlow1
        '
        resources.ApplyResources(Me.lblFlow1, "lblFlow1")
        Me.lblFlow1.Name = "lblFlow1"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow1, CType(resources.GetObject("lblFlow1.ShowHelp"), Boolean))
        '
        'PicArrow1
        '
        resources.ApplyResources(Me.PicArrow1, "PicArrow1")
        Me.PicArrow1.Image = My.Resources.Resources.StepArrow
        Me.PicArrow1.Name = "PicArrow1"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow1, CType(resources.GetObject("PicArrow1.ShowHelp"), Boolean))
        Me.PicArrow1.TabStop = False
        '
        'lblFlow2
        '
        resources.ApplyResources(Me.lblFlow2, "lblFlow2")
        Me.lblFlow2.Name = "lblFlow2"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow2, CType(resources.GetObject("lblFlow2.ShowHelp"), Boolean))
        '
        'PicArrow2
        '
        resources.ApplyResources(Me.PicArrow2, "PicArrow2")
        Me.PicArrow2.Image = My.Resources.Resources.StepArrow
        Me.PicArrow2.Name = "PicArrow2"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow2, CType(resources.GetObject("PicArrow2.ShowHelp"), Boolean))
        Me.PicArrow2.TabStop = False
        '
        'lblFlow3
        '
        resources.ApplyResources(Me.lblFlow3, "lblFlow3")
        Me.lblFlow3.Name = "lblFlow3"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow3, CType(resources.GetObject("lblFlow3.ShowHelp"), Boolean))
        '
        'PicArrow3
        '
        resources.ApplyResources(Me.PicArrow3, "PicArrow3")
        Me.PicArrow3.Image = My.Resources.Resources.StepArrow
        Me.PicArrow3.Name = "PicArrow3"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow3, CType(resources.GetObject("PicArrow3.ShowHelp"), Boolean))
        Me.PicArrow3.TabStop = False
        '
        'lblFlow4
        '
        resources.ApplyResources(Me.lblFlow4, "lblFlow4")
        Me.lblFlow4.Name = "lblFlow4"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow4, CType(resources.GetObject("lblFlow4.ShowHelp"), Boolean))
        '
        'PicArrow4
        '
        resources.ApplyResources(Me.PicArrow4, "PicArrow4")
        Me.PicArrow4.Image = My.Resources.Resources.StepArrow
        Me.PicArrow4.Name = "PicArrow4"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow4, CType(resources.GetObject("PicArrow4.ShowHelp"), Boolean))
        Me.PicArrow4.TabStop = False
        '
        'BtnStepBack
        '
        resources.ApplyResources(Me.BtnStepBack, "BtnStepBack")
        Me.BtnStepBack.Name = "BtnStepBack"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepBack, CType(resources.GetObject("BtnStepBack.ShowHelp"), Boolean))
        Me.BtnStepBack.UseVisualStyleBackColor = True
        '
        'BtnStepNext
        '
        resources.ApplyResources(Me.BtnStepNext, "BtnStepNext")
        Me.BtnStepNext.Name = "BtnStepNext"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepNext, CType(resources.GetObject("BtnStepNext.ShowHelp"), Boolean))
        Me.BtnStepNext.UseVisualStyleBackColor = True
        '
        'lblStepInfo
        '
        resources.ApplyResources(Me.lblStepInfo, "lblStepInfo")
        Me.lblStepInfo.Name = "lblStepInfo"
        Me.HelpProvider1.SetShowHelp(Me.lblStepInfo, CType(resources.GetObject("lblStepInfo.ShowHelp"), Boolean))
        '
        'pnlMain
        '
        resources.ApplyResources(Me.pnlMain, "pnlMain")
        Me.pnlMain.Controls.Add(Me.tlpMain)
        Me.pnlMain.Name = "pnlMain"
        Me.HelpProvider1.SetShowHelp(Me.pnlMain, CType(resources.GetObject("pnlMain.ShowHelp"), Boolean))
        '
        'tlpMain
        '
        resources.ApplyResources(Me.tlpMain, "tlpMain")
        Me.tlpMain.Controls.Add(Me.lblMain1, 0, 0)
        Me.tlpMain.Controls.Add(Me.lblMain1Info, 0, 1)
        Me.tlpMain.Controls.Add(Me.lblMain2, 0, 2)
        Me.tlpMain.Controls.Add(Me.lblMain2Info, 0, 3)
        Me.tlpMain.Controls.Add(Me.lblMain3, 0, 4)
        Me.tlpMain.Controls.Add(Me.lblMain3Info, 0, 5)
        Me.tlpMain.Name = "tlpMain"
        Me.HelpProvider1.SetShowHelp(Me.tlpMain, CType(resources.GetObject("tlpMain.ShowHelp"), Boolean))
        '
        'lblMain1
        '
        resources.ApplyResources(Me.lblMain1, "lblMain1")
        Me.lblMain1.Name = "lblMain1"
        Me.HelpProvider1.SetShowHelp(Me.lblMain1, CType(resources.GetObject("lblMain1.ShowHelp"), Boolean))
        '
        'lblMain1Info
        '
        resources.ApplyResources(Me.lblMain1Info, "lblMain1Info")
        Me.lblMain1Info.Name = "lblMain1Info"
        Me.HelpProvider1.SetShowHelp(Me.lblMain1Info, CType(resources.GetObject("lblMain1Info.ShowHelp"), Boolean))
        '
        'lblMain2
        '
        resources.ApplyResources(Me.lblMain2, "lblMain2")
        Me.lblMain2.Name = "lblMain2"
        Me.HelpProvider1.SetShowHelp(Me.lblMain2, CType(resources.GetObject("lblMain2.ShowHelp"), Boolean))
        '
        'lblMain2Info
        '
        resources.ApplyResources(Me.lblMain2Info, "lblMain2Info")
        Me.lblMain2Info.Name = "lblMain2Info"
        Me.HelpProvider1.SetShowHelp(Me.lblMain2Info, CType(resources.GetObject("lblMain2Info.ShowHelp"), Boolean))
        '
        'lblMain3
        '
        resources.ApplyResources(Me.lblMain3, "lblMain3")
        Me.lblMain3.Name = "lblMain3"
        Me.HelpProvider1.SetShowHelp(Me.lblMain3, CType(resources.GetObject("lblMain3.ShowHelp"), Boolean))
        '
        'lblMain3Info
        '
        resources.ApplyResources(Me.lblMain3Info, "lblMain3Info")
        Me.lblMain3Info.Name = "lblMain3Info"
        Me.HelpProvider1.SetShowHelp(Me.lblMain3Info, CType(resources.GetObject("lblMain3Info.ShowHelp"), Boolean))
        '
        'lblStepNo
        '
        resources.ApplyResources(Me.lblStepNo, "lblStepNo")
        Me.lblStepNo.Name = "lblStepNo"
        Me.HelpProvider1.SetShowHelp(Me.lblStepNo, CType(resources.GetObject("lblStepNo.ShowHelp"), Boolean))
        '
        'tlpFooter
        '
        resources.ApplyResources(Me.tlpFooter, "tlpFooter")
        Me.tlpFooter.Controls.Add(Me.lblStepNo, 1, 0)
        Me.tlpFooter.Controls.Add(Me.BtnStepBack, 0, 0)
        Me.tlpFooter.Controls.Add(Me.BtnStepNext, 2, 0)
        Me.tlpFooter.Name = "tlpFooter"
        Me.HelpProvider1.SetShowHelp(Me.tlpFooter, CType(resources.GetObject("tlpFooter.ShowHelp"), Boolean))
        '
        'TimMonitorCommand
        '
        '
        'FrmWizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.lblStepInfo)
        Me.Controls.Add(Me.tlpFlow)
        Me.Controls.Add(Me.tlpFooter)
        Me.MinimizeBox = False
        Me.Name = "FrmWizard"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.tlpFlow.ResumeLayout(False)
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlMain.ResumeLayout(False)
        Me.tlpMain.ResumeLayout(False)
        Me.tlpFooter.ResumeLayout(False)
        Me.tlpFooter.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpFlow As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PicArrow0 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow1 As System.Windows.Forms.Label
    Friend WithEvents PicArrow1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow2 As System.Windows.Forms.Label
    Friend WithEvents PicArrow2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow3 As System.Windows.Forms.Label
    Friend WithEvents PicArrow3 As System.Windows.Forms.PictureBox
    Friend WithEvents lblFlow4 As System.Windows.Forms.Label
    Friend WithEvents PicArrow4 As System.Windows.Forms.PictureBox
    Friend WithEvents BtnStepBack As System.Windows.Forms.Button
    Friend WithEvents BtnStepNext As System.Windows.Forms.Button
    Friend WithEvents lblStepInfo As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TimMonitorCommand As System.Windows.Forms.Timer
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblStepNo As System.Windows.Forms.Label
    Friend WithEvents tlpFooter As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMain1 As System.Windows.Forms.Label
    Friend WithEvents tlpMain As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblMain1Info As System.Windows.Forms.Label
    Friend WithEvents lblMain2 As System.Windows.Forms.Label
    Friend WithEvents lblMain2Info As System.Windows.Forms.Label
    Friend WithEvents lblMain3 As System.Windows.Forms.Label
    Friend WithEvents lblMain3Info As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
End Class
End Namespace
