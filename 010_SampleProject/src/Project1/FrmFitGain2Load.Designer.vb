Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFitGain2Load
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGain2Load))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnlFitGain = New System.Windows.Forms.Panel()
        Me.tlpStep2_Main = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep2_Main1 = New System.Windows.Forms.Label()
        Me.lblStep2_Main1_Info = New System.Windows.Forms.Label()
        Me.lblStep2_Main2 = New System.Windows.Forms.Label()
        Me.lblStep2_Main2_Info = New System.Windows.Forms.Label()
        Me.lblStep2_Main3 = New System.Windows.Forms.Label()
        Me.lblStep2_Main3_Info = New System.Windows.Forms.Label()
        Me.tlpFlow = New System.Windows.Forms.TableLayoutPanel()
        Me.PicArrow0 = New System.Windows.Forms.PictureBox()
        Me.lblFlow1 = New System.Windows.Forms.Label()
        Me.PicArrow1 = New System.Windows.Forms.PictureBox()
        Me.lblFlow2 = New System.Windows.Forms.Label()
        Me.PicArrow2 = New System.Windows.Forms.PictureBox()
        Me.lblFlow3 = New System.Windows.Forms.Label()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.tlpFooter = New System.Windows.Forms.TableLayoutPanel()
        Me.BtnStepBack = New System.Windows.Forms.Button()
        Me.lblStepNo = New System.Windows.Forms.Label()
        Me.BtnStepNext = New System.Windows.Forms.Button()
        Me.TimMoniCommand = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.pnlFitGain.SuspendLayout()
        Me.tlpStep2_Main.SuspendLayout()
        Me.tlpFlow.SuspendLayout()
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolTip1
        '
        '
        'pnlFitGain
        '
        resources.ApplyResources(Me.pnlFitGain, "pnlFitGain")
        Me.pnlFitGain.Controls.Add(Me.tlpStep2_Main)
        Me.pnlFitGain.Name = "pnlFitGain"
        Me.HelpProvider1.SetShowHelp(Me.pnlFitGain, CType(resources.GetObject("pnlFitGain.ShowHelp"), Boolean))
        '
        'tlpStep2_Main
        '
        resources.ApplyResources(Me.tlpStep2_Main, "tlpStep2_Main")
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main1, 0, 0)
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main1_Info, 0, 1)
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main2, 0, 2)
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main2_Info, 0, 3)
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main3, 0, 4)
        Me.tlpStep2_Main.Controls.Add(Me.lblStep2_Main3_Info, 0, 5)
        Me.tlpStep2_Main.Name = "tlpStep2_Main"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep2_Main, CType(resources.GetObject("tlpStep2_Main.ShowHelp"), Boolean))
        '
        'lblStep2_Main1
        '
        resources.ApplyResources(Me.lblStep2_Main1, "lblStep2_Main1")
        Me.lblStep2_Main1.Name = "lblStep2_Main1"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main1, CType(resources.GetObject("lblStep2_Main1.ShowHelp"), Boolean))
        '
        'lblStep2_Main1_Info
        '
        resources.ApplyResources(Me.lblStep2_Main1_Info, "lblStep2_Main1_Info")
        Me.lblStep2_Main1_Info.Name = "lblStep2_Main1_Info"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main1_Info, CType(resources.GetObject("lblStep2_Main1_Info.ShowHelp"), Boolean))
        '
        'lblStep2_Main2
        '
        resources.ApplyResources(Me.lblStep2_Main2, "lblStep2_Main2")
        Me.lblStep2_Main2.Name = "lblStep2_Main2"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main2, CType(resources.GetObject("lblStep2_Main2.ShowHelp"), Boolean))
        '
        'lblStep2_Main2_Info
        '
        resources.ApplyResources(Me.lblStep2_Main2_Info, "lblStep2_Main2_Info")
        Me.lblStep2_Main2_Info.Name = "lblStep2_Main2_Info"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main2_Info, CType(resources.GetObject("lblStep2_Main2_Info.ShowHelp"), Boolean))
        '
        'lblStep2_Main3
        '
        resources.ApplyResources(Me.lblStep2_Main3, "lblStep2_Main3")
        Me.lblStep2_Main3.Name = "lblStep2_Main3"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main3, CType(resources.GetObject("lblStep2_Main3.ShowHelp"), Boolean))
        '
        'lblStep2_Main3_Info
        '
        resources.ApplyResources(Me.lblStep2_Main3_Info, "lblStep2_Main3_Info")
        Me.lblStep2_Main3_Info.Name = "lblStep2_Main3_Info"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Main3_Info, CType(resources.GetObject("lblStep2_Main3_Info.ShowHelp"), Boolean))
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
        Me.tlpFlow.Name = "tlpFlow"
        Me.HelpProvider1.SetShowHelp(Me.tlpFlow, CType(resources.GetObject("tlpFlow.ShowHelp"), Boolean))
        '
        'PicArrow0
        '
        resources.ApplyResources(Me.PicArrow0, "PicArrow0")
        Me.PicArrow0.Name = "PicArrow0"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow0, CType(resources.GetObject("PicArrow0.ShowHelp"), Boolean))
        Me.PicArrow0.TabStop = False
        '
        'lblFlow1
        '
        Me.lblFlow1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow1, "lblFlow1")
        Me.lblFlow1.Name = "lblFlow1"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow1, CType(resources.GetObject("lblFlow1.ShowHelp"), Boolean))
        '
        'PicArrow1
        '
        resources.ApplyResources(Me.PicArrow1, "PicArrow1")
        Me.PicArrow1.Image = Global.My.Resources.Resources.StepArrow
        Me.PicArrow1.Name = "PicArrow1"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow1, CType(resources.GetObject("PicArrow1.ShowHelp"), Boolean))
        Me.PicArrow1.TabStop = False
        '
        'lblFlow2
        '
        Me.lblFlow2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow2, "lblFlow2")
        Me.lblFlow2.Name = "lblFlow2"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow2, CType(resources.GetObject("lblFlow2.ShowHelp"), Boolean))
        '
        'PicArrow2
        '
        resources.ApplyResources(Me.PicArrow2, "PicArrow2")
        Me.PicArrow2.Image = Global.My.Resources.Resources.StepArrow
        Me.PicArrow2.Name = "PicArrow2"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow2, CType(resources.GetObject("PicArrow2.ShowHelp"), Boolean))
        Me.PicArrow2.TabStop = False
        '
        'lblFlow3
        '
        Me.lblFlow3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow3, "lblFlow3")
        Me.lblFlow3.Name = "lblFlow3"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow3, CType(resources.GetObject("lblFlow3.ShowHelp"), Boolean))
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.lblStep.Name = "lblStep"
        Me.HelpProvider1.SetShowHelp(Me.lblStep, CType(resources.GetObject("lblStep.ShowHelp"), Boolean))
        '
        'tlpFooter
        '
        resources.ApplyResources(Me.tlpFooter, "tlpFooter")
        Me.tlpFooter.Controls.Add(Me.BtnStepBack, 0, 0)
        Me.tlpFooter.Controls.Add(Me.lblStepNo, 1, 0)
        Me.tlpFooter.Controls.Add(Me.BtnStepNext, 2, 0)
        Me.tlpFooter.Name = "tlpFooter"
        Me.HelpProvider1.SetShowHelp(Me.tlpFooter, CType(resources.GetObject("tlpFooter.ShowHelp"), Boolean))
        '
        'BtnStepBack
        '
        resources.ApplyResources(Me.BtnStepBack, "BtnStepBack")
        Me.BtnStepBack.Name = "BtnStepBack"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepBack, CType(resources.GetObject("BtnStepBack.ShowHelp"), Boolean))
        Me.BtnStepBack.UseVisualStyleBackColor = True
        '
        'lblStepNo
        '
        resources.ApplyResources(Me.lblStepNo, "lblStepNo")
        Me.lblStepNo.Name = "lblStepNo"
        Me.HelpProvider1.SetShowHelp(Me.lblStepNo, CType(resources.GetObject("lblStepNo.ShowHelp"), Boolean))
        '
        'BtnStepNext
        '
        resources.ApplyResources(Me.BtnStepNext, "BtnStepNext")
        Me.BtnStepNext.Name = "BtnStepNext"
        Me.HelpProvider1.SetShowHelp(Me.BtnStepNext, CType(resources.GetObject("BtnStepNext.ShowHelp"), Boolean))
        Me.BtnStepNext.UseVisualStyleBackColor = True
        '
        'TimMoniCommand
        '
        '
        'FrmFitGain2Load
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tlpFlow)
        Me.Controls.Add(Me.lblStep)
        Me.Controls.Add(Me.pnlFitGain)
        Me.Controls.Add(Me.tlpFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmFitGain2Load"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.pnlFitGain.ResumeLayout(False)
        Me.tlpStep2_Main.ResumeLayout(False)
        Me.tlpFlow.ResumeLayout(False)
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Private WithEvents pnlFitGain As System.Windows.Forms.Panel
    Private WithEvents tlpFlow As System.Windows.Forms.TableLayoutPanel
    Private WithEvents lblFlow1 As System.Windows.Forms.Label
    Private WithEvents PicArrow1 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow2 As System.Windows.Forms.Label
    Private WithEvents PicArrow2 As System.Windows.Forms.PictureBox
    Private WithEvents lblFlow3 As System.Windows.Forms.Label
    Private WithEvents lblStep As System.Windows.Forms.Label
    Private WithEvents tlpFooter As System.Windows.Forms.TableLayoutPanel
    Private WithEvents BtnStepBack As System.Windows.Forms.Button
    Private WithEvents lblStepNo As System.Windows.Forms.Label
    Private WithEvents BtnStepNext As System.Windows.Forms.Button
    Private WithEvents tlpStep2_Main As System.Windows.Forms.TableLayoutPanel
    Private WithEvents lblStep2_Main1 As System.Windows.Forms.Label
    Private WithEvents lblStep2_Main1_Info As System.Windows.Forms.Label
    Private WithEvents lblStep2_Main2 As System.Windows.Forms.Label
    Private WithEvents lblStep2_Main2_Info As System.Windows.Forms.Label
    Private WithEvents lblStep2_Main3 As System.Windows.Forms.Label
    Private WithEvents lblStep2_Main3_Info As System.Windows.Forms.Label
    Private WithEvents TimMoniCommand As System.Windows.Forms.Timer
    Private WithEvents PicArrow0 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider

End Class
End Namespace
