' Runs the simulation page of the form. It checks the parameter grid and the load-model inputs,
' writes them into m_prSim, calls SimMotorExecute on m_SimMotorDll, and redraws the time-domain
' and FFT charts. ParaGridViewAdd builds the parameter grid once and ParaGridViewReflesh fills it
' from m_prLoad and m_prSim. Its sim column can be edited by hand or filled by
' RTATSettingButton_Click, and values reach m_prSim only when SimButton_Click validates them.
' CmdVelButton_Click replaces both waveform buffers with a new trapezoidal velocity command and
' sets the shared WaveStatus to -1: 1 or 2 means load data is plotted, -1 or -2 only simulated
' data, and 0 no command pattern.
Option Explicit On

Imports SimMotorDLL
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Windows.Forms.DataVisualization
Imports System.Text

Partial Public Class SimMotorForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Steps run in a fixed order: grid parameters, real inertia, JTR, PWM, encoder,
    ''' anti-resonance, FFT type, then the DLL call and redraw. The first step that fails shows a
    ''' message and stops everything after it, through er, Exit Sub or GoTo qt.
    ''' </summary>
    Private Sub SimButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSimulationExecute.Click, SimButton.Click
        Dim i As Integer
        Dim jmRealvar As Double
        Dim jmVirvar1, jmVirvar2 As Double
        Dim i1, wnd As Integer
        Dim er As Boolean = False
        Dim JAvar, GMretio As Double

        '設定
        'パラメータの設定
        Try
            ' Grid row i matches prList row i. Columns 0 and 1 are the class and number passed to
            ' SetData, and columns 2 and 3 are the allowed minimum and maximum. Rows are written
            ' to m_prSim as they pass, so a row rejected later leaves the earlier rows already
            ' applied.
            For i = 0 To prName.Length - 1
                Dim pr_var As Integer = Convert.ToInt32(ParaGridView.Rows(i).Cells(4).Value)
                ' Bounds are inclusive: a value equal to prList(i,2) or prList(i,3) is accepted.
                If pr_var < prList(i, 2) Then
                    MessageBox.Show(My.Resources.ParameterSettingFaultMessage, _
                        My.Resources.ParameterSettingFault, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ParaGridView.ClearSelection()
                    ParaGridView.Rows(i).Selected = True
                    Exit Sub
                ElseIf pr_var > prList(i, 3) Then
                    MessageBox.Show(My.Resources.ParameterSettingFault2Message, _
                        My.Resources.ParameterSettingFault2, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ParaGridView.ClearSelection()
                    ParaGridView.Rows(i).Selected = True
                    Exit Sub
                End If
                m_prSim.SetData(prList(i, 0), prList(i, 1), pr_var) 'パラメータ設定
            Next i
        Catch
            ' Reached when a sim cell cannot be converted to Int32, such as empty or non-numeric
            ' text. i still holds the failing row, so that row is the one highlighted.
            MessageBox.Show(My.Resources.ParameterSettingFault3Message, _
                My.Resources.ParameterSettingFault3, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ParaGridView.ClearSelection()
            ParaGridView.Rows(i).Selected = True
            er = True
        End Try

        If er = False Then
            '実慣性モーメント
            If JAutoCheckBox.Checked = True Then 'Jautoのとき
                ' With JAuto on, the real inertia comes from parameter class 0 number 4 instead of
                ' RealJTextBox.
                jmRealvar = m_prSim.GetData(0, 4)
            Else
                Try
                    jmRealvar = Convert.ToInt32(RealJTextBox.Text)
                Catch
                    MessageBox.Show(My.Resources.LoadModelFault4Message, _
                        My.Resources.LoadModelFault4, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    er = True
                    GoTo qt
                End Try
            End If

            '可逆機数によるゲイン設定
            Try
                i1 = Convert.ToInt32(JTRTextBox.Text)
                ' The accepted range is 1 to 1000 inclusive, and the value is stored as parameter
                ' class 16 number 12.
                If i1 >= 1 And i1 <= 1000 Then
                    m_prSim.SetData(16, 12, i1) '可逆機数設定
                Else
                    MessageBox.Show(My.Resources.MotorInformationFaultMessage, My.Resources.MotorInformationFault, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    er = True
                End If
            Catch ex As Exception
                MessageBox.Show(My.Resources.MotorInformationFault2Message, My.Resources.MotorInformationFault2, MessageBoxButtons.OK, MessageBoxIcon.Error)
                er = True
            End Try

            If er = False Then
                ' The combo box index itself is stored as parameter class 16 number 3.
                m_prSim.SetData(16, 3, PWMComboBox.SelectedIndex)

                ' wnd is the resolution handed to SimMotorExecute. The last two branches give the
                ' same value, so any choice other than the two ABS buttons yields 10000.
                If ABS20bitRadioButton.Checked = True Then
                    wnd = 1048576 '絶対値エンコーダ20bit
                ElseIf ABS17bitRadioButton.Checked = True Then
                    wnd = 131072
                ElseIf INC2500RadioButton.Checked = True Then
                    wnd = 10000
                Else
                    wnd = 10000
                End If

                'エンコーダ量
                Dim encoder As Double
                If EGRCheckBox.Checked = True Then 'エンコーダ量表示ON(シミュレーションデータを表示)
                    encoder = m_prSim.GetData(0, 8)
                    ' A value taken from the parameter must be nonzero. Typed values must be
                    ' positive, so 0 is rejected there as well.
                    If encoder = 0 Then
                        MessageBox.Show(My.Resources.ParameterSettingFault5Message, _
                        My.Resources.ParameterSettingFault5, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        er = True
                    End If
                Else
                    Try
                        encoder = Convert.ToDouble(EGRTextBox.Text)
                        If encoder <= 0 Then
                            MessageBox.Show(My.Resources.ParameterSettingFault5Message, _
                            My.Resources.ParameterSettingFault5, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            er = True
                        End If
                    Catch
                        MessageBox.Show(My.Resources.ParameterSettingFault5Message, _
                        My.Resources.ParameterSettingFault5, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        er = True
                    End Try
                End If

                If er = False Then
                    'anti-resonance
                    If ResoCheckBox.Checked = True Then
                        'anti-resonanceありの場合
                        Try
                            ' Both fields are parsed as Int32, so text such as "12.5" fails and
                            ' jumps to qt.
                            jmVirvar1 = Convert.ToInt32(ResoTextBox.Text)
                            jmVirvar2 = Convert.ToInt32(AntiResoTextBox.Text)
                        Catch ex As Exception
                            MessageBox.Show(My.Resources.LoadModelFaultMessage, My.Resources.LoadModelFault, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            er = True
                            GoTo qt
                        End Try

                        ' The first value must be positive and strictly greater than the second,
                        ' so equal values are rejected. This path leaves through Exit Sub without
                        ' setting er.
                        If jmVirvar1 <= 0 Or jmVirvar1 <= jmVirvar2 Then
                            MessageBox.Show(My.Resources.LoadModelFault2Message, My.Resources.LoadModelFault2, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        Else
                            ' Worked example: 100 and 50 give (100/50)^2 - 1 = 3.
                            JAvar = (jmVirvar1 / jmVirvar2) ^ 2 - 1

                            ' JAvar*100 is capped at the real inertia. With JAvar 3 and jmRealvar
                            ' 250, 300 > 250, so JAvar becomes 2.5 and the second value is
                            ' recomputed as 100/sqrt(3.5) ≈ 53.45. The box shows "53", while the
                            ' unrounded value goes to the DLL.
                            If JAvar * 100 > jmRealvar Then
                                MessageBox.Show(My.Resources.LoadModelFault3Message, My.Resources.LoadModelFault3, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                JAvar = jmRealvar / 100
                                jmVirvar2 = jmVirvar1 / (Math.Sqrt(JAvar + 1))
                                AntiResoTextBox.Text = jmVirvar2.ToString("#0")
                            End If

                            ' The total jmRealvar+100 is split into two percentages:
                            ' total/(JAvar+1) and the remainder. Continuing the example, 350/3.5 =
                            ' 100 gives "100%" and 350-100 gives "250%".
                            GMretio = (jmRealvar + 100) / (JAvar + 1)
                            JmRatioLabel.Text = GMretio.ToString("#0\%")
                            GMretio = jmRealvar + 100 - GMretio
                            JlRatioLabel.Text = GMretio.ToString("#0\%")
                            JlRatioLabel.Visible = True
                            JLPictureBox.Visible = True
                            BarPictureBox.Visible = True
                        End If
                    Else
                        'anti-resonanceなしの場合
                        jmVirvar1 = -1
                        ' Here jmVirvar1 has just been set to -1 and jmVirvar2 is still 0 for the
                        ' DLL call. The single label shows jmRealvar+100, so 250 gives "350%".
                        GMretio = jmRealvar + 100
                        JmRatioLabel.Text = GMretio.ToString("#0\%")
                        JlRatioLabel.Visible = False
                        JLPictureBox.Visible = False
                        BarPictureBox.Visible = False
                    End If

                    ' The comparison is on the formatted label text, so the full-width rotor
                    ' picture appears only when the rounded percentage is exactly 100. Examples
                    ' are jmRealvar 0 without anti-resonance, or the capped example above.
                    If JmRatioLabel.Text = "100%" Then
                        RotorPictureBox.Width = JmPictureBox.Width
                    Else
                        RotorPictureBox.Width = 20
                    End If

                    'FFTtypeの設定
                    If FFTGainRadioButton2.Checked = True Then
                        '閉ループゲイン
                        m_fdLoad.SetTp(FFTTypeComboBox.SelectedIndex * 2 + 1)
                        ' The closed-loop code is 2*index+1 (index 1 gives 3), while the open-loop
                        ' branch below uses 2*index (index 1 gives 2). m_fdLoad always receives
                        ' the same code as m_fdSim.
                        m_fdSim.SetTp(FFTTypeComboBox.SelectedIndex * 2 + 1)
                    Else
                        '開ループゲイン
                        m_fdLoad.SetTp(FFTTypeComboBox.SelectedIndex * 2)
                        m_fdSim.SetTp(FFTTypeComboBox.SelectedIndex * 2)
                    End If

                    ' WaveStatus 0 skips the run, but the charts below are still redrawn with it.
                    If WaveStatus = 0 Then
                        MessageBox.Show(My.Resources.CommandPatternFaultMessage, _
                            My.Resources.CommandPatternFault, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Else
                        ' The button stays disabled while the synchronous DLL call runs. That call
                        ' receives m_wdSim, m_fdSim, m_prSim and the values validated above.
                        SimButton.Enabled = False
                        Call m_SimMotorDll.SimMotorExecute(m_wdSim, m_fdSim, m_prSim, wnd, encoder, jmRealvar, jmVirvar1, jmVirvar2)
                        SimButton.Enabled = True
                    End If

                    'グラフの描画
                    If WaveStatus = 1 Then
                        ' Records that simulated data now sits beside what was plotted: 1 (load
                        ' only) becomes 2, and -1 (command only) becomes -2. The values 0, 2 and
                        ' -2 are left unchanged.
                        WaveStatus = 2
                    ElseIf WaveStatus = -1 Then
                        WaveStatus = -2
                    End If
                    Call WaveGraphReflesh(WaveStatus, m_wdLoad, m_wdSim)

                    ' Index 1 or 2 (double- or semi-log) sets FFTStatus to 2, and any other index
                    ' sets it to -2 for FFTGraphReflesh.
                    If FFTTypeComboBox.SelectedIndex = 1 Or FFTTypeComboBox.SelectedIndex = 2 Then
                        '両対数、片対数
                        FFTStatus = 2
                    Else
                        '線形
                        FFTStatus = -2
                    End If

                    Call FFTGraphReflesh(FFTStatus, m_fdLoad, m_fdSim)
                    ' If either box was cleared, setting it fires SimDispCheckBox_CheckedChanged,
                    ' which re-enables that group of series.
                    SimDispCheckBox.Checked = True
                    LoadDispCheckBox.Checked = True
                End If
            End If
        End If
' Target of the GoTo jumps taken when the inertia or resonance text cannot be parsed.
qt:
    End Sub

    ''' <summary>
    ''' Shared handler for both check boxes. Chart series 0-3 are the load channels and 4-7 the
    ''' simulation channels, as WaveGraphReflesh lays them out. Series 0's IsVisibleInLegend flag
    ''' serves as the sign that load data is plotted; without it the wave chart is left untouched.
    ''' </summary>
    Private Sub SimDispCheckBox_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SimDispCheckBox.CheckedChanged, LoadDispCheckBox.CheckedChanged
        Dim i As Integer
        Dim loadbool As Boolean = LoadDispCheckBox.Checked
        Dim simbool As Boolean = SimDispCheckBox.Checked

        ' Does nothing until the chart holds at least eight series.
        If ChartWave.Series.Count >= 8 Then
            If ChartWave.Series.Item(0).IsVisibleInLegend = True Then
                For i = 0 To 3
                    ChartWave.Series.Item(i).Enabled = loadbool
                Next
                For i = 4 To 7
                    ChartWave.Series.Item(i).Enabled = simbool
                Next
                ChartWave.Refresh()
            End If
        End If
        If ChartFFT.Series.Count >= 5 Then
            ' When the first FFT series is not in the legend, the simulation pair 2-3 is forced on
            ' regardless of the check boxes, and the chart is not refreshed here.
            If ChartFFT.Series.Item(0).IsVisibleInLegend = False Then
                For i = 2 To 3
                    ChartFFT.Series.Item(i).Enabled = True
                Next
            Else
                For i = 0 To 1
                    ChartFFT.Series.Item(i).Enabled = loadbool
                Next
                For i = 2 To 3
                    ChartFFT.Series.Item(i).Enabled = simbool
                Next
                ChartFFT.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a new command waveform from a distance (cmdX), a speed (cmdV) and a ramp length
    ''' (cmdA), where cmdA/1000 is the ramp duration on the GetTime axis. The result is written only
    ''' to channel 3 of m_wdSim.
    ''' </summary>
    Private Sub CmdVelButton_Click(sender As System.Object, e As System.EventArgs) Handles CmdVelButton.Click
        '速度指令更新
        Dim cmdX, cmdV, cmdA As Double
        Dim er As Boolean = False
        Try
            cmdX = CDbl(CmdXTextBox.Text)
            cmdV = CDbl(CmdVTextBox.Text)
            cmdA = CDbl(CmdATextBox.Text)
        Catch ex As Exception
            MessageBox.Show(My.Resources.CommandPatternFault2Message, My.Resources.CommandPatternFault2, MessageBoxButtons.OK, MessageBoxIcon.Error)
            er = True
        End Try

        If er = False Then
            Dim ts As Double = 0
            Dim tn As Integer = 1
            Try
                ts = Convert.ToDouble(TimeUnitTextBox.Text)
                tn = Convert.ToInt32(TimeNumberNumericUpDown.Value)
            Catch ex As Exception
                MessageBox.Show(My.Resources.CommandPatternFault3Message, _
                My.Resources.CommandPatternFault3, MessageBoxButtons.OK, MessageBoxIcon.Error)
                er = True
            End Try
            If er = False Then
                'シミュレーション用波形のコンストラクタ
                m_wdLoad = New WaveData(ts, tn, WAVE_DATA_NOMAX)
                m_wdSim = New WaveData(ts, tn, WAVE_DATA_NOMAX)

                'データのサンプリング時間の更新
                Call samplingSettingReflesh()

                ' 台形波の現在時刻から高さを求める
                Dim jm_var As Integer
                Dim ta As Double
                Dim t1 As Double
                Dim t2 As Double
                Dim t3 As Double
                Dim i As Integer

                jm_var = 10000

                ' ta is the distance covered by the acceleration and deceleration ramps together:
                ' each lasts cmdA/1000 and averages half of cmdV*jm_var/60. With cmdV 1000 and
                ' cmdA 100, ta = 1000*10000*100/60000 ≈ 16667.
                ta = cmdV * jm_var * cmdA / 60000

                ' Shorter moves never reach cmdV, so the profile becomes a triangle with no
                ' plateau (t2 = 0).
                If cmdX < ta Then

                    ' The slope matches the full ramp, so the peak is cmdV*sqrt(cmdX/ta). With
                    ' cmdX ≈ 4167 and the numbers above, the ratio is 0.25, t1 = 0.05, the peak is
                    ' 500 and t3 = 0.1.
                    t1 = Math.Sqrt(cmdX / ta) * cmdA / 1000
                    t2 = 0
                    t3 = 2 * t1

                    ' Only channel 3 carries the command; channels 0-2 are set to 0 for every
                    ' sample.
                    For i = 0 To CInt(m_wdSim.GetNum() - 1)
                        If m_wdSim.GetTime(i) < t1 Then
                            m_wdSim.SetData(3, i, cmdV * m_wdSim.GetTime(i) * 1000 / cmdA)
                        ElseIf m_wdSim.GetTime(i) < t3 Then
                            m_wdSim.SetData(3, i, cmdV * (t3 - m_wdSim.GetTime(i)) * 1000 / cmdA)
                        Else
                            m_wdSim.SetData(3, i, 0)
                        End If
                        m_wdSim.SetData(0, i, 0)
                        m_wdSim.SetData(1, i, 0)
                        m_wdSim.SetData(2, i, 0)
                    Next

                Else

                    t1 = cmdA / 1000
                    ' The plateau is the leftover distance divided by the full speed. With cmdX
                    ' 100000 and the numbers above: t1 = 0.1, t2 = 0.1 + 83333/166667 = 0.6 and t3
                    ' = 0.7.
                    t2 = t1 + (cmdX - ta) / (cmdV * jm_var / 60)
                    t3 = t2 + t1

                    For i = 0 To CInt(m_wdSim.GetNum() - 1)
                        If m_wdSim.GetTime(i) < t1 Then
                            m_wdSim.SetData(3, i, cmdV * m_wdSim.GetTime(i) * 1000 / cmdA)
                        ElseIf m_wdSim.GetTime(i) < t2 Then
                            m_wdSim.SetData(3, i, cmdV)
                        ElseIf m_wdSim.GetTime(i) < t3 Then
                            m_wdSim.SetData(3, i, cmdV * (t3 - m_wdSim.GetTime(i)) * 1000 / cmdA)
                        Else
                            m_wdSim.SetData(3, i, 0)
                        End If
                        m_wdSim.SetData(0, i, 0)
                        m_wdSim.SetData(1, i, 0)
                        m_wdSim.SetData(2, i, 0)
                    Next i

                End If

                'グラフの再構成
                WaveStatus = -1
                ' -1 tells WaveGraphReflesh and titleReflesh that only simulated data exists,
                ' which leaves the load series empty and hides the amp, motor and date labels.
                Call WaveGraphReflesh(WaveStatus, m_wdLoad, m_wdSim)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Restores every grid parameter in m_prSim to its prList column-4 default and redisplays the
    ''' grid. It then applies fixed defaults to the side controls; each optional block runs only
    ''' when its check box is on.
    ''' </summary>
    Private Sub DefaultParameterButton_Click(sender As System.Object, e As System.EventArgs) Handles DefaultParameterButton.Click
        Dim i As Integer

        'パラメータ設定
        For i = 0 To prName.Length - 1
            m_prSim.SetData(prList(i, 0), prList(i, 1), prList(i, 4))
        Next
        ParaGridViewReflesh()  'パラメータ表示の更新

        'JAuto設定
        If JAutoCheckBox.Checked = True Then
            RealJTextBox.Text = 250
            m_prSim.SetData(0, 4, CInt(RealJTextBox.Text))
        End If

        RTATModeNumericUpDown.Value = 1
        RTATStiffnessNumericUpDown.Value = 11
        ' RTAT mode and stiffness are stored as parameter class 0 numbers 2 and 3;
        ' RTATSettingButton_Click reads the same two controls.
        m_prSim.SetData(0, 2, Convert.ToInt32(RTATModeNumericUpDown.Value))
        m_prSim.SetData(0, 3, Convert.ToInt32(RTATStiffnessNumericUpDown.Value))

        'Jtr設定
        If JTRCheckBox.Checked = True Then
            JTRTextBox.Text = 20
            m_prSim.SetData(16, 12, CInt(JTRTextBox.Text))
        End If

        'PWM設定
        If PWMCheckBox.Checked = True Then
            PWMComboBox.SelectedIndex = 1
            m_prSim.SetData(16, 3, PWMComboBox.SelectedIndex)
        End If

        'EGR設定
        If EGRCheckBox.Checked = True Then
            EGRTextBox.Text = 10000
            m_prSim.SetData(0, 8, CInt(EGRTextBox.Text))
        End If
    End Sub

    ''' <summary>
    ''' Fills only the sim column of the grid from the mode and stiffness controls. m_prSim is
    ''' untouched until SimButton_Click validates and copies the grid. Modes other than 1 to 4 leave
    ''' the grid as it was.
    ''' </summary>
    Private Sub RTATSettingButton_Click(sender As System.Object, e As System.EventArgs) Handles RTATSettingButton.Click
        Dim mode As Decimal = RTATModeNumericUpDown.Value
        Dim Jtr As Integer

        Select Case mode
            Case 1
                ParaGridView.Rows(8).Cells(4).Value = 10000
                ParaGridView.Rows(16).Cells(4).Value = 0 'fullclosed時)
            Case 2, 3, 4
                ParaGridView.Rows(8).Cells(4).Value = 10000
                ParaGridView.Rows(16).Cells(4).Value = 10 'SEMI_CLOSED時)
            Case Else
                Exit Sub
        End Select
        '相対値から絶対値へ

        ParaGridView.Rows(1).Cells(4).Value = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 0)
        ' RTAT_gain is indexed by stiffness, then column. Column 1 feeds both row 2 and row 7, and
        ' column 3 is used for Jtr below.
        ParaGridView.Rows(2).Cells(4).Value = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 1)
        ParaGridView.Rows(3).Cells(4).Value = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 2)
        ParaGridView.Rows(4).Cells(4).Value = 0
        ParaGridView.Rows(6).Cells(4).Value = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 4)
        ParaGridView.Rows(7).Cells(4).Value = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 1)
        ParaGridView.Rows(9).Cells(4).Value = 0
        ParaGridView.Rows(11).Cells(4).Value = 300
        ParaGridView.Rows(12).Cells(4).Value = 50
        ParaGridView.Rows(13).Cells(4).Value = 0
        ParaGridView.Rows(14).Cells(4).Value = 0
        ParaGridView.Rows(15).Cells(4).Value = 1

        ParaGridView.Rows(17).Cells(4).Value = 50
        ParaGridView.Rows(18).Cells(4).Value = 50
        ParaGridView.Rows(19).Cells(4).Value = 33
        ParaGridView.Rows(20).Cells(4).Value = 33


        ' Jtr gets a floor that depends on the encoder choice: 10 for ABS 17bit, 25 for INC2500,
        ' none for ABS 20bit. A table value of 8 therefore becomes 10 or 25.
        Jtr = RTAT_gain(Convert.ToInt32(RTATStiffnessNumericUpDown.Value), 3)

        If ABS17bitRadioButton.Checked = True Then
            If Jtr < 10 Then
                Jtr = 10
            End If
        ElseIf INC2500RadioButton.Checked = True Then
            If Jtr < 25 Then
                Jtr = 25
            End If
        End If

        ' The same Jtr is written to rows 5 and 10.
        ParaGridView.Rows(5).Cells(4).Value = Jtr
        ParaGridView.Rows(10).Cells(4).Value = Jtr
    End Sub

    ''' <summary>
    ''' prName is sized to prList's row count and given resource names for indexes 0 to 42. Grid row
    ''' i, prName(i) and prList(i,*) must all describe the same parameter, since other methods index
    ''' them together.
    ''' </summary>
    Private Sub ParaGridViewAdd() 'パラメータグリッドの作成
        ReDim prName(prList.GetLength(0) - 1)

        prName(0) = My.Resources.prNameClass0No4
        prName(1) = My.Resources.prNameClass1No0
        prName(2) = My.Resources.prNameClass1No1
        prName(3) = My.Resources.prNameClass1No2
        prName(4) = My.Resources.prNameClass1No3
        prName(5) = My.Resources.prNameClass1No4
        prName(6) = My.Resources.prNameClass1No5
        prName(7) = My.Resources.prNameClass1No6
        prName(8) = My.Resources.prNameClass1No7
        prName(9) = My.Resources.prNameClass1No8
        prName(10) = My.Resources.prNameClass1No9
        prName(11) = My.Resources.prNameClass1No10
        prName(12) = My.Resources.prNameClass1No11
        prName(13) = My.Resources.prNameClass1No12
        prName(14) = My.Resources.prNameClass1No13
        prName(15) = My.Resources.prNameClass1No14
        prName(16) = My.Resources.prNameClass1No15
        prName(17) = My.Resources.prNameClass1No16
        prName(18) = My.Resources.prNameClass1No17
        prName(19) = My.Resources.prNameClass1No18
        prName(20) = My.Resources.prNameClass1No19
        prName(21) = My.Resources.prNameClass2No1
        prName(22) = My.Resources.prNameClass2No2
        prName(23) = My.Resources.prNameClass2No3
        prName(24) = My.Resources.prNameClass2No4
        prName(25) = My.Resources.prNameClass2No5
        prName(26) = My.Resources.prNameClass2No6
        prName(27) = My.Resources.prNameClass2No7
        prName(28) = My.Resources.prNameClass2No8
        prName(29) = My.Resources.prNameClass2No9
        prName(30) = My.Resources.prNameClass2No10
        prName(31) = My.Resources.prNameClass2No11
        prName(32) = My.Resources.prNameClass2No12
        prName(33) = My.Resources.prNameClass2No14
        prName(34) = My.Resources.prNameClass2No15
        prName(35) = My.Resources.prNameClass2No16
        prName(36) = My.Resources.prNameClass2No17
        prName(37) = My.Resources.prNameClass2No18
        prName(38) = My.Resources.prNameClass2No19
        prName(39) = My.Resources.prNameClass2No20
        prName(40) = My.Resources.prNameClass2No21
        prName(41) = My.Resources.prNameClass2No22
        prName(42) = My.Resources.prNameClass2No23

        ' Other methods rely on this column order: Cells(3) holds the m_prLoad value and Cells(4)
        ' the editable m_prSim value.
        ParaGridView.Columns.Clear()  '初期化
        ParaGridView.Columns.Add("class_no", Column0.HeaderText)
        ParaGridView.Columns.Add("para_no", Column1.HeaderText)
        ParaGridView.Columns.Add("para_name", Column2.HeaderText)
        ParaGridView.Columns.Add("actual", Column3.HeaderText)
        ParaGridView.Columns.Add("sim", Column4.HeaderText)

        ParaGridView.Columns("class_no").Width = 60
        ParaGridView.Columns("para_no").Width = 60
        ParaGridView.Columns("para_name").Width = 240
        ParaGridView.Columns("actual").Width = 120
        ParaGridView.Columns("sim").Width = 120
        '[設定(sim)]差分編集可
        For i As Integer = 0 To ParaGridView.ColumnCount - 1
            ParaGridView.Columns(i).SortMode = DataGridViewColumnSortMode.NotSortable    'ソート無効
            ParaGridView.Columns(i).ReadOnly = True
        Next
        ' Only the sim column is editable. Sorting is off for every column, so row indexes stay
        ' aligned with prList.
        ParaGridView.Columns("sim").ReadOnly = False

        For i As Integer = 0 To prName.Length - 1
            ' Both value columns start at 0 until ParaGridViewReflesh runs.
            ParaGridView.Rows.Add(New Object() {prList(i, 0), prList(i, 1), prName(i), 0, 0}) 'prLoad:0 prSim:0
        Next
    End Sub

    ''' <summary>
    ''' Copies current values from both parameter sets into columns 3 and 4, looked up by the class
    ''' and number in prList.
    ''' </summary>
    Private Sub ParaGridViewReflesh()   'グリッド更新
        Dim i As Integer
        For i = 0 To prName.Length - 1
            ParaGridView.Rows(i).Cells(3).Value = m_prLoad.GetData(prList(i, 0), prList(i, 1))
            ParaGridView.Rows(i).Cells(4).Value = m_prSim.GetData(prList(i, 0), prList(i, 1))
        Next
    End Sub

    Private Sub samplingSettingReflesh()
        Dim ts As Double

        ' GetTs is scaled by 1000 to match the [ms] label.
        ts = m_wdLoad.GetTs() * 1000

        TimeUnitTextBox.Text = m_wdSim.GetTu()
        TimeNumberNumericUpDown.Value = m_wdSim.GetTn()
        ' The resource text is placed inside the custom format string ahead of "##0.0000", so ts
        ' 0.0625 ends with "= 0.0625[ms]".
        SamplingTimeLabel.Text = ts.ToString(My.Resources.SamplingTimeLabel & " = ##0.0000[ms]")

    End Sub

    ''' <summary>
    ''' st selects what is plotted. 1 or 2 draws the four load channels into series 0-3 (dashed), 2,
    ''' -1 or -2 draws the four simulation channels into series 4-7, and 0 draws neither. Every
    ''' series counted by wdName is first cleared and removed from the legend, which
    ''' SimDispCheckBox_CheckedChanged relies on.
    ''' </summary>
    Private Sub WaveGraphReflesh(ByVal st As Integer, ByVal wdLoad As WaveData, ByVal wdSim As WaveData)
        'Waveグラフの再構成
        Dim i, ii As Integer
        Dim yy, xx As Double()
        Dim num As Integer

        For i = 0 To wdName.Count - 1
            ChartWave.Series(i).Points.Clear()
            ChartWave.Series(i).IsVisibleInLegend = False
        Next i

        ' Starting with one-element arrays gives the filler series something to bind when nothing
        ' else is drawn.
        ReDim xx(0)
        ReDim yy(0)

        'LoadModelグラフ
        If st = 1 Or st = 2 Then '読み込みモデル結果ありの場合
            num = CInt(wdLoad.GetNum() - 1)

            For i = 0 To 3
                ReDim xx(num)
                ReDim yy(num)

                For ii = 0 To num
                    xx(ii) = wdLoad.GetTime(ii)
                    yy(ii) = wdLoad.GetData(i, ii)
                Next

                ChartWave.Series(i).Points.DataBindXY(xx, yy)
                ChartWave.Series(i).Color = wdColor(i)
                ChartWave.Series(i).BorderDashStyle = DataVisualization.Charting.ChartDashStyle.Dash
                ChartWave.Series(i).IsVisibleInLegend = True
            Next
        End If

        'シミュレーション結果グラフ
        If st = 2 Or st = -1 Or st = -2 Then
            num = CInt(wdSim.GetNum() - 1)

            For i = 0 To 3
                ReDim xx(num)
                ReDim yy(num)

                For ii = 0 To num
                    xx(ii) = wdSim.GetTime(ii)
                    yy(ii) = wdSim.GetData(i, ii)
                Next

                ChartWave.Series(i + 4).Points.DataBindXY(xx, yy)
                ChartWave.Series(i + 4).Color = wdColor(i + 4)
                ChartWave.Series(i + 4).IsVisibleInLegend = True
            Next
        End If

        '余ったseriesの処理
        With ChartWave.Series(8)
            ' Series 8 gets points only while it has none. It is bound, transparent, to the last
            ' arrays built, which is a single (0,0) point when st is 0.
            If .Points.Count = 0 Then
                .Points.DataBindXY(xx, yy)
                .Color = Color.Transparent
            End If
        End With

        '軸,タイトルの処理
        Call titleReflesh(st)
        WaveMeasureReflesh(st, wdLoad, wdSim)
    End Sub

    ''' <summary>
    ''' st &gt; 0 means load data is present, so the amp, motor and measurement date labels are
    ''' shown; otherwise they are hidden. The title is set from graphTitle in both cases.
    ''' </summary>
    Private Sub titleReflesh(ByVal st As Integer)

        ChartWave.Titles("Title").Text = graphTitle
        If st > 0 Then
            AmpNameLabel.Text = My.Resources.AmpNameLabel2 & ": " & m_ampName
            MotorNameLabel.Text = My.Resources.MotorNameLabel2 & ": " & m_motorName
            MeasureDateLabel.Text = My.Resources.MeasurementDateLabel & ": " & measureDate
            AmpNameLabel.Visible = True
            MotorNameLabel.Visible = True
            MeasureDateLabel.Visible = True
        Else
            AmpNameLabel.Visible = False
            MotorNameLabel.Visible = False
            MeasureDateLabel.Visible = False
        End If
    End Sub
End Class
