' A wizard panel control for electronic gear settings that fills its captions from the global
' wizard string tables by panel number and turns numerator, denominator and pulse-rate inputs into
' a gear ratio and a rotation speed. Results are never written to labels here; they are raised as
' events carrying the target label and panel number, so the host does the display. The host should
' call Monitor with the current encoder resolution and scale so later calculations use them.
' ValueChanged reaches the host only once LoadFlg is set.
Namespace Project1
Public Class UscEleGear2
    Private m_PanelNo As Integer : ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property
    Private m_SelectNo As Integer : ReadOnly Property SelectNo() As Integer
        Get
            Return m_SelectNo
        End Get
    End Property

    ''' <summary>True:初期設定完了</summary>
    Public LoadFlg As Boolean

    Public Event ValueChanged(nud As NumericUpDown, panel_no As Integer)
    Public Event RatioChanged(lbl As Label, panel_no As Integer, ratio As Decimal)
    Public Event RpmChanged(lbl As Label, panel_no As Integer, rpm As Decimal)

    Private EncoderResolution As Integer    'エンコーダ分解能
    Private ScaleRatio As Decimal           'プロファイル一覧のスケール値
    Private m_DefineOK As Boolean           'True:文字列設定成功

    ''' <summary>
    ''' The panel number is stored before SetDefine because the lookup matches on it. Encoder and
    ''' scale are kept only when the lookup succeeds; otherwise the step layout is hidden.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean, ByRef encoder As Integer, ByRef scale As Decimal)

        InitializeComponent()

        m_PanelNo = no  '自身を特定する為の番号を取得

        m_DefineOK = SetDefine()
        If m_DefineOK = True Then
            EncoderResolution = encoder
            ScaleRatio = scale
            LoadFlg = False
        Else
            tlpStep.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Takes the first entry whose p_no matches in each of two tables. It returns False if either
    ''' table has no match or any exception occurs, and captions set before that point remain.
    ''' </summary>
    Private Function SetDefine() As Boolean
        Dim cnt As Integer
        Dim index As Integer
        Dim fOK As Boolean

        index = -1
        fOK = False
        Try
            '-------------------------------------------------------------------
            'String Dataのインデックス取得
            '-------------------------------------------------------------------
            For cnt = 0 To Glb0.GLB_WizardStringCount - 1
                If Glb0.GLB_WizardString(cnt).p_no = m_PanelNo Then
                    index = cnt
                    Exit For
                End If
            Next

            If index < 0 Then Exit Try

            RadioButton1.Text = Glb0.GLB_WizardString(index).sel_name(0)
            ' An empty first option caption hides the radio button's whole container, not just the
            ' button.
            If RadioButton1.Text = "" Then
                RadioButton1.Parent.Visible = False
            End If
            lblRatioInfo.Text = Glb0.GLB_WizardString(index).sel_name(2)
            lblRpmInfo.Text = Glb0.GLB_WizardString(index).sel_name(3)


            '-------------------------------------------------------------------
            '３、電子ギヤの設定
            '-------------------------------------------------------------------
            index = -1
            For cnt = 0 To Glb0.GLB_WizardElectricGearRatioStringCount - 1
                If Glb0.GLB_WizardElectricGearRatioString(cnt).p_no = m_PanelNo Then
                    index = cnt
                    Exit For
                End If
            Next
            If index < 0 Then Exit Try

            lbl2Info.Text = Glb0.GLB_WizardElectricGearRatioString(index).sel_info2
            lblCalcRatio.Text = Glb0.GLB_WizardElectricGearRatioString(index).mon_name
            lblCalcPpsRpm.Text = Glb0.GLB_WizardElectricGearRatioString(index).chk_name
            lbl2NumeratorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2NumeratorUnit_Text")
            lbl2DenominatorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2DenominatorUnit_Text")

            lblRatioTitle.Text = rm.GetString("FrmWizard_Check_Text")
            lblRpmTitle.Text = rm.GetString("FrmWizard_Check_Text")

            fOK = True
        Catch ex As Exception
            '何もしない
        End Try
        Return fOK
    End Function

    'モニタリング関数
    Public Sub Monitor(ByRef fOnline As Boolean, ByRef encoder As Integer, ByRef scale As Decimal)
        ' A new encoder resolution goes through CalcRatio, which also runs CalcRpm, because both
        ' results use it. A scale change alone affects only the speed, and no change skips both
        ' calculations.
        If m_DefineOK = True Then
            If EncoderResolution <> encoder Then
                EncoderResolution = encoder
                ScaleRatio = scale
                Call CalcRatio()
            ElseIf ScaleRatio <> scale Then
                ScaleRatio = scale
                Call CalcRpm()
            Else
                Return
            End If
        End If
    End Sub

    Private Sub nud_Leave(sender As Object, e As EventArgs) Handles nud2Denominator.Leave, nud2Numerator.Leave, nudCalcPpsVal.Leave
        ' A cleared text box is refilled with the current Value so the shown text matches the
        ' value actually used.
        If sender.text = "" Then
            sender.text = sender.value
        End If
    End Sub

    'nud分子分母用
    Private Sub nudValue_ValueChanged(sender As Object, e As EventArgs) Handles nud2Denominator.ValueChanged, nud2Numerator.ValueChanged
        Dim nud As NumericUpDown
        nud = TryCast(sender, NumericUpDown)
        If nud IsNot Nothing Then
            ' Only the outward event waits for LoadFlg; the ratio is recomputed even while
            ' loading.
            If LoadFlg = True Then
                RaiseEvent ValueChanged(nud, m_PanelNo)
            End If
            Call CalcRatio()
        End If
    End Sub

    'nudPps_P/Rev値用
    Private Sub nudCalcPpsVal_ValueChanged(sender As Object, e As EventArgs) Handles nudCalcPpsVal.ValueChanged
        Dim nud As NumericUpDown
        nud = TryCast(sender, NumericUpDown)
        If nud IsNot Nothing Then
            Call CalcRpm()
        End If
    End Sub

    Private Sub CalcRatio()
        Dim ratio As Decimal
        ' A zero denominator yields 0 instead of dividing by zero. A zero numerator uses the
        ' encoder resolution in its place, e.g. encoder 131072 over denominator 10000 gives
        ' 13.1072.
        If nud2Denominator.Value = 0 Then
            ratio = 0
        ElseIf nud2Numerator.Value = 0 Then
            ratio = EncoderResolution / nud2Denominator.Value
        Else
            ratio = nud2Numerator.Value / nud2Denominator.Value
        End If
        RaiseEvent RatioChanged(lblCalcRatioVal, m_PanelNo, ratio)
        Call CalcRpm()
    End Sub

    Private Sub CalcRpm()
        Dim rpm As Decimal
        ' Speed is pulses per second times the ratio, times 60, divided by encoder resolution,
        ' times scale. For example, 1000 pps with ratio 4/1, encoder 4000 and scale 1 gives 4000 ×
        ' 60 / 4000 = 60. In the zero-numerator case the ratio is encoder/denominator, so the
        ' encoder cancels out.
        If nud2Denominator.Value = 0 Then
            rpm = 0
        ElseIf nud2Numerator.Value = 0 Then
            rpm = (((nudCalcPpsVal.Value / nud2Denominator.Value) * 60) * ScaleRatio)  ' rpm
        Else
            rpm = ((((nudCalcPpsVal.Value * nud2Numerator.Value) / nud2Denominator.Value) * 60 / EncoderResolution) * ScaleRatio)  ' rpm
        End If
        RaiseEvent RpmChanged(lblCalcRpmVal, m_PanelNo, rpm)
    End Sub
End Class
End Namespace
