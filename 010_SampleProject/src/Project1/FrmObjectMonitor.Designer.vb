Namespace Project1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmObjectMonitor
#Region "Windows フォーム デザイナによって生成されたコード "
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
    'フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer
    'メモ: 以下のプロシージャはフォーム デザイナで必要です。
    'フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmObjectMonitor))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer
        Me.trvObject = New System.Windows.Forms.TreeView
        Me.dvgData = New Project1.DataGridViewEx2
        Me.dvgCParaItem = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMain = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCSub = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCAssort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCType = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCAttrib = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCMin_Max = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCOldValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.dvgCUnit = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.btnTreeView = New System.Windows.Forms.Button
        Me.txtEsmDisp = New System.Windows.Forms.TextBox
        Me.lblEsmDisp = New System.Windows.Forms.Label
        Me.txtPdsDisp = New System.Windows.Forms.TextBox
        Me.lblPdsDisp = New System.Windows.Forms.Label
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.Read = New System.Windows.Forms.ToolStripButton
        Me.Write = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel5 = New System.Windows.Forms.ToolStripLabel
        Me.Comment = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel6 = New System.Windows.Forms.ToolStripLabel
        Me.Recv = New System.Windows.Forms.ToolStripButton
        Me.Send = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.Print = New System.Windows.Forms.ToolStripButton
        Me.Parallel = New System.Windows.Forms.ToolStripButton
        Me.EEP = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel4 = New System.Windows.Forms.ToolStripLabel
        Me.tbExit = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel
        Me.ScreenCap = New System.Windows.Forms.ToolStripButton
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel9 = New System.Windows.Forms.ToolStripLabel
        Me.lblExchg = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripLabel8 = New System.Windows.Forms.ToolStripLabel
        Me.TSCmbExchg = New System.Windows.Forms.ToolStripComboBox
        Me.ToolStripLabel7 = New System.Windows.Forms.ToolStripLabel
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripLabel10 = New System.Windows.Forms.ToolStripLabel
        Me.HomeSet = New System.Windows.Forms.ToolStripButton
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjHozonOya = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjHozon = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjYomidashiOya = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjYomidashi = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjKiteiti = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjZyushin = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuObjSoushin = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuEepromKakikomi = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuInSatu = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuHensyu = New System.Windows.Forms.ToolStripMenuItem
        Me.MnuHensyuComment = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel
        Me.lblMessage = New System.Windows.Forms.Label
        Me.picContact = New System.Windows.Forms.PictureBox
        Me.CmdUpdVal = New System.Windows.Forms.Button
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.TimDispMessage = New System.Windows.Forms.Timer(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.TimScrCap = New System.Windows.Forms.Timer(Me.components)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip1.SuspendLayout()
        Me.MainMenu1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.picContact, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.trvObject)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel1, CType(resources.GetObject("SplitContainer2.Panel1.ShowHelp"), Boolean))
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.dvgData)
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2.Panel2, CType(resources.GetObject("SplitContainer2.Panel2.ShowHelp"), Boolean))
        Me.HelpProvider1.SetShowHelp(Me.SplitContainer2, CType(resources.GetObject("SplitContainer2.ShowHelp"), Boolean))
        '
        'trvObject
        '
        resources.ApplyResources(Me.trvObject, "trvObject")
        Me.trvObject.BackColor = System.Drawing.Color.White
        Me.trvObject.ForeColor = System.Drawing.Color.Black
        Me.trvObject.HideSelection = False
        Me.trvObject.Name = "trvObject"
        Me.trvObject.Nodes.AddRange(New System.Windows.Forms.TreeNode() {CType(resources.GetObject("trvObject.Nodes"), System.Windows.Forms.TreeNode), CType(resources.GetObject("trvObject.Nodes1"), System.Windows.Forms.TreeNode)})
        Me.HelpProvider1.SetShowHelp(Me.trvObject, CType(resources.GetObject("trvObject.ShowHelp"), Boolean))
        Me.trvObject.TabStop = False
        '
        'dvgData
        '
        Me.dvgData.AllowUserToAddRows = False
        Me.dvgData.AllowUserToDeleteRows = False
        Me.dvgData.AllowUserToResizeRows = False
        Me.dvgData.BackgroundColor = System.Drawing.Color.White
        Me.dvgData.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dvgData.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvgData.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dvgCParaItem, Me.dvgCMain, Me.dvgCSub, Me.dvgCAssort, Me.dvgCNo, Me.dvgCName, Me.dvgCType, Me.dvgCAttrib, Me.dvgCMin_Max, Me.dvgCValue, Me.dvgCOldValue, Me.dvgCUnit})
        resources.ApplyResources(Me.dvgData, "dvgData")
        Me.dvgData.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dvgData.MultiSelect = False
        Me.dvgData.Name = "dvgData"
        Me.dvgData.RowHeadersVisible = False
        Me.dvgData.RowTemplate.Height = 21
        Me.dvgData.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dvgData, CType(resources.GetObject("dvgData.ShowHelp"), Boolean))
        '
        'dvgCParaItem
        '
        resources.ApplyResources(Me.dvgCParaItem, "dvgCParaItem")
        Me.dvgCParaItem.MaxInputLength = 100
        Me.dvgCParaItem.Name = "dvgCParaItem"
        Me.dvgCParaItem.ReadOnly = True
        Me.dvgCParaItem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCMain
        '
        resources.ApplyResources(Me.dvgCMain, "dvgCMain")
        Me.dvgCMain.MaxInputLength = 100
        Me.dvgCMain.Name = "dvgCMain"
        Me.dvgCMain.ReadOnly = True
        Me.dvgCMain.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCSub
        '
        resources.ApplyResources(Me.dvgCSub, "dvgCSub")
        Me.dvgCSub.MaxInputLength = 100
        Me.dvgCSub.Name = "dvgCSub"
        Me.dvgCSub.ReadOnly = True
        Me.dvgCSub.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCAssort
        '
        resources.ApplyResources(Me.dvgCAssort, "dvgCAssort")
        Me.dvgCAssort.MaxInputLength = 100
        Me.dvgCAssort.Name = "dvgCAssort"
        Me.dvgCAssort.ReadOnly = True
        Me.dvgCAssort.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCNo
        '
        resources.ApplyResources(Me.dvgCNo, "dvgCNo")
        Me.dvgCNo.MaxInputLength = 100
        Me.dvgCNo.Name = "dvgCNo"
        Me.dvgCNo.ReadOnly = True
        Me.dvgCNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCName
        '
        resources.ApplyResources(Me.dvgCName, "dvgCName")
        Me.dvgCName.MaxInputLength = 100
        Me.dvgCName.Name = "dvgCName"
        Me.dvgCName.ReadOnly = True
        Me.dvgCName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCType
        '
        resources.ApplyResources(Me.dvgCType, "dvgCType")
        Me.dvgCType.MaxInputLength = 100
        Me.dvgCType.Name = "dvgCType"
        Me.dvgCType.ReadOnly = True
        Me.dvgCType.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCAttrib
        '
        resources.ApplyResources(Me.dvgCAttrib, "dvgCAttrib")
        Me.dvgCAttrib.Name = "dvgCAttrib"
        Me.dvgCAttrib.ReadOnly = True
        Me.dvgCAttrib.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCMin_Max
        '
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font(AppFonts.MiddleFont(False).Name, AppFonts.MiddleFont(False).Size, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.dvgCMin_Max.DefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.dvgCMin_Max, "dvgCMin_Max")
        Me.dvgCMin_Max.Name = "dvgCMin_Max"
        Me.dvgCMin_Max.ReadOnly = True
        Me.dvgCMin_Max.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCValue
        '
        resources.ApplyResources(Me.dvgCValue, "dvgCValue")
        Me.dvgCValue.MaxInputLength = 100
        Me.dvgCValue.Name = "dvgCValue"
        Me.dvgCValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCOldValue
        '
        resources.ApplyResources(Me.dvgCOldValue, "dvgCOldValue")
        Me.dvgCOldValue.MaxInputLength = 100
        Me.dvgCOldValue.Name = "dvgCOldValue"
        Me.dvgCOldValue.ReadOnly = True
        Me.dvgCOldValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dvgCUnit
        '
        resources.ApplyResources(Me.dvgCUnit, "dvgCUnit")
        Me.dvgCUnit.MaxInputLength = 100
        Me.dvgCUnit.Name = "dvgCUnit"
        Me.dvgCUnit.ReadOnly = True
        Me.dvgCUnit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'btnTreeView
        '
        resources.ApplyResources(Me.btnTreeView, "btnTreeView")
        Me.btnTreeView.Name = "btnTreeView"
        Me.HelpProvider1.SetShowHelp(Me.btnTreeView, CType(resources.GetObject("btnTreeView.ShowHelp"), Boolean))
        Me.btnTreeView.UseVisualStyleBackColor = False
        '
        'txtEsmDisp
        '
        resources.ApplyResources(Me.txtEsmDisp, "txtEsmDisp")
        Me.txtEsmDisp.Name = "txtEsmDisp"
        Me.HelpProvider1.SetShowHelp(Me.txtEsmDisp, CType(resources.GetObject("txtEsmDisp.ShowHelp"), Boolean))
        '
        'lblEsmDisp
        '
        resources.ApplyResources(Me.lblEsmDisp, "lblEsmDisp")
        Me.lblEsmDisp.Name = "lblEsmDisp"
        Me.HelpProvider1.SetShowHelp(Me.lblEsmDisp, CType(resources.GetObject("lblEsmDisp.ShowHelp"), Boolean))
        '
        'txtPdsDisp
        '
        resources.ApplyResources(Me.txtPdsDisp, "txtPdsDisp")
        Me.txtPdsDisp.Name = "txtPdsDisp"
        Me.HelpProvider1.SetShowHelp(Me.txtPdsDisp, CType(resources.GetObject("txtPdsDisp.ShowHelp"), Boolean))
        '
        'lblPdsDisp
        '
        resources.ApplyResources(Me.lblPdsDisp, "lblPdsDisp")
        Me.lblPdsDisp.Name = "lblPdsDisp"
        Me.HelpProvider1.SetShowHelp(Me.lblPdsDisp, CType(resources.GetObject("lblPdsDisp.ShowHelp"), Boolean))
        '
        'ToolStrip1
        '
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Read, Me.Write, Me.ToolStripLabel5, Me.Comment, Me.ToolStripLabel6, Me.Recv, Me.Send, Me.ToolStripLabel3, Me.Print, Me.Parallel, Me.EEP, Me.ToolStripLabel4, Me.tbExit, Me.ToolStripLabel1, Me.ScreenCap, Me.ToolStripLabel2, Me.ToolStripSeparator1, Me.ToolStripLabel9, Me.lblExchg, Me.ToolStripLabel8, Me.TSCmbExchg, Me.ToolStripLabel7, Me.ToolStripSeparator2, Me.ToolStripLabel10, Me.HomeSet})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.HelpProvider1.SetShowHelp(Me.ToolStrip1, CType(resources.GetObject("ToolStrip1.ShowHelp"), Boolean))
        '
        'Read
        '
        resources.ApplyResources(Me.Read, "Read")
        Me.Read.Name = "Read"
        '
        'Write
        '
        resources.ApplyResources(Me.Write, "Write")
        Me.Write.Name = "Write"
        '
        'ToolStripLabel5
        '
        resources.ApplyResources(Me.ToolStripLabel5, "ToolStripLabel5")
        Me.ToolStripLabel5.Name = "ToolStripLabel5"
        '
        'Comment
        '
        resources.ApplyResources(Me.Comment, "Comment")
        Me.Comment.Name = "Comment"
        '
        'ToolStripLabel6
        '
        resources.ApplyResources(Me.ToolStripLabel6, "ToolStripLabel6")
        Me.ToolStripLabel6.Name = "ToolStripLabel6"
        '
        'Recv
        '
        resources.ApplyResources(Me.Recv, "Recv")
        Me.Recv.Name = "Recv"
        '
        'Send
        '
        resources.ApplyResources(Me.Send, "Send")
        Me.Send.Name = "Send"
        '
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        '
        'Print
        '
        resources.ApplyResources(Me.Print, "Print")
        Me.Print.Name = "Print"
        '
        'Parallel
        '
        resources.ApplyResources(Me.Parallel, "Parallel")
        Me.Parallel.Name = "Parallel"
        '
        'EEP
        '
        resources.ApplyResources(Me.EEP, "EEP")
        Me.EEP.Name = "EEP"
        '
        'ToolStripLabel4
        '
        resources.ApplyResources(Me.ToolStripLabel4, "ToolStripLabel4")
        Me.ToolStripLabel4.Name = "ToolStripLabel4"
        '
        'tbExit
        '
        resources.ApplyResources(Me.tbExit, "tbExit")
        Me.tbExit.Name = "tbExit"
        '
        'ToolStripLabel1
        '
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'ScreenCap
        '
        resources.ApplyResources(Me.ScreenCap, "ScreenCap")
        Me.ScreenCap.AutoToolTip = False
        Me.ScreenCap.Name = "ScreenCap"
        '
        'ToolStripLabel2
        '
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'ToolStripLabel9
        '
        resources.ApplyResources(Me.ToolStripLabel9, "ToolStripLabel9")
        Me.ToolStripLabel9.Name = "ToolStripLabel9"
        '
        'lblExchg
        '
        Me.lblExchg.Name = "lblExchg"
        resources.ApplyResources(Me.lblExchg, "lblExchg")
        '
        'ToolStripLabel8
        '
        resources.ApplyResources(Me.ToolStripLabel8, "ToolStripLabel8")
        Me.ToolStripLabel8.Name = "ToolStripLabel8"
        '
        'TSCmbExchg
        '
        Me.TSCmbExchg.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.TSCmbExchg, "TSCmbExchg")
        Me.TSCmbExchg.Name = "TSCmbExchg"
        '
        'ToolStripLabel7
        '
        resources.ApplyResources(Me.ToolStripLabel7, "ToolStripLabel7")
        Me.ToolStripLabel7.Name = "ToolStripLabel7"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'ToolStripLabel10
        '
        resources.ApplyResources(Me.ToolStripLabel10, "ToolStripLabel10")
        Me.ToolStripLabel10.Name = "ToolStripLabel10"
        '
        'HomeSet
        '
        Me.HomeSet.AutoToolTip = False
        Me.HomeSet.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.HomeSet, "HomeSet")
        Me.HomeSet.Name = "HomeSet"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "")
        Me.ImageList1.Images.SetKeyName(8, "")
        Me.ImageList1.Images.SetKeyName(9, "")
        Me.ImageList1.Images.SetKeyName(10, "")
        Me.ImageList1.Images.SetKeyName(11, "USREEP.ICO")
        Me.ImageList1.Images.SetKeyName(12, "Camera.ICO")
        Me.ImageList1.Images.SetKeyName(13, "Parallel.ico")
        Me.ImageList1.Images.SetKeyName(14, "Primal.ico")
        Me.ImageList1.Images.SetKeyName(15, "InputBitValue.ico")
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil, Me.MnuHensyu})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuObjHozonOya, Me.MnuObjYomidashiOya, Me.MnuObjKiteiti, Me.MnuTenSou, Me.MnuInSatu, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuObjHozonOya
        '
        Me.MnuObjHozonOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuObjHozon})
        Me.MnuObjHozonOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuObjHozonOya.MergeIndex = 0
        Me.MnuObjHozonOya.Name = "MnuObjHozonOya"
        resources.ApplyResources(Me.MnuObjHozonOya, "MnuObjHozonOya")
        '
        'MnuObjHozon
        '
        Me.MnuObjHozon.Name = "MnuObjHozon"
        resources.ApplyResources(Me.MnuObjHozon, "MnuObjHozon")
        '
        'MnuObjYomidashiOya
        '
        Me.MnuObjYomidashiOya.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuObjYomidashi})
        Me.MnuObjYomidashiOya.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuObjYomidashiOya.MergeIndex = 1
        Me.MnuObjYomidashiOya.Name = "MnuObjYomidashiOya"
        resources.ApplyResources(Me.MnuObjYomidashiOya, "MnuObjYomidashiOya")
        '
        'MnuObjYomidashi
        '
        Me.MnuObjYomidashi.Name = "MnuObjYomidashi"
        resources.ApplyResources(Me.MnuObjYomidashi, "MnuObjYomidashi")
        '
        'MnuObjKiteiti
        '
        Me.MnuObjKiteiti.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuObjKiteiti.MergeIndex = 2
        Me.MnuObjKiteiti.Name = "MnuObjKiteiti"
        resources.ApplyResources(Me.MnuObjKiteiti, "MnuObjKiteiti")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuObjZyushin, Me.MnuObjSoushin, Me.MnuEepromKakikomi})
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 3
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MnuObjZyushin
        '
        Me.MnuObjZyushin.Name = "MnuObjZyushin"
        resources.ApplyResources(Me.MnuObjZyushin, "MnuObjZyushin")
        '
        'MnuObjSoushin
        '
        Me.MnuObjSoushin.Name = "MnuObjSoushin"
        resources.ApplyResources(Me.MnuObjSoushin, "MnuObjSoushin")
        '
        'MnuEepromKakikomi
        '
        Me.MnuEepromKakikomi.Name = "MnuEepromKakikomi"
        resources.ApplyResources(Me.MnuEepromKakikomi, "MnuEepromKakikomi")
        '
        'MnuInSatu
        '
        Me.MnuInSatu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuInSatu.MergeIndex = 4
        Me.MnuInSatu.Name = "MnuInSatu"
        resources.ApplyResources(Me.MnuInSatu, "MnuInSatu")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 6
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
        '
        'MnuHensyu
        '
        Me.MnuHensyu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHensyuComment})
        Me.MnuHensyu.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHensyu.MergeIndex = 1
        Me.MnuHensyu.Name = "MnuHensyu"
        resources.ApplyResources(Me.MnuHensyu, "MnuHensyu")
        '
        'MnuHensyuComment
        '
        Me.MnuHensyuComment.Name = "MnuHensyuComment"
        resources.ApplyResources(Me.MnuHensyuComment, "MnuHensyuComment")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Controls.Add(Me.TableLayoutPanel2)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        Me.HelpProvider1.SetShowHelp(Me.Panel1, CType(resources.GetObject("Panel1.ShowHelp"), Boolean))
        '
        'TableLayoutPanel1
        '
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.Controls.Add(Me.btnTreeView, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtEsmDisp, 6, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblPdsDisp, 2, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtPdsDisp, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.lblEsmDisp, 5, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel1, CType(resources.GetObject("TableLayoutPanel1.ShowHelp"), Boolean))
        '
        'TableLayoutPanel2
        '
        resources.ApplyResources(Me.TableLayoutPanel2, "TableLayoutPanel2")
        Me.TableLayoutPanel2.Controls.Add(Me.lblMessage, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.picContact, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.CmdUpdVal, 2, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.HelpProvider1.SetShowHelp(Me.TableLayoutPanel2, CType(resources.GetObject("TableLayoutPanel2.ShowHelp"), Boolean))
        '
        'lblMessage
        '
        resources.ApplyResources(Me.lblMessage, "lblMessage")
        Me.lblMessage.Name = "lblMessage"
        Me.HelpProvider1.SetShowHelp(Me.lblMessage, CType(resources.GetObject("lblMessage.ShowHelp"), Boolean))
        '
        'picContact
        '
        resources.ApplyResources(Me.picContact, "picContact")
        Me.picContact.Image = My.Resources.Resources.Contact
        Me.picContact.Name = "picContact"
        Me.HelpProvider1.SetShowHelp(Me.picContact, CType(resources.GetObject("picContact.ShowHelp"), Boolean))
        Me.picContact.TabStop = False
        '
        'CmdUpdVal
        '
        resources.ApplyResources(Me.CmdUpdVal, "CmdUpdVal")
        Me.CmdUpdVal.Name = "CmdUpdVal"
        Me.HelpProvider1.SetShowHelp(Me.CmdUpdVal, CType(resources.GetObject("CmdUpdVal.ShowHelp"), Boolean))
        Me.CmdUpdVal.UseVisualStyleBackColor = False
        '
        'TimScrCap
        '
        Me.TimScrCap.Interval = 10
        '
        'FrmObjectMonitor
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.SplitContainer2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmObjectMonitor"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.dvgData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.picContact, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Read As System.Windows.Forms.ToolStripButton
    Friend WithEvents Write As System.Windows.Forms.ToolStripButton
    Friend WithEvents Recv As System.Windows.Forms.ToolStripButton
    Friend WithEvents Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbExit As System.Windows.Forms.ToolStripButton 'End
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ScreenCap As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel4 As System.Windows.Forms.ToolStripLabel
    Public WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Comment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel5 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripLabel6 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents lblExchg As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSCmbExchg As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel8 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel9 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents dvgData As Project1.DataGridViewEx2
    Friend WithEvents txtPdsDisp As System.Windows.Forms.TextBox
    Friend WithEvents lblPdsDisp As System.Windows.Forms.Label
    Friend WithEvents ToolStripLabel2 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Send As System.Windows.Forms.ToolStripButton
    Friend WithEvents EEP As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents CmdUpdVal As System.Windows.Forms.Button
    Friend WithEvents TimReDisp As System.Windows.Forms.Timer
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents MnuFil As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjHozonOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjHozon As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjYomidashiOya As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjYomidashi As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuTenSou As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjZyushin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuObjSoushin As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuEepromKakikomi As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuScreen As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHensyu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MnuHensyuComment As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimDispMessage As System.Windows.Forms.Timer
    Public WithEvents MnuInSatu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents trvObject As System.Windows.Forms.TreeView
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents btnTreeView As System.Windows.Forms.Button
    Friend WithEvents txtEsmDisp As System.Windows.Forms.TextBox
    Friend WithEvents lblEsmDisp As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents picContact As System.Windows.Forms.PictureBox
    Public WithEvents MnuObjKiteiti As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Parallel As System.Windows.Forms.ToolStripButton
    Friend WithEvents dvgCParaItem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMain As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCSub As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCAssort As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCAttrib As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCMin_Max As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCOldValue As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dvgCUnit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimScrCap As System.Windows.Forms.Timer
    Friend WithEvents ToolStripLabel7 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabel10 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HomeSet As System.Windows.Forms.ToolStripButton
#End Region
End Class
End Namespace
