' Draws, for one panel number, a graph and a live readout of two quantities linked by a conversion
' value taken from GLB_WizardAnalogCommandString. The constructor runs SetDefine, which finds the
' panel's table row, up to two monitor rows and a logical-signal pin, and fills the fixed labels.
' InitValues then sets the maxima and the integer multiples that nud2_3_ValueChanged and SetImage
' read. SetVal1 and SetVal2 hold matching pairs of values for the two quantities and are shared by
' the value handler, CalcCommand and the painter. The check boxes and nud2_3 report to the owner
' through events carrying the panel number, and Monitor refreshes the readout each time it is
' called.
Imports System.Drawing.Drawing2D
Namespace Project1
''' <summary>
''' Each instance is bound to the panel number given at construction; when that number has no table
''' row, the step layout is hidden and both the value handler and Monitor do nothing.
''' </summary>
Public Class UscAnaCom
    Private m_PanelNo As Integer
    ''' <summary>
    ''' The constructor leaves this False; while it is False, nud2_3_ValueChanged still recalculates
    ''' values but neither raises ValueChanged nor repaints the graph.
    ''' </summary>
    Public LoadFlg As Boolean
    Private m_Sel2Flg As Boolean
    Public ReadOnly Property PanelNo() As Integer
        Get
            Return m_PanelNo
        End Get
    End Property
    ''' <summary>
    ''' Chooses which monitor row feeds the second name and info labels and the readout in Monitor.
    ''' The stored flag changes only when a monitor row exists: with no Mon1No the setter returns
    ''' early, and setting True with no second row stores True but still shows the first row.
    ''' </summary>
    Public Property Sel2Flg() As Boolean
        Get
            Return m_Sel2Flg
        End Get
        Set(ByVal Value As Boolean)
            If Not (m_Sel2Flg = Value) Then
                If Value AndAlso Mon2No >= 0 Then
                    '２つ選択し，モニタ２が有効な場合は、モニタ２を表示
                    lblMon2Name.Text = GLB_WizardMonitor(Mon2No).mon_name
                    lblMonInfo.Text = GLB_WizardMonitor(Mon2No).mon_info
                ElseIf Mon1No >= 0 Then
                    lblMon2Name.Text = GLB_WizardMonitor(Mon1No).mon_name
                    lblMonInfo.Text = GLB_WizardMonitor(Mon1No).mon_info
                Else
                    Return
                End If
                m_Sel2Flg = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' chk_no encodes box and state: 0 and 1 for cbxSign off and on, 2 and 3 for cbxReverse off and
    ''' on.
    ''' </summary>
    Public Event CheckedChanged(ByVal panel_no As Integer, ByVal chk_no As Integer)
    Public Event ValueChanged(ByVal nud As NumericUpDown, ByVal panel_no As Integer)
    ''' <summary>
    ''' The inverse labels are shown and hidden together by the check-box handlers; the visibility
    ''' of lblInverse_3 also tells CalcCommand to negate the slope.
    ''' </summary>
    Private ril() As Label
    Private m_memmax As Integer
    ''' <summary>
    ''' These are four-slot arrays used in pairs. Slot 2 holds the base pair (conv_val and the
    ''' entered value), slots 0 and 1 hold that pair scaled by conv_mul1 and conv_mul2, and slot 3
    ''' holds each quantity's maximum.
    ''' </summary>
    Private SetVal1 As Double()
    Private SetVal2 As Double()
    ''' <summary>
    ''' conv_mul1 is the rounded ratio of SetVal1's maximum to conv_val, and conv_mul2 is roughly
    ''' half of it. conv_max is conv_val times SetVal2's maximum and lets SetVal1(3) be recomputed
    ''' when a new value is entered.
    ''' </summary>
    Private conv_mul1 As Integer
    Private conv_mul2 As Integer
    Private conv_max As Integer
    ''' <summary>
    ''' These indexes are found by SetDefine, with -1 meaning not found. Mon1No and Mon2No are the
    ''' first and second monitor rows for this panel, and PinNo is the pin of the matching logical
    ''' signal.
    ''' </summary>
    Private StrNo As Integer
    Private Mon1No As Integer
    Private Mon2No As Integer
    Private PinNo As Integer

    Private Sub InitControl()
        ril = New Label() {lblInverse_1, lblInverse_2, lblInverse_3}
        m_memmax = ril.Length - 1
    End Sub

    ''' <summary>
    ''' The monitor panel starts visible only when the control is online, a first monitor row exists
    ''' and PinNo is positive.
    ''' </summary>
    Public Sub New(ByRef no As Integer, ByRef fOnline As Boolean)
        InitializeComponent()
        m_PanelNo = no
        InitControl()

        If SetDefine() Then
            If fOnline And (Mon1No >= 0) And (PinNo > 0) Then
                pnlMonitor.Visible = True
            Else
                pnlMonitor.Visible = False
            End If
            LoadFlg = False
            ' m_Sel2Flg already defaults to False, so the setter sees no change and leaves the
            ' labels as SetDefine set them.
            Sel2Flg = False
        Else
            ' Hiding tlpStep also disables Monitor and nud2_3_ValueChanged, because both test its
            ' visibility.
            tlpStep.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when every step completes. A missing panel row leaves the Try early and
    ''' any exception is swallowed; both paths keep the initial False result.
    ''' </summary>
    Private Function SetDefine() As Boolean
        Dim i As Integer
        Dim s1, s2 As String
        Dim logic_no As Integer
        'デフォルト設定
        Mon1No = -1
        Mon2No = -1
        logic_no = -1
        StrNo = -1
        SetDefine = False

        Try
            'パネル情報テーブル
            For i = 0 To GLB_WizardAnalogCommandStringCount - 1
                If GLB_WizardAnalogCommandString(i).p_no = m_PanelNo Then
                    StrNo = i
                    Exit For
                End If
            Next i
            ' Without a row, nothing below can index the table.
            If StrNo < 0 Then Exit Try

            'グラフタイトル（横軸）
            lblX_Title.Text = GLB_WizardAnalogCommandString(StrNo).x_title & GLB_WizardAnalogCommandString(StrNo).x_unit
            lblY_Title.Text = GLB_WizardAnalogCommandString(StrNo).y_title & GLB_WizardAnalogCommandString(StrNo).y_unit

            'グラフ内部計算用
            ReDim SetVal1(0 To 3)
            ReDim SetVal2(0 To 3)
            SetVal1(0) = 0
            SetVal1(1) = 0
            SetVal1(2) = GLB_WizardAnalogCommandString(StrNo).conv_val
            SetVal1(3) = 0
            SetVal2(0) = 0
            SetVal2(1) = 0
            SetVal2(2) = 0
            SetVal2(3) = 0
            ' With input_axis 1, SetVal1's quantity is the x quantity; otherwise titles and units
            ' swap, so lbl1 and the unit text always describe SetVal1.
            If GLB_WizardAnalogCommandString(StrNo).input_axis = 1 Then
                SetVal1(3) = GLB_WizardAnalogCommandString(StrNo).x_max
                lbl1.Text = GLB_WizardAnalogCommandString(StrNo).x_title
                lbl2.Text = GLB_WizardAnalogCommandString(StrNo).y_title
                s1 = GLB_WizardAnalogCommandString(StrNo).x_unit & " = "
                s2 = GLB_WizardAnalogCommandString(StrNo).y_unit
            Else
                SetVal2(3) = GLB_WizardAnalogCommandString(StrNo).x_max
                lbl1.Text = GLB_WizardAnalogCommandString(StrNo).y_title
                lbl2.Text = GLB_WizardAnalogCommandString(StrNo).x_title
                s1 = GLB_WizardAnalogCommandString(StrNo).y_unit & " = "
                s2 = GLB_WizardAnalogCommandString(StrNo).x_unit
            End If
            ' The unit text is kept in Tag so that InitValues can later put the scaled values in
            ' front of it.
            lbl1_1.Tag = s1
            lbl1_2.Tag = s1
            lbl1_3.Text = SetVal1(2).ToString & s1
            lblUnit_1.Text = s2
            lblUnit_2.Text = s2
            lblUnit_3.Text = s2

            'パネル２（数値入力）チェックボックス
            cbxSign.Text = Replace(rm.GetString("FrmWizard_UscAnaCom_cbxSign_Text"), "%NAME%", GLB_WizardAnalogCommandString(StrNo).sign)
            cbxReverse.Text = rm.GetString("FrmWizard_UscAnaCom_cbxReverse_Text")

            'パネル１（モニタ）
            lblMon1Name.Text = GLB_WizardAnalogCommandString(StrNo).x_title & GLB_WizardAnalogCommandString(StrNo).x_unit
            lblMonTitle.Text = rm.GetString("FrmWizard_OnlineCheck_Text")

            ' Scanning stops at the second matching row, so any further rows for the panel are
            ' ignored.
            For i = 0 To GLB_WizardMonitorCount - 1
                If GLB_WizardMonitor(i).p_no = m_PanelNo Then
                    'パネルに対するモニタはインデックス 0, 1 の順で設定されていることが前提
                    If Mon1No < 0 Then
                        Mon1No = i
                    Else
                        Mon2No = i
                        Exit For
                    End If
                End If
            Next i
            If Mon1No >= 0 Then
                lblMon2Name.Text = GLB_WizardMonitor(Mon1No).mon_name
                lblMonInfo.Text = GLB_WizardMonitor(Mon1No).mon_info
            End If
            ' A signal matches when either its Speed or its Toruku communication sign equals the
            ' panel's sign; the first match wins.
            For i = 0 To GLB_LogicalSignalCount - 1
                If GLB_LogicalSignal(i).Speed.CommunicationSign = GLB_WizardAnalogCommandString(StrNo).sign Then
                    logic_no = i
                    Exit For
                ElseIf GLB_LogicalSignal(i).Toruku.CommunicationSign = GLB_WizardAnalogCommandString(StrNo).sign Then
                    logic_no = i
                    Exit For
                End If
            Next i
            If logic_no >= 0 Then
                ' The loop exits at the match, so i still equals logic_no here.
                PinNo = GLB_LogicalSignal(i).PinNo
            Else
                PinNo = -1
            End If

            Return True
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sets both maxima, then derives the multiples; assigning the Double quotients to Integer
    ''' rounds them. For example, conv_val 10 and maximum 30 give conv_mul1 3, conv_mul2 (3 + 1) / 2
    ''' = 2, SetVal1(0) 30 and SetVal1(1) 20. StrNo must have been found by SetDefine.
    ''' </summary>
    Public Sub InitValues(ByRef y_max As Integer)
        'X軸、Y軸MAX
        If GLB_WizardAnalogCommandString(StrNo).input_axis = 1 Then
            SetVal1(3) = GLB_WizardAnalogCommandString(StrNo).x_max
            SetVal2(3) = y_max
        Else
            SetVal1(3) = y_max
            SetVal2(3) = GLB_WizardAnalogCommandString(StrNo).x_max
        End If
        conv_mul1 = SetVal1(3) / SetVal1(2)
        conv_mul2 = (SetVal1(3) / SetVal1(2) + 1) / 2
        conv_max = SetVal1(2) * SetVal2(3)
        SetVal1(0) = SetVal1(2) * conv_mul1
        SetVal1(1) = SetVal1(2) * conv_mul2
        lbl1_1.Text = SetVal1(0).ToString + lbl1_1.Tag
        lbl1_2.Text = SetVal1(1).ToString + lbl1_2.Tag
    End Sub

    ''' <summary>
    ''' Runs only when the step layout is shown and both a first monitor row and a pin exist. When
    ''' online, it reads the chosen amplifier entry and shows its scaled value and the command
    ''' derived from it. pnlMonitor's visibility then follows fOnline, with a repaint only when it
    ''' changes.
    ''' </summary>
    Public Sub Monitor(ByRef fOnline As Boolean)
        Dim v As Decimal
        Dim m As Integer
        Dim s As String
        Dim xx As Integer

        If Me.tlpStep.Visible Then
            If Not (Mon1No < 0 Or PinNo < 0) Then
                If fOnline Then
                    If m_Sel2Flg AndAlso Mon2No >= 0 Then
                        m = GLB_WizardMonitor(Mon2No).mon_no
                    Else
                        m = GLB_WizardMonitor(Mon1No).mon_no
                    End If
                    ' The number of decimals follows the scale's text. A scale of 0.01 gives
                    ' "0.01" with the separator at index 1 and length 4, so 4 - 1 - 1 = 2 places;
                    ' a scale without a separator gives 0.
                    v = GLB_Amplifier(m).Value * GLB_Amplifier(m).Scale
                    s = GLB_Amplifier(m).Scale.ToString
                    xx = s.IndexOf(DecimalSeparator)
                    If xx > 0 Then
                        xx = s.Length - xx - 1
                    Else
                        xx = 0
                    End If
                    lblMon1Val.Text = v
                    lblMon2Val.Text = CalcCommand(v, xx)
                End If
                If pnlMonitor.Visible <> fOnline Then
                    pnlMonitor.Visible = fOnline
                    pnlMonitor.Refresh()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Converts the monitored value into the matching value of the other quantity, using the
    ''' entered value SetVal2(2) and conv_val. With conv_val 10, 50 entered and V 4, input_axis 1
    ''' gives 4 * 50 / 10 = 20 and input_axis 0 gives 4 * 10 / 50 = 0.8. The result is rounded half
    ''' away from zero.
    ''' </summary>
    Private Function CalcCommand(ByRef V As Decimal, ByRef DecimalPlace As Integer) As String
        Dim ByteNo As Integer
        Dim BitMask As Integer
        Dim SV As Decimal
        'V = y軸比

        SV = SetVal2(2)
        ' The check-box handlers show lblInverse_3 when reverse is on and sign is off, so this
        ' negation follows the reverse setting.
        If lblInverse_3.Visible Then SV = -SV
        If GLB_WizardAnalogCommandString(StrNo).input_axis = 0 Then
            SV = V * GLB_WizardAnalogCommandString(StrNo).conv_val / SV
        Else
            SV = V * SV / GLB_WizardAnalogCommandString(StrNo).conv_val
        End If

        ' In sign mode the magnitude is kept and the sign comes from the pin's bit; Mod is
        ' evaluated before <<. For example, PinNo 10 gives ByteNo 1 and mask 1 << 1 = 2, tested in
        ' GLB_Amplifier(35). A clear bit keeps the value positive and a set bit negates it.
        If cbxSign.Checked Then
            '符号指定の時、絶対値を取得
            SV = Math.Abs(SV)
            ByteNo = (PinNo - 1) \ 8
            BitMask = 1 << (PinNo - 1) Mod 8
            If 0 = (GLB_Amplifier(34 + ByteNo).Value And BitMask) Then
                CalcCommand = Math.Round(SV, DecimalPlace, MidpointRounding.AwayFromZero).ToString
            Else
                CalcCommand = Math.Round(-SV, DecimalPlace, MidpointRounding.AwayFromZero).ToString
            End If
        Else
            CalcCommand = Math.Round(SV, DecimalPlace, MidpointRounding.AwayFromZero).ToString
        End If

    End Function

    ''' <summary>
    ''' sender is used late-bound, so this works only for controls that expose text and value; only
    ''' nud2_3 is wired here.
    ''' </summary>
    Private Sub nud_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud2_3.Leave
        If sender.text = "" Then
            '直接入力したときに、入力した文字が正常な文字でなければNUDの値に戻す為。
            sender.text = sender.value
        End If
    End Sub

    ''' <summary>
    ''' Rescales SetVal2 from the entered value and keeps SetVal1(3) / SetVal1(2) equal to
    ''' SetVal2(3) / SetVal2(2). With conv_val 10, maximum 100, 50 entered and multiples 3 and 2,
    ''' SetVal2 becomes 150, 100, 50 and SetVal1(3) becomes 1000 / 50 = 20.
    ''' </summary>
    Private Sub nud2_3_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nud2_3.ValueChanged
        If tlpStep.Visible Then
            'パネル２内部計算用
            SetVal2(0) = nud2_3.Value * conv_mul1
            SetVal2(1) = nud2_3.Value * conv_mul2
            SetVal2(2) = nud2_3.Value
            SetVal1(3) = conv_max / nud2_3.Value

            ' The labels use as many decimals as the control allows, for example "F2".
            Dim fmt As String = "F" & nud2_3.DecimalPlaces.ToString
            lbl2_1.Text = SetVal2(0).ToString(fmt)
            lbl2_2.Text = SetVal2(1).ToString(fmt)

            If LoadFlg Then
                Dim nud As NumericUpDown = TryCast(sender, NumericUpDown)
                If Not nud Is Nothing Then
                    If nud.Enabled Then
                        RaiseEvent ValueChanged(nud, m_PanelNo)
                    End If
                End If
                Me.picGraph.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sign mode excludes reverse. Checking it disables cbxReverse and hides the inverse labels;
    ''' unchecking re-enables cbxReverse and restores the labels to its state. The owner receives 1
    ''' or 0 and the graph repaints.
    ''' </summary>
    Private Sub cbxSign_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxSign.CheckedChanged
        Dim chk As CheckBox = TryCast(sender, CheckBox)
        If Not chk Is Nothing Then
            Dim v As Integer
            Dim i As Integer
            Dim f As Boolean
            If chk.Checked Then
                v = 1
                f = False
                cbxReverse.Enabled = False
            Else
                v = 0
                cbxReverse.Enabled = True
                f = cbxReverse.Checked
            End If
            For i = 0 To m_memmax
                ril(i).Visible = f
            Next
            RaiseEvent CheckedChanged(m_PanelNo, v)
            picGraph.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Shows the inverse labels while checked and reports 3 or 2 to the owner.
    ''' </summary>
    Private Sub cbxReverse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxReverse.CheckedChanged
        Dim chk As CheckBox = TryCast(sender, CheckBox)
        If Not chk Is Nothing Then
            Dim v As Integer
            Dim i As Integer
            Dim f As Boolean
            If chk.Checked Then
                v = 3
                f = True
            Else
                v = 2
                f = False
            End If
            For i = 0 To m_memmax
                ril(i).Visible = f
            Next
            RaiseEvent CheckedChanged(m_PanelNo, v)
            picGraph.Refresh()
        End If
    End Sub

    Private Sub picGraph_Paint(sender As Object, e As PaintEventArgs) Handles picGraph.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        SetImage(g)
    End Sub

    ''' <summary>
    ''' Draws the axes, up to three dashed squares and the plotted line. The squares sit at 1, comb2
    ''' and comb1 grid units from the origin and are labelled with slots 2, 1 and 0. pc1 holds the
    ''' horizontal quantity and pc2 the vertical one. dash_plot1 records which square's corners end
    ''' the solid line (3 inner, 2 middle, 1 outer, 0 none).
    ''' </summary>
    Private Sub SetImage(ByRef g As Graphics)
        Dim pc1() As Double
        Dim pc2() As Double
        Dim comb1 As Double = conv_mul1
        Dim comb2 As Double = conv_mul2
        Dim dash_plot1 As Integer = 0

        Dim grf_str As String
        Dim m As Integer
        Dim x_grd As Integer
        Dim y_grd As Integer
        Dim x_start As Integer
        Dim x_end As Integer
        Dim y_start As Integer
        Dim y_end As Integer
        Dim x_plot1 As Integer
        Dim x_plot2 As Integer
        Dim y_plot1 As Integer
        Dim y_plot2 As Integer
        Dim p() As PointF
        Dim c() As PointF
        Dim rect As RectangleF
        Dim bl As New Pen(System.Drawing.Color.Black)
        Dim bk As New SolidBrush(System.Drawing.Color.Black)
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Far
        sf.LineAlignment = StringAlignment.Near
        sf.Trimming = StringTrimming.None
        sf.FormatFlags = StringFormatFlags.FitBlackBox Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip

        ' Layout is recomputed from the client size on every paint, with a 3-pixel margin on each
        ' side and the origin at the centre.
        Dim cw As Integer = picGraph.ClientSize.Width - 6
        Dim ch As Integer = picGraph.ClientSize.Height - 6
        Dim x_ax As Integer = cw \ 2
        Dim y_ax As Integer = ch \ 2
        Try
            If GLB_WizardAnalogCommandString(StrNo).input_axis = 1 Then
                ' SetVal1(3), produced by division in nud2_3_ValueChanged, is rounded to one
                ' decimal through its "0.#" text before being stored back as a Double.
                pc1 = SetVal1.Clone
                pc2 = SetVal2.Clone
                pc1(3) = pc1(3).ToString("0.#")
            Else
                pc1 = SetVal2.Clone
                pc2 = SetVal1.Clone
                pc2(3) = pc2(3).ToString("0.#")
            End If

            'コマンド軸を描く
            p = New PointF() {New Point(3, y_ax), New Point(cw, y_ax)}
            c = New PointF() {New Point(cw, y_ax), New Point(cw - 10, y_ax + 5), New Point(cw - 10, y_ax - 5)}
            g.DrawLines(bl, p)
            g.FillPolygon(bk, c)

            p = New PointF() {New Point(x_ax, 3), New Point(x_ax, ch)}
            c = New PointF() {New Point(x_ax, 3), New Point(x_ax - 5, 13), New Point(x_ax + 5, 13)}
            g.DrawLines(bl, p)
            g.FillPolygon(bk, c)

            ' The x title sits above the horizontal axis at its right end and the y title sits
            ' left of the vertical axis; both are clamped at 0.
            x_end = cw - lblX_Title.Width - 5
            If x_end < 0 Then x_end = 0
            y_end = y_ax - lblX_Title.Height - 5
            If y_end < 0 Then y_end = 0
            lblX_Title.Left = x_end
            lblX_Title.Top = y_end

            x_end = x_ax - lblY_Title.Width - 10
            If x_end < 0 Then x_end = 0
            lblY_Title.Left = x_end

            g.DrawString("0", Me.Font, Brushes.Black, x_ax + 2, y_ax + 3)

            'パネル値の最大値の軸を描く
            bl.DashStyle = DashStyle.Dash
            'パネル１最大値
            If pc2(1) >= pc2(3) Then
                pc1(0) = pc1(1)
                pc2(0) = pc2(1)
                pc1(1) = pc1(3)
                pc2(1) = pc2(3)
                comb1 = conv_mul2
                comb2 = pc2(3) / pc2(2)
                If pc2(2) >= pc2(3) Then
                    dash_plot1 = 3
                Else
                    dash_plot1 = 2
                End If
            ElseIf pc2(0) >= pc2(3) Then
                pc1(0) = pc1(3)
                pc2(0) = pc2(3)
                comb1 = pc2(3) / pc2(2)
                dash_plot1 = 1
            End If
            ' These minimums keep the squares at least one grid apart.
            If comb2 < 2 Then comb2 = 2
            If comb1 < (comb2 + 1) Then comb1 = comb2 + 1

            'グリッド、最大値は最大－1/2グリッドの幅になるよう調整
            '４ブロック（１ブロックは4分割）
            m = CInt(Math.Floor((comb1 + 1) * 2))
            x_grd = (cw - 20) \ m
            y_grd = (ch - 20) \ m

            'コマンド値（データは両方同じ）
            'プロット
            x_start = x_ax - x_grd
            x_end = x_ax + x_grd
            y_start = y_ax - y_grd
            y_end = y_ax + y_grd
            p = New PointF() {New Point(x_start, y_start), New Point(x_end, y_start), New Point(x_end, y_end), New Point(x_start, y_end), New Point(x_start, y_start)}
            g.DrawLines(bl, p)

            'テキスト描画
            g.DrawString(pc1(2).ToString, Me.Font, Brushes.Black, x_end + 2, y_ax + 3)
            g.DrawString(pc2(2).ToString, Me.Font, Brushes.Black, x_ax + 2, y_start - 15)
            g.DrawString("-" & pc2(2).ToString, Me.Font, Brushes.Black, x_ax + 2, y_end + 3)
            grf_str = "-" & pc1(2).ToString

            rect = New RectangleF(x_start, y_ax + 3, x_grd, 24)
            If dash_plot1 = 3 Then
                x_plot1 = x_start
                x_plot2 = x_end
                y_plot1 = y_start
                y_plot2 = y_end
            End If

            'パネル値（データは同じもしくは片方同じ場合有り）
            x_end = CInt(Math.Floor(x_grd * comb2))
            y_end = CInt(Math.Floor(y_grd * comb2))
            x_start = x_ax - x_end
            x_end = x_ax + x_end
            y_start = y_ax - y_end
            y_end = y_ax + y_end

            ' A square is drawn only when its pair differs from the previous square's; otherwise
            ' grf_str and rect carry over unchanged.
            If pc1(1) <> pc1(2) Or pc2(1) <> pc2(2) Then
                rect.Width = rect.X - x_start
                rect.X = x_start
                g.DrawString(grf_str, Me.Font, Brushes.Black, rect, sf)
                'プロット
                p = New PointF() {New Point(x_start, y_start), New Point(x_end, y_start), New Point(x_end, y_end), New Point(x_start, y_end), New Point(x_start, y_start)}
                g.DrawLines(bl, p)
                'テキスト描画
                g.DrawString(pc1(1).ToString, Me.Font, Brushes.Black, x_end + 2, y_ax + 3)
                g.DrawString(pc2(1).ToString, Me.Font, Brushes.Black, x_ax + 2, y_start - 15)
                g.DrawString("-" & pc2(1).ToString, Me.Font, Brushes.Black, x_ax + 2, y_end + 3)
                grf_str = "-" & pc1(1).ToString
                If dash_plot1 = 2 Then
                    x_plot1 = x_start
                    x_plot2 = x_end
                    y_plot1 = y_start
                    y_plot2 = y_end
                End If
            Else
                'dataは同じ為、描画をしない場合
            End If

            ' The outer square's extents stay in these variables after this block and become the
            ' base for the line's ends.
            x_end = CInt(Math.Floor(x_grd * comb1))
            y_end = CInt(Math.Floor(y_grd * comb1))
            x_start = x_ax - x_end
            x_end = x_ax + x_end
            y_start = y_ax - y_end
            y_end = y_ax + y_end
            If pc1(0) <> pc1(1) Or pc2(0) <> pc2(1) Then
                rect.Width = rect.X - x_start
                rect.X = x_start
                g.DrawString(grf_str, Me.Font, Brushes.Black, rect, sf)
                'プロット
                p = New PointF() {New Point(x_start, y_start), New Point(x_end, y_start), New Point(x_end, y_end), New Point(x_start, y_end), New Point(x_start, y_start)}
                g.DrawLines(bl, p)
                'テキスト描画
                g.DrawString(pc1(0).ToString, Me.Font, Brushes.Black, x_end + 2, y_ax + 3)
                g.DrawString(pc2(0).ToString, Me.Font, Brushes.Black, x_ax + 2, y_start - 15)
                g.DrawString("-" & pc2(0).ToString, Me.Font, Brushes.Black, x_ax + 2, y_end + 3)
                grf_str = "-" & pc1(0).ToString
                If dash_plot1 = 1 Then
                    x_plot1 = x_start
                    x_plot2 = x_end
                    y_plot1 = y_start
                    y_plot2 = y_end
                End If
            Else
                'dataは同じ為、描画をしない
            End If
            rect.Width = rect.X - 2
            rect.X = 2
            g.DrawString(grf_str, Me.Font, Brushes.Black, rect, sf)

            'パネル値のプロット
            bl.DashStyle = DashStyle.Solid
            bl.Width = 2
            bl.Alignment = PenAlignment.Center
            x_start = x_start - x_grd
            x_end = x_end + x_grd
            y_start = y_start - y_grd
            y_end = y_end + y_grd
            ' Sign mode draws a V through the origin rising to both top corners. When the line is
            ' clipped, it is solid up to the recorded square's corners and dotted beyond them.
            If cbxSign.Checked Then
                '片側グラフ
                If dash_plot1 = 0 Then
                    p = New PointF() {New Point(x_start, y_start), New Point(x_ax, y_ax), New Point(x_end, y_start)}
                    g.DrawLines(bl, p)
                Else
                    p = New PointF() {New Point(x_plot1, y_plot1), _
                                      New Point(x_ax, y_ax), _
                                      New Point(x_plot2, y_plot1)}
                    g.DrawLines(bl, p)
                    bl.DashStyle = DashStyle.Dot
                    p = New PointF() {New Point(x_plot1, y_plot1), New Point(x_start, y_start)}
                    g.DrawLines(bl, p)
                    p = New PointF() {New Point(x_plot2, y_plot1), New Point(x_end, y_start)}
                    g.DrawLines(bl, p)
                End If
            ElseIf cbxReverse.Checked Then
                '方向を反転
                If dash_plot1 = 0 Then
                    ' Reverse mode draws the falling diagonal from top-left to bottom-right,
                    ' clipped in the same way.
                    p = New PointF() {New Point(x_start, y_start), New Point(x_end, y_end)}
                    g.DrawLines(bl, p)
                Else
                    p = New PointF() {New Point(x_plot1, y_plot1), _
                                      New Point(x_plot2, y_plot2)}
                    g.DrawLines(bl, p)
                    bl.DashStyle = DashStyle.Dot
                    p = New PointF() {New Point(x_plot1, y_plot1), New Point(x_start, y_start)}
                    g.DrawLines(bl, p)
                    p = New PointF() {New Point(x_plot2, y_plot2), New Point(x_end, y_end)}
                    g.DrawLines(bl, p)
                End If
            Else
                ' 通常は原点交点
                If dash_plot1 = 0 Then
                    ' Otherwise the rising diagonal runs from bottom-left to top-right.
                    p = New PointF() {New Point(x_end, y_start), New Point(x_start, y_end)}
                    g.DrawLines(bl, p)
                Else
                    p = New PointF() {New Point(x_plot2, y_plot1), _
                                      New Point(x_plot1, y_plot2)}
                    g.DrawLines(bl, p)
                    bl.DashStyle = DashStyle.Dot
                    p = New PointF() {New Point(x_plot2, y_plot1), New Point(x_end, y_start)}
                    g.DrawLines(bl, p)
                    p = New PointF() {New Point(x_plot1, y_plot2), New Point(x_start, y_end)}
                    g.DrawLines(bl, p)
                End If
            End If
        Catch ex As Exception
            '無変換モードではpc1が無い等で例外
            g.Clear(System.Drawing.Color.White)
        End Try

        ' The pen, brush and format are disposed after the Try, so this also happens when the
        ' catch cleared the area.
        bl.Dispose()
        bk.Dispose()
        sf.Dispose()
    End Sub

    ''' <summary>
    ''' All size-dependent positions are computed in SetImage, so a resize only needs a repaint.
    ''' </summary>
    Private Sub picGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles picGraph.Resize
        picGraph.Refresh()
    End Sub
End Class
End Namespace
