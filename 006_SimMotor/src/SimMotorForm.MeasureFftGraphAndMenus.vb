' Partial code for the simulator form that measures and plots data and handles the chart and
' option menus. WaveMeasureReflesh reads a tolerance band from CoinTextBox and passes it to
' WaveMeasure, which gets RMS and settling time for the load and simulation waveforms.
' FFTGraphReflesh converts the load FFT data through m_SimMotorDll, binds the gain and phase
' points to ChartFFT, then passes both data sets to FFTMeasure and formats the margin or cutoff
' labels. SelectionRangeChanged sets zoomf, which the next AxisViewChanging uses to copy a Y zoom
' onto the other Y axis. CmsChart_Opening sets SelectChart, which every later context-menu action
' uses.
Imports System.IO                                    'ML20130401 Add 波形の保存
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    '***************************************************************************
    '* 名称        : WaveMeasureReflesh
    '* 機能        : 波形データのRMS値、整定時間測定ボタンの処理（再描画）
    '* 機能説明    :
    '* 補足
    '* 戻り値      : None
    '* 作成日      : 09/09/11
    '* 履歴        : 2012/10/26 変更
    '***************************************************************************
    Private Sub WaveMeasureReflesh(ByVal st As Integer, ByVal wdLoad As SimMotorDLL.WaveData, ByVal wdSim As SimMotorDLL.WaveData)
        Dim rms As Double                               'RMS
        Dim st_time As Double = -1
        Dim coin As Double
        Dim error_flg As Boolean = False                'エラーフラグ

        'エラーチェック
        Try
            ' The tolerance is parsed with the current culture. If parsing fails, an error is
            ' shown and no label is touched, so the previous results stay on screen.
            coin = Convert.ToDouble(CoinTextBox.Text)
        Catch ex As Exception
            MessageBox.Show(My.Resources.ParameterSettingFault4Message, My.Resources.ParameterSettingFault4, MessageBoxButtons.OK, MessageBoxIcon.Error)
            error_flg = True
        End Try
        '計測
        If error_flg = False Then
            ' st picks the data sets to measure: 1 gives load only, 2 gives load and simulation,
            ' and -2 gives simulation only. Any other value hides all four result labels.
            If st = 1 Or st = 2 Then
                '負荷側のデータからRMS値と整定時間を測定
                If WaveMeasure(wdLoad, rms, coin, st_time) = True Then
                    'mmss 2.0.6.0 奇数時間台（単位秒）の表示は[s]でなく[ms]に直す。
                    st_time = st_time * 1000
                    ' WaveMeasure returns seconds, so 0.0125 s is shown as 12.5 ms. The resource
                    ' text becomes literal text inside the custom format, and the backslash
                    ' escapes % so it is not read as a percent scaling. For example, rms 12.34
                    ' shows as "<label> = 12.3[%]".
                    LoadRMSLabel.Text = rms.ToString(My.Resources.MeasurementLoad + " = ##0.0[\%]")
                    SettlingLoadLabel.Text = st_time.ToString(My.Resources.MeasurementSettlingTime + " = ####0.0[ms]")
                Else
                    ' RMS is computed even when settling fails, so it is still shown and only the
                    ' settling text becomes the fault message.
                    LoadRMSLabel.Text = rms.ToString(My.Resources.MeasurementLoad + " = ##0.0[\%]")
                    SettlingLoadLabel.Text = My.Resources.MeasurementSettlingTime + " = " + My.Resources.MeasurementSettlingTimeFault
                End If
                SettlingLoadLabel.Visible = True
                LoadRMSLabel.Visible = True
            Else
                SettlingLoadLabel.Visible = False
                LoadRMSLabel.Visible = False
            End If
            If st = 2 Or st = -2 Then
                'シミュレーション側のデータからRMS値と整定時間を測定
                If WaveMeasure(wdSim, rms, coin, st_time) = True Then
                    'mmss 2.0.6.0 奇数時間台（単位秒）の表示は[s]でなく[ms]に直す。
                    st_time = st_time * 1000
                    ' The simulation labels use the same formats, prefixed with "Sim".
                    SimRMSLabel.Text = rms.ToString("Sim = ##0.0[\%]")
                    SettlingSimLabel.Text = st_time.ToString("Sim = ####0.0[ms]")
                Else
                    SimRMSLabel.Text = rms.ToString("Sim = ##0.0[\%]")
                    SettlingSimLabel.Text = "Sim = " + My.Resources.SimulationSettlingTimeFault
                End If
                SettlingSimLabel.Visible = True
                SimRMSLabel.Visible = True
            Else
                SettlingSimLabel.Visible = False
                SimRMSLabel.Visible = False
            End If
        End If
    End Sub

    '***************************************************************************
    '* 名称        : WaveMeasure
    '* 機能        : 波形データのRMS値、整定時間測定
    '* 機能説明    : 
    '* 補足
    '* 戻り値      : Boolean 測定成功ならTrue
    '* 作成日      : 09/09/11
    '* 履歴        : 2012/10/26 変更
    '***************************************************************************
    Public Function WaveMeasure( _
    ByVal wd As SimMotorDLL.WaveData, _
    ByRef rms As Double, _
    ByVal coin As Double, ByRef st As Double) As Boolean
        ' std_time and st_time start at -1, which means "not seen yet". Both are compared against
        ' that value after the loop.
        Dim i As Integer
        Dim std_time As Double = -1
        Dim st_time As Double = -1
        Dim ret As Boolean

        'RMS値計測準備
        rms = 0

        ' A single pass handles everything. Channel 1 is squared and summed for RMS. A non-zero
        ' channel 3 marks the step start. Channel 2 is checked against the ±coin band for
        ' settling.
        For i = 0 To wd.GetNum() - 1
            'RMS値計測
            rms = rms + wd.GetData(1, i) ^ 2
            'ステップ開始時間取得
            If wd.GetData(3, i) Then
                ' Each flagged sample overwrites the start time, so the last flagged sample in the
                ' data is the step start.
                std_time = wd.GetTime(i)
            End If
            '整定時間計測
            If wd.GetData(2, i) < -coin Or wd.GetData(2, i) > coin Then
                ' Every sample outside the band moves st_time forward, so the result is the time
                ' of the last excursion measured from the step start. For example, a step at 0.100
                ' s and a last excursion at 0.115 s give 0.015 s.
                st_time = wd.GetTime(i) - std_time
            End If
        Next
        'RMS値計測終了
        rms = Math.Sqrt(rms / wd.GetNum())
        '最終データでの収束の確認
        i = wd.GetNum() - 1
        ' Success needs a step flag somewhere in the data and a final sample that lies inside the
        ' band. A signal still outside the band at the end is reported as not settled.
        If std_time >= 0 And wd.GetData(2, i) >= -coin And wd.GetData(2, i) <= coin Then
            ' If no sample ever left the band, st_time is still -1, and it is clamped to a
            ' settling time of 0.
            st = Math.Max(st_time, 0)
            ret = True
        Else
            ' On failure st is forced to 0, and the caller shows fault text instead of a time.
            st = 0
            ret = False
        End If
        Return ret
    End Function

    '***************************************************************************
    '* 名称        : FFTGraphReflesh
    '* 機能        : FFTボデ線図の描画（再描画）
    '* 機能説明    :
    '* 補足
    '* 戻り値      : None
    '* 作成日      : 09/09/11
    '* 履歴        : 2013/5/21 変更 ボード線図の描画とFFTの測定をまとめる
    '* 履歴        : 2013/10/16 変更 FFTの最小値が「0」だった場合の処理
    '***************************************************************************
    Private Sub FFTGraphReflesh(ByVal st As Integer, ByVal fdLoad As SimMotorDLL.FFTData, ByVal fdSim As SimMotorDLL.FFTData)
        Dim gm As Double                                'ゲインマージン
        Dim pm As Double                                'フェースマージン
        Dim fc As Double                                'カットオフ周波数
        Dim pg As Double                                'ピークゲイン
        Dim gm_s As Double                              'Simのゲインマージン
        Dim pm_s As Double                              'Simのフェースマージン
        Dim fc_s As Double                              'Simのカットオフ周波数
        Dim pg_s As Double                              'Simのピークゲイン
        Dim grdata As Double()                         'グラフの値
        Dim gfreq As Double()                          'グラフの周波数
        Dim glen As Integer                             'グラフのデータ数
        Dim i As Integer                                'グラフのデータ数のカウンタ
        Dim last As Integer                             '終了カウンター
        Dim fddata As SimMotorDLL.FFTData

        'FFTグラフのタイトル
        ChartFFT.Titles("Title").Text = graphTitle2

        '初期画面描画(空白のグラフのプロット)
        '2016.07.15 Add Start
        For i = 0 To fdName.Count() - 1
            ' Every named series is emptied and removed from the legend. Only series that get new
            ' points below are made visible in the legend again.
            ChartFFT.Series.Item(i).Points.Clear()
            ChartFFT.Series.Item(i).IsVisibleInLegend = False
        Next
        '2016.07.15 Add End

        fddata = New SimMotorDLL.FFTData(fdLoad.GetTu(), fdLoad.GetNum())
        'mmss 2.0.2.0 fftデータの読み込み
        m_SimMotorDll.exchangeFFTData(fdLoad, fddata)
        'FFTデータの取り出し
        If st = 1 Or st = 2 Then
            ' The load curves come from fddata, which exchangeFFTData fills, not from fdLoad
            ' directly. Load is only drawn for st 1 or 2, but fddata is measured further down in
            ' every case.
            glen = fddata.GetNum() - 1
            i = 0
            ' Each array holds glen + 1 slots, one per FFT sample.
            ReDim gfreq(glen)
            ReDim grdata(glen)
            ' ゲインのFFTデータの抽出
            For last = 0 To glen
                ' i moves on only after a non-zero frequency, so zero-frequency samples are
                ' overwritten by the next sample. For example, frequencies 0, 10, 20 end as 10, 20
                ' with i = 2.
                gfreq(i) = fddata.GetFreq(last)
                grdata(i) = fddata.GetData(0, last)
                If gfreq(i) <> 0 Then
                    i = i + 1
                End If
            Next
            'データの詰め直し
            If last <> i AndAlso i > 0 Then
                ' After the loop, last equals the array length. A difference from i means points
                ' were dropped, so the unused tail is trimmed. If every frequency is 0, i stays 0,
                ' nothing is trimmed, and the check below skips drawing.
                ReDim Preserve gfreq(i - 1)
                ReDim Preserve grdata(i - 1)
            End If
            ' gfreq(0) is non-zero only when at least one usable frequency was found.
            If gfreq(0) <> 0 Then
                'ゲイン値(LOAD)
                With ChartFFT.Series.Item(0)
                    ' Load curves are dashed, which sets them apart from the solid simulation
                    ' curves.
                    .Points.DataBindXY(gfreq, grdata)
                    .Color = fdColor(0)
                    .BorderDashStyle = ChartDashStyle.Dash
                    .IsVisibleInLegend = True
                End With
            End If
            ' The same extraction is repeated for phase, which is channel 1.
            i = 0
            ReDim gfreq(glen)
            ReDim grdata(glen)
            ' 位相のFFTデータの抽出
            For last = 0 To glen
                gfreq(i) = fddata.GetFreq(last)
                grdata(i) = fddata.GetData(1, last)
                If gfreq(i) <> 0 Then
                    i = i + 1
                End If
            Next
            'データの詰め直し
            If last <> i AndAlso i > 0 Then
                ReDim Preserve gfreq(i - 1)
                ReDim Preserve grdata(i - 1)
            End If
            If gfreq(0) <> 0 Then
                '位相値(LOAD)
                With ChartFFT.Series.Item(1)
                    .Points.DataBindXY(gfreq, grdata)
                    .Color = fdColor(1)
                    ' Phase is plotted on the secondary Y axis, so degrees and dB each get their
                    ' own scale.
                    .YAxisType = AxisType.Secondary
                    .BorderDashStyle = ChartDashStyle.Dash
                    .IsVisibleInLegend = True
                End With
            End If
        End If

        ' The simulation curves are drawn whatever the value of st.
        glen = fdSim.GetNum() - 1
        i = 0
        ReDim gfreq(glen)
        ReDim grdata(glen)
        ' ゲインのFFTデータの抽出
        For last = 0 To glen
            gfreq(i) = fdSim.GetFreq(last)
            grdata(i) = fdSim.GetData(0, last)
            If gfreq(i) <> 0 Then
                i = i + 1
            End If
        Next
        'データの詰め直し
        If last <> i AndAlso i > 0 Then
            ReDim Preserve gfreq(i - 1)
            ReDim Preserve grdata(i - 1)
        End If
        If gfreq(0) <> 0 Then
            'ゲイン値(SIM)
            With ChartFFT.Series.Item(2)
                .Points.DataBindXY(gfreq, grdata)
                .Color = fdColor(2)
                .IsVisibleInLegend = True
            End With
        End If
        i = 0
        ReDim gfreq(glen)
        ReDim grdata(glen)
        ' 位相のFFTデータの抽出
        For last = 0 To glen
            gfreq(i) = fdSim.GetFreq(last)
            grdata(i) = fdSim.GetData(1, last)
            If gfreq(i) <> 0 Then
                i = i + 1
            End If
        Next
        'データの詰め直し
        If last <> i AndAlso i > 0 Then
            ReDim Preserve gfreq(i - 1)
            ReDim Preserve grdata(i - 1)
        End If
        If gfreq(0) <> 0 Then
            '位相値(SIM)
            With ChartFFT.Series.Item(3)
                .Points.DataBindXY(gfreq, grdata)
                .Color = fdColor(3)
                .YAxisType = AxisType.Secondary
                .IsVisibleInLegend = True
            End With

            '2016.07.15 Add btn start
            '位相補助ライン追加
            If (ChartFFT.Series(4).Points.Count = 0) Then
                Dim dummy(gfreq.Length - 1) As Object
                ChartFFT.Series(4).Points.DataBindXY(gfreq, dummy)
                ChartFFT.Series(4).Color = Color.Transparent
            End If
            '2016.07.15 Add btn end
        End If

        'FFTパラメータの測定
        FFTMeasure(fddata, fc, pg, gm, pm)
        ' Both data sets are measured even when the load curve was not drawn.
        FFTMeasure(fdSim, fc_s, pg_s, gm_s, pm_s)

        'グラフタイトル
        Select Case fdSim.GetTp() \ 2
            ' The Select Case uses integer division of GetTp() by 2, so Tp values 2 and 3 both
            ' give 1. Case 1 shows gain and phase margins for load and simulation. Case 3 shows
            ' them for simulation only. Cases 2 and 4 show cutoff frequency and peak gain.
            Case 1
                FFTMeasureLabel1.Text = My.Resources.GainMarginLabel & ":"

                ' FFTMeasure starts the margins at 1000000 and only lowers them when it finds a
                ' crossing. A value of 1000 or more therefore means no crossing was found, and the
                ' fault text is shown.
                If gm >= 1000 Then
                    FFTLoadLabel1.Text = My.Resources.MeasurementFFTGainMargin & " = " & My.Resources.MeasurementFFTGainMarginFault
                Else
                    ' The format has two sections. The second section handles negative values, and
                    ' its text supplies the minus sign itself. For example, -4.0 shows as "... =
                    ' -4.0[dB]".
                    FFTLoadLabel1.Text = gm.ToString(My.Resources.MeasurementFFTGainMargin & " = ##0.0[dB];" & My.Resources.MeasurementFFTGainMargin & " = -##0.0[dB]")
                End If

                If gm_s >= 1000 Then
                    FFTSimLabel1.Text = "Sim = " & My.Resources.SimulationFFTGainMarginFault
                Else
                    FFTSimLabel1.Text = gm_s.ToString("Sim = ##0.0[dB];Sim = -##0.0[dB]")
                End If
                FFTMeasureLabel2.Text = My.Resources.PhaseMarginLabel & ":"
                If pm >= 1000 Then
                    FFTLoadLabel2.Text = My.Resources.MeasurementPhaseMargin & " = " & My.Resources.MeasurementPhaseMarginFault
                Else
                    FFTLoadLabel2.Text = pm.ToString(My.Resources.MeasurementPhaseMargin & " = ##0.0[deg];" & My.Resources.MeasurementPhaseMargin & " = -##0.0[deg]")
                End If
                If pm_s >= 1000 Then
                    FFTSimLabel2.Text = "Sim = " & My.Resources.SimulationPhaseMarginFault
                Else
                    FFTSimLabel2.Text = pm_s.ToString("Sim = ##0.0[deg];Sim = -##0.0[deg]")
                End If
            Case 3
                FFTMeasureLabel1.Text = My.Resources.GainMarginLabel & ":"
                ' In this case the load side gets only a blank value; only the simulation side is
                ' measured and shown.
                FFTLoadLabel1.Text = My.Resources.MeasurementFFTGainMargin & " = "
                'VER2.2.1.0 修正 start
                If gm_s >= 1000 Then
                    FFTSimLabel1.Text = "Sim = " & My.Resources.SimulationFFTGainMarginFault
                Else
                    FFTSimLabel1.Text = gm_s.ToString("Sim = ##0.0[dB];Sim = -##0.0[dB]")
                End If
                'VER2.2.1.0 修正 end
                FFTMeasureLabel2.Text = My.Resources.PhaseMarginLabel & ":"
                FFTLoadLabel2.Text = My.Resources.MeasurementPhaseMargin & " = "
                If pm_s >= 1000 Then
                    FFTSimLabel2.Text = "Sim = " & My.Resources.SimulationPhaseMarginFault
                Else
                    FFTSimLabel2.Text = pm_s.ToString("Sim = ##0.0[deg];Sim = -##0.0[deg]")
                End If
            Case 2, 4
                FFTMeasureLabel1.Text = My.Resources.CutoffFrequencyLabel & ":"
                ' fc stays 0 when the gain never drops below -3 dB, so "0.0[Hz]" means no cutoff
                ' was found.
                FFTLoadLabel1.Text = fc.ToString(My.Resources.MeasurementCutoffFreqency & " = ###0.0[Hz]")
                FFTSimLabel1.Text = fc_s.ToString("Sim = ###0.0[Hz]")
                FFTMeasureLabel2.Text = My.Resources.PeakGainLabel & ":"
                FFTLoadLabel2.Text = pg.ToString(My.Resources.MeasurementPeakGain & " = ##0.0[dB]")
                FFTSimLabel2.Text = pg_s.ToString("Sim = ##0.0[dB]")
            Case Else
                FFTMeasureLabel1.Text = ""
                FFTMeasureLabel2.Text = ""
                FFTLoadLabel1.Text = My.Resources.MeasurementCutoffFreqency & " = "
                FFTLoadLabel2.Text = My.Resources.MeasurementPeakGain & " = "
                FFTSimLabel1.Text = "Sim = "
                FFTSimLabel2.Text = "Sim = "
        End Select
        ' Passing 0 to ZoomReset removes every stored zoom level, so a freshly drawn graph always
        ' opens fully unzoomed.
        AllZoomReset(ChartFFT)
    End Sub

    '***************************************************************************
    '* 名称        : FFTMeasure
    '* 機能        : FFTパラメータの測定
    '* 機能説明    :
    '* 補足        
    '* 戻り値      : None
    '* 作成日      : 09/09/11
    '* 履歴        : 2012/10/26 変更
    '* 履歴        : 2013/10/16 変更 FFTの最小値が「0」だった場合の処理
    '***************************************************************************
    Private Sub FFTMeasure(ByVal fd As SimMotorDLL.FFTData, ByRef fc As Double, ByRef pg As Double, ByRef gm As Double, ByRef pm As Double)
        ' Index 0 of g and p is never written, because the loop starts at 1.
        Dim g(fd.GetNum() - 1) As Double                    'ゲイン
        Dim p(fd.GetNum() - 1) As Double                    '位相
        Dim i As Integer                                 'カウント
        Dim g_buf As Double                               '１周期前のゲイン
        Dim p_buf As Double                               '１周期前の位相

        'パラメータの初期化
        pg = 0
        ' A value of 0 doubles as "cutoff not found yet", so only the first sample below -3 dB
        ' sets fc.
        fc = 0
        ' These large starting values act as "no crossing" sentinels, which the caller tests with
        ' >= 1000.
        gm = 1000000
        pm = 1000000
        ' The previous-sample buffers start from sample 1, so the first pass compares sample 1
        ' with itself. That gives a phase jump of 0, and a gain product that is zero or less only
        ' when g(1) is exactly 0.
        g_buf = fd.GetData(0, 1)
        p_buf = fd.GetData(1, 1)
        For i = 1 To fd.GetNum() - 1
            g(i) = fd.GetData(0, i)
            p(i) = fd.GetData(1, i)
            'カットオフ周波数の計算
            If fc = 0 And g(i) < -3 Then
                fc = fd.GetFreq(i)
            End If
            'ピークゲインの計算
            If pg < g(i) Then
                pg = g(i)
            End If
            '交点での位相
            If ((p(i) - p_buf >= 180 Or p(i) - p_buf <= -180) AndAlso -fd.GetData(0, i) < gm) Then
                gm = -fd.GetData(0, i)
            End If
            p_buf = p(i)
            'ゲイン交点での位相
            If g(i) * g_buf <= 0 Then
                If fd.GetData(1, i) + 180 < pm Then             ' 2013/ 6/21 修正
                    pm = fd.GetData(1, i) + 180
                End If
            End If
            g_buf = g(i)
        Next
    End Sub
    '
    '   機能    : MENUのJ 自動計算チェックのCHECKED CHANGED
    '   機能説明:
    '   補足    :
    Private Sub JAutoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles JAutoCheckBox.CheckedChanged

        ' When automatic calculation is checked, manual RealJ entry is disabled, and it is
        ' re-enabled when the box is cleared.
        If JAutoCheckBox.Checked Then
            RealJLabel.Enabled = False   'ML20170613 Modify JからRealJ Ver2.1.0.0 20170613
            RealJTextBox.Enabled = False 'ML20170613 Modify JからRealJ Ver2.1.0.0 20170613
        Else
            RealJLabel.Enabled = True    'ML20170613 Modify JからRealJ Ver2.1.0.0 20170613
            RealJTextBox.Enabled = True  'ML20170613 Modify JからRealJ Ver2.1.0.0 20170613
        End If

    End Sub
    '
    '   機能    : MENUの 共振考慮 チェックのCHECKED CHANGED
    '   機能説明:
    '   補足    :
    Private Sub ResoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ResoCheckBox.CheckedChanged
        ' This works the opposite way to the other option boxes: checking it enables the resonance
        ' and anti-resonance inputs.
        If ResoCheckBox.Checked Then
            ResoLabel.Enabled = True
            ResoTextBox.Enabled = True
            AntiResoLabel.Enabled = True
            AntiResoTextBox.Enabled = True
        Else
            ResoLabel.Enabled = False
            ResoTextBox.Enabled = False
            AntiResoLabel.Enabled = False
            AntiResoTextBox.Enabled = False
        End If
    End Sub
    '
    '   機能    : MENUの J-T 自動計算チェックのCHECKED CHANGED
    '   機能説明:
    '   補足    :
    Private Sub JTRCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles JTRCheckBox.CheckedChanged

        ' As with the J option, checking the automatic box locks the manual field.
        If JTRCheckBox.Checked Then
            JTRLabel.Enabled = False
            JTRTextBox.Enabled = False
        Else
            JTRLabel.Enabled = True
            JTRTextBox.Enabled = True
        End If

    End Sub
    '
    '   機能    : MENUのPWM計算チェックのCHECKED CHANGED
    'ML20170211 ここから PWM処理追加する
    Private Sub PWMCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PWMCheckBox.CheckedChanged

        ' Checking the box locks the manual PWM choice.
        If PWMCheckBox.Checked Then
            PWMLabel.Enabled = False
            PWMComboBox.Enabled = False
        Else
            PWMLabel.Enabled = True
            PWMComboBox.Enabled = True
        End If

    End Sub
    'ここまで
    '
    '  機能    : MENU OPTION LANGUAGE JAPANESE クリック
    Private Sub MnuOptionLangJapanese_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuOptionLangJapanese.Click
        ' Each language item passes its culture name to My.Application.ReStartForm.
        My.Application.ReStartForm("ja-JP")
    End Sub
    '
    '  機能    : MENU OPTION LANGUAGE ENGLISH クリック
    Private Sub MnuOptionLangEnglish_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuOptionLangEnglish.Click
        My.Application.ReStartForm("en-US")
    End Sub
    Private Sub MnuOptionLangChinese_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOptionLangChinese.Click
        My.Application.ReStartForm("zh-CN")
    End Sub
    Private Sub MnuOptionLangKorian_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuOptionLangKorian.Click
        My.Application.ReStartForm("ko-KR")
    End Sub


    '
    '  機能    : MENUのEGRチェックのCHECKED CHANGED
    'ML20130401 ここから EGR計算処理追加する
    '
    Private Sub EGRCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles EGRCheckBox.CheckedChanged

        ' Checking the box locks the manual EGR value.
        If EGRCheckBox.Checked Then
            EGRLabel.Enabled = False
            EGRTextBox.Enabled = False
        Else
            EGRLabel.Enabled = True
            EGRTextBox.Enabled = True
        End If
    End Sub
    'ML20130401 ここまで　EGR計算処理追加する

    '
    '  機能    : MENU HELP シミュレータ オプション選択  クリック処理
    '
    Private Sub MnuHelpSimMotor_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MnuHelpSimMotor.Click
        ' The resource path is joined directly to the application directory with no separator
        ' added, so the resource value has to supply one.
        Dim helpFile As String = My.Application.Info.DirectoryPath + My.Resources.HelpFilePath
        Try
            ' A missing file and an exception while opening both show the same message with the
            ' full path.
            If System.IO.File.Exists(helpFile) Then
                Help.ShowHelp(Me, helpFile, HelpNavigator.TableOfContents)
            Else
                MsgBox(My.Resources.HelpFileCantOpen + vbCrLf + helpFile)
            End If
        Catch ex As Exception
            MsgBox(My.Resources.HelpFileCantOpen + vbCrLf + helpFile)
        End Try
    End Sub
    'ML20130401 グラフのZoom ここから
    '
    '  機能    : ZOOM時のイベント
    '
    Private Sub ChartFFT_SelectionRangeChanged(ByVal sender As Object, ByVal e As CursorEventArgs) Handles ChartFFT.SelectionRangeChanged
        ' The flag tells the next AxisViewChanging that the view change comes from a user
        ' selection, so it should be mirrored.
        zoomf = True
    End Sub
    '
    '  機能    : ZOOM時のデフォルト処理を抑制
    '
    Private Sub ChartFFT_AxisViewChanging(ByVal sender As Object, ByVal e As ViewEventArgs) Handles ChartFFT.AxisViewChanging
        Dim topAxis As Axis
        Dim bottomAxis As Axis
        Dim val As Double
        Dim size As Double

        ' Only the Y axis that the Y cursor is bound to drives the zoom. Any other view change
        ' clears the flag and is left alone.
        If zoomf Then
            If e.Axis.AxisName = AxisName.Y _
            AndAlso e.ChartArea.CursorY.AxisType = AxisType.Primary Then
                topAxis = e.ChartArea.AxisY
                bottomAxis = e.ChartArea.AxisY2
            ElseIf e.Axis.AxisName = AxisName.Y2 _
            AndAlso e.ChartArea.CursorY.AxisType = AxisType.Secondary Then
                topAxis = e.ChartArea.AxisY2
                bottomAxis = e.ChartArea.AxisY
            Else
                zoomf = False
                Return
            End If

            ' The new position is converted from the driving axis to the other axis through its
            ' relative position on the chart. The size is scaled by the ratio of the two visible
            ' ranges. For example, size 20 on a 0 to 100 view becomes 72 on a -180 to 180 view.
            ' Both results are floored, and a size of 0 skips the zoom.
            Try
                'X軸の設定値に上部Y軸を登録
                val = topAxis.ValueToPosition(e.NewPosition)
                val = bottomAxis.PositionToValue(val)
                size = e.NewSize / (topAxis.ScaleView.ViewMaximum - topAxis.ScaleView.ViewMinimum)
                size = size * (bottomAxis.ScaleView.ViewMaximum - bottomAxis.ScaleView.ViewMinimum)
                val = Math.Floor(val)
                size = Math.Floor(size)
                'X軸と下部Y軸をズームする
                If size <> 0 Then
                    bottomAxis.ScaleView.Zoom(val, size, DateTimeIntervalType.Auto, True)
                End If
            Catch ex As Exception
            Finally
                ' The flag is cleared even if conversion fails, and errors are swallowed, so later
                ' scroll or zoom changes are not mirrored.
                zoomf = False
            End Try
        End If
    End Sub
    '
    '  機能    : 起動レイヤーを変更時の処理
    '            ゲイン線との交点表示
    '
    Private Sub Chart_PostPaint(ByVal sender As Object, _
    ByVal e As ChartPaintEventArgs) Handles ChartFFT.PostPaint

        ' The Y cursor is bound to whichever Y axis has the larger range, with a tie going to the
        ' primary axis. This choice decides which axis AxisViewChanging treats as the driver.
        If (e.Chart.ChartAreas.Item(0).AxisY.Maximum _
        - e.Chart.ChartAreas.Item(0).AxisY.Minimum) _
        >= (e.Chart.ChartAreas.Item(0).AxisY2.Maximum _
        - e.Chart.ChartAreas.Item(0).AxisY2.Minimum) Then
            e.Chart.ChartAreas.Item(0).CursorY.AxisType = AxisType.Primary
        Else
            e.Chart.ChartAreas.Item(0).CursorY.AxisType = AxisType.Secondary
        End If

    End Sub
    'ML20130401 グラフのZOOM　ここまで
    '
    'ML20130401 波形の保存　ここから
    '
    Private Sub CmsChart_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CmsChart.Opening
        ' Tab 0 means the waveform chart and any other tab means the FFT chart. Every context-menu
        ' action after this works on SelectChart.
        If Me.WaveTabControl.SelectedIndex = 0 Then
            SelectChart = ChartWave
        Else
            SelectChart = ChartFFT
        End If

        Dim chartAreaAxisX As Axis = SelectChart.ChartAreas.Item(0).AxisX
        Dim chartAreaAxisY As Axis = SelectChart.ChartAreas.Item(0).AxisY
        Dim chartAreaAxisY2 As Axis = SelectChart.ChartAreas.Item(0).AxisY2
        ' The unzoom items are enabled only when at least one axis is currently zoomed.
        If chartAreaAxisX.ScaleView.IsZoomed _
        Or chartAreaAxisY.ScaleView.IsZoomed _
        Or chartAreaAxisY2.ScaleView.IsZoomed Then
            CmnWavUnZoom.Enabled = True
            CmnWavUnAllZoom.Enabled = True
        Else
            CmnWavUnZoom.Enabled = False
            CmnWavUnAllZoom.Enabled = False
        End If
    End Sub
    '
    '  機能    : コピー処理
    '
    Private Sub CmnWavCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavCopy.Click
        ' The chart is rendered as a BMP into memory, and that image is placed on the clipboard as
        ' a Bitmap.
        Dim stream As New MemoryStream
        SelectChart.SaveImage(stream, Imaging.ImageFormat.Bmp)
        Clipboard.SetDataObject(New Bitmap(stream))
        stream.Close()
    End Sub
    '
    '  機能    : グラフ保存処理
    '
    Private Sub CmnWavSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavSave.Click
        Try
            Dim fName As String         '保存ファイル名
            Dim fType As String         '保存時ファイル形式
            Dim fFormat As String       '保存時フォーマット
            'ファイル選択
            fType = ""
            ' The filter is built from rows 0 to SAVEKIND_NOMAX of SaveKind, using column 0 as the
            ' description and column 1 as the pattern, with rows joined by "|". For example, two
            ' rows give "A|*.a|B|*.b".
            For i As Integer = 0 To SAVEKIND_NOMAX
                fType = fType + SaveKind(i, 0) + "|" + SaveKind(i, 1)
                If i <> SAVEKIND_NOMAX Then
                    fType = fType + "|"
                End If
            Next
            SaveWaveFileDialog.InitialDirectory = _
                System.Environment.GetFolderPath( _
                Environment.SpecialFolder.DesktopDirectory)
            SaveWaveFileDialog.Filter = fType
            SaveWaveFileDialog.FilterIndex = 1             '初期値の設定
            SaveWaveFileDialog.RestoreDirectory = True
            SaveWaveFileDialog.CheckPathExists = True
            ' The default name is a 14-digit timestamp, and the chosen filter adds the extension.
            SaveWaveFileDialog.FileName = Date.Now.ToString("yyyyMMddHHmmss")
            SaveWaveFileDialog.AddExtension = True
            If SaveWaveFileDialog.ShowDialog() = DialogResult.OK Then
                fName = SaveWaveFileDialog.FileName            '保存ファイル名の取得
                ' FilterIndex starts at 1, so it is reduced by 1 to select the SaveKind row.
                ' Column 2 of that row supplies the image format.
                fFormat = CInt(SaveKind(SaveWaveFileDialog.FilterIndex - 1, 2))
                SelectChart.SaveImage(fName, fFormat)
            End If
        Catch ex As Exception
            ' Any failure while building the dialog or saving is shown with the form title, and
            ' nothing is saved.
            MessageBox.Show(ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    '
    '  機能    : 印刷設定処理
    '
    Private Sub CmnWavSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavSetup.Click
        SelectChart.Printing.PageSetup()

    End Sub
    '
    '  機能    : グラフの印刷処理
    '
    Private Sub CmnWavPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavPrint.Click
        ' Passing True shows the print dialog before printing.
        SelectChart.Printing.Print(True)
    End Sub
    '
    '  機能    : ズーム解除処理
    '
    Private Sub CmnWavUnZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavUnZoom.Click
        ' ZoomReset with no argument undoes one zoom step per axis. AllZoomReset passes 0, which
        ' clears every stored step.
        SelectChart.ChartAreas.Item(0).AxisX.ScaleView.ZoomReset()
        SelectChart.ChartAreas.Item(0).AxisY.ScaleView.ZoomReset()
        SelectChart.ChartAreas.Item(0).AxisY2.ScaleView.ZoomReset()
    End Sub
    Private Sub CmnWavUnAllZoom_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmnWavUnAllZoom.Click
        AllZoomReset(SelectChart)
    End Sub
    Private Sub AllZoomReset(ByRef chart As Chart)
        chart.ChartAreas.Item(0).AxisX.ScaleView.ZoomReset(0)
        chart.ChartAreas.Item(0).AxisY.ScaleView.ZoomReset(0)
        chart.ChartAreas.Item(0).AxisY2.ScaleView.ZoomReset(0)
    End Sub
    'ML20130401 波形の保存　ここまで

End Class
