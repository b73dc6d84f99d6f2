' Sets up the measurement controls and a two-row bar graph for realtime auto-tuning, and reads the
' chosen measurement settings back into a parameter record. InitMeasure fills the mode list and
' sets count and time limits from the global min/max table, and Init_m_autotune_data sizes the
' result buffer from the chosen count. GetMeasure copies the controls into an AutoTuningParam.
' InitBar builds one lower and one upper panel per gain-table entry, keeps their geometry in
' PnlShitaBar/PnlUeBar, and copies it onto panels found by name. DispBar needs InitBar to have run
' first, because it recolors those same panels against the current rigidity value.
Namespace Project1
Partial Friend Class FrmGadj
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Equals the length of the "_PnlShitaBar_" name prefix, so it is used both to compare that
    ''' prefix and to check that an index follows it.
    ''' </summary>
    Private Const m_BaseDateCount As Integer = 13

    Private Sub InitMeasure()
        Dim i As Short
        ' The array is sized to the upper bound of the mode table, so it has one slot per mode
        ' when the table starts at 0.
        Dim Item(UBound(GLB_RealtimeAutoTuningMeasureMode)) As String

        For i = LBound(GLB_RealtimeAutoTuningMeasureMode) To UBound(GLB_RealtimeAutoTuningMeasureMode)
            Item(i) = GLB_RealtimeAutoTuningMeasureMode(i).Name
        Next i
        ' LoadCmb stops at the first empty name, so modes after an empty name never reach the
        ' list.
        LoadCmb(cobMeasure, Item)

        ' A stored default outside the item range falls back to the first entry instead of raising
        ' an out-of-range error.
        If (m_Default_Value.SelectMeasure >= LBound(Item)) And (m_Default_Value.SelectMeasure <= UBound(Item)) Then
            cobMeasure.SelectedIndex = m_Default_Value.SelectMeasure
        Else
            cobMeasure.SelectedIndex = 0
        End If

        With txtMeasureCount
            ' 0..255 are the limits used only when the global min/max table has no "MeasureCount"
            ' entry; the first matching entry overrides both.
            .Minimum = 0
            .Maximum = 255
            For i = LBound(GLB_ParaAutoGainMinMax) To UBound(GLB_ParaAutoGainMinMax)
                If GLB_ParaAutoGainMinMax(i).Item = "MeasureCount" Then
                    .Minimum = GLB_ParaAutoGainMinMax(i).Minimum
                    .Maximum = GLB_ParaAutoGainMinMax(i).Maximum
                    Exit For
                End If
            Next i

            ' A default outside the final limits is replaced by the minimum, so the control never
            ' starts out of range.
            If (m_Default_Value.MeasureCount >= Convert.ToInt32(.Minimum)) And (m_Default_Value.MeasureCount <= Convert.ToInt32(.Maximum)) Then
                .Value = m_Default_Value.MeasureCount
            Else
                .Value = .Minimum
            End If
        End With

        With txtMeasureTime
            ' The same pattern as the count: 0..10000 applies unless a "MeasureTime" entry
            ' overrides it.
            .Minimum = 0
            .Maximum = 10000
            For i = LBound(GLB_ParaAutoGainMinMax) To UBound(GLB_ParaAutoGainMinMax)
                If GLB_ParaAutoGainMinMax(i).Item = "MeasureTime" Then
                    .Minimum = GLB_ParaAutoGainMinMax(i).Minimum
                    .Maximum = GLB_ParaAutoGainMinMax(i).Maximum
                    Exit For
                End If
            Next i

            If (m_Default_Value.MeasureTime >= Convert.ToInt32(.Minimum)) And (m_Default_Value.MeasureTime <= Convert.ToInt32(.Maximum)) Then
                .Value = m_Default_Value.MeasureTime
            Else
                .Value = .Minimum
            End If
        End With
    End Sub

    Private Sub Init_m_autotune_data()

        ' Rows run from 0 to the measure count inclusive, so a count of 3 gives 4 rows; a count of
        ' 0 still allocates one row. Both indexes clear every cell and reset the display and
        ' receive positions.
        If txtMeasureCount.Value > 0 Then
            ReDim m_autotune_data(Convert.ToInt32(txtMeasureCount.Value), GLB_RealtimeAutoTuningCommandFormatCount)
            For n As Short = 0 To txtMeasureCount.Value
                For i As Short = 0 To GLB_RealtimeAutoTuningCommandFormatCount
                    m_autotune_data(n, i) = 0
                Next i
            Next n
        Else
            ReDim m_autotune_data(0, GLB_RealtimeAutoTuningCommandFormatCount)
            For i As Short = 0 To GLB_RealtimeAutoTuningCommandFormatCount
                m_autotune_data(0, i) = 0
            Next i
        End If

        m_autotune_data_Disp = 0
        m_autotune_data_Recv = 0
    End Sub


    Private Sub GetMeasure(ByRef AutoParam As AutoTuningParam)

        ' The selected mode is sent only when GetCmdMeasureStatus reports 0 for the measure
        ' button; any other status sends mode 0.
        If (GetCmdMeasureStatus(Me.CmdMeasure) = 0) Then
            AutoParam.MeasureMode = GLB_RealtimeAutoTuningMeasureMode(Me.cobMeasure.SelectedIndex).Mode
        Else
            AutoParam.MeasureMode = 0   '確認用
        End If

        ' The Tag acts as a one-shot flag: when set, it forces mode 0 for this call and is
        ' cleared, so the next call uses the normal rule again.
        If (Me.Timer1.Tag = True) Then
            AutoParam.MeasureMode = 0
            Me.Timer1.Tag = False
        End If

        AutoParam.MeasureCount = txtMeasureCount.Value
        AutoParam.MeasureTime = txtMeasureTime.Value

        ' The checkbox maps to 1 or 0 because the parameter stores a number, not a Boolean.
        If ChkAuto.Checked Then AutoParam.AutoDetection = 1 Else AutoParam.AutoDetection = 0

        'Ｇ設ではkpps->Hzの変換はないから
        AutoParam.AutoDetectionLevel = (ChkAutoLevel.Value * 10)
    End Sub

    '------------------------------------------
    '  Bar作成
    '   ・外枠パネルの上に、下のBarと上のBarを剛性設定の数だけ並べる。
    '------------------------------------------
    Private Sub InitBar()
        Dim i As Short
        Dim dRate_Pnl As Double
        Dim nLeft_step_Unit As Integer
        Dim n As Integer
        Dim dImi_Setei1, dImi_Setei2 As Integer
        Dim sUnit As String

        ' 手動モード
        If _cobParam_0.SelectedIndex >= 1 And _cobParam_0.SelectedIndex <= 4 Then
            ChkAuto.Checked = m_Default_Value.Auto
        Else
            ChkAuto.Enabled = False
        End If

        ' チェックボタンの設定値
        If GLB_OscillationDetectionLevel <> 0 Then
            ChkAutoLevel.Value = GLB_OscillationDetectionLevel
        End If

        ' フレーム（コントロールの配列）にBarに設定した枚数分コントロール追加する。

        ' Bar枚数
        Dim monster_kazu As Short
        monster_kazu = UBound(GLB_RealtimeAutoTuningGainTable) + 1

        '1本あたりの横幅
        Dim pixel_per_Monster As Integer
        ' Integer division fits the bars into about 384 pixels. For example, 10 gain entries give
        ' 38 pixels each, and the container becomes 381 wide.
        pixel_per_Monster = 384 \ monster_kazu

        ' モンスターバーコンテナの大きさ設定
        _PnlWaku_1.Width = monster_kazu * pixel_per_Monster + 1
        _PnlWaku_1.Height = 142
        _PnlWaku_1.BackColor = Color.White

        ' モンスターバー外枠(外枠はモンスターバーコンテナより幅・高さとも８大きい)
        _PnlWaku_0.Width = _PnlWaku_1.Width + 8
        _PnlWaku_0.Height = _PnlWaku_1.Height + 8
        _PnlWaku_0.BackColor = Color.White

        ' コントロールの配列追加
        '  下
        For i = 0 To monster_kazu - 1
            ' The index is embedded in each panel name so that the later loops can find the
            ' matching geometry entry by parsing the name.
            Dim dPnl As New Panel
            dPnl.Name = "_PnlShitaBar_" & i
            dPnl.BorderStyle = BorderStyle.FixedSingle
            _PnlWaku_1.Controls.Add(dPnl)
        Next i

        '  上
        For i = 0 To monster_kazu - 1
            Dim dPnl As New Panel
            dPnl.Name = "_PnlUeBar_" & i
            dPnl.BorderStyle = BorderStyle.FixedSingle
            _PnlWaku_1.Controls.Add(dPnl)
        Next i

        '　まずは下のバー作成
        Dim nLeft_Base As Integer
        Dim nTop_Base As Integer
        Dim nWidth_Base As Integer
        Dim nHeight_Base As Integer
        Dim kono_color As Integer

        '左の起点
        nLeft_Base = -1
        '上の起点（コントロールの８割の高さに配置）
        nTop_Base = _PnlWaku_1.Height * 8 / 10
        'Barの横幅（コンテナの横幅／枚数）
        nWidth_Base = _PnlWaku_1.Width / monster_kazu - 1
        'Barの高さ（コンテナの1/5高さ）
        nHeight_Base = _PnlWaku_1.Height / 5

        nLeft_step_Unit = _PnlWaku_1.Width / monster_kazu

        ReDim PnlShitaBar(monster_kazu - 1)
        For i = 0 To monster_kazu - 1
            If i = 0 Then
                PnlShitaBar(i).Left = nLeft_Base
            Else
                PnlShitaBar(i).Left = nLeft_step_Unit + PnlShitaBar(i - 1).Left
            End If
            PnlShitaBar(i).Top = nTop_Base
            PnlShitaBar(i).Width = nWidth_Base
            PnlShitaBar(i).Height = nHeight_Base
            'Bar色
            kono_color = 255 / (monster_kazu - 1) * (i)
            If i = 0 Then
                PnlShitaBar(i).Color = Color.FromArgb(0, 255, 0)
            ElseIf i = monster_kazu - 1 Then
                PnlShitaBar(i).Color = Color.FromArgb(255, 0, 0)
            Else
                PnlShitaBar(i).Color = Color.FromArgb(kono_color, 255 - kono_color, 0)
            End If
        Next i

        ' 次に上のバーの作成
        ' ※上のバーの高さは速度周波数の比率による
        ReDim PnlUeBar(monster_kazu - 1)
        ' The loop runs backwards so that the last, tallest bar is sized first; every other bar
        ' scales from its height by the ratio of its speed frequency to the last entry's.
        For i = monster_kazu - 1 To 0 Step -1
            '下のバーの位置・幅・色から上のバー作成
            PnlUeBar(i).Left = PnlShitaBar(i).Left
            PnlUeBar(i).Width = PnlShitaBar(i).Width
            PnlUeBar(i).Color = PnlShitaBar(i).Color

            ' 比率＝速度周波数 ／ 最大の速度周波数
            dRate_Pnl = GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency / GLB_RealtimeAutoTuningGainTable(monster_kazu - 1).SpeedFrequency
            If i = monster_kazu - 1 Then
                PnlUeBar(i).Height = _PnlWaku_1.Height - (_PnlWaku_1.Height / 5)
            Else
                PnlUeBar(i).Height = PnlUeBar(monster_kazu - 1).Height * dRate_Pnl
            End If
            ' The top is measured from the last bar's height so that all upper bars share one
            ' bottom edge. With 114 as the tallest height, every bottom sits at 113, just above
            ' the lower bars at 114.
            PnlUeBar(i).Top = PnlUeBar(monster_kazu - 1).Height - PnlUeBar(i).Height - 1
        Next i

        ' 上のバーの高さを少し大きくする
        For i = 0 To monster_kazu - 1
            ' The extra 2 pixels push each bottom edge down to 115, so the upper bars overlap the
            ' top border of the lower bars.
            PnlUeBar(i).Height += 2
        Next i

        For Each ctrl In _PnlWaku_1.Controls
            ' The length check makes sure an index follows the prefix before Mid parses it.
            ' Character 14 starts just after the 13-character prefix; the 10 and 11 in the next
            ' test do the same for "_PnlUeBar_".
            If ctrl.name.length > m_BaseDateCount AndAlso Strings.Left(ctrl.name, m_BaseDateCount) = "_PnlShitaBar_" Then
                n = CInt(Mid(ctrl.name, 14))
                ctrl.left = PnlShitaBar(n).Left
                ctrl.Top = PnlShitaBar(n).Top
                ctrl.Height = PnlShitaBar(n).Height
                ctrl.Width = PnlShitaBar(n).Width
            ElseIf ctrl.name.length > 10 AndAlso Strings.Left(ctrl.name, 10) = "_PnlUeBar_" Then
                n = CInt(Mid(ctrl.name, 11))
                ctrl.left = PnlUeBar(n).Left
                ctrl.Top = PnlUeBar(n).Top
                ctrl.Height = PnlUeBar(n).Height
                ctrl.Width = PnlUeBar(n).Width
            End If
        Next

        'バー初期設定
        txtGousei_Minimum = GLB_RealtimeAutoTuningGainTable(0).RigiditySetting
        txtGousei_Maximum = GLB_RealtimeAutoTuningGainTable(monster_kazu - 1).RigiditySetting
        txtGousei_Value = GLB_RealtimeAutoTuningGainTable(0).RigiditySetting

        For i = LBound(GLB_RealtimeAutoTuningParameter) To UBound(GLB_RealtimeAutoTuningParameter)
            dImi_Setei1 = GLB_RealtimeAutoTuningParameter(i).Assortment
            dImi_Setei2 = GLB_RealtimeAutoTuningParameter(i).No
            If GLB_RealtimeAutoTuningParameter(i).Kind = m_TxtKind(0) Then
                txtGousei_Value = GLB_user_data(dImi_Setei1, dImi_Setei2)
                txtGousei_Change = txtGousei_Value
                Exit For
            End If
        Next i

        'バー単位設定
        sUnit = lblOutouUnit.Text
        ' The "%UNIT%" placeholder is replaced in the label text itself, so a second call finds no
        ' placeholder and leaves the text unchanged.
        lblOutouUnit.Text = Replace(sUnit, "%UNIT%", GLB_RealtimeAutoTuningSpeedFormat.Unit)

        'バー単位設定(共振A,実周波数)
        For i = LBound(GLB_RealtimeAutoTuningCommandFormat) To UBound(GLB_RealtimeAutoTuningCommandFormat)
            ' Command formats of kind 2 set the resonance label unit and kind 3 the
            ' actual-frequency unit; other kinds are ignored.
            Select Case GLB_RealtimeAutoTuningCommandFormat(i).Kind
                Case m_CmdFormatKind(2)
                    ' Ａ（共振）
                    sUnit = lblKyoushinUnit.Text
                    lblKyoushinUnit.Text = Replace(sUnit, "%UNIT%", GLB_RealtimeAutoTuningCommandFormat(i).Unit)
                Case m_CmdFormatKind(3)
                    ' 実周波数
                    sUnit = lblShindouUnit.Text
                    lblShindouUnit.Text = Replace(sUnit, "%UNIT%", GLB_RealtimeAutoTuningCommandFormat(i).Unit)
            End Select
        Next i
    End Sub

    ' 各バーの表示状態の更新
    Private Sub DispBar()
        Dim i As Integer
        Dim n As Integer
        Dim txtGousei_value_disp As Integer

        txtGousei_value_disp = txtGousei_Value

        'バー描画
        For Each ctrl In _PnlWaku_1.Controls
            ' Bar indexes are compared directly with rigidity values. Bars above the maximum are
            ' hidden; bars above the current value are drawn at alpha 64. With value 3, bars 0 to
            ' 3 show full color and bar 4 onward is faded.
            If ctrl.name.length > m_BaseDateCount AndAlso Strings.Left(ctrl.name, m_BaseDateCount) = "_PnlShitaBar_" Then
                n = CInt(Mid(ctrl.name, 14))
                If n > txtGousei_Maximum Then
                    ctrl.BackColor = Color.Transparent
                ElseIf n > txtGousei_value_disp Then
                    ctrl.BackColor = Color.FromArgb(64, PnlShitaBar(n).Color)
                Else
                    ctrl.BackColor = PnlShitaBar(n).Color
                End If
            ElseIf ctrl.name.length > 10 AndAlso Strings.Left(ctrl.name, 10) = "_PnlUeBar_" Then
                n = CInt(Mid(ctrl.name, 11))
                If n > txtGousei_Maximum Then
                    ctrl.BackColor = Color.Transparent
                ElseIf n > txtGousei_value_disp Then
                    ctrl.BackColor = Color.FromArgb(64, PnlUeBar(n).Color)
                Else
                    ctrl.BackColor = PnlUeBar(n).Color
                End If
            End If
        Next

        '剛性設定から速度周波数を逆引き
        For i = LBound(GLB_RealtimeAutoTuningGainTable) To UBound(GLB_RealtimeAutoTuningGainTable)
            If GLB_RealtimeAutoTuningGainTable(i).RigiditySetting = txtGousei_value_disp Then
                ' The matched entry i supplies the frequency; if no entry matches, the label keeps
                ' its previous text.
                lblOutou.Text = Format(GetScalingValue(GLB_RealtimeAutoTuningGainTable(i).SpeedFrequency, (GLB_RealtimeAutoTuningSpeedFormat.Scale)), GLB_RealtimeAutoTuningSpeedFormat.Format)
            End If
        Next i
    End Sub

#Region "bit"
    '----------------------------------------------------------------------
    '関  数  名：ChkAttrib
    '機      能：BIT値の状態を返す
    '          ：
    '変      数：Attrib = 対象の変数
    '          ：BIT   = チェックBIT
    '戻  り  値：True  = ON  BIT値がON
    '          ：False = OFF BIT値がOFF
    '----------------------------------------------------------------------
    Function ChkAttrib(ByVal Attrib As Short, ByVal bit As Short) As Boolean
        ' Any nonzero result of the bitwise And counts as ON. For example, Attrib 6 with bit 2
        ' gives True, and with bit 1 gives False.
        If Attrib And bit Then ChkAttrib = True Else ChkAttrib = False
    End Function
#End Region

    Private Sub LoadCmb(ByRef Cmb As System.Windows.Forms.ComboBox, ByVal Item() As String)
        Dim i As Short
        For i = LBound(Item) To UBound(Item)
            ' An empty string acts as a terminator, so entries after it are never added even if
            ' they are filled.
            If Item(i) = "" Then Exit For
            Cmb.Items.Add(Item(i))
        Next i
    End Sub

End Class
End Namespace
