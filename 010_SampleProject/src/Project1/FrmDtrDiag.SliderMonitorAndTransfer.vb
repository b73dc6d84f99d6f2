' Draws the diagnosis sliders and monitor grids, and moves diagnosis data and user parameters
' between the device and the form's controls. TimPolling periodically calls RcvDiagnosisData,
' which fills GLB_SignFacter values and the PVT_MonitorValue bit field. It then calls RepaintPA,
' whose one-shot TimReDisp tick redraws the sliders and the monitor grids from that state.
' TimShowData and ConnectResume reload parameters through RcvDiagnosisPara and UpdateDiagParaSet,
' which set up the upper, lower and condition NumericUpDowns. SndDiagnosisPara writes those
' controls back into GLB_user_data and sends the parameter list to the device in batches of eight.
' LoadFlg blocks redraws while the controls are rebuilt, and bDispFlag keeps the monitor update
' from running inside itself.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.DataVisualization.Charting
Imports system.Threading
Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class FrmDtrDiag
    Inherits System.Windows.Forms.Form

#Region "スライダ描画系"
    '2015.10.16 DgvSliderではなくDrawnPAにて描画する

    '===============================================
    ' 機能概要：スライダの描画
    ' 返り値  ：なし
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Sub DrawSlider(ByRef pic As Object, ByVal index As Integer)

        ' Draws slider number index onto pic, which is late-bound: either a Bitmap or an object
        ' with a Graphics property. It also refreshes that slider's labels. Values come from
        ' GLB_SignFacter(Indexlist(index)), while the label array and geometry use index directly.
        Dim g As Graphics

        Dim myFont As Font

        Dim upp As String = ""
        Dim low As String = ""
        Dim now As String = ""

        Dim pen As Pen

        ' The display format follows the increment's decimal places. Two places turns "#0" into
        ' "#0." and then pads it to 2 + 3 = 5 characters, giving "#0.00". Zero places keeps "#0".
        Dim formatString As String = "#0"
        Dim DecimalPlace As Integer = 0
        Dim v As Double
        Dim BackGrounfColor As Color

        With GLB_SignFacter(Indexlist(index))

            '表示フォーマット設定
            DecimalPlace = GetDecimalPlaces(GLB_ParaMenu(.Assort1, .No1).IncreaseValue)
            If DecimalPlace > 0 Then
                formatString &= "."

                formatString = formatString.PadRight(DecimalPlace + 3, "0"c)

            End If

            ' With the limit box shown, the texts are the stored upper (Assort1/No1) and lower
            ' (Assort2/No2) parameters, scaled by their own increments.
            If PVT_SliderItem(index).Limit.disp_flg Then

                v = GetScalingValue(GLB_user_data(.Assort1, .No1), _
                                    GLB_ParaMenu(.Assort1, .No1).IncreaseValue)
                upp = v.ToString(formatString)

                v = GetScalingValue(GLB_user_data(.Assort2, .No2), _
                                    GLB_ParaMenu(.Assort2, .No2).IncreaseValue)
                low = v.ToString(formatString)
            Else
                ' Without the limit box, the texts show the NumericUpDown range bounds set in
                ' UpdateDiagParaSet, not the stored limit values.
                upp = nudUpperList(index).Maximum.ToString(formatString)
                low = nudLowerList(index).Minimum.ToString(formatString)
            End If

            '現在値
            v = GetScalingValue(.Value, _
                                    GLB_ParaMenu(.Assort1, .No1).IncreaseValue)


            ' The current value is scaled with the Assort1/No1 increment, the same one the format
            ' string was built from.
            now = v.ToString(formatString)

            '色
            If CBool(1 << GLB_SignMonitor(.Warn).Bit And PVT_MonitorValue) Then
                ' The warn bit is tested as (1 << Bit) And PVT_MonitorValue. For example, Bit 3
                ' with a monitor value of 8 gives 8, which is nonzero, so the labels turn red. A
                ' monitor value of 4 gives 0, so they stay light gray.
                BackGrounfColor = BackColor_Red
            Else
                BackGrounfColor = BackColor_LightGray
            End If
        End With

        '描画用要素
        If TypeName(pic) = "Bitmap" Then
            ' A Graphics made from a Bitmap is created here and disposed at the end. Otherwise
            ' pic.Graphics is used and is left undisposed for its owner.
            g = Graphics.FromImage(pic)
        Else
            g = pic.Graphics
        End If

        With PVT_SliderItem(index)

            pen = New Pen(SystemColors.ControlText)
            pen.Width = .pen_width

            myFont = New Font(AppFonts.MiddleFont.Name, AppFonts.MiddleFont.Size, FontStyle.Regular)

            ' Two layouts: a filled, outlined limit rectangle with texts at its top and bottom
            ' edges, or two horizontal lines with texts at each line's top.
            If .Limit.disp_flg Then
                '四角
                DrawSquareFill(pic, .Limit, ColorSetting(.Limit.col_sel))
                DrawSquare(pic, .Limit, pen.Width, BackColor_Black)
                DrawText(pic, .Pos_Text, .Limit.pos_top, upp, myFont)
                DrawText(pic, .Pos_Text, .Limit.pos_bottom, low, myFont)
            Else
                '横線2本
                DrawSquareFill(pic, .H_line_Upp, ColorSetting(.H_line_Upp.col_sel))
                DrawSquareFill(pic, .H_line_Low, ColorSetting(.H_line_Low.col_sel))
                DrawText(pic, .Pos_Text, .H_line_Upp.pos_top, upp, myFont)
                DrawText(pic, .Pos_Text, .H_line_Low.pos_top, low, myFont)
            End If

            '基準線は条件による
            If .H_line_Ref.disp_flg Then
                DrawSquareFill(pic, .H_line_Ref, ColorSetting(.H_line_Ref.col_sel))
            End If

            ' The centre line and the knob circle are drawn after the limit shapes, so they paint
            ' over them.
            DrawSquareFill(pic, .V_line_Ctr, ColorSetting(.V_line_Ctr.col_sel))
            DrawCircleFill(pic, .Circle, ColorSetting(.Circle.col_sel))
            DrawCircle(pic, .Circle, .circle_line, BackColor_Black)

        End With

        lblNowValueList(index).Text = now

        lblNameList(index).BackColor = BackGrounfColor

        lblUpperList(index).BackColor = BackGrounfColor
        lblLowerList(index).BackColor = BackGrounfColor
        lblNowValueTxtList(index).BackColor = BackGrounfColor

        ' The warning label text comes from GLB_SignMonitor(index + 5), an entry offset from the
        ' slider index. CmbItem0 is used for the normal gray state and CmbItem1 for the red state.
        If BackGrounfColor = BackColor_LightGray Then
            lblWarnList(index).Text = GLB_SignMonitor(index + 5).CmbItem0
        Else
            lblWarnList(index).Text = GLB_SignMonitor(index + 5).CmbItem1
        End If
        lblWarnList(index).BackColor = BackGrounfColor

        ' The font and pen are created on every call and released here.
        myFont.Dispose()
        pen.Dispose()
        If TypeName(pic) = "Bitmap" Then
            g.Dispose()
        End If
    End Sub

    '===============================================
    ' 機能概念：色設定
    ' 返り値  ：なし
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Function ColorSetting(ByVal Col As E_Col) As Color

        ' Any E_Col value not listed below falls back to black.
        ColorSetting = BackColor_Black
        Select Case Col
            Case E_Col.Black
                ColorSetting = BackColor_Black
            Case E_Col.LightGray
                ColorSetting = BackColor_LightGray
            Case E_Col.LightBlue
                ColorSetting = BackColor_LightBlue
            Case E_Col.Red
                ColorSetting = BackColor_Red
            Case E_Col.Yellow
                ColorSetting = BackColor_Yellow
            Case E_Col.Green
                ColorSetting = BackColor_Green
        End Select

        Return ColorSetting
    End Function
#End Region

#Region "モニタ描画系"

    '2015.11.05 COMの有無に関わらず表示出来るよう修正
    '===============================================
    ' 機能概要：監視の表示を更新する 
    ' 返り値  ：なし
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Sub DispDiagMonitor()

        ' Separate row counters for each grid. Each grid's rows are filled in the order its
        ' monitor entries appear in GLB_SignMonitor.
        Dim IX_Inertia As Integer = Nothing
        Dim IX_Torque As Integer = Nothing

        ' bDispFlag is set for the whole pass, so a call made while a pass is running does
        ' nothing.
        If Not bDispFlag Then
            bDispFlag = True

            ' The loop runs from 0 to GLB_SignMonitorCount inclusive. Entries of other types are
            ' skipped without using a row.
            For ix As Short = 0 To GLB_SignMonitorCount
                Select Case GLB_SignMonitor(ix).Type
                    Case Type_M_Inertia
                        With dgv_DiagMon_Inertia
                            ' When the entry's bit is set in PVT_MonitorValue, column 2 gets the
                            ' red style and CmbItem1 text and column 3 is checked. Otherwise it
                            ' gets the rose style, CmbItem0 text and an unchecked box.
                            If CBool(1 << GLB_SignMonitor(ix).Bit And PVT_MonitorValue) Then

                                '値
                                .Rows(IX_Inertia).Cells(2).Style = m_CellStyle_Red
                                .Rows(IX_Inertia).Cells(2).Value = GLB_SignMonitor(ix).CmbItem1

                                'チェック
                                .Rows(IX_Inertia).Cells(3).Value = True
                            Else

                                '値
                                .Rows(IX_Inertia).Cells(2).Style = m_CellStyle_Rose
                                .Rows(IX_Inertia).Cells(2).Value = GLB_SignMonitor(ix).CmbItem0

                                'チェック
                                .Rows(IX_Inertia).Cells(3).Value = False

                            End If
                        End With
                        ' The counter advances for each Inertia entry whether or not its bit is
                        ' set, so row k always belongs to the k-th Inertia entry.
                        IX_Inertia += 1

                    Case Type_M_Torque
                        With dgv_DiagMon_Torque
                            If CBool(1 << GLB_SignMonitor(ix).Bit And PVT_MonitorValue) Then

                                '値
                                .Rows(IX_Torque).Cells(2).Style = m_CellStyle_Red
                                .Rows(IX_Torque).Cells(2).Value = GLB_SignMonitor(ix).CmbItem1

                                'チェック
                                .Rows(IX_Torque).Cells(3).Value = True
                            Else

                                '値
                                .Rows(IX_Torque).Cells(2).Style = m_CellStyle_Rose
                                .Rows(IX_Torque).Cells(2).Value = GLB_SignMonitor(ix).CmbItem0

                                'チェック
                                .Rows(IX_Torque).Cells(3).Value = False

                            End If
                        End With
                        IX_Torque += 1
                End Select
            Next
            bDispFlag = False
        End If
    End Sub

#End Region

#Region "パラメータ操作系"

    '2015.11.05 COMの有無に関わらず表示出来るよう修正
    '===============================================
    ' 機能概要：診断パラメータ（上下限）の操作 
    ' 返り値  ：なし
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Sub UpdateDiagParaSet()

        ' Loads the upper, lower and condition NumericUpDowns from GLB_ParaMenu ranges and
        ' GLB_user_data values. Each control's scaled value is also stored in the matching pre
        ' list as a snapshot of what was loaded.
        Dim IX As Integer = 0
        Dim step_value As Double = 0.0

        '上限値
        For IX = 0 To nudUpperList.Length - 1

            With Paras_UpperLimit(IX)

                'NUDの設定
                nudUpperList(IX).DecimalPlaces = GetDecimalPlaces(GLB_ParaMenu(.assortment, .no).IncreaseValue)

                step_value = GLB_ParaMenu(.assortment, .no).IncreaseValue
                ' The step is rounded to the shown decimal places so Increment matches the
                ' display. For example, a stored 0.1000001 with one place becomes 0.1.
                step_value = Math.Round(step_value, nudUpperList(IX).DecimalPlaces)
                nudUpperList(IX).Increment = CDec(step_value)
                ' Minimum and Maximum are set before Value, because a NumericUpDown rejects a
                ' Value outside its current range with an exception.
                nudUpperList(IX).Minimum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).min_data, step_value))
                nudUpperList(IX).Maximum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).max_data, step_value))
                preUpperList(IX) = GetScalingValue(GLB_user_data(.assortment, .no), step_value)
                nudUpperList(IX).Value = CDec(preUpperList(IX))

            End With

        Next

        '下限値
        For IX = 0 To nudLowerList.Length - 1

            ' Same setup as the upper limits, applied to the lower-limit controls and
            ' preLowerList.
            With Paras_LowerLimit(IX)

                'NUDの設定
                nudLowerList(IX).DecimalPlaces = GetDecimalPlaces(GLB_ParaMenu(.assortment, .no).IncreaseValue)

                step_value = GLB_ParaMenu(.assortment, .no).IncreaseValue
                step_value = Math.Round(step_value, nudLowerList(IX).DecimalPlaces)
                nudLowerList(IX).Increment = CDec(step_value)
                nudLowerList(IX).Minimum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).min_data, step_value))
                nudLowerList(IX).Maximum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).max_data, step_value))
                preLowerList(IX) = GetScalingValue(GLB_user_data(.assortment, .no), step_value)
                nudLowerList(IX).Value = CDec(preLowerList(IX))

            End With

        Next

        'スライダー
        For IX = 0 To nudConditionList.Length - 1

            ' Same setup again for the condition controls and preConditionList.
            With Paras_Condition(IX)

                'NUDの設定
                nudConditionList(IX).DecimalPlaces = GetDecimalPlaces(GLB_ParaMenu(.assortment, .no).IncreaseValue)

                step_value = GLB_ParaMenu(.assortment, .no).IncreaseValue
                step_value = Math.Round(step_value, nudConditionList(IX).DecimalPlaces)
                nudConditionList(IX).Increment = CDec(step_value)
                nudConditionList(IX).Minimum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).min_data, step_value))
                nudConditionList(IX).Maximum = CDec(GetScalingValue(GLB_ParaMenu(.assortment, .no).max_data, step_value))
                preConditionList(IX) = GetScalingValue(GLB_user_data(.assortment, .no), step_value)
                nudConditionList(IX).Value = CDec(preConditionList(IX))

            End With

        Next

    End Sub

#End Region

    '2015.11.04 FrmDiaと通信処理の重複をなくす
    '===============================================
    ' 機能概要：診断用データ受信
    ' 返り値  ：成否
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Function RcvDiagnosisData() As Boolean

        ' Reads diagnosis data for GLB_SignFacter entries 0 through GLB_SignFacterCount into each
        ' entry's Value.
        RcvDiagnosisData = False

        ' 調整診断
        '---------------------------------------------------------------------------------


        Dim data As Integer = 0

        Try
            Dim ix As Integer = Nothing
            For ix = 0 To GLB_SignFacterCount
                ' A return of 0 is treated as failure: a message is shown, False is returned, and
                ' later entries keep their old values, while earlier entries are already updated.
                If msd_cmd.MSDA_GetDiagnosisData(GLB_SignFacter(ix).FuncNo, data) = 0 Then
                    RcvDiagnosisData = False
                    MsgBox(rm.GetString("FrmDtrDiag_FrmDtrDiag_RcvDiagnosis_Failure_Msg"))
                    Exit Function
                End If

                GLB_SignFacter(ix).Value = data

                ' The value of a Type_Condition entry becomes PVT_MonitorValue, the bit field
                ' tested by DrawSlider and DispDiagMonitor. If several entries have this type, the
                ' last one read wins.
                If GLB_SignFacter(ix).Type = Type_Condition Then
                    PVT_MonitorValue = data
                End If
            Next

        Catch ex As Exception

        End Try

        RcvDiagnosisData = True

    End Function


    '2015.07.30 ユーザーパラ追加個所
    '===============================================
    ' 機能概要：調整用パラメータ受信
    ' 返り値  ：成否
    ' 機能説明：調整用で使用するパラメータをすべて対象とする
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Function RcvDiagnosisPara() As Boolean

        ' Receives every parameter in Paras_DiagPara from the device, then passes the list to
        ' PMT_SetUserUse. By the existing comment, one transfer fits (1024 - 16) \ 4 = 252
        ' entries.
        RcvDiagnosisPara = False

        '---------------------------------------------------------------------------------

        Try

            '1:ユーザー 以下Pmtはユーザー設定の場合
            '同時送信可能数：(1024 - 16（診断データの数だけ削除）) \ 4 転送情報数
            If MSDA_cmd.MSDA_RecvUserPara(Paras_DiagPara, True) = False Then
                ' A failed receive shows a message and returns False before PMT_SetUserUse runs.
                MsgBox(rm.GetString("bit16UserParaFailed").ToString, , rm.GetString("ParameterReception").ToString)
                Exit Function
            End If

            '読込後、アトリビュートＭの設定を受けた物をシステムに設定する

            pmt_Renamed.PMT_SetUserUse(Paras_DiagPara, True)

        Catch ex As Exception
            Exit Function
        End Try

        RcvDiagnosisPara = True

    End Function


    '2015.07.30 ユーザーパラ追加個所
    '===============================================
    ' 機能概要：調整用パラメータ送信
    ' 返り値  ：成否
    ' 機能説明：スライダの上下限などがユーザーパラメータ領域なので一緒に送る
    '         ：
    ' 備考    ：
    '         ：
    '---------------------------------------------------------------------------------
    Private Function SndDiagnosisPara() As Boolean

        ' Copies the edited control values into GLB_user_data, sends the Paras_DiagPara list in
        ' batches, and then marks the controls as saved. It returns True only when every step
        ' completes.
        Dim IX As Integer = 0
        Dim cnt As Integer = -1
        ' Prm(7) holds eight entries, indices 0 to 7, which is the batch size used below.
        Dim Prm(7) As Para
        SndDiagnosisPara = False
        Try

            ' All three control groups are written into GLB_user_data before any send starts.
            For IX = 0 To Paras_UpperLimit.Length - 1
                With Paras_UpperLimit(IX)
                    GLB_user_data(.assortment, .no) = GetTruthValue(nudUpperList(IX).Value, nudUpperList(IX).Increment)
                End With
            Next
            For IX = 0 To Paras_LowerLimit.Length - 1
                With Paras_LowerLimit(IX)
                    GLB_user_data(.assortment, .no) = GetTruthValue(nudLowerList(IX).Value, nudLowerList(IX).Increment)
                End With
            Next
            For IX = 0 To Paras_Condition.Length - 1
                With Paras_Condition(IX)
                    GLB_user_data(.assortment, .no) = GetTruthValue(nudConditionList(IX).Value, nudConditionList(IX).Increment)
                End With
            Next
            For IX = 0 To Paras_DiagPara.Length - 1
                GLB_SelretiaDoEvents()
                ' cnt is the last filled slot. When it reaches 7, the full batch of eight is sent
                ' and cnt resets to -1. For example, 19 parameters give two sends of 8 and leave
                ' cnt at 2.
                cnt += 1
                Prm(cnt).assortment = Paras_DiagPara(IX).assortment
                Prm(cnt).no = Paras_DiagPara(IX).no
                If cnt = 7 Then
                    If MSDA_cmd.MSDA_SendUserPara(Prm) = False Then
                        MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed").ToString, , rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString)
                        Exit Function
                    End If
                    cnt = -1
                End If
            Next
            ' A partial last batch is copied into an array of exactly cnt + 1 entries. In the
            ' 19-parameter example, that is 3 entries.
            If cnt > -1 Then
                Dim Prm2(cnt) As Para
                Array.Copy(Prm, Prm2, cnt + 1)
                If MSDA_cmd.MSDA_SendUserPara(Prm2) = False Then
                    MsgBox(rm.GetString("FrmPara_FrmPara_MnuUsrPrmSouShin_Click_16BitFailed").ToString, , rm.GetString("FrmPara_FrmPara_MnuSysPrmSouShin_Click_Send").ToString)
                    Exit Function
                End If
            End If

            ' Only after every send succeeds are the pre snapshots refreshed and the control
            ' backgrounds reset. After a failed send, both keep their earlier state.
            For IX = 0 To Paras_UpperLimit.Length - 1
                preUpperList(IX) = CDec(nudUpperList(IX).Value)
                nudUpperList(IX).BackColor = BackColor_Window
            Next

            For IX = 0 To Paras_LowerLimit.Length - 1
                preLowerList(IX) = CDec(nudLowerList(IX).Value)
                nudLowerList(IX).BackColor = BackColor_Window
            Next

            For IX = 0 To Paras_Condition.Length - 1
                preConditionList(IX) = CDec(nudConditionList(IX).Value)
                nudConditionList(IX).BackColor = BackColor_Window
            Next

        Catch ex As Exception
            Exit Function
        End Try
        SndDiagnosisPara = True

    End Function


#Region "モニタリングパネルに表示するユーザーパラメータの設定"

    '===============================================
    ' 機能概要：パラメータ値の変更
    ' 返り値  ：成否
    ' 機能説明：
    ' 備考    ：
    '---------------------------------------------------------------------------------
    Private Function CngPmtVal(ByVal IX As Integer, ByVal IY As Integer, ByRef V As Double, ByRef oV As Double) As Boolean

        ' Changes one parameter to V and returns True when a change was made. It returns False
        ' when the value is already V or when a write fails.
        Dim P1, P2 As Short
        Dim i As Integer

        ' Only the low byte of each index is kept; for example, IX = 300 gives P1 = 300 And 255 =
        ' 44.
        P1 = (IX And 255)
        P2 = (IY And 255)
        CngPmtVal = False

        ' With a port open, the current value is first read from the device, using the system or
        ' normal read depending on attribute 8. Without a port, oV is taken as the current value.
        If com.GLB_Port Then
            If pmt_Renamed.PMT_ChkAtr(P1, P2, 8) = True Then
                MSDA_cmd.MSDA_RecvOneSysPara(P1, P2)
            Else
                MSDA_cmd.MSDA_RecvOnePara(P1, P2)
            End If
        Else
            GLB_user_data(P1, P2) = oV
        End If
        ' If the value already equals V, nothing is written and the function returns False.
        If GLB_user_data(P1, P2) <> V Then
            ' The old value is kept in i so it can be restored if the write fails.
            i = GLB_user_data(P1, P2)

            ' Parameters with attribute 384 or 8 are not written, yet the function still reaches
            ' the True result.
            If pmt_Renamed.PMT_ChkAtr(P1, P2, 384) = True Then '制御ATR K7 K8 for pre to power M-ATR
            ElseIf pmt_Renamed.PMT_ChkAtr(P1, P2, 8) = True Then
            Else

                GLB_user_data(P1, P2) = V


                ' With a port, the value is written, then read back from the device. The status
                ' line and wait cursor track each stage.
                If com.GLB_Port Then
                    working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting").ToString, True)
                    If msd_cmd.MSD_check(True, rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing").ToString) Then
                        'Ｄ／Ｉ書き込み(１バイトパラメータ)
                        If MSDA_cmd.MSDA_SendOnePara(P1, P2) Then
                            working(rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading").ToString, True)
                            '再設定_パラメタを調整モードでＤ／ＩＦ更新 
                            MSDA_cmd.MSDA_RecvOnePara(P1, P2)
                            working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Change").ToString, False)

                        Else
                            ' A failed write restores the old value in GLB_user_data and returns
                            ' False.
                            GLB_user_data(P1, P2) = i
                            working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                            Exit Function
                        End If
                    Else
                        ' When MSD_check fails, the old value is likewise restored and False is
                        ' returned.
                        GLB_user_data(P1, P2) = i
                        working(rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString, False)
                        Exit Function
                    End If
                End If
            End If

            CngPmtVal = True

        End If

    End Function

#End Region

#Region "タイマーの処理"

    ''' <summary>
    ''' Arms TimReDisp. Its tick disables the timer again, so several calls before one tick result
    ''' in a single redraw.
    ''' </summary>
    Private Sub RepaintPA()
        TimReDisp.Enabled = True
    End Sub

    ''' <summary>
    ''' Polls diagnosis data, then re-arms itself. The early exits for a hidden form, closing, or an
    ''' error leave the timer stopped.
    ''' </summary>
    Private Sub TimPolling_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimPolling.Tick

        'タイマーのインターバルを変更するため停止
        TimPolling.Enabled = False

        If Me.Visible = False Then
            Exit Sub
        End If

        '----------------------------------------------------
        ' workの優先度を最高にしたため
        ' ポーリングが仕事の邪魔してるとき
        ' ここで仕事（フォームの操作）に対しDo Eventsを呼ぶ
        '----------------------------------------------------
        System.Windows.Forms.Application.DoEvents()

        If Panaterm.IsCloseGoing(TimPolling) Then
            Exit Sub
        End If

        If GLB15.ErrorClose Then Exit Sub

        'もし、他フォームが通信中ならばタイマーを再起動してExit
        If com.COM_IsLock() Then
            ' While another form holds the COM lock, the poll is retried after 3000 ms and no data
            ' is read.
            TimPolling.Interval = 3000
            TimPolling.Enabled = True
            Exit Sub
        End If

        '2020.11.16 DGVではなくDrawnPAに描画する
        If RcvDiagnosisData() Then
            ' Redraws only when the receive reports success.
            RepaintPA()
        End If

        ' Normal polling uses 1000 ms. Disabling and then enabling the timer restarts its interval
        ' count.
        TimPolling.Interval = 1000
        TimPolling.Enabled = False
        TimPolling.Enabled = True

    End Sub


    '2015.10.16 DgvSliderではなくDrawnPAにて描画する
    '===============================================
    ' 機能概要：描画タイマーの処理
    ' 返り値  ：
    ' 機能説明：
    ' 備考    ：
    '         ：
    '---------------------------------------------------------------------------------
    Private Sub TimReDisp_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimReDisp.Tick

        'タイマーのインターバルを変更するため停止
        TimReDisp.Enabled = False

        ' Draws only while LoadFlg is set and the form is not disposed. An exception ends the
        ' pass, and the timer stays off until the next RepaintPA.
        If LoadFlg Then
            If Me.IsDisposed = False Then
                Try
                    'スライダー
                    DispDiagSlider()

                    'モニタ表示
                    DispDiagMonitor()

                Catch ex As Exception

                End Try
            End If
        End If
    End Sub


    '===============================================
    ' 機能概要：ユーザーパラメータの読込み
    ' 返り値  ：
    ' 機能説明：
    ' 備考    ： デリゲートとしての処理に必要
    '---------------------------------------------------------------------------------
    Private Sub ShowData()
        ' Defers the parameter load to the TimShowData tick instead of doing it at the call site.
        TimShowData.Enabled = True

    End Sub

    Private Sub TimShowData_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimShowData.Tick

        'タイマーのインターバルを変更するため停止
        TimShowData.Enabled = False

        ' With no com.PTM, nothing is loaded and the timer stays off.
        If com.PTM = Nothing Then
            Exit Sub
        End If

        'ユーザーパラ受信
        RcvDiagnosisPara()

        UpdateDiagParaSet()
        ' LoadFlg is cleared while CheckActiveFunc runs, so a TimReDisp tick in that window draws
        ' nothing. It is set again before the repaint.
        LoadFlg = False
        CheckActiveFunc()

        LoadFlg = True

        '2020.11.16 DGVではなくDrawnPAに描画する
        RepaintPA()

    End Sub


#End Region

#Region "ウィンドウに表示するユーザーパラメータの設定"

    '==============================================
    ' 機能概要：画面キャプチャ用
    ' 返り値  ：なし
    ' 機能説明：
    ' 備考    ：
    '         ：
    '---------------------------------------------------------------------------------
    Private Sub TimScrCap_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimScrCap.Tick

        'タイマーのインターバルを変更するため停止
        TimScrCap.Enabled = False
        ' Captures the screen using the form's current size, position and window state, once per
        ' arming of TimScrCap.
        GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)

    End Sub

#End Region

#Region "ComManager用"

    Public Sub ConnectError()

        ' Stops polling, redraw and capture after a connection error. TimShowData is not touched
        ' here.
        TimPolling.Enabled = False

        TimReDisp.Enabled = False
        TimScrCap.Enabled = False

    End Sub

    Public Sub ConnectResume()
        ' Runs the same reload sequence as TimShowData_Tick, without the com.PTM check, and then
        ' restarts polling.
        Call RcvDiagnosisPara()

        UpdateDiagParaSet()
        LoadFlg = False
        CheckActiveFunc()

        LoadFlg = True

        RepaintPA()
        TimPolling.Enabled = True
    End Sub

    Public Sub ConnectEnd()
        Me.Close()
    End Sub
#End Region

#Region "開発用機能"
    ''' <summary>
    ''' Shows msg on the status line unless it is empty. It switches to the wait cursor when SW is
    ''' True and back to the default cursor otherwise.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If
        If SW = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub
#End Region

    Private Sub ToolTip1_Popup(ByVal sender As Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Suppresses tooltips for disabled controls. If the associated window is not a
            ' Control, the cast fails and the exception is ignored, so the tooltip shows.
            If CType(e.AssociatedWindow, Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Geometry of one drawn element. DrawSlider uses pos_top and pos_bottom as vertical text
    ''' positions, disp_flg to choose whether to draw, and col_sel to pick the colour.
    ''' </summary>
    Private Structure Coordinate

        Public pos_top As Short '上左
        Public pos_bottom As Short '下右
        Public pos_left As Short
        Public pos_right As Short
        Public disp_flg As Boolean
        Public col_sel As E_Col

        '===============================================
        ' 機能概要：コンストラクタで初期化
        ' 返り値  ：コンストラクタであり返り値なし
        ' 機能説明：
        ' 備考    ：
        '---------------------------------------------------------------------------------
        Public Sub Initialize()
            ' Resets the element to zero coordinates, black and hidden.
            pos_top = 0
            pos_bottom = 0
            pos_left = 0
            pos_right = 0
            col_sel = E_Col.Black
            disp_flg = False
        End Sub

    End Structure

    ''' <summary>
    ''' Layout of one slider: overall size, line and circle sizes, and the Coordinate elements that
    ''' DrawSlider draws.
    ''' </summary>
    Private Structure SliderDrowItem

        Public Width As Short
        Public Height As Short
        Public pen_width As Short
        Public line_width As Short
        Public circle_width As Short
        Public circle_line As Short
        Public x_margin As Short
        Public y_margin As Short

        Public H_line_Ref As Coordinate    '上左
        Public H_line_Upp As Coordinate    '上左
        Public H_line_Low As Coordinate    '上左

        Public V_line_Ctr As Coordinate '上左

        Public posTop As Short
        Public posBtm As Short
        Public lenHieght As Short
        Public lenHalf As Short
        Public posHalf As Short

        Public Pos_Text As Short '文字列

        Public Circle As Coordinate
        Public Limit As Coordinate

        Public x_shift As Short

        '===============================================
        ' 機能概要：コンストラクタ
        ' 返り値  ：コンストラクタであり返り値なし
        ' 機能説明：
        ' 備考    ：
        '---------------------------------------------------------------------------------
        Public Sub Initialize(ByVal W As Short, ByVal H As Short)

            ' Sets only the size, the element resets and the fixed line, circle and margin sizes.
            ' Fields such as posTop, lenHalf, Pos_Text and x_shift are not assigned here.
            Width = W
            Height = H

            '2015.10.15 初期化
            H_line_Ref.Initialize()
            H_line_Upp.Initialize()
            H_line_Low.Initialize()
            V_line_Ctr.Initialize()
            Circle.Initialize()
            Limit.Initialize()

            x_margin = 2
            y_margin = 2

            pen_width = 1

            line_width = 4
            circle_width = 12
            circle_line = 3

        End Sub

    End Structure

End Class
End Namespace
