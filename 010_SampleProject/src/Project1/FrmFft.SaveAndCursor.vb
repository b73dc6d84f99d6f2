' Saves the frequency analysis to "fcc" or "fcp" files, copies the current measurement into the
' reference data set, routes toolbar clicks, and drives the graph's zoom, scroll and frequency
' cursor from scroll bars and the mouse. A save runs from BtnHoZon into one menu handler, which
' calls FIL_SelectFile, copies the buffers into FileRD and FileRefRD, calls SaveCtrl and then
' calls FIL_SaveFreq. The mouse handlers share CurMouseDownX/Y, CurIndex and the bitmaps
' Picture1Bitmap, Picture1Bitmap_boxback and Picture1Bitmap_bak. MouseDown records the press
' point, MouseMove draws a zoom box, moves the cursor or drag-scrolls, and MouseUp applies the
' zoom or ends the drag. HScrCsr holds the cursor as 1000 × log10 of a GGD/PGD point index, and
' HScrCsr_Scroll_Renamed turns that back into the index.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Threading
Imports System.Globalization
Namespace Project1
Partial Friend Class FrmFft
    Inherits System.Windows.Forms.Form

    '=========================================================================================
    ' Description : ファイル操作メニュー

    Public Sub MnuHoZonCnd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHoZonCnd.Click

        ' The load button stays disabled for the whole save, and the Finally block re-enables it
        ' on every exit path, including the early Exit Sub and Return.
        FileLoad.Enabled = False

        Try

            Dim FileName As String
            Dim r As Integer
            Dim Saved As Boolean
            Dim FrmFrqSav As New FrmRem
            ' The FrmRem dialog reports its outcome through GLB_OK, so it is disposed before
            ' GLB_OK is checked.
            FrmFrqSav.Exec(CShort(2), rm.GetString("FrmFFT_FrmFFT_MnuHenSyuComment_Click_Comment").ToString(), rm.GetString("FrmFFT_FrmFFT_MnuHoZonCnd_Click_Comment").ToString())
            FrmFrqSav.Dispose()

            If Not GLB_OK Then Exit Sub

            ' An empty string means the file dialog was cancelled, and nothing is written.
            FileName = FIL_SelectFile("idt", "write", F_FILTER_FCC)
            If FileName = "" Then Exit Sub

            '$DEP/BOM対応
            If GLB_CheckExtension(FileName, "fcc", False) = False Then Return


            '波形データのコピー
            FileRD = RD
            ' Initialize runs before the element loop, so whatever it resets, FileRD's RBuf, IBuf
            ' and OBuf end up holding RD's values for indices 0 through 4106.
            FileRD.Initialize()
            For r = 0 To 4106
                FileRD.RBuf(r) = RD.RBuf(r)
                FileRD.IBuf(r) = RD.IBuf(r)
                FileRD.OBuf(r) = RD.OBuf(r)
            Next r


            FileRefRD = RefRD
            ' The reference buffers get the same Initialize-then-copy order, so both data sets go
            ' to the file.
            FileRefRD.Initialize()
            For r = 0 To 4106
                FileRefRD.RBuf(r) = RefRD.RBuf(r)
                FileRefRD.IBuf(r) = RefRD.IBuf(r)
                FileRefRD.OBuf(r) = RefRD.OBuf(r)
            Next r

            SaveCtrl(FileFV)
            ' A True result from FIL_SaveYame aborts the save before any file content is written.
            If FIL_SaveYame(FileName) = True Then Exit Sub

            ' For any resource encoding other than UTF-16, the UI culture is forced to en-US while
            ' FIL_SaveFreq runs, the last flag is passed as True, and the form's culture is
            ' restored right afterwards.
            If rm.GetString("EncordName").ToString() <> "UTF-16" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                Saved = FIL_SaveFreq(FileName, True, True, False, False, "Frequency characteristics", True)
                Thread.CurrentThread.CurrentUICulture = culture
            Else
                Saved = FIL_SaveFreq(FileName, True, True, False, False, "Frequency characteristics", False)
            End If

            ' The culture is set back again before the failure message, so the message text comes
            ' from the form's own culture resources.
            If Saved = False Then
                Thread.CurrentThread.CurrentUICulture = culture
                MsgBox(rm.GetString("NotSaved").ToString(), , rm.GetString("FrmFFT_FrmFFT_MnuHoZonCnd_Click_Save").ToString())
            End If
        Finally
            FileLoad.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as MnuHoZonCnd_Click with three differences: it uses the "fcp"
    ''' extension, it copies the comment rows, and it may read motor parameters. It also passes True
    ''' for FIL_SaveFreq's third and fourth flags.
    ''' </summary>
    Public Sub MnuHoZonPrm_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuHoZonPrm.Click

        FileLoad.Enabled = False

        Try

            Dim FileName As String
            Dim r As Integer
            Dim Saved As Boolean
            Dim FrmFrqSav As New FrmRem
            FrmFrqSav.Exec(CShort(2), rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Title").ToString(), rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Comment").ToString())
            FrmFrqSav.Dispose()

            If Not GLB_OK Then Exit Sub

            FileName = FIL_SelectFile("idt", "write", F_FILTER_FCP)
            If FileName = "" Then Exit Sub

            '$DEP/BOM対応
            If GLB_CheckExtension(FileName, "fcp", False) = False Then Return
            '波形データのコピー
            FileRD = RD
            FileRD.Initialize()
            For r = 0 To 4106
                FileRD.RBuf(r) = RD.RBuf(r)
                FileRD.IBuf(r) = RD.IBuf(r)
                FileRD.OBuf(r) = RD.OBuf(r)
            Next

            FileRefRD = RefRD
            FileRefRD.Initialize()
            For r = 0 To 4106
                FileRefRD.RBuf(r) = RefRD.RBuf(r)
                FileRefRD.IBuf(r) = RefRD.IBuf(r)
                FileRefRD.OBuf(r) = RefRD.OBuf(r)
            Next

            ' SaveCtrl runs after both buffer copies and before FIL_SaveYame, matching the
            ' condition save.
            Call SaveCtrl(FileFV)  '%FIX 97/07/09 波形表示
            '%FIX_E

            'コメントを保存用エリアにコピー応急処置   '%FIX 97/07/03 保存コメント
            For r = 0 To 19
                ' Row 2 of GLB_Comment is copied over row 0 for entries 0 to 19, so row 0 holds
                ' the comment to be saved when FIL_SaveYame and FIL_SaveFreq run.
                GLB_Comment(0, r) = GLB_Comment(2, r)
            Next

            If FIL_SaveYame(FileName) = True Then Exit Sub

            '//////////////ANT 追加　２覧性
            If PTM <> 0 Then
                ' When PTM is nonzero, the user is told that parameters will be received, and
                ' PMT_ReadParam runs before the file is written.
                MsgBox(rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara").ToString(), , rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_ReceivePara_Title").ToString())

                Call PMT_ReadParam()
                'ダイアログボックスがでる (モータからパラメータを読みますか？)
            End If

            '//////////////ANT 追加　２覧性
            If rm.GetString("EncordName").ToString() <> "UTF-16" Then
                Thread.CurrentThread.CurrentUICulture = New CultureInfo("en-US", False)
                Saved = FIL_SaveFreq(FileName, True, True, True, True, "Frequency characteristics", True)
                Thread.CurrentThread.CurrentUICulture = culture
            Else
                Saved = FIL_SaveFreq(FileName, True, True, True, True, "Frequency characteristics", False)
            End If

            If Saved = False Then
                Thread.CurrentThread.CurrentUICulture = culture
                MsgBox(rm.GetString("NotSaved").ToString(), vbOKOnly, rm.GetString("FrmFFT_FrmFFT_MnuHoZonPrm_Click_Save").ToString())
            End If
        Finally
            FileLoad.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Asks FrmFrqSav which kind of save to do, based on RD.Mode, and calls the matching menu
    ''' handler directly. Any return string not listed falls through to Dispose and does nothing.
    ''' </summary>
    Private Sub BtnHoZon()
        Dim FrmFrqSav As New FrmFrqSav

        Select Case FrmFrqSav.Exec(RD.Mode)
            Case "parameter"
                Call MnuHoZonPrm_Click(MnuHoZonPrm, New System.EventArgs())
            Case "condition"
                Call MnuHoZonCnd_Click(MnuHoZonCnd, New System.EventArgs())
            Case "result"
                Call MnuHoZonDat_Click(MnuHoZonDat, New System.EventArgs())
            Case "cancel"
                ' The cancel branch disposes the dialog itself, because Exit Sub skips the Dispose
                ' at the end.
                FrmFrqSav.Dispose()
                Exit Sub
        End Select
        FrmFrqSav.Dispose()
    End Sub

    '=========================================================================================
    ' Function : ファイル操作関連ルーチン
    ' Return   : 無し
    ' Argment  : 無し
    ' Effect   : フォームの全てのActiveX Control に関連した処理を行なう
    ' Caution  :
    '=========================================================================================
    'UPGRADE_NOTE: bInit は、新しいプロパティ変数ではなくなりました、Init にマップされました。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"' をクリックしてください。
    Private Sub Fil_SaveFile_FCS(Optional ByVal Init As Boolean = False)

        ' With Init set, the smoothing value is reset to 12; otherwise it is taken from the
        ' CmbWindow control. Either way, it is written to m_UserCondFile together with the
        ' frequency settings.
        If Init = True Then
            PVT_Smoothing = 12
        Else
            PVT_Smoothing = CInt(CmbWindow.Value)
        End If

        FIL_SaveFrequencySetting(m_UserCondFile, PVT_Smoothing) 'ユーザー設定条件保存

    End Sub


    '=========================================================================================
    ' Description : コンディションをリファレンスに転送

    Public Sub MnuTenSouSanSyou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuTenSouSanSyou.Click

        Dim r As Integer

        ' The current measurement is copied into the reference only when RD.DataReady is set;
        ' otherwise the click does nothing.
        If RD.DataReady = True Then
            RefRD = RD

            RefRD.Initialize()
            ' As in the save handlers, Initialize comes first and the element-wise copy second, so
            ' the reference buffers match RD for indices 0 to 4106.
            For r = 0 To 4106
                RefRD.RBuf(r) = RD.RBuf(r)
                RefRD.IBuf(r) = RD.IBuf(r)
                RefRD.OBuf(r) = RD.OBuf(r)
            Next r

            RefGGD = GGD

            RefGGD.Initialize()
            ' The plot buffers are copied for indices 0 to 4096, along with the 20 comment
            ' entries, for both GGD and PGD.
            For r = 0 To 4096
                RefGGD.XBuf(r) = GGD.XBuf(r)
                RefGGD.YBuf(r) = GGD.YBuf(r)
            Next
            For r = 0 To 19
                RefGGD.comment(r) = GGD.comment(r)
            Next r

            RefPGD = PGD

            RefPGD.Initialize()
            For r = 0 To 4096
                RefPGD.XBuf(r) = PGD.XBuf(r)
                RefPGD.YBuf(r) = PGD.YBuf(r)
            Next
            For r = 0 To 19
                RefPGD.comment(r) = PGD.comment(r)
            Next r

            ' ReflectDataReady runs before the plot colours are set. The reference curves then get
            ' RGB(255,127,127), so RefreshGraph can draw them apart from the live data.
            ReflectDataReady()

            RefGGD.PlotCol = RGB(255, 127, 127)
            RefPGD.PlotCol = RGB(255, 127, 127)

            RefreshGraph()
        End If
    End Sub

    '=========================================================================================
    ' Function : コンボボックス関連ルーチン
    ' Return   : 無し
    ' Argment  : 無し
    ' Effect   : フォームの全てのActiveX Control に関連した処理を行なう
    ' Caution  :
    '=========================================================================================
    Private Sub AdjWindow()
        'UPGRADE_WARNING: NumericUpDown プロパティ CmbWindow.Value には、新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        CmbWindow.Text = CStr(CmbWindow.Value)
        ' Copies the numeric value into the control's text and repaints it, so the displayed text
        ' matches the value.
        CmbWindow.Refresh()
    End Sub
    '
    Private Sub CmbWindow_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbWindow.ValueChanged
        ' A new window value recomputes both the live and reference FFTs. If the cursor is on, it
        ' is placed again at its current scroll value so its labels show the new results, and then
        ' the graph is redrawn.
        DoFFT(False)
        DoRefFFT(False)

        If ChkCsr.CheckState = CheckState.Checked Then
            Call HScrCsr_Scroll_Renamed(HScrCsr.Value)
        End If
        RefreshGraph()
    End Sub

    '=========================================================================================
    ' Function : グラフィック関連ルーチン
    ' Return   : 無し
    ' Argment  : 無し
    ' Effect   : フォームの全てのActiveX Control に関連した処理を行なう
    ' Caution  :
    '=========================================================================================
    Private Sub PicGrp_Paint(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles PicGrp.Paint 'UPGRADE_WARNING: イベント PicGrp.Paint には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        ' Stretches the off-screen Picture1Bitmap onto the control, using the bitmap's full width
        ' and the control's height as the source area. Nothing is drawn while the bitmap is
        ' Nothing.
        With GGD
            Dim h As Double
            Dim w As Double
            If Not (Picture1Bitmap Is Nothing) Then
                w = 2 * .LEFT_Renamed + .Width
                h = PicGrp.Height
                eventArgs.Graphics.DrawImage(Picture1Bitmap, New Rectangle(0, 0, PicGrp.Width, PicGrp.Height), 0, 0, Picture1Bitmap.Width, CInt(h), GraphicsUnit.Pixel)
            End If
        End With
    End Sub

    '=========================================================================================
    ' Function : ツールバー関連ルーチン
    ' Return   : 無し
    ' Argment  : 無し
    ' Effect   : フォームの全てのActiveX Control に関連した処理を行なう
    ' Caution  :
    '=========================================================================================
    Private Sub TBar_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles FileLoad.Click, Save.Click, Comment.Click, Print.Click, ToReference.Click, EnaRef.Click, Escape.Click, SokuTei.Click, Kaiseki.Click, callHelp.Click, ScreenCap.Click, MesureGet.Click
        ' Dispatches on the button's Name, which is resolved late-bound under Option Strict Off.
        ' Most buttons reuse the matching menu click handler, so a toolbar click and a menu click
        ' behave the same.
        Select Case sender.Name
            '読み込み
            Case "FileLoad"
                BtnYomiKomi()
                '保存
            Case "Save"
                BtnHoZon()

            Case "ToReference"
                MnuTenSouSanSyou_Click(MnuTenSouSanSyou, New System.EventArgs())

            Case "Comment"
                MnuHenSyuComment_Click(MnuHenSyuComment, New System.EventArgs())

            Case "SokuTei"
                MnuSokuTei_Click(MnuSokuTei, New System.EventArgs())

            Case "Kaiseki"
                MnuKaiseki_Click(MnuKaiseki, New System.EventArgs())

            Case "Print"
                MnuInSatu_Click(MnuInSatu, New System.EventArgs())

            Case "callHelp"
                ' Help opens at the table of contents only when a help file is set; otherwise an
                ' error message is shown.
                If HelpProvider1.HelpNamespace <> vbNullString Then
                    Help.ShowHelp(Me, HelpProvider1.HelpNamespace, HelpNavigator.TableOfContents)
                Else
                    MsgBox(rm.GetString("HelpOpenErrorForNone").ToString())
                End If

            Case "EnaRef"
                MnuDspRef_Click(MnuDspRef, New System.EventArgs())

            Case "Escape"
                Me.Close()
                'ScreenCap機能追加
            Case "ScreenCap"
                ' The capture is not taken here. It is deferred to TimScrCap_Tick, which fires
                ' after this click handler has returned.
                TimScrCap.Enabled = True

            Case "MesureGet"
                GetMeasure()

        End Select
    End Sub

    Private Sub TimScrCap_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimScrCap.Tick
        ' The timer is disabled first so that each ScreenCap click takes exactly one capture of
        ' the window's size, position and state.
        TimScrCap.Enabled = False
        GetScreen(Size, Location.Y, Location.X, Me.WindowState)
    End Sub


    '=========================================================================================
    ' Function : スクロールバー関連ルーチン
    ' Return   : 無し
    ' Argment  : 無し
    ' Effect   : フォームの全てのActiveX Control に関連した処理を行なう
    ' Caution  :
    '=========================================================================================
    Private Sub HScrUpd()
        ' The offset scales with the zoom. For example, HScr(1)=200 and HScr(0)=50 give XOff = 200
        ' × 50 / 1000 = 10. GGD and PGD get the same XOff and XMag, so both graphs pan and zoom
        ' together.
        GGD.XOff = (HScr(1).Value * HScr(0).Value) / 1000.0F

        PGD.XOff = (HScr(1).Value * HScr(0).Value) / 1000.0F
        GGD.XMag = HScr(1).Value
        PGD.XMag = HScr(1).Value
    End Sub

    Private Sub HScr_Change(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'UPGRADE_WARNING: イベント HScr_Change には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        HScrUpd()
        ' The graph is redrawn after every change so it shows the new offsets.
        RefreshGraph()
    End Sub

    Private Sub HScr_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The position of the sender in the HScr array picks which bar is forwarded to
        ' HScr_Change.
        Dim Index As Integer = Array.IndexOf(HScr, sender)
        'UPGRADE_WARNING: イベント HScr_Scroll には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        HScr_Change(HScr(Index), New System.EventArgs())
    End Sub

    Private Sub VScrUpd()
        ' The gain graph uses VScr(0) and VScr(1), and the phase graph uses VScr(2) and VScr(3).
        ' Offsets are negated, and magnifications are divided by 100, so a value of 150 gives a
        ' magnification of 1.5.
        GGD.YOff = -VScr(0).Value
        GGD.YMag = VScr(1).Value / 100

        PGD.YOff = -VScr(2).Value
        PGD.YMag = VScr(3).Value / 100
    End Sub

    Private Sub VScr_Change(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'UPGRADE_WARNING: イベント VScr_Change には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        VScrUpd()
        RefreshGraph()
    End Sub

    Private Sub VScr_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The position of the sender in the VScr array picks which bar is forwarded to
        ' VScr_Change.
        Dim Index As Integer = Array.IndexOf(VScr, sender)
        'UPGRADE_WARNING: イベント VScr_Scroll には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        VScr_Change(VScr(Index), New System.EventArgs())
    End Sub

    Private Sub PicGrp_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicGrp.MouseMove
        ' The standard MouseButtons values divided by &H100000 give 1 for left, 2 for right and 4
        ' for middle. ModifierKeys is scaled the same way by &H10000.
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim x As Single = eventArgs.X / Grp.GrpScale_x
        Dim Y As Single = eventArgs.Y / Grp.GrpScale_y
        Dim BufY As Double
        Select Case Button
            Case 1 'Left
                If ChkCsr.CheckState = False Then
                    '---------------------------------- Haba ----------------------------------
                    'Horizontal Scroll Disabled?
                    If HScr(1).Enabled = False Then Exit Sub

                    ' In zoom-box mode, raw pixel coordinates replace the scaled ones, to match
                    ' CurMouseDownX/Y, which were recorded in pixels.
                    x = eventArgs.X
                    Y = eventArgs.Y
                    Dim gr As Graphics = Graphics.FromImage(Picture1Bitmap)
                    BufY = PicGrp.Height()
                    ' The snapshot taken at MouseDown is restored first, so only one rubber-band
                    ' box is visible at a time.
                    gr.DrawImage(Picture1Bitmap_boxback, New Rectangle(0, 0, PicGrp.Width, PicGrp.Height), 0, 0, Picture1Bitmap_boxback.Width, CInt(BufY), GraphicsUnit.Pixel)
                    gr.Dispose()
                    ' The box is drawn only when the drag goes down-right or up-left, which are
                    ' the two directions MouseUp turns into a zoom change.
                    If (CurMouseDownX < x And CurMouseDownY < Y) Or (CurMouseDownX > x And CurMouseDownY > Y) Then
                        Grp.GRP_Box(Picture1Bitmap, CurMouseDownX, CurMouseDownY, x, Y)
                    End If
                    PicGrp.Invalidate()

                    Exit Sub
                    '---------------------------------- Haba ----------------------------------
                End If
                '----------- dB ------------
                Dim FormCheck As Double
                ' GRP_XPos maps the scaled x to a point position, which is stored as 1000 × log10
                ' of that position. For example, 100 becomes 2000, and HScrCsr_Scroll_Renamed's
                ' 10^(v/1000) turns it back into 100.
                FormCheck = 1000 * (Log(Grp.GRP_XPos(GGD, x)) / Log(10#))
                If HScrCsr.Minimum > FormCheck Then
                    'UPGRADE_ISSUE: HScrCsr.Min プロパティはサポートされていません。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="368D2A3E-4A95-4FF7-8DB7-0D04CD8F35FC"' をクリックしてください。
                    FormCheck = HScrCsr.Minimum
                End If
                ' The value is clamped between Minimum and Maximum − LargeChange + 1, which is the
                ' highest value a user can reach by scrolling the bar.
                If HScrCsr.Maximum - HScrCsr.LargeChange + 1 < FormCheck Then
                    FormCheck = HScrCsr.Maximum - HScrCsr.LargeChange + 1
                End If

                HScrCsr.Value = CInt(FormCheck)


                ' The cursor index and the labels are updated first. The clean plot is then
                ' restored from Picture1Bitmap_bak, and the cursor, value and mark are drawn again
                ' on both graphs, so earlier cursor drawings do not build up.
                HScrCsr_Scroll_Renamed(HScrCsr.Value)
                If Picture1Bitmap Is Nothing Then Exit Sub
                Dim gr2 As Graphics = Graphics.FromImage(Picture1Bitmap)
                Dim BufY3 As Double = PicGrp.Height()
                gr2.DrawImage(Picture1Bitmap_bak, New Rectangle(0, 0, PicGrp.Width, PicGrp.Height), 0, 0, Picture1Bitmap_bak.Width, CInt(BufY3), GraphicsUnit.Pixel)
                gr2.Dispose()
                Grp.DrawCursor(Picture1Bitmap, GGD)

                Grp.DrawCursorValue(Picture1Bitmap, GGD)
                Grp.DrawMark(Picture1Bitmap, GGD)

                Grp.DrawCursor(Picture1Bitmap, PGD)

                Grp.DrawCursorValue(Picture1Bitmap, PGD)
                Grp.DrawMark(Picture1Bitmap, PGD)


                Me.Refresh()

            Case 2 'Right
                'MouseMove while still RightButtonDown
                If HScr(0).Enabled = True Then
                    ' Right-drag scrolling works only when MouseDown set CurIndex to 10, meaning
                    ' the press was inside the plot area.
                    If CurIndex = 10 Then
                        x = eventArgs.X
                        Y = eventArgs.Y

                        'Compare with Last Mouse Down Position
                        If CompareCurMouseDown(CShort(x), CShort(Y)) = False Then
                            PicGrp.Cursor = System.Windows.Forms.Cursors.NoMoveHoriz

                            'Drag Mode
                            If CurMouseDownX < x Then
                                ' The scroll moves 5 units per pixel of horizontal travel, clamped
                                ' to the bar's limits. For example, moving from X=100 to X=120
                                ' adds 100 to HScr(0).
                                If HScr(0).Maximum < HScr(0).Value + (x - CurMouseDownX) * 5 Then
                                    HScr(0).Value = HScr(0).Maximum
                                Else
                                    HScr(0).Value = HScr(0).Value + (x - CurMouseDownX) * 5
                                End If
                            ElseIf CurMouseDownX > x Then
                                If HScr(0).Minimum > HScr(0).Value - (CurMouseDownX - x) * 5 Then
                                    HScr(0).Value = HScr(0).Minimum
                                Else
                                    HScr(0).Value = HScr(0).Value - (CurMouseDownX - x) * 5
                                End If
                            End If
                            ' The reference point moves with each step, so the next step is
                            ' measured from here and not from the original press.
                            CurMouseDownX = x
                            CurMouseDownY = Y
                        End If
                    End If
                End If
            Case Else
                'Nop
        End Select
    End Sub

    Private Sub PicGrp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PicGrp.MouseUp
        Dim Button As Short = CShort(e.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim x As Single = e.X
        Dim Y As Single = e.Y
        Select Case Button
            Case 1 'Left
                If ChkCsr.CheckState = False Then

                    '---------------------------------- Haba ----------------------------------
                    'Horizontal Scroll Disabled?
                    If HScr(1).Enabled = False Then Exit Sub

                    ' Releasing the button removes the rubber-band box by restoring the snapshot
                    ' taken at MouseDown.
                    Dim gr As Graphics = Graphics.FromImage(Picture1Bitmap)
                    Dim BufY As Double = PicGrp.Height()
                    gr.DrawImage(Picture1Bitmap_boxback, New Rectangle(0, 0, PicGrp.Width, PicGrp.Height), 0, 0, Picture1Bitmap_boxback.Width, CInt(BufY), GraphicsUnit.Pixel)
                    gr.Dispose()
                    PicGrp.Invalidate()

                    ' The zoom changes by 5 units per pixel of horizontal drag, clamped to the
                    ' bar's limits. Pressing at (50,40) and releasing at (90,80) adds 200 to
                    ' HScr(1), while the reverse drag subtracts the same amount. Drags in the
                    ' other two diagonal directions leave the zoom unchanged.
                    If CurMouseDownX < x And CurMouseDownY < Y Then
                        If HScr(1).Maximum < HScr(1).Value + (x - CurMouseDownX) * 5 Then
                            HScr(1).Value = HScr(1).Maximum
                        Else
                            HScr(1).Value = HScr(1).Value + (x - CurMouseDownX) * 5
                        End If
                    ElseIf CurMouseDownX > x And CurMouseDownY > Y Then
                        If HScr(1).Minimum > HScr(1).Value - (CurMouseDownX - x) * 5 Then
                            HScr(1).Value = HScr(1).Minimum
                        Else
                            HScr(1).Value = HScr(1).Value - (CurMouseDownX - x) * 5
                        End If
                    End If
                    Exit Sub
                    '---------------------------------- Haba ----------------------------------

                End If
            Case 2 'Right
                'Horizontal Scroll Started?
                If CurIndex = 10 And PicGrp.Cursor = System.Windows.Forms.Cursors.NoMoveHoriz Then
                    PicGrp.Cursor = System.Windows.Forms.Cursors.Default
                    CurIndex = -1
                End If
            Case Else
                'Nop
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when the point lies strictly within 10 pixels of the last press on both axes.
    ''' With the press at X=100, X=109 is inside and X=110 is not.
    ''' </summary>
    Private Function CompareCurMouseDown(ByVal x As Short, ByVal Y As Short) As Boolean
        Dim DeltaX As Short = 10
        Dim DeltaY As Short = 10
        CompareCurMouseDown = False
        If x > CurMouseDownX - DeltaX And x < CurMouseDownX + DeltaX Then
            If Y > CurMouseDownY - DeltaY And Y < CurMouseDownY + DeltaY Then
                CompareCurMouseDown = True
            End If
        End If
    End Function

    Private Sub PicGrp_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles PicGrp.MouseDown
        Dim Button As Short = CShort(eventArgs.Button \ &H100000)
        Dim Shift As Short = CShort(System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim x As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y
        ' The press point is stored for every button, because the box, zoom and drag code all
        ' measure from it.
        CurMouseDownX = x
        CurMouseDownY = Y
        Select Case Button
            Case 1 'Left
                If ChkCsr.CheckState = False Then

                    '---------------------------------- Haba ----------------------------------
                    'Horizontal Scroll Disabled?
                    If HScr(1).Enabled = False Then Exit Sub

                    '再描画用変数に保存
                    Dim BufGr As Graphics = Graphics.FromImage(Picture1Bitmap_boxback)
                    ' The current plot is saved into Picture1Bitmap_boxback, so the box drawn
                    ' during MouseMove can be erased and drawn again over a clean image.
                    BufGr.DrawImage(Picture1Bitmap, 0, 0, Picture1Bitmap.Width, Picture1Bitmap.Height)
                    BufGr.Dispose()
                    '---------------------------------- Haba ----------------------------------

                Else
                    ' In cursor mode, a plain click is replayed as a MouseMove with the same
                    ' button, converted back to MouseButtons by × &H100000, so the cursor jumps to
                    ' the click without any drag.
                    PicGrp_MouseMove(Picture1Bitmap, New System.Windows.Forms.MouseEventArgs(Button * &H100000, 0, CInt(x), CInt(Y), 0))
                End If
            Case 2 'Right
                If HScr(0).Enabled = True Then
                    'Down mouse in Active Cursor
                    Dim Pos As Single = Y

                    '---------------------------------- Haba ----------------------------------
                    If Pos > Grp.grpY(GGD.Top) And Pos < Grp.grpY(GGD.Top + GGD.Height) Then
                        '範囲中
                        Pos = x
                        If Pos > Grp.grpX(GGD.LEFT_Renamed) And Pos < Grp.grpX(GGD.LEFT_Renamed + GGD.Width) Then
                            CurIndex = 10            'Point in GGD
                        Else
                            CurIndex = -1           'None Section
                        End If
                    End If

                    If Pos > Grp.grpY(PGD.Top) And Pos < Grp.grpY(PGD.Top + PGD.Height) Then
                        '範囲中
                        Pos = x
                        If Pos > Grp.grpX(GGD.LEFT_Renamed) And Pos < Grp.grpX(GGD.LEFT_Renamed + GGD.Width) Then
                            CurIndex = 10            'Point in PGD
                        Else
                            CurIndex = -1           'None Section
                        End If
                    End If
                    '---------------------------------- Haba ----------------------------------

                End If
            Case 4 'Middle
                'Horizontal Scroll Disabled?
                If HScr(0).Enabled = False Then Exit Sub
                'Reset Zoom / Scroll
                HScr(0).Value = CInt(HScr(0).Minimum)
                HScr(1).Value = CInt(HScr(1).Minimum)
                VScr(0).Value = CInt(VScr(0).Minimum + (VScr(0).Maximum - VScr(0).Minimum) / 2)
                VScr(1).Value = CInt(VScr(1).Minimum)
                VScr(2).Value = CInt(VScr(2).Minimum + (VScr(2).Maximum - VScr(2).Minimum) / 2)
                VScr(3).Value = CInt(VScr(3).Minimum)
            Case Else
                'Nop
        End Select
    End Sub

    ''' <summary>
    ''' Scans XBuf from index 1 and returns the index just before the first point whose frequency,
    ''' 10^XBuf(i), is at or above GLB_FFTMaxFreq. If no point reaches it, the result is GLB_Points
    ''' − 1.
    ''' </summary>
    Private Function GetF(ByVal Friq As Double) As Double
        Dim i As Short
        Dim Found As Short
        Dim Max_Friq As Short

        Max_Friq = GLB_Points
        For i = 1 To Max_Friq
            Found = i - 1
            If 10 ^ GGD.XBuf(i) >= GLB_FFTMaxFreq Then Exit For
        Next i
        GetF = Found
    End Function

    Private Sub HScrCsr_Scroll_Renamed(ByVal newScrollValue As Integer)
        Dim hh As Short
        ' The scroll value is turned back into a point index, with CShort rounding the result. For
        ' example, 2000 gives 100, and 2500 gives 316.
        hh = CShort(10 ^ (newScrollValue / 1000))
        ' A cursor beyond the maximum FFT frequency is pulled back to the last point below it, and
        ' then capped at GGD.Owari.
        If 10 ^ GGD.XBuf(hh) > GLB_FFTMaxFreq Then
            hh = CShort(GetF(GLB_FFTMaxFreq))
        End If
        If hh > GGD.Owari Then hh = GGD.Owari
        ' The same index is used on both graphs, so their cursors always line up on one frequency.
        Grp.GRP_Cursor(Picture1Bitmap, GGD, hh)
        Grp.GRP_Cursor(Picture1Bitmap, PGD, hh)

        ' The frequency is formatted with no decimals and the two Y values with one decimal each.
        ' With the "#" format, a value that rounds to 0 shows as an empty string.
        LblFrq.Text = (10 ^ GGD.XBuf(hh)).ToString("#") & " " & rm.GetString("FrmFFT_FrmFFT_LblFrq_Unit").ToString()
        LblGin.Text = GGD.YBuf(hh).ToString("#.0") & " " & rm.GetString("FrmFFT_FrmFFT_LblGin_Unit").ToString()
        LblPas.Text = PGD.YBuf(hh).ToString("#.0") & " " & rm.GetString("FrmFFT_FrmFFT_LblPas_Unit").ToString()
    End Sub

    Private Sub HScrCsr_Change(ByVal newScrollValue As Integer)
        'UPGRADE_WARNING: イベント HScrCsr_Change には新しい動作があります。 詳細については、'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"' をクリックしてください。
        Call HScrCsr_Scroll_Renamed(newScrollValue)
        ' Unlike HScrCsr_Scroll_Renamed, this also redraws the graph and refreshes the form.
        Call RefreshGraph()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Returns the index in GGD.Hajime..GGD.Owari that has the largest GGD.YBuf value, starting
    ''' from a floor of -10000. A strict comparison keeps the first index on ties. An empty range,
    ''' or all values at or below -10000, returns 0.
    ''' </summary>
    Private Function MaxPeakF() As Short
        Dim hh As Short
        Dim Hu As Short
        Dim hosei As Double
        Dim lim_i As Short
        lim_i = GGD.Owari
        hosei = -10000
        For hh = GGD.Hajime To lim_i
            If GGD.YBuf(hh) > hosei Then
                hosei = GGD.YBuf(hh)
                Hu = hh
            End If
        Next hh
        MaxPeakF = Hu
    End Function

    ''' <summary>
    ''' Mirrors MaxPeakF for the smallest GGD.YBuf value, starting from a ceiling of 10000. It keeps
    ''' the first index on ties and returns 0 when no value falls below 10000.
    ''' </summary>
    Private Function MaxDipF() As Short
        Dim hh As Short
        Dim Hu As Short
        Dim hosei As Double
        Dim lim_i As Short
        lim_i = GGD.Owari
        hosei = 10000
        For hh = GGD.Hajime To lim_i
            If GGD.YBuf(hh) < hosei Then
                hosei = GGD.YBuf(hh)
                Hu = hh
            End If
        Next hh
        MaxDipF = Hu
    End Function

End Class
End Namespace
