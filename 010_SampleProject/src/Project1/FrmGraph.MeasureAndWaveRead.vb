' Runs a measurement session with the attached instrument from the graph form, and decodes the
' received waveform bytes into per-channel sample arrays. GetMeasureSub reads the instrument's
' current measurement items and triggers, checks how the measurement ended and transfers the
' graph. SokuTeiSub first sends the form's settings, then arms the trigger and enables Timer1.
' Each failure exit ends with working(False, False), and SokuTeiSub's failure exits also release
' the PC lock taken by MSD_Lock. CmdMesCancel_Click shares pCmdMesCancel with SokuTeiSub,
' get_GraphData expects rcv_buf to hold the received graph frame, and DataIsValid and
' RefDataIsValid keep menu flags and display state in step for a live or reference channel.
Option Strict Off
Option Explicit On

Imports System.Resources

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

#Region "測定"

    '-------------------------------
    ' 測定サブルーチン
    '-------------------------------
    Private Sub GetMeasureSub()
        ' CngVerLast keeps the global conversion flag so the item-read failure paths can pass it
        ' back to ConvertMesItm, undoing the switch to PVT_CngVerType.Convertf made for this read.
        Dim CngVerLast As Boolean
        Dim ret As Short
        Dim in_measure As Short
        Dim mode As Boolean
        Dim windw As Boolean

        CngVerLast = GLB_CngVerFlg
        ConvertMesItm(PVT_CngVerType.Convertf)

        '---  変数の初期化  ---
        mode = True : windw = False
        ' working(True, False) marks the form busy for the reads; every exit below calls working
        ' with both arguments False before Exit Sub, otherwise the controls would stay blocked.
        Call working(mode, windw)

        Call ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.WaveFormGraphics)
        Panaterm.UpdStatFix(rm.GetString("MesItemGetting").ToString)
        ' Analog and digital items are both read before triggers; a zero return from either
        ' restores the conversion state, reports the failure and leaves without refreshing any
        ' grid.
        If (MSD_RecvMesItem() = 0) Then
            Call ConvertMesItm(CngVerLast)
            Call MsgBox(rm.GetString("GetMesItemFailed").ToString, , rm.GetString("GetMesItemError").ToString)
            mode = False : windw = False
            Call working(mode, windw)
            Exit Sub
        End If
        If (MSD_RecvDigitalMesItem() = 0) Then
            Call ConvertMesItm(CngVerLast)
            Call MsgBox(rm.GetString("GetMesItemFailed").ToString, , rm.GetString("GetMesItemError").ToString)
            windw = False : mode = False
            Call working(windw, mode)
            Exit Sub
        End If

        DispGrid()
        ' The selector is refilled from the freshly read analog items, and index 0 is selected
        ' only when the list is non-empty, so an empty list never gets an out-of-range selection.
        Call LoadCmbGrpMsrItm(SelectObject, 1, 1, 1, GrpMsrItmSyurui.AnalogSignal)
        If SelectObject.Items.Count > 0 Then SelectObject.SelectedIndex = 0
        Panaterm.UpdStat(rm.GetString("GetMesItemFinished").ToString)

        Panaterm.UpdStatFix(rm.GetString("TrigerGetting").ToString)

        'トリガデータ読込み
        If (MSD_RecvTrigerPlural(GLB_WaveMC) = 0) Then
            '----  データ受信エラー  ----'
            Call MsgBox(rm.GetString("GetTrigerFailed").ToString, , rm.GetString("GetTrigerError").ToString)
            windw = False : mode = False
            Call working(windw, mode)
            Exit Sub
        End If
        DispTrgGrid()
        DispSubGrid()
        Panaterm.UpdStat(rm.GetString("GetTrigerFinished").ToString)

        ' A return of -1 is treated as a measurement error whose message is picked from the
        ' in_measure bits, with &H2S tested before &H20S so the first wins when both are set; 0 is
        ' a communication failure; any other value continues to the graph transfer.
        ret = IsMeasureEnd(in_measure)
        If ret = -1 Then
            If ((in_measure And &H2S) <> 0S) Then
                Call MsgBox(rm.GetString("FrmGraph_FrmGraph_Timer1_Tick_Fail").ToString, , rm.GetString("MeasurementError").ToString)
            ElseIf in_measure And &H20S Then
                Call MsgBox(rm.GetString("FrmGraph_FrmGraph_Timer1_Tick_DataError").ToString, , rm.GetString("MeasurementError").ToString)
            Else
                Call MsgBox(rm.GetString("MeasurementFailed").ToString, , rm.GetString("MeasurementError").ToString)
            End If
            mode = False : windw = False
            Call working(mode, windw)
            Exit Sub
        ElseIf ret = 0 Then
            Call MsgBox(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail").ToString, _
                        , rm.GetString("CommunicationError").ToString)
            windw = False : mode = False
            Call working(windw, mode)
            Exit Sub
        End If

        Panaterm.UpdStat(rm.GetString("InTransmitting").ToString)
        mode = True : windw = True
        ' The second working argument turns True only for the waveform transfer, after all status
        ' checks have passed.
        Call working(mode, windw)   '操作禁止 2001.01.26.

        ' A zero ReadGraph result aborts as a receive failure; otherwise the checkbox decides
        ' whether the first ResrveDrawGraph argument asks for the next graph to be drawn.
        Void = ReadGraph()
        If Void = 0 Then
            Call MsgBox(rm.GetString("MSDA_cmd_MSDA_cmd_MSDA_trans_graph_ReciveFail").ToString, _
                        , rm.GetString("CommunicationError").ToString)
            windw = False : mode = False
            Call working(windw, mode)
            Exit Sub
        End If
        If Me.ChkProhibition.Checked = True Then            '次の測定グラフを書かない
            Call ResrveDrawGraph(False, False)
        Else                          '次の測定グラフを書く
            Call ResrveDrawGraph(True, False)
        End If
        Panaterm.UpdStat(rm.GetString("TransferCompleted").ToString)

        windw = False : mode = False
        Call working(windw, mode)

        ' The timestamp and the cleared comment are set only after a complete transfer, so every
        ' earlier failure leaves the previous values in place.
        GLB_GraphMesureDate = Now
        Call ClearComment()

    End Sub

    '-------------------------------
    ' 測定条件設定
    '-------------------------------
    Private Sub SetDefaultMesItem()

        ' All six boxes are enabled and unchecked, then 1 to 3 are checked, leaving 4 to 6 enabled
        ' but unchecked.
        Me.ChkItem(1).Enabled = True
        Me.ChkItem(2).Enabled = True
        Me.ChkItem(3).Enabled = True
        Me.ChkItem(4).Enabled = True
        Me.ChkItem(5).Enabled = True
        Me.ChkItem(6).Enabled = True
        Me.ChkItem(1).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(2).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(3).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(4).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(5).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(6).CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ChkItem(1).CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkItem(2).CheckState = System.Windows.Forms.CheckState.Checked
        Me.ChkItem(3).CheckState = System.Windows.Forms.CheckState.Checked
        ' get_mes_item runs after the check states are final, and MesCh is assigned afterwards, so
        ' slot 0 holds 0, slot 3 holds 1, slot 1 holds 2 and slot 2 holds 3, whatever get_mes_item
        ' put there.
        Call get_mes_item(GLB_WaveMC)
        GLB_WaveMC.MesCh(0) = 0
        GLB_WaveMC.MesCh(3) = 1
        GLB_WaveMC.MesCh(1) = 2
        GLB_WaveMC.MesCh(2) = 3
    End Sub

#End Region

#Region "測定"

    '-------------------------------
    ' 測定サブルーチン
    '-------------------------------
    Private Sub SokuTeiSub()
        Dim trigercheck As Short
        Dim res As Byte
        Dim i As Short
        Dim CngVerLast As Boolean
        Dim mode As Boolean
        Dim windw As Boolean

        CngVerLast = GLB_CngVerFlg
        Call ConvertMesItm(PVT_CngVerType.Convertf)

        '---  変数の初期化  ---
        mode = True : windw = False
        Call working(mode, windw)

        ' GLB_WaveMC is loaded from the form before anything is sent, so the instrument receives
        ' the current trigger and item settings.
        Call get_trg(GLB_WaveMC)
        Call get_mes_item(GLB_WaveMC)   '測定データセット

        windw = True
        ' If the lock cannot be taken, the sub leaves before any data is sent, so only the busy
        ' state needs undoing.
        If Not msd_cmd.MSD_Lock(windw) Then
            windw = False : mode = False
            Call working(windw, mode)
            Exit Sub                    'パーソナルコンピュータがロックされた場合
        End If
        Call ChkMatchFrameType(GLB_KiSyuMei, MatchFrameCtrl.WaveFormGraphics)
        ' VB's Or does not short-circuit, so the call always runs first and res is then tested; a
        ' False return or a non-zero res jumps to SendDataMeasureFail.
        If Not msd_cmd.MSD_SendMesItem(res) Or res <> 0 Then
            GoTo SendDataMeasureFail
        End If

        ' Only the first visible, selected digital item is sent, because Exit For stops the loop
        ' after it; analog items are skipped here.
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)   'アナログ信号の接続されているチャンネルのみを送信
            If GLB_GrpMsrItm(i).Visible And GLB_GrpMsrItm(i).Selected Then  'ISOKON2.1
                If GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                    If Not msd_cmd.MSD_SendDigitalMesItem(GLB_GrpMsrItm(i).Ch, res) Or res <> 0 Then
                        GoTo SendDataMeasureFail
                    End If
                    Exit For
                End If
            End If
        Next

        ' Items are read back after sending so the grid shows what the instrument accepted; a zero
        ' return goes to GetDataMeasureFail.
        If MSD_RecvMesItem() = 0 Then
            GoTo GetDataMeasureFail
        End If
        If MSD_RecvDigitalMesItem() = 0 Then
            GoTo GetDataMeasureFail
        End If
        DispGrid()

        ' Only -1 continues; any other return falls through to the MeasurementInterrupted path.
        ' Under -1, bit &H2S and any other non-zero trigercheck abort with different messages, and
        ' a set pCmdMesCancel aborts silently. Each abort does COM_UnLock(4), MSDA_Lock(False) and
        ' working(False, False).
        If (MSD_SendTrigerPlural(GLB_WaveMC, trigercheck) = -1) Then
            If (trigercheck And &H2S) <> 0S Then
                Call COM_UnLock(4)
                windw = False
                Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
                windw = False : mode = False
                Call working(windw, mode)
                Call MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_NotMeasure").ToString, , rm.GetString("MeasurementError").ToString)
                Exit Sub
            ElseIf trigercheck <> 0 Then
                Call COM_UnLock(4)
                windw = False
                Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
                windw = False : mode = False
                Call working(windw, mode)
                Call MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, , rm.GetString("MeasurementError").ToString)
                Exit Sub
            ElseIf pCmdMesCancel Then         '中止ボタンが押されたら
                Call COM_UnLock(4)
                windw = False
                Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
                windw = False : mode = False
                Call working(windw, mode)
                Exit Sub
            End If

            ' A zero return from reading the triggers back is reported as cannot-measure with the
            ' same cleanup as the trigger errors.
            If MSDA_RecvTrigerPlural(GLB_WaveMC) <> 0 Then
                DispTrgGrid()
                DispSubGrid()
            Else
                Call COM_UnLock(4)
                windw = False
                Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
                windw = False : mode = False
                Call working(windw, mode)
                Call MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, , rm.GetString("MeasurementError").ToString)
                Exit Sub
            End If

            ' On success the sub returns with Timer1 running, the lock still held and working not
            ' called again. The status shows trigger-waiting when triger_condition is above 0,
            ' otherwise measuring.
            Timer1.Enabled = True
            If GLB_WaveMC.triger_condition > 0 Then
                Panaterm.UpdStatFix(rm.GetString("TriggerWaiting").ToString)
            Else
                Panaterm.UpdStatFix(rm.GetString("measuring").ToString)
            End If
            Exit Sub
        End If

        ' Reached only when MSD_SendTrigerPlural returns something other than -1.
        Panaterm.UpdStat(rm.GetString("MeasurementInterrupted").ToString)
        Call COM_UnLock(4)
        windw = False
        Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
        windw = False : mode = False
        Call working(windw, mode)   '操作禁止 2001.01.26.
        Exit Sub

' Both labels do the same cleanup; they unlock through msd_cmd.MSD_Lock rather than the COM_UnLock
' and MSDA_Lock pair used once triggers were sent.
SendDataMeasureFail:
        Call ConvertMesItm(CngVerLast)
        mode = False : windw = False
        Call working(mode, windw)

        windw = False
        Void = msd_cmd.MSD_Lock(windw)   'パーソナルコンピュータのロック解除

        Call MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, , rm.GetString("MeasurementError").ToString)
        Exit Sub

GetDataMeasureFail:
        Call ConvertMesItm(CngVerLast)
        mode = False : windw = False
        Call working(mode, windw)

        windw = False
        Void = msd_cmd.MSD_Lock(windw)   'パーソナルコンピュータのロック解除

        Call MsgBox(rm.GetString("FrmGraph_FrmGraph_SokuTeiSub_CantMeasure").ToString, , rm.GetString("MeasurementError").ToString)

    End Sub

    '-------------------------------
    ' 中止ボタンクリック時の処理
    '-------------------------------
    Private Sub CmdMesCancel_Click()

        Dim mode As Boolean, windw As Boolean

        ' During a waveform transfer only the flag changes; the timer, lock and busy state are
        ' left untouched.
        If pInTransmitting Then
            '波形データ転送中なので、転送を停止せずフラグだけを立てる
            pCmdMesCancel = True
            Exit Sub
        End If

        Panaterm.UpdStat(rm.GetString("MeasurementInterrupted").ToString)
        Timer1.Enabled = False
        ' Timer1 stops before the reset and unlock, and pCmdMesCancel is the flag SokuTeiSub tests
        ' after sending triggers.
        RangeNow_multix = 1
        pCmdMesCancel = True

        Call COM_UnLock(4)

        windw = False
        Void = MSDA_Lock(windw)   'パーソナルコンピュータのロック解除
        windw = False : mode = False
        Call working(windw, mode)   '操作禁止 2001.01.26.
    End Sub

#Region "波形データ読み込み"
    '-------------------------------
    ' 更新データを取得
    '-------------------------------
    Private Sub get_GraphData()
        Dim i As Short
        Dim j As Short

        '------------------------------
        ' 01:均等サンプリング
        '------------------------------
        If GLB_Protocol = ModelKind.LTypeProtocol Then
            ' Each L-protocol sample takes 4 bytes, for up to 1024 samples. A first byte of &H82
            ' at sample i ends decoding: silently above &H1F3, with a message at or below it.
            ' Samples decoded before that point stay in place.
            For i = 0 To 1023 '01Apr09

                If rcv_buf(i * 4) = &H82 Then
                    If i > &H1F3 Then
                        Exit Sub
                    Else
                        Call MsgBox(rm.GetString("FrmGraph_FrmGraph_get_GraphData_NotRequired").ToString)   ' 読込中断
                        Exit Sub
                    End If
                End If

                ' The high byte times 128 plus the low byte, reduced by 16384 from 8192 up. For
                ' example, bytes &H50 and &H10 give 80*128+16=10256, which becomes -6128.
                WGD.WGDAT(0).Graph(i) = rcv_buf(i * 4) * 128 + rcv_buf(i * 4 + 1)
                If WGD.WGDAT(0).Graph(i) >= 8192 Then WGD.WGDAT(0).Graph(i) = WGD.WGDAT(0).Graph(i) - 16384

                ' The second byte pair goes to exactly one of WGDAT 3, 1 or 2 for mes_item 0, 1 or
                ' 2; any other mes_item leaves those arrays unchanged.
                If GLB_WaveMC.mes_item = 0 Then
                    WGD.WGDAT(3).Graph(i) = rcv_buf(i * 4 + 2) * 128 + rcv_buf(i * 4 + 3)
                    If WGD.WGDAT(3).Graph(i) >= 8192 Then WGD.WGDAT(3).Graph(i) = WGD.WGDAT(3).Graph(i) - 16384
                End If
                If GLB_WaveMC.mes_item = 1 Then
                    WGD.WGDAT(1).Graph(i) = rcv_buf(i * 4 + 2) * 128 + rcv_buf(i * 4 + 3)
                    If WGD.WGDAT(1).Graph(i) >= 8192 Then WGD.WGDAT(1).Graph(i) = WGD.WGDAT(1).Graph(i) - 16384
                End If
                If GLB_WaveMC.mes_item = 2 Then
                    WGD.WGDAT(2).Graph(i) = rcv_buf(i * 4 + 2) * 128 + rcv_buf(i * 4 + 3)
                    If WGD.WGDAT(2).Graph(i) >= 8192 Then WGD.WGDAT(2).Graph(i) = WGD.WGDAT(2).Graph(i) - 16384
                End If
            Next
            '------------------------------
            ' 02:タイミングサンプリング
            '------------------------------
        Else
            ' Models 25 and 26 only get the message, and no samples are decoded.
            Select Case GLB_Model
                Case 25, 26        'SM94Fは0なので非表示
                    Call MsgBox(rm.GetString("FrmGraph_FrmGraph_get_GraphData_NotRequired").ToString)
                    Exit Sub
                Case Else          'それ以外
                    ' j starts at 3, skipping the first three bytes. Each sample uses 2 bytes for
                    ' channel 0 plus 2 more when mes_item is 0, 1 or 2, so with mes_item 1, sample
                    ' i occupies bytes 3+4i to 6+4i.
                    j = 3
                    For i = 0 To 1023
                        WGD.WGDAT(0).Graph(i) = btod(rcv_buf(j), rcv_buf(j + 1))
                        j = j + 2
                        If GLB_WaveMC.mes_item = 0 Then
                            WGD.WGDAT(3).Graph(i) = btod(rcv_buf(j), rcv_buf(j + 1))
                            j = j + 2
                        End If

                        If GLB_WaveMC.mes_item = 1 Then
                            ' Integer division by 5 truncates, so a btod result of 1003 is stored
                            ' as 200.
                            WGD.WGDAT(1).Graph(i) = btod(rcv_buf(j), rcv_buf(j + 1)) \ 5
                            j = j + 2
                        End If

                        If GLB_WaveMC.mes_item = 2 Then
                            WGD.WGDAT(2).Graph(i) = btod(rcv_buf(j), rcv_buf(j + 1))
                            j = j + 2
                        End If

                    Next
                    '01. 2007.01.17
            End Select
        End If


    End Sub

#End Region

#End Region

    ''' <summary>
    ''' While reference data is loading, the call is redirected to RefDataIsValid for
    ''' GLB_WaveMCRef_LastUseIndex. Otherwise MnuDsp simply equals Visible, because bool_dummy is
    ''' True. Plot and thickness also need SW, and ChkDsp becomes all-valid or all-invalid.
    ''' </summary>
    Public Sub DataIsValid(ByRef GrpDatIndex As Short, ByRef GrpMsrItmIndex As Short, ByRef SW As Boolean)
        Dim bool_dummy As Boolean = True
        Dim ref_dummy As Short = 0
        If GLB_DEFFIL_WavRefLoading = True Then
            Call RefDataIsValid(GLB_WaveMCRef_LastUseIndex, GrpDatIndex, GrpMsrItmIndex, SW)
            Exit Sub
        End If
        Call WGD_SetDataValid(ref_dummy, GrpDatIndex, SW, -1)

        GLB_GrpMsrItm(GrpMsrItmIndex).MnuDsp = bool_dummy And _
                                               GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        GLB_GrpMsrItm(GrpMsrItmIndex).MunPlot = SW And _
                                                GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        GLB_GrpMsrItm(GrpMsrItmIndex).MnuThick = SW And _
                                                 GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        If SW = True Then
            WGD.WGDAT(GrpDatIndex).ChkDsp = WGD.DispStat.Valid_All
        Else
            WGD.WGDAT(GrpDatIndex).ChkDsp = WGD.DispStat.Invalid_All
        End If


    End Sub

    ''' <summary>
    ''' Mirrors the live path for reference slot RefNo, passing 1 rather than 0 as the first
    ''' WGD_SetDataValid argument and RefNo rather than -1 as the last.
    ''' </summary>
    Public Sub RefDataIsValid(ByRef RefNo As Short, ByRef GrpDatIndex As Short, ByRef GrpMsrItmIndex As Short, ByRef SW As Boolean)
        Dim bool_dummy As Boolean = True
        Call WGD_SetDataValid(1, GrpDatIndex, SW, RefNo)
        GLB_GrpMsrItm(GrpMsrItmIndex).MnuRefDsp(RefNo) = bool_dummy And _
                                                         GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        GLB_GrpMsrItm(GrpMsrItmIndex).MunRefPlot(RefNo) = SW And _
                                                          GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        GLB_GrpMsrItm(GrpMsrItmIndex).MnuRefThick(RefNo) = SW And _
                                                           GLB_GrpMsrItm(GrpMsrItmIndex).Visible
        If SW = True Then
            WGD.WGDATRef(RefNo, GrpDatIndex).ChkDsp = WGD.DispStat.Valid_All
        Else
            WGD.WGDATRef(RefNo, GrpDatIndex).ChkDsp = WGD.DispStat.Invalid_All
        End If

    End Sub

End Class
End Namespace
