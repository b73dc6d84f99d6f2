Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFrqLod
#Region "Windows フォーム デザイナで必要です。"
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ChkReference As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLoadMode_2 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLoadMode_3 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLoadMode_1 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkLoadMode_0 As System.Windows.Forms.CheckBox
    Public WithEvents FraMeasure As System.Windows.Forms.GroupBox
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents _ChkRefLoadMode_2 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkRefLoadMode_0 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkRefLoadMode_1 As System.Windows.Forms.CheckBox
    Public WithEvents _ChkRefLoadMode_3 As System.Windows.Forms.CheckBox
    Public WithEvents FraReference As System.Windows.Forms.GroupBox
    'メモ:以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFrqLod))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChkReference = New System.Windows.Forms.CheckBox()
        Me.FraMeasure = New System.Windows.Forms.GroupBox()
        Me._ChkLoadMode_2 = New System.Windows.Forms.CheckBox()
        Me._ChkLoadMode_3 = New System.Windows.Forms.CheckBox()
        Me._ChkLoadMode_1 = New System.Windows.Forms.CheckBox()
        Me._ChkLoadMode_0 = New System.Windows.Forms.CheckBox()
        Me.CmdOk = New System.Windows.Forms.Button()
        Me.CmdCancel = New System.Windows.Forms.Button()
        Me.FraReference = New System.Windows.Forms.GroupBox()
        Me._ChkRefLoadMode_2 = New System.Windows.Forms.CheckBox()
        Me._ChkRefLoadMode_0 = New System.Windows.Forms.CheckBox()
        Me._ChkRefLoadMode_1 = New System.Windows.Forms.CheckBox()
        Me._ChkRefLoadMode_3 = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FraMeasure.SuspendLayout()
        Me.FraReference.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChkReference
        '
        resources.ApplyResources(Me.ChkReference, "ChkReference")
        Me.ChkReference.Name = "ChkReference"
        Me.ToolTip1.SetToolTip(Me.ChkReference, resources.GetString("ChkReference.ToolTip"))
        Me.ChkReference.UseVisualStyleBackColor = False
        '
        'FraMeasure
        '
        Me.FraMeasure.Controls.Add(Me._ChkLoadMode_2)
        Me.FraMeasure.Controls.Add(Me._ChkLoadMode_3)
        Me.FraMeasure.Controls.Add(Me._ChkLoadMode_1)
        Me.FraMeasure.Controls.Add(Me._ChkLoadMode_0)
        resources.ApplyResources(Me.FraMeasure, "FraMeasure")
        Me.FraMeasure.Name = "FraMeasure"
        Me.FraMeasure.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FraMeasure, resources.GetString("FraMeasure.ToolTip"))
        '
        '_ChkLoadMode_2
        '
        resources.ApplyResources(Me._ChkLoadMode_2, "_ChkLoadMode_2")
        Me._ChkLoadMode_2.Name = "_ChkLoadMode_2"
        Me.ToolTip1.SetToolTip(Me._ChkLoadMode_2, resources.GetString("_ChkLoadMode_2.ToolTip"))
        Me._ChkLoadMode_2.UseVisualStyleBackColor = False
        '
        '_ChkLoadMode_3
        '
        resources.ApplyResources(Me._ChkLoadMode_3, "_ChkLoadMode_3")
        Me._ChkLoadMode_3.Name = "_ChkLoadMode_3"
        Me.ToolTip1.SetToolTip(Me._ChkLoadMode_3, resources.GetString("_ChkLoadMode_3.ToolTip"))
        Me._ChkLoadMode_3.UseVisualStyleBackColor = False
        '
        '_ChkLoadMode_1
        '
        resources.ApplyResources(Me._ChkLoadMode_1, "_ChkLoadMode_1")
        Me._ChkLoadMode_1.Name = "_ChkLoadMode_1"
        Me.ToolTip1.SetToolTip(Me._ChkLoadMode_1, resources.GetString("_ChkLoadMode_1.ToolTip"))
        Me._ChkLoadMode_1.UseVisualStyleBackColor = False
        '
        '_ChkLoadMode_0
        '
        resources.ApplyResources(Me._ChkLoadMode_0, "_ChkLoadMode_0")
        Me._ChkLoadMode_0.Name = "_ChkLoadMode_0"
        Me.ToolTip1.SetToolTip(Me._ChkLoadMode_0, resources.GetString("_ChkLoadMode_0.ToolTip"))
        Me._ChkLoadMode_0.UseVisualStyleBackColor = False
        '
        'CmdOk
        '
        resources.ApplyResources(Me.CmdOk, "CmdOk")
        Me.CmdOk.Name = "CmdOk"
        Me.ToolTip1.SetToolTip(Me.CmdOk, resources.GetString("CmdOk.ToolTip"))
        Me.CmdOk.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
        Me.CmdCancel.Name = "CmdCancel"
        Me.ToolTip1.SetToolTip(Me.CmdCancel, resources.GetString("CmdCancel.ToolTip"))
        Me.CmdCancel.UseVisualStyleBackColor = False
        '
        'FraReference
        '
        Me.FraReference.Controls.Add(Me._ChkRefLoadMode_2)
        Me.FraReference.Controls.Add(Me._ChkRefLoadMode_0)
        Me.FraReference.Controls.Add(Me._ChkRefLoadMode_1)
        Me.FraReference.Controls.Add(Me._ChkRefLoadMode_3)
        resources.ApplyResources(Me.FraReference, "FraReference")
        Me.FraReference.Name = "FraReference"
        Me.FraReference.TabStop = False
        Me.ToolTip1.SetToolTip(Me.FraReference, resources.GetString("FraReference.ToolTip"))
        '
        '_ChkRefLoadMode_2
        '
        resources.ApplyResources(Me._ChkRefLoadMode_2, "_ChkRefLoadMode_2")
        Me._ChkRefLoadMode_2.Name = "_ChkRefLoadMode_2"
        Me.ToolTip1.SetToolTip(Me._ChkRefLoadMode_2, resources.GetString("_ChkRefLoadMode_2.ToolTip"))
        Me._ChkRefLoadMode_2.UseVisualStyleBackColor = False
        '
        '_ChkRefLoadMode_0
        '
        resources.ApplyResources(Me._ChkRefLoadMode_0, "_ChkRefLoadMode_0")
        Me._ChkRefLoadMode_0.Name = "_ChkRefLoadMode_0"
        Me.ToolTip1.SetToolTip(Me._ChkRefLoadMode_0, resources.GetString("_ChkRefLoadMode_0.ToolTip"))
        Me._ChkRefLoadMode_0.UseVisualStyleBackColor = False
        '
        '_ChkRefLoadMode_1
        '
        resources.ApplyResources(Me._ChkRefLoadMode_1, "_ChkRefLoadMode_1")
        Me._ChkRefLoadMode_1.Name = "_ChkRefLoadMode_1"
        Me.ToolTip1.SetToolTip(Me._ChkRefLoadMode_1, resources.GetString("_ChkRefLoadMode_1.ToolTip"))
        Me._ChkRefLoadMode_1.UseVisualStyleBackColor = False
        '
        '_ChkRefLoadMode_3
        '
        resources.ApplyResources(Me._ChkRefLoadMode_3, "_ChkRefLoadMode_3")
        Me._ChkRefLoadMode_3.Name = "_ChkRefLoadMode_3"
        Me.ToolTip1.SetToolTip(Me._ChkRefLoadMode_3, resources.GetString("_ChkRefLoadMode_3.ToolTip"))
        Me._ChkRefLoadMode_3.UseVisualStyleBackColor = False
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'FrmFrqLod
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChkReference)
        Me.Controls.Add(Me.FraMeasure)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.FraReference)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmFrqLod"
        Me.FraMeasure.ResumeLayout(False)
        Me.FraMeasure.PerformLayout()
        Me.FraReference.ResumeLayout(False)
        Me.FraReference.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label1 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
