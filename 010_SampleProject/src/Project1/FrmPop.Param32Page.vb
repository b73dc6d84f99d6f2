' Drives the 32-bit parameter page of FrmPop, where eight rows (a value box plus number, name,
' lower, upper and a fifth label) show GlbPop.GLB_PopParam32 starting at the parameter given by
' VScrPrm32.Value, so row i always shows parameter Value + i. Moving the bar runs
' VScrPrm32_Change, which fetches the 8-parameter pages the window covers through RecvPagePmt32,
' redraws the rows with DispPrmData32 and focuses row 0. Keys in a value box edit, send or restore
' the value, or move focus and scroll with wrap-around at both ends. Leaving a box reloads its
' stored value through a timer. The rest routes label clicks and scroll events, and handles
' connection loss, resume and the screen menu.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Project1
Partial Friend Class FrmPop
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナで必要です。"

#End Region

    '
    Private Sub RecvPagePmt32(ByRef PagTop As Short, ByRef ForceRead As Boolean)
        ' Fetches from the device the pages that an 8-row window starting at parameter PagTop
        ' overlaps, skipping pages listed in PVT_PrevPages32. Pages hold 8 parameters, so the
        ' window touches at most two: the page of its first row and the page of its last row,
        ' PagTop + 7.
        Dim addrCurrSht As Short
        Dim PrevInPageTop As String
        Dim CurrInPageTop As String

        If GlbPop.GLB_PopRecvByPage = False Then
            Exit Sub
        End If

        If msd_cmd.MSD_check(True, GLB15.rm.GetString("pop_pop_RecvPagePmt32_RCV32Pos").ToString) = False Then
            Exit Sub
        End If
        addrCurrSht = PagTop + 7

        ' Keys are page numbers formatted with " 000", a literal space and three digits, so each
        ' key is four characters wide and keys can be joined and searched with InStr. Example:
        ' PagTop 12 gives page 12 \ 8 = 1 here and 19 \ 8 = 2 below, keys " 001" and " 002".
        PrevInPageTop = VB6.Format(PagTop \ 8, " 000")

        CurrInPageTop = VB6.Format(addrCurrSht \ 8, " 000")

        ' A page is requested only if its key is absent, and it is passed as both the first and
        ' the last page of the receive call.
        If InStr(PVT_PrevPages32, PrevInPageTop) = 0 Then
            Glb1.Void = MSDA_cmd.MSDA_RecvPop32(CShort(Val(PrevInPageTop)), CShort(Val(PrevInPageTop)), GlbPop.GLB_PopParam32, "３２ビットポジショニングパラメータ受信中 ページ：")
            PVT_PrevPages32 = PVT_PrevPages32 & PrevInPageTop
        End If
        If InStr(PVT_PrevPages32, CurrInPageTop) = 0 Then
            Glb1.Void = MSDA_cmd.MSDA_RecvPop32(CShort(Val(CurrInPageTop)), CShort(Val(CurrInPageTop)), GlbPop.GLB_PopParam32, "３２ビットポジショニングパラメータ受信中 ページ：")
        End If
        ' The cache is replaced rather than extended, so it remembers only the pages of the latest
        ' window and scrolling back further reads again. When both rows fall on one page the key
        ' simply appears twice.
        PVT_PrevPages32 = PrevInPageTop & CurrInPageTop
    End Sub
    '
    Private Sub RestorePara32(ByRef idx As Object)
        ' Drops any edit in row idx by reloading the stored value of the parameter shown there,
        ' passed through uty.fRound with the box's own Minimum and Maximum.
        TxtPVal32(idx).Value = uty.fRound(GlbPop.GLB_PopParam32(CShort(VScrPrm32.Value + idx)).Value, TxtPVal32(idx).Minimum, TxtPVal32(idx).Maximum)
    End Sub
    '
    Private Sub UpDnPara32(ByRef idx As Short, ByRef D As Short)
        ' Steps row idx's value by D and clamps it to that parameter's own Lower and Upper, which
        ' can be narrower than the box range set in DispPrmData32. Example: Upper 100, value 100,
        ' D = 1 gives 101, clamped back to 100. Focus and selection are then reapplied.
        Dim Value As Integer
        Value = TxtPVal32(idx).Value + D
        If Value > GlbPop.GLB_PopParam32(VScrPrm32.Value + idx).Upper Then
            Value = GlbPop.GLB_PopParam32(VScrPrm32.Value + idx).Upper
        End If
        If Value < GlbPop.GLB_PopParam32(VScrPrm32.Value + idx).Lower Then
            Value = GlbPop.GLB_PopParam32(VScrPrm32.Value + idx).Lower
        End If
        TxtPVal32(idx).Value = Value
        PrmFocus32(idx)
    End Sub
    '
    Private Function ShownCnt32()
        ' Rows in use at the current scroll position: parameters left from the top row, capped at
        ' 8. Example: 20 parameters at scroll value 16 gives 4, so rows 0 to 3 are live. A result
        ' of 0 makes callers ask for row -1, which PrmFocus32 clamps to 0.
        Dim Remaining As Short
        Remaining = GlbPop.GLB_PopParam32Count - VScrPrm32.Value
        If Remaining > 8 Then
            ShownCnt32 = 8
        Else
            ShownCnt32 = Remaining
        End If
    End Function
    '
    Private Sub TxtPVal32_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _TxtPVal32_0.KeyDown, _TxtPVal32_7.KeyDown, _TxtPVal32_6.KeyDown, _TxtPVal32_5.KeyDown, _TxtPVal32_4.KeyDown, _TxtPVal32_3.KeyDown, _TxtPVal32_2.KeyDown, _TxtPVal32_1.KeyDown
        ' The row comes from the box's Tag, so each box's Tag must hold its row number 0 to 7.
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division by &H10000 shifts the modifier bits of KeyData down, so bit 1 is Shift.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim index As Short = eventSender.Tag
        Dim bkTagVScrPrm32 As Short
        '
        Select Case KeyCode
            Case System.Windows.Forms.Keys.Escape
                RestorePara32(index)
            Case System.Windows.Forms.Keys.Enter
                SendOnePrm32(index)
            Case System.Windows.Forms.Keys.Up
                ' Shift+Up raises the value by one instead of moving focus; Shift+Down below
                ' lowers it.
                If Shift And 1 Then
                    UpDnPara32(index, 1)
                    KeyCode = 0
                Else
                    ' Up on the top row scrolls back eight; the old position is kept to tell the
                    ' outcomes apart. A wrap to the last window, a full move of eight or no move
                    ' all focus the last live row. A partial move stopped at the minimum focuses
                    ' the row now holding the parameter just above the old top. Example: old 3,
                    ' new 0 gives row 3 - 0 - 1 = 2, which shows parameter 2.
                    If index = 0 Then
                        bkTagVScrPrm32 = VScrPrm32.Value
                        SetPrmScrRel32(-8)
                        If bkTagVScrPrm32 < VScrPrm32.Value Then
                            PrmFocus32(ShownCnt32() - 1)
                        ElseIf bkTagVScrPrm32 - 8 = VScrPrm32.Value Then
                            PrmFocus32(ShownCnt32() - 1)
                        ElseIf bkTagVScrPrm32 = VScrPrm32.Value Then
                            PrmFocus32(ShownCnt32() - 1)
                        Else
                            PrmFocus32(bkTagVScrPrm32 - VScrPrm32.Value - 1)
                        End If
                    Else
                        PrmFocus32(index - 1)
                    End If
                End If

            Case System.Windows.Forms.Keys.Down
                If Shift And 1 Then
                    UpDnPara32(index, -1)
                    KeyCode = 0
                Else
                    ' Down on the last live row mirrors Up. A wrap to the start, a full move or no
                    ' move focuses row 0. A partial move stopped at the last window focuses the
                    ' parameter after the old bottom. Example: old 10, new 13 gives row 8 - 3 = 5,
                    ' showing parameter 18, one past parameter 17 that was in row 7.
                    If index = ShownCnt32() - 1 Then
                        bkTagVScrPrm32 = VScrPrm32.Value
                        SetPrmScrRel32(8)
                        If bkTagVScrPrm32 > VScrPrm32.Value Then
                            PrmFocus32(0)
                        ElseIf bkTagVScrPrm32 + 8 = VScrPrm32.Value Then
                            PrmFocus32(0)
                        ElseIf bkTagVScrPrm32 = VScrPrm32.Value Then
                            PrmFocus32(0)
                        Else
                            PrmFocus32(8 - (VScrPrm32.Value - bkTagVScrPrm32))
                        End If
                    Else
                        PrmFocus32(index + 1)
                    End If
                End If
            ' PageUp and PageDown use the same eight-step move with wrap, then focus row 0. The
            ' explicit focus call also covers the case where the value did not change, so no
            ' change event ran.
            Case System.Windows.Forms.Keys.PageUp
                SetPrmScrRel32(-8)
                PrmFocus32(0)
            Case System.Windows.Forms.Keys.PageDown
                SetPrmScrRel32(8)
                PrmFocus32(0)
        End Select
    End Sub
    '
    Private Sub SeceltPText32(ByRef Index As Object)
        ' Passes the row's box to uty.UTY_SelectText as a Control and stores the reference back
        ' into the TxtPVal32 array.
        Dim obj As Windows.Forms.Control = TxtPVal32(Index)

        uty.UTY_SelectText(obj, True)
        TxtPVal32(Index) = obj
    End Sub
    '
    Private Sub PrmFocus32(ByRef idx As Short)
        ' Clamps the row to 0..7, which through ByRef also changes a caller's variable. Focus
        ' moves only while FraPage(2) is visible, so scroll-driven calls do nothing while that
        ' frame is hidden.
        If idx > 7 Then
            idx = 7
        End If
        If idx < 0 Then
            idx = 0
        End If
        If FraPage(2).Visible Then
            TxtPVal32(idx).Focus()

            SeceltPText32(idx)
        End If

    End Sub
    '
    Private Sub TxtPVal32_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TxtPVal32_0.Enter, _TxtPVal32_7.Enter, _TxtPVal32_6.Enter, _TxtPVal32_5.Enter, _TxtPVal32_4.Enter, _TxtPVal32_3.Enter, _TxtPVal32_2.Enter, _TxtPVal32_1.Enter
        Dim index As Short = eventSender.Tag

        ' Entering a box enables CmdUpdVal32 and shades the row's labels with an OLE system colour
        ' different from the one Leave puts back, so the focused row stands out.
        CmdUpdVal32.Enabled = True

        LblPNo32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPName32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPMin32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPKara32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPMax32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)

        SeceltPText32(index)
        ' Recorded so the update button knows which row to send after the button has taken focus.
        LastIndexedPrm32 = index

        ' The four message lines show the Cmt entries of this row's parameter.
        msg32(0).Text = GlbPop.GLB_PopParam32(VScrPrm32.Value + index).Cmt(0)
        msg32(1).Text = GlbPop.GLB_PopParam32(VScrPrm32.Value + index).Cmt(1)
        msg32(2).Text = GlbPop.GLB_PopParam32(VScrPrm32.Value + index).Cmt(2)
        msg32(3).Text = GlbPop.GLB_PopParam32(VScrPrm32.Value + index).Cmt(3)
    End Sub
    '
    Private Sub TxtPVal32_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TxtPVal32_0.Leave, _TxtPVal32_7.Leave, _TxtPVal32_6.Leave, _TxtPVal32_5.Leave, _TxtPVal32_4.Leave, _TxtPVal32_3.Leave, _TxtPVal32_2.Leave, _TxtPVal32_1.Leave
        Dim index As Short = eventSender.Tag

        LblPNo32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPName32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPMin32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPKara32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPMax32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)


        LblPNo32(index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

        '
        msg32(0).Text = ""
        msg32(1).Text = ""
        msg32(2).Text = ""
        msg32(3).Text = ""
        ' The reload is deferred to TimTxtPVal32Leave, which carries the row in its Tag, rather
        ' than done during the focus change. After the tick the box shows the stored value again.
        TimTxtPVal32Leave.Tag = eventSender.Tag

        TimTxtPVal32Leave.Enabled = True
    End Sub
    Private Sub TimTxtPVal32Leave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimTxtPVal32Leave.Tick
        ' Single-shot: the timer disables itself, then reloads the row that lost focus.
        Dim index As Short = TimTxtPVal32Leave.Tag

        TimTxtPVal32Leave.Enabled = False

        RestorePara32(index)


    End Sub
    Private Sub CmdUpdVal32_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CmdUpdVal32.MouseDown
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = (System.Windows.Forms.Control.ModifierKeys \ &H10000)
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
        ' Sends the row last entered and returns focus to it.
        SendOnePrm32(LastIndexedPrm32)
        PrmFocus32(LastIndexedPrm32)
    End Sub
    '
    Private Sub DispPrmData32()
        ' Fills the eight rows from the parameter at the scroll position. Rows at or past
        ' GLB_PopParam32Count are hidden and reset. Example: 20 parameters at scroll value 16 fill
        ' rows 0 to 3 and hide rows 4 to 7.
        Dim i As Short
        Dim D As Short

        D = VScrPrm32.Value

        For i = 0 To 7
            If (i + D) < GlbPop.GLB_PopParam32Count Then

                LblPNo32(i).Text = uty.UTY_Hex2(i + D)
                LblPName32(i).Text = GlbPop.GLB_PopParam32(i + D).Name
                LblPMin32(i).Text = GlbPop.GLB_PopParam32(i + D).Lower
                LblPMax32(i).Text = GlbPop.GLB_PopParam32(i + D).Upper

                ' The box allows the whole signed 32-bit range except its lowest value; the
                ' parameter's own Lower and Upper are applied only by UpDnPara32. Minimum and
                ' Maximum are set before Value so the value is checked against the new range.
                TxtPVal32(i).Minimum = &H80000001
                TxtPVal32(i).Maximum = &H7FFFFFFF
                TxtPVal32(i).Value = uty.fRound(GlbPop.GLB_PopParam32(i + D).Value, TxtPVal32(i).Minimum, TxtPVal32(i).Maximum)

                TxtPVal32(i).Visible = True
                LblPNo32(i).Visible = True
                LblPName32(i).Visible = True
                LblPMin32(i).Visible = True
                LblPMax32(i).Visible = True
                LblPKara32(i).Visible = True
            Else
                ' Hidden rows get a small range and zero so they hold no stale value.
                TxtPVal32(i).Minimum = 0
                TxtPVal32(i).Maximum = 10
                TxtPVal32(i).Value = 0

                LblPNo32(i).Text = ""
                LblPName32(i).Text = ""
                LblPMin32(i).Text = ""
                LblPMax32(i).Text = ""

                TxtPVal32(i).Visible = False
                LblPNo32(i).Visible = False
                LblPName32(i).Visible = False
                LblPMin32(i).Visible = False
                LblPMax32(i).Visible = False
                LblPKara32(i).Visible = False
            End If
        Next
    End Sub
    '
    Private Sub VScrPrm32_Change(ByVal newScrollValue As Integer)
        ' Fetch the pages the new window covers, then redraw. Toggling Enabled restarts
        ' TimSldRefresh, so its tick, which repaints both scroll bars, comes one interval after
        ' the latest move. Both the Scroll and ValueChanged paths end here, so one move can run
        ' this twice; the page cache keeps the second run from reading again.
        RecvPagePmt32(CShort(newScrollValue), False)
        DispPrmData32()
        TimSldRefresh.Enabled = True
        TimSldRefresh.Enabled = False
        TimSldRefresh.Enabled = True
        PrmFocus32(0)
    End Sub
    '
    Private Sub VScrPrm32_Scroll_Renamed(ByVal newScrollValue As Integer)
        ' Thumb drags take the same path as a committed change.
        VScrPrm32_Change(newScrollValue)
    End Sub
    '
    Private Sub SetPrmScr32(ByRef V As Short)
        ' Sets the position with wrap-around; the highest value a WinForms scroll bar reaches is
        ' Maximum - LargeChange + 1. A request exactly eight past that wraps to Minimum, and one
        ' exactly eight below Minimum wraps to the top value; other overshoots clamp. Example with
        ' Minimum 0 and top 13: 21 wraps to 0, 18 clamps to 13, -8 wraps to 13, -5 clamps to 0.
        If V = (VScrPrm32.Maximum - VScrPrm32.LargeChange + 1 + 8) Then
            V = VScrPrm32.Minimum
        End If
        If V = (VScrPrm32.Minimum - 8) Then
            V = VScrPrm32.Maximum - VScrPrm32.LargeChange + 1
        End If
        If V > VScrPrm32.Maximum - VScrPrm32.LargeChange + 1 Then
            V = VScrPrm32.Maximum - VScrPrm32.LargeChange + 1
        End If
        If V < VScrPrm32.Minimum Then
            V = VScrPrm32.Minimum
        End If
        ' Assigning a different Value raises ValueChanged and so VScrPrm32_Change.
        VScrPrm32.Value = V
    End Sub
    '
    Private Sub SetPrmScrRel32(ByRef VRel As Short)
        SetPrmScr32(VScrPrm32.Value + VRel)
    End Sub
    '
    Private Sub TimSldRefresh_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimSldRefresh.Tick
        ' The timer turns itself off before repainting both bars.
        TimSldRefresh.Enabled = False
        VScrPrm32.Refresh()
        VScrPrm.Refresh()
    End Sub
    '
    Private Sub LblPNo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPNo.Click
        ' A label click focuses the value box in the same row, found from the label's place in its
        ' control array.
        Dim Index As Short = LblPNo.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus(Index)
    End Sub
    '
    Private Sub LblPName_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPName.Click
        Dim Index As Short = LblPName.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus(Index)
    End Sub
    '
    Private Sub LblPMin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPMin.Click
        Dim Index As Short = LblPMin.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus(Index)
    End Sub
    '
    Private Sub LblPKara_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPKara.Click
        Dim Index As Short = LblPKara.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus(Index)
    End Sub
    '
    Private Sub LblPMax_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPMax.Click
        Dim Index As Short = LblPMax.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus(Index)
    End Sub
    '
    '
    Private Sub LblPNo32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPNo32.Click
        ' Same routing for the 32-bit rows: any label focuses that row's value box.
        Dim Index As Short = LblPNo32.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus32(Index)
    End Sub
    '
    Private Sub LblPName32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPName32.Click
        Dim Index As Short = LblPName32.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus32(Index)
    End Sub
    '
    Private Sub LblPMin32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPMin32.Click
        Dim Index As Short = LblPMin32.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus32(Index)
    End Sub
    '
    Private Sub LblPKara32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPKara32.Click
        Dim Index As Short = LblPKara32.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus32(Index)
    End Sub
    '
    Private Sub LblPMax32_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles LblPMax32.Click
        Dim Index As Short = LblPMax32.GetIndex(CType(eventSender, System.Windows.Forms.Label))
        PrmFocus32(Index)
    End Sub
    '
    Private Sub VScrStep_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScrStep.Scroll
        ' Thumb drags go to the _Scroll_Renamed handler and the end of a scroll to the _Change
        ' handler; other scroll types are not handled here.
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScrStep_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScrStep_Change(eventArgs.NewValue)
        End Select
    End Sub

    Private Sub VScrPrm_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScrPrm.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScrPrm_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScrPrm_Change(eventArgs.NewValue)
        End Select
    End Sub
    ''' <summary>
    ''' Other moves, such as clicking the arrows, reach VScrPrm32_Change through the ValueChanged
    ''' handler below.
    ''' </summary>
    Private Sub VScrPrm32_Scroll(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ScrollEventArgs) Handles VScrPrm32.Scroll
        Select Case eventArgs.Type
            Case System.Windows.Forms.ScrollEventType.ThumbTrack
                VScrPrm32_Scroll_Renamed(eventArgs.NewValue)
            Case System.Windows.Forms.ScrollEventType.EndScroll
                VScrPrm32_Change(eventArgs.NewValue)
        End Select
    End Sub
    Private Sub VScrPrm_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrPrm.ValueChanged
        VScrPrm_Change(VScrPrm.Value)
    End Sub
    ''' <summary>
    ''' Every change of Value, including ones made in code by SetPrmScr32, runs the change handler.
    ''' </summary>
    Private Sub VScrPrm32_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VScrPrm32.ValueChanged
        VScrPrm32_Change(VScrPrm32.Value)
    End Sub
    Public Sub ConnectError()
        ' On a lost connection the page stops syncing and switches its parameter source to file.
        ' SetLevel is then rerun with the user level, whether a port is set, and the new source.
        ComError = True
        GlbPop.GLB_PopSync = False
        GlbPop.GLB_PopSource = Glb0.EnumParaSource.PSfile
        SetLevel(Glb0.GLB_UserLevel, com.GLB_Port <> 0, GlbPop.GLB_PopSource)
    End Sub
    Public Sub ConnectResume()
        ' On resume the error flag is cleared and the MnuPrmZyuShin click handler is run directly
        ' with no event arguments.
        ComError = False
        MnuPrmZyuShin_Click(MnuPrmZyuShin, Nothing)
    End Sub
    '
    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
        ' Passes the window size, its Y then X position, and its state to GLB15.GetScreen.
        GLB15.GetScreen(Me.Size, Me.Location.Y, Me.Location.X, Me.WindowState)
    End Sub
End Class
End Namespace
