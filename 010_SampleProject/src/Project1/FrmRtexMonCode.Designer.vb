Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmRtexMonCode
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmRtexMonCode))
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.dvgInpData = New DataGridViewEx
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CmbSelect = New System.Windows.Forms.ComboBox
        Me.lblCmdSelect = New System.Windows.Forms.Label
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel5
        '
        resources.ApplyResources(Me.TableLayoutPanel5, "TableLayoutPanel5")
        Me.TableLayoutPanel5.Controls.Add(Me.CmdCancel, 2, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.CmdOk, 1, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        '
        'CmdCancel
        '
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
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
        'dvgInpData
        '
        Me.dvgInpData.AllowUserToAddRows = False
        Me.dvgInpData.AllowUserToDeleteRows = False
        Me.dvgInpData.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dvgInpData, "dvgInpData")
        Me.dvgInpData.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dvgInpData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgInpData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgInpData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgInpData.Name = "dvgInpData"
        Me.dvgInpData.ReadOnly = True
        Me.dvgInpData.RowHeadersVisible = False
        Me.dvgInpData.RowTemplate.Height = 21
        Me.dvgInpData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dvgInpData.StandardTab = True
        '
        'CmbSelect
        '
        Me.CmbSelect.FormattingEnabled = True
        resources.ApplyResources(Me.CmbSelect, "CmbSelect")
        Me.CmbSelect.Name = "CmbSelect"
        Me.ToolTip1.SetToolTip(Me.CmbSelect, resources.GetString("CmbSelect.ToolTip"))
        '
        'lblCmdSelect
        '
        resources.ApplyResources(Me.lblCmdSelect, "lblCmdSelect")
        Me.lblCmdSelect.Name = "lblCmdSelect"
        '
        'FrmRtexMonCode
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.lblCmdSelect)
        Me.Controls.Add(Me.CmbSelect)
        Me.Controls.Add(Me.dvgInpData)
        Me.Controls.Add(Me.TableLayoutPanel5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmRtexMonCode"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.dvgInpData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dvgInpData As DataGridViewEx
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CmbSelect As System.Windows.Forms.ComboBox
    Friend WithEvents lblCmdSelect As System.Windows.Forms.Label
End Class
End Namespace
