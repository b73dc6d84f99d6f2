' Works out where each analog signal's graph sits on the form and picks its Y-axis range bounds,
' for live waveforms (WGDAT) and for reference waveforms (WGDATRef, reference numbers 0 to 9).
' SetRange and SetRangeRef find the signal's GLB_GrpMsrItm entry to get its unit label, bit size
' and scaling, then pass these to SetRangeData or SetRangeRefData. Those call GetPlace to choose a
' layout slot, set the label and scale positions, and scan Ranges indices 0 to 39 for RangeMax and
' RangeMin. The X-axis procedures pick a magnification, apply it through SetXRange, and GetXOff
' turns the horizontal scroll position into one shared offset. CmdAuto chains these: it resets X
' to 1, recomputes offsets, reruns range selection, then uses CmdGenTen to clear Y offsets and
' redraw.
Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '   グラフの表示位置を取得する関数
    '
    '   グローバル：in   GLB_GrpMsrItm
    '   【引数】    ：in   ShingouNo
    '   【戻り値】  ：out  place
    '-------------------------------------------------------------------------------
    Public Function GetPlace(ByVal ShingouNo As Short) As Short
        ' The two arrays run in parallel: for each selected, visible analog item, in GLB_GrpMsrItm
        ' order, one slot holds the signal number and the other holds its bit size.
        Dim ShingouFlg(3) As Short	   	'信号番号	
        Dim ShingouSize(3) As Short		'信号サイズ
        Dim Ilen As Short
        Dim i As Short
        Dim CntCH As Short
        Dim place As Short

        ' Ilen counts the 32-bit signals found. CntCH is the last filled array index, so -1 means
        ' none. A place of -1 is returned when ShingouNo is not found.
        Ilen = 0
        CntCH = -1
        place = -1
        For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            ' An item counts only when it is both Selected and Visible. VB's And evaluates both
            ' operands.
            If (Glb0.GLB_GrpMsrItm(i).Selected = True) And (Glb0.GLB_GrpMsrItm(i).Visible = True) Then
                '信号の並び方向
                If (Glb0.GLB_GrpMsrItm(i).Syurui = Glb0.GrpMsrItmSyurui.AnalogSignal) Then
                    CntCH = CntCH + 1
                    ShingouFlg(CntCH) = Glb0.GLB_GrpMsrItm(i).ShingouNo
                    ShingouSize(CntCH) = Glb0.GLB_GrpMsrItm(i).ShingouSize

                    If (Glb0.GLB_GrpMsrItm(i).ShingouSize = 32) Then
                        Ilen = Ilen + 1
                    End If
                End If
            End If
        Next

        ' With no qualifying analog signal, the result stays -1.
        If CntCH <> -1 Then
            ' When GLB_Model is 26, the slot is simply the signal's position in the list, whatever
            ' the bit sizes are.
            If Glb0.GLB_Model = 26 Then
                For i = 0 To CntCH
                    If ShingouFlg(i) = ShingouNo Then
                        place = i
                        Exit For
                    End If
                Next i
            Else
                ' For other models, the layout depends on how many 32-bit signals there are. With
                ' three or more, no case matches and -1 is returned.
                Select Case Ilen
                    ' No 32-bit signals: the slot is the list position. Example: signals 5, 7 and
                    ' 9 give ShingouNo 7 the slot 1.
                    Case 0
                        For i = 0 To CntCH
                            If ShingouFlg(i) = ShingouNo Then
                                place = i
                                Exit For
                            End If
                        Next i
                    Case 1
                        ' One 32-bit signal, and it is first in the list: slots 0, 1 and 2 follow
                        ' list order.
                        If ShingouSize(0) = 32 Then '1CH型
                            Select Case ShingouNo
                                Case ShingouFlg(0)
                                    place = 0           '左上
                                Case ShingouFlg(1)
                                    place = 1           '右上
                                Case ShingouFlg(2)
                                    place = 2           '右下
                            End Select
                        Else    '32bitが2CH目もしくは3CH目の時
                            '1に透過ラインを書かせたくないので0=1,3=6,6=3とする
                            Select Case ShingouNo
                                ' The first signal takes slot 0, the 32-bit one takes slot 6, and
                                ' the remaining one takes slot 3. Example: numbers 5, 7, 9 with
                                ' sizes 16, 32, 16 give 5→0, 7→6, 9→3.
                                Case ShingouFlg(0)
                                    place = 0           '左上
                                Case ShingouFlg(1)
                                    If ShingouSize(1) = 32 Then
                                        place = 6       'ShingouFlg(1)の方が32bitの定数入れ替え
                                    Else
                                        place = 3       '左下
                                    End If
                                Case ShingouFlg(2)
                                    If ShingouSize(2) = 32 Then
                                        place = 6       'ShingouFlg(2)の方が32bitの定数入れ替え
                                    Else
                                        place = 3       '左下
                                    End If
                            End Select
                        End If
                    ' Two 32-bit signals: the first listed takes slot 0 and the second takes slot
                    ' 6. Any other signal keeps -1.
                    Case 2
                        Select Case ShingouNo
                            Case ShingouFlg(0)
                                place = 0           '左上
                            Case ShingouFlg(1)
                                place = 6           '右下
                        End Select
                End Select
            End If
        End If

        ' Select Case takes the first matching ShingouFlg entry, so the lowest list position wins
        ' if a number repeats.
        GetPlace = place

    End Function

    '-------------------------------------------------------------------------------
    '   Hscr1ScrollBoxの位置というか値を引き出すための
    '   ゲインに対応する入力データを探して返す
    '
    '
    '   グローバル   in:  WGD_MultX
    '
    '   【引数】     in:  MultX
    '   【戻り値】     :  Hscr1Value
    '-------------------------------------------------------------------------------
    Private Function GetHscr1Value(ByVal MultX As Short) As Short

        Dim i As Short
        Dim Hscr1Value As Short

        ' Returns 0 when no WGD_MultX entry has this magnification.
        Hscr1Value = 0

        ' Linear scan; the first entry whose Magnification equals MultX supplies its
        ' MagnificationNo.
        For i = LBound(WGD.WGD_MultX) To UBound(WGD.WGD_MultX)
            If WGD.WGD_MultX(i).Magnification = MultX Then
                Hscr1Value = WGD.WGD_MultX(i).MagnificationNo
                Exit For
            End If
        Next

        GetHscr1Value = Hscr1Value

    End Function

    '-------------------------------------------------------------------------------
    '   Magnificationを返す
    '
    '   グローバル   in:   WGD_MultX
    '
    '   【引数】      in:   MultX
    '   【戻り値】      :   Magnification
    '-------------------------------------------------------------------------------
    Private Function GetMagnification(ByVal MultX As Short) As Short

        Dim i As Short
        Dim Magnification As Short

        ' Returns MultX unchanged when it appears in WGD_MultX, otherwise 1. Example: MultX 3 with
        ' no entry of 3 gives 1.
        Magnification = 1
        For i = LBound(WGD.WGD_MultX) To UBound(WGD.WGD_MultX)
            If (WGD.WGD_MultX(i).Magnification = MultX) Then
                Magnification = WGD.WGD_MultX(i).Magnification
                Exit For
            End If
        Next

        GetMagnification = Magnification

    End Function

    '-------------------------------------------------------------------------------
    '       信号数に従った各グラフのRange調整
    '
    '   【グローバル】      in:   GLB_GrpMsrItm
    '               in:   GLB_WaveMC
    '                in:   WGD_Ranges
    '               out  :   WGDAT.YUnit
	'               in/out:    WGDAT.RangeMax,      WGDAT.RangeMin
    '                   *  WGDAT.RangeIdx,  WGDAT.Ranges
    '   【引数】        in:	Ch: チャンネル
    '   【戻り値】      ：	-
    '-------------------------------------------------------------------------------
    Public Sub SetRange(ByRef Ch As Short, Optional ByVal ScaleDispSw As Short = 0)

		' If no GLB_GrpMsrItm entry matches the channel's MesNo, these stay at 0, 1 and False.
		' SetRangeData then treats the signal as not 32-bit, with no scaling.
		Dim WaveCh As Short
		Dim ShingouSize As Short
		Dim Scaling As Double = 1					 '2004/11/22COMTRADE対応
		Dim FrameM As Boolean = False			  '2004/11/22COMTRADE対応

		WaveCh = Ch

        ' A ScaleDispSw of 0 resets the channel's WGDAT entry through WGD_Init, and SetRangeData
        ' then recomputes RangeMax and RangeMin. A nonzero value keeps the existing range values
        ' and skips that step.
        If (ScaleDispSw = 0) Then
            Call WGD.WGD_Init(WGD.WGDAT(WaveCh))
        End If

		'-------------------------------------------------------------------------------------------------------------------
		'信号コメントの内容に従ってRangeの振り直し
		'2004/11/18COMTRAD対応
        For i As Short = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            ' The channel is linked to its measurement item through GLB_WaveMC.MesNo. Only the
            ' first match is used.
            If (Glb0.GLB_GrpMsrItm(i).ShingouNo = WGD.GLB_WaveMC.MesNo(WaveCh)) Then
                ' YUnit is the short name followed by the unit. Its length later shifts the
                ' label's X position in slots 1, 2 and 6.
                WGD.WGDAT(WaveCh).YUnit = Glb0.GLB_GrpMsrItm(i).ShortName & Glb0.GLB_GrpMsrItm(i).Unit
                ShingouSize = Glb0.GLB_GrpMsrItm(i).ShingouSize			   '2004/11/19

                '2004/11/22COMTRADE対応 in Start------------------------------------------------------------------------------
                If (Glb0.GLB_MatchFrameType.WFG = True) AndAlso (Glb0.GLB_GrpMsrItm(i).Unit = "[V]") AndAlso (Glb0.GLB_GrpMsrItm(i).Scaling = 1.0R) Then
                    Scaling = Glb0.GLB_GrpMsrItm(i).Scaling * Glb0.GLB_MatchFrame.scale
                    FrameM = True
                Else
                    ' Otherwise the item's own scaling factor is used as is.
                    Scaling = Glb0.GLB_GrpMsrItm(i).Scaling
                End If

                '２つめ以降は存在しないはず？
                Exit For
                '2004/11/22COMTRADE対応 in End--------------------------------------------------------------------------------
            End If
        Next
		'-------------------------------------------------------------------------------------------------------------------
        Call SetRangeData(WaveCh, ShingouSize, Scaling, FrameM, ScaleDispSw)        '2004/11/22COMTRADE対応


    End Sub

    '-------------------------------------------------------------------------------
    '       表示位置とRangeMax,RangeMinの設定
    '
    '   【引数】        in:	MnuIdx: チャンネル
    '   【戻り値】      ：	-
    '-------------------------------------------------------------------------------
    Private Sub SetRangeData(ByVal MnuIdx As Short, ByVal ShingouSize As Short, ByVal Scaling As Double, ByVal FrameM As Boolean, ByVal ScaleDispSw As Short)

        Dim place As Short
        Dim i As Short
        Dim MaxVal As Double
        Dim MinVal As Double

        ' The slot comes from GetPlace using the channel's signal number. With -1, no case below
        ' matches and the positions keep their prior values.
        place = GetPlace(WGD.GLB_WaveMC.MesNo(MnuIdx))

        ' Each slot positions the Y-unit label and the scale text relative to the graph's
        ' StartLine, EndLine, TopLine and BotLine.
        Select Case place
            Case 0
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).StartLine - 125
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).BotLine - 45
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).StartLine - 130
            Case 1
                ' The label moves 12 units left for each character beyond 5. Example: a
                ' 5-character YUnit gives EndLine+50, and an 8-character one gives EndLine+14.
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).EndLine + 50 - (WGD.WGDAT(MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).BotLine - 45
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).EndLine + 70
            Case 2
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).EndLine - 15 - (WGD.WGDAT(MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).TopLine + 20 + 17
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).EndLine + 3
            Case 3
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).StartLine - 65
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).TopLine + 20 + 17
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).StartLine - 63
            Case 4
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).EndLine - 125 - 30
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).TopLine + 20 + 17
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).YUnitPosX
            Case 5
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).StartLine - 50
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).TopLine + 20 + 17
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).YUnitPosX
            Case 6
                WGD.WGDAT(MnuIdx).YUnitPosX = WGD.WGDAT(MnuIdx).EndLine - 15 - (WGD.WGDAT(MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDAT(MnuIdx).YUnitPosY = WGD.WGDAT(MnuIdx).BotLine - 45
                WGD.WGDAT(MnuIdx).ScalePosX = WGD.WGDAT(MnuIdx).EndLine + 3
                ' Slot 6 is laid out at the bottom right but then counted as slot 2. Without this,
                ' 6 would fail the place < 4 test below and the scale display would be forced off.
                place = 2
        End Select

        ' Slots 4 and 5 always get a ScaleDispSw of 0. All other slots, including -1, keep the
        ' caller's value.
        WGD.WGDAT(MnuIdx).ScaleDispSw = CShort(IIf(place < 4, ScaleDispSw, 0))

        ' Range bounds are computed only after a WGD_Init reset, so a scale-display call leaves
        ' RangeMax and RangeMin untouched.
        If (ScaleDispSw = 0) Then
            ' Full-scale and minimum raw values depend on bit size: 2147483647 and 4 for 32-bit
            ' signals, 32767 and 1 otherwise.
            If (ShingouSize = 32) Then
                MaxVal = 2147483647
                MinVal = 4
            Else
                MaxVal = 32767
                MinVal = 1
            End If

            If FrameM Then
                ' RangeMax is the lowest index whose Ranges value is at least the rounded scaled
                ' maximum. Example: 32767 × 0.0001 = 3.2767, which rounds to 3. If no entry
                ' qualifies, the value set by WGD_Init stays.
                For i = 0 To 39
                    If Math.Round(MaxVal * Scaling, MidpointRounding.AwayFromZero) <= WGD.WGDAT(MnuIdx).Ranges(i) Then
                        WGD.WGDAT(MnuIdx).RangeMax = i
                        Exit For
                    End If
                Next
                ' RangeMin is the highest index whose fifth of Ranges is at most the scaled
                ' minimum. The division by 5 matches ScaleY in SetScaleY. If none qualifies, the
                ' WGD_Init value stays.
                For i = 39 To 0 Step -1
                    If Math.Round(MinVal * Scaling, MidpointRounding.AwayFromZero) >= WGD.WGDAT(MnuIdx).Ranges(i) / 5 Then
                        WGD.WGDAT(MnuIdx).RangeMin = i
                        Exit For
                    End If
                Next
            Else
                For i = 0 To 39
                    ' Without frame scaling, the unrounded product is compared. Example: 16-bit
                    ' with Scaling 0.001 compares 32.767 against each Ranges value.
                    If MaxVal * Scaling <= WGD.WGDAT(MnuIdx).Ranges(i) Then
                        WGD.WGDAT(MnuIdx).RangeMax = i
                        Exit For
                    End If
                Next
                For i = 39 To 0 Step -1
                    If MinVal * Scaling >= WGD.WGDAT(MnuIdx).Ranges(i) / 5 Then
                        WGD.WGDAT(MnuIdx).RangeMin = i
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '       信号数に従った各グラフのRange調整
    '
    '   【グローバル】      in:   GLB_GrpMsrItm
    '               in:   GLB_WaveMC
    '                in:   WGD_Ranges
    '               out  :   WGDAT.YUnit
    '               in/out:    WGDAT.RangeMax,      WGDAT.RangeMin
    '                   *  WGDAT.RangeIdx,  WGDAT.Ranges
    '   【引数】        in:	Ch: チャンネル
    '   【戻り値】      ：	-
    '-------------------------------------------------------------------------------
    Public Sub SetRangeRef(ByRef refNo As Short, ByRef Ch As Short, Optional ByVal ScaleDispSw As Short = 0)

        Dim WaveCh As Short
        Dim ShingouSize As Short
        Dim Scaling As Double = 1                    '2004/11/22COMTRADE対応
        Dim FrameM As Boolean = False          '2004/11/22COMTRADE対応

        WaveCh = Ch

        ' Same reset rule as SetRange, applied to the reference slot (refNo, WaveCh).
        If (ScaleDispSw = 0) Then
            Call WGD.WGD_Init(WGD.WGDATRef(refNo, WaveCh))
        End If

        '-------------------------------------------------------------------------------------------------------------------
        '信号コメントの内容に従ってRangeの振り直し
        '2004/11/18COMTRAD対応
        For i As Short = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            ' The reference channel is linked to its measurement item through
            ' GLB_WaveMCRef(refNo).MesNo. The unit, size and scaling rules match SetRange.
            If (GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMCRef(refNo).MesNo(WaveCh)) Then
                WGD.WGDATRef(refNo, WaveCh).YUnit = GLB_GrpMsrItm(i).ShortName & GLB_GrpMsrItm(i).Unit
                ShingouSize = GLB_GrpMsrItm(i).ShingouSize			   '2004/11/19

                '2004/11/22COMTRADE対応 in Start------------------------------------------------------------------------------
                If (GLB_MatchFrameType.WFG = True) AndAlso (GLB_GrpMsrItm(i).Unit = "[V]") AndAlso (GLB_GrpMsrItm(i).Scaling = 1.0R) Then
                    Scaling = GLB_GrpMsrItm(i).Scaling * GLB_MatchFrame.scale
                    FrameM = True
                Else
                    Scaling = GLB_GrpMsrItm(i).Scaling
                End If

                '２つめ以降は存在しないはず？
                Exit For
                '2004/11/22COMTRADE対応 in End--------------------------------------------------------------------------------
            End If
        Next
        '-------------------------------------------------------------------------------------------------------------------
        Call SetRangeRefData(refNo, WaveCh, ShingouSize, Scaling, FrameM, ScaleDispSw)        '2004/11/22COMTRADE対応

    End Sub

    '-------------------------------------------------------------------------------
    '       リファレンス波形の表示位置とRangeMax,RangeMinの設定
    '
    '   【引数】        in:	refNo: リファレンス番号
    '                   in:	MnuIdx: チャンネル
    '   【戻り値】      ：	-
    '-------------------------------------------------------------------------------
    Private Sub SetRangeRefData(ByVal refNo As Short, ByVal MnuIdx As Short, ByVal ShingouSize As Short, ByVal Scaling As Double, ByVal FrameM As Boolean, ByVal ScaleDispSw As Short)

        Dim place As Short
        Dim i As Short
        Dim MaxVal As Double
        Dim MinVal As Double

        ' The slot comes from GetPlace, which reads the live selection in GLB_GrpMsrItm even
        ' though the signal number comes from the reference.
        place = GetPlace(WGD.GLB_WaveMCRef(refNo).MesNo(MnuIdx))

        ' The offsets match SetRangeData except for the top-anchored Y positions: TopLine+30 for
        ' slots 2, 3 and 4, and TopLine+20 for slot 5, instead of TopLine+37.
        Select Case place
            Case 0
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).StartLine - 125
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).BotLine - 45
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).StartLine - 130
            Case 1
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).EndLine + 50 - (WGD.WGDATRef(refNo, MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).BotLine - 45
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).EndLine + 70
            Case 2
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).EndLine - 15 - (WGD.WGDATRef(refNo, MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).TopLine + 20 + 10
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).EndLine + 3
            Case 3
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).StartLine - 65
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).TopLine + 30
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).StartLine - 63
            Case 4
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).EndLine - 125 - 30
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).TopLine + 20 + 10
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).YUnitPosX
            Case 5
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).StartLine - 50
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).TopLine + 20
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).YUnitPosX
            Case 6
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosX = WGD.WGDATRef(refNo, MnuIdx).EndLine - 15 - (WGD.WGDATRef(refNo, MnuIdx).YUnit.Length - 5) * 12
                WGD.WGDATRef(refNo, MnuIdx).YUnitPosY = WGD.WGDATRef(refNo, MnuIdx).BotLine - 45
                WGD.WGDATRef(refNo, MnuIdx).ScalePosX = WGD.WGDATRef(refNo, MnuIdx).EndLine + 3
                ' As in SetRangeData, slot 6 is counted as 2 so that it passes the scale display
                ' test below.
                place = 2
        End Select

        WGD.WGDATRef(refNo, MnuIdx).ScaleDispSw = CShort(IIf(place < 4, ScaleDispSw, 0))

        ' The range scan is the same as in SetRangeData, using the reference slot's own Ranges
        ' table.
        If (ScaleDispSw = 0) Then
            If (ShingouSize = 32) Then
                MaxVal = 2147483647
                MinVal = 4
            Else
                MaxVal = 32767
                MinVal = 1
            End If

            If FrameM Then
                For i = 0 To 39
                    If Math.Round(MaxVal * Scaling, MidpointRounding.AwayFromZero) <= WGD.WGDATRef(refNo, MnuIdx).Ranges(i) Then
                        WGD.WGDATRef(refNo, MnuIdx).RangeMax = i
                        Exit For
                    End If
                Next
                For i = 39 To 0 Step -1
                    If Math.Round(MinVal * Scaling, MidpointRounding.AwayFromZero) >= WGD.WGDATRef(refNo, MnuIdx).Ranges(i) / 5 Then
                        WGD.WGDATRef(refNo, MnuIdx).RangeMin = i
                        Exit For
                    End If
                Next
            Else
                For i = 0 To 39
                    If MaxVal * Scaling <= WGD.WGDATRef(refNo, MnuIdx).Ranges(i) Then
                        WGD.WGDATRef(refNo, MnuIdx).RangeMax = i
                        Exit For
                    End If
                Next
                For i = 39 To 0 Step -1
                    If MinVal * Scaling >= WGD.WGDATRef(refNo, MnuIdx).Ranges(i) / 5 Then
                        WGD.WGDATRef(refNo, MnuIdx).RangeMin = i
                        Exit For
                    End If
                Next
            End If
        End If

    End Sub

    '-------------------------------------------------------------------------------
    '   オートレンジ
    '-------------------------------------------------------------------------------
    Private Sub CmdAuto_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdAuto.Click

        Dim refNo As Short
        Dim Ch As Short
        Dim Cnt As Short
        Dim Idx As Short

        ' GetXOff reads only WGDAT(0).MultX. Setting it to 1 makes GetXOff zero every X offset and
        ' move both scrollbars to their minimum.
        WGD.WGDAT(0).MultX = 1
        Call GetXOff()

        ' Each combo item is mapped to a measurement index, and WGD_AutoRange runs on that index.
        For Cnt = 0 To SelectObject.Items.Count - 1
            Idx = GetCmbGrpMsrItmValue2No(SelectObject.Items(Cnt))
            Call WGD.WGD_AutoRange(Idx)
        Next

        ' Each valid live channel then has its Y range reapplied at its RangeIdx through
        ' ChangeYRange.
        For Ch = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
            If WGD.WGDAT(Ch).DataValid Then
                Call ChangeYRange(WGD.WGDAT(Ch), WGD.GLB_WaveMC.MesNo(Ch), WGD.WGDAT(Ch).RangeIdx, False, False)
            End If
        Next

        ' The same step runs for every valid channel of references 0 to 9.
        For refNo = 0 To 9
            For Ch = LBound(WGD.GLB_WaveMCRef(refNo).MesNo) To UBound(WGD.GLB_WaveMCRef(refNo).MesNo)
                If WGD.WGDATRef(refNo, Ch).DataValid Then
                    Call ChangeYRange(WGD.WGDATRef(refNo, Ch), WGD.GLB_WaveMCRef(refNo).MesNo(Ch), WGD.WGDATRef(refNo, Ch).RangeIdx, False, False)
                End If
            Next
        Next

        ' The origin handler is called last so that Y offsets are cleared and the graph is redrawn
        ' with the new ranges.
        Call CmdGenTen_Click(CmdGenTen, New System.EventArgs())

    End Sub

    '-------------------------------------------------------------------------------
    '   原点に戻す
    '-------------------------------------------------------------------------------
    Private Sub CmdGenTen_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdGenTen.Click

        Dim Cnt As Short
        Dim Idx As Short

        For Cnt = 0 To SelectObject.Items.Count - 1
            Idx = GetCmbGrpMsrItmValue2No(SelectObject.Items(Cnt))
            ' Items that map to a negative index are skipped, so only real indices reach the
            ' SldYOff and VScrValue arrays.
            If Idx >= 0 Then
                SldYOff(Idx).Value = 0
                VScrValue(Idx).Value0 = 0
            End If
        Next

        ' The redraw is requested only after every offset has been cleared.
        Call ResrveDrawGraph(False, False)

    End Sub

    '-------------------------------------------------------------------------------
    '   Y軸スケールの設定
    '-------------------------------------------------------------------------------
    Private Sub SetScaleY()

        Dim i As Short

        For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            ' ScaleY is one fifth of the Ranges entry at the channel's RangeIdx. This is the same
            ' division used for the RangeMin test.
            WGD.WGDAT(i).ScaleY = WGD.WGDAT(i).Ranges(WGD.WGDAT(i).RangeIdx) / 5
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   X軸倍率の設定
    '
    '   【引数】      in:   range: 倍率
    '-------------------------------------------------------------------------------
    Private Sub SetXRange(ByRef range As Short)

        Dim LChange As Short
        Dim WorkL As Short
        Dim WorkS As Short
        Dim i As Short
        Dim refNo As Short
        Dim Ch As Short

        ' The scroll step is 64 divided by the magnification, rounded by CShort with banker's
        ' rounding. Example: range 3 gives 21.33, stored as 21.
        WorkL = CShort(64 / range)
        WorkS = CShort(64 / range)
        ' The step is kept between 1 and HScr(0).Maximum. Example: range 128 gives 0.5, which
        ' rounds to 0 and is raised to 1.
        If WorkL < 1 Then
            WorkL = 1
        End If
        If WorkS < 1 Then
            WorkS = 1
        End If
        If WorkL > HScr(0).Maximum Then
            WorkL = CShort(HScr(0).Maximum)
        End If
        If WorkS > HScr(0).Maximum Then
            WorkS = CShort(HScr(0).Maximum)
        End If
        LChange = WorkL
        HScr(0).LargeChange = LChange
        HScr(0).SmallChange = WorkS

        ' Every live channel gets the new magnification. For each one, every reference gives it to
        ' the first valid channel with the same signal number.
        For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            WGD.WGDAT(i).MultX = range
            For refNo = 0 To 9
                For Ch = LBound(WGD.GLB_WaveMCRef(refNo).MesNo) To UBound(WGD.GLB_WaveMCRef(refNo).MesNo)
                    If (WGD.GLB_WaveMCRef(refNo).MesNo(Ch) = WGD.GLB_WaveMC.MesNo(i)) And WGD.WGDATRef(refNo, Ch).DataValid Then
                        WGD.WGDATRef(refNo, Ch).MultX = range
                        ' This Exit For ends only the channel loop, so scanning continues with the
                        ' next reference.
                        Exit For
                    End If
                Next
            Next
        Next

    End Sub

    '-------------------------------------------------------------------------------
    '   X軸倍率を一段上げる
    '-------------------------------------------------------------------------------
    Private Sub XrangeUP()

        Dim i As Short
        Dim MultX As Short

        ' WGD_MultX(2) is the fallback when the current magnification falls in no bracket of the
        ' table.
        MultX = WGD.WGD_MultX(2).Magnification
        ' Already at the last table entry, the magnification stays there.
        If WGD.WGDAT(0).MultX = WGD.WGD_MultX(UBound(WGD.WGD_MultX)).Magnification Then
            MultX = WGD.WGD_MultX(UBound(WGD.WGD_MultX)).Magnification
        Else
            For i = LBound(WGD.WGD_MultX) To UBound(WGD.WGD_MultX) - 1
                ' This finds the bracket from entry i up to, but not including, entry i+1, and
                ' moves to entry i+1. Example: with entries 1, 2, 5, 10, a current value of 3 goes
                ' to 5.
                If (WGD.WGDAT(0).MultX >= WGD.WGD_MultX(i).Magnification) And (WGD.WGDAT(0).MultX < WGD.WGD_MultX(i + 1).Magnification) Then
                    MultX = WGD.WGD_MultX(i + 1).Magnification
                    Exit For
                End If
            Next
        End If

        Call SetXRange(MultX)

    End Sub

    '-------------------------------------------------------------------------------
    '   X軸倍率を一段下げる
    '-------------------------------------------------------------------------------
    Private Sub XrangeDOWN()

        Dim i As Short
        Dim MultX As Short

        ' WGD_MultX(2) is the fallback when the current magnification falls in no bracket.
        MultX = WGD.WGD_MultX(2).Magnification
        ' Already at the first table entry, the magnification stays there.
        If WGD.WGDAT(0).MultX = WGD.WGD_MultX(LBound(WGD.WGD_MultX)).Magnification Then
            MultX = WGD.WGD_MultX(LBound(WGD.WGD_MultX)).Magnification
        Else
            For i = LBound(WGD.WGD_MultX) + 1 To UBound(WGD.WGD_MultX)
                ' This finds the bracket above entry i-1, up to and including entry i, and moves
                ' to entry i-1. Example: with entries 1, 2, 5, 10, a current value of 3 goes to 2.
                If (WGD.WGDAT(0).MultX > WGD.WGD_MultX(i - 1).Magnification) And (WGD.WGDAT(0).MultX <= WGD.WGD_MultX(i).Magnification) Then
                    MultX = WGD.WGD_MultX(i - 1).Magnification
                    Exit For
                End If
            Next
        End If

        Call SetXRange(MultX)

    End Sub

    '-------------------------------------------------------------------------------
    '   X軸倍率の増減
    '
    '   【引数】      in:   Value: 増減量
    '-------------------------------------------------------------------------------
    Private Sub XrangeUPDOWN(ByVal Value As Short)

        Dim MultX As Short

        ' Deltas smaller than 50 in size are raised to ±50, so any nonzero input changes the
        ' magnification by at least one.
        Select Case Value
            Case 1 To 49
                Value = 50
            Case -49 To -1
                Value = -50
        End Select

        ' Value / 50 is a Double, and CShort rounds the sum. Example: MultX 4 with Value 120 gives
        ' 6.4, stored as 6.
        MultX = CShort(WGD.WGDAT(0).MultX + Value / 50)
        ' The result is kept between 1 and 20.
        If MultX < 1 Then
            MultX = 1
        End If
        If MultX > 20 Then
            MultX = 20
        End If

        Call SetXRange(MultX)

    End Sub

    '-------------------------------------------------------------------------------
    '   X軸オフセットの取得
    '-------------------------------------------------------------------------------
    Public Sub GetXOff()

        Dim OffX As Double
        Dim i As Short
        Dim refNo As Short
        Dim Ch As Short

        ' At magnification 1, nothing is scrolled: every live and reference offset is zeroed and
        ' both scrollbars go to their minimum.
        If WGD.WGDAT(0).MultX = 1 Then
            For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                WGD.WGDAT(i).OffX = 0
            Next
            For refNo = 0 To 9
                For Ch = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                    WGD.WGDATRef(refNo, Ch).OffX = 0
                Next
            Next
            HScr(0).Value = HScr(0).Minimum
            HScr(1).Value = HScr(1).Minimum
        Else
            ' The offset is the scroll fraction times the largest shift, Int(1023 × (M−1) / M).
            ' Example: M 4 and Value 50 of Maximum 100 give 767 × 0.5 = 383.5.
            OffX = Int(1023.0R * (WGD.WGDAT(0).MultX - 1.0R) / WGD.WGDAT(0).MultX) * HScr(0).Value / HScr(0).Maximum
            ' Every live channel gets the same offset, floored by Int. In the example, 383.5
            ' becomes 383.
            For i = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                WGD.WGDAT(i).OffX = Int(OffX)
            Next
            ' Every reference channel, across the full second dimension of WGDATRef, gets the same
            ' offset.
            For refNo = 0 To 9
                For Ch = LBound(WGD.WGDATRef, 2) To UBound(WGD.WGDATRef, 2)
                    WGD.WGDATRef(refNo, Ch).OffX = Int(OffX)
                Next
            Next
        End If

    End Sub
End Class
End Namespace
