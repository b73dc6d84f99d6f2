Imports System.ComponentModel
Partial Class SimMotorForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SimMotorForm))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series4 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series5 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series7 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series8 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title1 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title2 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title3 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Title4 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title5 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title6 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Dim Title7 As System.Windows.Forms.DataVisualization.Charting.Title = New System.Windows.Forms.DataVisualization.Charting.Title()
        Me.OpenWaveFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ParaGridView = New System.Windows.Forms.DataGridView()
        Me.Column0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LoadRMSLabel = New System.Windows.Forms.Label()
        Me.SimRMSLabel = New System.Windows.Forms.Label()
        Me.LoadLabel = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MnuFile = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuFileOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MnuFileExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSimulation = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuSimulationExecute = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOptionLanguage = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOptionLangJapanese = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOptionLangEnglish = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOptionLangChinese = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuOptionLangKorian = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpSimMotor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MnuHelpVersion = New System.Windows.Forms.ToolStripMenuItem()
        Me.AmpNameLabel = New System.Windows.Forms.Label()
        Me.MotorNameLabel = New System.Windows.Forms.Label()
        Me.MeasureDateLabel = New System.Windows.Forms.Label()
        Me.SettlingTimeLabel = New System.Windows.Forms.Label()
        Me.SettlingSimLabel = New System.Windows.Forms.Label()
        Me.SettlingLoadLabel = New System.Windows.Forms.Label()
        Me.FileReadButton = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CmdATextBox = New System.Windows.Forms.TextBox()
        Me.CmdVTextBox = New System.Windows.Forms.TextBox()
        Me.CmdXTextBox = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CmdVelButton = New System.Windows.Forms.Button()
        Me.SimButton = New System.Windows.Forms.Button()
        Me.SimDispCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ResoTextBox = New System.Windows.Forms.TextBox()
        Me.JlRatioLabel = New System.Windows.Forms.Label()
        Me.JmRatioLabel = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.RotorPictureBox = New System.Windows.Forms.PictureBox()
        Me.JmPictureBox = New System.Windows.Forms.PictureBox()
        Me.BarPictureBox = New System.Windows.Forms.PictureBox()
        Me.AntiResoTextBox = New System.Windows.Forms.TextBox()
        Me.JLPictureBox = New System.Windows.Forms.PictureBox()
        Me.AntiResoLabel = New System.Windows.Forms.Label()
        Me.ResoLabel = New System.Windows.Forms.Label()
        Me.ResoCheckBox = New System.Windows.Forms.CheckBox()
        Me.RealJLabel = New System.Windows.Forms.Label()
        Me.RealJTextBox = New System.Windows.Forms.TextBox()
        Me.JAutoCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ABS20bitRadioButton = New System.Windows.Forms.RadioButton()
        Me.INC2500RadioButton = New System.Windows.Forms.RadioButton()
        Me.ABS17bitRadioButton = New System.Windows.Forms.RadioButton()
        Me.CoinTextBox = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SamplingTimeLabel = New System.Windows.Forms.Label()
        Me.TimeNumberNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TimeUnitTextBox = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RTATModeNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.RTATStiffnessNumericUpDown = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RTATSettingButton = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.EGRTextBox = New System.Windows.Forms.TextBox()
        Me.EGRLabel = New System.Windows.Forms.Label()
        Me.EGRCheckBox = New System.Windows.Forms.CheckBox()
        Me.DefaultParameterButton = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.PWMComboBox = New System.Windows.Forms.ComboBox()
        Me.PWMLabel = New System.Windows.Forms.Label()
        Me.PWMCheckBox = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.JTRTextBox = New System.Windows.Forms.TextBox()
        Me.JTRLabel = New System.Windows.Forms.Label()
        Me.JTRCheckBox = New System.Windows.Forms.CheckBox()
        Me.WaveTabControl = New System.Windows.Forms.TabControl()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.ChartWave = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.CmsChart = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CmnWavCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnWavSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnWavSetup = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnWavPrint = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnWavUnZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.CmnWavUnAllZoom = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.ChartFFT = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.FFTMeasureLabel1 = New System.Windows.Forms.Label()
        Me.FFTSimLabel2 = New System.Windows.Forms.Label()
        Me.FFTLoadLabel1 = New System.Windows.Forms.Label()
        Me.FFTLoadLabel2 = New System.Windows.Forms.Label()
        Me.FFTSimLabel1 = New System.Windows.Forms.Label()
        Me.FFTMeasureLabel2 = New System.Windows.Forms.Label()
        Me.FFTGainRadioButton2 = New System.Windows.Forms.RadioButton()
        Me.FFTGainRadioButton1 = New System.Windows.Forms.RadioButton()
        Me.FFTTypeComboBox = New System.Windows.Forms.ComboBox()
        Me.LoadDispCheckBox = New System.Windows.Forms.CheckBox()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.SaveWaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        CType(Me.ParaGridView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.RotorPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JmPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.JLPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.TimeNumberNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        CType(Me.RTATModeNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTATStiffnessNumericUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.WaveTabControl.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.ChartWave, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CmsChart.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        CType(Me.ChartFFT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenWaveFileDialog
        '
        resources.ApplyResources(Me.OpenWaveFileDialog, "OpenWaveFileDialog")
        '
        'ParaGridView
        '
        Me.ParaGridView.AllowUserToAddRows = False
        Me.ParaGridView.AllowUserToDeleteRows = False
        Me.ParaGridView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ParaGridView.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column0, Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        resources.ApplyResources(Me.ParaGridView, "ParaGridView")
        Me.ParaGridView.MultiSelect = False
        Me.ParaGridView.Name = "ParaGridView"
        Me.ParaGridView.RowTemplate.Height = 21
        Me.HelpProvider1.SetShowHelp(Me.ParaGridView, CType(resources.GetObject("ParaGridView.ShowHelp"), Boolean))
        '
        'Column0
        '
        resources.ApplyResources(Me.Column0, "Column0")
        Me.Column0.Name = "Column0"
        Me.Column0.ReadOnly = True
        Me.Column0.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column1
        '
        resources.ApplyResources(Me.Column1, "Column1")
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column2
        '
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        resources.ApplyResources(Me.Column4, "Column4")
        Me.Column4.Name = "Column4"
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'LoadRMSLabel
        '
        resources.ApplyResources(Me.LoadRMSLabel, "LoadRMSLabel")
        Me.LoadRMSLabel.Name = "LoadRMSLabel"
        Me.HelpProvider1.SetShowHelp(Me.LoadRMSLabel, CType(resources.GetObject("LoadRMSLabel.ShowHelp"), Boolean))
        '
        'SimRMSLabel
        '
        resources.ApplyResources(Me.SimRMSLabel, "SimRMSLabel")
        Me.SimRMSLabel.Name = "SimRMSLabel"
        Me.HelpProvider1.SetShowHelp(Me.SimRMSLabel, CType(resources.GetObject("SimRMSLabel.ShowHelp"), Boolean))
        '
        'LoadLabel
        '
        resources.ApplyResources(Me.LoadLabel, "LoadLabel")
        Me.LoadLabel.Name = "LoadLabel"
        Me.HelpProvider1.SetShowHelp(Me.LoadLabel, CType(resources.GetObject("LoadLabel.ShowHelp"), Boolean))
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFile, Me.MnuSimulation, Me.MnuOption, Me.MnuHelp})
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.HelpProvider1.SetShowHelp(Me.MenuStrip1, CType(resources.GetObject("MenuStrip1.ShowHelp"), Boolean))
        '
        'MnuFile
        '
        Me.MnuFile.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuFileOpen, Me.toolStripSeparator1, Me.MnuFileExit})
        Me.MnuFile.Name = "MnuFile"
        resources.ApplyResources(Me.MnuFile, "MnuFile")
        '
        'MnuFileOpen
        '
        resources.ApplyResources(Me.MnuFileOpen, "MnuFileOpen")
        Me.MnuFileOpen.Name = "MnuFileOpen"
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        resources.ApplyResources(Me.toolStripSeparator1, "toolStripSeparator1")
        '
        'MnuFileExit
        '
        Me.MnuFileExit.Name = "MnuFileExit"
        resources.ApplyResources(Me.MnuFileExit, "MnuFileExit")
        '
        'MnuSimulation
        '
        Me.MnuSimulation.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuSimulationExecute})
        Me.MnuSimulation.Name = "MnuSimulation"
        resources.ApplyResources(Me.MnuSimulation, "MnuSimulation")
        '
        'MnuSimulationExecute
        '
        Me.MnuSimulationExecute.Name = "MnuSimulationExecute"
        resources.ApplyResources(Me.MnuSimulationExecute, "MnuSimulationExecute")
        '
        'MnuOption
        '
        Me.MnuOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOptionLanguage})
        Me.MnuOption.Name = "MnuOption"
        resources.ApplyResources(Me.MnuOption, "MnuOption")
        '
        'MnuOptionLanguage
        '
        Me.MnuOptionLanguage.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuOptionLangJapanese, Me.MnuOptionLangEnglish, Me.MnuOptionLangChinese, Me.MnuOptionLangKorian})
        Me.MnuOptionLanguage.Name = "MnuOptionLanguage"
        resources.ApplyResources(Me.MnuOptionLanguage, "MnuOptionLanguage")
        '
        'MnuOptionLangJapanese
        '
        Me.MnuOptionLangJapanese.Name = "MnuOptionLangJapanese"
        resources.ApplyResources(Me.MnuOptionLangJapanese, "MnuOptionLangJapanese")
        '
        'MnuOptionLangEnglish
        '
        Me.MnuOptionLangEnglish.Name = "MnuOptionLangEnglish"
        resources.ApplyResources(Me.MnuOptionLangEnglish, "MnuOptionLangEnglish")
        '
        'MnuOptionLangChinese
        '
        Me.MnuOptionLangChinese.Name = "MnuOptionLangChinese"
        resources.ApplyResources(Me.MnuOptionLangChinese, "MnuOptionLangChinese")
        '
        'MnuOptionLangKorian
        '
        Me.MnuOptionLangKorian.Name = "MnuOptionLangKorian"
        resources.ApplyResources(Me.MnuOptionLangKorian, "MnuOptionLangKorian")
        '
        'MnuHelp
        '
        Me.MnuHelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MnuHelpSimMotor, Me.MnuHelpVersion})
        Me.MnuHelp.Name = "MnuHelp"
        resources.ApplyResources(Me.MnuHelp, "MnuHelp")
        '
        'MnuHelpSimMotor
        '
        Me.MnuHelpSimMotor.Name = "MnuHelpSimMotor"
        resources.ApplyResources(Me.MnuHelpSimMotor, "MnuHelpSimMotor")
        '
        'MnuHelpVersion
        '
        Me.MnuHelpVersion.Name = "MnuHelpVersion"
        resources.ApplyResources(Me.MnuHelpVersion, "MnuHelpVersion")
        '
        'AmpNameLabel
        '
        resources.ApplyResources(Me.AmpNameLabel, "AmpNameLabel")
        Me.AmpNameLabel.Name = "AmpNameLabel"
        Me.HelpProvider1.SetShowHelp(Me.AmpNameLabel, CType(resources.GetObject("AmpNameLabel.ShowHelp"), Boolean))
        '
        'MotorNameLabel
        '
        resources.ApplyResources(Me.MotorNameLabel, "MotorNameLabel")
        Me.MotorNameLabel.Name = "MotorNameLabel"
        Me.HelpProvider1.SetShowHelp(Me.MotorNameLabel, CType(resources.GetObject("MotorNameLabel.ShowHelp"), Boolean))
        '
        'MeasureDateLabel
        '
        resources.ApplyResources(Me.MeasureDateLabel, "MeasureDateLabel")
        Me.MeasureDateLabel.Name = "MeasureDateLabel"
        Me.HelpProvider1.SetShowHelp(Me.MeasureDateLabel, CType(resources.GetObject("MeasureDateLabel.ShowHelp"), Boolean))
        '
        'SettlingTimeLabel
        '
        resources.ApplyResources(Me.SettlingTimeLabel, "SettlingTimeLabel")
        Me.SettlingTimeLabel.Name = "SettlingTimeLabel"
        Me.HelpProvider1.SetShowHelp(Me.SettlingTimeLabel, CType(resources.GetObject("SettlingTimeLabel.ShowHelp"), Boolean))
        '
        'SettlingSimLabel
        '
        resources.ApplyResources(Me.SettlingSimLabel, "SettlingSimLabel")
        Me.SettlingSimLabel.Name = "SettlingSimLabel"
        Me.HelpProvider1.SetShowHelp(Me.SettlingSimLabel, CType(resources.GetObject("SettlingSimLabel.ShowHelp"), Boolean))
        '
        'SettlingLoadLabel
        '
        resources.ApplyResources(Me.SettlingLoadLabel, "SettlingLoadLabel")
        Me.SettlingLoadLabel.Name = "SettlingLoadLabel"
        Me.HelpProvider1.SetShowHelp(Me.SettlingLoadLabel, CType(resources.GetObject("SettlingLoadLabel.ShowHelp"), Boolean))
        '
        'FileReadButton
        '
        resources.ApplyResources(Me.FileReadButton, "FileReadButton")
        Me.FileReadButton.Name = "FileReadButton"
        Me.HelpProvider1.SetShowHelp(Me.FileReadButton, CType(resources.GetObject("FileReadButton.ShowHelp"), Boolean))
        Me.FileReadButton.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CmdATextBox)
        Me.GroupBox3.Controls.Add(Me.CmdVTextBox)
        Me.GroupBox3.Controls.Add(Me.CmdXTextBox)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox3, CType(resources.GetObject("GroupBox3.ShowHelp"), Boolean))
        Me.GroupBox3.TabStop = False
        '
        'CmdATextBox
        '
        resources.ApplyResources(Me.CmdATextBox, "CmdATextBox")
        Me.CmdATextBox.Name = "CmdATextBox"
        Me.HelpProvider1.SetShowHelp(Me.CmdATextBox, CType(resources.GetObject("CmdATextBox.ShowHelp"), Boolean))
        '
        'CmdVTextBox
        '
        resources.ApplyResources(Me.CmdVTextBox, "CmdVTextBox")
        Me.CmdVTextBox.Name = "CmdVTextBox"
        Me.HelpProvider1.SetShowHelp(Me.CmdVTextBox, CType(resources.GetObject("CmdVTextBox.ShowHelp"), Boolean))
        '
        'CmdXTextBox
        '
        resources.ApplyResources(Me.CmdXTextBox, "CmdXTextBox")
        Me.CmdXTextBox.Name = "CmdXTextBox"
        Me.HelpProvider1.SetShowHelp(Me.CmdXTextBox, CType(resources.GetObject("CmdXTextBox.ShowHelp"), Boolean))
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        Me.HelpProvider1.SetShowHelp(Me.Label4, CType(resources.GetObject("Label4.ShowHelp"), Boolean))
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        Me.HelpProvider1.SetShowHelp(Me.Label3, CType(resources.GetObject("Label3.ShowHelp"), Boolean))
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        Me.HelpProvider1.SetShowHelp(Me.Label2, CType(resources.GetObject("Label2.ShowHelp"), Boolean))
        '
        'CmdVelButton
        '
        resources.ApplyResources(Me.CmdVelButton, "CmdVelButton")
        Me.CmdVelButton.Name = "CmdVelButton"
        Me.HelpProvider1.SetShowHelp(Me.CmdVelButton, CType(resources.GetObject("CmdVelButton.ShowHelp"), Boolean))
        Me.CmdVelButton.UseVisualStyleBackColor = True
        '
        'SimButton
        '
        resources.ApplyResources(Me.SimButton, "SimButton")
        Me.SimButton.Name = "SimButton"
        Me.HelpProvider1.SetShowHelp(Me.SimButton, CType(resources.GetObject("SimButton.ShowHelp"), Boolean))
        Me.SimButton.UseVisualStyleBackColor = True
        '
        'SimDispCheckBox
        '
        resources.ApplyResources(Me.SimDispCheckBox, "SimDispCheckBox")
        Me.SimDispCheckBox.Checked = True
        Me.SimDispCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SimDispCheckBox.Name = "SimDispCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.SimDispCheckBox, CType(resources.GetObject("SimDispCheckBox.ShowHelp"), Boolean))
        Me.SimDispCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ResoTextBox)
        Me.GroupBox1.Controls.Add(Me.JlRatioLabel)
        Me.GroupBox1.Controls.Add(Me.JmRatioLabel)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.RotorPictureBox)
        Me.GroupBox1.Controls.Add(Me.JmPictureBox)
        Me.GroupBox1.Controls.Add(Me.BarPictureBox)
        Me.GroupBox1.Controls.Add(Me.AntiResoTextBox)
        Me.GroupBox1.Controls.Add(Me.JLPictureBox)
        Me.GroupBox1.Controls.Add(Me.AntiResoLabel)
        Me.GroupBox1.Controls.Add(Me.ResoLabel)
        Me.GroupBox1.Controls.Add(Me.ResoCheckBox)
        Me.GroupBox1.Controls.Add(Me.RealJLabel)
        Me.GroupBox1.Controls.Add(Me.RealJTextBox)
        Me.GroupBox1.Controls.Add(Me.JAutoCheckBox)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox1, CType(resources.GetObject("GroupBox1.ShowHelp"), Boolean))
        Me.GroupBox1.TabStop = False
        '
        'ResoTextBox
        '
        resources.ApplyResources(Me.ResoTextBox, "ResoTextBox")
        Me.ResoTextBox.Name = "ResoTextBox"
        Me.HelpProvider1.SetShowHelp(Me.ResoTextBox, CType(resources.GetObject("ResoTextBox.ShowHelp"), Boolean))
        '
        'JlRatioLabel
        '
        resources.ApplyResources(Me.JlRatioLabel, "JlRatioLabel")
        Me.JlRatioLabel.Name = "JlRatioLabel"
        Me.HelpProvider1.SetShowHelp(Me.JlRatioLabel, CType(resources.GetObject("JlRatioLabel.ShowHelp"), Boolean))
        '
        'JmRatioLabel
        '
        resources.ApplyResources(Me.JmRatioLabel, "JmRatioLabel")
        Me.JmRatioLabel.Name = "JmRatioLabel"
        Me.HelpProvider1.SetShowHelp(Me.JmRatioLabel, CType(resources.GetObject("JmRatioLabel.ShowHelp"), Boolean))
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        Me.HelpProvider1.SetShowHelp(Me.Label10, CType(resources.GetObject("Label10.ShowHelp"), Boolean))
        '
        'RotorPictureBox
        '
        Me.RotorPictureBox.BackColor = System.Drawing.Color.Gainsboro
        Me.RotorPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.RotorPictureBox, "RotorPictureBox")
        Me.RotorPictureBox.Name = "RotorPictureBox"
        Me.HelpProvider1.SetShowHelp(Me.RotorPictureBox, CType(resources.GetObject("RotorPictureBox.ShowHelp"), Boolean))
        Me.RotorPictureBox.TabStop = False
        '
        'JmPictureBox
        '
        Me.JmPictureBox.BackColor = System.Drawing.Color.White
        Me.JmPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.JmPictureBox, "JmPictureBox")
        Me.JmPictureBox.Name = "JmPictureBox"
        Me.HelpProvider1.SetShowHelp(Me.JmPictureBox, CType(resources.GetObject("JmPictureBox.ShowHelp"), Boolean))
        Me.JmPictureBox.TabStop = False
        '
        'BarPictureBox
        '
        Me.BarPictureBox.BackColor = System.Drawing.Color.Black
        Me.BarPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.BarPictureBox, "BarPictureBox")
        Me.BarPictureBox.Name = "BarPictureBox"
        Me.HelpProvider1.SetShowHelp(Me.BarPictureBox, CType(resources.GetObject("BarPictureBox.ShowHelp"), Boolean))
        Me.BarPictureBox.TabStop = False
        '
        'AntiResoTextBox
        '
        resources.ApplyResources(Me.AntiResoTextBox, "AntiResoTextBox")
        Me.AntiResoTextBox.Name = "AntiResoTextBox"
        Me.HelpProvider1.SetShowHelp(Me.AntiResoTextBox, CType(resources.GetObject("AntiResoTextBox.ShowHelp"), Boolean))
        '
        'JLPictureBox
        '
        Me.JLPictureBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.JLPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.JLPictureBox, "JLPictureBox")
        Me.JLPictureBox.Name = "JLPictureBox"
        Me.HelpProvider1.SetShowHelp(Me.JLPictureBox, CType(resources.GetObject("JLPictureBox.ShowHelp"), Boolean))
        Me.JLPictureBox.TabStop = False
        '
        'AntiResoLabel
        '
        resources.ApplyResources(Me.AntiResoLabel, "AntiResoLabel")
        Me.AntiResoLabel.Name = "AntiResoLabel"
        Me.HelpProvider1.SetShowHelp(Me.AntiResoLabel, CType(resources.GetObject("AntiResoLabel.ShowHelp"), Boolean))
        '
        'ResoLabel
        '
        resources.ApplyResources(Me.ResoLabel, "ResoLabel")
        Me.ResoLabel.Name = "ResoLabel"
        Me.HelpProvider1.SetShowHelp(Me.ResoLabel, CType(resources.GetObject("ResoLabel.ShowHelp"), Boolean))
        '
        'ResoCheckBox
        '
        resources.ApplyResources(Me.ResoCheckBox, "ResoCheckBox")
        Me.ResoCheckBox.Name = "ResoCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.ResoCheckBox, CType(resources.GetObject("ResoCheckBox.ShowHelp"), Boolean))
        Me.ResoCheckBox.UseVisualStyleBackColor = True
        '
        'RealJLabel
        '
        resources.ApplyResources(Me.RealJLabel, "RealJLabel")
        Me.RealJLabel.Name = "RealJLabel"
        Me.HelpProvider1.SetShowHelp(Me.RealJLabel, CType(resources.GetObject("RealJLabel.ShowHelp"), Boolean))
        '
        'RealJTextBox
        '
        resources.ApplyResources(Me.RealJTextBox, "RealJTextBox")
        Me.RealJTextBox.Name = "RealJTextBox"
        Me.HelpProvider1.SetShowHelp(Me.RealJTextBox, CType(resources.GetObject("RealJTextBox.ShowHelp"), Boolean))
        '
        'JAutoCheckBox
        '
        resources.ApplyResources(Me.JAutoCheckBox, "JAutoCheckBox")
        Me.JAutoCheckBox.Checked = True
        Me.JAutoCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JAutoCheckBox.Name = "JAutoCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.JAutoCheckBox, CType(resources.GetObject("JAutoCheckBox.ShowHelp"), Boolean))
        Me.JAutoCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ABS20bitRadioButton)
        Me.GroupBox2.Controls.Add(Me.INC2500RadioButton)
        Me.GroupBox2.Controls.Add(Me.ABS17bitRadioButton)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox2, CType(resources.GetObject("GroupBox2.ShowHelp"), Boolean))
        Me.GroupBox2.TabStop = False
        '
        'ABS20bitRadioButton
        '
        resources.ApplyResources(Me.ABS20bitRadioButton, "ABS20bitRadioButton")
        Me.ABS20bitRadioButton.Checked = True
        Me.ABS20bitRadioButton.Name = "ABS20bitRadioButton"
        Me.HelpProvider1.SetShowHelp(Me.ABS20bitRadioButton, CType(resources.GetObject("ABS20bitRadioButton.ShowHelp"), Boolean))
        Me.ABS20bitRadioButton.TabStop = True
        Me.ABS20bitRadioButton.UseVisualStyleBackColor = True
        '
        'INC2500RadioButton
        '
        resources.ApplyResources(Me.INC2500RadioButton, "INC2500RadioButton")
        Me.INC2500RadioButton.Name = "INC2500RadioButton"
        Me.HelpProvider1.SetShowHelp(Me.INC2500RadioButton, CType(resources.GetObject("INC2500RadioButton.ShowHelp"), Boolean))
        Me.INC2500RadioButton.UseVisualStyleBackColor = True
        '
        'ABS17bitRadioButton
        '
        resources.ApplyResources(Me.ABS17bitRadioButton, "ABS17bitRadioButton")
        Me.ABS17bitRadioButton.Name = "ABS17bitRadioButton"
        Me.HelpProvider1.SetShowHelp(Me.ABS17bitRadioButton, CType(resources.GetObject("ABS17bitRadioButton.ShowHelp"), Boolean))
        Me.ABS17bitRadioButton.UseVisualStyleBackColor = True
        '
        'CoinTextBox
        '
        resources.ApplyResources(Me.CoinTextBox, "CoinTextBox")
        Me.CoinTextBox.Name = "CoinTextBox"
        Me.HelpProvider1.SetShowHelp(Me.CoinTextBox, CType(resources.GetObject("CoinTextBox.ShowHelp"), Boolean))
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        Me.HelpProvider1.SetShowHelp(Me.Label5, CType(resources.GetObject("Label5.ShowHelp"), Boolean))
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.CoinTextBox)
        resources.ApplyResources(Me.GroupBox4, "GroupBox4")
        Me.GroupBox4.Name = "GroupBox4"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox4, CType(resources.GetObject("GroupBox4.ShowHelp"), Boolean))
        Me.GroupBox4.TabStop = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.SamplingTimeLabel)
        Me.GroupBox5.Controls.Add(Me.TimeNumberNumericUpDown)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.TimeUnitTextBox)
        resources.ApplyResources(Me.GroupBox5, "GroupBox5")
        Me.GroupBox5.Name = "GroupBox5"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox5, CType(resources.GetObject("GroupBox5.ShowHelp"), Boolean))
        Me.GroupBox5.TabStop = False
        '
        'SamplingTimeLabel
        '
        resources.ApplyResources(Me.SamplingTimeLabel, "SamplingTimeLabel")
        Me.SamplingTimeLabel.Name = "SamplingTimeLabel"
        Me.HelpProvider1.SetShowHelp(Me.SamplingTimeLabel, CType(resources.GetObject("SamplingTimeLabel.ShowHelp"), Boolean))
        '
        'TimeNumberNumericUpDown
        '
        resources.ApplyResources(Me.TimeNumberNumericUpDown, "TimeNumberNumericUpDown")
        Me.TimeNumberNumericUpDown.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.TimeNumberNumericUpDown.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.TimeNumberNumericUpDown.Name = "TimeNumberNumericUpDown"
        Me.HelpProvider1.SetShowHelp(Me.TimeNumberNumericUpDown, CType(resources.GetObject("TimeNumberNumericUpDown.ShowHelp"), Boolean))
        Me.TimeNumberNumericUpDown.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        Me.HelpProvider1.SetShowHelp(Me.Label7, CType(resources.GetObject("Label7.ShowHelp"), Boolean))
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        Me.HelpProvider1.SetShowHelp(Me.Label6, CType(resources.GetObject("Label6.ShowHelp"), Boolean))
        '
        'TimeUnitTextBox
        '
        resources.ApplyResources(Me.TimeUnitTextBox, "TimeUnitTextBox")
        Me.TimeUnitTextBox.Name = "TimeUnitTextBox"
        Me.TimeUnitTextBox.ReadOnly = True
        Me.HelpProvider1.SetShowHelp(Me.TimeUnitTextBox, CType(resources.GetObject("TimeUnitTextBox.ShowHelp"), Boolean))
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.RTATModeNumericUpDown)
        Me.GroupBox6.Controls.Add(Me.RTATStiffnessNumericUpDown)
        Me.GroupBox6.Controls.Add(Me.Label9)
        Me.GroupBox6.Controls.Add(Me.RTATSettingButton)
        Me.GroupBox6.Controls.Add(Me.Label8)
        resources.ApplyResources(Me.GroupBox6, "GroupBox6")
        Me.GroupBox6.Name = "GroupBox6"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox6, CType(resources.GetObject("GroupBox6.ShowHelp"), Boolean))
        Me.GroupBox6.TabStop = False
        '
        'RTATModeNumericUpDown
        '
        resources.ApplyResources(Me.RTATModeNumericUpDown, "RTATModeNumericUpDown")
        Me.RTATModeNumericUpDown.Maximum = New Decimal(New Integer() {6, 0, 0, 0})
        Me.RTATModeNumericUpDown.Name = "RTATModeNumericUpDown"
        Me.HelpProvider1.SetShowHelp(Me.RTATModeNumericUpDown, CType(resources.GetObject("RTATModeNumericUpDown.ShowHelp"), Boolean))
        Me.RTATModeNumericUpDown.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'RTATStiffnessNumericUpDown
        '
        resources.ApplyResources(Me.RTATStiffnessNumericUpDown, "RTATStiffnessNumericUpDown")
        Me.RTATStiffnessNumericUpDown.Maximum = New Decimal(New Integer() {31, 0, 0, 0})
        Me.RTATStiffnessNumericUpDown.Name = "RTATStiffnessNumericUpDown"
        Me.HelpProvider1.SetShowHelp(Me.RTATStiffnessNumericUpDown, CType(resources.GetObject("RTATStiffnessNumericUpDown.ShowHelp"), Boolean))
        Me.RTATStiffnessNumericUpDown.Value = New Decimal(New Integer() {11, 0, 0, 0})
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        Me.HelpProvider1.SetShowHelp(Me.Label9, CType(resources.GetObject("Label9.ShowHelp"), Boolean))
        '
        'RTATSettingButton
        '
        resources.ApplyResources(Me.RTATSettingButton, "RTATSettingButton")
        Me.RTATSettingButton.Name = "RTATSettingButton"
        Me.HelpProvider1.SetShowHelp(Me.RTATSettingButton, CType(resources.GetObject("RTATSettingButton.ShowHelp"), Boolean))
        Me.RTATSettingButton.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        Me.HelpProvider1.SetShowHelp(Me.Label8, CType(resources.GetObject("Label8.ShowHelp"), Boolean))
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.TabControl1, CType(resources.GetObject("TabControl1.ShowHelp"), Boolean))
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.GroupBox9)
        Me.TabPage1.Controls.Add(Me.DefaultParameterButton)
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.ForeColor = System.Drawing.SystemColors.ControlText
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, CType(resources.GetObject("TabPage1.ShowHelp"), Boolean))
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.EGRTextBox)
        Me.GroupBox9.Controls.Add(Me.EGRLabel)
        Me.GroupBox9.Controls.Add(Me.EGRCheckBox)
        resources.ApplyResources(Me.GroupBox9, "GroupBox9")
        Me.GroupBox9.Name = "GroupBox9"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox9, CType(resources.GetObject("GroupBox9.ShowHelp"), Boolean))
        Me.GroupBox9.TabStop = False
        '
        'EGRTextBox
        '
        resources.ApplyResources(Me.EGRTextBox, "EGRTextBox")
        Me.EGRTextBox.Name = "EGRTextBox"
        Me.HelpProvider1.SetShowHelp(Me.EGRTextBox, CType(resources.GetObject("EGRTextBox.ShowHelp"), Boolean))
        '
        'EGRLabel
        '
        resources.ApplyResources(Me.EGRLabel, "EGRLabel")
        Me.EGRLabel.Name = "EGRLabel"
        Me.HelpProvider1.SetShowHelp(Me.EGRLabel, CType(resources.GetObject("EGRLabel.ShowHelp"), Boolean))
        '
        'EGRCheckBox
        '
        resources.ApplyResources(Me.EGRCheckBox, "EGRCheckBox")
        Me.EGRCheckBox.Checked = True
        Me.EGRCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EGRCheckBox.Name = "EGRCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.EGRCheckBox, CType(resources.GetObject("EGRCheckBox.ShowHelp"), Boolean))
        Me.EGRCheckBox.UseVisualStyleBackColor = True
        '
        'DefaultParameterButton
        '
        resources.ApplyResources(Me.DefaultParameterButton, "DefaultParameterButton")
        Me.DefaultParameterButton.Name = "DefaultParameterButton"
        Me.HelpProvider1.SetShowHelp(Me.DefaultParameterButton, CType(resources.GetObject("DefaultParameterButton.ShowHelp"), Boolean))
        Me.DefaultParameterButton.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Controls.Add(Me.CmdVelButton)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.HelpProvider1.SetShowHelp(Me.TabPage2, CType(resources.GetObject("TabPage2.ShowHelp"), Boolean))
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.HelpProvider1.SetShowHelp(Me.TabPage3, CType(resources.GetObject("TabPage3.ShowHelp"), Boolean))
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox8)
        Me.TabPage4.Controls.Add(Me.GroupBox7)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        resources.ApplyResources(Me.TabPage4, "TabPage4")
        Me.TabPage4.Name = "TabPage4"
        Me.HelpProvider1.SetShowHelp(Me.TabPage4, CType(resources.GetObject("TabPage4.ShowHelp"), Boolean))
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.PWMComboBox)
        Me.GroupBox8.Controls.Add(Me.PWMLabel)
        Me.GroupBox8.Controls.Add(Me.PWMCheckBox)
        resources.ApplyResources(Me.GroupBox8, "GroupBox8")
        Me.GroupBox8.Name = "GroupBox8"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox8, CType(resources.GetObject("GroupBox8.ShowHelp"), Boolean))
        Me.GroupBox8.TabStop = False
        '
        'PWMComboBox
        '
        resources.ApplyResources(Me.PWMComboBox, "PWMComboBox")
        Me.PWMComboBox.FormattingEnabled = True
        Me.PWMComboBox.Items.AddRange(New Object() {resources.GetString("PWMComboBox.Items"), resources.GetString("PWMComboBox.Items1")})
        Me.PWMComboBox.Name = "PWMComboBox"
        Me.HelpProvider1.SetShowHelp(Me.PWMComboBox, CType(resources.GetObject("PWMComboBox.ShowHelp"), Boolean))
        '
        'PWMLabel
        '
        resources.ApplyResources(Me.PWMLabel, "PWMLabel")
        Me.PWMLabel.Name = "PWMLabel"
        Me.HelpProvider1.SetShowHelp(Me.PWMLabel, CType(resources.GetObject("PWMLabel.ShowHelp"), Boolean))
        '
        'PWMCheckBox
        '
        resources.ApplyResources(Me.PWMCheckBox, "PWMCheckBox")
        Me.PWMCheckBox.Checked = True
        Me.PWMCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PWMCheckBox.Name = "PWMCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.PWMCheckBox, CType(resources.GetObject("PWMCheckBox.ShowHelp"), Boolean))
        Me.PWMCheckBox.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.JTRTextBox)
        Me.GroupBox7.Controls.Add(Me.JTRLabel)
        Me.GroupBox7.Controls.Add(Me.JTRCheckBox)
        resources.ApplyResources(Me.GroupBox7, "GroupBox7")
        Me.GroupBox7.Name = "GroupBox7"
        Me.HelpProvider1.SetShowHelp(Me.GroupBox7, CType(resources.GetObject("GroupBox7.ShowHelp"), Boolean))
        Me.GroupBox7.TabStop = False
        '
        'JTRTextBox
        '
        resources.ApplyResources(Me.JTRTextBox, "JTRTextBox")
        Me.JTRTextBox.Name = "JTRTextBox"
        Me.HelpProvider1.SetShowHelp(Me.JTRTextBox, CType(resources.GetObject("JTRTextBox.ShowHelp"), Boolean))
        '
        'JTRLabel
        '
        resources.ApplyResources(Me.JTRLabel, "JTRLabel")
        Me.JTRLabel.Name = "JTRLabel"
        Me.HelpProvider1.SetShowHelp(Me.JTRLabel, CType(resources.GetObject("JTRLabel.ShowHelp"), Boolean))
        '
        'JTRCheckBox
        '
        resources.ApplyResources(Me.JTRCheckBox, "JTRCheckBox")
        Me.JTRCheckBox.Checked = True
        Me.JTRCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.JTRCheckBox.Name = "JTRCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.JTRCheckBox, CType(resources.GetObject("JTRCheckBox.ShowHelp"), Boolean))
        Me.JTRCheckBox.UseVisualStyleBackColor = True
        '
        'WaveTabControl
        '
        Me.WaveTabControl.Controls.Add(Me.TabPage5)
        Me.WaveTabControl.Controls.Add(Me.TabPage6)
        resources.ApplyResources(Me.WaveTabControl, "WaveTabControl")
        Me.WaveTabControl.Name = "WaveTabControl"
        Me.WaveTabControl.SelectedIndex = 0
        Me.HelpProvider1.SetShowHelp(Me.WaveTabControl, CType(resources.GetObject("WaveTabControl.ShowHelp"), Boolean))
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.ChartWave)
        Me.TabPage5.Controls.Add(Me.AmpNameLabel)
        Me.TabPage5.Controls.Add(Me.MotorNameLabel)
        Me.TabPage5.Controls.Add(Me.MeasureDateLabel)
        Me.TabPage5.Controls.Add(Me.LoadLabel)
        Me.TabPage5.Controls.Add(Me.SettlingSimLabel)
        Me.TabPage5.Controls.Add(Me.LoadRMSLabel)
        Me.TabPage5.Controls.Add(Me.SettlingLoadLabel)
        Me.TabPage5.Controls.Add(Me.SimRMSLabel)
        Me.TabPage5.Controls.Add(Me.SettlingTimeLabel)
        resources.ApplyResources(Me.TabPage5, "TabPage5")
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, CType(resources.GetObject("TabPage5.ShowHelp"), Boolean))
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'ChartWave
        '
        Me.ChartWave.AllowDrop = True
        Me.ChartWave.AntiAliasing = System.Windows.Forms.DataVisualization.Charting.AntiAliasingStyles.Graphics
        Me.ChartWave.BorderlineColor = System.Drawing.Color.Black
        Me.ChartWave.BorderSkin.BackColor = System.Drawing.Color.Empty
        Me.ChartWave.BorderSkin.SkinStyle = System.Windows.Forms.DataVisualization.Charting.BorderSkinStyle.Sunken
        ChartArea1.AxisX.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea1.AxisX.LabelStyle.Format = "#0.###"
        ChartArea1.AxisX.LabelStyle.Interval = 0R
        ChartArea1.AxisX.LabelStyle.IntervalOffset = 0R
        ChartArea1.AxisX.LabelStyle.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MajorGrid.Enabled = False
        ChartArea1.AxisX.MajorGrid.Interval = 0R
        ChartArea1.AxisX.MajorGrid.IntervalOffset = 0R
        ChartArea1.AxisX.MajorGrid.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MajorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea1.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea1.AxisX.MajorTickMark.Interval = 0R
        ChartArea1.AxisX.MajorTickMark.IntervalOffset = 0R
        ChartArea1.AxisX.MajorTickMark.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MajorTickMark.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisX.MajorTickMark.Size = 2.0!
        ChartArea1.AxisX.MajorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea1.AxisX.MinorTickMark.Enabled = True
        ChartArea1.AxisX.MinorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea1.AxisX.ScaleView.SmallScrollMinSize = 0.001R
        ChartArea1.AxisX.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea1.AxisX.ScrollBar.IsPositionedInside = False
        ChartArea1.AxisY.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea1.AxisY.InterlacedColor = System.Drawing.Color.Black
        ChartArea1.AxisY.LabelStyle.Format = "#0"
        ChartArea1.AxisY.LabelStyle.Interval = 0R
        ChartArea1.AxisY.LabelStyle.IntervalOffset = 0R
        ChartArea1.AxisY.LabelStyle.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.LabelStyle.TruncatedLabels = True
        ChartArea1.AxisY.MajorGrid.Enabled = False
        ChartArea1.AxisY.MajorGrid.Interval = 0R
        ChartArea1.AxisY.MajorGrid.IntervalOffset = 0R
        ChartArea1.AxisY.MajorGrid.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.MajorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea1.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea1.AxisY.MajorTickMark.Interval = 0R
        ChartArea1.AxisY.MajorTickMark.IntervalOffset = 0R
        ChartArea1.AxisY.MajorTickMark.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.MajorTickMark.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea1.AxisY.MajorTickMark.Size = 2.0!
        ChartArea1.AxisY.MajorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea1.AxisY.MinorTickMark.Enabled = True
        ChartArea1.AxisY.MinorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea1.AxisY.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea1.AxisY.ScrollBar.IsPositionedInside = False
        ChartArea1.BackSecondaryColor = System.Drawing.Color.LightGray
        ChartArea1.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea1.CursorX.Interval = 0.01R
        ChartArea1.CursorX.IsUserSelectionEnabled = True
        ChartArea1.CursorX.SelectionColor = System.Drawing.Color.Yellow
        ChartArea1.CursorY.Interval = 10.0R
        ChartArea1.CursorY.IsUserSelectionEnabled = True
        ChartArea1.CursorY.SelectionColor = System.Drawing.Color.Yellow
        ChartArea1.IsSameFontSizeForAllAxes = True
        ChartArea1.Name = "ChartArea1"
        Me.ChartWave.ChartAreas.Add(ChartArea1)
        Me.ChartWave.ContextMenuStrip = Me.CmsChart
        Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend1.Name = "Legend"
        Legend1.TextWrapThreshold = 40
        Me.ChartWave.Legends.Add(Legend1)
        resources.ApplyResources(Me.ChartWave, "ChartWave")
        Me.ChartWave.Name = "ChartWave"
        Me.ChartWave.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series1.Enabled = False
        Series1.Legend = "Legend"
        Series1.Name = "L_Motor"
        Series1.ToolTip = "Time=#VALX\nM=#VALY"
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series2.Enabled = False
        Series2.Legend = "Legend"
        Series2.Name = "L_Torque"
        Series2.ToolTip = "Time=#VALX\nT=#VALY"
        Series3.ChartArea = "ChartArea1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series3.Enabled = False
        Series3.Legend = "Legend"
        Series3.Name = "L_Point"
        Series3.ToolTip = "Time=#VALX\nP=#VALY"
        Series4.ChartArea = "ChartArea1"
        Series4.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series4.Enabled = False
        Series4.Legend = "Legend"
        Series4.Name = "L_Com"
        Series4.ToolTip = "Time=#VALX\nC=#VALY"
        Series5.ChartArea = "ChartArea1"
        Series5.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series5.Legend = "Legend"
        Series5.Name = "S_Motor"
        Series5.ToolTip = "Time=#VALX\nsM=#VALY"
        Series6.ChartArea = "ChartArea1"
        Series6.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series6.Legend = "Legend"
        Series6.Name = "S_Torque"
        Series6.ToolTip = "Time=#VALX\nsT=#VALY"
        Series7.ChartArea = "ChartArea1"
        Series7.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series7.Legend = "Legend"
        Series7.Name = "S_Point"
        Series7.ToolTip = "Time=#VALX\nsP=#VALY"
        Series8.ChartArea = "ChartArea1"
        Series8.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series8.Legend = "Legend"
        Series8.Name = "S_Com"
        Series8.ToolTip = "Time=#VALX\nsC=#VALY"
        Series9.ChartArea = "ChartArea1"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series9.IsVisibleInLegend = False
        Series9.Legend = "Legend"
        Series9.Name = "Dummy"
        Me.ChartWave.Series.Add(Series1)
        Me.ChartWave.Series.Add(Series2)
        Me.ChartWave.Series.Add(Series3)
        Me.ChartWave.Series.Add(Series4)
        Me.ChartWave.Series.Add(Series5)
        Me.ChartWave.Series.Add(Series6)
        Me.ChartWave.Series.Add(Series7)
        Me.ChartWave.Series.Add(Series8)
        Me.ChartWave.Series.Add(Series9)
        Me.HelpProvider1.SetShowHelp(Me.ChartWave, CType(resources.GetObject("ChartWave.ShowHelp"), Boolean))
        Me.ChartWave.SuppressExceptions = True
        Title1.Name = "Title"
        Title1.Position.Auto = False
        Title1.Position.Height = 5.0!
        Title1.Position.Width = 100.0!
        Title1.Position.Y = 2.0!
        Title1.Text = "Title"
        Title2.Name = "XAxis"
        Title2.Position.Auto = False
        Title2.Position.Height = 5.0!
        Title2.Position.Width = 100.0!
        Title2.Position.Y = 94.0!
        Title2.Text = "XAxis[Unit]"
        Title3.Name = "YAxis"
        Title3.Position.Auto = False
        Title3.Position.Height = 100.0!
        Title3.Position.Width = 5.0!
        Title3.Text = "YAxis[Unit]"
        Title3.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        Me.ChartWave.Titles.Add(Title1)
        Me.ChartWave.Titles.Add(Title2)
        Me.ChartWave.Titles.Add(Title3)
        '
        'CmsChart
        '
        Me.CmsChart.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CmnWavCopy, Me.CmnWavSave, Me.CmnWavSetup, Me.CmnWavPrint, Me.CmnWavUnZoom, Me.CmnWavUnAllZoom})
        Me.CmsChart.Name = "CmsWave"
        Me.HelpProvider1.SetShowHelp(Me.CmsChart, CType(resources.GetObject("CmsChart.ShowHelp"), Boolean))
        resources.ApplyResources(Me.CmsChart, "CmsChart")
        '
        'CmnWavCopy
        '
        Me.CmnWavCopy.Name = "CmnWavCopy"
        resources.ApplyResources(Me.CmnWavCopy, "CmnWavCopy")
        '
        'CmnWavSave
        '
        Me.CmnWavSave.Name = "CmnWavSave"
        resources.ApplyResources(Me.CmnWavSave, "CmnWavSave")
        '
        'CmnWavSetup
        '
        Me.CmnWavSetup.Name = "CmnWavSetup"
        resources.ApplyResources(Me.CmnWavSetup, "CmnWavSetup")
        '
        'CmnWavPrint
        '
        Me.CmnWavPrint.Name = "CmnWavPrint"
        resources.ApplyResources(Me.CmnWavPrint, "CmnWavPrint")
        '
        'CmnWavUnZoom
        '
        Me.CmnWavUnZoom.Name = "CmnWavUnZoom"
        resources.ApplyResources(Me.CmnWavUnZoom, "CmnWavUnZoom")
        '
        'CmnWavUnAllZoom
        '
        Me.CmnWavUnAllZoom.Name = "CmnWavUnAllZoom"
        resources.ApplyResources(Me.CmnWavUnAllZoom, "CmnWavUnAllZoom")
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.ChartFFT)
        Me.TabPage6.Controls.Add(Me.FFTMeasureLabel1)
        Me.TabPage6.Controls.Add(Me.FFTSimLabel2)
        Me.TabPage6.Controls.Add(Me.FFTLoadLabel1)
        Me.TabPage6.Controls.Add(Me.FFTLoadLabel2)
        Me.TabPage6.Controls.Add(Me.FFTSimLabel1)
        Me.TabPage6.Controls.Add(Me.FFTMeasureLabel2)
        Me.TabPage6.Controls.Add(Me.FFTGainRadioButton2)
        Me.TabPage6.Controls.Add(Me.FFTGainRadioButton1)
        Me.TabPage6.Controls.Add(Me.FFTTypeComboBox)
        resources.ApplyResources(Me.TabPage6, "TabPage6")
        Me.TabPage6.Name = "TabPage6"
        Me.HelpProvider1.SetShowHelp(Me.TabPage6, CType(resources.GetObject("TabPage6.ShowHelp"), Boolean))
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'ChartFFT
        '
        Me.ChartFFT.AllowDrop = True
        Me.ChartFFT.AntiAliasing = System.Windows.Forms.DataVisualization.Charting.AntiAliasingStyles.Graphics
        Me.ChartFFT.BorderlineColor = System.Drawing.Color.Black
        Me.ChartFFT.BorderSkin.BackColor = System.Drawing.Color.Empty
        Me.ChartFFT.BorderSkin.SkinStyle = System.Windows.Forms.DataVisualization.Charting.BorderSkinStyle.Sunken
        ChartArea2.AxisX.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea2.AxisX.IsLogarithmic = True
        ChartArea2.AxisX.IsMarksNextToAxis = False
        ChartArea2.AxisX.LabelStyle.Format = "#0.###"
        ChartArea2.AxisX.LabelStyle.Interval = 0R
        ChartArea2.AxisX.LabelStyle.IntervalOffset = 0R
        ChartArea2.AxisX.LabelStyle.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.MajorGrid.Enabled = False
        ChartArea2.AxisX.MajorGrid.Interval = 0R
        ChartArea2.AxisX.MajorGrid.IntervalOffset = 0R
        ChartArea2.AxisX.MajorGrid.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.MajorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea2.AxisX.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea2.AxisX.MajorTickMark.Interval = 0R
        ChartArea2.AxisX.MajorTickMark.IntervalOffset = 0R
        ChartArea2.AxisX.MajorTickMark.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.MajorTickMark.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisX.MajorTickMark.Size = 2.0!
        ChartArea2.AxisX.MajorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisX.MinorGrid.Interval = 1.0R
        ChartArea2.AxisX.MinorGrid.LineColor = System.Drawing.Color.DarkGray
        ChartArea2.AxisX.MinorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dot
        ChartArea2.AxisX.MinorTickMark.Enabled = True
        ChartArea2.AxisX.MinorTickMark.Interval = 1.0R
        ChartArea2.AxisX.MinorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisX.ScaleView.SmallScrollMinSize = 0.01R
        ChartArea2.AxisX.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea2.AxisX.ScrollBar.IsPositionedInside = False
        ChartArea2.AxisY.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea2.AxisY.InterlacedColor = System.Drawing.Color.Black
        ChartArea2.AxisY.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
        ChartArea2.AxisY.IsMarksNextToAxis = False
        ChartArea2.AxisY.LabelStyle.Format = "#0.##"
        ChartArea2.AxisY.LabelStyle.Interval = 0R
        ChartArea2.AxisY.LabelStyle.IntervalOffset = 0R
        ChartArea2.AxisY.LabelStyle.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.LabelStyle.TruncatedLabels = True
        ChartArea2.AxisY.MajorGrid.Enabled = False
        ChartArea2.AxisY.MajorGrid.Interval = 0R
        ChartArea2.AxisY.MajorGrid.IntervalOffset = 0R
        ChartArea2.AxisY.MajorGrid.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.MajorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea2.AxisY.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea2.AxisY.MajorTickMark.Interval = 0R
        ChartArea2.AxisY.MajorTickMark.IntervalOffset = 0R
        ChartArea2.AxisY.MajorTickMark.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.MajorTickMark.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY.MajorTickMark.Size = 2.0!
        ChartArea2.AxisY.MajorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisY.MinorGrid.LineColor = System.Drawing.Color.DarkGray
        ChartArea2.AxisY.MinorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea2.AxisY.MinorTickMark.Enabled = True
        ChartArea2.AxisY.MinorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisY.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea2.AxisY.ScrollBar.IsPositionedInside = False
        ChartArea2.AxisY2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[True]
        ChartArea2.AxisY2.IntervalAutoMode = System.Windows.Forms.DataVisualization.Charting.IntervalAutoMode.VariableCount
        ChartArea2.AxisY2.LabelStyle.Format = "#0.##"
        ChartArea2.AxisY2.LabelStyle.Interval = 0R
        ChartArea2.AxisY2.LabelStyle.IntervalOffset = 0R
        ChartArea2.AxisY2.LabelStyle.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.LabelStyle.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.LabelStyle.TruncatedLabels = True
        ChartArea2.AxisY2.MajorGrid.Enabled = False
        ChartArea2.AxisY2.MajorGrid.Interval = 0R
        ChartArea2.AxisY2.MajorGrid.IntervalOffset = 0R
        ChartArea2.AxisY2.MajorGrid.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.MajorGrid.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.MajorGrid.LineColor = System.Drawing.Color.Gray
        ChartArea2.AxisY2.MajorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea2.AxisY2.MajorTickMark.Interval = 0R
        ChartArea2.AxisY2.MajorTickMark.IntervalOffset = 0R
        ChartArea2.AxisY2.MajorTickMark.IntervalOffsetType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.MajorTickMark.IntervalType = System.Windows.Forms.DataVisualization.Charting.DateTimeIntervalType.Auto
        ChartArea2.AxisY2.MajorTickMark.Size = 2.0!
        ChartArea2.AxisY2.MajorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisY2.MinorGrid.LineColor = System.Drawing.Color.DarkGray
        ChartArea2.AxisY2.MinorGrid.LineDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Dash
        ChartArea2.AxisY2.MinorTickMark.Enabled = True
        ChartArea2.AxisY2.MinorTickMark.TickMarkStyle = System.Windows.Forms.DataVisualization.Charting.TickMarkStyle.AcrossAxis
        ChartArea2.AxisY2.ScrollBar.ButtonStyle = System.Windows.Forms.DataVisualization.Charting.ScrollBarButtonStyles.SmallScroll
        ChartArea2.AxisY2.ScrollBar.IsPositionedInside = False
        ChartArea2.BackSecondaryColor = System.Drawing.Color.LightGray
        ChartArea2.BorderDashStyle = System.Windows.Forms.DataVisualization.Charting.ChartDashStyle.Solid
        ChartArea2.CursorX.Interval = 0.1R
        ChartArea2.CursorX.IsUserSelectionEnabled = True
        ChartArea2.CursorX.SelectionColor = System.Drawing.Color.Yellow
        ChartArea2.CursorY.Interval = 10.0R
        ChartArea2.CursorY.IsUserSelectionEnabled = True
        ChartArea2.CursorY.SelectionColor = System.Drawing.Color.Yellow
        ChartArea2.IsSameFontSizeForAllAxes = True
        ChartArea2.Name = "ChartArea1"
        Me.ChartFFT.ChartAreas.Add(ChartArea2)
        Me.ChartFFT.ContextMenuStrip = Me.CmsChart
        Legend2.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend2.Name = "Legend"
        Me.ChartFFT.Legends.Add(Legend2)
        resources.ApplyResources(Me.ChartFFT, "ChartFFT")
        Me.ChartFFT.Name = "ChartFFT"
        Me.ChartFFT.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Series10.ChartArea = "ChartArea1"
        Series10.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series10.Enabled = False
        Series10.Legend = "Legend"
        Series10.Name = "L_Gain"
        Series10.ToolTip = "Freq.=#VALX\nG=#VALY"
        Series11.ChartArea = "ChartArea1"
        Series11.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series11.Enabled = False
        Series11.Legend = "Legend"
        Series11.Name = "L_Phase"
        Series11.ToolTip = "Freq.=#VALX\nP=#VALY"
        Series12.ChartArea = "ChartArea1"
        Series12.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series12.Legend = "Legend"
        Series12.Name = "S_Gain"
        Series12.ToolTip = "Freq.=#VALX\nsG=#VALY"
        Series13.ChartArea = "ChartArea1"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series13.Legend = "Legend"
        Series13.Name = "S_Phase"
        Series13.ToolTip = "Freq.=#VALX\nsP=#VALY"
        Series14.ChartArea = "ChartArea1"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastLine
        Series14.IsVisibleInLegend = False
        Series14.Legend = "Legend"
        Series14.Name = "Dummy"
        Me.ChartFFT.Series.Add(Series10)
        Me.ChartFFT.Series.Add(Series11)
        Me.ChartFFT.Series.Add(Series12)
        Me.ChartFFT.Series.Add(Series13)
        Me.ChartFFT.Series.Add(Series14)
        Me.HelpProvider1.SetShowHelp(Me.ChartFFT, CType(resources.GetObject("ChartFFT.ShowHelp"), Boolean))
        Title4.Name = "Title"
        Title4.Position.Auto = False
        Title4.Position.Height = 5.0!
        Title4.Position.Width = 100.0!
        Title4.Position.Y = 2.0!
        Title4.Text = "Title"
        Title5.Name = "XAxis"
        Title5.Position.Auto = False
        Title5.Position.Height = 5.0!
        Title5.Position.Width = 100.0!
        Title5.Position.Y = 94.0!
        Title5.Text = "XAxis[Unit]"
        Title6.Name = "YAxis"
        Title6.Position.Auto = False
        Title6.Position.Height = 100.0!
        Title6.Position.Width = 5.0!
        Title6.Text = "YAxis[Unit]"
        Title6.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        Title7.Name = "Y2Axis"
        Title7.Position.Auto = False
        Title7.Position.Height = 100.0!
        Title7.Position.Width = 5.0!
        Title7.Position.X = 95.0!
        Title7.Text = "Y2Axis[Unit]"
        Title7.TextOrientation = System.Windows.Forms.DataVisualization.Charting.TextOrientation.Rotated270
        Me.ChartFFT.Titles.Add(Title4)
        Me.ChartFFT.Titles.Add(Title5)
        Me.ChartFFT.Titles.Add(Title6)
        Me.ChartFFT.Titles.Add(Title7)
        '
        'FFTMeasureLabel1
        '
        resources.ApplyResources(Me.FFTMeasureLabel1, "FFTMeasureLabel1")
        Me.FFTMeasureLabel1.Name = "FFTMeasureLabel1"
        Me.HelpProvider1.SetShowHelp(Me.FFTMeasureLabel1, CType(resources.GetObject("FFTMeasureLabel1.ShowHelp"), Boolean))
        '
        'FFTSimLabel2
        '
        resources.ApplyResources(Me.FFTSimLabel2, "FFTSimLabel2")
        Me.FFTSimLabel2.Name = "FFTSimLabel2"
        Me.HelpProvider1.SetShowHelp(Me.FFTSimLabel2, CType(resources.GetObject("FFTSimLabel2.ShowHelp"), Boolean))
        '
        'FFTLoadLabel1
        '
        resources.ApplyResources(Me.FFTLoadLabel1, "FFTLoadLabel1")
        Me.FFTLoadLabel1.Name = "FFTLoadLabel1"
        Me.HelpProvider1.SetShowHelp(Me.FFTLoadLabel1, CType(resources.GetObject("FFTLoadLabel1.ShowHelp"), Boolean))
        '
        'FFTLoadLabel2
        '
        resources.ApplyResources(Me.FFTLoadLabel2, "FFTLoadLabel2")
        Me.FFTLoadLabel2.Name = "FFTLoadLabel2"
        Me.HelpProvider1.SetShowHelp(Me.FFTLoadLabel2, CType(resources.GetObject("FFTLoadLabel2.ShowHelp"), Boolean))
        '
        'FFTSimLabel1
        '
        resources.ApplyResources(Me.FFTSimLabel1, "FFTSimLabel1")
        Me.FFTSimLabel1.Name = "FFTSimLabel1"
        Me.HelpProvider1.SetShowHelp(Me.FFTSimLabel1, CType(resources.GetObject("FFTSimLabel1.ShowHelp"), Boolean))
        '
        'FFTMeasureLabel2
        '
        resources.ApplyResources(Me.FFTMeasureLabel2, "FFTMeasureLabel2")
        Me.FFTMeasureLabel2.Name = "FFTMeasureLabel2"
        Me.HelpProvider1.SetShowHelp(Me.FFTMeasureLabel2, CType(resources.GetObject("FFTMeasureLabel2.ShowHelp"), Boolean))
        '
        'FFTGainRadioButton2
        '
        resources.ApplyResources(Me.FFTGainRadioButton2, "FFTGainRadioButton2")
        Me.FFTGainRadioButton2.Name = "FFTGainRadioButton2"
        Me.HelpProvider1.SetShowHelp(Me.FFTGainRadioButton2, CType(resources.GetObject("FFTGainRadioButton2.ShowHelp"), Boolean))
        Me.FFTGainRadioButton2.UseVisualStyleBackColor = True
        '
        'FFTGainRadioButton1
        '
        resources.ApplyResources(Me.FFTGainRadioButton1, "FFTGainRadioButton1")
        Me.FFTGainRadioButton1.Checked = True
        Me.FFTGainRadioButton1.Name = "FFTGainRadioButton1"
        Me.HelpProvider1.SetShowHelp(Me.FFTGainRadioButton1, CType(resources.GetObject("FFTGainRadioButton1.ShowHelp"), Boolean))
        Me.FFTGainRadioButton1.TabStop = True
        Me.FFTGainRadioButton1.UseVisualStyleBackColor = True
        '
        'FFTTypeComboBox
        '
        Me.FFTTypeComboBox.FormattingEnabled = True
        Me.FFTTypeComboBox.Items.AddRange(New Object() {resources.GetString("FFTTypeComboBox.Items"), resources.GetString("FFTTypeComboBox.Items1"), resources.GetString("FFTTypeComboBox.Items2"), resources.GetString("FFTTypeComboBox.Items3"), resources.GetString("FFTTypeComboBox.Items4")})
        resources.ApplyResources(Me.FFTTypeComboBox, "FFTTypeComboBox")
        Me.FFTTypeComboBox.Name = "FFTTypeComboBox"
        Me.HelpProvider1.SetShowHelp(Me.FFTTypeComboBox, CType(resources.GetObject("FFTTypeComboBox.ShowHelp"), Boolean))
        '
        'LoadDispCheckBox
        '
        resources.ApplyResources(Me.LoadDispCheckBox, "LoadDispCheckBox")
        Me.LoadDispCheckBox.Checked = True
        Me.LoadDispCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LoadDispCheckBox.Name = "LoadDispCheckBox"
        Me.HelpProvider1.SetShowHelp(Me.LoadDispCheckBox, CType(resources.GetObject("LoadDispCheckBox.ShowHelp"), Boolean))
        Me.LoadDispCheckBox.UseVisualStyleBackColor = True
        '
        'SimMotorForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.LoadDispCheckBox)
        Me.Controls.Add(Me.WaveTabControl)
        Me.Controls.Add(Me.FileReadButton)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.SimDispCheckBox)
        Me.Controls.Add(Me.SimButton)
        Me.Controls.Add(Me.ParaGridView)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpProvider1.SetHelpNavigator(Me, CType(resources.GetObject("$this.HelpNavigator"), System.Windows.Forms.HelpNavigator))
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "SimMotorForm"
        Me.HelpProvider1.SetShowHelp(Me, CType(resources.GetObject("$this.ShowHelp"), Boolean))
        CType(Me.ParaGridView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.RotorPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JmPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.JLPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.TimeNumberNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.RTATModeNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTATStiffnessNumericUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.WaveTabControl.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.ChartWave, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CmsChart.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.ChartFFT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
