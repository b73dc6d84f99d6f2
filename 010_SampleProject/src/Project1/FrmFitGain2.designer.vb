Namespace Project1
Partial Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFitGain2))
        Me.txtStep3_Gousei = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnStep5_Save = New System.Windows.Forms.Button()
        Me.lblStep2_Velocity = New System.Windows.Forms.Label()
        Me.lblStep2_AccTime = New System.Windows.Forms.Label()
        Me.btnStep2_On = New System.Windows.Forms.Button()
        Me.chkStep2_JogCcw = New System.Windows.Forms.CheckBox()
        Me.chkStep2_JogCw = New System.Windows.Forms.CheckBox()
        Me.picStep2_Slider = New System.Windows.Forms.Panel()
        Me.lblStep2_Count = New System.Windows.Forms.Label()
        Me.lblStep2_Rotary = New System.Windows.Forms.Label()
        Me.lblStep2_Move = New System.Windows.Forms.Label()
        Me.btnStep2_Stop = New System.Windows.Forms.Button()
        Me.lblStep3_Count = New System.Windows.Forms.Label()
        Me.picStep3_Slider = New System.Windows.Forms.Panel()
        Me.btnStep3_Stop = New System.Windows.Forms.Button()
        Me.pnlStep3_Waku1 = New System.Windows.Forms.Panel()
        Me.lblStep3_RigidityMess = New System.Windows.Forms.Label()
        Me.lblStep3_OutouMess = New System.Windows.Forms.Label()
        Me.lblStep3_Outou = New System.Windows.Forms.Label()
        Me.lblStep3_OutouUnit = New System.Windows.Forms.Label()
        Me.dgvStep3_Adaptive = New System.Windows.Forms.DataGridView()
        Me.gbxStep4_SelectCommand = New System.Windows.Forms.GroupBox()
        Me.rbStep4_Outside = New System.Windows.Forms.RadioButton()
        Me.rbStep4_Inside = New System.Windows.Forms.RadioButton()
        Me.lblStep4_AccTime = New System.Windows.Forms.Label()
        Me.lblStep4_Velocity = New System.Windows.Forms.Label()
        Me.lblStep4_Wait = New System.Windows.Forms.Label()
        Me.chkStep4_JogCcw = New System.Windows.Forms.CheckBox()
        Me.chkStep4_JogCw = New System.Windows.Forms.CheckBox()
        Me.picStep4_Slider = New System.Windows.Forms.Panel()
        Me.lblStep4_Count = New System.Windows.Forms.Label()
        Me.lblStep4_Move = New System.Windows.Forms.Label()
        Me.lblStep4_Rotary = New System.Windows.Forms.Label()
        Me.btnStep4_Stop = New System.Windows.Forms.Button()
        Me.btnStep5_Stop = New System.Windows.Forms.Button()
        Me.tpStep5_Data_Cond = New System.Windows.Forms.TabPage()
        Me.lblStep5_Data_Cond = New System.Windows.Forms.Label()
        Me.lblStep5_Trial = New System.Windows.Forms.Label()
        Me.dgvStep5 = New System.Windows.Forms.DataGridView()
        Me.dgvCSelect = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.dgvCSuggest = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCRigidity = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCMode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCPattern = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dgvCIndex4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tpStep5_Data_Setting = New System.Windows.Forms.TabPage()
        Me.lblStep5_Data_Setting = New System.Windows.Forms.Label()
        Me.lblStep5_Index = New System.Windows.Forms.Label()
        Me.lblStep5_Ext = New System.Windows.Forms.Label()
        Me.lblStep5_Sort = New System.Windows.Forms.Label()
        Me.lblStep5_Limit = New System.Windows.Forms.Label()
        Me.tlpStep5_Condition = New System.Windows.Forms.TableLayoutPanel()
        Me.cobStep5_Index1 = New System.Windows.Forms.ComboBox()
        Me.pnlStep5_Index1 = New System.Windows.Forms.Panel()
        Me.cobStep5_Ext1 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Sort1 = New System.Windows.Forms.ComboBox()
        Me.nudStep5_LimVal1 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep5_LimCond1 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Index2 = New System.Windows.Forms.ComboBox()
        Me.pnlStep5_Index2 = New System.Windows.Forms.Panel()
        Me.cobStep5_Ext2 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Sort2 = New System.Windows.Forms.ComboBox()
        Me.nudStep5_LimVal2 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep5_LimCond2 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Index3 = New System.Windows.Forms.ComboBox()
        Me.pnlStep5_Index3 = New System.Windows.Forms.Panel()
        Me.cobStep5_Ext3 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Sort3 = New System.Windows.Forms.ComboBox()
        Me.nudStep5_LimVal3 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep5_LimCond3 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Index4 = New System.Windows.Forms.ComboBox()
        Me.pnlStep5_Index4 = New System.Windows.Forms.Panel()
        Me.cobStep5_Ext4 = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Sort4 = New System.Windows.Forms.ComboBox()
        Me.nudStep5_LimVal4 = New System.Windows.Forms.NumericUpDown()
        Me.cobStep5_LimCond4 = New System.Windows.Forms.ComboBox()
        Me.btnStep2_Reset = New System.Windows.Forms.Button()
        Me.btnStep3_Reset = New System.Windows.Forms.Button()
        Me.btnStep4_Reset = New System.Windows.Forms.Button()
        Me.tpStep5_Data_Manual = New System.Windows.Forms.TabPage()
        Me.dgvStep5_Manual = New System.Windows.Forms.DataGridView()
        Me.dgvCResponse = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblStep5_Data_Manual = New System.Windows.Forms.Label()
        Me.btnStep5_Send = New System.Windows.Forms.Button()
        Me.cobStep5_Manual_Index = New System.Windows.Forms.ComboBox()
        Me.cobStep5_Manual_Ext = New System.Windows.Forms.ComboBox()
        Me.dgvStep5_Legend = New System.Windows.Forms.DataGridView()
        Me.btnStep5_Option = New System.Windows.Forms.Button()
        Me.btnStep2_OFF = New System.Windows.Forms.Button()
        Me.btnStep3_OFF = New System.Windows.Forms.Button()
        Me.btnStep4_OFF = New System.Windows.Forms.Button()
        Me.lblStep3_FirTime = New System.Windows.Forms.Label()
        Me.lblStep5_Count = New System.Windows.Forms.Label()
        Me.lblStep1_Level = New System.Windows.Forms.Label()
        Me.cbxStep1_Suppresion = New System.Windows.Forms.CheckBox()
        Me.nudStep1_Level = New System.Windows.Forms.NumericUpDown()
        Me.nudStep2_AccTime = New System.Windows.Forms.NumericUpDown()
        Me.nudStep2_Velocity = New System.Windows.Forms.NumericUpDown()
        Me.nudStep4_Wait = New System.Windows.Forms.NumericUpDown()
        Me.nudStep4_Velocity = New System.Windows.Forms.NumericUpDown()
        Me.nudStep4_AccTime = New System.Windows.Forms.NumericUpDown()
        Me.nudStep3_FirTime = New System.Windows.Forms.NumericUpDown()
        Me.nudStep4_Rotary = New System.Windows.Forms.NumericUpDown()
        Me.nudStep3_Count = New System.Windows.Forms.NumericUpDown()
        Me.nudStep4_Count = New System.Windows.Forms.NumericUpDown()
        Me.nudStep5_Count = New System.Windows.Forms.NumericUpDown()
        Me.chkStep5_Start = New System.Windows.Forms.CheckBox()
        Me.chkStep2_Start = New System.Windows.Forms.CheckBox()
        Me.chkStep3_Start = New System.Windows.Forms.CheckBox()
        Me.chkStep4_Start = New System.Windows.Forms.CheckBox()
        Me.dgvStep5_Index = New System.Windows.Forms.DataGridView()
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFil = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZon = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHoZonDat = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuTenSou = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuScreen = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblFlow1 = New System.Windows.Forms.Label()
        Me.PicArrow1 = New System.Windows.Forms.PictureBox()
        Me.lblFlow2 = New System.Windows.Forms.Label()
        Me.PicArrow2 = New System.Windows.Forms.PictureBox()
        Me.lblFlow3 = New System.Windows.Forms.Label()
        Me.PicArrow3 = New System.Windows.Forms.PictureBox()
        Me.lblFlow4 = New System.Windows.Forms.Label()
        Me.BtnStepBack = New System.Windows.Forms.Button()
        Me.BtnStepNext = New System.Windows.Forms.Button()
        Me.pnlStep1 = New System.Windows.Forms.Panel()
        Me.gbxStep1_Solution = New System.Windows.Forms.GroupBox()
        Me.gbxStep1_Search = New System.Windows.Forms.GroupBox()
        Me.lblStep1_Search = New System.Windows.Forms.Label()
        Me.cobStep1_Search = New System.Windows.Forms.ComboBox()
        Me.gbxStep1_Mode = New System.Windows.Forms.GroupBox()
        Me.lblStep1_Mode = New System.Windows.Forms.Label()
        Me.cobStep1_Mode = New System.Windows.Forms.ComboBox()
        Me.gbxStep1_Mach = New System.Windows.Forms.GroupBox()
        Me.lblStep1_Mach = New System.Windows.Forms.Label()
        Me.cobStep1_Mach = New System.Windows.Forms.ComboBox()
        Me.gbxStep1_Index = New System.Windows.Forms.GroupBox()
        Me.gbxStep1_Option = New System.Windows.Forms.GroupBox()
        Me.lblStep1_INP = New System.Windows.Forms.Label()
        Me.nudStep1_INP = New System.Windows.Forms.NumericUpDown()
        Me.lblStep1_INP_Message = New System.Windows.Forms.Label()
        Me.pnlStep2 = New System.Windows.Forms.Panel()
        Me.gbxStep2_AreaSetting = New System.Windows.Forms.GroupBox()
        Me.lblStep2_Area_txt = New System.Windows.Forms.Label()
        Me.tlpStep2_Setting = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep2_Velocity_Unit = New System.Windows.Forms.Label()
        Me.lblStep2_AccTime_Unit = New System.Windows.Forms.Label()
        Me.lblStep2_PosMax = New System.Windows.Forms.Label()
        Me.lblStep2_Max = New System.Windows.Forms.Label()
        Me.lblStep2_PosNow = New System.Windows.Forms.Label()
        Me.lblStep2_Motor = New System.Windows.Forms.Label()
        Me.lblStep2_PosMin = New System.Windows.Forms.Label()
        Me.lblStep2_Min = New System.Windows.Forms.Label()
        Me.gbxStep2_Measure = New System.Windows.Forms.GroupBox()
        Me.lblStep2_Measure_txt = New System.Windows.Forms.Label()
        Me.tlpStep2_Measure = New System.Windows.Forms.TableLayoutPanel()
        Me.cobStep2_Move = New System.Windows.Forms.ComboBox()
        Me.cobStep2_Rotary = New System.Windows.Forms.ComboBox()
        Me.nudStep2_Count = New System.Windows.Forms.NumericUpDown()
        Me.tlpStep2_Result = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep2_AccMess = New System.Windows.Forms.Label()
        Me.lblStep2_Acc = New System.Windows.Forms.Label()
        Me.lblStep2_AccMess_Unit = New System.Windows.Forms.Label()
        Me.lblStep2_TrqMess = New System.Windows.Forms.Label()
        Me.lblStep2_Trq = New System.Windows.Forms.Label()
        Me.lblStep2_TrqMess_Unit = New System.Windows.Forms.Label()
        Me.dgvStep2_Index = New System.Windows.Forms.DataGridView()
        Me.pnlStep3 = New System.Windows.Forms.Panel()
        Me.gbxStep3_Measure = New System.Windows.Forms.GroupBox()
        Me.pnlStep3_Waku0 = New System.Windows.Forms.Panel()
        Me.tlpStep3_Count = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep3_FirTime_Unit = New System.Windows.Forms.Label()
        Me.lblStep3_Count_Unit = New System.Windows.Forms.Label()
        Me.lblStep3_PosMax = New System.Windows.Forms.Label()
        Me.lblStep3_Max = New System.Windows.Forms.Label()
        Me.lblStep3_PosNow = New System.Windows.Forms.Label()
        Me.lblStep3_Motor = New System.Windows.Forms.Label()
        Me.lblStep3_PosMin = New System.Windows.Forms.Label()
        Me.lblStep3_Min = New System.Windows.Forms.Label()
        Me.btnStep3_ON = New System.Windows.Forms.Button()
        Me.gbxStep5_Recommend = New System.Windows.Forms.GroupBox()
        Me.tlpStep5_Main = New System.Windows.Forms.TableLayoutPanel()
        Me.tabStep5_Data = New System.Windows.Forms.TabControl()
        Me.pnlStep5_Trial = New System.Windows.Forms.Panel()
        Me.tlpStep5_Count = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep5_Count_Unit = New System.Windows.Forms.Label()
        Me.PicArrow0 = New System.Windows.Forms.PictureBox()
        Me.PicArrow4 = New System.Windows.Forms.PictureBox()
        Me.tlpFlow = New System.Windows.Forms.TableLayoutPanel()
        Me.lblFlow5 = New System.Windows.Forms.Label()
        Me.PicArrow5 = New System.Windows.Forms.PictureBox()
        Me.pnlFitGain = New System.Windows.Forms.Panel()
        Me.pnlStep4 = New System.Windows.Forms.Panel()
        Me.gbxStep4_AreaSetting = New System.Windows.Forms.GroupBox()
        Me.tlpStep4_Setting = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep4_Wait_Unit = New System.Windows.Forms.Label()
        Me.lblStep4_Velocity_Unit = New System.Windows.Forms.Label()
        Me.lblStep4_AccTime_Unit = New System.Windows.Forms.Label()
        Me.cobStep4_Move = New System.Windows.Forms.ComboBox()
        Me.lblStep4_Rotary_Unit = New System.Windows.Forms.Label()
        Me.btnStep4_On = New System.Windows.Forms.Button()
        Me.lblStep4_PosMax = New System.Windows.Forms.Label()
        Me.lblStep4_Max = New System.Windows.Forms.Label()
        Me.lblStep4_PosNo = New System.Windows.Forms.Label()
        Me.lblStep4_Motor = New System.Windows.Forms.Label()
        Me.lblStep4_PosMin = New System.Windows.Forms.Label()
        Me.lblStep4_Min = New System.Windows.Forms.Label()
        Me.lblStep4_Caution = New System.Windows.Forms.Label()
        Me.gbxStep4_Measure = New System.Windows.Forms.GroupBox()
        Me.tlpStep4_Count = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStep4_Count_Unit = New System.Windows.Forms.Label()
        Me.lblStep4_VibHz_Title = New System.Windows.Forms.Label()
        Me.lblStep4_VibHz_Value = New System.Windows.Forms.Label()
        Me.lblStep4_VibHz_Unit = New System.Windows.Forms.Label()
        Me.lblStep4_EndRigidity = New System.Windows.Forms.Label()
        Me.nudStep4_EndRigidity = New System.Windows.Forms.NumericUpDown()
        Me.pgbStep4_Status = New System.Windows.Forms.ProgressBar()
        Me.lblStep4_Status = New System.Windows.Forms.Label()
        Me.dgvStep4_Index = New System.Windows.Forms.DataGridView()
        Me.pnlStep5 = New System.Windows.Forms.Panel()
        Me.lblStep = New System.Windows.Forms.Label()
        Me.lblStepNo = New System.Windows.Forms.Label()
        Me.tlpFooter = New System.Windows.Forms.TableLayoutPanel()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SelretiaTimer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SelretiaTimer2 = New System.Windows.Forms.Timer(Me.components)
        Me.MnuFitGainPrmSouShin = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuEepromKakiKomi = New System.Windows.Forms.ToolStripMenuItem()
        Me.TimReDisp = New System.Windows.Forms.Timer(Me.components)
        Me.pnlStep3_Waku1.SuspendLayout()
        CType(Me.dgvStep3_Adaptive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbxStep4_SelectCommand.SuspendLayout()
        Me.tpStep5_Data_Cond.SuspendLayout()
        CType(Me.dgvStep5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpStep5_Data_Setting.SuspendLayout()
        Me.tlpStep5_Condition.SuspendLayout()
        Me.pnlStep5_Index1.SuspendLayout()
        CType(Me.nudStep5_LimVal1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep5_Index2.SuspendLayout()
        CType(Me.nudStep5_LimVal2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep5_Index3.SuspendLayout()
        CType(Me.nudStep5_LimVal3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep5_Index4.SuspendLayout()
        CType(Me.nudStep5_LimVal4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpStep5_Data_Manual.SuspendLayout()
        CType(Me.dgvStep5_Manual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStep5_Legend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep1_Level, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep2_AccTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep2_Velocity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep4_Wait, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep4_Velocity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep4_AccTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep3_FirTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep4_Rotary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep3_Count, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep4_Count, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudStep5_Count, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStep5_Index, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainMenu1.SuspendLayout()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep1.SuspendLayout()
        Me.gbxStep1_Solution.SuspendLayout()
        Me.gbxStep1_Search.SuspendLayout()
        Me.gbxStep1_Mode.SuspendLayout()
        Me.gbxStep1_Mach.SuspendLayout()
        Me.gbxStep1_Index.SuspendLayout()
        Me.gbxStep1_Option.SuspendLayout()
        CType(Me.nudStep1_INP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep2.SuspendLayout()
        Me.gbxStep2_AreaSetting.SuspendLayout()
        Me.tlpStep2_Setting.SuspendLayout()
        Me.gbxStep2_Measure.SuspendLayout()
        Me.tlpStep2_Measure.SuspendLayout()
        CType(Me.nudStep2_Count, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpStep2_Result.SuspendLayout()
        CType(Me.dgvStep2_Index, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep3.SuspendLayout()
        Me.gbxStep3_Measure.SuspendLayout()
        Me.pnlStep3_Waku0.SuspendLayout()
        Me.tlpStep3_Count.SuspendLayout()
        Me.gbxStep5_Recommend.SuspendLayout()
        Me.tlpStep5_Main.SuspendLayout()
        Me.tabStep5_Data.SuspendLayout()
        Me.pnlStep5_Trial.SuspendLayout()
        Me.tlpStep5_Count.SuspendLayout()
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tlpFlow.SuspendLayout()
        CType(Me.PicArrow5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFitGain.SuspendLayout()
        Me.pnlStep4.SuspendLayout()
        Me.gbxStep4_AreaSetting.SuspendLayout()
        Me.tlpStep4_Setting.SuspendLayout()
        Me.gbxStep4_Measure.SuspendLayout()
        Me.tlpStep4_Count.SuspendLayout()
        CType(Me.nudStep4_EndRigidity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgvStep4_Index, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlStep5.SuspendLayout()
        Me.tlpFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtStep3_Gousei
        '
        Me.txtStep3_Gousei.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtStep3_Gousei, "txtStep3_Gousei")
        Me.txtStep3_Gousei.Name = "txtStep3_Gousei"
        Me.HelpProvider1.SetShowHelp(Me.txtStep3_Gousei, CType(resources.GetObject("txtStep3_Gousei.ShowHelp"), Boolean))
        '
        'btnStep5_Save
        '
        resources.ApplyResources(Me.btnStep5_Save, "btnStep5_Save")
        Me.btnStep5_Save.Name = "btnStep5_Save"
        Me.HelpProvider1.SetShowHelp(Me.btnStep5_Save, CType(resources.GetObject("btnStep5_Save.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep5_Save, resources.GetString("btnStep5_Save.ToolTip"))
        Me.btnStep5_Save.UseVisualStyleBackColor = True
        '
        'lblStep2_Velocity
        '
        resources.ApplyResources(Me.lblStep2_Velocity, "lblStep2_Velocity")
        Me.lblStep2_Velocity.Name = "lblStep2_Velocity"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Velocity, CType(resources.GetObject("lblStep2_Velocity.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep2_Velocity, resources.GetString("lblStep2_Velocity.ToolTip"))
        '
        'lblStep2_AccTime
        '
        resources.ApplyResources(Me.lblStep2_AccTime, "lblStep2_AccTime")
        Me.lblStep2_AccTime.Name = "lblStep2_AccTime"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_AccTime, CType(resources.GetObject("lblStep2_AccTime.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep2_AccTime, resources.GetString("lblStep2_AccTime.ToolTip"))
        '
        'btnStep2_On
        '
        Me.btnStep2_On.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep2_On.Image = My.Resources.Resources.btnSrvON
        resources.ApplyResources(Me.btnStep2_On, "btnStep2_On")
        Me.btnStep2_On.Name = "btnStep2_On"
        Me.HelpProvider1.SetShowHelp(Me.btnStep2_On, CType(resources.GetObject("btnStep2_On.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep2_On, resources.GetString("btnStep2_On.ToolTip"))
        Me.btnStep2_On.UseVisualStyleBackColor = False
        '
        'chkStep2_JogCcw
        '
        resources.ApplyResources(Me.chkStep2_JogCcw, "chkStep2_JogCcw")
        Me.chkStep2_JogCcw.AutoCheck = False
        Me.chkStep2_JogCcw.BackColor = System.Drawing.Color.DarkGray
        Me.chkStep2_JogCcw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStep2_JogCcw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStep2_JogCcw.Image = My.Resources.Resources.chkJogCcw
        Me.chkStep2_JogCcw.Name = "chkStep2_JogCcw"
        Me.HelpProvider1.SetShowHelp(Me.chkStep2_JogCcw, CType(resources.GetObject("chkStep2_JogCcw.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.chkStep2_JogCcw, resources.GetString("chkStep2_JogCcw.ToolTip"))
        Me.chkStep2_JogCcw.UseVisualStyleBackColor = False
        '
        'chkStep2_JogCw
        '
        resources.ApplyResources(Me.chkStep2_JogCw, "chkStep2_JogCw")
        Me.chkStep2_JogCw.AutoCheck = False
        Me.chkStep2_JogCw.BackColor = System.Drawing.Color.DarkGray
        Me.chkStep2_JogCw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStep2_JogCw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStep2_JogCw.Image = My.Resources.Resources.chkJogCw
        Me.chkStep2_JogCw.Name = "chkStep2_JogCw"
        Me.HelpProvider1.SetShowHelp(Me.chkStep2_JogCw, CType(resources.GetObject("chkStep2_JogCw.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.chkStep2_JogCw, resources.GetString("chkStep2_JogCw.ToolTip"))
        Me.chkStep2_JogCw.UseVisualStyleBackColor = False
        '
        'picStep2_Slider
        '
        resources.ApplyResources(Me.picStep2_Slider, "picStep2_Slider")
        Me.picStep2_Slider.Name = "picStep2_Slider"
        Me.HelpProvider1.SetShowHelp(Me.picStep2_Slider, CType(resources.GetObject("picStep2_Slider.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.picStep2_Slider, resources.GetString("picStep2_Slider.ToolTip"))
        '
        'lblStep2_Count
        '
        resources.ApplyResources(Me.lblStep2_Count, "lblStep2_Count")
        Me.lblStep2_Count.Name = "lblStep2_Count"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Count, CType(resources.GetObject("lblStep2_Count.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep2_Count, resources.GetString("lblStep2_Count.ToolTip"))
        '
        'lblStep2_Rotary
        '
        resources.ApplyResources(Me.lblStep2_Rotary, "lblStep2_Rotary")
        Me.lblStep2_Rotary.Name = "lblStep2_Rotary"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Rotary, CType(resources.GetObject("lblStep2_Rotary.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep2_Rotary, resources.GetString("lblStep2_Rotary.ToolTip"))
        '
        'lblStep2_Move
        '
        resources.ApplyResources(Me.lblStep2_Move, "lblStep2_Move")
        Me.lblStep2_Move.Name = "lblStep2_Move"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Move, CType(resources.GetObject("lblStep2_Move.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep2_Move, resources.GetString("lblStep2_Move.ToolTip"))
        '
        'btnStep2_Stop
        '
        Me.btnStep2_Stop.BackColor = System.Drawing.Color.Red
        Me.btnStep2_Stop.Image = My.Resources.Resources.btnStop
        resources.ApplyResources(Me.btnStep2_Stop, "btnStep2_Stop")
        Me.btnStep2_Stop.Name = "btnStep2_Stop"
        Me.HelpProvider1.SetShowHelp(Me.btnStep2_Stop, CType(resources.GetObject("btnStep2_Stop.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep2_Stop, resources.GetString("btnStep2_Stop.ToolTip"))
        Me.btnStep2_Stop.UseVisualStyleBackColor = False
        '
        'lblStep3_Count
        '
        resources.ApplyResources(Me.lblStep3_Count, "lblStep3_Count")
        Me.lblStep3_Count.Name = "lblStep3_Count"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Count, CType(resources.GetObject("lblStep3_Count.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep3_Count, resources.GetString("lblStep3_Count.ToolTip"))
        '
        'picStep3_Slider
        '
        resources.ApplyResources(Me.picStep3_Slider, "picStep3_Slider")
        Me.picStep3_Slider.Name = "picStep3_Slider"
        Me.HelpProvider1.SetShowHelp(Me.picStep3_Slider, CType(resources.GetObject("picStep3_Slider.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.picStep3_Slider, resources.GetString("picStep3_Slider.ToolTip"))
        '
        'btnStep3_Stop
        '
        Me.btnStep3_Stop.BackColor = System.Drawing.Color.Red
        Me.btnStep3_Stop.Image = My.Resources.Resources.btnStop
        resources.ApplyResources(Me.btnStep3_Stop, "btnStep3_Stop")
        Me.btnStep3_Stop.Name = "btnStep3_Stop"
        Me.HelpProvider1.SetShowHelp(Me.btnStep3_Stop, CType(resources.GetObject("btnStep3_Stop.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep3_Stop, resources.GetString("btnStep3_Stop.ToolTip"))
        Me.btnStep3_Stop.UseVisualStyleBackColor = False
        '
        'pnlStep3_Waku1
        '
        Me.pnlStep3_Waku1.BackColor = System.Drawing.Color.White
        Me.pnlStep3_Waku1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStep3_Waku1.Controls.Add(Me.lblStep3_RigidityMess)
        Me.pnlStep3_Waku1.Controls.Add(Me.txtStep3_Gousei)
        Me.pnlStep3_Waku1.Controls.Add(Me.lblStep3_OutouMess)
        Me.pnlStep3_Waku1.Controls.Add(Me.lblStep3_Outou)
        Me.pnlStep3_Waku1.Controls.Add(Me.lblStep3_OutouUnit)
        Me.pnlStep3_Waku1.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.pnlStep3_Waku1, "pnlStep3_Waku1")
        Me.pnlStep3_Waku1.Name = "pnlStep3_Waku1"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep3_Waku1, CType(resources.GetObject("pnlStep3_Waku1.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.pnlStep3_Waku1, resources.GetString("pnlStep3_Waku1.ToolTip"))
        '
        'lblStep3_RigidityMess
        '
        resources.ApplyResources(Me.lblStep3_RigidityMess, "lblStep3_RigidityMess")
        Me.lblStep3_RigidityMess.BackColor = System.Drawing.Color.Transparent
        Me.lblStep3_RigidityMess.Name = "lblStep3_RigidityMess"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_RigidityMess, CType(resources.GetObject("lblStep3_RigidityMess.ShowHelp"), Boolean))
        '
        'lblStep3_OutouMess
        '
        resources.ApplyResources(Me.lblStep3_OutouMess, "lblStep3_OutouMess")
        Me.lblStep3_OutouMess.BackColor = System.Drawing.Color.Transparent
        Me.lblStep3_OutouMess.Name = "lblStep3_OutouMess"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_OutouMess, CType(resources.GetObject("lblStep3_OutouMess.ShowHelp"), Boolean))
        '
        'lblStep3_Outou
        '
        resources.ApplyResources(Me.lblStep3_Outou, "lblStep3_Outou")
        Me.lblStep3_Outou.BackColor = System.Drawing.Color.Transparent
        Me.lblStep3_Outou.Name = "lblStep3_Outou"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Outou, CType(resources.GetObject("lblStep3_Outou.ShowHelp"), Boolean))
        '
        'lblStep3_OutouUnit
        '
        resources.ApplyResources(Me.lblStep3_OutouUnit, "lblStep3_OutouUnit")
        Me.lblStep3_OutouUnit.BackColor = System.Drawing.Color.Transparent
        Me.lblStep3_OutouUnit.Name = "lblStep3_OutouUnit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_OutouUnit, CType(resources.GetObject("lblStep3_OutouUnit.ShowHelp"), Boolean))
        '
        'dgvStep3_Adaptive
        '
        Me.dgvStep3_Adaptive.AllowUserToAddRows = False
        Me.dgvStep3_Adaptive.AllowUserToDeleteRows = False
        Me.dgvStep3_Adaptive.AllowUserToResizeRows = False
        Me.dgvStep3_Adaptive.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep3_Adaptive.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvStep3_Adaptive.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStep3_Adaptive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep3_Adaptive.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStep3_Adaptive.EnableHeadersVisualStyles = False
        resources.ApplyResources(Me.dgvStep3_Adaptive, "dgvStep3_Adaptive")
        Me.dgvStep3_Adaptive.Name = "dgvStep3_Adaptive"
        Me.dgvStep3_Adaptive.ReadOnly = True
        Me.dgvStep3_Adaptive.RowTemplate.Height = 21
        Me.dgvStep3_Adaptive.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvStep3_Adaptive.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvStep3_Adaptive, CType(resources.GetObject("dgvStep3_Adaptive.ShowHelp"), Boolean))
        Me.dgvStep3_Adaptive.StandardTab = True
        Me.ToolTip1.SetToolTip(Me.dgvStep3_Adaptive, resources.GetString("dgvStep3_Adaptive.ToolTip"))
        '
        'gbxStep4_SelectCommand
        '
        Me.gbxStep4_SelectCommand.Controls.Add(Me.rbStep4_Outside)
        Me.gbxStep4_SelectCommand.Controls.Add(Me.rbStep4_Inside)
        resources.ApplyResources(Me.gbxStep4_SelectCommand, "gbxStep4_SelectCommand")
        Me.gbxStep4_SelectCommand.Name = "gbxStep4_SelectCommand"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep4_SelectCommand, CType(resources.GetObject("gbxStep4_SelectCommand.ShowHelp"), Boolean))
        Me.gbxStep4_SelectCommand.TabStop = False
        Me.ToolTip1.SetToolTip(Me.gbxStep4_SelectCommand, resources.GetString("gbxStep4_SelectCommand.ToolTip"))
        '
        'rbStep4_Outside
        '
        resources.ApplyResources(Me.rbStep4_Outside, "rbStep4_Outside")
        Me.rbStep4_Outside.Name = "rbStep4_Outside"
        Me.HelpProvider1.SetShowHelp(Me.rbStep4_Outside, CType(resources.GetObject("rbStep4_Outside.ShowHelp"), Boolean))
        Me.rbStep4_Outside.TabStop = True
        Me.rbStep4_Outside.UseVisualStyleBackColor = True
        '
        'rbStep4_Inside
        '
        resources.ApplyResources(Me.rbStep4_Inside, "rbStep4_Inside")
        Me.rbStep4_Inside.Checked = True
        Me.rbStep4_Inside.Name = "rbStep4_Inside"
        Me.HelpProvider1.SetShowHelp(Me.rbStep4_Inside, CType(resources.GetObject("rbStep4_Inside.ShowHelp"), Boolean))
        Me.rbStep4_Inside.TabStop = True
        Me.rbStep4_Inside.UseVisualStyleBackColor = True
        '
        'lblStep4_AccTime
        '
        resources.ApplyResources(Me.lblStep4_AccTime, "lblStep4_AccTime")
        Me.lblStep4_AccTime.Name = "lblStep4_AccTime"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_AccTime, CType(resources.GetObject("lblStep4_AccTime.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_AccTime, resources.GetString("lblStep4_AccTime.ToolTip"))
        '
        'lblStep4_Velocity
        '
        resources.ApplyResources(Me.lblStep4_Velocity, "lblStep4_Velocity")
        Me.lblStep4_Velocity.Name = "lblStep4_Velocity"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Velocity, CType(resources.GetObject("lblStep4_Velocity.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_Velocity, resources.GetString("lblStep4_Velocity.ToolTip"))
        '
        'lblStep4_Wait
        '
        resources.ApplyResources(Me.lblStep4_Wait, "lblStep4_Wait")
        Me.lblStep4_Wait.Name = "lblStep4_Wait"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Wait, CType(resources.GetObject("lblStep4_Wait.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_Wait, resources.GetString("lblStep4_Wait.ToolTip"))
        '
        'chkStep4_JogCcw
        '
        resources.ApplyResources(Me.chkStep4_JogCcw, "chkStep4_JogCcw")
        Me.chkStep4_JogCcw.AutoCheck = False
        Me.chkStep4_JogCcw.BackColor = System.Drawing.Color.DarkGray
        Me.chkStep4_JogCcw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStep4_JogCcw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStep4_JogCcw.Image = My.Resources.Resources.chkJogCcw
        Me.chkStep4_JogCcw.Name = "chkStep4_JogCcw"
        Me.HelpProvider1.SetShowHelp(Me.chkStep4_JogCcw, CType(resources.GetObject("chkStep4_JogCcw.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.chkStep4_JogCcw, resources.GetString("chkStep4_JogCcw.ToolTip"))
        Me.chkStep4_JogCcw.UseVisualStyleBackColor = False
        '
        'chkStep4_JogCw
        '
        resources.ApplyResources(Me.chkStep4_JogCw, "chkStep4_JogCw")
        Me.chkStep4_JogCw.AutoCheck = False
        Me.chkStep4_JogCw.BackColor = System.Drawing.Color.DarkGray
        Me.chkStep4_JogCw.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStep4_JogCw.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStep4_JogCw.Image = My.Resources.Resources.chkJogCw
        Me.chkStep4_JogCw.Name = "chkStep4_JogCw"
        Me.HelpProvider1.SetShowHelp(Me.chkStep4_JogCw, CType(resources.GetObject("chkStep4_JogCw.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.chkStep4_JogCw, resources.GetString("chkStep4_JogCw.ToolTip"))
        Me.chkStep4_JogCw.UseVisualStyleBackColor = False
        '
        'picStep4_Slider
        '
        resources.ApplyResources(Me.picStep4_Slider, "picStep4_Slider")
        Me.picStep4_Slider.Name = "picStep4_Slider"
        Me.HelpProvider1.SetShowHelp(Me.picStep4_Slider, CType(resources.GetObject("picStep4_Slider.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.picStep4_Slider, resources.GetString("picStep4_Slider.ToolTip"))
        '
        'lblStep4_Count
        '
        resources.ApplyResources(Me.lblStep4_Count, "lblStep4_Count")
        Me.lblStep4_Count.Name = "lblStep4_Count"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Count, CType(resources.GetObject("lblStep4_Count.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_Count, resources.GetString("lblStep4_Count.ToolTip"))
        '
        'lblStep4_Move
        '
        resources.ApplyResources(Me.lblStep4_Move, "lblStep4_Move")
        Me.lblStep4_Move.Name = "lblStep4_Move"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Move, CType(resources.GetObject("lblStep4_Move.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_Move, resources.GetString("lblStep4_Move.ToolTip"))
        '
        'lblStep4_Rotary
        '
        resources.ApplyResources(Me.lblStep4_Rotary, "lblStep4_Rotary")
        Me.lblStep4_Rotary.Name = "lblStep4_Rotary"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Rotary, CType(resources.GetObject("lblStep4_Rotary.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep4_Rotary, resources.GetString("lblStep4_Rotary.ToolTip"))
        '
        'btnStep4_Stop
        '
        Me.btnStep4_Stop.BackColor = System.Drawing.Color.Red
        Me.btnStep4_Stop.Image = My.Resources.Resources.btnStop
        resources.ApplyResources(Me.btnStep4_Stop, "btnStep4_Stop")
        Me.btnStep4_Stop.Name = "btnStep4_Stop"
        Me.HelpProvider1.SetShowHelp(Me.btnStep4_Stop, CType(resources.GetObject("btnStep4_Stop.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep4_Stop, resources.GetString("btnStep4_Stop.ToolTip"))
        Me.btnStep4_Stop.UseVisualStyleBackColor = False
        '
        'btnStep5_Stop
        '
        Me.btnStep5_Stop.BackColor = System.Drawing.Color.Red
        Me.btnStep5_Stop.Image = My.Resources.Resources.btnStop
        resources.ApplyResources(Me.btnStep5_Stop, "btnStep5_Stop")
        Me.btnStep5_Stop.Name = "btnStep5_Stop"
        Me.HelpProvider1.SetShowHelp(Me.btnStep5_Stop, CType(resources.GetObject("btnStep5_Stop.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep5_Stop, resources.GetString("btnStep5_Stop.ToolTip"))
        Me.btnStep5_Stop.UseVisualStyleBackColor = False
        '
        'tpStep5_Data_Cond
        '
        Me.tpStep5_Data_Cond.Controls.Add(Me.lblStep5_Data_Cond)
        Me.tpStep5_Data_Cond.Controls.Add(Me.lblStep5_Trial)
        Me.tpStep5_Data_Cond.Controls.Add(Me.dgvStep5)
        resources.ApplyResources(Me.tpStep5_Data_Cond, "tpStep5_Data_Cond")
        Me.tpStep5_Data_Cond.Name = "tpStep5_Data_Cond"
        Me.HelpProvider1.SetShowHelp(Me.tpStep5_Data_Cond, CType(resources.GetObject("tpStep5_Data_Cond.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.tpStep5_Data_Cond, resources.GetString("tpStep5_Data_Cond.ToolTip"))
        Me.tpStep5_Data_Cond.UseVisualStyleBackColor = True
        '
        'lblStep5_Data_Cond
        '
        resources.ApplyResources(Me.lblStep5_Data_Cond, "lblStep5_Data_Cond")
        Me.lblStep5_Data_Cond.Name = "lblStep5_Data_Cond"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Data_Cond, CType(resources.GetObject("lblStep5_Data_Cond.ShowHelp"), Boolean))
        '
        'lblStep5_Trial
        '
        resources.ApplyResources(Me.lblStep5_Trial, "lblStep5_Trial")
        Me.lblStep5_Trial.Name = "lblStep5_Trial"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Trial, CType(resources.GetObject("lblStep5_Trial.ShowHelp"), Boolean))
        '
        'dgvStep5
        '
        Me.dgvStep5.AllowUserToAddRows = False
        Me.dgvStep5.AllowUserToDeleteRows = False
        Me.dgvStep5.AllowUserToResizeColumns = False
        Me.dgvStep5.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep5, "dgvStep5")
        Me.dgvStep5.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep5.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep5.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep5.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCSelect, Me.dgvCSuggest, Me.dgvCRigidity, Me.dgvCMode, Me.dgvCPattern, Me.dgvCIndex1, Me.dgvCIndex2, Me.dgvCIndex3, Me.dgvCIndex4})
        Me.dgvStep5.MultiSelect = False
        Me.dgvStep5.Name = "dgvStep5"
        Me.dgvStep5.RowHeadersVisible = False
        Me.dgvStep5.RowTemplate.Height = 21
        Me.dgvStep5.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvStep5, CType(resources.GetObject("dgvStep5.ShowHelp"), Boolean))
        Me.dgvStep5.StandardTab = True
        Me.dgvStep5.TabStop = False
        '
        'dgvCSelect
        '
        Me.dgvCSelect.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCSelect, "dgvCSelect")
        Me.dgvCSelect.Name = "dgvCSelect"
        '
        'dgvCSuggest
        '
        Me.dgvCSuggest.FillWeight = 150.0!
        resources.ApplyResources(Me.dgvCSuggest, "dgvCSuggest")
        Me.dgvCSuggest.Name = "dgvCSuggest"
        Me.dgvCSuggest.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCRigidity
        '
        Me.dgvCRigidity.FillWeight = 63.0!
        resources.ApplyResources(Me.dgvCRigidity, "dgvCRigidity")
        Me.dgvCRigidity.Name = "dgvCRigidity"
        Me.dgvCRigidity.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCMode
        '
        Me.dgvCMode.FillWeight = 58.0!
        resources.ApplyResources(Me.dgvCMode, "dgvCMode")
        Me.dgvCMode.Name = "dgvCMode"
        Me.dgvCMode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCPattern
        '
        Me.dgvCPattern.FillWeight = 110.0!
        resources.ApplyResources(Me.dgvCPattern, "dgvCPattern")
        Me.dgvCPattern.Name = "dgvCPattern"
        Me.dgvCPattern.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex1
        '
        Me.dgvCIndex1.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex1, "dgvCIndex1")
        Me.dgvCIndex1.Name = "dgvCIndex1"
        Me.dgvCIndex1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex2
        '
        Me.dgvCIndex2.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex2, "dgvCIndex2")
        Me.dgvCIndex2.Name = "dgvCIndex2"
        Me.dgvCIndex2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex3
        '
        Me.dgvCIndex3.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex3, "dgvCIndex3")
        Me.dgvCIndex3.Name = "dgvCIndex3"
        Me.dgvCIndex3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgvCIndex4
        '
        Me.dgvCIndex4.FillWeight = 117.0!
        resources.ApplyResources(Me.dgvCIndex4, "dgvCIndex4")
        Me.dgvCIndex4.Name = "dgvCIndex4"
        Me.dgvCIndex4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tpStep5_Data_Setting
        '
        Me.tpStep5_Data_Setting.Controls.Add(Me.lblStep5_Data_Setting)
        Me.tpStep5_Data_Setting.Controls.Add(Me.lblStep5_Index)
        Me.tpStep5_Data_Setting.Controls.Add(Me.lblStep5_Ext)
        Me.tpStep5_Data_Setting.Controls.Add(Me.lblStep5_Sort)
        Me.tpStep5_Data_Setting.Controls.Add(Me.lblStep5_Limit)
        Me.tpStep5_Data_Setting.Controls.Add(Me.tlpStep5_Condition)
        resources.ApplyResources(Me.tpStep5_Data_Setting, "tpStep5_Data_Setting")
        Me.tpStep5_Data_Setting.Name = "tpStep5_Data_Setting"
        Me.HelpProvider1.SetShowHelp(Me.tpStep5_Data_Setting, CType(resources.GetObject("tpStep5_Data_Setting.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.tpStep5_Data_Setting, resources.GetString("tpStep5_Data_Setting.ToolTip"))
        Me.tpStep5_Data_Setting.UseVisualStyleBackColor = True
        '
        'lblStep5_Data_Setting
        '
        resources.ApplyResources(Me.lblStep5_Data_Setting, "lblStep5_Data_Setting")
        Me.lblStep5_Data_Setting.Name = "lblStep5_Data_Setting"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Data_Setting, CType(resources.GetObject("lblStep5_Data_Setting.ShowHelp"), Boolean))
        '
        'lblStep5_Index
        '
        resources.ApplyResources(Me.lblStep5_Index, "lblStep5_Index")
        Me.lblStep5_Index.Name = "lblStep5_Index"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Index, CType(resources.GetObject("lblStep5_Index.ShowHelp"), Boolean))
        '
        'lblStep5_Ext
        '
        resources.ApplyResources(Me.lblStep5_Ext, "lblStep5_Ext")
        Me.lblStep5_Ext.Name = "lblStep5_Ext"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Ext, CType(resources.GetObject("lblStep5_Ext.ShowHelp"), Boolean))
        '
        'lblStep5_Sort
        '
        resources.ApplyResources(Me.lblStep5_Sort, "lblStep5_Sort")
        Me.lblStep5_Sort.Name = "lblStep5_Sort"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Sort, CType(resources.GetObject("lblStep5_Sort.ShowHelp"), Boolean))
        '
        'lblStep5_Limit
        '
        resources.ApplyResources(Me.lblStep5_Limit, "lblStep5_Limit")
        Me.lblStep5_Limit.Name = "lblStep5_Limit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Limit, CType(resources.GetObject("lblStep5_Limit.ShowHelp"), Boolean))
        '
        'tlpStep5_Condition
        '
        resources.ApplyResources(Me.tlpStep5_Condition, "tlpStep5_Condition")
        Me.tlpStep5_Condition.Controls.Add(Me.cobStep5_Index1, 0, 0)
        Me.tlpStep5_Condition.Controls.Add(Me.pnlStep5_Index1, 0, 1)
        Me.tlpStep5_Condition.Controls.Add(Me.cobStep5_Index2, 1, 0)
        Me.tlpStep5_Condition.Controls.Add(Me.pnlStep5_Index2, 1, 1)
        Me.tlpStep5_Condition.Controls.Add(Me.cobStep5_Index3, 2, 0)
        Me.tlpStep5_Condition.Controls.Add(Me.pnlStep5_Index3, 2, 1)
        Me.tlpStep5_Condition.Controls.Add(Me.cobStep5_Index4, 3, 0)
        Me.tlpStep5_Condition.Controls.Add(Me.pnlStep5_Index4, 3, 1)
        Me.tlpStep5_Condition.Name = "tlpStep5_Condition"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep5_Condition, CType(resources.GetObject("tlpStep5_Condition.ShowHelp"), Boolean))
        '
        'cobStep5_Index1
        '
        resources.ApplyResources(Me.cobStep5_Index1, "cobStep5_Index1")
        Me.cobStep5_Index1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Index1.FormattingEnabled = True
        Me.cobStep5_Index1.Name = "cobStep5_Index1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Index1, CType(resources.GetObject("cobStep5_Index1.ShowHelp"), Boolean))
        '
        'pnlStep5_Index1
        '
        Me.pnlStep5_Index1.Controls.Add(Me.cobStep5_Ext1)
        Me.pnlStep5_Index1.Controls.Add(Me.cobStep5_Sort1)
        Me.pnlStep5_Index1.Controls.Add(Me.nudStep5_LimVal1)
        Me.pnlStep5_Index1.Controls.Add(Me.cobStep5_LimCond1)
        resources.ApplyResources(Me.pnlStep5_Index1, "pnlStep5_Index1")
        Me.pnlStep5_Index1.Name = "pnlStep5_Index1"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5_Index1, CType(resources.GetObject("pnlStep5_Index1.ShowHelp"), Boolean))
        '
        'cobStep5_Ext1
        '
        resources.ApplyResources(Me.cobStep5_Ext1, "cobStep5_Ext1")
        Me.cobStep5_Ext1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Ext1.FormattingEnabled = True
        Me.cobStep5_Ext1.Name = "cobStep5_Ext1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Ext1, CType(resources.GetObject("cobStep5_Ext1.ShowHelp"), Boolean))
        '
        'cobStep5_Sort1
        '
        resources.ApplyResources(Me.cobStep5_Sort1, "cobStep5_Sort1")
        Me.cobStep5_Sort1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Sort1.FormattingEnabled = True
        Me.cobStep5_Sort1.Name = "cobStep5_Sort1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Sort1, CType(resources.GetObject("cobStep5_Sort1.ShowHelp"), Boolean))
        '
        'nudStep5_LimVal1
        '
        resources.ApplyResources(Me.nudStep5_LimVal1, "nudStep5_LimVal1")
        Me.nudStep5_LimVal1.Name = "nudStep5_LimVal1"
        Me.HelpProvider1.SetShowHelp(Me.nudStep5_LimVal1, CType(resources.GetObject("nudStep5_LimVal1.ShowHelp"), Boolean))
        '
        'cobStep5_LimCond1
        '
        resources.ApplyResources(Me.cobStep5_LimCond1, "cobStep5_LimCond1")
        Me.cobStep5_LimCond1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_LimCond1.FormattingEnabled = True
        Me.cobStep5_LimCond1.Name = "cobStep5_LimCond1"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_LimCond1, CType(resources.GetObject("cobStep5_LimCond1.ShowHelp"), Boolean))
        '
        'cobStep5_Index2
        '
        resources.ApplyResources(Me.cobStep5_Index2, "cobStep5_Index2")
        Me.cobStep5_Index2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Index2.FormattingEnabled = True
        Me.cobStep5_Index2.Name = "cobStep5_Index2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Index2, CType(resources.GetObject("cobStep5_Index2.ShowHelp"), Boolean))
        '
        'pnlStep5_Index2
        '
        Me.pnlStep5_Index2.Controls.Add(Me.cobStep5_Ext2)
        Me.pnlStep5_Index2.Controls.Add(Me.cobStep5_Sort2)
        Me.pnlStep5_Index2.Controls.Add(Me.nudStep5_LimVal2)
        Me.pnlStep5_Index2.Controls.Add(Me.cobStep5_LimCond2)
        resources.ApplyResources(Me.pnlStep5_Index2, "pnlStep5_Index2")
        Me.pnlStep5_Index2.Name = "pnlStep5_Index2"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5_Index2, CType(resources.GetObject("pnlStep5_Index2.ShowHelp"), Boolean))
        '
        'cobStep5_Ext2
        '
        resources.ApplyResources(Me.cobStep5_Ext2, "cobStep5_Ext2")
        Me.cobStep5_Ext2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Ext2.FormattingEnabled = True
        Me.cobStep5_Ext2.Name = "cobStep5_Ext2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Ext2, CType(resources.GetObject("cobStep5_Ext2.ShowHelp"), Boolean))
        '
        'cobStep5_Sort2
        '
        resources.ApplyResources(Me.cobStep5_Sort2, "cobStep5_Sort2")
        Me.cobStep5_Sort2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Sort2.FormattingEnabled = True
        Me.cobStep5_Sort2.Name = "cobStep5_Sort2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Sort2, CType(resources.GetObject("cobStep5_Sort2.ShowHelp"), Boolean))
        '
        'nudStep5_LimVal2
        '
        resources.ApplyResources(Me.nudStep5_LimVal2, "nudStep5_LimVal2")
        Me.nudStep5_LimVal2.Name = "nudStep5_LimVal2"
        Me.HelpProvider1.SetShowHelp(Me.nudStep5_LimVal2, CType(resources.GetObject("nudStep5_LimVal2.ShowHelp"), Boolean))
        '
        'cobStep5_LimCond2
        '
        resources.ApplyResources(Me.cobStep5_LimCond2, "cobStep5_LimCond2")
        Me.cobStep5_LimCond2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_LimCond2.FormattingEnabled = True
        Me.cobStep5_LimCond2.Name = "cobStep5_LimCond2"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_LimCond2, CType(resources.GetObject("cobStep5_LimCond2.ShowHelp"), Boolean))
        '
        'cobStep5_Index3
        '
        resources.ApplyResources(Me.cobStep5_Index3, "cobStep5_Index3")
        Me.cobStep5_Index3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Index3.FormattingEnabled = True
        Me.cobStep5_Index3.Name = "cobStep5_Index3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Index3, CType(resources.GetObject("cobStep5_Index3.ShowHelp"), Boolean))
        '
        'pnlStep5_Index3
        '
        Me.pnlStep5_Index3.Controls.Add(Me.cobStep5_Ext3)
        Me.pnlStep5_Index3.Controls.Add(Me.cobStep5_Sort3)
        Me.pnlStep5_Index3.Controls.Add(Me.nudStep5_LimVal3)
        Me.pnlStep5_Index3.Controls.Add(Me.cobStep5_LimCond3)
        resources.ApplyResources(Me.pnlStep5_Index3, "pnlStep5_Index3")
        Me.pnlStep5_Index3.Name = "pnlStep5_Index3"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5_Index3, CType(resources.GetObject("pnlStep5_Index3.ShowHelp"), Boolean))
        '
        'cobStep5_Ext3
        '
        resources.ApplyResources(Me.cobStep5_Ext3, "cobStep5_Ext3")
        Me.cobStep5_Ext3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Ext3.FormattingEnabled = True
        Me.cobStep5_Ext3.Name = "cobStep5_Ext3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Ext3, CType(resources.GetObject("cobStep5_Ext3.ShowHelp"), Boolean))
        '
        'cobStep5_Sort3
        '
        resources.ApplyResources(Me.cobStep5_Sort3, "cobStep5_Sort3")
        Me.cobStep5_Sort3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Sort3.FormattingEnabled = True
        Me.cobStep5_Sort3.Name = "cobStep5_Sort3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Sort3, CType(resources.GetObject("cobStep5_Sort3.ShowHelp"), Boolean))
        '
        'nudStep5_LimVal3
        '
        resources.ApplyResources(Me.nudStep5_LimVal3, "nudStep5_LimVal3")
        Me.nudStep5_LimVal3.Name = "nudStep5_LimVal3"
        Me.HelpProvider1.SetShowHelp(Me.nudStep5_LimVal3, CType(resources.GetObject("nudStep5_LimVal3.ShowHelp"), Boolean))
        '
        'cobStep5_LimCond3
        '
        resources.ApplyResources(Me.cobStep5_LimCond3, "cobStep5_LimCond3")
        Me.cobStep5_LimCond3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_LimCond3.FormattingEnabled = True
        Me.cobStep5_LimCond3.Name = "cobStep5_LimCond3"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_LimCond3, CType(resources.GetObject("cobStep5_LimCond3.ShowHelp"), Boolean))
        '
        'cobStep5_Index4
        '
        resources.ApplyResources(Me.cobStep5_Index4, "cobStep5_Index4")
        Me.cobStep5_Index4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Index4.FormattingEnabled = True
        Me.cobStep5_Index4.Name = "cobStep5_Index4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Index4, CType(resources.GetObject("cobStep5_Index4.ShowHelp"), Boolean))
        '
        'pnlStep5_Index4
        '
        Me.pnlStep5_Index4.Controls.Add(Me.cobStep5_Ext4)
        Me.pnlStep5_Index4.Controls.Add(Me.cobStep5_Sort4)
        Me.pnlStep5_Index4.Controls.Add(Me.nudStep5_LimVal4)
        Me.pnlStep5_Index4.Controls.Add(Me.cobStep5_LimCond4)
        resources.ApplyResources(Me.pnlStep5_Index4, "pnlStep5_Index4")
        Me.pnlStep5_Index4.Name = "pnlStep5_Index4"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5_Index4, CType(resources.GetObject("pnlStep5_Index4.ShowHelp"), Boolean))
        '
        'cobStep5_Ext4
        '
        resources.ApplyResources(Me.cobStep5_Ext4, "cobStep5_Ext4")
        Me.cobStep5_Ext4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Ext4.FormattingEnabled = True
        Me.cobStep5_Ext4.Name = "cobStep5_Ext4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Ext4, CType(resources.GetObject("cobStep5_Ext4.ShowHelp"), Boolean))
        '
        'cobStep5_Sort4
        '
        resources.ApplyResources(Me.cobStep5_Sort4, "cobStep5_Sort4")
        Me.cobStep5_Sort4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Sort4.FormattingEnabled = True
        Me.cobStep5_Sort4.Name = "cobStep5_Sort4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Sort4, CType(resources.GetObject("cobStep5_Sort4.ShowHelp"), Boolean))
        '
        'nudStep5_LimVal4
        '
        resources.ApplyResources(Me.nudStep5_LimVal4, "nudStep5_LimVal4")
        Me.nudStep5_LimVal4.Name = "nudStep5_LimVal4"
        Me.HelpProvider1.SetShowHelp(Me.nudStep5_LimVal4, CType(resources.GetObject("nudStep5_LimVal4.ShowHelp"), Boolean))
        '
        'cobStep5_LimCond4
        '
        resources.ApplyResources(Me.cobStep5_LimCond4, "cobStep5_LimCond4")
        Me.cobStep5_LimCond4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_LimCond4.FormattingEnabled = True
        Me.cobStep5_LimCond4.Name = "cobStep5_LimCond4"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_LimCond4, CType(resources.GetObject("cobStep5_LimCond4.ShowHelp"), Boolean))
        '
        'btnStep2_Reset
        '
        Me.btnStep2_Reset.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep2_Reset.Image = My.Resources.Resources.btnReset
        resources.ApplyResources(Me.btnStep2_Reset, "btnStep2_Reset")
        Me.btnStep2_Reset.Name = "btnStep2_Reset"
        Me.HelpProvider1.SetShowHelp(Me.btnStep2_Reset, CType(resources.GetObject("btnStep2_Reset.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep2_Reset, resources.GetString("btnStep2_Reset.ToolTip"))
        Me.btnStep2_Reset.UseVisualStyleBackColor = False
        '
        'btnStep3_Reset
        '
        Me.btnStep3_Reset.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep3_Reset.Image = My.Resources.Resources.btnReset
        resources.ApplyResources(Me.btnStep3_Reset, "btnStep3_Reset")
        Me.btnStep3_Reset.Name = "btnStep3_Reset"
        Me.HelpProvider1.SetShowHelp(Me.btnStep3_Reset, CType(resources.GetObject("btnStep3_Reset.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep3_Reset, resources.GetString("btnStep3_Reset.ToolTip"))
        Me.btnStep3_Reset.UseVisualStyleBackColor = False
        '
        'btnStep4_Reset
        '
        Me.btnStep4_Reset.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep4_Reset.Image = My.Resources.Resources.btnReset
        resources.ApplyResources(Me.btnStep4_Reset, "btnStep4_Reset")
        Me.btnStep4_Reset.Name = "btnStep4_Reset"
        Me.HelpProvider1.SetShowHelp(Me.btnStep4_Reset, CType(resources.GetObject("btnStep4_Reset.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep4_Reset, resources.GetString("btnStep4_Reset.ToolTip"))
        Me.btnStep4_Reset.UseVisualStyleBackColor = False
        '
        'tpStep5_Data_Manual
        '
        Me.tpStep5_Data_Manual.Controls.Add(Me.dgvStep5_Manual)
        Me.tpStep5_Data_Manual.Controls.Add(Me.lblStep5_Data_Manual)
        Me.tpStep5_Data_Manual.Controls.Add(Me.btnStep5_Send)
        Me.tpStep5_Data_Manual.Controls.Add(Me.cobStep5_Manual_Index)
        Me.tpStep5_Data_Manual.Controls.Add(Me.cobStep5_Manual_Ext)
        Me.tpStep5_Data_Manual.Controls.Add(Me.dgvStep5_Legend)
        resources.ApplyResources(Me.tpStep5_Data_Manual, "tpStep5_Data_Manual")
        Me.tpStep5_Data_Manual.Name = "tpStep5_Data_Manual"
        Me.HelpProvider1.SetShowHelp(Me.tpStep5_Data_Manual, CType(resources.GetObject("tpStep5_Data_Manual.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.tpStep5_Data_Manual, resources.GetString("tpStep5_Data_Manual.ToolTip"))
        Me.tpStep5_Data_Manual.UseVisualStyleBackColor = True
        '
        'dgvStep5_Manual
        '
        Me.dgvStep5_Manual.AllowUserToAddRows = False
        Me.dgvStep5_Manual.AllowUserToDeleteRows = False
        Me.dgvStep5_Manual.AllowUserToResizeColumns = False
        Me.dgvStep5_Manual.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep5_Manual, "dgvStep5_Manual")
        Me.dgvStep5_Manual.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep5_Manual.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep5_Manual.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep5_Manual.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.dgvCResponse})
        Me.dgvStep5_Manual.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStep5_Manual.Name = "dgvStep5_Manual"
        Me.dgvStep5_Manual.ReadOnly = True
        Me.dgvStep5_Manual.RowHeadersVisible = False
        Me.dgvStep5_Manual.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvStep5_Manual.RowTemplate.Height = 21
        Me.dgvStep5_Manual.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvStep5_Manual, CType(resources.GetObject("dgvStep5_Manual.ShowHelp"), Boolean))
        '
        'dgvCResponse
        '
        resources.ApplyResources(Me.dgvCResponse, "dgvCResponse")
        Me.dgvCResponse.Name = "dgvCResponse"
        Me.dgvCResponse.ReadOnly = True
        '
        'lblStep5_Data_Manual
        '
        resources.ApplyResources(Me.lblStep5_Data_Manual, "lblStep5_Data_Manual")
        Me.lblStep5_Data_Manual.Name = "lblStep5_Data_Manual"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Data_Manual, CType(resources.GetObject("lblStep5_Data_Manual.ShowHelp"), Boolean))
        '
        'btnStep5_Send
        '
        resources.ApplyResources(Me.btnStep5_Send, "btnStep5_Send")
        Me.btnStep5_Send.Name = "btnStep5_Send"
        Me.HelpProvider1.SetShowHelp(Me.btnStep5_Send, CType(resources.GetObject("btnStep5_Send.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep5_Send, resources.GetString("btnStep5_Send.ToolTip"))
        Me.btnStep5_Send.UseVisualStyleBackColor = True
        '
        'cobStep5_Manual_Index
        '
        Me.cobStep5_Manual_Index.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Manual_Index.FormattingEnabled = True
        resources.ApplyResources(Me.cobStep5_Manual_Index, "cobStep5_Manual_Index")
        Me.cobStep5_Manual_Index.Name = "cobStep5_Manual_Index"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Manual_Index, CType(resources.GetObject("cobStep5_Manual_Index.ShowHelp"), Boolean))
        '
        'cobStep5_Manual_Ext
        '
        Me.cobStep5_Manual_Ext.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep5_Manual_Ext.FormattingEnabled = True
        resources.ApplyResources(Me.cobStep5_Manual_Ext, "cobStep5_Manual_Ext")
        Me.cobStep5_Manual_Ext.Name = "cobStep5_Manual_Ext"
        Me.HelpProvider1.SetShowHelp(Me.cobStep5_Manual_Ext, CType(resources.GetObject("cobStep5_Manual_Ext.ShowHelp"), Boolean))
        '
        'dgvStep5_Legend
        '
        Me.dgvStep5_Legend.AllowUserToAddRows = False
        Me.dgvStep5_Legend.AllowUserToDeleteRows = False
        Me.dgvStep5_Legend.AllowUserToResizeColumns = False
        Me.dgvStep5_Legend.AllowUserToResizeRows = False
        Me.dgvStep5_Legend.BackgroundColor = System.Drawing.SystemColors.Control
        Me.dgvStep5_Legend.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgvStep5_Legend.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.None
        Me.dgvStep5_Legend.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep5_Legend.ColumnHeadersVisible = False
        Me.dgvStep5_Legend.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.dgvStep5_Legend, "dgvStep5_Legend")
        Me.dgvStep5_Legend.Name = "dgvStep5_Legend"
        Me.dgvStep5_Legend.ReadOnly = True
        Me.dgvStep5_Legend.RowHeadersVisible = False
        Me.dgvStep5_Legend.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvStep5_Legend.RowTemplate.Height = 21
        Me.dgvStep5_Legend.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.HelpProvider1.SetShowHelp(Me.dgvStep5_Legend, CType(resources.GetObject("dgvStep5_Legend.ShowHelp"), Boolean))
        Me.dgvStep5_Legend.StandardTab = True
        '
        'btnStep5_Option
        '
        resources.ApplyResources(Me.btnStep5_Option, "btnStep5_Option")
        Me.btnStep5_Option.Name = "btnStep5_Option"
        Me.HelpProvider1.SetShowHelp(Me.btnStep5_Option, CType(resources.GetObject("btnStep5_Option.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep5_Option, resources.GetString("btnStep5_Option.ToolTip"))
        Me.btnStep5_Option.UseVisualStyleBackColor = True
        '
        'btnStep2_OFF
        '
        resources.ApplyResources(Me.btnStep2_OFF, "btnStep2_OFF")
        Me.btnStep2_OFF.BackColor = System.Drawing.Color.Red
        Me.btnStep2_OFF.Image = My.Resources.Resources.btnSrvOFF
        Me.btnStep2_OFF.Name = "btnStep2_OFF"
        Me.HelpProvider1.SetShowHelp(Me.btnStep2_OFF, CType(resources.GetObject("btnStep2_OFF.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep2_OFF, resources.GetString("btnStep2_OFF.ToolTip"))
        Me.btnStep2_OFF.UseVisualStyleBackColor = False
        '
        'btnStep3_OFF
        '
        resources.ApplyResources(Me.btnStep3_OFF, "btnStep3_OFF")
        Me.btnStep3_OFF.BackColor = System.Drawing.Color.Red
        Me.btnStep3_OFF.Image = My.Resources.Resources.btnSrvOFF
        Me.btnStep3_OFF.Name = "btnStep3_OFF"
        Me.HelpProvider1.SetShowHelp(Me.btnStep3_OFF, CType(resources.GetObject("btnStep3_OFF.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep3_OFF, resources.GetString("btnStep3_OFF.ToolTip"))
        Me.btnStep3_OFF.UseVisualStyleBackColor = False
        '
        'btnStep4_OFF
        '
        resources.ApplyResources(Me.btnStep4_OFF, "btnStep4_OFF")
        Me.btnStep4_OFF.BackColor = System.Drawing.Color.Red
        Me.btnStep4_OFF.Image = My.Resources.Resources.btnSrvOFF
        Me.btnStep4_OFF.Name = "btnStep4_OFF"
        Me.HelpProvider1.SetShowHelp(Me.btnStep4_OFF, CType(resources.GetObject("btnStep4_OFF.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.btnStep4_OFF, resources.GetString("btnStep4_OFF.ToolTip"))
        Me.btnStep4_OFF.UseVisualStyleBackColor = False
        '
        'lblStep3_FirTime
        '
        resources.ApplyResources(Me.lblStep3_FirTime, "lblStep3_FirTime")
        Me.lblStep3_FirTime.Name = "lblStep3_FirTime"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_FirTime, CType(resources.GetObject("lblStep3_FirTime.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep3_FirTime, resources.GetString("lblStep3_FirTime.ToolTip"))
        '
        'lblStep5_Count
        '
        resources.ApplyResources(Me.lblStep5_Count, "lblStep5_Count")
        Me.lblStep5_Count.Name = "lblStep5_Count"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Count, CType(resources.GetObject("lblStep5_Count.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep5_Count, resources.GetString("lblStep5_Count.ToolTip"))
        '
        'lblStep1_Level
        '
        resources.ApplyResources(Me.lblStep1_Level, "lblStep1_Level")
        Me.lblStep1_Level.Name = "lblStep1_Level"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Level, CType(resources.GetObject("lblStep1_Level.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.lblStep1_Level, resources.GetString("lblStep1_Level.ToolTip"))
        '
        'cbxStep1_Suppresion
        '
        resources.ApplyResources(Me.cbxStep1_Suppresion, "cbxStep1_Suppresion")
        Me.cbxStep1_Suppresion.Name = "cbxStep1_Suppresion"
        Me.HelpProvider1.SetShowHelp(Me.cbxStep1_Suppresion, CType(resources.GetObject("cbxStep1_Suppresion.ShowHelp"), Boolean))
        Me.ToolTip1.SetToolTip(Me.cbxStep1_Suppresion, resources.GetString("cbxStep1_Suppresion.ToolTip"))
        Me.cbxStep1_Suppresion.UseVisualStyleBackColor = True
        '
        'nudStep1_Level
        '
        resources.ApplyResources(Me.nudStep1_Level, "nudStep1_Level")
        Me.nudStep1_Level.Name = "nudStep1_Level"
        Me.HelpProvider1.SetShowHelp(Me.nudStep1_Level, CType(resources.GetObject("nudStep1_Level.ShowHelp"), Boolean))
        '
        'nudStep2_AccTime
        '
        resources.ApplyResources(Me.nudStep2_AccTime, "nudStep2_AccTime")
        Me.nudStep2_AccTime.Name = "nudStep2_AccTime"
        Me.HelpProvider1.SetShowHelp(Me.nudStep2_AccTime, CType(resources.GetObject("nudStep2_AccTime.ShowHelp"), Boolean))
        '
        'nudStep2_Velocity
        '
        resources.ApplyResources(Me.nudStep2_Velocity, "nudStep2_Velocity")
        Me.nudStep2_Velocity.Name = "nudStep2_Velocity"
        Me.HelpProvider1.SetShowHelp(Me.nudStep2_Velocity, CType(resources.GetObject("nudStep2_Velocity.ShowHelp"), Boolean))
        '
        'nudStep4_Wait
        '
        resources.ApplyResources(Me.nudStep4_Wait, "nudStep4_Wait")
        Me.nudStep4_Wait.Name = "nudStep4_Wait"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_Wait, CType(resources.GetObject("nudStep4_Wait.ShowHelp"), Boolean))
        '
        'nudStep4_Velocity
        '
        resources.ApplyResources(Me.nudStep4_Velocity, "nudStep4_Velocity")
        Me.nudStep4_Velocity.Name = "nudStep4_Velocity"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_Velocity, CType(resources.GetObject("nudStep4_Velocity.ShowHelp"), Boolean))
        '
        'nudStep4_AccTime
        '
        resources.ApplyResources(Me.nudStep4_AccTime, "nudStep4_AccTime")
        Me.nudStep4_AccTime.Name = "nudStep4_AccTime"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_AccTime, CType(resources.GetObject("nudStep4_AccTime.ShowHelp"), Boolean))
        '
        'nudStep3_FirTime
        '
        resources.ApplyResources(Me.nudStep3_FirTime, "nudStep3_FirTime")
        Me.nudStep3_FirTime.Name = "nudStep3_FirTime"
        Me.HelpProvider1.SetShowHelp(Me.nudStep3_FirTime, CType(resources.GetObject("nudStep3_FirTime.ShowHelp"), Boolean))
        '
        'nudStep4_Rotary
        '
        resources.ApplyResources(Me.nudStep4_Rotary, "nudStep4_Rotary")
        Me.nudStep4_Rotary.Name = "nudStep4_Rotary"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_Rotary, CType(resources.GetObject("nudStep4_Rotary.ShowHelp"), Boolean))
        '
        'nudStep3_Count
        '
        resources.ApplyResources(Me.nudStep3_Count, "nudStep3_Count")
        Me.nudStep3_Count.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudStep3_Count.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStep3_Count.Name = "nudStep3_Count"
        Me.HelpProvider1.SetShowHelp(Me.nudStep3_Count, CType(resources.GetObject("nudStep3_Count.ShowHelp"), Boolean))
        Me.nudStep3_Count.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudStep4_Count
        '
        resources.ApplyResources(Me.nudStep4_Count, "nudStep4_Count")
        Me.nudStep4_Count.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudStep4_Count.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStep4_Count.Name = "nudStep4_Count"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_Count, CType(resources.GetObject("nudStep4_Count.ShowHelp"), Boolean))
        Me.nudStep4_Count.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nudStep5_Count
        '
        resources.ApplyResources(Me.nudStep5_Count, "nudStep5_Count")
        Me.nudStep5_Count.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStep5_Count.Name = "nudStep5_Count"
        Me.HelpProvider1.SetShowHelp(Me.nudStep5_Count, CType(resources.GetObject("nudStep5_Count.ShowHelp"), Boolean))
        Me.nudStep5_Count.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkStep5_Start
        '
        resources.ApplyResources(Me.chkStep5_Start, "chkStep5_Start")
        Me.chkStep5_Start.BackColor = System.Drawing.Color.LimeGreen
        Me.chkStep5_Start.Image = My.Resources.Resources.chkStop1
        Me.chkStep5_Start.Name = "chkStep5_Start"
        Me.HelpProvider1.SetShowHelp(Me.chkStep5_Start, CType(resources.GetObject("chkStep5_Start.ShowHelp"), Boolean))
        Me.chkStep5_Start.UseVisualStyleBackColor = False
        '
        'chkStep2_Start
        '
        resources.ApplyResources(Me.chkStep2_Start, "chkStep2_Start")
        Me.chkStep2_Start.AutoCheck = False
        Me.chkStep2_Start.BackColor = System.Drawing.Color.LimeGreen
        Me.chkStep2_Start.FlatAppearance.CheckedBackColor = System.Drawing.Color.Silver
        Me.chkStep2_Start.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.chkStep2_Start.Image = My.Resources.Resources.chkStop1
        Me.chkStep2_Start.Name = "chkStep2_Start"
        Me.HelpProvider1.SetShowHelp(Me.chkStep2_Start, CType(resources.GetObject("chkStep2_Start.ShowHelp"), Boolean))
        Me.chkStep2_Start.UseVisualStyleBackColor = False
        '
        'chkStep3_Start
        '
        resources.ApplyResources(Me.chkStep3_Start, "chkStep3_Start")
        Me.chkStep3_Start.BackColor = System.Drawing.Color.LimeGreen
        Me.chkStep3_Start.Image = My.Resources.Resources.chkStop1
        Me.chkStep3_Start.Name = "chkStep3_Start"
        Me.HelpProvider1.SetShowHelp(Me.chkStep3_Start, CType(resources.GetObject("chkStep3_Start.ShowHelp"), Boolean))
        Me.chkStep3_Start.UseVisualStyleBackColor = False
        '
        'chkStep4_Start
        '
        resources.ApplyResources(Me.chkStep4_Start, "chkStep4_Start")
        Me.chkStep4_Start.BackColor = System.Drawing.Color.LimeGreen
        Me.chkStep4_Start.Image = My.Resources.Resources.chkStop1
        Me.chkStep4_Start.Name = "chkStep4_Start"
        Me.HelpProvider1.SetShowHelp(Me.chkStep4_Start, CType(resources.GetObject("chkStep4_Start.ShowHelp"), Boolean))
        Me.chkStep4_Start.UseVisualStyleBackColor = False
        '
        'dgvStep5_Index
        '
        Me.dgvStep5_Index.AllowUserToAddRows = False
        Me.dgvStep5_Index.AllowUserToDeleteRows = False
        Me.dgvStep5_Index.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep5_Index, "dgvStep5_Index")
        Me.dgvStep5_Index.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep5_Index.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvStep5_Index.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStep5_Index.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvStep5_Index.EnableHeadersVisualStyles = False
        Me.dgvStep5_Index.Name = "dgvStep5_Index"
        Me.dgvStep5_Index.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dgvStep5_Index.RowTemplate.Height = 21
        Me.dgvStep5_Index.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvStep5_Index.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvStep5_Index, CType(resources.GetObject("dgvStep5_Index.ShowHelp"), Boolean))
        Me.dgvStep5_Index.StandardTab = True
        '
        'MainMenu1
        '
        resources.ApplyResources(Me.MainMenu1, "MainMenu1")
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFil})
        Me.MainMenu1.Name = "MainMenu1"
        Me.HelpProvider1.SetShowHelp(Me.MainMenu1, CType(resources.GetObject("MainMenu1.ShowHelp"), Boolean))
        '
        'MnuFil
        '
        Me.MnuFil.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZon, Me.MnuTenSou, Me.MenuScreen})
        Me.MnuFil.MergeAction = System.Windows.Forms.MergeAction.MatchOnly
        Me.MnuFil.Name = "MnuFil"
        resources.ApplyResources(Me.MnuFil, "MnuFil")
        '
        'MnuHoZon
        '
        Me.MnuHoZon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHoZonDat})
        Me.MnuHoZon.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuHoZon.MergeIndex = 0
        Me.MnuHoZon.Name = "MnuHoZon"
        resources.ApplyResources(Me.MnuHoZon, "MnuHoZon")
        '
        'MnuHoZonDat
        '
        Me.MnuHoZonDat.Name = "MnuHoZonDat"
        resources.ApplyResources(Me.MnuHoZonDat, "MnuHoZonDat")
        '
        'MnuTenSou
        '
        Me.MnuTenSou.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MnuTenSou.MergeIndex = 1
        Me.MnuTenSou.Name = "MnuTenSou"
        resources.ApplyResources(Me.MnuTenSou, "MnuTenSou")
        '
        'MenuScreen
        '
        Me.MenuScreen.MergeAction = System.Windows.Forms.MergeAction.Insert
        Me.MenuScreen.MergeIndex = 3
        Me.MenuScreen.Name = "MenuScreen"
        resources.ApplyResources(Me.MenuScreen, "MenuScreen")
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
        Me.PicArrow1.Image = My.Resources.Resources.StepArrow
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
        Me.PicArrow2.Image = My.Resources.Resources.StepArrow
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
        Me.lblFlow4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow4, "lblFlow4")
        Me.lblFlow4.Name = "lblFlow4"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow4, CType(resources.GetObject("lblFlow4.ShowHelp"), Boolean))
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
        'pnlStep1
        '
        Me.pnlStep1.Controls.Add(Me.gbxStep1_Solution)
        Me.pnlStep1.Controls.Add(Me.gbxStep1_Index)
        resources.ApplyResources(Me.pnlStep1, "pnlStep1")
        Me.pnlStep1.Name = "pnlStep1"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep1, CType(resources.GetObject("pnlStep1.ShowHelp"), Boolean))
        '
        'gbxStep1_Solution
        '
        resources.ApplyResources(Me.gbxStep1_Solution, "gbxStep1_Solution")
        Me.gbxStep1_Solution.Controls.Add(Me.gbxStep1_Search)
        Me.gbxStep1_Solution.Controls.Add(Me.gbxStep1_Mode)
        Me.gbxStep1_Solution.Controls.Add(Me.gbxStep1_Mach)
        Me.gbxStep1_Solution.Name = "gbxStep1_Solution"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Solution, CType(resources.GetObject("gbxStep1_Solution.ShowHelp"), Boolean))
        Me.gbxStep1_Solution.TabStop = False
        '
        'gbxStep1_Search
        '
        resources.ApplyResources(Me.gbxStep1_Search, "gbxStep1_Search")
        Me.gbxStep1_Search.Controls.Add(Me.lblStep1_Search)
        Me.gbxStep1_Search.Controls.Add(Me.cobStep1_Search)
        Me.gbxStep1_Search.Name = "gbxStep1_Search"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Search, CType(resources.GetObject("gbxStep1_Search.ShowHelp"), Boolean))
        Me.gbxStep1_Search.TabStop = False
        '
        'lblStep1_Search
        '
        resources.ApplyResources(Me.lblStep1_Search, "lblStep1_Search")
        Me.lblStep1_Search.Name = "lblStep1_Search"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Search, CType(resources.GetObject("lblStep1_Search.ShowHelp"), Boolean))
        '
        'cobStep1_Search
        '
        resources.ApplyResources(Me.cobStep1_Search, "cobStep1_Search")
        Me.cobStep1_Search.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep1_Search.FormattingEnabled = True
        Me.cobStep1_Search.Name = "cobStep1_Search"
        Me.HelpProvider1.SetShowHelp(Me.cobStep1_Search, CType(resources.GetObject("cobStep1_Search.ShowHelp"), Boolean))
        '
        'gbxStep1_Mode
        '
        resources.ApplyResources(Me.gbxStep1_Mode, "gbxStep1_Mode")
        Me.gbxStep1_Mode.Controls.Add(Me.lblStep1_Mode)
        Me.gbxStep1_Mode.Controls.Add(Me.cobStep1_Mode)
        Me.gbxStep1_Mode.Name = "gbxStep1_Mode"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Mode, CType(resources.GetObject("gbxStep1_Mode.ShowHelp"), Boolean))
        Me.gbxStep1_Mode.TabStop = False
        '
        'lblStep1_Mode
        '
        resources.ApplyResources(Me.lblStep1_Mode, "lblStep1_Mode")
        Me.lblStep1_Mode.Name = "lblStep1_Mode"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Mode, CType(resources.GetObject("lblStep1_Mode.ShowHelp"), Boolean))
        '
        'cobStep1_Mode
        '
        resources.ApplyResources(Me.cobStep1_Mode, "cobStep1_Mode")
        Me.cobStep1_Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep1_Mode.FormattingEnabled = True
        Me.cobStep1_Mode.Name = "cobStep1_Mode"
        Me.HelpProvider1.SetShowHelp(Me.cobStep1_Mode, CType(resources.GetObject("cobStep1_Mode.ShowHelp"), Boolean))
        '
        'gbxStep1_Mach
        '
        resources.ApplyResources(Me.gbxStep1_Mach, "gbxStep1_Mach")
        Me.gbxStep1_Mach.Controls.Add(Me.lblStep1_Mach)
        Me.gbxStep1_Mach.Controls.Add(Me.cobStep1_Mach)
        Me.gbxStep1_Mach.Name = "gbxStep1_Mach"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Mach, CType(resources.GetObject("gbxStep1_Mach.ShowHelp"), Boolean))
        Me.gbxStep1_Mach.TabStop = False
        '
        'lblStep1_Mach
        '
        resources.ApplyResources(Me.lblStep1_Mach, "lblStep1_Mach")
        Me.lblStep1_Mach.Name = "lblStep1_Mach"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_Mach, CType(resources.GetObject("lblStep1_Mach.ShowHelp"), Boolean))
        '
        'cobStep1_Mach
        '
        resources.ApplyResources(Me.cobStep1_Mach, "cobStep1_Mach")
        Me.cobStep1_Mach.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep1_Mach.FormattingEnabled = True
        Me.cobStep1_Mach.Name = "cobStep1_Mach"
        Me.HelpProvider1.SetShowHelp(Me.cobStep1_Mach, CType(resources.GetObject("cobStep1_Mach.ShowHelp"), Boolean))
        '
        'gbxStep1_Index
        '
        resources.ApplyResources(Me.gbxStep1_Index, "gbxStep1_Index")
        Me.gbxStep1_Index.Controls.Add(Me.gbxStep1_Option)
        Me.gbxStep1_Index.Controls.Add(Me.lblStep1_INP)
        Me.gbxStep1_Index.Controls.Add(Me.nudStep1_INP)
        Me.gbxStep1_Index.Controls.Add(Me.lblStep1_INP_Message)
        Me.gbxStep1_Index.Controls.Add(Me.lblStep1_Level)
        Me.gbxStep1_Index.Controls.Add(Me.nudStep1_Level)
        Me.gbxStep1_Index.Name = "gbxStep1_Index"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Index, CType(resources.GetObject("gbxStep1_Index.ShowHelp"), Boolean))
        Me.gbxStep1_Index.TabStop = False
        '
        'gbxStep1_Option
        '
        resources.ApplyResources(Me.gbxStep1_Option, "gbxStep1_Option")
        Me.gbxStep1_Option.Controls.Add(Me.cbxStep1_Suppresion)
        Me.gbxStep1_Option.Name = "gbxStep1_Option"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep1_Option, CType(resources.GetObject("gbxStep1_Option.ShowHelp"), Boolean))
        Me.gbxStep1_Option.TabStop = False
        '
        'lblStep1_INP
        '
        resources.ApplyResources(Me.lblStep1_INP, "lblStep1_INP")
        Me.lblStep1_INP.Name = "lblStep1_INP"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_INP, CType(resources.GetObject("lblStep1_INP.ShowHelp"), Boolean))
        '
        'nudStep1_INP
        '
        resources.ApplyResources(Me.nudStep1_INP, "nudStep1_INP")
        Me.nudStep1_INP.Name = "nudStep1_INP"
        Me.HelpProvider1.SetShowHelp(Me.nudStep1_INP, CType(resources.GetObject("nudStep1_INP.ShowHelp"), Boolean))
        '
        'lblStep1_INP_Message
        '
        resources.ApplyResources(Me.lblStep1_INP_Message, "lblStep1_INP_Message")
        Me.lblStep1_INP_Message.Name = "lblStep1_INP_Message"
        Me.HelpProvider1.SetShowHelp(Me.lblStep1_INP_Message, CType(resources.GetObject("lblStep1_INP_Message.ShowHelp"), Boolean))
        '
        'pnlStep2
        '
        Me.pnlStep2.Controls.Add(Me.gbxStep2_AreaSetting)
        Me.pnlStep2.Controls.Add(Me.gbxStep2_Measure)
        resources.ApplyResources(Me.pnlStep2, "pnlStep2")
        Me.pnlStep2.Name = "pnlStep2"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep2, CType(resources.GetObject("pnlStep2.ShowHelp"), Boolean))
        '
        'gbxStep2_AreaSetting
        '
        resources.ApplyResources(Me.gbxStep2_AreaSetting, "gbxStep2_AreaSetting")
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_Area_txt)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.tlpStep2_Setting)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.btnStep2_On)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.btnStep2_OFF)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.chkStep2_JogCcw)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.chkStep2_JogCw)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_PosMax)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_Max)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_PosNow)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_Motor)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_PosMin)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.lblStep2_Min)
        Me.gbxStep2_AreaSetting.Controls.Add(Me.picStep2_Slider)
        Me.gbxStep2_AreaSetting.Name = "gbxStep2_AreaSetting"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep2_AreaSetting, CType(resources.GetObject("gbxStep2_AreaSetting.ShowHelp"), Boolean))
        Me.gbxStep2_AreaSetting.TabStop = False
        '
        'lblStep2_Area_txt
        '
        resources.ApplyResources(Me.lblStep2_Area_txt, "lblStep2_Area_txt")
        Me.lblStep2_Area_txt.Name = "lblStep2_Area_txt"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Area_txt, CType(resources.GetObject("lblStep2_Area_txt.ShowHelp"), Boolean))
        '
        'tlpStep2_Setting
        '
        resources.ApplyResources(Me.tlpStep2_Setting, "tlpStep2_Setting")
        Me.tlpStep2_Setting.Controls.Add(Me.lblStep2_Velocity, 0, 0)
        Me.tlpStep2_Setting.Controls.Add(Me.nudStep2_Velocity, 1, 0)
        Me.tlpStep2_Setting.Controls.Add(Me.lblStep2_Velocity_Unit, 2, 0)
        Me.tlpStep2_Setting.Controls.Add(Me.lblStep2_AccTime, 0, 1)
        Me.tlpStep2_Setting.Controls.Add(Me.nudStep2_AccTime, 1, 1)
        Me.tlpStep2_Setting.Controls.Add(Me.lblStep2_AccTime_Unit, 2, 1)
        Me.tlpStep2_Setting.Name = "tlpStep2_Setting"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep2_Setting, CType(resources.GetObject("tlpStep2_Setting.ShowHelp"), Boolean))
        '
        'lblStep2_Velocity_Unit
        '
        resources.ApplyResources(Me.lblStep2_Velocity_Unit, "lblStep2_Velocity_Unit")
        Me.lblStep2_Velocity_Unit.Name = "lblStep2_Velocity_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Velocity_Unit, CType(resources.GetObject("lblStep2_Velocity_Unit.ShowHelp"), Boolean))
        '
        'lblStep2_AccTime_Unit
        '
        resources.ApplyResources(Me.lblStep2_AccTime_Unit, "lblStep2_AccTime_Unit")
        Me.lblStep2_AccTime_Unit.Name = "lblStep2_AccTime_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_AccTime_Unit, CType(resources.GetObject("lblStep2_AccTime_Unit.ShowHelp"), Boolean))
        '
        'lblStep2_PosMax
        '
        resources.ApplyResources(Me.lblStep2_PosMax, "lblStep2_PosMax")
        Me.lblStep2_PosMax.Name = "lblStep2_PosMax"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_PosMax, CType(resources.GetObject("lblStep2_PosMax.ShowHelp"), Boolean))
        '
        'lblStep2_Max
        '
        Me.lblStep2_Max.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep2_Max.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep2_Max.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep2_Max, "lblStep2_Max")
        Me.lblStep2_Max.Name = "lblStep2_Max"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Max, CType(resources.GetObject("lblStep2_Max.ShowHelp"), Boolean))
        '
        'lblStep2_PosNow
        '
        resources.ApplyResources(Me.lblStep2_PosNow, "lblStep2_PosNow")
        Me.lblStep2_PosNow.Name = "lblStep2_PosNow"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_PosNow, CType(resources.GetObject("lblStep2_PosNow.ShowHelp"), Boolean))
        '
        'lblStep2_Motor
        '
        Me.lblStep2_Motor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep2_Motor, "lblStep2_Motor")
        Me.lblStep2_Motor.Name = "lblStep2_Motor"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Motor, CType(resources.GetObject("lblStep2_Motor.ShowHelp"), Boolean))
        '
        'lblStep2_PosMin
        '
        resources.ApplyResources(Me.lblStep2_PosMin, "lblStep2_PosMin")
        Me.lblStep2_PosMin.Name = "lblStep2_PosMin"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_PosMin, CType(resources.GetObject("lblStep2_PosMin.ShowHelp"), Boolean))
        '
        'lblStep2_Min
        '
        Me.lblStep2_Min.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep2_Min.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep2_Min.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep2_Min, "lblStep2_Min")
        Me.lblStep2_Min.Name = "lblStep2_Min"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Min, CType(resources.GetObject("lblStep2_Min.ShowHelp"), Boolean))
        '
        'gbxStep2_Measure
        '
        resources.ApplyResources(Me.gbxStep2_Measure, "gbxStep2_Measure")
        Me.gbxStep2_Measure.Controls.Add(Me.lblStep2_Measure_txt)
        Me.gbxStep2_Measure.Controls.Add(Me.tlpStep2_Measure)
        Me.gbxStep2_Measure.Controls.Add(Me.chkStep2_Start)
        Me.gbxStep2_Measure.Controls.Add(Me.btnStep2_Reset)
        Me.gbxStep2_Measure.Controls.Add(Me.btnStep2_Stop)
        Me.gbxStep2_Measure.Controls.Add(Me.tlpStep2_Result)
        Me.gbxStep2_Measure.Controls.Add(Me.dgvStep2_Index)
        Me.gbxStep2_Measure.Name = "gbxStep2_Measure"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep2_Measure, CType(resources.GetObject("gbxStep2_Measure.ShowHelp"), Boolean))
        Me.gbxStep2_Measure.TabStop = False
        '
        'lblStep2_Measure_txt
        '
        resources.ApplyResources(Me.lblStep2_Measure_txt, "lblStep2_Measure_txt")
        Me.lblStep2_Measure_txt.Name = "lblStep2_Measure_txt"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Measure_txt, CType(resources.GetObject("lblStep2_Measure_txt.ShowHelp"), Boolean))
        '
        'tlpStep2_Measure
        '
        resources.ApplyResources(Me.tlpStep2_Measure, "tlpStep2_Measure")
        Me.tlpStep2_Measure.Controls.Add(Me.lblStep2_Move, 0, 0)
        Me.tlpStep2_Measure.Controls.Add(Me.cobStep2_Move, 0, 1)
        Me.tlpStep2_Measure.Controls.Add(Me.lblStep2_Rotary, 1, 0)
        Me.tlpStep2_Measure.Controls.Add(Me.cobStep2_Rotary, 1, 1)
        Me.tlpStep2_Measure.Controls.Add(Me.lblStep2_Count, 2, 0)
        Me.tlpStep2_Measure.Controls.Add(Me.nudStep2_Count, 2, 1)
        Me.tlpStep2_Measure.Name = "tlpStep2_Measure"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep2_Measure, CType(resources.GetObject("tlpStep2_Measure.ShowHelp"), Boolean))
        '
        'cobStep2_Move
        '
        resources.ApplyResources(Me.cobStep2_Move, "cobStep2_Move")
        Me.cobStep2_Move.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep2_Move.FormattingEnabled = True
        Me.cobStep2_Move.Name = "cobStep2_Move"
        Me.HelpProvider1.SetShowHelp(Me.cobStep2_Move, CType(resources.GetObject("cobStep2_Move.ShowHelp"), Boolean))
        '
        'cobStep2_Rotary
        '
        resources.ApplyResources(Me.cobStep2_Rotary, "cobStep2_Rotary")
        Me.cobStep2_Rotary.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep2_Rotary.FormattingEnabled = True
        Me.cobStep2_Rotary.Name = "cobStep2_Rotary"
        Me.HelpProvider1.SetShowHelp(Me.cobStep2_Rotary, CType(resources.GetObject("cobStep2_Rotary.ShowHelp"), Boolean))
        '
        'nudStep2_Count
        '
        resources.ApplyResources(Me.nudStep2_Count, "nudStep2_Count")
        Me.nudStep2_Count.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.nudStep2_Count.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudStep2_Count.Name = "nudStep2_Count"
        Me.HelpProvider1.SetShowHelp(Me.nudStep2_Count, CType(resources.GetObject("nudStep2_Count.ShowHelp"), Boolean))
        Me.nudStep2_Count.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'tlpStep2_Result
        '
        resources.ApplyResources(Me.tlpStep2_Result, "tlpStep2_Result")
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_AccMess, 0, 0)
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_Acc, 1, 0)
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_AccMess_Unit, 2, 0)
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_TrqMess, 0, 1)
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_Trq, 1, 1)
        Me.tlpStep2_Result.Controls.Add(Me.lblStep2_TrqMess_Unit, 2, 1)
        Me.tlpStep2_Result.Name = "tlpStep2_Result"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep2_Result, CType(resources.GetObject("tlpStep2_Result.ShowHelp"), Boolean))
        '
        'lblStep2_AccMess
        '
        resources.ApplyResources(Me.lblStep2_AccMess, "lblStep2_AccMess")
        Me.lblStep2_AccMess.Name = "lblStep2_AccMess"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_AccMess, CType(resources.GetObject("lblStep2_AccMess.ShowHelp"), Boolean))
        '
        'lblStep2_Acc
        '
        resources.ApplyResources(Me.lblStep2_Acc, "lblStep2_Acc")
        Me.lblStep2_Acc.Name = "lblStep2_Acc"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Acc, CType(resources.GetObject("lblStep2_Acc.ShowHelp"), Boolean))
        '
        'lblStep2_AccMess_Unit
        '
        resources.ApplyResources(Me.lblStep2_AccMess_Unit, "lblStep2_AccMess_Unit")
        Me.lblStep2_AccMess_Unit.Name = "lblStep2_AccMess_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_AccMess_Unit, CType(resources.GetObject("lblStep2_AccMess_Unit.ShowHelp"), Boolean))
        '
        'lblStep2_TrqMess
        '
        resources.ApplyResources(Me.lblStep2_TrqMess, "lblStep2_TrqMess")
        Me.lblStep2_TrqMess.Name = "lblStep2_TrqMess"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_TrqMess, CType(resources.GetObject("lblStep2_TrqMess.ShowHelp"), Boolean))
        '
        'lblStep2_Trq
        '
        resources.ApplyResources(Me.lblStep2_Trq, "lblStep2_Trq")
        Me.lblStep2_Trq.Name = "lblStep2_Trq"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_Trq, CType(resources.GetObject("lblStep2_Trq.ShowHelp"), Boolean))
        '
        'lblStep2_TrqMess_Unit
        '
        resources.ApplyResources(Me.lblStep2_TrqMess_Unit, "lblStep2_TrqMess_Unit")
        Me.lblStep2_TrqMess_Unit.Name = "lblStep2_TrqMess_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep2_TrqMess_Unit, CType(resources.GetObject("lblStep2_TrqMess_Unit.ShowHelp"), Boolean))
        '
        'dgvStep2_Index
        '
        Me.dgvStep2_Index.AllowUserToAddRows = False
        Me.dgvStep2_Index.AllowUserToDeleteRows = False
        Me.dgvStep2_Index.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep2_Index, "dgvStep2_Index")
        Me.dgvStep2_Index.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep2_Index.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvStep2_Index.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStep2_Index.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep2_Index.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStep2_Index.EnableHeadersVisualStyles = False
        Me.dgvStep2_Index.Name = "dgvStep2_Index"
        Me.dgvStep2_Index.ReadOnly = True
        Me.dgvStep2_Index.RowTemplate.Height = 21
        Me.dgvStep2_Index.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvStep2_Index.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvStep2_Index, CType(resources.GetObject("dgvStep2_Index.ShowHelp"), Boolean))
        Me.dgvStep2_Index.StandardTab = True
        '
        'pnlStep3
        '
        Me.pnlStep3.Controls.Add(Me.gbxStep3_Measure)
        resources.ApplyResources(Me.pnlStep3, "pnlStep3")
        Me.pnlStep3.Name = "pnlStep3"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep3, CType(resources.GetObject("pnlStep3.ShowHelp"), Boolean))
        '
        'gbxStep3_Measure
        '
        resources.ApplyResources(Me.gbxStep3_Measure, "gbxStep3_Measure")
        Me.gbxStep3_Measure.Controls.Add(Me.pnlStep3_Waku0)
        Me.gbxStep3_Measure.Controls.Add(Me.dgvStep3_Adaptive)
        Me.gbxStep3_Measure.Controls.Add(Me.tlpStep3_Count)
        Me.gbxStep3_Measure.Controls.Add(Me.chkStep3_Start)
        Me.gbxStep3_Measure.Controls.Add(Me.btnStep3_Reset)
        Me.gbxStep3_Measure.Controls.Add(Me.btnStep3_Stop)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_PosMax)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_Max)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_PosNow)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_Motor)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_PosMin)
        Me.gbxStep3_Measure.Controls.Add(Me.lblStep3_Min)
        Me.gbxStep3_Measure.Controls.Add(Me.picStep3_Slider)
        Me.gbxStep3_Measure.Controls.Add(Me.btnStep3_ON)
        Me.gbxStep3_Measure.Controls.Add(Me.btnStep3_OFF)
        Me.gbxStep3_Measure.Name = "gbxStep3_Measure"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep3_Measure, CType(resources.GetObject("gbxStep3_Measure.ShowHelp"), Boolean))
        Me.gbxStep3_Measure.TabStop = False
        '
        'pnlStep3_Waku0
        '
        Me.pnlStep3_Waku0.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlStep3_Waku0.Controls.Add(Me.pnlStep3_Waku1)
        resources.ApplyResources(Me.pnlStep3_Waku0, "pnlStep3_Waku0")
        Me.pnlStep3_Waku0.Name = "pnlStep3_Waku0"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep3_Waku0, CType(resources.GetObject("pnlStep3_Waku0.ShowHelp"), Boolean))
        '
        'tlpStep3_Count
        '
        resources.ApplyResources(Me.tlpStep3_Count, "tlpStep3_Count")
        Me.tlpStep3_Count.Controls.Add(Me.lblStep3_FirTime, 0, 0)
        Me.tlpStep3_Count.Controls.Add(Me.nudStep3_FirTime, 1, 0)
        Me.tlpStep3_Count.Controls.Add(Me.lblStep3_FirTime_Unit, 2, 0)
        Me.tlpStep3_Count.Controls.Add(Me.lblStep3_Count, 0, 1)
        Me.tlpStep3_Count.Controls.Add(Me.nudStep3_Count, 1, 1)
        Me.tlpStep3_Count.Controls.Add(Me.lblStep3_Count_Unit, 2, 1)
        Me.tlpStep3_Count.Name = "tlpStep3_Count"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep3_Count, CType(resources.GetObject("tlpStep3_Count.ShowHelp"), Boolean))
        '
        'lblStep3_FirTime_Unit
        '
        resources.ApplyResources(Me.lblStep3_FirTime_Unit, "lblStep3_FirTime_Unit")
        Me.lblStep3_FirTime_Unit.Name = "lblStep3_FirTime_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_FirTime_Unit, CType(resources.GetObject("lblStep3_FirTime_Unit.ShowHelp"), Boolean))
        '
        'lblStep3_Count_Unit
        '
        resources.ApplyResources(Me.lblStep3_Count_Unit, "lblStep3_Count_Unit")
        Me.lblStep3_Count_Unit.Name = "lblStep3_Count_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Count_Unit, CType(resources.GetObject("lblStep3_Count_Unit.ShowHelp"), Boolean))
        '
        'lblStep3_PosMax
        '
        resources.ApplyResources(Me.lblStep3_PosMax, "lblStep3_PosMax")
        Me.lblStep3_PosMax.Name = "lblStep3_PosMax"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_PosMax, CType(resources.GetObject("lblStep3_PosMax.ShowHelp"), Boolean))
        '
        'lblStep3_Max
        '
        Me.lblStep3_Max.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep3_Max.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep3_Max.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep3_Max, "lblStep3_Max")
        Me.lblStep3_Max.Name = "lblStep3_Max"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Max, CType(resources.GetObject("lblStep3_Max.ShowHelp"), Boolean))
        '
        'lblStep3_PosNow
        '
        resources.ApplyResources(Me.lblStep3_PosNow, "lblStep3_PosNow")
        Me.lblStep3_PosNow.Name = "lblStep3_PosNow"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_PosNow, CType(resources.GetObject("lblStep3_PosNow.ShowHelp"), Boolean))
        '
        'lblStep3_Motor
        '
        Me.lblStep3_Motor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep3_Motor, "lblStep3_Motor")
        Me.lblStep3_Motor.Name = "lblStep3_Motor"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Motor, CType(resources.GetObject("lblStep3_Motor.ShowHelp"), Boolean))
        '
        'lblStep3_PosMin
        '
        resources.ApplyResources(Me.lblStep3_PosMin, "lblStep3_PosMin")
        Me.lblStep3_PosMin.Name = "lblStep3_PosMin"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_PosMin, CType(resources.GetObject("lblStep3_PosMin.ShowHelp"), Boolean))
        '
        'lblStep3_Min
        '
        Me.lblStep3_Min.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep3_Min.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep3_Min.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep3_Min, "lblStep3_Min")
        Me.lblStep3_Min.Name = "lblStep3_Min"
        Me.HelpProvider1.SetShowHelp(Me.lblStep3_Min, CType(resources.GetObject("lblStep3_Min.ShowHelp"), Boolean))
        '
        'btnStep3_ON
        '
        Me.btnStep3_ON.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep3_ON.Image = My.Resources.Resources.btnSrvON
        resources.ApplyResources(Me.btnStep3_ON, "btnStep3_ON")
        Me.btnStep3_ON.Name = "btnStep3_ON"
        Me.HelpProvider1.SetShowHelp(Me.btnStep3_ON, CType(resources.GetObject("btnStep3_ON.ShowHelp"), Boolean))
        Me.btnStep3_ON.UseVisualStyleBackColor = False
        '
        'gbxStep5_Recommend
        '
        resources.ApplyResources(Me.gbxStep5_Recommend, "gbxStep5_Recommend")
        Me.gbxStep5_Recommend.Controls.Add(Me.tlpStep5_Main)
        Me.gbxStep5_Recommend.Name = "gbxStep5_Recommend"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep5_Recommend, CType(resources.GetObject("gbxStep5_Recommend.ShowHelp"), Boolean))
        Me.gbxStep5_Recommend.TabStop = False
        '
        'tlpStep5_Main
        '
        resources.ApplyResources(Me.tlpStep5_Main, "tlpStep5_Main")
        Me.tlpStep5_Main.Controls.Add(Me.tabStep5_Data, 0, 0)
        Me.tlpStep5_Main.Controls.Add(Me.pnlStep5_Trial, 0, 1)
        Me.tlpStep5_Main.Name = "tlpStep5_Main"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep5_Main, CType(resources.GetObject("tlpStep5_Main.ShowHelp"), Boolean))
        '
        'tabStep5_Data
        '
        Me.tabStep5_Data.Controls.Add(Me.tpStep5_Data_Cond)
        Me.tabStep5_Data.Controls.Add(Me.tpStep5_Data_Manual)
        Me.tabStep5_Data.Controls.Add(Me.tpStep5_Data_Setting)
        resources.ApplyResources(Me.tabStep5_Data, "tabStep5_Data")
        Me.tabStep5_Data.Name = "tabStep5_Data"
        Me.tabStep5_Data.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.tabStep5_Data, CType(resources.GetObject("tabStep5_Data.ShowHelp"), Boolean))
        '
        'pnlStep5_Trial
        '
        Me.pnlStep5_Trial.Controls.Add(Me.chkStep5_Start)
        Me.pnlStep5_Trial.Controls.Add(Me.btnStep5_Stop)
        Me.pnlStep5_Trial.Controls.Add(Me.btnStep5_Option)
        Me.pnlStep5_Trial.Controls.Add(Me.lblStep5_Count)
        Me.pnlStep5_Trial.Controls.Add(Me.tlpStep5_Count)
        Me.pnlStep5_Trial.Controls.Add(Me.dgvStep5_Index)
        resources.ApplyResources(Me.pnlStep5_Trial, "pnlStep5_Trial")
        Me.pnlStep5_Trial.Name = "pnlStep5_Trial"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5_Trial, CType(resources.GetObject("pnlStep5_Trial.ShowHelp"), Boolean))
        '
        'tlpStep5_Count
        '
        resources.ApplyResources(Me.tlpStep5_Count, "tlpStep5_Count")
        Me.tlpStep5_Count.Controls.Add(Me.nudStep5_Count, 0, 0)
        Me.tlpStep5_Count.Controls.Add(Me.lblStep5_Count_Unit, 1, 0)
        Me.tlpStep5_Count.Name = "tlpStep5_Count"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep5_Count, CType(resources.GetObject("tlpStep5_Count.ShowHelp"), Boolean))
        '
        'lblStep5_Count_Unit
        '
        resources.ApplyResources(Me.lblStep5_Count_Unit, "lblStep5_Count_Unit")
        Me.lblStep5_Count_Unit.Name = "lblStep5_Count_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep5_Count_Unit, CType(resources.GetObject("lblStep5_Count_Unit.ShowHelp"), Boolean))
        '
        'PicArrow0
        '
        resources.ApplyResources(Me.PicArrow0, "PicArrow0")
        Me.PicArrow0.Image = My.Resources.Resources.StepArrow
        Me.PicArrow0.Name = "PicArrow0"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow0, CType(resources.GetObject("PicArrow0.ShowHelp"), Boolean))
        Me.PicArrow0.TabStop = False
        '
        'PicArrow4
        '
        resources.ApplyResources(Me.PicArrow4, "PicArrow4")
        Me.PicArrow4.Image = My.Resources.Resources.StepArrow
        Me.PicArrow4.Name = "PicArrow4"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow4, CType(resources.GetObject("PicArrow4.ShowHelp"), Boolean))
        Me.PicArrow4.TabStop = False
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
        Me.tlpFlow.Controls.Add(Me.lblFlow5, 9, 0)
        Me.tlpFlow.Controls.Add(Me.PicArrow5, 10, 0)
        Me.tlpFlow.Name = "tlpFlow"
        Me.HelpProvider1.SetShowHelp(Me.tlpFlow, CType(resources.GetObject("tlpFlow.ShowHelp"), Boolean))
        '
        'lblFlow5
        '
        Me.lblFlow5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblFlow5, "lblFlow5")
        Me.lblFlow5.Name = "lblFlow5"
        Me.HelpProvider1.SetShowHelp(Me.lblFlow5, CType(resources.GetObject("lblFlow5.ShowHelp"), Boolean))
        '
        'PicArrow5
        '
        resources.ApplyResources(Me.PicArrow5, "PicArrow5")
        Me.PicArrow5.Image = My.Resources.Resources.StepArrow
        Me.PicArrow5.Name = "PicArrow5"
        Me.HelpProvider1.SetShowHelp(Me.PicArrow5, CType(resources.GetObject("PicArrow5.ShowHelp"), Boolean))
        Me.PicArrow5.TabStop = False
        '
        'pnlFitGain
        '
        resources.ApplyResources(Me.pnlFitGain, "pnlFitGain")
        Me.pnlFitGain.Controls.Add(Me.pnlStep1)
        Me.pnlFitGain.Controls.Add(Me.pnlStep2)
        Me.pnlFitGain.Controls.Add(Me.pnlStep3)
        Me.pnlFitGain.Controls.Add(Me.pnlStep4)
        Me.pnlFitGain.Controls.Add(Me.pnlStep5)
        Me.pnlFitGain.Name = "pnlFitGain"
        Me.HelpProvider1.SetShowHelp(Me.pnlFitGain, CType(resources.GetObject("pnlFitGain.ShowHelp"), Boolean))
        '
        'pnlStep4
        '
        Me.pnlStep4.Controls.Add(Me.gbxStep4_SelectCommand)
        Me.pnlStep4.Controls.Add(Me.gbxStep4_AreaSetting)
        Me.pnlStep4.Controls.Add(Me.lblStep4_Caution)
        Me.pnlStep4.Controls.Add(Me.gbxStep4_Measure)
        resources.ApplyResources(Me.pnlStep4, "pnlStep4")
        Me.pnlStep4.Name = "pnlStep4"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep4, CType(resources.GetObject("pnlStep4.ShowHelp"), Boolean))
        '
        'gbxStep4_AreaSetting
        '
        resources.ApplyResources(Me.gbxStep4_AreaSetting, "gbxStep4_AreaSetting")
        Me.gbxStep4_AreaSetting.Controls.Add(Me.tlpStep4_Setting)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.chkStep4_JogCcw)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.chkStep4_JogCw)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.btnStep4_On)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.btnStep4_OFF)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_PosMax)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_Max)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_PosNo)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_Motor)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_PosMin)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.lblStep4_Min)
        Me.gbxStep4_AreaSetting.Controls.Add(Me.picStep4_Slider)
        Me.gbxStep4_AreaSetting.Name = "gbxStep4_AreaSetting"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep4_AreaSetting, CType(resources.GetObject("gbxStep4_AreaSetting.ShowHelp"), Boolean))
        Me.gbxStep4_AreaSetting.TabStop = False
        '
        'tlpStep4_Setting
        '
        resources.ApplyResources(Me.tlpStep4_Setting, "tlpStep4_Setting")
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Wait, 0, 0)
        Me.tlpStep4_Setting.Controls.Add(Me.nudStep4_Wait, 1, 0)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Wait_Unit, 2, 0)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Velocity, 0, 1)
        Me.tlpStep4_Setting.Controls.Add(Me.nudStep4_Velocity, 1, 1)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Velocity_Unit, 2, 1)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_AccTime, 0, 2)
        Me.tlpStep4_Setting.Controls.Add(Me.nudStep4_AccTime, 1, 2)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_AccTime_Unit, 2, 2)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Move, 0, 3)
        Me.tlpStep4_Setting.Controls.Add(Me.cobStep4_Move, 1, 3)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Rotary, 0, 4)
        Me.tlpStep4_Setting.Controls.Add(Me.nudStep4_Rotary, 1, 4)
        Me.tlpStep4_Setting.Controls.Add(Me.lblStep4_Rotary_Unit, 2, 4)
        Me.tlpStep4_Setting.Name = "tlpStep4_Setting"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep4_Setting, CType(resources.GetObject("tlpStep4_Setting.ShowHelp"), Boolean))
        '
        'lblStep4_Wait_Unit
        '
        resources.ApplyResources(Me.lblStep4_Wait_Unit, "lblStep4_Wait_Unit")
        Me.lblStep4_Wait_Unit.Name = "lblStep4_Wait_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Wait_Unit, CType(resources.GetObject("lblStep4_Wait_Unit.ShowHelp"), Boolean))
        '
        'lblStep4_Velocity_Unit
        '
        resources.ApplyResources(Me.lblStep4_Velocity_Unit, "lblStep4_Velocity_Unit")
        Me.lblStep4_Velocity_Unit.Name = "lblStep4_Velocity_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Velocity_Unit, CType(resources.GetObject("lblStep4_Velocity_Unit.ShowHelp"), Boolean))
        '
        'lblStep4_AccTime_Unit
        '
        resources.ApplyResources(Me.lblStep4_AccTime_Unit, "lblStep4_AccTime_Unit")
        Me.lblStep4_AccTime_Unit.Name = "lblStep4_AccTime_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_AccTime_Unit, CType(resources.GetObject("lblStep4_AccTime_Unit.ShowHelp"), Boolean))
        '
        'cobStep4_Move
        '
        resources.ApplyResources(Me.cobStep4_Move, "cobStep4_Move")
        Me.cobStep4_Move.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cobStep4_Move.FormattingEnabled = True
        Me.cobStep4_Move.Name = "cobStep4_Move"
        Me.HelpProvider1.SetShowHelp(Me.cobStep4_Move, CType(resources.GetObject("cobStep4_Move.ShowHelp"), Boolean))
        '
        'lblStep4_Rotary_Unit
        '
        resources.ApplyResources(Me.lblStep4_Rotary_Unit, "lblStep4_Rotary_Unit")
        Me.lblStep4_Rotary_Unit.Name = "lblStep4_Rotary_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Rotary_Unit, CType(resources.GetObject("lblStep4_Rotary_Unit.ShowHelp"), Boolean))
        '
        'btnStep4_On
        '
        Me.btnStep4_On.BackColor = System.Drawing.Color.DarkGray
        Me.btnStep4_On.Image = My.Resources.Resources.btnSrvON
        resources.ApplyResources(Me.btnStep4_On, "btnStep4_On")
        Me.btnStep4_On.Name = "btnStep4_On"
        Me.HelpProvider1.SetShowHelp(Me.btnStep4_On, CType(resources.GetObject("btnStep4_On.ShowHelp"), Boolean))
        Me.btnStep4_On.UseVisualStyleBackColor = False
        '
        'lblStep4_PosMax
        '
        resources.ApplyResources(Me.lblStep4_PosMax, "lblStep4_PosMax")
        Me.lblStep4_PosMax.Name = "lblStep4_PosMax"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_PosMax, CType(resources.GetObject("lblStep4_PosMax.ShowHelp"), Boolean))
        '
        'lblStep4_Max
        '
        Me.lblStep4_Max.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep4_Max.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep4_Max.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep4_Max, "lblStep4_Max")
        Me.lblStep4_Max.Name = "lblStep4_Max"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Max, CType(resources.GetObject("lblStep4_Max.ShowHelp"), Boolean))
        '
        'lblStep4_PosNo
        '
        resources.ApplyResources(Me.lblStep4_PosNo, "lblStep4_PosNo")
        Me.lblStep4_PosNo.Name = "lblStep4_PosNo"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_PosNo, CType(resources.GetObject("lblStep4_PosNo.ShowHelp"), Boolean))
        '
        'lblStep4_Motor
        '
        Me.lblStep4_Motor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblStep4_Motor, "lblStep4_Motor")
        Me.lblStep4_Motor.Name = "lblStep4_Motor"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Motor, CType(resources.GetObject("lblStep4_Motor.ShowHelp"), Boolean))
        '
        'lblStep4_PosMin
        '
        resources.ApplyResources(Me.lblStep4_PosMin, "lblStep4_PosMin")
        Me.lblStep4_PosMin.Name = "lblStep4_PosMin"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_PosMin, CType(resources.GetObject("lblStep4_PosMin.ShowHelp"), Boolean))
        '
        'lblStep4_Min
        '
        Me.lblStep4_Min.BackColor = System.Drawing.SystemColors.Window
        Me.lblStep4_Min.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblStep4_Min.ForeColor = System.Drawing.SystemColors.WindowText
        resources.ApplyResources(Me.lblStep4_Min, "lblStep4_Min")
        Me.lblStep4_Min.Name = "lblStep4_Min"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Min, CType(resources.GetObject("lblStep4_Min.ShowHelp"), Boolean))
        '
        'lblStep4_Caution
        '
        resources.ApplyResources(Me.lblStep4_Caution, "lblStep4_Caution")
        Me.lblStep4_Caution.Name = "lblStep4_Caution"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Caution, CType(resources.GetObject("lblStep4_Caution.ShowHelp"), Boolean))
        '
        'gbxStep4_Measure
        '
        resources.ApplyResources(Me.gbxStep4_Measure, "gbxStep4_Measure")
        Me.gbxStep4_Measure.Controls.Add(Me.tlpStep4_Count)
        Me.gbxStep4_Measure.Controls.Add(Me.chkStep4_Start)
        Me.gbxStep4_Measure.Controls.Add(Me.btnStep4_Reset)
        Me.gbxStep4_Measure.Controls.Add(Me.btnStep4_Stop)
        Me.gbxStep4_Measure.Controls.Add(Me.pgbStep4_Status)
        Me.gbxStep4_Measure.Controls.Add(Me.lblStep4_Status)
        Me.gbxStep4_Measure.Controls.Add(Me.dgvStep4_Index)
        Me.gbxStep4_Measure.Name = "gbxStep4_Measure"
        Me.HelpProvider1.SetShowHelp(Me.gbxStep4_Measure, CType(resources.GetObject("gbxStep4_Measure.ShowHelp"), Boolean))
        Me.gbxStep4_Measure.TabStop = False
        '
        'tlpStep4_Count
        '
        resources.ApplyResources(Me.tlpStep4_Count, "tlpStep4_Count")
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_Count, 0, 0)
        Me.tlpStep4_Count.Controls.Add(Me.nudStep4_Count, 1, 0)
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_Count_Unit, 2, 0)
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_VibHz_Title, 0, 1)
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_VibHz_Value, 1, 1)
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_VibHz_Unit, 2, 1)
        Me.tlpStep4_Count.Controls.Add(Me.lblStep4_EndRigidity, 0, 2)
        Me.tlpStep4_Count.Controls.Add(Me.nudStep4_EndRigidity, 1, 2)
        Me.tlpStep4_Count.Name = "tlpStep4_Count"
        Me.HelpProvider1.SetShowHelp(Me.tlpStep4_Count, CType(resources.GetObject("tlpStep4_Count.ShowHelp"), Boolean))
        '
        'lblStep4_Count_Unit
        '
        resources.ApplyResources(Me.lblStep4_Count_Unit, "lblStep4_Count_Unit")
        Me.lblStep4_Count_Unit.Name = "lblStep4_Count_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Count_Unit, CType(resources.GetObject("lblStep4_Count_Unit.ShowHelp"), Boolean))
        '
        'lblStep4_VibHz_Title
        '
        resources.ApplyResources(Me.lblStep4_VibHz_Title, "lblStep4_VibHz_Title")
        Me.lblStep4_VibHz_Title.Name = "lblStep4_VibHz_Title"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_VibHz_Title, CType(resources.GetObject("lblStep4_VibHz_Title.ShowHelp"), Boolean))
        '
        'lblStep4_VibHz_Value
        '
        resources.ApplyResources(Me.lblStep4_VibHz_Value, "lblStep4_VibHz_Value")
        Me.lblStep4_VibHz_Value.Name = "lblStep4_VibHz_Value"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_VibHz_Value, CType(resources.GetObject("lblStep4_VibHz_Value.ShowHelp"), Boolean))
        '
        'lblStep4_VibHz_Unit
        '
        resources.ApplyResources(Me.lblStep4_VibHz_Unit, "lblStep4_VibHz_Unit")
        Me.lblStep4_VibHz_Unit.Name = "lblStep4_VibHz_Unit"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_VibHz_Unit, CType(resources.GetObject("lblStep4_VibHz_Unit.ShowHelp"), Boolean))
        '
        'lblStep4_EndRigidity
        '
        resources.ApplyResources(Me.lblStep4_EndRigidity, "lblStep4_EndRigidity")
        Me.lblStep4_EndRigidity.Name = "lblStep4_EndRigidity"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_EndRigidity, CType(resources.GetObject("lblStep4_EndRigidity.ShowHelp"), Boolean))
        '
        'nudStep4_EndRigidity
        '
        resources.ApplyResources(Me.nudStep4_EndRigidity, "nudStep4_EndRigidity")
        Me.nudStep4_EndRigidity.Name = "nudStep4_EndRigidity"
        Me.HelpProvider1.SetShowHelp(Me.nudStep4_EndRigidity, CType(resources.GetObject("nudStep4_EndRigidity.ShowHelp"), Boolean))
        '
        'pgbStep4_Status
        '
        resources.ApplyResources(Me.pgbStep4_Status, "pgbStep4_Status")
        Me.pgbStep4_Status.Name = "pgbStep4_Status"
        Me.HelpProvider1.SetShowHelp(Me.pgbStep4_Status, CType(resources.GetObject("pgbStep4_Status.ShowHelp"), Boolean))
        '
        'lblStep4_Status
        '
        resources.ApplyResources(Me.lblStep4_Status, "lblStep4_Status")
        Me.lblStep4_Status.Name = "lblStep4_Status"
        Me.HelpProvider1.SetShowHelp(Me.lblStep4_Status, CType(resources.GetObject("lblStep4_Status.ShowHelp"), Boolean))
        '
        'dgvStep4_Index
        '
        Me.dgvStep4_Index.AllowUserToAddRows = False
        Me.dgvStep4_Index.AllowUserToDeleteRows = False
        Me.dgvStep4_Index.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgvStep4_Index, "dgvStep4_Index")
        Me.dgvStep4_Index.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStep4_Index.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvStep4_Index.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.dgvStep4_Index.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvStep4_Index.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvStep4_Index.EnableHeadersVisualStyles = False
        Me.dgvStep4_Index.Name = "dgvStep4_Index"
        Me.dgvStep4_Index.ReadOnly = True
        Me.dgvStep4_Index.RowTemplate.Height = 21
        Me.dgvStep4_Index.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgvStep4_Index.ShowEditingIcon = False
        Me.HelpProvider1.SetShowHelp(Me.dgvStep4_Index, CType(resources.GetObject("dgvStep4_Index.ShowHelp"), Boolean))
        Me.dgvStep4_Index.StandardTab = True
        '
        'pnlStep5
        '
        Me.pnlStep5.Controls.Add(Me.gbxStep5_Recommend)
        resources.ApplyResources(Me.pnlStep5, "pnlStep5")
        Me.pnlStep5.Name = "pnlStep5"
        Me.HelpProvider1.SetShowHelp(Me.pnlStep5, CType(resources.GetObject("pnlStep5.ShowHelp"), Boolean))
        '
        'lblStep
        '
        resources.ApplyResources(Me.lblStep, "lblStep")
        Me.lblStep.Name = "lblStep"
        Me.HelpProvider1.SetShowHelp(Me.lblStep, CType(resources.GetObject("lblStep.ShowHelp"), Boolean))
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
        Me.tlpFooter.Controls.Add(Me.BtnStepBack, 0, 0)
        Me.tlpFooter.Controls.Add(Me.lblStepNo, 1, 0)
        Me.tlpFooter.Controls.Add(Me.btnStep5_Save, 2, 0)
        Me.tlpFooter.Controls.Add(Me.BtnStepNext, 3, 0)
        Me.tlpFooter.Name = "tlpFooter"
        Me.HelpProvider1.SetShowHelp(Me.tlpFooter, CType(resources.GetObject("tlpFooter.ShowHelp"), Boolean))
        '
        'MnuFitGainPrmSouShin
        '
        Me.MnuFitGainPrmSouShin.Name = "MnuFitGainPrmSouShin"
        resources.ApplyResources(Me.MnuFitGainPrmSouShin, "MnuFitGainPrmSouShin")
        '
        'MnuEepromKakiKomi
        '
        Me.MnuEepromKakiKomi.Name = "MnuEepromKakiKomi"
        resources.ApplyResources(Me.MnuEepromKakiKomi, "MnuEepromKakiKomi")
        '
        'FrmFitGain2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tlpFlow)
        Me.Controls.Add(Me.lblStep)
        Me.Controls.Add(Me.tlpFooter)
        Me.Controls.Add(Me.pnlFitGain)
        Me.Controls.Add(Me.MainMenu1)
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MinimizeBox = False
        Me.Name = "FrmFitGain2"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        Me.pnlStep3_Waku1.ResumeLayout(False)
        Me.pnlStep3_Waku1.PerformLayout()
        CType(Me.dgvStep3_Adaptive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbxStep4_SelectCommand.ResumeLayout(False)
        Me.gbxStep4_SelectCommand.PerformLayout()
        Me.tpStep5_Data_Cond.ResumeLayout(False)
        Me.tpStep5_Data_Cond.PerformLayout()
        CType(Me.dgvStep5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpStep5_Data_Setting.ResumeLayout(False)
        Me.tlpStep5_Condition.ResumeLayout(False)
        Me.pnlStep5_Index1.ResumeLayout(False)
        CType(Me.nudStep5_LimVal1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep5_Index2.ResumeLayout(False)
        CType(Me.nudStep5_LimVal2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep5_Index3.ResumeLayout(False)
        CType(Me.nudStep5_LimVal3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep5_Index4.ResumeLayout(False)
        CType(Me.nudStep5_LimVal4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpStep5_Data_Manual.ResumeLayout(False)
        CType(Me.dgvStep5_Manual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStep5_Legend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep1_Level, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep2_AccTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep2_Velocity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep4_Wait, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep4_Velocity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep4_AccTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep3_FirTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep4_Rotary, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep3_Count, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep4_Count, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudStep5_Count, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStep5_Index, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        CType(Me.PicArrow1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep1.ResumeLayout(False)
        Me.gbxStep1_Solution.ResumeLayout(False)
        Me.gbxStep1_Search.ResumeLayout(False)
        Me.gbxStep1_Mode.ResumeLayout(False)
        Me.gbxStep1_Mach.ResumeLayout(False)
        Me.gbxStep1_Index.ResumeLayout(False)
        Me.gbxStep1_Index.PerformLayout()
        Me.gbxStep1_Option.ResumeLayout(False)
        Me.gbxStep1_Option.PerformLayout()
        CType(Me.nudStep1_INP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep2.ResumeLayout(False)
        Me.gbxStep2_AreaSetting.ResumeLayout(False)
        Me.tlpStep2_Setting.ResumeLayout(False)
        Me.gbxStep2_Measure.ResumeLayout(False)
        Me.tlpStep2_Measure.ResumeLayout(False)
        CType(Me.nudStep2_Count, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpStep2_Result.ResumeLayout(False)
        CType(Me.dgvStep2_Index, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep3.ResumeLayout(False)
        Me.gbxStep3_Measure.ResumeLayout(False)
        Me.pnlStep3_Waku0.ResumeLayout(False)
        Me.tlpStep3_Count.ResumeLayout(False)
        Me.gbxStep5_Recommend.ResumeLayout(False)
        Me.tlpStep5_Main.ResumeLayout(False)
        Me.tabStep5_Data.ResumeLayout(False)
        Me.pnlStep5_Trial.ResumeLayout(False)
        Me.pnlStep5_Trial.PerformLayout()
        Me.tlpStep5_Count.ResumeLayout(False)
        CType(Me.PicArrow0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicArrow4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tlpFlow.ResumeLayout(False)
        CType(Me.PicArrow5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFitGain.ResumeLayout(False)
        Me.pnlStep4.ResumeLayout(False)
        Me.gbxStep4_AreaSetting.ResumeLayout(False)
        Me.tlpStep4_Setting.ResumeLayout(False)
        Me.gbxStep4_Measure.ResumeLayout(False)
        Me.tlpStep4_Count.ResumeLayout(False)
        Me.tlpStep4_Count.PerformLayout()
        CType(Me.nudStep4_EndRigidity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgvStep4_Index, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlStep5.ResumeLayout(False)
        Me.tlpFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
