' Sets up the motor simulation form when it loads and brings measured data files into it. The load
' handler centres the window, applies fonts and help, fills the series-name arrays and titles,
' creates empty load and simulation data holders, prepares both charts, then applies default
' parameters and draws the initial graphs. The name arrays and titles must be filled before
' CreateLineGraph and CreateLogGraph run, because those methods copy them into the charts. Files
' arrive from the open dialog or by drag and drop, and WaveParaFileRead routes them by extension.
' The .fcp5 reader parses CSV rows by their first field into m_fdLoad, m_prLoad, FFTStatus and the
' name labels.
Option Explicit On

Imports System.IO
Imports System.Globalization
Imports System.Windows.Forms.DataVisualization.Charting
Imports SimMotorDLL

Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>フォームの読込時に実行</summary>
    Private Sub SimMotorForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ''========================================='
        ''    フォーム初期化時の動作を記述する。
        ''========================================='

        ''フォームの起動位置を画面中央にする
        If Me.Location.X <= 0 Or Me.Location.Y <= 0 Then
            ' Screen.GetBounds(Me) gives the screen holding the form, so a 1920x1080 screen and an
            ' 800x600 form give the location (560, 240). This runs only when X or Y is zero or
            ' negative.
            Dim intHeight As Integer = Screen.GetBounds(Me).Height
            Dim intWidth As Integer = Screen.GetBounds(Me).Width
            Me.SetDesktopLocation(CInt(intWidth / 2 - Me.Size.Width / 2), _
                                  CInt(intHeight / 2 - Me.Size.Height / 2))
        End If

        ''ソフト統一フォント
        Me.Font = AppFonts.MiddleFont(False)
        Me.MenuStrip1.Font = AppFonts.MiddleFont(False)

        ' ヘルプファイルの初期化
        ''ファイルの有無の確認
        Dim HelpFilePath As String
        ' The two strings are joined directly and no separator is inserted between them.
        HelpFilePath = My.Application.Info.DirectoryPath + My.Resources.HelpFilePath
        If File.Exists(HelpFilePath) Then
            '存在する場合
            Me.HelpProvider1.HelpNamespace = HelpFilePath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            ' If no help file is found, the namespace is cleared and help for the form is turned
            ' off, so F1 opens nothing.
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        ''======================================================================
        ''プログラム中で扱う定数をテキストボックスに代入し、表示でも使うことができるようにする

        TimeUnitTextBox.Text = CStr(TIME_UNIT)
        ' Start 1 and an omitted count replace every "%UNIT%" in the label with CMDX_UNIT, and the
        ' binary compare makes the match case-sensitive.
        Label2.Text = Replace(Label2.Text, "%UNIT%", CStr(CMDX_UNIT), 1, , CompareMethod.Binary)

        ''シミュレーション動作
        'グラフ用データ系列の配列
        ReDim wdName(7) '波形出力データの本数が増える場合増やす必要がある
        'テキストファイル(計測)
        wdName(0) = My.Resources.WaveDataNameMeasureCh0
        ' Indices 0-3 are the measured channels and 4-7 the simulated ones. CreateLineGraph
        ' renames chart series 0 through 7 from this array, so ChartWave needs at least eight
        ' series.
        wdName(1) = My.Resources.WaveDataNameMeasureCh1
        wdName(2) = My.Resources.WaveDataNameMeasureCh2
        wdName(3) = My.Resources.WaveDataNameMeasureCh3
        'テキストファイル(演算)
        wdName(4) = My.Resources.WaveDataNameSimulationCh0
        wdName(5) = My.Resources.WaveDataNameSimulationCh1
        wdName(6) = My.Resources.WaveDataNameSimulationCh2
        wdName(7) = My.Resources.WaveDataNameSimulationCh3

        'FFTグラフ用データ系列の配列
        ReDim fdName(3)
        'テキストファイル(計測)
        fdName(0) = My.Resources.FFTDataActualGainLabel
        ' Indices 0-1 are measured gain and phase and 2-3 are simulated gain and phase.
        ' CreateLogGraph uses them to name series 0-3 of ChartFFT.
        fdName(1) = My.Resources.FFTDataActualPhaseLabel
        'テキストファイル(演算)
        fdName(2) = My.Resources.FFTDataSimulationGainLabel
        fdName(3) = My.Resources.FFTDataSimulationPhaseLabel

        ' These titles must be set before the Create*Graph calls below, which copy them onto the
        ' charts.
        graphTitle = My.Resources.WaveDataGraphTitle
        graphTitle2 = My.Resources.FFTDataGraphTitle
        '----------------------------------------------'
        '   Load Graph Source Data
        '----------------------------------------------'
        ''グラフに描く前のデータの格納場所を確保
        ''確保したデータにに初期値を設定する
        m_prLoad = New Parameters()
        m_prSim = New Parameters()
        m_wdLoad = New WaveData(TIME_UNIT, 1, WAVE_DATA_NOMAX)
        ' The measured and simulated wave holders start with the same TIME_UNIT, so
        ' WaveGraphReflesh at the end of this handler has objects to draw even before any file is
        ' read.
        m_wdSim = New WaveData(TIME_UNIT, 1, WAVE_DATA_NOMAX)

        ''20121119 FFTデータ格納場所
        m_fdLoad = New FFTData(0.0000833, FFT_DATA_NOMAX) '一回読まれて初期化されるデータ
        ' m_fdLoad starts with a fixed step and FFT_DATA_NOMAX points, and reading an .fcp5 file
        ' replaces it. m_fdSim uses TIME_UNIT with 16384 points.
        m_fdSim = New FFTData(TIME_UNIT, 16384) '一回読まれて初期化されるデータ

        ''20120726 データグリッドにデータを読み込み
        ParaGridViewAdd()

        '----------------------------------------------'
        '   Data Load From File Graph
        '----------------------------------------------'
        ''グラフ要素の基本を設定
        CreateLineGraph(ChartWave)   'Initialize the graph
        ' This runs after fdName is filled, because it names the FFT series from that array.
        CreateLogGraph(ChartFFT)

        ' The button handlers are called directly with the load event's arguments. Parameters are
        ' reset first, then the velocity command is applied, and then both graphs are redrawn from
        ' the status fields.
        DefaultParameterButton_Click(sender, e) ''初期値を適用
        CmdVelButton_Click(sender, e)           ''30rpmを適用
        WaveGraphReflesh(WaveStatus, m_wdLoad, m_wdSim) '20121001
        FFTTypeComboBox.SelectedIndex = 2 ''Vcmd/Vsim(ゲインと位相)を表示
        FFTGraphReflesh(FFTStatus, m_fdLoad, m_fdSim)

    End Sub

    ''' <summary>
    ''' 時間と電圧の折れ線グラフの設定を行う
    ''' </summary>
    ''' <param name="chart">操作するグラフオブジェクト</param>
    Private Sub CreateLineGraph(ByRef chart As Chart)
        ''タイトルの初期化

        chart.Titles("Title").Font = AppFonts.TitleFont(True)
        ' Titles are looked up by name, so the chart must already contain titles named "Title",
        ' "XAxis" and "YAxis".
        chart.Titles("Title").Text = graphTitle

        chart.Titles("XAxis").Font = AppFonts.MiddleFont(True)
        chart.Titles("XAxis").Text = My.Resources.WaveGraphXAxisName
        chart.Titles("YAxis").Font = AppFonts.MiddleFont(True)
        chart.Titles("YAxis").Text = My.Resources.WaveGraphYAxisName
        ' The orientation comes from a resource string, so that string must convert with CInt to a
        ' valid TextOrientation value.
        chart.Titles("YAxis").TextOrientation = CInt(My.Resources.GraphYAxisOrientation)

        ''グリッド線を表示
        chart.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        chart.ChartAreas(0).AxisY.MajorGrid.Enabled = True
        chart.ChartAreas(0).BackGradientStyle = _
                     DataVisualization.Charting.GradientStyle.DiagonalLeft

        ''軸目盛範囲をオートに移行時、原点[0]が最下方とはならないようにする
        chart.ChartAreas(0).AxisY.IsStartedFromZero = False

        ''軸目盛間隔をスクロールでもその間隔を保つようにする
        chart.ChartAreas(0).AxisX.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.VariableCount
        chart.ChartAreas(0).AxisY.IntervalAutoMode = DataVisualization.Charting.IntervalAutoMode.VariableCount

        ''グラフに表示するデータ系列ごと凡例の表示タイミングと
        ''フォントの設定
        chart.Legends(0).Font = AppFonts.MiddleFont(False)

        ''データの系列の名前を設定する
        For i = 0 To wdName.Count - 1
            ' This renames existing series in order and does not create any, so the chart needs at
            ' least wdName.Count series.
            chart.Series(i).Name = wdName(i)
        Next
    End Sub

    ''' <summary>
    ''' Applies the same setup as CreateLineGraph to the frequency chart. It also titles, grids and
    ''' auto-scales the secondary Y axis (Y2), adds a minor X grid, and names series 0-3 from
    ''' fdName.
    ''' </summary>
    Private Sub CreateLogGraph(ByRef chart As Chart)
        ''グラフのタイトル行の初期設定
        chart.Titles("Title").Font = AppFonts.TitleFont(True)
        chart.Titles("Title").Text = graphTitle2

        ''軸名の初期設定
        chart.Titles("XAxis").Font = AppFonts.MiddleFont(True)
        chart.Titles("XAxis").Text = My.Resources.FFTGraphXAxisName
        chart.Titles("YAxis").Font = AppFonts.MiddleFont(True)
        chart.Titles("YAxis").Text = My.Resources.FFTGraphYAxisName
        chart.Titles("YAxis").TextOrientation = CInt(My.Resources.GraphYAxisOrientation)
        chart.Titles("Y2Axis").Font = AppFonts.MiddleFont(True)
        chart.Titles("Y2Axis").Text = My.Resources.FFTGraphY2AxisName
        chart.Titles("Y2Axis").TextOrientation = CInt(My.Resources.GraphYAxisOrientation)

        ''グリッドの初期設定
        chart.ChartAreas(0).AxisX.MajorGrid.Enabled = True
        chart.ChartAreas(0).AxisX.MinorGrid.Enabled = True
        chart.ChartAreas(0).AxisY.MajorGrid.Enabled = True
        chart.ChartAreas(0).AxisY2.MajorGrid.Enabled = True
        chart.ChartAreas(0).BackGradientStyle = _
                     DataVisualization.Charting.GradientStyle.DiagonalLeft

        '軸目盛範囲をオートに移行時、原点[0]が最下方とはならないようにする
        chart.ChartAreas(0).AxisY.IsStartedFromZero = False
        chart.ChartAreas(0).AxisY2.IsStartedFromZero = False

        '軸目盛間隔をスクロールでもその間隔を保つようにする
        chart.ChartAreas(0).AxisX.IntervalAutoMode = _
            DataVisualization.Charting.IntervalAutoMode.VariableCount
        chart.ChartAreas(0).AxisY.IntervalAutoMode = _
            DataVisualization.Charting.IntervalAutoMode.VariableCount
        chart.ChartAreas(0).AxisY2.IntervalAutoMode = _
            DataVisualization.Charting.IntervalAutoMode.VariableCount

        '凡例の描画の初期設定
        chart.Legends(0).Font = AppFonts.MiddleFont(False)

        '描画する線分の名を設定
        For i = 0 To fdName.Count - 1
            chart.Series(i).Name = fdName(i)
        Next

    End Sub

    ''' <summary>メニューが選択された時実行</summary>
    ''' <remarks>選択されたメニューの項目に合うコードを実行する</remarks>
    Private Sub MnuHelpVersion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuHelpVersion.Click
        ' The default AboutBox instance is shown modelessly.
        AboutBox.Show()
    End Sub

    Private Sub MnuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Open menu item and the read button both use this handler.
    ''' </summary>
    Private Sub MnuFileOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FileReadButton.Click, MnuFileOpen.Click

        ''選択されているタブに合わせて表示するファイルダイアログの
        ''マジックナンバーを設定する。
        Dim initDirStr As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Me.OpenWaveFileDialog.InitialDirectory = initDirStr  '指定の場所のファイルを指定
        '↓filterIndexに指定する代入する番号を分類の数だけ付ける。
        '              同種のフォーマットが変わっている場合、最前に置き(小さな数字を付ける)最新のフォーマットを選択状態にする。
        '      wave        : 1
        '      phase diff. : 2
        Me.OpenWaveFileDialog.Filter = "WaveGraphicFile(*.wgp5)|*.wgp5" & _
                                       "|FrequencyCharacteristicsFile(*.fcp5)|*.fcp5"
        ' FilterIndex is 1-based, so tab 0 preselects the .wgp5 filter and tab 1 preselects the
        ' .fcp5 filter.
        Me.OpenWaveFileDialog.FilterIndex = Me.WaveTabControl.SelectedIndex + 1
        Me.OpenWaveFileDialog.Title = My.Resources.OpenWaveFileDialogTitle
        ' RestoreDirectory puts the process current directory back after the dialog closes, so
        ' relative paths elsewhere are unaffected.
        Me.OpenWaveFileDialog.RestoreDirectory = True
        Me.OpenWaveFileDialog.CheckFileExists = True
        Me.OpenWaveFileDialog.CheckPathExists = True

        ' A file is read only when the user confirms with OK. Cancelling leaves all data and
        ' graphs unchanged.
        If (Me.OpenWaveFileDialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim filePath As String = Me.OpenWaveFileDialog.FileName
            WaveParaFileRead(filePath)
        End If

    End Sub

    ''' <summary>グラフ描画エリアにドラッグ&ドロップされた時に実行される。</summary>
    Private Sub Chart_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ChartWave.DragEnter, ChartFFT.DragEnter

        'データがファイルであればアプリはコピー操作
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            ' Only file drops get the Copy effect. With None the cursor shows a no-drop sign and
            ' DragDrop is not raised.
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>ドラッグ&ドロップされたファイルオブジェクトを受け取り、処理する</summary>
    Private Sub Chart_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ChartWave.DragDrop, ChartFFT.DragDrop
        Dim filePath As String
        ' Dropped paths are tried in order, and reading stops after the first one that exists as a
        ' file. For example, a folder followed by a file shows one error and then reads the file.
        For Each filePath In CType(e.Data.GetData(DataFormats.FileDrop), IEnumerable)
            If File.Exists(filePath) Then
                WaveParaFileRead(filePath)
                Exit Sub
            Else
                MessageBox.Show(My.Resources.WaveGraphFileCantOpen, _
                                My.Resources.WaveGraphFileSelectFault, _
                                MessageBoxButtons.OK, MessageBoxIcon.Stop)
            End If
        Next
    End Sub

    ''' <summary>
    ''' ファイルを開くボタンが押された時に実行
    ''' </summary>
    Private Sub WaveParaFileRead(ByVal filename)
        Dim extName As String
        ' GetExtension returns the extension with its leading dot and keeps its case. The tests
        ' below are case-sensitive, so ".WGP5" goes to the error branch.
        extName = System.IO.Path.GetExtension(filename)


        ' The title keeps only the text after the last backslash, so "...\data\run1.wgp5" becomes
        ' "Filename : run1.wgp5". It is set before the reader runs.
        If (extName = ".wgp5" Or extName = ".wgd5") Then
            '波形グラフの場合
            graphTitle = "Filename : " & filename.Substring((filename.LastIndexOf("\") + 1))
            WaveParaFileRead_wgp5(filename)
        ElseIf (extName = ".fcp5" Or extName = ".fcd5") Then
            '周波数グラフの場合
            graphTitle2 = "Filename : " & filename.Substring((filename.LastIndexOf("\") + 1))
            ' The gain-and-phase view is selected before the new data is read, the same as in the
            ' load handler.
            FFTTypeComboBox.SelectedIndex = 2   ''Vcmd/Vsim(ゲインと位相)を表示
            WaveParaFileRead_fcp5(filename)
        Else
            MessageBox.Show(My.Resources.WaveGraphFileCantOpen, _
                            My.Resources.WaveGraphFileSelectFault, _
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' .fcp5データファイルオープンのアクション
    ''' </summary>
    Private Sub WaveParaFileRead_fcp5(ByVal filename)

        'フォーマットCsv
        '周波数応答
        Const lineFFTOffset As Integer = 3    ' FFTデータのオフセット数

        '小数点をピリオドとする
        Dim ci As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        ' CDbl and CInt below parse with the current culture, so en-US makes the period the
        ' decimal mark. The saved culture is put back when reading ends, also after an error.
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try
        ' The whole file is read into memory as UTF-16 text, one array entry per line.
        Dim csv As String() = System.IO.File.ReadAllLines(filename, System.Text.Encoding.Unicode)

        ' Counts the "FFT GRAPH DATA" rows and gives the row index for each SetData call.
        Dim fftArrPos As Integer = 0  'FFT(周波数応答)データの行の指数

        Dim csv_row As String()
        ' The state goes from NOT_START to NOW_READING at "FFT GRAPH REF". The first unrecognised
        ' row after that switches it to COMPLETE and is itself parsed in the same pass. Every
        ' later unrecognised row is also read as a parameter row.
        Dim stt_reading As READING_STATUS = READING_STATUS.NOT_START
        For row As Integer = 0 To csv.Length - 1
            ''２次元配列のコンマ区切でない元から格納
            csv_row = csv(row).Split(","c)
            ''コメントチェック
            If (csv_row(0).StartsWith("#", StringComparison.Ordinal)) Then    'コメントならnext
                Continue For
            End If

            ''20120724 要素の中身がなんだかの解析
            Select Case csv_row(0)
                ''タイトル行
                Case "Frequency characteristics"
                Case "MODEL"
                    ' The amp name is the third field. If the row is shorter it is cleared, and
                    ' the label is rewritten in both cases.
                    If (3 <= csv_row.Length) Then
                        m_ampName = csv_row(2)
                    Else
                        m_ampName = ""
                    End If
                    Me.AmpNameLabel.Text = My.Resources.AmpNameLabel & ": " & m_ampName
                Case "FREQ COMMENT"
                Case "PARA COMMENT"
                Case "CPU VER"
                Case "MOTOR MODEL"
                    ' The motor name is the second field. If the row is shorter it is cleared, and
                    ' the label is rewritten in both cases.
                    If (2 <= csv_row.Length) Then
                        m_motorName = csv_row(1)
                    Else
                        m_motorName = ""
                    End If
                    Me.MotorNameLabel.Text = My.Resources.MotorNameLabel & ": " & m_motorName
                Case "FREQ GRAPH CONDITION"
                    If (3 <= csv_row.Length) Then
                        ' With en-US in effect, text that is not numeric throws here, which ends
                        ' the read in the outer Catch.
                        Dim countFreqPoint As Integer = CInt(csv_row(1))       '読取データの個数
                        Dim speedPerSec As Integer = CInt(csv_row(2))
                        ' The step grows with speedPerSec + 1, so a value of 3 gives 4 ×
                        ' 0.0000833. This replaces m_fdLoad, so data rows read before this header
                        ' stay in the old object.
                        m_fdLoad = New FFTData(0.0000833 * (speedPerSec + 1), countFreqPoint)  'プロットしたりデータフォームに入れる物理量に合わせるスケール変化用
                        m_fdLoad.SetTp(4)
                        FFTStatus = 1
                    End If
                Case "FREQ GRAPH VIEW"
                Case "FREQ GRAPH CONDITION V3.5"
                Case "FREQ GRAPH STAT"
                Case "FREQ GRAPH DATA"
                Case "FREQ GRAPH REF"
                ''20120727 FFTデータのインポート
                Case "FFT GRAPH DATA"
                    ' Rows need at least five fields, and fields 3 and 4 become channels 0 and 1.
                    ' For example, "FFT GRAPH DATA,a,b,-3.2,45.0" stores -3.2 and 45.0 at the
                    ' current row, and fields 1 and 2 are ignored.
                    If (5 <= csv_row.Length) Then
                        For dataPos As Integer = 0 To 1
                            Dim yValue As Double = CDbl(csv_row(dataPos + lineFFTOffset))
                            m_fdLoad.SetData(dataPos, fftArrPos, yValue)

                        Next
                        ' The index is not checked here against countFreqPoint.
                        fftArrPos += 1 ''データが取扱う予定の最大数を越えても次へ進めるため
                    End If
                Case "FFT GRAPH REF"
                    stt_reading = READING_STATUS.NOW_READING
                Case "CSV END"
                    ' Anything after "CSV END" is ignored.
                    Exit For    ''データの読み込みを終了
                Case Else
                    If (stt_reading = READING_STATUS.NOW_READING) Then
                        stt_reading = READING_STATUS.COMPLETE
                    End If
                    If (stt_reading = READING_STATUS.COMPLETE) Then
                        Try
                            ' A row with too few fields or text that is not an integer throws, and
                            ' the inner Catch skips it. This includes blank lines, which split
                            ' into one empty field.
                            Dim i1 As Integer = CInt(csv_row(0))
                            Dim i2 As Integer = CInt(csv_row(1))
                            Dim i3 As Integer = CInt(csv_row(2))
                            m_prLoad.SetData(i1, i2, i3)
                        Catch ex As Exception

                        End Try
                    End If
            End Select

        Next row
        Catch ex As Exception
            ' A read failure or a bad number in a header or data row shows this message and
            ' leaves. Labels and m_fdLoad may already have been partly updated, and the chart
            ' clear and InitForm below do not run.
            MessageBox.Show(My.Resources.WaveGraphFileCantOpen, _
                            My.Resources.WaveGraphFileSelectFault, _
                            MessageBoxButtons.OK, MessageBoxIcon.Stop)
            Exit Sub
        Finally
            ' The saved culture is put back on every path, including the early exit above.
            Threading.Thread.CurrentThread.CurrentCulture = ci
        End Try

        ' Series(4) is emptied, so ChartFFT must have at least five series. InitForm runs only
        ' after a successful read.
        ChartFFT.Series(4).Points.Clear()
        Me.InitForm()
    End Sub

End Class
