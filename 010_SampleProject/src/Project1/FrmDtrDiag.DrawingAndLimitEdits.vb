' Draws a set of diagnostic sliders and handles edits to their upper-limit, lower-limit and
' condition parameters on this form. CalcDiagSlider turns each entry's current value and limit
' parameters into pixel positions and colours in PVT_SliderItem. DispDiagSlider then rebuilds one
' bitmap per slider panel, and PicSlider_Paint copies that bitmap onto its panel. The numeric edit
' controls turn rose through their ValueChanged handlers while an edit is pending. The ParaUpdate
' routines convert the edited value to a raw parameter, commit it through CngPmtVal, and then
' either adopt it as the new baseline or revert to the old one. The enable/disable radio buttons
' toggle one bit of user parameter (6, 97) on the device and, through fActiveFunc, gate the
' Inertia and Torque group boxes; no edit handler acts until LoadFlg is True.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.DataVisualization.Charting
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

    '下記変数の初期化は DispCtrl内にて行われます。.
    '画面拡大率（アスペクト比は保たれる）.
    '-----------------------------------------------------------------------------
    'スライダ部Index格納領域(スライダ位置・制限値表示（現在値）の為に追加)
    '-----------------------------------------------------------------------------

#Region "色の定義"
#End Region

#Region "Windows フォーム デザイナで必要です。"
#End Region

#Region "パラメータ有効/動作条件小計の非表示機能.解除時の初期化"
    ''' <summary>
    ''' パラメータ切換(有効/無効)を有効または無効に制御する.
    ''' </summary>
    ''' <param name="SW">有効にする場合True</param>
    ''' <remarks></remarks>
    Private Sub EnabledSwitch(ByVal SW As Boolean)
        'MenuStrip
        Recv.Enabled = SW
        ' Menu items follow SW in both directions, but the Panaterm settings entries below are
        ' only ever switched off here; turning SW back on does not re-enable them.
        Send.Enabled = SW
        tbExit.Enabled = SW
        EEP.Enabled = SW
        ScreenCap.Enabled = SW
        MnuPrmZyuShin.Enabled = SW
        MnuUsrPrmSouShin.Enabled = SW
        MnuEepromKakiKomi.Enabled = SW
        MenuScreen.Enabled = SW
        If SW = False Then
            Panaterm.MnuSeTtei(0).Enabled = False
            Panaterm.MnuSeTtei(1).Enabled = False
            Panaterm.MnuSeTtei(2).Enabled = False
            Panaterm.MnuSeTtei(3).Enabled = False
            Panaterm.MnuSeTtei(5).Enabled = False
            Panaterm.MnuSeTtei(4).Enabled = False
        End If
        Panaterm.MnuClose.Enabled = SW
        Panaterm.MnuSyuuRyou.Enabled = SW
        'Group
        grbSetting.Enabled = SW
        ' The two diagnostic grids are locked together with the settings group, so no parameter
        ' can be edited while switching is blocked.
        dgv_DiagMon_Inertia.Enabled = SW
        dgv_DiagMon_Torque.Enabled = SW
        ' The Inertia/Torque groups are enabled only when the form is enabled and the diagnosis
        ' function is active, so SW = True alone is not enough.
        Call SetActiveCtrl(SW And fActiveFunc)
    End Sub
    ''' <summary>
    ''' パラメータ切換(有効/無効)で有効時(ボタン利用不可)に動作条件小計ボタンの有効無効を制御する.
    ''' </summary>
    ''' <param name="SW">動作条件小計を有効にする場合True</param>
    ''' <remarks></remarks>
    Private Sub SetActiveCtrl(ByVal SW As Boolean)
        ' Both group boxes are always set together; rbtnEnable_CheckedChanged calls this with
        ' fActiveFunc after a switch, and EnabledSwitch calls it with its combined flag.
        grbInertia.Enabled = SW
        grbTorque.Enabled = SW
    End Sub
#End Region

#Region "座標変換！"
    '********************************************************************************
    '　テキスト描画  DrawText
    '********************************************************************************
    Private Sub DrawText(ByRef Dev As Object, ByRef x As Double, ByRef Y As Double, ByRef str As String, ByRef font As Font)
        Dim g As System.Drawing.Graphics
        ' A Bitmap target gets its own Graphics, which must be disposed afterwards; any other
        ' target is late-bound (Option Strict Off) and must expose a Graphics property, such as
        ' PaintEventArgs, whose Graphics belongs to the caller and is left open.
        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            g = Dev.Graphics
        End If

        ' The text is nudged 2 units right of x and moved up by half the font size, so y marks
        ' roughly the vertical middle of the text rather than its top; x and y are not passed
        ' through grpX/grpY.
        g.DrawString(str, font, System.Drawing.Brushes.Black, CSng(x + 2), CSng(Y - (font.Size / 2)))
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
    End Sub

    '********************************************************************************
    '　円描画  DrawCircleFill (Coordinate利用,座標変換)
    '********************************************************************************
    Private Sub DrawCircleFill(ByRef Dev As Object, ByRef target As Coordinate, ByRef Col As System.Drawing.Color)
        Dim g As System.Drawing.Graphics

        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            g = Dev.Graphics
        End If

        Dim brush As New System.Drawing.SolidBrush(Col)
        ' The corners and the size all go through the same linear scale, so a Coordinate spanning
        ' 10 to 30 with ScaleX 1.5 becomes an ellipse at 15 that is 30 wide.
        g.FillEllipse(brush, grpX(target.pos_left), grpY(target.pos_top), grpX(target.pos_right - target.pos_left), grpY(target.pos_bottom - target.pos_top))
        brush.Dispose()
        If TypeName(Dev) = "Bitmap" Then g.Dispose()

    End Sub
    '********************************************************************************
    '　円描画  DrawCircle (Coordinate利用,座標変換)
    '********************************************************************************
    Private Sub DrawCircle(ByRef Dev As Object, ByRef target As Coordinate, ByRef wid As Double, ByRef Col As System.Drawing.Color)
        Dim g As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            g = Dev.Graphics
        End If
        Dim pen As New Pen(Col)
        ' The pen width is not scaled by grpX/grpY, so outlines keep the same thickness at any
        ' zoom.
        pen.Width = wid

        g.DrawEllipse(pen, grpX(target.pos_left), grpY(target.pos_top), grpX(target.pos_right - target.pos_left), grpY(target.pos_bottom - target.pos_top))
        pen.Dispose()
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
    End Sub
    '********************************************************************************
    '　四角描画  DrawSquareFill (Coordinate利用,座標変換)
    '********************************************************************************
    Private Sub DrawSquareFill(ByRef Dev As Object, ByRef target As Coordinate, ByRef Col As System.Drawing.Color)
        Dim g As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            g = Dev.Graphics
        End If

        Dim brush As New System.Drawing.SolidBrush(Col)
        ' The pos_right - pos_left and pos_bottom - pos_top differences give the width and height
        ' in model units before scaling.
        g.FillRectangle(brush, grpX(target.pos_left), grpY(target.pos_top), grpX(target.pos_right - target.pos_left), grpY(target.pos_bottom - target.pos_top))
        brush.Dispose()
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
    End Sub
    '********************************************************************************
    '　四角描画  DrawSquare (Coordinate利用,座標変換)
    '********************************************************************************
    Private Sub DrawSquare(ByRef Dev As Object, ByRef target As Coordinate, ByRef wid As Double, ByRef Col As System.Drawing.Color)
        Dim g As System.Drawing.Graphics
        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            g = Dev.Graphics
        End If

        Dim pen As New Pen(Col)
        pen.Width = wid

        g.DrawRectangle(pen, grpX(target.pos_left), grpY(target.pos_top), grpX(target.pos_right - target.pos_left), grpY(target.pos_bottom - target.pos_top))
        pen.Dispose()
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
    End Sub

    '座標変換関数
    Function grpX(ByVal x As Double) As Single

        ' ScaleX and ScaleY are separate factors, so horizontal and vertical model units can map
        ' to different pixel sizes; x is narrowed to Single before multiplying.
        grpX = ScaleX * CSng(x)
    End Function
    Function grpY(ByVal y As Double) As Single

        grpY = ScaleY * CSng(y)
    End Function
#End Region

#Region "パネル描画イベント"
    ''' <summary>
    ''' スライダーをC#のPictureBox⇒bitmap⇒System.Windows.Forms.Panelへ描画した.
    ''' </summary>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub PicSlider_Paint(eventSender As Object, eventArgs As System.Windows.Forms.PaintEventArgs)
        ' The sender is matched by reference against pnlSliderList, so one handler serves every
        ' slider panel, and the matching PicSliderBitmap slot has the same index.
        Dim Index As Integer = System.Array.IndexOf(pnlSliderList, eventSender)
        If Index >= 0 Then
            ' The bitmap stays Nothing until DispDiagSlider has built it, so an early paint draws
            ' nothing instead of failing.
            If PicSliderBitmap(Index) Is Nothing = False Then
                eventArgs.Graphics.DrawImage(PicSliderBitmap(Index), 0, 0)
            End If
        End If
    End Sub
#End Region

#Region "パラメータ値更新"
    ''' <summary>
    ''' "最大制限(+)"のパラメータ値を更新する.
    ''' </summary>
    ''' <param name="sender">NumericUpDownEx2のオブジェクト.</param>
    ''' <remarks></remarks>
    Private Sub nudLimitMaxParaUpdate(ByVal sender As Object)
        ' Changes made while the form is still loading are ignored, so filling the controls does
        ' not send parameters back.
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudUpperList, sender)
        If Index >= 0 Then
            If nudUpperList(Index) Is Nothing = False Then
                'パラメータの更新処理を行う.
                Dim KbnNo As Integer = Paras_UpperLimit(Index).assortment
                Dim paraNo As Integer = Paras_UpperLimit(Index).no
                ' The control shows a scaled value, and its Increment serves as the scale; for
                ' example 12.5 with Increment 0.1 becomes raw 125 before CngPmtVal sees it.
                Dim currentValue As Double = GetTruthValue(CDbl(nudUpperList(Index).Value), CDbl(nudUpperList(Index).Increment))
                Dim preValue As Double = GetTruthValue(preUpperList(Index), CDbl(nudUpperList(Index).Increment))
                ' CngPmtVal receives both the new raw value and the previous raw value; only a
                ' True result makes the edited value the new baseline.
                If CngPmtVal(KbnNo, paraNo, currentValue, preValue) = True Then
                    preUpperList(Index) = nudUpperList(Index).Value
                    ' The sliders are redrawn here only while TimReDisp is not running.
                    If TimReDisp.Enabled = False Then
                        RepaintPA()
                    End If
                Else
                    ' Writing back the baseline raises ValueChanged again, which finds the value
                    ' equal to the baseline and clears the pending colour.
                    nudUpperList(Index).Value = preUpperList(Index)
                End If
                ' The rose pending-edit marker is cleared in every case, since the control now
                ' holds either the committed value or the restored one.
                nudUpperList(Index).BackColor = BackColor_Window
            End If
        End If
    End Sub
    ''' <summary>
    ''' "最大制限(-)"のパラメータ値を更新する.
    ''' </summary>
    ''' <param name="sender">NumericUpDownEx2のオブジェクト.</param>
    ''' <remarks></remarks>
    Private Sub nudLimitMinParaUpdate(ByVal sender As Object)
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudLowerList, sender)
        If Index >= 0 Then
            If nudLowerList(Index) Is Nothing = False Then
                ' Same commit-or-revert sequence as the upper limit, driven by Paras_LowerLimit
                ' and the preLowerList baselines.
                Dim KbnNo As Integer = Paras_LowerLimit(Index).assortment
                Dim paraNo As Integer = Paras_LowerLimit(Index).no
                Dim currentValue As Double = GetTruthValue(CDbl(nudLowerList(Index).Value), CDbl(nudLowerList(Index).Increment))
                Dim preValue As Double = GetTruthValue(preLowerList(Index), CDbl(nudLowerList(Index).Increment))
                If CngPmtVal(KbnNo, paraNo, currentValue, preValue) = True Then
                    preLowerList(Index) = nudLowerList(Index).Value
                    If TimReDisp.Enabled = False Then
                        RepaintPA()
                    End If
                Else
                    nudLowerList(Index).Value = preLowerList(Index)
                End If
                nudLowerList(Index).BackColor = BackColor_Window
            End If
        End If
    End Sub
    ''' <summary>
    ''' "動作条件 (+/-)"のパラメータ値を更新する.
    ''' </summary>
    ''' <param name="sender">NumericUpDownEx2のオブジェクト.</param>
    ''' <remarks></remarks>
    Private Sub nudConditionParaUpdate(ByVal sender As Object)
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudConditionList, sender)
        If Index >= 0 Then
            If nudConditionList(Index) Is Nothing = False Then
                ' Condition entries take their parameter address from GLB_SignCondition, not from
                ' the Paras_ tables.
                Dim KbnNo As Integer = GLB_SignCondition(Index).Assort
                Dim paraNo As Integer = GLB_SignCondition(Index).No
                Dim currentValue As Double = GetTruthValue(CDbl(nudConditionList(Index).Value), CDbl(nudConditionList(Index).Increment))
                Dim preValue As Double = GetTruthValue(preConditionList(Index), CDbl(nudConditionList(Index).Increment))
                ' Unlike the two limit routines, a committed condition value triggers no slider
                ' repaint.
                If CngPmtVal(KbnNo, paraNo, currentValue, preValue) = True Then
                    preConditionList(Index) = nudConditionList(Index).Value
                Else
                    nudConditionList(Index).Value = preConditionList(Index)
                End If
                nudConditionList(Index).BackColor = BackColor_Window
            End If
        End If
    End Sub
#End Region

#Region "コントロールEvent"
    Private Sub nudLimitMax_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudUpperList, sender)
        If Index >= 0 Then
            If nudUpperList(Index) Is Nothing = False Then
                ' preUpperList holds the last committed display value, not the raw one, so it can
                ' be compared directly with the control's Value.
                If CDbl(nudUpperList(Index).Value) = preUpperList(Index) Then
                    With nudUpperList(Index)
                        .BackColor = BackColor_Window
                    End With
                Else
                    With nudUpperList(Index)
                        ' Rose marks a value that has been edited but not yet committed by
                        ' nudLimitMaxParaUpdate.
                        .BackColor = BackColor_Rose
                    End With
                End If
            End If
        End If

    End Sub

    Private Sub nudLimitMin_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudLowerList, sender)
        If Index >= 0 Then
            If nudLowerList(Index) Is Nothing = False Then
                ' Same pending-edit colouring as the upper limit, compared against the
                ' preLowerList baselines.
                If CDbl(nudLowerList(Index).Value) = preLowerList(Index) Then
                    With nudLowerList(Index)
                        .BackColor = BackColor_Window
                    End With
                Else
                    With nudLowerList(Index)
                        .BackColor = BackColor_Rose
                    End With
                End If
            End If
        End If
    End Sub

    Private Sub nudCondition_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If LoadFlg = False Then Exit Sub
        Dim Index As Integer = System.Array.IndexOf(nudConditionList, sender)
        If Index >= 0 Then
            If nudConditionList(Index) Is Nothing = False Then
                ' Same pending-edit colouring, compared against the preConditionList baselines.
                If CDbl(nudConditionList(Index).Value) = preConditionList(Index) Then
                    With nudConditionList(Index)
                        .BackColor = BackColor_Window
                    End With
                Else
                    With nudConditionList(Index)
                        .BackColor = BackColor_Rose
                    End With
                End If
            End If
        End If

    End Sub

    Private Function GetScalingValue(ByVal TruthValue As Double, ByVal Scaling As Double) As Double
        ' The number of decimal places to keep comes from the text of Scaling, e.g. "0.01" has its
        ' separator at position 2 of 4 characters, giving 2 places, so raw 123 becomes 1.23 rather
        ' than a value like 1.2300000000000002.
        Dim ScalingText As String = Scaling.ToString()
        Dim roundNum As Integer = 0
        Dim currentValue As Double = TruthValue * Scaling
        ' InStr is 1-based and returns 0 when there is no separator, so a whole-number scale such
        ' as 1 keeps 0 decimal places.
        If InStr(ScalingText, GLB15.DecimalSeparator) > 0 Then
            roundNum = ScalingText.Length - (InStr(ScalingText, GLB15.DecimalSeparator))
        End If
        Return Math.Round(currentValue, roundNum)
    End Function
    Private Function GetTruthValue(ByVal ScalingValue As Double, ByVal Scaling As Double) As Double
        ' Assigning the quotient to an Integer rounds it (banker's rounding) instead of
        ' truncating, so 0.3 / 0.1, which is 2.9999999999999996 in floating point, still gives raw
        ' 3.
        Dim currentValue As Integer = ScalingValue / Scaling
        Return currentValue
    End Function
    Private Sub rbtnEnable_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles rbtnEnable.CheckedChanged
        ' Busy persists across calls; the handler sets Checked itself when it reverts, which
        ' raises this event again, and the flag makes that nested call return at once.
        Static Busy As Boolean

        If Busy Then Exit Sub
        If LoadFlg = False Then Exit Sub
        Busy = True

        Try
            Dim IsActiveControl As Integer
            Dim UpdatedControl As Integer

            ' Cancelling the confirmation flips both radio buttons back; Exit Try then skips the
            ' rest of the block but still reaches the reinitialisation below.
            If UTY_Sure(GLB15.rm.GetString("FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Msg"), "よろしいですか？") = False Then
                rbtnEnable.Checked = Not rbtnEnable.Checked
                rbtnDisable.Checked = Not rbtnEnable.Checked
                Exit Try
            End If

            ' The parameter is read from the device first, so the bit change applies to the
            ' device's current value rather than a possibly stale local copy.
            If MSDA_RecvOnePara(6, 97) = False Then
                rbtnEnable.Checked = Not rbtnEnable.Checked
                rbtnDisable.Checked = Not rbtnEnable.Checked
                MsgBox(GLB15.rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("ParameterReception").ToString)
                Exit Try
            End If

            IsActiveControl = GLB_user_data(6, 97)

            If rbtnEnable.Checked Then
                ' Only bit 1 (value 2) is changed, and all other bits are kept: for example 5
                ' becomes 7 when enabling, and 7 becomes 5 when disabling.
                UpdatedControl = IsActiveControl Or &H2
            Else
                ' As a 32-bit Integer, &HFFFFFFFD is -3, a mask with every bit set except bit 1.
                UpdatedControl = IsActiveControl And &HFFFFFFFD
            End If

            GLB_user_data(6, 97) = UpdatedControl
            If MSDA_SendOnePara(6, 97) Then
                ' The value is read back after a successful send, and fActiveFunc follows the
                ' radio button only when that read also succeeds.
                If MSDA_RecvOnePara(6, 97) = False Then
                    MsgBox(GLB15.rm.GetString("bit16UserParaFailed").ToString, MsgBoxStyle.OkOnly, GLB15.rm.GetString("ParameterReception").ToString)
                Else
                    fActiveFunc = rbtnEnable.Checked
                End If
            Else '失敗
                ' When the send fails, the local copy of the parameter is restored to the value
                ' read before the change, and the radio buttons are flipped back.
                GLB_user_data(6, 97) = IsActiveControl
                rbtnEnable.Checked = Not rbtnEnable.Checked
                rbtnDisable.Checked = Not rbtnEnable.Checked
                MsgBox(GLB15.rm.GetString("FrmDtrDiag_FrmDtrDiag_SwitchingDiagnosis_Failure_Msg"), MsgBoxStyle.OkOnly)
            End If
            '入出力診断 'はだめ.('ボタンで有効無効が切替わってしまう)
            SetActiveCtrl(fActiveFunc)
        Catch ex As Exception
            ' On any exception the radio buttons are set back from fActiveFunc, so they show the
            ' last state the device confirmed.
            rbtnEnable.Checked = fActiveFunc
            rbtnDisable.Checked = Not fActiveFunc
            SetActiveCtrl(fActiveFunc)
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
        End Try

        If rbtnEnable.Checked = False Then
            '初期化
            Call InitDiagnosisControl()
        End If
        ' InitDiagnosisControl runs on every completed pass, including after a cancel or a
        ' failure; Busy is cleared only after it returns.
        Call InitDiagnosisControl()
        Busy = False

    End Sub
#End Region

    Private Sub DispDiagSlider()
        Dim i As Integer
        Dim Flg As Boolean


        ' bDispFlag stops a nested call from rebuilding the bitmaps while a rebuild is already
        ' under way.
        If bDispFlag = True Then GoTo ExitProc
        bDispFlag = True

        '表示パラメータ設定
        Call CalcDiagSlider()

        ' The loop covers pnlSliderList, while CalcDiagSlider covers Indexlist, so both arrays are
        ' expected to have the same length.
        For i = 0 To pnlSliderList.Length - 1
            '背景描画.
            If PicSliderBitmap(i) Is Nothing = False Then PicSliderBitmap(i).Dispose()
            PicSliderBitmap(i) = New Bitmap(pnlSliderList(i).Width, pnlSliderList(i).Height)

            'スライダー部分描画.
            If fActiveFunc = True Then
                Flg = True
                Call DrawSlider(PicSliderBitmap(i), i)
            End If
            ' Invalidate makes the panel repaint, and PicSlider_Paint then copies the new bitmap
            ' onto it.
            pnlSliderList(i).Invalidate()
        Next i
        bDispFlag = False

ExitProc:
    End Sub

    '********************************************************************************
    '　DiagSliderの値を計算する
    '********************************************************************************
    Private Sub CalcDiagSlider()
        ' Each slider entry i reads the upper-limit and lower-limit parameters named in
        ' Paras_UpperLimit(i) and Paras_LowerLimit(i), and its current value from
        ' GLB_SignFacter(Indexlist(i)).
        Dim i As Integer
        Dim LimitUp, LimitDown, LimitUpper, LimitLower, DispUpBia, DispLowBia As Integer
        Dim posBias As Integer
        Dim Position, PosUp, PosDown As Short
        Dim Range, Pos, PosLmtUp, PosLmtDwn, RangeBias, RangeLmt, PositionLmt As Integer
        Dim bCol As Boolean
        Dim Factor As Integer

        bCol = False
        For i = 0 To Indexlist.Length - 1

            ' LimitUpper and LimitLower are the widest values the parameter menu allows, while
            ' LimitUp and LimitDown are the limits currently set in the user data.
            LimitUpper = GLB_ParaMenu(Paras_UpperLimit(i).assortment, Paras_UpperLimit(i).no).max_data
            LimitLower = GLB_ParaMenu(Paras_LowerLimit(i).assortment, Paras_LowerLimit(i).no).min_data
            LimitUp = GLB_user_data(Paras_UpperLimit(i).assortment, Paras_UpperLimit(i).no)
            LimitDown = GLB_user_data(Paras_LowerLimit(i).assortment, Paras_LowerLimit(i).no)

            ' A lower limit that may go negative selects a scale centred on posHalf; otherwise the
            ' scale starts at posBtm.
            If LimitLower < 0 Then
                bCol = True
            Else
                bCol = False
            End If

            With PVT_SliderItem(i)
                '-----------------------------------------------------------------------------
                '制限なし時
                '-----------------------------------------------------------------------------
                Factor = GLB_SignFacter(Indexlist(i)).Value
                ' An upper limit at or below the lower limit is treated as "no limit": the limit
                ' bar is hidden and the circle is placed on the full parameter range.
                If LimitUp <= LimitDown Then
                    .Limit.disp_flg = False
                    If bCol = True Then
                        ' For example, posHalf 100, lenHalf 80, Factor 500, LimitUpper 1000 and
                        ' circle_width 10 give 100 - 40 - 5 = 55, so the circle's centre sits
                        ' halfway up the upper half.
                        .Circle.pos_top = .posHalf - (.lenHalf * Factor) / LimitUpper - .circle_width / 2
                        .H_line_Ref.pos_top = .posHalf
                        .H_line_Ref.disp_flg = True
                    Else
                        ' Without a negative range, the value is measured up from posBtm over the
                        ' full height lenHieght, again relative to LimitUpper.
                        .Circle.pos_top = .posBtm - (.lenHieght * Factor) / LimitUpper - .circle_width / 2
                        .H_line_Ref.pos_top = .posBtm
                        .H_line_Ref.disp_flg = False
                    End If
                    '円表示位置
                    .Circle.pos_bottom = .Circle.pos_top + .circle_width - (.pen_width * 2)
                    '色
                    .Circle.col_sel = E_Col.Green
                    '基準表示位置
                    .H_line_Ref.pos_bottom = .H_line_Ref.pos_top + .line_width - .pen_width

                    '-----------------------------------------------------------------------------
                    '制限値なし時になった段階で、以下の処理に遷移再表示する
                    '-----------------------------------------------------------------------------
                Else                '制限値表示位置が実行速度の絶対値より大きい場合再表示
                    '最大制限(+)表示位置
                    .Limit.disp_flg = True

                    '表示範囲作成(制限値より上、下に設定)
                    '制限値の2倍分表示
                    RangeBias = (LimitUp - LimitDown) * 2
                    ' The visible range extends beyond each limit by twice the limit span and is
                    ' clamped to the menu extremes; for example, limits 300/-100 give a span of
                    ' 800, an upper edge of min(1100, LimitUpper), and a lower edge of max(-900,
                    ' LimitLower).
                    If LimitUp + RangeBias < LimitUpper Then
                        PosLmtUp = LimitUp + RangeBias
                    Else
                        PosLmtUp = LimitUpper
                    End If
                    If LimitDown - RangeBias > LimitLower Then
                        PosLmtDwn = LimitDown - RangeBias
                    Else
                        PosLmtDwn = LimitLower
                    End If
                    '色の決定
                    If Factor > PosLmtUp Or Factor < PosLmtDwn Then
                        ' A value outside the visible range turns red and is clamped to the
                        ' nearest edge so that the circle stays on the track; a value only outside
                        ' the set limits turns yellow.
                        .Circle.col_sel = E_Col.Red
                        '上下の丸い点をライン内に表示する為調整
                        If Factor > PosLmtUp Then
                            Factor = PosLmtUp
                        Else
                            Factor = PosLmtDwn
                        End If
                    ElseIf Factor > LimitUp Or Factor < LimitDown Then
                        .Circle.col_sel = E_Col.Yellow
                    Else
                        .Circle.col_sel = E_Col.Green
                    End If

                    '表示範囲のスケールが原点をまたぐ(上下に正・負の制限地がある)場合
                    If bCol = True Then
                        ' On a centred scale, the zero reference line is shown only when the
                        ' visible range actually crosses zero.
                        If PosLmtUp > 0 And PosLmtDwn < 0 Then
                            .H_line_Ref.disp_flg = True
                        Else
                            .H_line_Ref.disp_flg = False
                        End If
                    ElseIf PosLmtDwn = LimitLower Then      '絶対値表示時で0ポジション移動させない場合(途中で移動しない)Trapじゃない時はいら無い
                        ' On a bottom-based scale, the reference line is shown only when the lower
                        ' edge was clamped to the menu minimum.
                        .H_line_Ref.disp_flg = True
                    Else
                        .H_line_Ref.disp_flg = False
                    End If

                    'スケールの中央位置
                    If bCol = True Then
                        ' posBias is the midpoint of the visible range, so DispUpBia is half its
                        ' width; continuing the example with edges 1000/-900, posBias is 50 and
                        ' DispUpBia is 950.
                        posBias = (PosLmtUp + PosLmtDwn) / 2
                        ' The IIf substitutes 1 for a zero width, which keeps the later divisions
                        ' from dividing by zero.
                        DispUpBia = IIf(-PosLmtDwn + posBias = 0, 1, -PosLmtDwn + posBias)
                        DispLowBia = -LimitDown + posBias
                    Else
                        ' On a bottom-based scale the offsets are measured from the lower edge, so
                        ' DispUpBia is the full visible width.
                        posBias = PosLmtDwn
                        DispUpBia = IIf(PosLmtUp - posBias = 0, 1, PosLmtUp - posBias)
                        DispLowBia = LimitDown - posBias
                    End If

                    '表示範囲
                    RangeLmt = IIf(PosLmtUp - posBias = 0, 1, PosLmtUp - posBias)
                    Range = LimitUp - posBias
                    Pos = Factor - posBias
                    PositionLmt = 0 - posBias

                    '各位置算出
                    If bCol = True Then     '原点位置移動
                        ' Continuing the example with lenHalf 80: Range 250 puts the upper limit
                        ' 80*250/950, about 21 pixels above centre, and DispLowBia 150 puts the
                        ' lower limit about 13 pixels below it.
                        PosUp = .posHalf - (.lenHalf * Range) / RangeLmt
                        PosDown = .posHalf + (.lenHalf * DispLowBia) / DispUpBia
                        Position = .posHalf - (.lenHalf * Pos) / RangeLmt
                    Else
                        ' Screen y grows downward, so larger values are subtracted from posBtm to
                        ' sit higher on the track.
                        PosUp = .posBtm - (.lenHieght * Range) / RangeLmt
                        PosDown = .posBtm - (.lenHieght * DispLowBia) / DispUpBia
                        Position = .posBtm - (.lenHieght * Pos) / RangeLmt
                    End If

                    ' The limit bar spans from the upper-limit position down to the lower-limit
                    ' position, pulled in by one pen width at the bottom.
                    .Limit.pos_top = PosUp                                          '上限制限値の表示位置
                    .Limit.pos_bottom = PosDown - .pen_width                        '下限制限値の表示位置
                    '円表示位置
                    .Circle.pos_top = Position - .circle_width / 2
                    .Circle.pos_bottom = .Circle.pos_top + .circle_width - (.pen_width * 2)

                    If .H_line_Ref.disp_flg = True Then
                        If bCol = True Then
                            ' PositionLmt is zero expressed relative to posBias, so the reference
                            ' line marks value 0 on the same scale as the limits.
                            .H_line_Ref.pos_top = .posHalf - (.lenHalf * PositionLmt) / RangeLmt       '基準表示位置
                        Else
                            .H_line_Ref.pos_top = .posBtm - (.lenHieght * PositionLmt) / RangeLmt      '基準表示位置
                        End If
                        .H_line_Ref.pos_bottom = .H_line_Ref.pos_top + .line_width - .pen_width     '基準表示位置 

                    End If
                End If
            End With
        Next

    End Sub

End Class
End Namespace
