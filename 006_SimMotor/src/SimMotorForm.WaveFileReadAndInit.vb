' Loads a comma-separated wave and parameter file into the form's loaded-side data and then resets
' the form's controls from it. WaveParaFileRead_wgp5 reads the file line by line and chooses an
' action by each line's first field. Header keys fill the amp, motor and date labels. The sampling
' row creates m_wdLoad and m_wdSim, the signal-number row maps data columns to channels, data rows
' fill m_wdLoad, and rows after the REF status block fill m_prLoad. InitForm then pushes the
' parameters into the controls and redraws, so the sampling row must come before any data row.
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Globalization
Imports SimMotorDLL

Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    'メンバー変数定義


#Region "メニューメソッド定義 波形データ"

    '波形データ読み込み処理
    Private Sub WaveParaFileRead_wgp5(ByVal filename)

        Dim ci As CultureInfo
        ci = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Try

        '波形データチャート登録
        Dim csvData As String()
        ' Reads the whole file at once as UTF-16 (Encoding.Unicode), so the file must be saved in
        ' that encoding.
        csvData = System.IO.File.ReadAllLines(filename, System.Text.Encoding.Unicode)


        ' Acts as the sample index: it advances by one for each "WAVE GRAPH DATA" row.
        Dim currentData As Integer '現在読み込み中のデータ位置（setData用）
        currentData = 0

        Dim sReadPara As READING_STATUS
        sReadPara = READING_STATUS.NOT_START

        Dim sReadWave As READING_STATUS
        sReadWave = READING_STATUS.NOT_START
        ' Starts as an empty array (upper bound -1); a data row that arrives before the
        ' signal-number row fails on its first lookup and adds nothing to the channels.
        Dim sigScanIdx(-1) As Integer

        For idx = 0 To csvData.Length - 1
            Dim str_line() As String
            str_line = csvData(idx).Split(",")
            ' OrElse short-circuits, so indexing the first character is only reached when the
            ' field is not empty.
            If str_line(0) = "" OrElse str_line(0)(0) = "#" Then
                '何もしない
            Else
                Select Case str_line(0)
                    Case "Wave form graphic"
                        '出力結果用のヘッダ部分を読み飛ばす
                    Case "MODEL"
                        '出力に使用するアンプ名を取得する
                        If (str_line.Length >= 3) Then
                            ' The amp name is taken from the third field; a shorter row clears it.
                            m_ampName = str_line(2)
                        Else
                            m_ampName = ""
                        End If

                        AmpNameLabel.Text = My.Resources.AmpNameLabel & ": " & m_ampName
                    Case "WAVE COMMENT"
                    Case "PARA COMMENT"
                    Case "CPU VER"
                    Case "MOTOR MODEL"
                        If (str_line.Length >= 2) Then
                            m_motorName = str_line(1)
                        Else
                            m_motorName = ""
                        End If
                        MotorNameLabel.Text = My.Resources.MotorNameLabel & ": " & m_motorName
                    Case "WAVE GRAPH DATE"
                        If (str_line.Length >= 2) Then
                            measureDate = str_line(1)
                        Else
                            measureDate = ""
                        End If
                        MeasureDateLabel.Text = My.Resources.MeasureDateLabel & ": " & measureDate
                    Case "WAVE GRAPH NUM"
                    Case "WAVE GRAPH SIGNALNO"
                    Case "WAVE GRAPH SAMPLING"
                        If (str_line.Length >= 3) Then
                            Dim samp As Double
                            Dim max As Integer
                            ' Both buffers are recreated, so a second sampling row discards any
                            ' samples already loaded.
                            samp = str_line(1)
                            max = CInt(str_line(2))
                            m_wdLoad = New WaveData(samp, max, WAVE_DATA_NOMAX)
                            m_wdSim = New WaveData(samp, max, WAVE_DATA_NOMAX)
                        End If
                    Case "WAVE GRAPH TRIGERSET"
                    Case "WAVE GRAPH SUBSET_A"
                    Case "WAVE GRAPH SUBSET_B"
                    Case "WAVE GRAPH RANGE"
                    Case "WAVE GRAPH OFFSET"
                    Case "WAVE GRAPH TIME"
                    Case "WAVE GRAPH DISP"
                    Case "WAVE GRAPH COLOR"
                    Case "WAVE GRAPH BOLD"
                    Case "WAVE REF01 GRAPH NUM"
                    Case "WAVE REF02 GRAPH NUM"
                    Case "WAVE REF03 GRAPH NUM"
                    Case "WAVE REF04 GRAPH NUM"
                    Case "WAVE REF05 GRAPH NUM"
                    Case "WAVE REF06 GRAPH NUM"
                    Case "WAVE REF07 GRAPH NUM"
                    Case "WAVE REF08 GRAPH NUM"
                    Case "WAVE REF09 GRAPH NUM"
                    Case "WAVE REF10 GRAPH NUM"
                    Case "WAVE GRAPH STATUS NUM"
                    Case "WAVE GRAPH STATUS SIGNALNO"
                        Try
                            ' Makes one slot per field after the key; for example
                            ' "…SIGNALNO,0,1,4,5" gives slots 0..3 holding 0,1,4,5. The -1
                            ' pre-fill matters because ReDim zeroes the array: if a later field
                            ' fails to parse, the remaining slots stay -1 instead of 0 (a real
                            ' signal), and the data rows ignore them.
                            ReDim sigScanIdx(str_line.Length - 2)
                            For i = 1 To str_line.Length - 1
                                sigScanIdx(i - 1) = -1
                            Next
                            For i = 1 To str_line.Length - 1
                                sigScanIdx(i - 1) = Convert.ToInt16(str_line(i))

                            Next
                        Catch ex As Exception
                            '何もしない
                        End Try


                    Case "WAVE GRAPH STATUS SAMPLING"
                    Case "WAVE GRAPH STATUS TRIGERSET"
                    Case "WAVE GRAPH STATUS SUBSET_A"
                    Case "WAVE GRAPH STATUS SUBSET_B"
                    Case "WAVE GRAPH STATUS DISP"
                    Case "WAVE GRAPH STATUS COLOR"
                    Case "WAVE GRAPH STATUS BOLD"
                    Case "WAVE GRAPH DATA"
                        sReadWave = READING_STATUS.NOW_READING
                        Dim idx_signo As Integer
                        ' Data values start at field 2, and field i uses mapping slot i-2. Signal
                        ' 0 goes to channel 0, 1 to channel 3, 4 to channel 1 divided by 20 (3600
                        ' is stored as 180), and 5 to channel 2; any other signal number is
                        ' ignored.
                        For i = 2 To str_line.Length - 1
                            ' A parse failure or a column with no mapping slot ends this row
                            ' early; the fields already stored are kept.
                            Try
                                idx_signo = sigScanIdx(i - 2)
                                Select Case idx_signo
                                    Case 0
                                        Dim iq As Double
                                        iq = Convert.ToDouble(str_line(i))
                                        m_wdLoad.SetData(0, currentData, iq)
                                    Case 1
                                        Dim idt As Double
                                        idt = Convert.ToDouble(str_line(i))
                                        m_wdLoad.SetData(3, currentData, idt)
                                    Case 4
                                        Dim encdeg As Double
                                        encdeg = Convert.ToDouble(str_line(i))
                                        m_wdLoad.SetData(1, currentData, encdeg / 20.0)
                                    Case 5
                                        Dim vdc As Double
                                        vdc = Convert.ToDouble(str_line(i))
                                        m_wdLoad.SetData(2, currentData, vdc)
                                End Select
                            Catch ex As Exception
                                'EPPROが入ってこないことがあるため、一旦止めずに回してみる
                                Exit For
                            End Try
                        Next
                        ' Advances even for a partly read row, so the sample positions stay in
                        ' line with the row count.
                        currentData = currentData + 1

                        ' Copies channels 0..3 for every loaded sample into the simulated buffer;
                        ' this happens again after each data row and once more after the loop.
                        WaveStatus = 1
                        For num = 0 To 3
                            For sampData As Double = 0 To m_wdLoad.GetNum - 1
                                m_wdSim.SetData(num, sampData, m_wdLoad.GetData(num, sampData))
                            Next
                        Next
                    Case "WAVE REF01 GRAPH STATUS NUM"
                    Case "WAVE REF02 GRAPH STATUS NUM"
                    Case "WAVE REF03 GRAPH STATUS NUM"
                    Case "WAVE REF04 GRAPH STATUS NUM"
                    Case "WAVE REF05 GRAPH STATUS NUM"
                    Case "WAVE REF06 GRAPH STATUS NUM"
                    Case "WAVE REF07 GRAPH STATUS NUM"
                    Case "WAVE REF08 GRAPH STATUS NUM"
                    Case "WAVE REF09 GRAPH STATUS NUM"
                    Case "WAVE REF10 GRAPH STATUS NUM"
                        ' Marks the start of the parameter block; the first following row that
                        ' matches no known key switches the state to COMPLETE.
                        sReadPara = READING_STATUS.NOW_READING
                    ' Lines after this marker are never read.
                    Case "CSV END"
                        Exit For
                    Case Else
                        ' From COMPLETE onward, every unmatched row is read as pos1,pos2,val; for
                        ' example "0,4,1200" stores 1200 at (0,4), which InitForm shows in
                        ' RealJTextBox. Rows that do not convert are skipped without notice.
                        If (sReadPara = READING_STATUS.NOW_READING) Then
                            sReadPara = READING_STATUS.COMPLETE
                        End If
                        If (sReadPara = READING_STATUS.COMPLETE) Then
                            Dim pos1 As Integer
                            Dim pos2 As Integer
                            Dim val As Integer

                            Try
                                pos1 = CInt(str_line(0))
                                pos2 = CInt(str_line(1))
                                val = CInt(str_line(2))
                                m_prLoad.SetData(pos1, pos2, val)
                            Catch ex As Exception

                            End Try
                        End If
                End Select
            End If

        Next
        If (sReadWave = READING_STATUS.NOW_READING) Then
            WaveStatus = 1
            For num = 0 To 3
                For sampData As Double = 0 To m_wdLoad.GetNum - 1
                    m_wdSim.SetData(num, sampData, m_wdLoad.GetData(num, sampData))
                Next
            Next

        End If

        Finally
            ' Runs even when parsing throws; the exception still reaches the caller, and the chart
            ' clear and InitForm are then skipped.
            System.Threading.Thread.CurrentThread.CurrentCulture = ci
        End Try

        'Spectrumグラフの初期化
        ChartWave.Series(8).Points.Clear()



        ' Called after the culture is restored, so the controls format their numbers in the user's
        ' own culture.
        InitForm()

    End Sub

    ''' <summary>
    ''' Fills the controls from fixed (group, index) positions in m_prLoad, then redraws the wave
    ''' graph, copies the parameters, builds and draws the parameter grid, and draws the FFT graph.
    ''' </summary>
    Private Sub InitForm()
        'チェックボックスチェック
        SimDispCheckBox.Checked = True


        LoadDispCheckBox.Checked = True


        JAutoCheckBox.Checked = True
        RealJTextBox.Text = m_prLoad.GetData(0, 4)
        ' NumericUpDown.Value throws if the stored value is outside the control's
        ' Minimum..Maximum.
        RTATModeNumericUpDown.Value = m_prLoad.GetData(0, 2)
        RTATStiffnessNumericUpDown.Value = m_prLoad.GetData(0, 3)

        CoinTextBox.Text = m_prLoad.GetData(4, 31)

        JTRCheckBox.Checked = True
        JTRTextBox.Text = m_prLoad.GetData(16, 12)

        EGRCheckBox.Checked = True
        EGRTextBox.Text = m_prLoad.GetData(0, 8)

        PWMCheckBox.Checked = True
        ' Only the lowest bit matters: 5 selects index 1 and 4 selects index 0.
        If m_prLoad.GetData(16, 3) Mod 2 = 1 Then
            PWMComboBox.SelectedIndex = 1
        Else
            PWMComboBox.SelectedIndex = 0
        End If

        ' The eighth character of the motor name chooses the encoder radio button; any other
        ' letter, or a shorter name, leaves the current choice as it is.
        If m_motorName.Length >= 8 Then
            If m_motorName(7) = "P" Then
                INC2500RadioButton.Checked = True
            ElseIf m_motorName(7) = "S" Then
                ABS17bitRadioButton.Checked = True
            ElseIf m_motorName(7) = "G" Then
                ABS20bitRadioButton.Checked = True
            End If
        End If
        '波形グラフ描画
        WaveGraphReflesh(WaveStatus, m_wdLoad, m_wdSim)

        'サンプリング周波数設定
        samplingSettingReflesh()


        '変数をコピー
        m_prLoad.Copy(m_prSim)

        'パラメータアイテム追加
        ParaGridViewAdd()

        'パラメータグリッド描画
        ParaGridViewReflesh()

        'FFTグラフ描画
        FFTGraphReflesh(FFTStatus, m_fdLoad, m_fdSim)

    End Sub

#End Region

End Class
