Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAxis
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
        OptAxis(0) = _OptAxis_0
        OptAxis(1) = _OptAxis_1
        OptAxis(2) = _OptAxis_2
        OptAxis(3) = _OptAxis_3
        OptAxis(4) = _OptAxis_4
        OptAxis(5) = _OptAxis_5
        OptAxis(6) = _OptAxis_6
        OptAxis(7) = _OptAxis_7
        OptAxis(8) = _OptAxis_8
        OptAxis(9) = _OptAxis_9
        OptAxis(10) = _OptAxis_10
        OptAxis(11) = _OptAxis_11
        OptAxis(12) = _OptAxis_12
        OptAxis(13) = _OptAxis_13
        OptAxis(14) = _OptAxis_14
        OptAxis(15) = _OptAxis_15
        OptAxis(16) = _OptAxis_16
        OptAxis(17) = _OptAxis_17
        OptAxis(18) = _OptAxis_18
        OptAxis(19) = _OptAxis_19
        OptAxis(20) = _OptAxis_20
        OptAxis(21) = _OptAxis_21
        OptAxis(22) = _OptAxis_22
        OptAxis(23) = _OptAxis_23
        OptAxis(24) = _OptAxis_24
        OptAxis(25) = _OptAxis_25
        OptAxis(26) = _OptAxis_26
        OptAxis(27) = _OptAxis_27
        OptAxis(28) = _OptAxis_28
        OptAxis(29) = _OptAxis_29
        OptAxis(30) = _OptAxis_30
        OptAxis(31) = _OptAxis_31
        Me.Font = AppFonts.MiddleFont(False)
    End Sub
    'Form は dispose をオーバーライドしてコンポーネント一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    '注意: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。
    'コード エディタを使って変更しないでください。
    Public WithEvents _OptAxis_15 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_14 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_13 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_12 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_11 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_10 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_9 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_8 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_7 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_6 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_5 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_4 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_3 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_2 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_1 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_0 As System.Windows.Forms.RadioButton
    Public WithEvents CmdReScan As System.Windows.Forms.Button
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents CmdCancel As System.Windows.Forms.Button
    Public WithEvents CmdOk As System.Windows.Forms.Button
    Public WithEvents _Label1_2 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAxis))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._OptAxis_15 = New System.Windows.Forms.RadioButton
        Me._OptAxis_14 = New System.Windows.Forms.RadioButton
        Me._OptAxis_13 = New System.Windows.Forms.RadioButton
        Me._OptAxis_12 = New System.Windows.Forms.RadioButton
        Me._OptAxis_11 = New System.Windows.Forms.RadioButton
        Me._OptAxis_10 = New System.Windows.Forms.RadioButton
        Me._OptAxis_9 = New System.Windows.Forms.RadioButton
        Me._OptAxis_8 = New System.Windows.Forms.RadioButton
        Me._OptAxis_7 = New System.Windows.Forms.RadioButton
        Me._OptAxis_6 = New System.Windows.Forms.RadioButton
        Me._OptAxis_5 = New System.Windows.Forms.RadioButton
        Me._OptAxis_4 = New System.Windows.Forms.RadioButton
        Me._OptAxis_3 = New System.Windows.Forms.RadioButton
        Me._OptAxis_2 = New System.Windows.Forms.RadioButton
        Me._OptAxis_1 = New System.Windows.Forms.RadioButton
        Me._OptAxis_0 = New System.Windows.Forms.RadioButton
        Me.CmdReScan = New System.Windows.Forms.Button
        Me.CmdCancel = New System.Windows.Forms.Button
        Me.CmdOk = New System.Windows.Forms.Button
        Me.CmdScanCancel = New System.Windows.Forms.Button
        Me._OptAxis_30 = New System.Windows.Forms.RadioButton
        Me._OptAxis_29 = New System.Windows.Forms.RadioButton
        Me._OptAxis_28 = New System.Windows.Forms.RadioButton
        Me._OptAxis_27 = New System.Windows.Forms.RadioButton
        Me._OptAxis_26 = New System.Windows.Forms.RadioButton
        Me._OptAxis_25 = New System.Windows.Forms.RadioButton
        Me._OptAxis_24 = New System.Windows.Forms.RadioButton
        Me._OptAxis_23 = New System.Windows.Forms.RadioButton
        Me._OptAxis_22 = New System.Windows.Forms.RadioButton
        Me._OptAxis_21 = New System.Windows.Forms.RadioButton
        Me._OptAxis_20 = New System.Windows.Forms.RadioButton
        Me._OptAxis_19 = New System.Windows.Forms.RadioButton
        Me._OptAxis_18 = New System.Windows.Forms.RadioButton
        Me._OptAxis_17 = New System.Windows.Forms.RadioButton
        Me._OptAxis_16 = New System.Windows.Forms.RadioButton
        Me._OptAxis_31 = New System.Windows.Forms.RadioButton
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label1_2 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        '_OptAxis_15
        '
        resources.ApplyResources(Me._OptAxis_15, "_OptAxis_15")
        Me._OptAxis_15.Name = "_OptAxis_15"
        Me._OptAxis_15.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_15, resources.GetString("_OptAxis_15.ToolTip"))
        Me._OptAxis_15.UseVisualStyleBackColor = False
        '
        '_OptAxis_14
        '
        resources.ApplyResources(Me._OptAxis_14, "_OptAxis_14")
        Me._OptAxis_14.Name = "_OptAxis_14"
        Me._OptAxis_14.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_14, resources.GetString("_OptAxis_14.ToolTip"))
        Me._OptAxis_14.UseVisualStyleBackColor = False
        '
        '_OptAxis_13
        '
        resources.ApplyResources(Me._OptAxis_13, "_OptAxis_13")
        Me._OptAxis_13.Name = "_OptAxis_13"
        Me._OptAxis_13.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_13, resources.GetString("_OptAxis_13.ToolTip"))
        Me._OptAxis_13.UseVisualStyleBackColor = False
        '
        '_OptAxis_12
        '
        resources.ApplyResources(Me._OptAxis_12, "_OptAxis_12")
        Me._OptAxis_12.Name = "_OptAxis_12"
        Me._OptAxis_12.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_12, resources.GetString("_OptAxis_12.ToolTip"))
        Me._OptAxis_12.UseVisualStyleBackColor = False
        '
        '_OptAxis_11
        '
        resources.ApplyResources(Me._OptAxis_11, "_OptAxis_11")
        Me._OptAxis_11.Name = "_OptAxis_11"
        Me._OptAxis_11.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_11, resources.GetString("_OptAxis_11.ToolTip"))
        Me._OptAxis_11.UseVisualStyleBackColor = False
        '
        '_OptAxis_10
        '
        resources.ApplyResources(Me._OptAxis_10, "_OptAxis_10")
        Me._OptAxis_10.Name = "_OptAxis_10"
        Me._OptAxis_10.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_10, resources.GetString("_OptAxis_10.ToolTip"))
        Me._OptAxis_10.UseVisualStyleBackColor = False
        '
        '_OptAxis_9
        '
        resources.ApplyResources(Me._OptAxis_9, "_OptAxis_9")
        Me._OptAxis_9.Name = "_OptAxis_9"
        Me._OptAxis_9.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_9, resources.GetString("_OptAxis_9.ToolTip"))
        Me._OptAxis_9.UseVisualStyleBackColor = False
        '
        '_OptAxis_8
        '
        resources.ApplyResources(Me._OptAxis_8, "_OptAxis_8")
        Me._OptAxis_8.Name = "_OptAxis_8"
        Me._OptAxis_8.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_8, resources.GetString("_OptAxis_8.ToolTip"))
        Me._OptAxis_8.UseVisualStyleBackColor = False
        '
        '_OptAxis_7
        '
        resources.ApplyResources(Me._OptAxis_7, "_OptAxis_7")
        Me._OptAxis_7.Name = "_OptAxis_7"
        Me._OptAxis_7.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_7, resources.GetString("_OptAxis_7.ToolTip"))
        Me._OptAxis_7.UseVisualStyleBackColor = False
        '
        '_OptAxis_6
        '
        resources.ApplyResources(Me._OptAxis_6, "_OptAxis_6")
        Me._OptAxis_6.Name = "_OptAxis_6"
        Me._OptAxis_6.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_6, resources.GetString("_OptAxis_6.ToolTip"))
        Me._OptAxis_6.UseVisualStyleBackColor = False
        '
        '_OptAxis_5
        '
        resources.ApplyResources(Me._OptAxis_5, "_OptAxis_5")
        Me._OptAxis_5.Name = "_OptAxis_5"
        Me._OptAxis_5.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_5, resources.GetString("_OptAxis_5.ToolTip"))
        Me._OptAxis_5.UseVisualStyleBackColor = False
        '
        '_OptAxis_4
        '
        resources.ApplyResources(Me._OptAxis_4, "_OptAxis_4")
        Me._OptAxis_4.Name = "_OptAxis_4"
        Me._OptAxis_4.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_4, resources.GetString("_OptAxis_4.ToolTip"))
        Me._OptAxis_4.UseVisualStyleBackColor = False
        '
        '_OptAxis_3
        '
        resources.ApplyResources(Me._OptAxis_3, "_OptAxis_3")
        Me._OptAxis_3.Name = "_OptAxis_3"
        Me._OptAxis_3.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_3, resources.GetString("_OptAxis_3.ToolTip"))
        Me._OptAxis_3.UseVisualStyleBackColor = False
        '
        '_OptAxis_2
        '
        resources.ApplyResources(Me._OptAxis_2, "_OptAxis_2")
        Me._OptAxis_2.Name = "_OptAxis_2"
        Me._OptAxis_2.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_2, resources.GetString("_OptAxis_2.ToolTip"))
        Me._OptAxis_2.UseVisualStyleBackColor = False
        '
        '_OptAxis_1
        '
        resources.ApplyResources(Me._OptAxis_1, "_OptAxis_1")
        Me._OptAxis_1.Name = "_OptAxis_1"
        Me._OptAxis_1.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_1, resources.GetString("_OptAxis_1.ToolTip"))
        Me._OptAxis_1.UseVisualStyleBackColor = False
        '
        '_OptAxis_0
        '
        resources.ApplyResources(Me._OptAxis_0, "_OptAxis_0")
        Me._OptAxis_0.Name = "_OptAxis_0"
        Me._OptAxis_0.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_0, resources.GetString("_OptAxis_0.ToolTip"))
        Me._OptAxis_0.UseVisualStyleBackColor = False
        '
        'CmdReScan
        '
        resources.ApplyResources(Me.CmdReScan, "CmdReScan")
        Me.CmdReScan.Name = "CmdReScan"
        Me.ToolTip1.SetToolTip(Me.CmdReScan, resources.GetString("CmdReScan.ToolTip"))
        Me.CmdReScan.UseVisualStyleBackColor = False
        '
        'CmdCancel
        '
        Me.CmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        resources.ApplyResources(Me.CmdCancel, "CmdCancel")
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
        'CmdScanCancel
        '
        resources.ApplyResources(Me.CmdScanCancel, "CmdScanCancel")
        Me.CmdScanCancel.Name = "CmdScanCancel"
        Me.ToolTip1.SetToolTip(Me.CmdScanCancel, resources.GetString("CmdScanCancel.ToolTip"))
        Me.CmdScanCancel.UseVisualStyleBackColor = False
        '
        '_OptAxis_30
        '
        resources.ApplyResources(Me._OptAxis_30, "_OptAxis_30")
        Me._OptAxis_30.Name = "_OptAxis_30"
        Me._OptAxis_30.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_30, resources.GetString("_OptAxis_30.ToolTip"))
        Me._OptAxis_30.UseVisualStyleBackColor = False
        '
        '_OptAxis_29
        '
        resources.ApplyResources(Me._OptAxis_29, "_OptAxis_29")
        Me._OptAxis_29.Name = "_OptAxis_29"
        Me._OptAxis_29.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_29, resources.GetString("_OptAxis_29.ToolTip"))
        Me._OptAxis_29.UseVisualStyleBackColor = False
        '
        '_OptAxis_28
        '
        resources.ApplyResources(Me._OptAxis_28, "_OptAxis_28")
        Me._OptAxis_28.Name = "_OptAxis_28"
        Me._OptAxis_28.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_28, resources.GetString("_OptAxis_28.ToolTip"))
        Me._OptAxis_28.UseVisualStyleBackColor = False
        '
        '_OptAxis_27
        '
        resources.ApplyResources(Me._OptAxis_27, "_OptAxis_27")
        Me._OptAxis_27.Name = "_OptAxis_27"
        Me._OptAxis_27.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_27, resources.GetString("_OptAxis_27.ToolTip"))
        Me._OptAxis_27.UseVisualStyleBackColor = False
        '
        '_OptAxis_26
        '
        resources.ApplyResources(Me._OptAxis_26, "_OptAxis_26")
        Me._OptAxis_26.Name = "_OptAxis_26"
        Me._OptAxis_26.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_26, resources.GetString("_OptAxis_26.ToolTip"))
        Me._OptAxis_26.UseVisualStyleBackColor = False
        '
        '_OptAxis_25
        '
        resources.ApplyResources(Me._OptAxis_25, "_OptAxis_25")
        Me._OptAxis_25.Name = "_OptAxis_25"
        Me._OptAxis_25.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_25, resources.GetString("_OptAxis_25.ToolTip"))
        Me._OptAxis_25.UseVisualStyleBackColor = False
        '
        '_OptAxis_24
        '
        resources.ApplyResources(Me._OptAxis_24, "_OptAxis_24")
        Me._OptAxis_24.Name = "_OptAxis_24"
        Me._OptAxis_24.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_24, resources.GetString("_OptAxis_24.ToolTip"))
        Me._OptAxis_24.UseVisualStyleBackColor = False
        '
        '_OptAxis_23
        '
        resources.ApplyResources(Me._OptAxis_23, "_OptAxis_23")
        Me._OptAxis_23.Name = "_OptAxis_23"
        Me._OptAxis_23.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_23, resources.GetString("_OptAxis_23.ToolTip"))
        Me._OptAxis_23.UseVisualStyleBackColor = False
        '
        '_OptAxis_22
        '
        resources.ApplyResources(Me._OptAxis_22, "_OptAxis_22")
        Me._OptAxis_22.Name = "_OptAxis_22"
        Me._OptAxis_22.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_22, resources.GetString("_OptAxis_22.ToolTip"))
        Me._OptAxis_22.UseVisualStyleBackColor = False
        '
        '_OptAxis_21
        '
        resources.ApplyResources(Me._OptAxis_21, "_OptAxis_21")
        Me._OptAxis_21.Name = "_OptAxis_21"
        Me._OptAxis_21.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_21, resources.GetString("_OptAxis_21.ToolTip"))
        Me._OptAxis_21.UseVisualStyleBackColor = False
        '
        '_OptAxis_20
        '
        resources.ApplyResources(Me._OptAxis_20, "_OptAxis_20")
        Me._OptAxis_20.Name = "_OptAxis_20"
        Me._OptAxis_20.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_20, resources.GetString("_OptAxis_20.ToolTip"))
        Me._OptAxis_20.UseVisualStyleBackColor = False
        '
        '_OptAxis_19
        '
        resources.ApplyResources(Me._OptAxis_19, "_OptAxis_19")
        Me._OptAxis_19.Name = "_OptAxis_19"
        Me._OptAxis_19.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_19, resources.GetString("_OptAxis_19.ToolTip"))
        Me._OptAxis_19.UseVisualStyleBackColor = False
        '
        '_OptAxis_18
        '
        resources.ApplyResources(Me._OptAxis_18, "_OptAxis_18")
        Me._OptAxis_18.Name = "_OptAxis_18"
        Me._OptAxis_18.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_18, resources.GetString("_OptAxis_18.ToolTip"))
        Me._OptAxis_18.UseVisualStyleBackColor = False
        '
        '_OptAxis_17
        '
        resources.ApplyResources(Me._OptAxis_17, "_OptAxis_17")
        Me._OptAxis_17.Name = "_OptAxis_17"
        Me._OptAxis_17.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_17, resources.GetString("_OptAxis_17.ToolTip"))
        Me._OptAxis_17.UseVisualStyleBackColor = False
        '
        '_OptAxis_16
        '
        resources.ApplyResources(Me._OptAxis_16, "_OptAxis_16")
        Me._OptAxis_16.Name = "_OptAxis_16"
        Me._OptAxis_16.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_16, resources.GetString("_OptAxis_16.ToolTip"))
        Me._OptAxis_16.UseVisualStyleBackColor = False
        '
        '_OptAxis_31
        '
        resources.ApplyResources(Me._OptAxis_31, "_OptAxis_31")
        Me._OptAxis_31.Name = "_OptAxis_31"
        Me._OptAxis_31.TabStop = True
        Me.ToolTip1.SetToolTip(Me._OptAxis_31, resources.GetString("_OptAxis_31.ToolTip"))
        Me._OptAxis_31.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me._OptAxis_31)
        Me.Frame1.Controls.Add(Me._OptAxis_30)
        Me.Frame1.Controls.Add(Me._OptAxis_29)
        Me.Frame1.Controls.Add(Me._OptAxis_28)
        Me.Frame1.Controls.Add(Me._OptAxis_27)
        Me.Frame1.Controls.Add(Me._OptAxis_26)
        Me.Frame1.Controls.Add(Me._OptAxis_25)
        Me.Frame1.Controls.Add(Me._OptAxis_24)
        Me.Frame1.Controls.Add(Me._OptAxis_23)
        Me.Frame1.Controls.Add(Me._OptAxis_22)
        Me.Frame1.Controls.Add(Me._OptAxis_21)
        Me.Frame1.Controls.Add(Me._OptAxis_20)
        Me.Frame1.Controls.Add(Me._OptAxis_19)
        Me.Frame1.Controls.Add(Me._OptAxis_18)
        Me.Frame1.Controls.Add(Me._OptAxis_17)
        Me.Frame1.Controls.Add(Me._OptAxis_16)
        Me.Frame1.Controls.Add(Me.CmdScanCancel)
        Me.Frame1.Controls.Add(Me._OptAxis_15)
        Me.Frame1.Controls.Add(Me._OptAxis_14)
        Me.Frame1.Controls.Add(Me._OptAxis_13)
        Me.Frame1.Controls.Add(Me._OptAxis_12)
        Me.Frame1.Controls.Add(Me._OptAxis_11)
        Me.Frame1.Controls.Add(Me._OptAxis_10)
        Me.Frame1.Controls.Add(Me._OptAxis_9)
        Me.Frame1.Controls.Add(Me._OptAxis_8)
        Me.Frame1.Controls.Add(Me._OptAxis_7)
        Me.Frame1.Controls.Add(Me._OptAxis_6)
        Me.Frame1.Controls.Add(Me._OptAxis_5)
        Me.Frame1.Controls.Add(Me._OptAxis_4)
        Me.Frame1.Controls.Add(Me._OptAxis_3)
        Me.Frame1.Controls.Add(Me._OptAxis_2)
        Me.Frame1.Controls.Add(Me._OptAxis_1)
        Me.Frame1.Controls.Add(Me._OptAxis_0)
        Me.Frame1.Controls.Add(Me.CmdReScan)
        Me.Frame1.Controls.Add(Me._Label1_0)
        resources.ApplyResources(Me.Frame1, "Frame1")
        Me.Frame1.Name = "Frame1"
        Me.Frame1.TabStop = False
        '
        '_Label1_0
        '
        Me._Label1_0.AutoEllipsis = True
        resources.ApplyResources(Me._Label1_0, "_Label1_0")
        Me._Label1_0.Name = "_Label1_0"
        '
        '_Label1_2
        '
        resources.ApplyResources(Me._Label1_2, "_Label1_2")
        Me._Label1_2.Name = "_Label1_2"
        '
        '_Label1_1
        '
        resources.ApplyResources(Me._Label1_1, "_Label1_1")
        Me._Label1_1.Name = "_Label1_1"
        '
        'FrmAxis
        '
        Me.AcceptButton = Me.CmdOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.CmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.CmdCancel)
        Me.Controls.Add(Me.CmdOk)
        Me.Controls.Add(Me._Label1_2)
        Me.Controls.Add(Me._Label1_1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAxis"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents CmdScanCancel As System.Windows.Forms.Button
    Public WithEvents _OptAxis_30 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_29 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_28 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_27 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_26 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_25 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_24 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_23 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_22 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_21 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_20 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_19 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_18 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_17 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_16 As System.Windows.Forms.RadioButton
    Public WithEvents _OptAxis_31 As System.Windows.Forms.RadioButton
#End Region
End Class
End Namespace
