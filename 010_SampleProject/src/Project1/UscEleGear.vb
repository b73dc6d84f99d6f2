' A user control for one wizard panel that sets an electronic gear ratio in one of two modes,
' chosen by radio buttons. The constructor pairs each radio button with its input panel, then
' fills the captions from the global wizard string tables matched by panel number. Mode changes,
' input changes and Monitor all recalculate through CalcRatio, which then calls CalcRpm. Results
' go out only through events that carry the target label, so the host writes the text. StopFlg
' holds off recalculation while a mode switch is in progress, and LoadFlg decides whether input
' changes are reported.
Namespace Project1
Public Class UscEleGear
    ''' <summary>
    ''' ウィザードパネル番号
    ''' </summary>
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property
    ''' <summary>
    ''' 選択項目番号
    ''' </summary>
    Public ReadOnly Property SelectNo() As Integer
        Get
            Return m_SelectNo
        End Get
    End Property

    ''' <summary>
    ''' コントロールの有効化
    ''' </summary>
    ''' <param name="panel_no">ウィザードパネル番号</param>
    Public Event SelectChanged(ByVal panel_no As Integer)
    ''' <summary>
    ''' 設定値の変更
    ''' </summary>
    ''' <param name="nud">変更されたコントロール</param>
    ''' <param name="panel_no">ウィザードパネル番号</param>
    Public Event ValueChanged(ByVal nud As NumericUpDown, ByVal panel_no As Integer)
    ''' <summary>
    ''' ラベルに表示する比率の通知
    ''' </summary>
    ''' <param name="lbl">比率ラベル</param>
    ''' <param name="panel_no">ウィザードパネル番号</param>
    ''' <param name="ratio">表示する比率</param>
    Public Event RatioChanged(ByVal lbl As Label, ByVal panel_no As Integer, ByVal ratio As Decimal)
    ''' <summary>
    ''' モード0
    ''' <para>ラベルに表示する計算されたRPMの通知</para>
    ''' <para>モード1以外</para>
    ''' <para>ラベルに表示する計算されたPPSの通知</para>
    ''' </summary>
    ''' <param name="lbl">RPM or PPSラベル</param>
    ''' <param name="panel_no">ウィザードパネル番号</param>
    ''' <param name="rpm">表示するRPM or PPS</param>
    Public Event RpmChanged(ByVal lbl As Label, ByVal panel_no As Integer, ByVal rpm As Decimal)

    ''' <summary>
    ''' 初期化
    ''' </summary>
    Private Sub InitControl()
        rbl = New RadioButton() {RadioButton1, RadioButton2}
        ' pml(i) is the panel enabled when rbl(i) is checked, so both arrays must keep the same
        ' order and length.
        pml = New Panel() {pnlMember1, lblNumerator}
        ' Gives 1, the last index, so the loops cover both radio buttons.
        m_memmax = rbl.Length - 1
    End Sub
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="no">ウィザードパネル番号</param>
    ''' <param name="fOnline">オンライン状態</param>
    ''' <param name="encoder">エンコーダ分解能</param>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean, ByRef encoder As Integer)
        ' この呼び出しは、コンポーネント デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        m_PanelNo = no

        'ラジオボタンをまとめる
        InitControl()

        '選択項目の設定(先に行う)
        If SetDefine() = True Then
            'オンライン状態から
            EncoderResolution = encoder

            ' Input changes are not reported through ValueChanged until the host sets LoadFlg to
            ' True.
            LoadFlg = False
        Else
            ' With no matching strings the step table is hidden, and Monitor then skips
            ' recalculation for this panel.
            tlpStep.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' 選択項目設定
    ''' </summary>
    ''' <returns>設定できた場合True</returns>
    Private Function SetDefine() As Boolean
        Dim s As Boolean
        Dim i As Integer
        Dim idx As Integer = -1

        ' Stays False unless both string tables have an entry for this panel, and any exception
        ' also leaves it False.
        s = False
        Try
            '選択項目の設定(先に行う)
            For i = 0 To GLB_WizardStringCount - 1
                If GLB_WizardString(i).p_no = m_PanelNo Then
                    idx = i
                    Exit For
                End If
            Next i
            If idx >= 0 Then
                For i = 0 To m_memmax
                    rbl(i).Text = GLB_WizardString(idx).sel_name(i)
                    If rbl(i).Text = "" Then
                        ' A blank caption hides the container holding that radio button, which
                        ' removes that mode from the panel.
                        rbl(i).Parent.Visible = False
                    End If
                Next i
                ' After the loop i is m_memmax + 1, which is 2, so sel_name(2) and sel_name(3)
                ' supply the two info captions.
                lblRatioInfo.Text = GLB_WizardString(idx).sel_name(i)
                lblRpmInfo.Text = GLB_WizardString(idx).sel_name(i + 1)

                '説明の設定
                idx = -1
                For i = 0 To GLB_WizardElectricGearRatioStringCount - 1
                    If GLB_WizardElectricGearRatioString(i).p_no = m_PanelNo Then
                        idx = i
                        Exit For
                    End If
                Next i
                If idx >= 0 Then
                    lbl1Name.Text = GLB_WizardElectricGearRatioString(idx).sel_name1
                    lbl2Info.Text = GLB_WizardElectricGearRatioString(idx).sel_info2
                    lblCalcRatio.Text = GLB_WizardElectricGearRatioString(idx).mon_name
                    lblCalcPpsRpm.Text = GLB_WizardElectricGearRatioString(idx).chk_name

                    lbl2NumeratorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2NumeratorUnit_Text")
                    lbl2DenominatorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2DenominatorUnit_Text")

                    lblRatioTitle.Text = rm.GetString("FrmWizard_Check_Text")
                    lblRpmTitle.Text = rm.GetString("FrmWizard_Check_Text")

                    s = True
                End If
            End If
        Catch ex As Exception
        End Try
        Return (s)
    End Function
    Public Sub Monitor(ByRef fOnline As Boolean, ByRef encoder As Integer)
        ' Recalculates only when the panel is shown and the resolution has changed, so repeated
        ' polls with the same value raise no events.
        If tlpStep.Visible AndAlso EncoderResolution <> encoder Then
            EncoderResolution = encoder
            CalcRatio()
        End If
    End Sub

    Private StopFlg As Boolean
    ''' <summary>
    ''' モード選択
    ''' </summary>
    ''' <param name="sender">発生元</param>
    ''' <param name="e">発生元が保持するイベント引数</param>
    Private Sub RadioButton_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged
        Dim rb As RadioButton = TryCast(sender, RadioButton)
        If rb IsNot Nothing AndAlso rb.Checked Then
            ' While this is True, nudValue_ValueChanged skips CalcRatio, so the ratio is computed
            ' once at the end of the switch.
            StopFlg = True
            For i = 0 To m_memmax
                Dim sel As Boolean = rb.Equals(rbl(i))
                UTY_ChangeControlColor(rbl(i), sel)
                If sel Then
                    pml(i).Enabled = True
                    m_SelectNo = i
                Else
                    pml(i).Enabled = False
                    ' Unchecking the other button raises this handler again, but with Checked
                    ' False, so the test above ignores it.
                    rbl(i).Checked = False
                End If
            Next
            ' Raised after m_SelectNo and the enabled panels are updated, so handlers see the new
            ' mode.
            RaiseEvent SelectChanged(m_PanelNo)
            StopFlg = False
            CalcRatio()
        End If
    End Sub
    ''' <summary>
    ''' 設定値の入力完了時
    ''' </summary>
    ''' <param name="sender">発生元</param>
    ''' <param name="e">発生元が保持するイベント引数</param>
    Private Sub nud_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles nud1Value.Leave _
                                                                    , nud2Numerator.Leave _
                                                                    , nud2Denominator.Leave _
                                                                    , nudCalcPpsVal.Leave
        ' sender is read late-bound, so this works for any of the four boxes; an emptied box gets
        ' its current Value back as text.
        If sender.text = "" Then
            sender.text = sender.value
        End If
    End Sub
    ''' <summary>
    ''' 設定値の変更
    ''' </summary>
    ''' <param name="sender">発生元</param>
    ''' <param name="e">発生元が保持するイベント引数</param>
    Private Sub nudValue_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nud1Value.ValueChanged _
                                                                                  , nud2Numerator.ValueChanged _
                                                                                  , nud2Denominator.ValueChanged
        Dim nud As NumericUpDown = TryCast(sender, NumericUpDown)
        If nud IsNot Nothing Then
            '初期ロード時は設定値を保存しない
            If LoadFlg Then
                ' This is raised before the StopFlg check, so it still fires during a mode switch
                ' when LoadFlg is True.
                RaiseEvent ValueChanged(nud, m_PanelNo)
            End If
            If StopFlg Then Return
            CalcRatio()
        End If
    End Sub
    ''' <summary>
    ''' 設定値(RPM or PPS)の変更
    ''' </summary>
    ''' <param name="sender">発生元</param>
    ''' <param name="e">発生元が保持するイベント引数</param>
    Private Sub nudCalcPpsVal_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudCalcPpsVal.ValueChanged
        If TypeOf sender Is NumericUpDown Then
            CalcRpm()
        End If
    End Sub
    ''' <summary>
    ''' A zero divisor gives a ratio of 0 instead of an error. Example: resolution 10000 and mode 1
    ''' value 2500 give 4; in mode 2, numerator 3 over denominator 2 gives 1.5.
    ''' </summary>
    Private Sub CalcRatio()
        Dim ratio As Decimal

        If RadioButton1.Checked Then
            ' ratio = Encoder Resolution / Numerator
            If nud1Value.Value = 0 Then
                ratio = 0
            Else
                ratio = Convert.ToDecimal(EncoderResolution) / nud1Value.Value
            End If
        Else
            ' ratio = Denominator / Numerator
            If nud2Denominator.Value = 0 Then
                ratio = 0
            Else
                If nud2Numerator.Value = 0 Then
                    ' With a zero numerator, mode 2 falls back to the encoder resolution over the
                    ' denominator, for example 10000 / 2500 = 4.
                    ratio = Convert.ToDecimal(EncoderResolution) / nud2Denominator.Value
                Else
                    ratio = nud2Numerator.Value / nud2Denominator.Value
                End If

            End If
        End If
        ' The result label is passed along so the handler knows where to show the ratio.
        RaiseEvent RatioChanged(lblCalcRatioVal, m_PanelNo, ratio)

        CalcRpm()
    End Sub
    ''' <summary>
    ''' Depends on the same inputs as CalcRatio and is also called directly when the PPS input
    ''' changes.
    ''' </summary>
    Private Sub CalcRpm()
        Dim rpm As Decimal

        If RadioButton1.Checked Then
            ' RPM = PPS / numerator *60sec
            If nud1Value.Value = 0 Then
                rpm = 0
            Else
                ' Example: PPS 5000 with value 2500 gives 5000 / 2500 * 60 = 120.
                rpm = nudCalcPpsVal.Value / nud1Value.Value * 60
            End If
        Else
            ' RPM = PPS * Numerator / Denominator * 60 / EncResolution
            If nud2Denominator.Value = 0 Then
                rpm = 0
            ElseIf nud2Numerator.Value = 0 Then
                ' Example: PPS 5000 and denominator 2500 give 120 when the numerator is 0.
                rpm = nudCalcPpsVal.Value / nud2Denominator.Value * 60
            Else
                ' Example: PPS 5000, numerator 4, denominator 1 and resolution 10000 give 5000 * 4
                ' / 1 * 60 / 10000 = 120.
                rpm = nudCalcPpsVal.Value * nud2Numerator.Value / nud2Denominator.Value * 60 / Convert.ToDecimal(EncoderResolution)
            End If
        End If
        RaiseEvent RpmChanged(lblCalcRpmVal, m_PanelNo, rpm)
    End Sub


    ''' <summary>
    ''' Index of the checked radio button; it is 0 until a button is checked.
    ''' </summary>
    Private m_SelectNo As Integer
    Private m_PanelNo As Integer

    ''' <summary>
    ''' Public so the host can turn on ValueChanged reporting once loading is done; the constructor
    ''' sets it False.
    ''' </summary>
    Public LoadFlg As Boolean

    Private m_memmax As Integer
    Private rbl() As RadioButton
    Private pml() As Panel

    ''' <summary>
    ''' Set only when SetDefine succeeds, and updated by Monitor; CalcRatio and CalcRpm read it.
    ''' </summary>
    Private EncoderResolution As Integer  'エンコーダ分解能

End Class
End Namespace
