' Provides a wizard page that offers two ways to define a scaling ratio, computes the ratio from
' its number boxes and the encoder resolution, and shows up to two live amplifier values. The
' constructor builds the button and panel arrays, then fills captions from the global wizard
' tables whose entries match this panel number. The page is usable only if that succeeds. The
' owner then calls Monitor repeatedly; it recomputes the ratio when the resolution changes and
' refreshes the monitor labels. Each recalculation is reported through LabelChanged, and each
' selection through SelectChanged.
Namespace Project1
Public Class UscScaDivRat

#Region "イベント定義"

    Public Event SelectChanged(panel_no As Integer)
    Public Event ValueChanged(nud As NumericUpDown, panel_no As Integer)
    ''' <summary>
    ''' The code here never writes lblCalcRatioVal itself; it passes the label, the panel number and
    ''' the new ratio to the handler of this event.
    ''' </summary>
    Public Event LabelChanged(obj As Label, panel_no As Integer, val As Decimal)

#End Region

#Region "フィールド定義"

    '### APPLICATION BASE ###

    '### MEMBER EXCLUSIVE ###
    Private StopFlg As Boolean
    ''' <summary>
    ''' Last result of CalcRatio; it is 0 whenever the divisor it would use is zero.
    ''' </summary>
    Private m_Ratio As Decimal

#End Region

#Region "プロパティー定義"

    '### APPLICATION BASE ###
    Private m_PanelNo As Integer
    Public ReadOnly Property PanelNo As Integer
        Get
            Return m_PanelNo
        End Get
    End Property

    Private m_SelectNo As Integer
    ''' <summary>
    ''' Index into rbl of the checked button, set by RadioButton_CheckedChanged; it is 0 until a
    ''' button is checked.
    ''' </summary>
    Public ReadOnly Property SelectNo As Integer
        Get
            Return m_SelectNo
        End Get
    End Property
    '### MEMBER EXCLUSIVE ###
    Public ReadOnly Property ScaleRatio As Decimal
        Get
            Return m_Ratio
        End Get
    End Property

#End Region

    Private Sub InitControl()

        ' rbl and pml are parallel: checking rbl(i) enables pml(i). m_memmax is their last index,
        ' which is 1 here.
        rbl = {RadioButton1, RadioButton2}
        pml = {pnlMember1, pnlMember2}

        m_memmax = rbl.Length - 1

    End Sub

    ''' <summary>
    ''' The ByRef arguments are only read, never assigned.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean, ByRef encoder As Integer)
        InitializeComponent()

        m_PanelNo = no
        '### 初期設定 ###
        InitControl()

        '### 定義設定 ###
        m_DefineOK = SetDefine()
        If Not m_DefineOK Then
            ' When the definitions are missing the page shows nothing, and Monitor does nothing
            ' because it checks m_DefineOK.
            tlpStep.Visible = False
            Exit Sub
        Else
            ' The resolution is stored only on success, and CalcRatio divides by values derived
            ' from it.
            EncoderResolution = encoder

            ' Monitor returns before touching Panel4 when Mon1No is negative, so a page without a
            ' first monitor keeps Panel4 hidden.
            If fOnline And Mon1No >= 0 Then
                Panel4.Visible = True
            Else
                Panel4.Visible = False
            End If

            ' ValueChanged is not raised until the owner sets the public LoadFlg to True.
            LoadFlg = False
        End If

    End Sub

    ''' <summary>
    ''' Returns True only when both a wizard string entry and a gear-ratio entry match m_PanelNo.
    ''' The empty Catch turns any exception into False.
    ''' </summary>
    Private Function SetDefine() As Boolean
        SetDefine = False

        Dim i As Integer
        Dim wiz_no As Integer = -1
        Dim mon1_Idx As Integer = -1
        Dim mon2_Idx As Integer = -1

        Try

            ''#####################################################################################################################################
            '' Wizard0
            For i = 0 To Glb0.GLB_WizardStringCount - 1

                ' The first matching entry wins.
                If Glb0.GLB_WizardString(i).p_no = m_PanelNo Then
                    wiz_no = i
                    Exit For
                End If

            Next i

            '## 見つからなければRETURN ##
            If wiz_no < 0 Then Exit Function

            '################ モーターを選択してください。
            For i = 0 To m_memmax

                rbl(i).Text = Glb0.GLB_WizardString(wiz_no).sel_name(i)
                ' An empty name hides the button's container, so that option cannot be chosen.
                If rbl(i).Text = "" Then
                    rbl(i).Parent.Visible = False
                End If

            Next i

            ' After the loop, i equals m_memmax + 1 (2 with two buttons), so the entry after the
            ' last button name supplies this text.
            lblRatioInfo.Text = Glb0.GLB_WizardString(wiz_no).sel_name(i)

            ' Takes the first two matching monitor entries; any later ones are ignored.
            For i = 0 To Glb0.GLB_WizardMonitorCount - 1

                If Glb0.GLB_WizardMonitor(i).p_no = m_PanelNo Then

                    If mon1_Idx < 0 Then
                        mon1_Idx = i
                    Else
                        mon2_Idx = i
                        Exit For
                    End If

                End If

            Next i

            '### Monitor1
            If mon1_Idx >= 0 Then
                Mon1No = Glb0.GLB_WizardMonitor(mon1_Idx).mon_no

                lblMonInfo.Text = Glb0.GLB_WizardMonitor(mon1_Idx).mon_info
                lblMon1Name.Text = Glb0.GLB_WizardMonitor(mon1_Idx).mon_name


            Else
                Mon1No = -1

            End If
            ' Tag holds the offset subtracted by Monitor; 0 shows the raw amplifier value.
            lblMon1Val.Tag = 0

            If mon2_Idx >= 0 Then
                Mon2No = Glb0.GLB_WizardMonitor(mon2_Idx).mon_no


                lblMon2Name.Text = Glb0.GLB_WizardMonitor(mon2_Idx).mon_name
            Else
                Mon2No = -1

                ' Monitor skips the second value when Mon2No is negative, so its labels are hidden
                ' instead.
                lblMon2Name.Visible = False
                lblMon2Val.Visible = False
            End If
            lblMon2Val.Tag = 0
            ''#####################################################################################################################################

            ''#####################################################################################################################################
            '' 電子ギア比設定たち
            wiz_no = -1
            For i = 0 To Glb0.GLB_WizardElectricGearRatioStringCount - 1
                If Glb0.GLB_WizardElectricGearRatioString(i).p_no = m_PanelNo Then
                    wiz_no = i
                    Exit For
                End If
            Next i

            '## 見つからなければRETURN ##
            If wiz_no < 0 Then Exit Function

            '### 1)選択
            lbl1Name.Text = Glb0.GLB_WizardElectricGearRatioString(wiz_no).sel_name1

            '### 2)設定
            lbl2Info.Text = Glb0.GLB_WizardElectricGearRatioString(wiz_no).sel_info2

            '### 3)チェック
            lblCalcRatio.Text = Glb0.GLB_WizardElectricGearRatioString(wiz_no).mon_name

            '###################################

            lbl2NumeratorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2NumeratorUnit_Text")
            lbl2DenominatorUnit.Text = rm.GetString("FrmWizard_UscEleGear_lbl2DenominatorUnit_Text")

            lblRatioTitle.Text = rm.GetString("FrmWizard_Check_Text")
            lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text")
            chkReset.Text = rm.GetString("FrmWizard_UscScaDivRat_chkReset_Text")


            SetDefine = True
        Catch ex As Exception

        End Try
    End Function

#Region "PUBLIC OPERATION"

    ''' <summary>
    ''' Does nothing until SetDefine has succeeded.
    ''' </summary>
    Public Sub Monitor(ByRef fOnline As Boolean, ByRef encoder As Integer)
        If m_DefineOK Then
            ' The resolution feeds the mode-1 ratio and the zero-numerator mode-2 ratio, so a
            ' change must recompute.
            If EncoderResolution <> encoder Then
                EncoderResolution = encoder
                Call CalcRatio()
            End If

            If Mon1No < 0 Then Exit Sub
            If fOnline Then
                ' Shows the amplifier value minus the reset offset: with Tag 1500 and a value of
                ' 1620, the label reads 120.
                lblMon1Val.Text = Glb0.GLB_Amplifier(Mon1No).Value - lblMon1Val.Tag
                If Mon2No >= 0 Then lblMon2Val.Text = Glb0.GLB_Amplifier(Mon2No).Value - lblMon2Val.Tag
            End If

            ' Assigns and refreshes only on a change, not on every call.
            If Panel4.Visible <> fOnline Then
                Panel4.Visible = fOnline
                Me.Panel4.Refresh()
            End If
        End If
    End Sub

#End Region

#Region "DoubleBuffered対応"

    '## 共通
    Private rbl As RadioButton()
    Private pml As Panel()
    Private m_memmax As Integer

#End Region

#Region "イベント処理"

    Private Sub RadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged

        Dim rb As RadioButton = TryCast(sender, RadioButton)

        If rb Is Nothing Then Exit Sub
        ' Unchecked events return here, including those raised by the loop below when it clears
        ' the other button.
        If rb.Checked = False Then Exit Sub

        StopFlg = True

        For i As Integer = 0 To m_memmax

            Dim fSW As Boolean = rb.Equals(rbl(i))

            UTY_ChangeControlColor(rbl(i), fSW)

            If fSW Then
                pml(i).Enabled = True
                m_SelectNo = i
            Else
                pml(i).Enabled = False
                ' Keeps exactly one button checked and enables only its panel.
                rbl(i).Checked = False
            End If
        Next

        RaiseEvent SelectChanged(m_PanelNo)

        StopFlg = False
        Call CalcRatio()
    End Sub

#End Region

#Region "NudValue処理"

    Private Sub nud_Leave(sender As Object, e As EventArgs) Handles nud1Value.Leave, nud2Numerator.Leave, nud2Denominator.Leave

        ' A NumericUpDown can be left with blank text; the current Value is written back so the
        ' box is not left empty.
        If sender.text = "" Then
            sender.text = sender.value
        End If

    End Sub

    Private Sub nud_ValueChanged(sender As Object, e As EventArgs) Handles nud1Value.ValueChanged, nud2Numerator.ValueChanged, nud2Denominator.ValueChanged
        Dim nud As NumericUpDown = TryCast(sender, NumericUpDown)
        If nud Is Nothing Then Exit Sub

        If LoadFlg Then
            RaiseEvent ValueChanged(nud, m_PanelNo)
        End If

        If StopFlg = False Then
            Call CalcRatio()
        End If
    End Sub

    ''' <summary>
    ''' Mode 1 divides the resolution by nud1Value: 131072 / 1000 gives 131.072. Mode 2 uses
    ''' numerator / denominator, so 3 / 4 gives 0.75. When the numerator is 0, it uses resolution /
    ''' denominator, so 131072 / 4 gives 32768. A zero divisor gives 0. Any state other than
    ''' RadioButton1 checked takes the mode-2 branch.
    ''' </summary>
    Private Sub CalcRatio()

        If RadioButton1.Checked Then
            If nud1Value.Value = 0 Then
                m_Ratio = 0
            Else
                m_Ratio = Convert.ToDecimal(EncoderResolution) / nud1Value.Value
            End If
        Else
            If nud2Denominator.Value = 0 Then
                m_Ratio = 0
            ElseIf nud2Numerator.Value = 0 Then
                m_Ratio = Convert.ToDecimal(EncoderResolution) / nud2Denominator.Value
            Else
                m_Ratio = nud2Numerator.Value / nud2Denominator.Value
            End If
        End If

        RaiseEvent LabelChanged(lblCalcRatioVal, m_PanelNo, m_Ratio)
    End Sub

    Private Sub chkReset_CheckedChanged(sender As Object, e As EventArgs) Handles chkReset.CheckedChanged
        Dim chk As CheckBox = TryCast(sender, CheckBox)
        If chk Is Nothing Then Exit Sub

        If chk.Checked Then
            chkReset.BackColor = SystemColors.GradientActiveCaption

            ' The displayed value becomes the offset and the label restarts at 0. If it showed
            ' 1500, a later amplifier value of 1620 displays as 120.
            lblMon1Val.Tag = CInt(lblMon1Val.Text)
            lblMon1Val.Text = 0

            lblMon2Val.Tag = CInt(lblMon2Val.Text)
            lblMon2Val.Text = 0
        Else
            chkReset.BackColor = SystemColors.Control

            ' Adds the offset back, so 120 becomes 1620 again, then clears it.
            lblMon1Val.Text = (CInt(lblMon1Val.Text) + lblMon1Val.Tag).ToString
            lblMon1Val.Tag = 0

            lblMon2Val.Text = (CInt(lblMon2Val.Text) + lblMon2Val.Tag).ToString
            lblMon2Val.Tag = 0
        End If

    End Sub

#End Region

#Region "ONLINE Monitor"

    ''' <summary>
    ''' EncoderResolution, Mon1No and Mon2No are set during construction. A negative monitor number
    ''' means that monitor is not defined.
    ''' </summary>
    Private EncoderResolution As Integer
    Private Mon1No As Integer
    Private Mon2No As Integer
    Private m_DefineOK As Boolean           'True:文字列設定成功

    Public LoadFlg As Boolean

#End Region
End Class
End Namespace
