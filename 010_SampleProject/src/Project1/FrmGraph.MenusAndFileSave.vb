' Drives the waveform graph window's mouse interaction and its save and load commands. Mouse moves
' with no button set the pointer shape and CurIndex. The left-button and other-button branches of
' the same handler then read CurIndex to decide whether to drag one measurement cursor, drag both
' cursors together, draw a selection box or pan the time scroll bar. The three save handlers share
' one sequence: comment dialog, get_trg and get_mes_item, file selection, A5/A6 mode from the
' chosen extension, extension check, then a write with the UI culture switched to en-US when the
' encoding resource is not UTF-16. BtnHoZon routes to those handlers, and BanNouYomiKomi picks a
' wave file, compares it with the current measurement settings and hands the result to a load
' dialog.
Option Strict Off
Option Explicit On

Imports System.Threading

Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

    ' 全データタイプの描画を、Picture1に書き込む
    'Picture1formの再描画前にdoubleBuffering処理を実行

    Private Sub Picture1_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseMove
        ' Sample positions here are computed as OffX + TmpX / MultX, where TmpX is the mouse X
        ' divided by WGD_GrpScale_x and shifted by StartLine. They are compared with the HScrCur
        ' track bar values, which this handler keeps in the range 0 to 1023.
        Dim LeftButtonDown As Short
        Dim CtrlKeyDown As Short
        Dim X As Single
        Dim Y As Single
        Dim TmpX As Single
        Dim TmpY As Single
        Dim TmpIndex As Short
        Dim TmpPos, PreMouseDownPos As Short

        Dim TmpIntY As Integer

        ' Integer division by the MouseButtons.Left value turns the button flags into small
        ' numbers: Left gives 1, Right gives 2, Middle gives 4 and no button gives 0. Only a
        ' left-only press matches vbLeftButton below, and every other button or combination, such
        ' as Left plus Right giving 3, falls into the final Else branch.
        LeftButtonDown = CShort(eventArgs.Button \ &H100000)
        ' The modifier flags are scaled the same way, so Shift gives 1 and Control gives 2.
        CtrlKeyDown = CShort(System.Windows.Forms.Control.ModifierKeys \ 65536)

        X = eventArgs.X
        Y = eventArgs.Y

        If LeftButtonDown = 0 Then

            If WGD.WGCS(0).Enabled = False Then GoTo EventExitSub

            ' With no button held, CurIndex is reset and then set to 0 or 1 only while the pointer
            ' is inside a cursor's grab zone. The left-button branch reads this value, so hovering
            ' decides which cursor a drag moves.
            CurIndex = -1

            ' TmpY is the mouse Y in graph units measured from BotLine. The first band runs up to
            ' TopLine plus the digital group height, or up to TopLine minus 50 when GetDigitalNum
            ' reports no digital channels.
            TmpY = CSng(Y / WGD.WGD_GrpScale_y - WGD.WGDAT(0).BotLine)

            If TmpY > 0 And TmpY < WGD.WGDAT(0).TopLine + IIf(GetDigitalNum() > 0, GetDigitalHeight(False), -50) Then

                'Mouse Y is onto a digital wave group
                TmpX = CSng(X / WGD.WGD_GrpScale_x - WGD.WGDAT(0).StartLine)
                ' Worked example: with OffX 100, MultX 2 and TmpX 50 the sample position is 100 +
                ' 25 = 125. A cursor whose value is 124 lies inside the grab zone 123..127, so the
                ' pointer becomes SizeWE.
                TmpIntY = CInt((WGD.WGDAT(0).OffX + TmpX / WGD.WGDAT(0).MultX))

                ' Cursor 0 is tested first, so when both cursors are within two samples of the
                ' pointer, cursor 0 is the one grabbed.
                If TmpIntY >= HScrCur(0).Value - 2 AndAlso TmpIntY <= HScrCur(0).Value + 2 Then
                    Picture1.Cursor = System.Windows.Forms.Cursors.SizeWE
                    CurIndex = 0
                ElseIf TmpIntY >= HScrCur(1).Value - 2 AndAlso TmpIntY <= HScrCur(1).Value + 2 Then
                    Picture1.Cursor = System.Windows.Forms.Cursors.SizeWE
                    CurIndex = 1
                Else
                    Picture1.Cursor = GetPicture1DefaultCursor()
                End If

            ElseIf TmpY > CShort(WGD.WGDAT(0).TopLine + GetDigitalHeight(False)) + 15 And TmpY < CShort(WGD.WGDAT(0).TopLine + GetDigitalHeight(False)) + 45 Then

                'Slide Y is onto the scroll bar
                TmpX = CSng(X / WGD.WGD_GrpScale_x - WGD.WGDAT(0).StartLine)
                ' In the strip 15 to 45 units above the digital group the pointer turns into a
                ' hand only between the two cursors. The two tests cover both orderings, since
                ' cursor 1 may lie left of cursor 0.
                TmpIntY = CInt(WGD.WGDAT(0).OffX + TmpX / WGD.WGDAT(0).MultX)

                If TmpIntY >= HScrCur(0).Value AndAlso TmpIntY <= HScrCur(1).Value Then
                    Picture1.Cursor = System.Windows.Forms.Cursors.Hand
                ElseIf TmpIntY >= HScrCur(1).Value AndAlso TmpIntY <= HScrCur(0).Value Then
                    Picture1.Cursor = System.Windows.Forms.Cursors.Hand
                Else
                    Picture1.Cursor = GetPicture1DefaultCursor()
                End If

            Else
                Picture1.Cursor = GetPicture1DefaultCursor()
            End If

        ElseIf LeftButtonDown = vbLeftButton Then

            Select Case CurIndex
                Case 0, 1

                    If WGD.WGCS(0).Enabled = False Then GoTo EventExitSub

                    'Set TrackBar

                    TmpX = CSng(X / WGD.WGD_GrpScale_x - WGD.WGDAT(0).StartLine)
                    ' TmpX is clamped before the conversion, and the resulting position is clamped
                    ' again to 0..1023, so the value assigned to the track bar stays inside that
                    ' range.
                    If TmpX <= 0 Then TmpX = 0
                    If TmpX >= 1023 Then TmpX = 1023

                    TmpPos = CShort((WGD.WGDAT(0).OffX + TmpX / WGD.WGDAT(0).MultX))
                    If TmpPos > 1023 Then TmpPos = 1023
                    If TmpPos < 0 Then TmpPos = 0

                    ' Setting Value moves the grabbed cursor to the absolute sample under the
                    ' pointer, and the track bar then receives focus.
                    HScrCur(CurIndex).Value = TmpPos
                    HScrCur(CurIndex).Focus()

                Case 2

                    If WGD.WGCS(0).Enabled = False Then GoTo EventExitSub

                    TmpX = CSng(X / WGD.WGD_GrpScale_x - WGD.WGDAT(0).StartLine)

                    ' Both cursors are moved by the difference between this sample position and
                    ' the previous one under the pointer, not to an absolute position, so their
                    ' spacing is preserved.
                    PreMouseDownPos = CurMouseDownPos
                    CurMouseDownPos = CShort((WGD.WGDAT(0).OffX + TmpX / WGD.WGDAT(0).MultX))

                    'カーソル位置がTrackBarの範囲を超える場合は何もしない
                    If ((HScrCur(0).Value + (CurMouseDownPos - PreMouseDownPos)) > 1023 Or (HScrCur(0).Value + (CurMouseDownPos - PreMouseDownPos)) < 0) _
                        OrElse ((HScrCur(1).Value + (CurMouseDownPos - PreMouseDownPos)) > 1023 Or (HScrCur(1).Value + (CurMouseDownPos - PreMouseDownPos)) < 0) Then
                        ' The move is rejected if either cursor would leave 0..1023.
                        ' CurMouseDownPos has already been updated, so a rejected delta is not
                        ' carried into the next event. Example: cursors at 1000 and 1020 with a
                        ' delta of +5 would put cursor 1 at 1025, so neither moves.
                        GoTo EventExitSub
                    End If

                    '２つのデータバーを同時に移動
                    '移動後の値を設定
                    HScrCur(0).Value = HScrCur(0).Value + (CurMouseDownPos - PreMouseDownPos)
                    HScrCur(1).Value = HScrCur(1).Value + (CurMouseDownPos - PreMouseDownPos)

                    GoTo EventExitSub


                Case Else
                    ' A box is drawn only when the drag goes right-and-down or left-and-up from
                    ' the mouse-down point, that is when both coordinates grow or both shrink.
                    ' Other directions call WGD_DrawBox with False for all four coordinates.
                    ' Either way Picture1 is invalidated so the bitmap is repainted.
                    If (CurMouseDownX < X And CurMouseDownY < Y) Or (CurMouseDownX > X And CurMouseDownY > Y) Then
                        WGD.WGD_DrawBox(Picture1Bitmap, Picture1Bitmap_back, Picture1Bitmap_boxback, CurMouseDownX, CurMouseDownY, X, Y)
                        Picture1.Invalidate()
                    Else
                        WGD.WGD_DrawBox(Picture1Bitmap, Picture1Bitmap_back, Picture1Bitmap_boxback, False, False, False, False)
                        Picture1.Invalidate()
                    End If
            End Select

        Else


            ' For any button state other than a left-only press, CurIndex 10 pans the view; other
            ' CurIndex values do nothing here.
            TmpIndex = CurIndex


            Select Case TmpIndex

                Case 10   'トリガスイッチ操作
                    ' Panning happens only when MultX is not 1, and only after the pointer has
                    ' left the zone around the mouse-down point, so small jitter just after
                    ' pressing does not scroll.
                    If WGD.WGDAT(0).MultX <> 1 Then
                        If CompareCurMouseDown(CShort(X), CShort(Y)) = False Then
                            Picture1.Cursor = System.Windows.Forms.Cursors.NoMoveHoriz

                            TmpX = CSng(X / WGD.WGD_GrpScale_x - WGD.WGDAT(0).StartLine)

                            ' HScr(0) is moved by the change in sample position between the
                            ' previous event and this one.
                            PreMouseDownPos = CurMouseDownPos
                            CurMouseDownPos = CShort((WGD.WGDAT(0).OffX + TmpX / WGD.WGDAT(0).MultX))

                            ''スクロールバーの端を超えても、文字ウィンドウ内にカーソルが残らないように修正
                            If (HScr(0).Value + (CurMouseDownPos - PreMouseDownPos)) > HScr(0).Maximum Then
                                ' When the new value would pass Maximum, the scroll bar is pinned
                                ' there and CurMouseDownPos becomes Maximum - Value +
                                ' PreMouseDownPos, which equals PreMouseDownPos because Value was
                                ' just set to Maximum. Example: Maximum 900, Value 890, previous
                                ' 100 and current 120 give 910, so Value becomes 900 and
                                ' CurMouseDownPos returns to 100.
                                HScr(0).Value = HScr(0).Maximum
                                CurMouseDownPos = CShort(HScr(0).Maximum - HScr(0).Value + PreMouseDownPos)
                            ElseIf (HScr(0).Value + (CurMouseDownPos - PreMouseDownPos)) < HScr(0).Minimum Then
                                ' The same pinning applies at Minimum, which again restores
                                ' CurMouseDownPos to the previous position.
                                HScr(0).Value = HScr(0).Minimum
                                CurMouseDownPos = CShort(HScr(0).Minimum - HScr(0).Value + PreMouseDownPos)
                            Else
                                HScr(0).Value = HScr(0).Value + (CurMouseDownPos - PreMouseDownPos)
                            End If

                            ' The redraw is requested once per panning event, after the scroll bar
                            ' holds its final clamped value.
                            Call HScrUpd()
                            Call ResrveDrawGraph(False, False)
                        End If
                    End If

            End Select

        End If

        GoTo EventExitSub

EventExitSub:
    End Sub

    'True:within a distance of 10 pixels of CurMouseDown’s, False:otherwise
    Private Function CompareCurMouseDown(ByVal x As Short, ByVal y As Short) As Boolean
        ' The tests are strict, so a point exactly 10 pixels away on either axis counts as
        ' outside. With CurMouseDownX 50, x = 60 gives False and x = 59 gives True, provided y is
        ' also in range.
        Dim OffsetPixel As Short = 10
        CompareCurMouseDown = False
        If x > (CurMouseDownX - OffsetPixel) And x < (CurMouseDownX + OffsetPixel) And y > (CurMouseDownY - OffsetPixel) And y < (CurMouseDownY + OffsetPixel) Then
            CompareCurMouseDown = True
        End If
    End Function

    Private Sub CmdToTrig_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdToTrig.Click
        Dim TrgPos As Short

        ' Trigger positions 1 to 7 map to multiples of 128 on the 0..1023 cursor scale, so
        ' position n becomes n × 128 (3 gives 384). Any other value, including 0, puts cursor 0 at
        ' the start.
        Select Case WGD.GLB_WaveMC.triger_position
            Case 1
                TrgPos = 128
            Case 2
                TrgPos = 256
            Case 3
                TrgPos = 384
            Case 4
                TrgPos = 512
            Case 5
                TrgPos = 640
            Case 6
                TrgPos = 768
            Case 7
                TrgPos = 896
            Case Else
                TrgPos = 0
        End Select

        ' Only cursor 0 is moved to the trigger position; cursor 1 keeps its value.
        HScrCur(0).Value = TrgPos

    End Sub

    Public Sub SetChkDsp(ByRef Index As Short, ByRef Value As Short)
    End Sub

    Public Sub MnuHenSyuComment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHenSyuComment.Click
        ' Opens the waveform comment dialog with index 1 and disposes the form once Exec returns.
        Dim FormInstance As New FrmRem
        Dim Index As Object
        Index = CShort(1)
        FormInstance.Exec(Index, GLB15.rm.GetString("CommentOfWaveGraphic").ToString, GLB15.rm.GetString("SaveCommentWithWaveGraphic").ToString)
        FormInstance.Dispose()
    End Sub

    Private Function EditColor(ByRef Col As Integer) As Boolean

        ' Col is an OLE color value. It is converted to a Color for the dialog and written back
        ' through ByRef only when the dialog returns OK, which is also the only case that returns
        ' True.
        EditColor = False
        On Error Resume Next
        CmnDlgColColor.Color = System.Drawing.ColorTranslator.FromOle(Col)

        If CmnDlgColColor.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Col = System.Drawing.ColorTranslator.ToOle(CmnDlgColColor.Color)
            EditColor = True
        End If
    End Function

    Public Sub MnuObsCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuObsCol.Click
        Dim ChkRedy As Short
        ' EditColor writes the new color back through its ByRef parameter. CShort(True) is -1,
        ' which is nonzero and triggers the redraw, while any other dialog result leaves the color
        ' unchanged and skips it.
        ChkRedy = CShort(EditColor(WGD.WGDAT(0).ColPlot))
        If ChkRedy Then Call ResrveDrawGraph(False, False)

    End Sub

    ''' <summary>
    ''' The button reuses the menu handler, so both paths edit the same plot color and redraw the
    ''' same way.
    ''' </summary>
    Private Sub CmdObsCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdObsCol.Click
        'マスタ実測色ボタン オンクリック時の処理

        MnuObsCol_Click(MnuObsCol, New System.EventArgs())

    End Sub

    Public Sub MnuRefCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuRefCol.Click
        Dim ChkRedy As Short
        ChkRedy = CShort(EditColor(WGD.WGDATRef(0, 0).ColPlot))            'ページ２以降は外部リファレンスが無いので参照のみ
        If ChkRedy Then Call ResrveDrawGraph(False, False)

    End Sub

    ''' <summary>
    ''' Delegates to the menu handler, so the reference color is edited in one place.
    ''' </summary>
    Private Sub CmdRefCol_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdRefCol.Click

        MnuRefCol_Click(MnuRefCol, New System.EventArgs())

    End Sub

    Public Sub MnuSokuTei_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuSokuTei.Click
        Call SokuTei()
    End Sub


    ''' <summary>
    ''' Drag and drop is disabled and working(True, True) is set for the whole save. The Finally
    ''' block restores both on every path, including Exit Try and exceptions.
    ''' </summary>
    Public Sub MnuZyouKenHoZon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuZyouKenHoZon.Click
        Dim TmpPath As String = ""
        fDragAndDropDisabled = True
        working(True, True)

        Try
            Dim fahf As New FrmRem
            Dim argtitlelog As Object = CShort(1)
            Dim fs As FrmRem = fahf
            Dim args As String = GLB15.rm.GetString("FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Title").ToString
            Dim args2 As String = GLB15.rm.GetString("FrmGraph_FrmGraph_MnuZyouKenHoZon_Click_Mess").ToString
            fs.Exec(argtitlelog, args, args2)
            fahf.Dispose()

            ' When GLB_OK is False after the comment dialog, the save stops here.
            If Not GLB_OK Then
                Exit Try
            End If
            get_trg(WGD.GLB_WaveMC)        'マスタークラスの内容を信頼性クラスに保存
            get_mes_item(WGD.GLB_WaveMC)


            ' The file filter depends on whether the current settings need the A6 format (see
            ' SetSaveFilterWGD). SetSaveModeWGD then sets GLB_SaveMode_WGD from the extension
            ' actually chosen, and that mode selects the extension check below.
            TmpPath = Fil.FIL_SelectFile("wgd", "write", SetSaveFilterWGD("wgc"))

            SetSaveModeWGD(TmpPath, "wgc")

            ' A True result from FIL_SaveYame is treated as a cancel; Exit Try still runs the
            ' Finally block.
            If DefFil.FIL_SaveYame(TmpPath) Then Exit Try     'キャンセル処理
            If GLB_SaveMode_WGD <> 0 Then
                If Not GLB_CheckExtension(TmpPath, "wgc", True) Then Exit Try              'ファイル拡張子チェック
            Else
                If Not GLB_CheckExtension(TmpPath, "wgc", False) Then Exit Try              'ファイル拡張子チェック
            End If

            '表示位置の保存
            WGD.TimeScr_Position = HScr(0).Value

            ' When the encoding resource is not UTF-16, the UI culture is switched to en-US only
            ' around the write and then restored to culture. If the write throws, the Catch block
            ' restores GLB15.culture, so the thread does not stay in en-US.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                '本体に送信できる半角の文字列に変換する
                System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                DefFil.FIL_SaveWaveCond(TmpPath, "Wave form graphic", True)
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                DefFil.FIL_SaveWaveCond(TmpPath, "Wave form graphic", False)
            End If

            ' The same WriteWaveGraphicData message is shown on success and in the Catch block; on
            ' failure the exception text follows in a second box.
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)

        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)
            MsgBox(ex.ToString)
        Finally
            working(False, False)
            fDragAndDropDisabled = False
        End Try
    End Sub

    ''' <summary>
    ''' Saves wave data as a wgd file with the same sequence as the condition save, but with
    ''' FIL_SaveWaveData as the writer.
    ''' </summary>
    Public Sub MnuKeKkaHoZon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuKeKKaHoZon.Click

        Dim TmpPath As String
        fDragAndDropDisabled = True
        working(True, True)

        Try
            Dim fahf As New FrmRem
            Dim argtitlelog As Object = CShort(1)
            Dim fs As FrmRem = fahf
            Dim args As String = GLB15.rm.GetString("CommentOfWaveGraphic").ToString
            Dim args2 As String = GLB15.rm.GetString("SaveCommentWithWaveGraphic").ToString
            fs.Exec(argtitlelog, args, args2)
            fahf.Dispose()
            If Not GLB_OK Then
                Exit Try
            End If

            get_trg(WGD.GLB_WaveMC)        'マスタークラスの内容を信頼性クラスに保存
            get_mes_item(WGD.GLB_WaveMC)

            TmpPath = Fil.FIL_SelectFile("wgd", "write", SetSaveFilterWGD("wgd"))

            SetSaveModeWGD(TmpPath, "wgd")

            If DefFil.FIL_SaveYame(TmpPath) Then Exit Try               'キャンセル処理
            If GLB_SaveMode_WGD <> 0 Then
                If Not GLB_CheckExtension(TmpPath, "wgd", True) Then Exit Try              'ファイル拡張子チェック
            Else
                If Not GLB_CheckExtension(TmpPath, "wgd", False) Then Exit Try              'ファイル拡張子チェック
            End If

            '表示位置の保存
            WGD.TimeScr_Position = HScr(0).Value


            ' Same culture switch as the condition save, here around FIL_SaveWaveData.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                '本体に送信できる半角の文字列に変換する
                System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                DefFil.FIL_SaveWaveData(TmpPath, "Wave form graphic", True)
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                DefFil.FIL_SaveWaveData(TmpPath, "Wave form graphic", False)
            End If
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)
            MsgBox(ex.ToString)
        Finally
            working(False, False)
            fDragAndDropDisabled = False
        End Try
    End Sub
    ''' <summary>
    ''' Saves wave data together with parameters as a wgp file. Unlike the other two save handlers,
    ''' get_trg and get_mes_item run before the comment dialog, so they take effect even when the
    ''' dialog ends the save.
    ''' </summary>
    Public Sub MnuKeKkaPrmHoZon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuKeKKaPrmHoZon.Click
        Dim TmpPath As String
        fDragAndDropDisabled = True
        working(True, True)

        Try
            get_trg(WGD.GLB_WaveMC)        'マスタークラスの内容を信頼性クラスに保存
            get_mes_item(WGD.GLB_WaveMC)

            Dim fahf As New FrmRem
            Dim argtitlelog As Object = CShort(1)
            Dim fs As FrmRem = fahf
            Dim args As String = GLB15.rm.GetString("FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Title").ToString
            Dim args2 As String = GLB15.rm.GetString("FrmGraph_FrmGraph_MnuKeKkaPrmHoZon_Click_Mess").ToString
            fs.Exec(argtitlelog, args, args2)
            fahf.Dispose()
            If Not GLB_OK Then
                Exit Try
            End If

            '계측후 파라메터용 파일의 코멘트가 지워지는 경우가 있어, 계측전 파라메터용 파일의 코멘트를 취득한다
            GLB_Comment(0, 0) = GLB_Comment(1, 0)
            ' All five comment slots 0 to 4 in row 0 are overwritten from row 1 before the file is
            ' chosen.
            GLB_Comment(0, 1) = GLB_Comment(1, 1)
            GLB_Comment(0, 2) = GLB_Comment(1, 2)
            GLB_Comment(0, 3) = GLB_Comment(1, 3)
            GLB_Comment(0, 4) = GLB_Comment(1, 4)

            TmpPath = Fil.FIL_SelectFile("wgd", "write", SetSaveFilterWGD("wgp"))

            SetSaveModeWGD(TmpPath, "wgp")

            If DefFil.FIL_SaveYame(TmpPath) Then Exit Try               'キャンセル処理
            If GLB_SaveMode_WGD <> 0 Then
                If Not GLB_CheckExtension(TmpPath, "wgp", True) Then Exit Try              'ファイル拡張子チェック
            Else
                If Not GLB_CheckExtension(TmpPath, "wgp", False) Then Exit Try              'ファイル拡張子チェック
            End If

            'パラメータの変更があった場合は再読み込み
            If com.PTM <> 0 Then
                ' When com.PTM is nonzero, a message box is shown and PMT_ReadParam reloads the
                ' parameters before the display position is stored and the file is written.
                MsgBox(rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmAuto_FrmAuto_DispGainAfter_Save").ToString)
                pmt_Renamed.PMT_ReadParam()
            End If

            '表示位置の保存
            WGD.TimeScr_Position = HScr(0).Value


            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                '本体に送信できる半角の文字列に変換する
                System.Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                ' Same culture switch as the other saves, here around FIL_SaveWaveDataPara.
                DefFil.FIL_SaveWaveDataPara(TmpPath, "Wave form graphic", True)
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                DefFil.FIL_SaveWaveDataPara(TmpPath, "Wave form graphic", False)
            End If
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)
        Catch ex As Exception
            System.Threading.Thread.CurrentThread.CurrentUICulture = GLB15.culture
            Glb1.Void = uty.UTY_ErrBox(rm.GetString("WriteWaveGraphicData").ToString)
            MsgBox(ex.ToString)
        Finally
            working(False, False)
            fDragAndDropDisabled = False
        End Try

    End Sub

    Private Sub BtnHoZon()

        Dim FileName As String = Nothing
        Dim FormInstance As New FrmWavSav
        ' FrmWavSav decides which kind of save runs, and the matching menu handler is called with
        ' its own menu item as sender. Any other return value, such as an empty string, does
        ' nothing.
        Dim TmpRet As String = FormInstance.Exec(FileName)
        FormInstance.Dispose()

        Select Case TmpRet
            Case "parameter" : MnuKeKkaPrmHoZon_Click(Me.MnuKeKKaPrmHoZon, New System.EventArgs())
            Case "condition" : MnuZyouKenHoZon_Click(Me.MnuZyouKenHoZon, New System.EventArgs())
            Case "result" : MnuKeKkaHoZon_Click(Me.MnuKeKKaHoZon, New System.EventArgs())
            Case Else

        End Select

    End Sub
    Private Function SetSaveFilterWGD(ByVal target As String) As String
        ' F_FILTER_WGD is the fallback when the target is not wgc, wgd or wgp.
        SetSaveFilterWGD = Fil.F_FILTER_WGD

        Dim A6 As Boolean = False
        ' A6 filters are chosen when trigger averaging is 1 or sample_time exceeds 255. For
        ' example, sample_time 300 with averaging off still selects F_FILTER_WGC_A6 for a wgc
        ' save.
        If WGD.GLB_WaveMC.triger_averageing = 1 Or WGD.GLB_WaveMC.sample_time > 255 Then
            A6 = True
        Else
            A6 = False
        End If

        Select Case target
            Case "wgc"
                If A6 Then
                    SetSaveFilterWGD = Fil.F_FILTER_WGC_A6
                Else
                    SetSaveFilterWGD = Fil.F_FILTER_WGC
                End If
            Case "wgd"
                If A6 Then
                    SetSaveFilterWGD = Fil.F_FILTER_WGD_A6
                Else
                    SetSaveFilterWGD = Fil.F_FILTER_WGD
                End If
            Case "wgp"
                If A6 Then
                    SetSaveFilterWGD = Fil.F_FILTER_WGP_A6
                Else
                    SetSaveFilterWGD = Fil.F_FILTER_WGP
                End If
            Case Else
        End Select

    End Function
    Private Sub SetSaveModeWGD(ByVal Fname As String, ByVal Extension As String)

        ' The last four characters of the chosen path are compared with the extension plus 6.
        ' "data.wgd6" ends in "wgd6" and gives A6, while "data.wgd5", a different extension or an
        ' empty path give A5.
        If Microsoft.VisualBasic.Right(Fname, 4) = Extension & "6" Then
            GLB_SaveMode_WGD = AmpMode.A6
        Else
            GLB_SaveMode_WGD = AmpMode.A5
        End If

    End Sub
    Private Function SanSyouYomiDashi(ByRef FileName As String) As Boolean

        ' An empty file name returns False without loading. Otherwise GLB_DEFFIL_WavRefLoading is
        ' True only for the FIL_LoadWaveData call, and that call's result is returned.
        SanSyouYomiDashi = False

        If FileName <> "" Then               'ファイル指定有り

            DefFil.GLB_DEFFIL_WavRefLoading = True
            SanSyouYomiDashi = CBool(DefFil.FIL_LoadWaveData(FileName))
            DefFil.GLB_DEFFIL_WavRefLoading = False

        End If

    End Function
    Private Function BanNouYomiKomi(ByRef Extentions As String, ByRef TypeName_Renamed As String) As String
        'WavLodファンクション

        Dim TmpPath As String
        Dim TmpRet As String
        Dim i As Short


        ' pFileName and pLoadItem are cleared and the result defaults to "cancel", so every early
        ' exit leaves them empty and reports cancel.
        pFileName = ""
        pLoadItem = ""

        BanNouYomiKomi = "cancel"

        Dim fahf As New FrmPrmSel
        Dim argmode1 As String = "wgd"
        Dim fs As FrmPrmSel = fahf
        TmpPath = fs.Exec(argmode1, Extentions, TypeName_Renamed, Glb0.PrmSelDefault.MyDocu)
        fahf.Dispose()

        ' An empty path from FrmPrmSel skips loading entirely and the function returns "cancel".
        If TmpPath <> "" Then
            Dim SaimeVal As Boolean = True
            Dim Text As String
            ' The last five characters decide the route. Files ending in .wgd5, .wgd6, .wgp5 or
            ' .wgp6 are first loaded into GLB_WaveMC_ForCheckReference and compared with the
            ' current settings. Any other extension is loaded directly with SaimeVal forced to
            ' False.
            Text = Microsoft.VisualBasic.Right(TmpPath, 5)
            If Text = ".wgd5" OrElse Text = ".wgp5" OrElse Text = ".wgd6" OrElse Text = ".wgp6" Then

                WGD.GLB_WaveMC_ForCheckReference.Initialize()
                ' This flag must be cleared on every path after the load, which is why the failure
                ' branch clears it before jumping to the exit.
                GLB_DEFFIL_WavDatCheckReference = True                      'GLB_WaveMC_ForCheckReferenceのデータをロードする
                If Not DefFil.FIL_LoadWaveData(TmpPath) Then
                    GLB_DEFFIL_WavDatCheckReference = False
                    GoTo EventExitSub                                                                              '指定したファイルを読み込めない場合はキャンセル
                End If

                ''T-0203-18 クリート波形はMesNoとMesReqの両方が一致しないと同じグラフと判断しない
                ''2008/04/26
                For i = LBound(WGD.GLB_WaveMC_ForCheckReference.MesNo) To UBound(WGD.GLB_WaveMC_ForCheckReference.MesNo)
                    ' The loop uses the bounds of the check copy's MesNo and indexes the current
                    ' MesNo and MesReq with the same i, so both arrays must share bounds. SaimeVal
                    ' stays True only if every MesNo and MesReq pair matches.
                    If WGD.GLB_WaveMC_ForCheckReference.MesNo(i) = WGD.GLB_WaveMC.MesNo(i) And WGD.GLB_WaveMC_ForCheckReference.MesReq(i) = WGD.GLB_WaveMC.MesReq(i) Then
                    Else
                        SaimeVal = False                                                                           '測定読み込み信号が異なれば測定値の波形クリアはしない
                        Exit For
                    End If
                Next

                ''T-0203-86 - sampltimeも比較条件に入れる
                If SaimeVal = True Then
                    ' The sample_unit and sample_time must also match. A file with the same
                    ' measurement numbers but a different sample_time gives SaimeVal False.
                    If WGD.GLB_WaveMC_ForCheckReference.sample_unit = WGD.GLB_WaveMC.sample_unit And WGD.GLB_WaveMC_ForCheckReference.sample_time = WGD.GLB_WaveMC.sample_time Then
                    Else
                        SaimeVal = False
                    End If
                End If

                ' Both loading flags are cleared once the comparison is done, before the load
                ' dialog opens.
                GLB_DEFFIL_WavDatCheckReference = False
                GLB_DEFFIL_WavRefLoading = False

            Else
                If Not DefFil.FIL_LoadWaveData(TmpPath) Then
                    GoTo EventExitSub                                                                              '指定したファイルを読み込めない場合はキャンセル
                End If
                SaimeVal = False
            End If

            Dim fahf2 As New FrmWavLod
            Dim args12do As String = rm.GetString("ReadWaveGraphicData").ToString
            Dim fs2 As FrmWavLod = fahf2
            ' SaimeVal tells the load dialog whether the file matched the current measurement
            ' setup.
            TmpRet = fs2.Exec(TmpPath, args12do, SaimeVal)
            fahf2.Dispose()

            ' InStr returns the position of "cancel", so any result containing it, such as
            ' "cancel" itself at position 1, counts as cancelled, as does an empty result. Under
            ' Option Strict Off the numeric InStr result is combined with the Boolean by Or, and
            ' any nonzero value takes the exit.
            If InStr(TmpRet, "cancel") Or (TmpRet = "") Then GoTo EventExitSub
            ' Only a completed load stores the path and load item, enables Timer2 and returns the
            ' dialog's result instead of "cancel".
            pFileName = TmpPath
            pLoadItem = TmpRet
            Timer2.Enabled = True
            BanNouYomiKomi = TmpRet
        End If


EventExitSub:

    End Function

End Class
End Namespace
