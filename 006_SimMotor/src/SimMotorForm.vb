' Declares the controls and the form-level data of a designer-generated WinForms window that sets
' measured (実機) motor data beside simulated data. Waveform, FFT and parameter data are each held
' as a pair of fields, one for the measured side and one for the simulation. The name arrays
' follow the same split, with index 0 for measured and 1 for simulation. Every control is declared
' WithEvents, so event handlers in this class can attach to them through Handles clauses.
Imports SimMotorDLL

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents JLPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents AntiResoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents BarPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents JmRatioLabel As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents AntiResoLabel As System.Windows.Forms.Label
    Friend WithEvents JlRatioLabel As System.Windows.Forms.Label
    Friend WithEvents WaveTabControl As System.Windows.Forms.TabControl
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents FFTTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents FFTGainRadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents FFTGainRadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents LoadDispCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents FFTMeasureLabel1 As System.Windows.Forms.Label
    Friend WithEvents FFTSimLabel2 As System.Windows.Forms.Label
    Friend WithEvents FFTLoadLabel1 As System.Windows.Forms.Label
    Friend WithEvents FFTLoadLabel2 As System.Windows.Forms.Label
    Friend WithEvents FFTSimLabel1 As System.Windows.Forms.Label
    Friend WithEvents FFTMeasureLabel2 As System.Windows.Forms.Label
    Friend WithEvents MnuOption As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOptionLanguage As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOptionLangJapanese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOptionLangEnglish As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuOptionLangChinese As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuFileOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MnuFileExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MnuHelpVersion As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ABS20bitRadioButton As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents EGRTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EGRLabel As System.Windows.Forms.Label
    Friend WithEvents EGRCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents MnuHelpSimMotor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Column0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' SelectChart, at the end of the class, has this same Chart type, so it can hold a reference
    ''' to either ChartWave or ChartFFT.
    ''' </summary>
    Friend WithEvents ChartWave As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents ChartFFT As System.Windows.Forms.DataVisualization.Charting.Chart
    ''' <summary>
    ''' The copy, save, setup, print and two unzoom items below belong to this chart context menu,
    ''' so one menu can serve either chart.
    ''' </summary>
    Friend WithEvents CmsChart As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CmnWavCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnWavSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnWavSetup As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnWavPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnWavUnZoom As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CmnWavUnAllZoom As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Only this save dialog is declared WithEvents, so any file chosen for saving passes through
    ''' it.
    ''' </summary>
    Friend WithEvents SaveWaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents MnuOptionLangKorian As System.Windows.Forms.ToolStripMenuItem

    'グラフ用定数
    Private Const WAVE_DATA_NOMAX As Integer = 1024
    ''' <summary>
    ''' This limit is four times the 1024-point waveform limit above: 4096 / 1024 = 4.
    ''' </summary>
    Private Const FFT_DATA_NOMAX As Integer = 4096
    ''' <summary>
    ''' With the 1024-point waveform limit, a full trace covers 1024 × 0.0001666 ≈ 0.1706 in
    ''' whatever time unit this interval uses.
    ''' </summary>
    Private Const TIME_UNIT As Double = 0.0001666      'データ取得間隔
    Private Const CMDX_UNIT As Double = 0.0001    'X指令単位

    'SimMotorDllクラス

    '描画用配列(インデックス0は使わず1から使う)
    Dim m_wdLoad As WaveData        '実機波形データ
    ''' <summary>
    ''' Each measured field has a simulated twin declared next to it, and the same pairing repeats
    ''' for the FFT and parameter fields below. Code that fills or clears one side usually needs
    ''' matching handling for the other.
    ''' </summary>
    Dim m_wdSim As WaveData         'シミュレーション波形データ
    Dim m_fdLoad As FFTData         '実機FFTデータ
    Dim m_fdSim As FFTData          'シミュレーションFFTデータ

    'パラメータデータ
    Dim m_prLoad As Parameters       '実機パラメータ
    ''' <summary>
    ''' Keeping measured and simulated parameters apart means the simulation side can be changed
    ''' without overwriting the measured values in m_prLoad.
    ''' </summary>
    Dim m_prSim As Parameters        'シミュレーションパラメータ

    '波形色配列(0...実機,1...シミュレーション)
    '波形名配列(0...実機,1...シミュレーション)
    Dim wdName() As String
    'FFT色配列(0...実機,1...シミュレーション)
    'FFT名配列(0...実機,1...シミュレーション)
    Dim fdName() As String

    'パラメータテーブルリスト

    'パラメータ配列名
    Dim prName() As String

    'RTAT用ゲイン配列

    Dim graphTitle As String        'グラフタイトル1
    ''' <summary>
    ''' graphTitle and graphTitle2 are separate strings, so the two graph titles can be set
    ''' independently.
    ''' </summary>
    Dim graphTitle2 As String       'グラフタイトル2
    ''' <summary>
    ''' This is a fixed count of 4, so any array or loop sized from it holds exactly four saved
    ''' images.
    ''' </summary>
    Private Const SAVEKIND_NOMAX As Integer = 4     '画像登録個数

    '折れ線グラフの選択
    Dim SelectChart As DataVisualization.Charting.Chart

End Class
