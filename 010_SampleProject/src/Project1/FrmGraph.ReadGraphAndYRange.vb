' Reads measured waveforms from the instrument into the per-slot graph buffers and manages the
' vertical range and offset controls of the graph form. A polling timer asks MSD_measure whether
' the measurement has ended. Once it has, ReadGraph fills WGDAT from GLB_WaveMC: for model 25 or
' 26 it reads each slot and unpacks digital bits from one 16-bit packed signal, and for other
' models it goes through MSDZ_trans_graph. The tick handler then draws the data, releases the
' locks and may start the next measurement once drawing finishes. ChangeYRange converts between a
' range index and slider positions so the data offset survives a range change, and
' ChangeYRangeForDefFile resets the ranges of a slot and its reference slots before calling it.
Imports System.Math
Imports System.Runtime.InteropServices.Marshal

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    '縦方向スクロールバー

    'Y軸の表示
    '縦倍率のメニュー

    '表示のメニュー

    Private Function ReadGraph() As Object
        ' Returns False as soon as any transfer fails and True only after all requested slots are
        ' read. The Short counters are reused across loops, so the value i keeps after a loop
        ' matters further down.
        Dim i As Short
        Dim ShiNo As Short
        Dim Size As Short
        Dim Ci As Short
        Dim P16bitPos As Short
        Dim DgtlCh As Short
        Dim BlnMatch As Boolean
        Dim fExist16BitPacked As Boolean
        Dim ShipSize As Short
        Dim ShiScl As Double
        Dim ShiKata As Boolean
        Dim ShiType As GrpMsrItmSyurui
        Dim MatchFrameSync As Boolean

        ' BlnMatch starts True, so the reset below just copies each item's Visible flag into
        ' MnuDsp.
        BlnMatch = True

        ReadGraph = False

        For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            GLB_GrpMsrItm(Ci).MnuDsp = BlnMatch And GLB_GrpMsrItm(Ci).Visible
            GLB_GrpMsrItm(Ci).MunPlot = False
            GLB_GrpMsrItm(Ci).MnuThick = False
        Next Ci

        ' Models 25 and 26 rebuild the request list from the item table and read each slot through
        ' MSD_trans_graph; other models pass the whole GLB_WaveMC to MSDZ_trans_graph.
        If GLB_Model = 25 Or GLB_Model = 26 Then
            For i = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
                GLB_WaveMC.MesReq(i) = False
            Next i
            GLB_WaveMC.SokuteiNum = 0
            For i = LBound(WGDAT) To UBound(WGDAT)
                WGD_Init(WGDAT(i))
            Next i

            ' Slots are filled consecutively from index 0 in item-table order, one per item that
            ' is both visible and selected; e.g. if items 0, 2 and 5 qualify they take slots 0, 1
            ' and 2. MesReq must have at least as many entries as such items.
            i = 0
            For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                If GLB_GrpMsrItm(Ci).Visible = True And GLB_GrpMsrItm(Ci).Selected = True Then
                    GLB_WaveMC.MesReq(i) = True
                    GLB_WaveMC.MesNo(i) = GLB_GrpMsrItm(Ci).ShingouNo
                    GLB_WaveMC.MesCh(i) = GLB_GrpMsrItm(Ci).Ch
                    GLB_WaveMC.SokuteiNum = GLB_WaveMC.SokuteiNum + 1

                    i = i + 1
                End If
            Next

            'パラレル返送信号以外の表示データをすべて読成
            DgtlCh = 0
            For i = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
                If GLB_WaveMC.MesReq(i) Then
                    ' Defaults kept when no item has this slot's signal number: 16-bit size, scale
                    ' 1, no rounding.
                    Size = 16
                    ShiScl = 1
                    ShiKata = False

                    For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        If GLB_GrpMsrItm(Ci).ShingouNo = GLB_WaveMC.MesNo(i) Then
                            Size = GLB_GrpMsrItm(Ci).ShingouSize
                            ShiType = GLB_GrpMsrItm(Ci).Syurui

                            ' With a WFG match frame, a volt item whose Scaling is exactly 1.0
                            ' takes the frame's scale and has its samples rounded after transfer;
                            ' all other items use their own Scaling unchanged.
                            If GLB_MatchFrameType.WFG = True Then
                                '-------------------------------------------------------------
                                '2022.03.22 UPD START
                                '-------------------------------------------------------------
                                If GLB_GrpMsrItm(Ci).Unit = "[V]" And GLB_GrpMsrItm(Ci).Scaling = 1.0# Then
                                    '-------------------------------------------------------------
                                    '2022.03.22 UPD END
                                    '-------------------------------------------------------------
                                    '小数点以下切捨て対応 2014/10/07
                                    ShiScl = GLB_GrpMsrItm(Ci).Scaling * GLB_MatchFrame.scale
                                    ShiKata = True
                                Else
                                    ShiScl = GLB_GrpMsrItm(Ci).Scaling
                                End If
                            Else
                                ShiScl = GLB_GrpMsrItm(Ci).Scaling
                            End If
                            Exit For
                        End If
                    Next
                    ' Analog slots are transferred now into their own WGDAT entry; digital slots
                    ' are only counted, because their bits all come from one packed signal read
                    ' afterwards.
                    If ShiType = GrpMsrItmSyurui.AnalogSignal Then
                        SetRange(i, 0)
                        ' A False result leaves ReadGraph returning False, which the tick handler
                        ' reports as a communication error.
                        If MSD_trans_graph(WGDAT(i).Graph, WGDAT(i).NamaGraph, GLB_WaveMC.MesCh(i), Size, ShiScl) = False Then
                            Exit Function
                        Else
                            If ShiKata Then
                                '小数点以下を丸め
                                For Ci = LBound(WGDAT(i).Graph) To UBound(WGDAT(i).Graph)
                                    ' Rounds half away from zero, e.g. 2.5 becomes 3 and -2.5
                                    ' becomes -3, where default banker's rounding would give 2 and
                                    ' -2.
                                    WGDAT(i).Graph(Ci) = Round(WGDAT(i).Graph(Ci), MidpointRounding.AwayFromZero)
                                Next Ci
                            End If

                        End If

                        For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                            If GLB_GrpMsrItm(Ci).ShingouNo = GLB_WaveMC.MesNo(i) Then
                                'データ有効
                                BlnMatch = True
                                ' Only the first item carrying this signal number is marked valid
                                ' for slot i.
                                DataIsValid(i, Ci, BlnMatch)

                                Exit For
                            End If
                        Next Ci
                    ElseIf ShiType = GrpMsrItmSyurui.DigitalSignal Then
                        'パラレル返送信号以外の表示データをすべて読成
                        DgtlCh = DgtlCh + 1

                    End If
                End If
            Next i

            'パラレル返送信号以外の表示データをすべて読成
            If DgtlCh > 0 Then
                ' ShiCh stays -1 if no DigitalSignalPackage item exists; then no packed read is
                ' done and digital slots keep what WGD_Init left in them.
                Dim ShiCh As Short = -1
                Dim ShiSize As Short = 16
                ShiScl = 1
                ShiKata = False

                For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                    If GLB_GrpMsrItm(Ci).Syurui = GrpMsrItmSyurui.DigitalSignalPackage Then
                        ShiCh = GLB_GrpMsrItm(Ci).ShingouNo
                        ShiSize = GLB_GrpMsrItm(Ci).ShingouSize
                        ' DgtlCh is reused here and now holds the package item's channel instead
                        ' of the digital slot count.
                        DgtlCh = GLB_GrpMsrItm(Ci).Ch
                        If GLB_MatchFrameType.WFG = True Then
                            '-------------------------------------------------------------
                            '2022.03.22 UPD START
                            '-------------------------------------------------------------
                            If GLB_GrpMsrItm(Ci).Unit = "[V]" And GLB_GrpMsrItm(Ci).Scaling = 1.0# Then
                                '-------------------------------------------------------------
                                '2022.03.22 UPD END
                                '-------------------------------------------------------------
                                ShiScl = GLB_GrpMsrItm(Ci).Scaling * GLB_MatchFrame.scale
                                ShiKata = True
                            Else
                                ShiScl = GLB_GrpMsrItm(Ci).Scaling
                                ShiKata = False
                            End If
                        Else
                            ShiScl = GLB_GrpMsrItm(Ci).Scaling
                            ShiKata = False
                        End If
                        Exit For
                    End If
                Next

                ' The packed samples go into a temporary buffer rather than a WGDAT slot, since
                ' each digital slot receives only one bit of them.
                Dim WgdPostn As Short = -1
                Dim DummyWgd(0) As WavGrpDat
                Call WGD_Init(DummyWgd(0))


                If (ShiCh > -1) Then
                    '16ビットパッキングの場合
                    If MSD_trans_graph(DummyWgd(0).Graph, DummyWgd(0).NamaGraph, DgtlCh, ShiSize, 1) <> 0 Then
                        ' i is one past the last request index at this point, so WgdPostn only
                        ' acts as a non-negative flag that the packed read succeeded.
                        WgdPostn = i
                    Else
                        Exit Function
                    End If
                End If

                If WgdPostn > -1 Then
                    For i = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
                        If GLB_WaveMC.MesReq(i) Then
                            ' SeriNo counts selected digital items in table order up to and
                            ' including the matching one, giving the 1-based bit number of this
                            ' signal in the packed word; the increment comes before the match test
                            ' so the matching item itself is counted.
                            Dim SeriNo As Short = 0
                            For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                                If GLB_GrpMsrItm(Ci).Syurui = GrpMsrItmSyurui.DigitalSignal And GLB_GrpMsrItm(Ci).Selected = True Then
                                    SeriNo = SeriNo + 1
                                End If
                                If GLB_GrpMsrItm(Ci).ShingouNo = GLB_WaveMC.MesNo(i) And GLB_GrpMsrItm(Ci).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                                    'データ有効
                                    BlnMatch = True
                                    DataIsValid(i, Ci, BlnMatch)

                                    ' The packed buffer is indexed with this slot's Graph bounds,
                                    ' so both buffers are expected to have the same length.
                                    For j As Short = LBound(WGDAT(i).Graph) To UBound(WGDAT(i).Graph)
                                        ' Base-2 conversion drops leading zeros for non-negative
                                        ' values and gives the full 16-bit two's complement form
                                        ' for a negative Short.
                                        Dim pk_Chk As String = Convert.ToString(CShort(DummyWgd(0).Graph(j)), 2)
                                        If pk_Chk.Length < 16 Then
                                            ' Left-pads to exactly 16 digits by taking the last 16
                                            ' characters of the zero-prefixed string, e.g. 101
                                            ' becomes thirteen zeros followed by 101.
                                            pk_Chk = Mid("0000000000000000" & pk_Chk, pk_Chk.Length + 1, 16)
                                        End If
                                        ' Character 17 - SeriNo from the left is bit SeriNo - 1
                                        ' from the least significant end; for packed value 5
                                        ' (…0101), SeriNo 1 yields 1, SeriNo 2 yields 0 and SeriNo
                                        ' 3 yields 1.
                                        WGDAT(i).Graph(j) = CDbl(Mid(pk_Chk, 17 - (SeriNo), 1))
                                        WGDAT(i).NamaGraph(j) = WGDAT(i).Graph(j)
                                    Next
                                    Exit For
                                End If
                            Next
                        End If
                    Next
                End If
            End If
        Else
            ' A 0 result returns False; get_GraphData runs only after a successful transfer.
            If MSDZ_trans_graph(GLB_WaveMC) = 0 Then
                Exit Function
            End If

            get_GraphData()

            For i = LBound(GLB_WaveMC.MesReq) To UBound(GLB_WaveMC.MesReq)
                If GLB_WaveMC.MesReq(i) = True Then
                    For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        If GLB_GrpMsrItm(Ci).ShingouNo = GLB_WaveMC.MesNo(i) Then

                            'データ有効
                            BlnMatch = True
                            DataIsValid(i, Ci, BlnMatch)

                            Exit For
                        End If
                    Next Ci
                End If
            Next i
        End If

        ReadGraph = True

        Exit Function


    End Function

    ''' <summary>
    ''' Reduces each of the first 1024 samples to 1 if any bit of the GLB_WfgPocChkBit mask is set,
    ''' otherwise 0; e.g. with mask 4, 6 becomes 1 and 3 becomes 0. The array needs at least 1024
    ''' elements.
    ''' </summary>
    Private Sub ExtractBit(ByRef Grp() As Short)
        Dim i As Short

        For i = 0 To 1023
            If (Grp(i) And GLB_WfgPocChkBit) Then
                Grp(i) = 1
            Else
                Grp(i) = 0
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Maps MSD_measure's status to -1 for a communication error (also shown in the status bar), 0
    ''' while the measurement is still running and 1 for any other value, which the tick handler
    ''' treats as finished. ErrByt is filled by MSD_measure with detail bits.
    ''' </summary>
    Public Function IsMeasureEnd(ByRef ErrByt As Short) As Object
        Dim Void As Short

        Void = MSD_measure(ErrByt)
        Select Case Void
            Case -1
                Panaterm.UpdStat(rm.GetString("CommunicationError").ToString)
                IsMeasureEnd = -1
            Case 0

                IsMeasureEnd = 0

            Case Else
                IsMeasureEnd = 1
        End Select

    End Function

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        Dim ErrByt As Short
        Dim 正常完了 As Boolean

        ' The timer is switched off on entry and switched back on only while the measurement is
        ' still running, so no tick starts during a transfer or a message box.
        Timer1.Enabled = False

        If Me.Visible = False Then
            Panaterm.UpdStat("")
            Exit Sub
        End If

        System.Windows.Forms.Application.DoEvents()
        If Panaterm.IsCloseGoing(Timer1) = True Then
            Panaterm.UpdStat("")
            Exit Sub
        End If
        If (ErrorClose = True) Then
            Panaterm.UpdStat("")
            Exit Sub
        End If

        Select Case IsMeasureEnd(ErrByt)
            Case -1
                COM_UnLock(4)
                ' Bit 2 is tested before bit 32, so when both are set the failure message wins.
                If (ErrByt And 2) <> 0 Then
                    MsgBox(rm.GetString("FrmGraph_FrmGraph_Timer1_Tick_Fail").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
                ElseIf (ErrByt And 32) <> 0 Then
                    MsgBox(rm.GetString("FrmGraph_FrmGraph_Timer1_Tick_DataError").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
                Else
                    MsgBox(rm.GetString("MeasurementFailed").ToString, MsgBoxStyle.OkOnly, rm.GetString("MeasurementError").ToString)
                End If

                working(False, False)
                Void = MSDA_Lock(0) 'MSDA通信ロック要求

            Case 0
                ' Bit 4 of ErrByt selects the trigger-waiting text over the measuring text.
                If (ErrByt And 4) <> 0 Then
                    Panaterm.UpdStatFix(rm.GetString("TriggerWaiting").ToString)
                Else
                    Panaterm.UpdStatFix(rm.GetString("measuring").ToString)
                End If
                If PTM = 0 AndAlso Me.Visible Then
                    Mesure.Enabled = False
                    MnuSokuTei.Enabled = False
                End If

                ' A pending cancel ends the polling here because the timer stays off.
                If pCmdMesCancel = False Then
                    Timer1.Enabled = True
                End If

            Case Else
                If Me.Visible = False Then
                    Panaterm.UpdStat("")
                    Exit Sub
                End If
                Panaterm.UpdStat(rm.GetString("InTransmitting").ToString)

                pInTransmitting = True

                working(True, False)

                ' Assigning ReadGraph's Boolean to the Short Void turns True into -1 and False
                ' into 0, which is what the test below checks.
                Void = ReadGraph()

                ' The COM lock is released whether or not the read succeeded.
                COM_UnLock(4)

                If Void = 0 Then
                    Panaterm.UpdStat(rm.GetString("CommunicationError").ToString)
                    Void = MSDA_Lock(0)
                    pInTransmitting = False
                    working(False, False)
                    Exit Sub
                End If

                ' ResrveDrawGraph's first argument is the inverse of the prohibition checkbox.
                If ChkProhibition.Checked = True Then
                    'サンプリング禁止モードチェックあり
                    ResrveDrawGraph(False, False)
                Else
                    'サンプリング禁止モードチェックなし
                    ResrveDrawGraph(True, False)
                End If

                Panaterm.UpdStat(rm.GetString("TransferCompleted").ToString)

                'MSDAのロックを外す
                Void = MSDA_Lock(0)

                '受信完了時間セット
                GLB_GraphMesureDate = Now

                'コメント初期化
                ClearComment()

                If Me.Visible = True Then

                    正常完了 = False

                    ' When the trigger setting in row 1 maps to index 1, or a cancel is pending,
                    ' no follow-up SokuTeiSub call is made and control jumps to the cleanup.
                    If GetCmbValue2Index(1, Trg_Setting.Rows(1).Cells(1).Value) = 1 Then GoTo Label35
                    If pCmdMesCancel Then GoTo Label35

                    ' The labels form a wait loop: Label20 checks whether drawing is still
                    ' running, Label25 yields with DoEvents and re-checks cancel, closing, errors
                    ' and visibility, and Label30 continues once drawing has ended.
                    GoTo Label20
Label25:
                    If pCmdMesCancel Then
                        GoTo Label30
                    End If

                    System.Windows.Forms.Application.DoEvents()

                    If Panaterm.IsCloseGoing(Timer1) = True Then
                        pInTransmitting = False
                        Exit Sub
                    End If
                    If (ErrorClose = True) Then
                        pInTransmitting = False
                        Exit Sub
                    End If
                    If Me.Visible = False Then
                        pInTransmitting = False
                        Exit Sub
                    End If

Label20:
                    If fDrawGraphDoing Then
                        GoTo Label25
                    End If

Label30:
                    If pCmdMesCancel Then
                    Else
                        pInTransmitting = False
                        ' pInTransmitting is cleared before SokuTeiSub is called, and setting 正常完了
                        ' skips the working reset below.
                        SokuTeiSub()

                        正常完了 = True
                    End If

Label35:

                    ' Paths that did not call SokuTeiSub reset the transfer flag and the working
                    ' state here.
                    If (正常完了 = False) Then
                        pInTransmitting = False
                        working(False, False)
                    End If
                End If


        End Select

    End Sub

    ''' <summary>
    ''' Combines low byte a and high byte B into a signed 16-bit value, subtracting 65536 when B is
    ''' 128 or more; e.g. a = 1, B = 2 gives 513, and a = 52, B = 255 gives 52 + 65280 - 65536 =
    ''' -204.
    ''' </summary>
    Public Function btod(ByRef a As Object, ByRef B As Object) As Object
        If (B >= 128) Then
            btod = a + B * 256 - 65536
        Else
            btod = a + B * 256
        End If

    End Function

    ''' <summary>
    ''' Ch is a signal number, matched against ShingouNo and MesNo, and it indexes SldYOff and
    ''' VScrValue; WGD.RangeIdx is updated in place. One slider step equals one fifth of the current
    ''' range in data units.
    ''' </summary>
    Private Sub ChangeYRange(ByRef WGD As WavGrpDat, ByRef Ch As Short, ByRef NewRange As Short, Optional ByRef KeepCenter As Boolean = False, Optional ByRef VScrUpdate As Boolean = False)
        Dim Ci As Short
        Dim j As Short
        Dim k As Short
        Dim wkOff As Double
        Dim Buf As Object
        Dim BlnRngChg As Boolean
        Dim ScrollBarStep As Double
        Dim UserSetSmallRng As Boolean
        Dim YNewSmall As Double
        Dim UserSetLargeRng As Boolean
        Dim YNewLarge As Double
        Dim YSmall As Double
        Dim YLarge As Double

        BlnRngChg = False

        'MDデータの存在チェック
        For Ci = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            ' Digital signals have no adjustable Y range, so nothing changes for them.
            If GLB_GrpMsrItm(Ci).ShingouNo = Ch And GLB_GrpMsrItm(Ci).Syurui = GrpMsrItmSyurui.DigitalSignal Then
                Exit Sub
            End If
        Next Ci

        'チェックによって，Maxを超えたらMaxにする。Min未満になったらMin
        If NewRange > WGD.RangeMax Then NewRange = WGD.RangeMax
        If NewRange < WGD.RangeMin Then NewRange = WGD.RangeMin

        'スクロールバー表示サイズ相当
        wkOff = (WGD.Ranges(WGD.RangeIdx) / 5) * SldYOff(Ch).Value

        'レンジ変化チェック
        If WGD.RangeIdx <> NewRange Then BlnRngChg = True

        'データ是正
        WGD.RangeIdx = NewRange

        ' KeepCenter converts the data offset taken at the old range into steps of the new one,
        ' e.g. range 1000 (step 200) at slider 10 is offset 2000, which becomes slider 20 at range
        ' 500 (step 100).
        If KeepCenter Then
            '移動する
            Buf = wkOff / (WGD.Ranges(WGD.RangeIdx) / 5)
        Else
            Buf = SldYOff(Ch).Value
        End If


        'スライダーを現在の出力とワークエリアから設定する
        'メニューの縦倍率設定には下記行の値の意味はなくなっているが，残しておく2016/9/28
        ScrollBarStep = 7 * WGD.Ranges(0) / WGD.Ranges(WGD.RangeIdx)

        'VScrValueの幅調整
        Dim dblVScrH(1) As Double
        ' The limits start from the full span of the signal's sample size: ±32767 for 16-bit and
        ' ±2147483647 for any other size. If the signal is in no request list, both stay 0.
        For Ci = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If GLB_WaveMC.MesNo(Ci) = Ch Then
                For j = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                    If GLB_WaveMC.MesNo(Ci) = GLB_GrpMsrItm(j).ShingouNo Then
                        YSmall = IIf(GLB_GrpMsrItm(j).ShingouSize = 16, -32767, -2147483647)
                        YLarge = IIf(GLB_GrpMsrItm(j).ShingouSize = 16, 32767, 2147483647)
                        Exit For
                    End If
                Next j
                YNewSmall = YSmall
                YNewLarge = YLarge
                Exit For
            End If
        Next Ci

        'もう1個のトリガーソースと比較
        For j = 0 To 9
            ' Widens the limits to the largest span the same signal has in any of the ten
            ' reference sets.
            For Ci = LBound(GLB_WaveMCRef(j).MesNo) To UBound(GLB_WaveMCRef(j).MesNo)
                If GLB_WaveMCRef(j).MesNo(Ci) = Ch Then
                    For k = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                        If GLB_WaveMCRef(j).MesNo(Ci) = GLB_GrpMsrItm(k).ShingouNo Then
                            YSmall = IIf(GLB_GrpMsrItm(k).ShingouSize = 16, -32767, -2147483647)
                            YLarge = IIf(GLB_GrpMsrItm(k).ShingouSize = 16, 32767, 2147483647)
                            Exit For
                        End If
                    Next k
                    If YNewSmall > YSmall Then YNewSmall = YSmall
                    If YNewLarge < YLarge Then YNewLarge = YLarge
                    Exit For
                End If
            Next Ci
        Next j
        YSmall = YNewSmall
        YLarge = YNewLarge

        'タイミングチャートはステップ数を小さくする
        Dim ScrollBarStep2 As Double '2019/10/16
        ' Below range 5 the step would be under 1, and the \ operator converts Double operands to
        ' Long, rounding such a step to 0 or 1. The limits are therefore prescaled and a step of 1
        ' is used; e.g. range 2 gives step 0.4, so 32767 becomes 81917.5.
        If WGD.Ranges(WGD.RangeIdx) / 5 < 1 Then
            ScrollBarStep2 = 1
            YSmall *= 1 / (WGD.Ranges(WGD.RangeIdx) / 5)
            YLarge *= 1 / (WGD.Ranges(WGD.RangeIdx) / 5)
        Else
            ScrollBarStep2 = WGD.Ranges(WGD.RangeIdx) / 5
        End If

        '05/11/29  未選択グラフ描画によるエラーを修正
        If YLarge Mod ScrollBarStep2 = 0 Then
            ' Limits become whole steps, rounded outward, with the slider inverted so the positive
            ' limit is Minimum. E.g. 16-bit at range 1000: 32767 Mod 200 = 167, so Minimum = 32600
            ' \ 200 + 1 = 164, and Maximum = -32600 \ 200 - 1 = -164.
            SldYOff(Ch).Minimum = YLarge \ ScrollBarStep2
        Else
            SldYOff(Ch).Minimum = (YLarge - (YLarge Mod ScrollBarStep2)) \ ScrollBarStep2 + 1
        End If

        If YSmall Mod ScrollBarStep2 = 0 Then
            SldYOff(Ch).Maximum = YSmall \ ScrollBarStep2
        Else
            SldYOff(Ch).Maximum = (YSmall - (YSmall Mod ScrollBarStep2)) \ ScrollBarStep2 - 1
        End If

        'VScr(0)の最大値・最小値は，先に決めてしまう
        If VScrUpdate Then
            ' 2008/09/16 縦スクロールバーの最大値・最小値は符号逆
            VScr(0).Maximum = -SldYOff(Ch).Maximum
            VScr(0).Minimum = -SldYOff(Ch).Minimum
        End If

        If Not KeepCenter Then


            ' After a range change the new position works out to wkOff divided by the new step,
            ' the same value the KeepCenter branch gives. Here, though, it is clamped with Minimum
            ' as the upper bound and also written to VScr(0).
            If BlnRngChg Then
                Dim wkCtr2 As Double
                wkCtr2 = (WGD.Ranges(WGD.RangeIdx) / 5) * SldYOff(Ch).Value
                'データ是正
                Buf = SldYOff(Ch).Value + (wkOff - wkCtr2) / (WGD.Ranges(WGD.RangeIdx) / 5)

                'チェックによって，Maxを超えたらMaxにする。Min未満になったらMin
                If Buf > SldYOff(Ch).Minimum Then Buf = SldYOff(Ch).Minimum
                If Buf < SldYOff(Ch).Maximum Then Buf = SldYOff(Ch).Maximum

                If VScrUpdate Then
                    '  縦スクロール反映
                    VScr(0).Value = -Buf '2008/09/16 正反対値に変更
                End If
            Else
                '移動しない
                Buf = SldYOff(Ch).Value
            End If
        End If

        If VScrUpdate Then
            ' VScr(1) scrolls through range indices with inverted signs, spanning -RangeMax to
            ' -RangeMin.
            VScr(1).Maximum = -WGD.RangeMin
            VScr(1).Minimum = -WGD.RangeMax
        End If

        SldYOff(Ch).Value = Buf

        ' VScrValue keeps the slider position and range index with inverted signs, matching the
        ' scroll bars.
        VScrValue(Ch).Value0 = -Buf '2008/09/16 正反対値に変更

        If WGD.RangeMax > 0 Then
            VScrValue(Ch).Value1 = -WGD.RangeIdx
        End If


    End Sub

    ''' <summary>
    ''' Ch here is a request slot index, not a signal number. The ranges of that slot, and of the
    ''' first slot with the same signal number in each of the ten reference sets, are reset to index
    ''' 0 before ChangeYRange applies NewRange under the slot's signal number.
    ''' </summary>
    Public Sub ChangeYRangeForDefFile(ByRef Ch As Short, ByRef NewRange As Short)
        Dim whichTrg As Short
        Dim j As Short

        SetRange(Ch, 0)

        For whichTrg = 0 To 9
            For j = LBound(GLB_WaveMCRef(whichTrg).MesNo) To UBound(GLB_WaveMCRef(whichTrg).MesNo)
                If GLB_WaveMC.MesNo(Ch) = GLB_WaveMCRef(whichTrg).MesNo(j) Then
                    ' A reference slot without valid data is left alone, and the search in that
                    ' set ends either way.
                    If WGDATRef(whichTrg, j).DataValid = False Then Exit For
                    SetRangeRef(whichTrg, j, 0)
                    Exit For
                End If
            Next
        Next

        ChangeYRange(WGDAT(Ch), GLB_WaveMC.MesNo(Ch), NewRange)
    End Sub

End Class
End Namespace
