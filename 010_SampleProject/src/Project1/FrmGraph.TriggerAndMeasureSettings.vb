' Reads the trigger, sampling and measured-item settings from the form's controls and grids into a
' WGD.MesCond record, and drives the instrument commands that set or fetch them. SetTrigerSub and
' GetTrigerSub wrap their work in working(True, False) and working(False, False), which disable
' and then re-enable the menus, buttons, grids and sampling controls while a command runs. Both
' also switch ConvertMesItm to PVT_CngVerType.Convertf at the start and pass the saved
' GLB_CngVerFlg back on several failure paths. SetTrigerSub calls get_trg and get_mes_item to fill
' WGD.GLB_WaveMC, takes MSD_Lock, sends the measured items and triggers, then reads them back and
' redraws the grids. The small wrappers commit grid edits and gate each command on MSD_check.
Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    ''/* ******************************************************************************************************************/
    ''/*  サブルーチン機能：                                                                               */
    ''/*  　画面上のトリガ・サンプリング条件を取得してMC以下にセットする                                                     */
    ''/*  引数：MC  (I/O)  WGD.MesCond                                                                     */
    ''/* ******************************************************************************************************************/
    Private Sub get_trg(ByRef MC As WGD.MesCond)
        ' Fills MC from the screen in a fixed order: sampling time and unit, Trg_Setting rows 0 to
        ' 3, then Sub_Setting rows A and B, and finally passes MC to gh_open.set_scale. RowNo
        ' selects the Sub_Setting row, and ParenPos holds the number of characters before the
        ' first "(" in a level cell.
        Dim RowNo As Int16
        Dim ParenPos As Int16

        ' The slider is read inverted as Maximum + Minimum - Value. With Minimum 1, Maximum 10 and
        ' Value 3, the sample time is 8. In either mode the result is capped at GLB_SampleLimit.
        If Not ModeA6Extention Then
            MC.sample_time = CShort(SldSmp.Maximum + SldSmp.Minimum - SldSmp.Value)
            If MC.sample_time > GLB_SampleLimit Then
                MC.sample_time = CShort(GLB_SampleLimit)
            End If
        Else
            ' In the ModeA6Extention mode the sample time comes from the Tag of nudSampling, not
            ' from its displayed Value.
            MC.sample_time = CShort(nudSampling.Tag)
            If MC.sample_time > GLB_SampleLimit Then
                MC.sample_time = CShort(GLB_SampleLimit)
            End If
        End If

        ' sample_unit is overwritten only when GLB_SampleUnit is positive; otherwise MC keeps the
        ' unit it already had.
        If GLB_SampleUnit > 0 Then
            MC.sample_unit = GLB_SampleUnit
        End If

        ' A cell still in edit mode has not yet pushed its text into Value, so the edited text is
        ' copied in by hand before the grids are read. The Nothing check covers the empty
        ' CurrentCell case noted for Mono.
        If Trg_Setting.CurrentCell IsNot Nothing AndAlso Trg_Setting.CurrentCell.IsInEditMode Then    'Mono では行を足しても CurrentCell が空のことがある
            Trg_Setting.CurrentCell.Value = Trg_Setting.CurrentCell.EditedFormattedValue
        End If
        If Sub_Setting.CurrentCell IsNot Nothing AndAlso Sub_Setting.CurrentCell.IsInEditMode Then    'Mono では行を足しても CurrentCell が空のことがある
            Sub_Setting.CurrentCell.Value = Sub_Setting.CurrentCell.EditedFormattedValue
        End If

        ' Column 1 of Trg_Setting rows 0 to 2, plus row 3 when GLB_TrigAverageDisp is set, holds
        ' combo texts. GetCmbValue2Index turns each text into an index from the list chosen by its
        ' first argument (0, 1, 2 and 6 here). When averaging is hidden, its index is forced to 0.
        MC.triger_position = GetCmbValue2Index(0, Trg_Setting.Rows(0).Cells(1).Value)
        MC.single_triger = GetCmbValue2Index(1, Trg_Setting.Rows(1).Cells(1).Value)
        MC.triger_condition = GetCmbValue2Index(2, Trg_Setting.Rows(2).Cells(1).Value)
        If GLB_TrigAverageDisp Then
            MC.triger_averageing = GetCmbValue2Index(6, Trg_Setting.Rows(3).Cells(1).Value)
        Else
            MC.triger_averageing = 0
        End If

        ''/*   トリガA */
        RowNo = 0
        ' Trigger A uses column 1 for the object item, 2 for the filter, 3 for the level, 5 for
        ' the slope and 6 for the delay. The True flag here, versus False for row B, is the only
        ' difference in how the two objects are looked up.
        MC.triger_object_A = GetCmbGrpMsrItmValue2NoCond(Sub_Setting.Rows(RowNo).Cells(1).Value, True)
        MC.triger_filter_A = GetCmbValue2Index(3, Sub_Setting.Rows(RowNo).Cells(2).Value)
        ' InStr returns 0 when there is no "(", which makes ParenPos -1; it is then widened to the
        ' full text length. For "1.5(V)", InStr gives 4, ParenPos is 3 and Mid takes "1.5".
        ParenPos = InStr(Sub_Setting.Rows(RowNo).Cells(3).Value, "(") - 1
        ' An empty level cell sets triger_level_A to 0 without any lookup.
        If Sub_Setting.Rows(RowNo).Cells(3).Value Is Nothing Then
            MC.triger_level_A = 0
        Else
            If ParenPos < 0 Then
                ParenPos = Sub_Setting.Rows(RowNo).Cells(3).Value.ToString().Length
            End If
            ' The text before "(" is tried three ways in order: as a decimal number, as hex digits
            ' behind "&H", and last as a combo entry of list 1. Decimal wins, so "10" is ten,
            ' while "FF" is not numeric and falls through to the hex branch.
            If IsNumeric(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)) Then
                ' Decimal levels are converted by GetTruthValue using the item's Scaling. When
                ' GLB_MatchFrameType.WFG is set and the item is a "[V]" item with Scaling 1, the
                ' frame's scale is multiplied in. That result is rounded half away from zero
                ' before CInt, so 2.5 becomes 3 rather than the 2 that CInt's round-to-even alone
                ' would give.
                Dim ItmIdxA As Integer = GetCmbGrpMsrItmNo2Index(MC.triger_object_A)
                If GLB_MatchFrameType.WFG AndAlso GLB_GrpMsrItm(ItmIdxA).Unit = "[V]" AndAlso GLB_GrpMsrItm(ItmIdxA).Scaling = 1 Then
                    MC.triger_level_A = CInt(Math.Round(GetTruthValue(CDbl(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)), GLB_GrpMsrItm(ItmIdxA).Scaling * GLB_MatchFrame.scale), MidpointRounding.AwayFromZero))
                Else
                    MC.triger_level_A = CInt(GetTruthValue(CDbl(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)), GLB_GrpMsrItm(ItmIdxA).Scaling))
                End If
            ElseIf IsNumeric("&H" & Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)) Then
                ' Val reads the "&H" prefix as hexadecimal, so "FF" gives 255.
                MC.triger_level_A = CInt(Val("&H" & Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)))
            Else
                MC.triger_level_A = GetCmbValue2Index(1, Sub_Setting.Rows(RowNo).Cells(3).Value)
            End If
        End If
        MC.triger_slope_A = GetCmbValue2Index(4, Sub_Setting.Rows(RowNo).Cells(5).Value)
        ' CShort throws if the delay text is not numeric.
        MC.triger_delay_A = CShort(Sub_Setting.Rows(RowNo).Cells(6).Value)

        ''/*   トリガB */
        RowNo = 1
        ' Trigger B repeats the same parsing on row 1, passing False to the object lookup.
        MC.triger_object_B = GetCmbGrpMsrItmValue2NoCond(Sub_Setting.Rows(RowNo).Cells(1).Value, False)
        MC.triger_filter_B = GetCmbValue2Index(3, Sub_Setting.Rows(RowNo).Cells(2).Value)
        ParenPos = InStr(Sub_Setting.Rows(RowNo).Cells(3).Value, "(") - 1
        If Sub_Setting.Rows(RowNo).Cells(3).Value Is Nothing Then
            MC.triger_level_B = 0
        Else
            If ParenPos < 0 Then
                ParenPos = Sub_Setting.Rows(RowNo).Cells(3).Value.ToString().Length
            End If
            If IsNumeric(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)) Then
                Dim ItmIdxB As Integer = GetCmbGrpMsrItmNo2Index(MC.triger_object_B)
                If GLB_MatchFrameType.WFG AndAlso GLB_GrpMsrItm(ItmIdxB).Unit = "[V]" AndAlso GLB_GrpMsrItm(ItmIdxB).Scaling = 1 Then
                    MC.triger_level_B = CInt(Math.Round(GetTruthValue(CDbl(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)), GLB_GrpMsrItm(ItmIdxB).Scaling * GLB_MatchFrame.scale), MidpointRounding.AwayFromZero))
                Else
                    MC.triger_level_B = CInt(GetTruthValue(CDbl(Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)), GLB_GrpMsrItm(ItmIdxB).Scaling))
                End If
            ElseIf IsNumeric("&H" & Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)) Then
                MC.triger_level_B = CInt(Val("&H" & Mid(Sub_Setting.Rows(RowNo).Cells(3).Value, 1, ParenPos)))
            Else
                MC.triger_level_B = GetCmbValue2Index(1, Sub_Setting.Rows(RowNo).Cells(3).Value)
            End If
        End If
        MC.triger_slope_B = GetCmbValue2Index(4, Sub_Setting.Rows(RowNo).Cells(5).Value)
        MC.triger_delay_B = CShort(Sub_Setting.Rows(RowNo).Cells(6).Value)

        ' Called only after every trigger field of MC has been filled.
        gh_open.set_scale(MC)
    End Sub

    ''/* ******************************************************************************************************************/
    ''/*  サブルーチン機能：                                                                               */
    ''/*  　波形メモリに取り込む測定項目を取得してMC以下にセットする                                                     */
    ''/*  引数：MC  (I/O)  WGD.MesCond                                                                     */
    ''/* ******************************************************************************************************************/
    Private Sub get_mes_item(ByRef MC As WGD.MesCond)
        ' Clears every MesReq and MesNo slot first. The slots are then filled either from the
        ' three option buttons in single-wave mode or from the selected GLB_GrpMsrItm entries in
        ' multi-wave mode.
        Dim i As Int16
        Dim ItmNo As Int16

        For i = LBound(MC.MesReq) To UBound(MC.MesReq)
            MC.MesReq(i) = False
            MC.MesNo(i) = 0
        Next i

        If Not GLB_MultiWave Then
            ' The option buttons map out of order: OptItem(0) drives slot 3, OptItem(1) slot 1 and
            ' OptItem(2) slot 2. mes_item receives the index of the last checked button and is
            ' left unchanged if none is checked.
            MC.MesReq(3) = OptItem(0).Checked
            MC.MesReq(1) = OptItem(1).Checked
            MC.MesReq(2) = OptItem(2).Checked
            For i = 0 To 2
                If OptItem(i).Checked Then
                    MC.mes_item = i
                End If
            Next i
        End If

        ' Selected items are packed into consecutive slots from 0 in GLB_GrpMsrItm order. For
        ' example, if items 2 and 5 are selected, their ShingouNo values land in slots 0 and 1.
        If GLB_MultiWave Then
            i = 0
            For ItmNo = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(ItmNo).Selected Then
                    MC.MesNo(i) = GLB_GrpMsrItm(ItmNo).ShingouNo
                    MC.MesReq(i) = True
                    i = i + 1
                End If
            Next ItmNo
            MC.mes_item = 0
        End If
    End Sub

    ''/* *******************************************************************************************************************/
    ''/*  サブルーチン機能：                                                                               */
    ''/*  　指令命令を送るべく，メニュー部の不活性化と繰り返し対応・停止処理                                                     */
    ''/*  引数：SW  (I/ )  Boolean  不活性化はTrue,回復はFalseを設定						*/
    ''/* ******************************************************************************************************************/
    ''/*  サブルーチン機能：作業中ロックサブルーチン
    Private Sub working(ByRef SW As Boolean, ByRef BothOff As Boolean)
        ' SW True locks the UI for a running command and False restores it. BothOff True keeps Off
        ' disabled in both cases. When the form is hidden, nothing is changed.
        Dim i As Integer
        Dim j As Integer
        Dim IsRunFlg As Boolean

        ''/*  サブルーチン機能：作業中ロックサブルーチン
        If Me.Visible = False Then Exit Sub

        ' Off is enabled only while locked. When com.PTM is 0, the measuring and trigger controls
        ' stay disabled whatever SW is.
        Off.Enabled = SW And (BothOff = False)
        If com.PTM = 0 Then
            Mesure.Enabled = False
            Me.MnuSokuTei.Enabled = False
        Else
            Mesure.Enabled = Not SW
            Me.MnuSokuTei.Enabled = Not SW
        End If

        ' IsRunFlg decides whether printing is offered. It becomes Not SW once a valid slot is
        ' found in WGDAT (0 to 18) or in the reference sets. While locking it is therefore always
        ' False, and after an unlock it stays False when no data is valid.
        IsRunFlg = False
        For j = 0 To 18
            If WGD.WGDAT(j).DataValid = True Then IsRunFlg = Not SW : Exit For

            For i = 0 To 9
                If WGD.WGDATRef(i, j).DataValid = True Then IsRunFlg = Not SW : Exit For
            Next i
        Next j


        FileLoad.Enabled = Not SW
        ToRef.Enabled = Not SW
        DelRef.Enabled = Not SW

        If com.PTM = 0 Then
            TrigerSet.Enabled = False
            TrigerGet.Enabled = False
            MesureGet.Enabled = False
        Else
            TrigerSet.Enabled = Not SW
            TrigerGet.Enabled = Not SW
            MesureGet.Enabled = Not SW
        End If

        Save.Enabled = Not SW
        Print.Enabled = IsRunFlg

        ' Refresh paints the new enabled states at once, before the caller carries on with its
        ' command.
        Me.Refresh()

        MnuYomiDashi.Enabled = Not SW
        MnuKeKKaYomiDashi.Enabled = Not SW
        MnuZyouKenYomiDashi.Enabled = Not SW
        MnuKeKKaPrmYomiDashi.Enabled = Not SW
        MnuHoZon.Enabled = Not SW
        MnuKeKKaHoZon.Enabled = Not SW
        MnuZyouKenHoZon.Enabled = Not SW
        MnuKeKKaPrmHoZon.Enabled = Not SW
        g_print.Enabled = IsRunFlg

        SanSyouTenSou.Enabled = Not SW
        For i = 0 To OmakaseButton.Length - 1
            OmakaseButton(i).Enabled = Not SW
        Next

        BtnDefault.Enabled = Not SW
        ChkRegist.Enabled = Not SW
        ' pMeasure_Select mirrors the unlocked state and also sets the look of column 0 of
        ' Measuring_Select: underlined blue when usable, plain black when locked.
        pMeasure_Select = Not SW

        For i = 0 To Measuring_Select.RowCount - 1
            ' Each pass assigns a new Font, so the previous one is disposed unless it is the
            ' grid's own Font object.
            Dim OldFont As System.Drawing.Font = Measuring_Select.Rows(i).Cells(0).Style.Font
            If pMeasure_Select Then
                Measuring_Select.Rows(i).Cells(0).Style.Font = New System.Drawing.Font(Measuring_Select.Font.FontFamily, Measuring_Select.Font.Size, System.Drawing.FontStyle.Underline)
                Measuring_Select.Rows(i).Cells(0).Style.ForeColor = System.Drawing.Color.MediumBlue
            Else
                Measuring_Select.Rows(i).Cells(0).Style.Font = New System.Drawing.Font(Measuring_Select.Font.FontFamily, Measuring_Select.Font.Size, System.Drawing.FontStyle.Regular)
                Measuring_Select.Rows(i).Cells(0).Style.ForeColor = System.Drawing.Color.Black
            End If
            If OldFont IsNot Nothing AndAlso OldFont IsNot Measuring_Select.Font Then
                OldFont.Dispose()
            End If
        Next
        ' Unlocking a grid clears ReadOnly, so label column 0 is made read-only again each time.
        ' In Sub_Setting, the filter column is locked for items without a filter, and both filter
        ' and level are locked when the item is unknown (index below 0). Column 4 always stays
        ' read-only.
        Trg_Setting.ReadOnly = SW
        If Trg_Setting.ReadOnly = False Then
            For i = 0 To Trg_Setting.RowCount - 1
                Trg_Setting.Rows(i).Cells(0).ReadOnly = True
            Next
        End If
        Sub_Setting.ReadOnly = SW
        If Sub_Setting.ReadOnly = False Then
            For i = 0 To Sub_Setting.RowCount - 1
                Sub_Setting.Rows(i).Cells(0).ReadOnly = True
                Dim k As Integer = GetCmbGrpMsrItmValue2Index(Sub_Setting.Rows(i).Cells(1).Value)
                If k >= 0 Then
                    If GLB_GrpMsrItm(k).Filter = False Then
                        Sub_Setting.Rows(i).Cells(2).ReadOnly = True
                    End If
                Else
                    Sub_Setting.Rows(i).Cells(2).ReadOnly = True
                    Sub_Setting.Rows(i).Cells(3).ReadOnly = True
                End If
                Sub_Setting.Rows(i).Cells(4).ReadOnly = True
            Next
        End If
        SldSmp.Enabled = Not SW
        nudSampling.Enabled = Not SW
    End Sub

    Private Sub ClearComment()

        ' Only clears the loaded-from-file flag; nothing else is reset here.
        If PVT_FileDataLoaded Then
            PVT_FileDataLoaded = False
        End If

    End Sub


    Private Sub SokuTei()

        Dim i As Integer

        ' EndEdit commits any pending grid edit so the checks below see the current values.
        Trg_Setting.EndEdit()
        Sub_Setting.EndEdit()

        ' Both trigger rows need an object in column 1; an empty one shows the message and aborts.
        ' In VB a Nothing value compares equal to "", so an unset cell is caught too.
        For i = 0 To 1
            If Sub_Setting.Rows(i).Cells(1).Value = "" Then
                MsgBox(rm.GetString("FrmGraph_FrmGraph_NotDefinedErrorCasus").ToString)
                Exit Sub
            End If
        Next i

        ' Once MSD_check passes, the X multiplier of WGDAT slot 0 is recorded and the cancel flag
        ' is cleared before SokuTeiSub runs.
        If MSD_check(True, rm.GetString("FrmGraph_FrmGraph_SokuTei_Measurement").ToString) Then

            RangeNow_multix = WGD.WGDAT(0).MultX
            pCmdMesCancel = False

            SokuTeiSub()

        End If

    End Sub

    Private Sub DelRefData()
        ' Counts the reference slots that hold at least one measurement; with none, the delete
        ' dialog is not shown.
        Dim Cnt As Int32   '' 回数
        Dim i As Int16

        Cnt = 0
        For i = LBound(WGD.GLB_WaveMCRef) To UBound(WGD.GLB_WaveMCRef)
            If WGD.GLB_WaveMCRef(i).SokuteiNum > 0 Then Cnt = Cnt + 1
        Next i
        If Cnt = 0 Then Exit Sub

        ' The dialog is modal and disposed right after it closes. GLB_OK then decides whether the
        ' graph is redrawn.
        FrmGraphDelete.ShowDialog()
        FrmGraphDelete.Dispose()

        If GLB_OK Then
            ResrveDrawGraph(False, False)
        End If

    End Sub


    Private Sub SetTriger()

        ' Edits are committed before MSD_check so that get_trg, reached through SetTrigerSub,
        ' reads the committed cell values.
        Trg_Setting.EndEdit()
        Sub_Setting.EndEdit()

        If MSD_check(True, rm.GetString("FrmGraph_FrmGraph_SokuTei_Measurement").ToString) Then
            SetTrigerSub()
        End If

    End Sub

    Private Sub GetTriger()

        If MSD_check(True, rm.GetString("FrmGraph_FrmGraph_SokuTei_Measurement").ToString) Then
            GetTrigerSub()
        End If

    End Sub

    Private Sub GetMeasure()
        If MSD_check(True, rm.GetString("FrmGraph_FrmGraph_SokuTei_Measurement").ToString) Then
            GetMeasureSub()
        End If
    End Sub


    ''/* ******************************************************************************************************************/
    ''/*  サブルーチン機能：                                                                               */
    ''/*  　トリガ・測定条件設定処理                                                     */
    ''/*  引数：                                                                     */
    ''/*  戻り値：  無し							                                */
    ''/* *******************************************************************************************************************/
    Private Sub SetTrigerSub()

        ' SyusyokuNum and TrgSyusyokuNum receive status codes from the send calls, and any
        ' non-zero value is treated as failure.
        Dim i As Int16   ''/* For ﾙｰﾌﾟｶｳﾝﾀ */
        Dim CngFlg As Boolean
        Dim SyusyokuNum As Byte
        Dim TrgSyusyokuNum As Int16

        ''/*   作業中のメニュー不活性化                                                     */
        CngFlg = GLB_CngVerFlg
        ' The conversion mode and the UI lock are set before the grids are read. Every exit path
        ' below calls working(False, False).
        Call ConvertMesItm(PVT_CngVerType.Convertf)
        Call working(True, False)

        ''/*   画面上の設定値を取得                                                     */
        get_trg(WGD.GLB_WaveMC)  '' トリガーとサンプリングの条件を取得してGLB_WaveMC以下にセットする

        get_mes_item(WGD.GLB_WaveMC)  '' 波形メモリに取り込む測定条件を取得して GLB_WaveMC以下にセットする

        ' If the lock is refused, nothing has been sent yet, so only the conversion mode and the
        ' UI are restored.
        If Not MSD_Lock(True) Then  '' モニタリングタスクに割り込んでモード設定を行うための前処理として呼び出し

            ''/*   設定エラー出力                                                                               */

            ''/*   作業中のメニュー回復                                                     */
            Call ConvertMesItm(CngFlg)
            Call working(False, False)

            Exit Sub
        End If

        ' The frame-type check runs while the lock is held and before any item is sent. In the
        ' following test, Or evaluates left to right, so the call fills SyusyokuNum before it is
        ' compared.
        Call ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.WaveFormGraphics)  ''/* 測定フレーム機種整合チェック */

        ''/*   計測器へ測定条件設定                                          */
        If Not MSD_SendMesItem(SyusyokuNum) Or SyusyokuNum <> 0 Then

            ''/*   設定エラー出力                                                                               */

            ''/*   作業中のメニュー回復                                                     */
            Call ConvertMesItm(CngFlg)
            ' From here on the lock is held, so each failure path also releases it with
            ' MSD_Lock(False) and then reports the error.
            Call working(False, False)

            Void = MSD_Lock(False)
            MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
            Exit Sub
        End If

        ' Only the first visible, selected digital item is sent, by its channel, because Exit For
        ' stops after it. If no such item exists, no digital item is sent.
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).Visible = True And GLB_GrpMsrItm(i).Selected = True Then
                If GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    If Not MSD_SendDigitalMesItem(GLB_GrpMsrItm(i).Ch, SyusyokuNum) Or SyusyokuNum <> 0 Then
                        ''/*   設定エラー出力                                                                               */

                        ''/*   作業中のメニュー回復                                                     */
                        Call ConvertMesItm(CngFlg)
                        Call working(False, False)

                        Void = MSD_Lock(False)
                        MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
                        Exit Sub
                    End If
                    Exit For
                End If
            End If
        Next i

        ' Items are read back from the instrument, and a result of 0 counts as failure.
        If MSD_RecvMesItem() = 0 Then

            '/*   作業中のメニュー回復                                                     */
            Call ConvertMesItm(CngFlg)
            Call working(False, False)

            Void = MSD_Lock(False)
            MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
            Exit Sub
        End If

        If MSD_RecvDigitalMesItem() = 0 Then

            '/*   作業中のメニュー回復                                                     */
            Call ConvertMesItm(CngFlg)
            Call working(False, False)

            Void = MSD_Lock(False)
            MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
            Exit Sub
        End If

        ' DispGrid redraws from the read-back items before the triggers are sent.
        Call DispGrid()

        ''/*   計測器へトリガ設定                                                     */
        If MSD_SendTrigerPlural(WGD.GLB_WaveMC, TrgSyusyokuNum) = True Then


            ''/*   トリガ設定エラーならモードロック返却                                                     */
            If TrgSyusyokuNum Then

                '/*   作業中のメニュー回復                                                     */
                Call com.COM_UnLock(4)
                ' Trigger-stage failures release through com.COM_UnLock(4) and MSDA_Lock(False)
                ' rather than MSD_Lock(False), and ConvertMesItm is not restored on these paths. A
                ' non-zero TrgSyusyokuNum counts as True.
                Void = MSDA_Lock(False)
                Call working(False, False)
                MsgBox(rm.GetString("FrmGraph_FrmGraph_SetTrigerSub_CantSet").ToString, MsgBoxStyle.OkOnly, rm.GetString("SetTrigerError").ToString)

                Exit Sub
            End If

            ''/*   トリガ条件取得 ＆ 表示                                                     */
            If MSD_RecvTrigerPlural(WGD.GLB_WaveMC) Then
            End If

            ''/*   計測器より測定条件とトリガ条件を取得したあとの処理                                                     */
            ''/*   トリガ・測定条件表示                                                     */
            DispTrgGrid()  '' トリガー画面を表示
            ' Both grids are redrawn from GLB_WaveMC whether or not MSD_RecvTrigerPlural
            ' succeeded, since its result is not checked.
            DispSubGrid()  '' 測定項目選択画面を表示

            ''/*   終了メッセージ出力                                                     */
            Panaterm.UpdStat(rm.GetString("SetTrigerFinished").ToString)

            '/*   作業中のメニュー回復                                                     */
            Void = MSDA_Lock(False)
            Call working(False, False)

        Else

            ''/*   中断メッセージ出力 ＆ モードロック返却                                                     */
            Panaterm.UpdStat(rm.GetString("SetTrigerInterrupted").ToString)
            ' When MSD_SendTrigerPlural returns False, the same COM_UnLock(4) and MSDA_Lock(False)
            ' pair releases the locks before the UI is restored.
            Call com.COM_UnLock(4)
            Void = MSDA_Lock(False)

            '/*   作業中のメニュー回復                                                     */
            Call working(False, False)

        End If

    End Sub

    ''/* サブルーチン機能：                                                                               */
    ''/*  　測定条件，トリガ条件を取得・更新                                                                               */
    ''/* 引数：                                                                     */
    ''/* 戻り値：  無し							                                */
    Private Sub GetTrigerSub()

        ' Reads the items and then the triggers from the instrument without sending anything and
        ' without taking MSD_Lock here. A successful trigger read also clears all captured and
        ' reference waveform data.
        Dim CngFlg As Boolean

        ''/*   作業中のメニュー不活性化                                                     */
        CngFlg = GLB_CngVerFlg
        Call ConvertMesItm(PVT_CngVerType.Convertf)
        Call working(True, False)

        Call ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.WaveFormGraphics)  ''/* 測定フレーム機種整合チェック */

        ''/*   計測器情報読込                                                     */
        Panaterm.UpdStatFix(rm.GetString("MesItemGetting").ToString)

        ''/*   計測器測定条件取得 ＆ 表示                                                     */
        If MSD_RecvMesItem() Then
            ' The item read succeeded. A failed digital read restores the conversion mode, shows
            ' the error and unlocks the UI.
            If MSD_RecvDigitalMesItem() = False Then


                ''/*   測定条件取得エラーならモードロック返却                                                     */

                '/*   作業中のメニュー回復                                                     */
                Call ConvertMesItm(CngFlg)
                MsgBox(rm.GetString("GetMesItemFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("GetMesItemError").ToString)
                Call working(False, False)
                Exit Sub
            Else
                DispGrid()

                ''/*   計測器情報読込終了                                                     */
                Call LoadCmbGrpMsrItm(SelectObject, 1, 1, 1, GrpMsrItmSyurui.AnalogSignal)
                If SelectObject.Items.Count > 0 Then
                    SelectObject.SelectedIndex = 0
                End If

                Panaterm.UpdStat(rm.GetString("GetMesItemFinished").ToString)
            End If

        Else

            ''/*   測定条件取得エラーならモードロック返却                                                     */

            ''/*   作業中のメニュー回復                                                     */
            Call ConvertMesItm(CngFlg)
            MsgBox(rm.GetString("GetMesItemFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("GetMesItemError").ToString)
            Call working(False, False)
            Exit Sub

        End If

        ''/*   計測器条件読込                                                     */
        Panaterm.UpdStatFix(rm.GetString("TrigerGetting").ToString)

        ''/*   計測器へトリガ条件取得 ＆ 表示                                                     */
        If MSD_RecvTrigerPlural(WGD.GLB_WaveMC) Then

            ''/*   トリガ表示                                                     */
            DispTrgGrid()
            DispSubGrid()

            ''/*   波形メモリ初期化                                                     */
            WGD.GLB_WaveMC.Initialize()

            ' The grids are drawn from GLB_WaveMC before it is reset. WGDAT slots 0 to 18 and all
            ' ten reference sets (0 to 9, each with slots 0 to 18) are then reset and marked
            ' invalid.
            Dim Knt As Int16
            For Knt = 0 To 18
                WGD.WGDAT(Knt).Initialize()
                WGD.WGDAT(Knt).DataValid = False
            Next Knt

            Dim Knt1, Knt2 As Int16
            For Knt1 = 0 To 9
                WGD.GLB_WaveMCRef(Knt1).Initialize()
                For Knt2 = 0 To 18
                    WGD.WGDATRef(Knt1, Knt2).Initialize()
                    WGD.WGDATRef(Knt1, Knt2).DataValid = False
                Next
            Next


            ''/*   終了メッセージ出力                                                     */
            ResrveDrawGraph(False, False)
            ' ResrveDrawGraph redraws with the cleared data. Because every DataValid is now False,
            ' the working(False, False) below leaves Print and g_print disabled.
            Panaterm.UpdStat(rm.GetString("GetTrigerFinished").ToString)

        Else

            ''/*   モードロック返却                                                     */

            Panaterm.UpdStat(rm.GetString("GetTrigerInterrupted").ToString)

        End If

        ''/*   作業中のメニュー回復                                                     */
        Call working(False, False)

    End Sub


End Class
End Namespace
