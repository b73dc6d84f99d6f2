Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFitGainSelect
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGainSelect))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.CmdOK = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.nudStep1_Level = New System.Windows.Forms.NumericUpDown()
        Me.lblStep1_Level = New System.Windows.Forms.Label()
        Me.cobStep1_Mode = New System.Windows.Forms.ComboBox()
        Me.lblStep1_Mode = New System.Windows.Forms.Label()
        Me.cobStep1_Rigidity = New System.Windows.Forms.ComboBox()
        Me.lblStep1_Rigidity = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.nudStep1_Level, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.CmdOK, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.CmdCancel, 1, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'CmdOK
        '
        resources.ApplyResources(Me.CmdOK, "CmdOK")
        Me.CmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.CmdOK.Name = "CmdOK"
        Me.ToolTip1.SetToolTip(Me.CmdOK, resources.GetString("CmdOK.ToolTip"))
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        '
        'nudStep1_Level
        '
        resources.ApplyResources(Me.nudStep1_Level, "nudStep1_Level")
        Me.nudStep1_Level.Name = "nudStep1_Level"
        Me.ToolTip1.SetToolTip(Me.nudStep1_Level, resources.GetString("nudStep1_Level.ToolTip"))
        '
        'lblStep1_Level
        '
        resources.ApplyResources(Me.lblStep1_Level, "lblStep1_Level")
        Me.lblStep1_Level.Name = "lblStep1_Level"
        '
        'cobStep1_Mode
        '
        Me.cobStep1_Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep1_Mode.FormattingEnabled = True
        resources.ApplyResources(Me.cobStep1_Mode, "cobStep1_Mode")
        Me.cobStep1_Mode.Name = "cobStep1_Mode"
        '
        'lblStep1_Mode
        '
        resources.ApplyResources(Me.lblStep1_Mode, "lblStep1_Mode")
        Me.lblStep1_Mode.Name = "lblStep1_Mode"
        '
        'cobStep1_Rigidity
        '
        Me.cobStep1_Rigidity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep1_Rigidity.FormattingEnabled = True
        resources.ApplyResources(Me.cobStep1_Rigidity, "cobStep1_Rigidity")
        Me.cobStep1_Rigidity.Name = "cobStep1_Rigidity"
        '
        'lblStep1_Rigidity
        '
        resources.ApplyResources(Me.lblStep1_Rigidity, "lblStep1_Rigidity")
        Me.lblStep1_Rigidity.Name = "lblStep1_Rigidity"
        '
        'FrmFitGainSelect
        '
        Me.AcceptButton = Me.CmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cobStep1_Mode)
        Me.Controls.Add(Me.lblStep1_Mode)
        Me.Controls.Add(Me.cobStep1_Rigidity)
        Me.Controls.Add(Me.lblStep1_Rigidity)
        Me.Controls.Add(Me.nudStep1_Level)
        Me.Controls.Add(Me.lblStep1_Level)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFitGainSelect"
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.nudStep1_Level, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents CmdOK As Button
    Friend WithEvents CmdCancel As Button
    Friend WithEvents nudStep1_Level As NumericUpDown
    Private WithEvents lblStep1_Level As Label
    Friend WithEvents cobStep1_Mode As ComboBox
    Private WithEvents lblStep1_Mode As Label
    Friend WithEvents cobStep1_Rigidity As ComboBox
    Private WithEvents lblStep1_Rigidity As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
End Namespace
