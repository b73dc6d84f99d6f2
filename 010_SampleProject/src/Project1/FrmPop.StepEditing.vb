' Drives the step-parameter grid of the positioning form. The grid shows eight rows (0 to 7) at a
' time, and VScrStep.Value is the step number of row 0, so each row edits
' GLB_PopStep(VScrStep.Value + row). Scrolling first fetches the 8-step pages it needs
' (RecvPageStp), then redraws and puts focus back on the remembered cell. Keyboard handlers move
' focus left and right in a ring: comment, Mod, Pos, Vel, Acc, Dec, Blk, comment. Up and down move
' between rows and pages, Enter sends a row through SendOneStp, and Escape restores the stored
' value. The shared state is LastIndexedStp, LastFocusedStpColumn and the ex/ey edit-mode flags;
' two menu handlers save the parameters to an .ncp file or load them from one.
Imports Microsoft.VisualBasic.Compatibility

Namespace Project1
Partial Friend Class FrmPop
	Inherits System.Windows.Forms.Form

	'-------------------------------------
	'
	'   FrmPop
	'   ポジショニングパラメータ設定
	'
	'-------------------------------------

#Region "Windows フォーム デザイナで生成されたコード "
#End Region

    ''' <summary>
    ''' Makes sure the step pages covering rows PagTop to PagTop+7 have been received. Each page
    ''' holds 8 steps, so a window that does not start on a multiple of 8 spans two pages.
    ''' PVT_PrevPagesStep holds the formatted tags of pages already requested.
    ''' </summary>
    Private Sub RecvPageStp(ByRef PagTop As Short, ByRef ForceRead As Boolean)	'指定ステップを含むページを読む

        Dim Pages, Page32 As String
        Dim Page, Page32_2, PagBtm As Short

		' When page-by-page receiving is switched off, nothing is fetched here.
		If Not GlbPop.GLB_PopRecvByPage Then Exit Sub

		If Not msd_cmd.MSD_check(True, rm.GetString("pop_pop_RecvPageStp_StepPara").ToString) Then Exit Sub

		' Example: PagTop 20 gives PagBtm 27, Page 20\8 = 2 (" 002") and Page32_2 27\8 = 3 ("
		' 003"), so pages 2 and 3 are both checked.
		PagBtm = PagTop + 7

		Page = PagTop \ 8
		Pages = VB6.Format(Page, " 000")

		Page32_2 = PagBtm \ 8
		Page32 = VB6.Format(Page32_2, " 000")

		' InStr searches the cached tag string, so a page already fetched for the previous window
		' is not requested again.
		If InStr(Me.PVT_PrevPagesStep, Pages) = 0 Then
			Void = MSDA_cmd.MSDA_RecvPopStep(CShort(Val(Pages)), CShort(Val(Pages)), GLB_PopStep, "ステップパラメータ受信中ページ：")
            ' Appending here matters when PagTop is a multiple of 8: for example 16 and 23 both
            ' give " 002", so the second check finds the tag and skips a duplicate request.
            Me.PVT_PrevPagesStep &= Pages
		End If

		If InStr(Me.PVT_PrevPagesStep, Page32) = 0 Then
			Void = MSDA_cmd.MSDA_RecvPopStep(CShort(Val(Page32)), CShort(Val(Page32)), GLB_PopStep, "ステップパラメータ受信中ページ：")
		End If

        ' The cache is replaced, not extended, so it only ever remembers the two pages of the
        ' current window. Going back to an older window fetches its pages again.
        Me.PVT_PrevPagesStep = Pages & Page32

	End Sub

	''' <summary>
	''' Up, Down, PageUp and PageDown on this scrollbar are passed to the first TxtPVal box's
	''' handler, not the scrollbar's own handling. The forwarded KeyEventArgs carries only the Shift
	''' modifier, so its KeyCode is Keys.None.
	''' </summary>
	Private Sub VScrPrm_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VScrPrm.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown
				TxtPVal_KeyDown(TxtPVal(0), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Shift))
		End Select
        'UPGRADE_NOTE: KeyCode は ByRef から ByVal に更新されました。 メモリのクリーンアップを容易にするため。ヘルプ キーワード 'vbup1047' を参照してください。
        KeyCode = 0
	End Sub

	''' <summary>
	''' Same forwarding as VScrPrm_KeyDown, aimed at the first 32-bit value box.
	''' </summary>
	Private Sub VScrPrm32_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VScrPrm32.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown
				TxtPVal32_KeyDown(TxtPVal32(0), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Shift))
		End Select
        'UPGRADE_NOTE: KeyCode は ByRef から ByVal に更新されました。 メモリのクリーンアップを容易にするため。ヘルプ キーワード 'vbup1047' を参照してください。
        KeyCode = 0
	End Sub

	Private Sub VScrStep_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VScrStep.ValueChanged
		Call VScrStep_Change(VScrStep.Value)
	End Sub
	''' <summary>
	''' Order matters: the pages for the new top step must be received before DispStepData draws
	''' them. Focus then returns to the scrollbar and after that to the cell column that was last
	''' active.
	''' </summary>
	Private Sub VScrStep_Change(ByVal newScrollValue As Integer)
		RecvPageStp(CShort(newScrollValue), False)
		Call DispStepData(CShort(newScrollValue))
		' Focus calls can fail while the form is not ready to take focus; such errors are skipped
		' so the data is still shown.
		On Error Resume Next
		VScrStep.Focus()
		Call FocusToLastFocusedStp()
	End Sub
	''' <summary>
	''' The forwarded args have KeyCode None, so TxtPos_KeyDown (outside Insert mode) falls to its
	''' Case Else. There StepNextIndex returns 0 unchanged, which moves focus to the first position
	''' box without scrolling.
	''' </summary>
	Private Sub VScrStep_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles VScrStep.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.PageDown
				TxtPos_KeyDown(TxtPos.Item(0), New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Shift))
		End Select
        'UPGRADE_NOTE: KeyCode は ByRef から ByVal に更新されました。 メモリのクリーンアップを容易にするため。ヘルプ キーワード 'vbup1047' を参照してください。
        KeyCode = 0
	End Sub

	''' <summary>
	''' Goes through VScrStep_Change, then focuses the scrollbar and the last active cell again.
	''' </summary>
	Private Sub VScrStep_Scroll_Renamed(ByVal newScrollValue As Integer)
		Call VScrStep_Change(newScrollValue)
		VScrStep.Focus()
		Call FocusToLastFocusedStp()
	End Sub

	''' <summary>
	''' The highest top step is Maximum - LargeChange + 1, the largest value a user can reach by
	''' scrolling. A value exactly one page (8) past either end wraps to the other end; any other
	''' out-of-range value is clamped. Example with Minimum 0, Maximum 263, LargeChange 8 (top max
	''' 256): 264 becomes 0, -8 becomes 256, 260 becomes 256, -3 becomes 0. Setting Value raises
	''' ValueChanged, which reloads and redraws.
	''' </summary>
	Private Sub SetStepScr(ByRef V As Short)
		If V = (VScrStep.Maximum - VScrStep.LargeChange + 1 + 8) Then V = CShort(VScrStep.Minimum)
		If V = (VScrStep.Minimum - 8) Then V = CShort(VScrStep.Maximum - VScrStep.LargeChange + 1)
		If V > (VScrStep.Maximum - VScrStep.LargeChange + 1) Then V = CShort(VScrStep.Maximum - VScrStep.LargeChange + 1)
		If V < VScrStep.Minimum Then V = CShort(VScrStep.Minimum)
		VScrStep.Value = V
	End Sub
	''' <summary>
	''' The argument is a computed value, so SetStepScr's ByRef change does not reach the caller.
	''' From Value 252 with top max 256, +8 gives 260, which is clamped to 256 and does not wrap.
	''' </summary>
	Private Sub SetStepScrRel(ByRef VRel As Short)
		Call SetStepScr(CShort(VScrStep.Value + VRel))
	End Sub
	''' <summary>
	''' Repaints all seven cells of each of the eight rows, so the row marked by LastIndexedStp
	''' stands out from the others.
	''' </summary>
	Private Sub HightLigltCrntStep()
		Dim i As Short
		Dim k As Integer
		For i = 0 To 7
			If i = LastIndexedStp Then		' 選択中のものを強調表示する
				' These are OLE system-color codes; FromOle turns them into the Control (button
				' face) and Window system colors.
				k = &H8000000F
			Else
				k = &H80000005
			End If

			CmbMod.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			LblSNo.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			TxtPos.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			CmbVel.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			CmbAcc.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			CmbDec.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
			CmbBlk.Item(i).BackColor = System.Drawing.ColorTranslator.FromOle(k)
		Next 
	End Sub
	Private Sub SetLastFocusdStpCtl(ByRef Column As Short)
		LastFocusedStpColumn = Column
	End Sub
	''' <summary>
	''' The comment column has one shared text box, not one per row, so it is focused without a row
	''' index.
	''' </summary>
	Private Sub FocusToLastFocusedStp()
		Select Case LastFocusedStpColumn
			Case StpColumnMod : CmbMod.Item(LastIndexedStp).Focus()
			Case StpColumnPos : TxtPos.Item(LastIndexedStp).Focus()
			Case StpColumnVel : CmbVel.Item(LastIndexedStp).Focus()
			Case StpColumnAcc : CmbAcc.Item(LastIndexedStp).Focus()
			Case StpColumnDec : CmbDec.Item(LastIndexedStp).Focus()
			Case StpColumnBlk : CmbBlk.Item(LastIndexedStp).Focus()
			Case StpColumnCmt : TxtStpCmt.Focus()
		End Select
	End Sub
	''' <summary>
	''' Called on Enter with SW True, which makes Index the current row and Column the remembered
	''' column. Called on Leave with SW False, which only repaints. Either way, PutScrStep first
	''' receives the row being left whenever Index differs.
	''' </summary>
	Private Sub SelectAStep(ByRef Index As Short, ByRef SW As Boolean, ByRef Column As Short)

		' PutScrStep must run before LastIndexedStp is overwritten, because it is given the old
		' row number.
		If Index <> LastIndexedStp Then Call PutScrStep(LastIndexedStp)

		If SW = True Then
			' The comment box shows the comment of the absolute step: top step plus row.
			Me.TxtStpCmt.Text = GLB_PopStep(VScrStep.Value + Index).Cmt
			Call SetLastFocusdStpCtl(Column)
			LastIndexedStp = Index
		End If

		Call HightLigltCrntStep()

	End Sub

	''' <summary>
	''' Each cell's Enter handler selects its row, records its column, and updates the four help
	''' lines for that column type.
	''' </summary>
	Private Sub CmbMod_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbMod.Enter
		Dim Index As Short = CmbMod.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnMod)
		Call setstepmsg(POPCMB_MOD, Index, True)

	End Sub
	''' <summary>
	''' Keeps the current row; Index 0 is passed because the comment branch of setstepmsg does not
	''' use a row.
	''' </summary>
	Private Sub TxtStpCmt_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtStpCmt.GotFocus
		Call UTY_SelectText(TxtStpCmt, True)
		Call SelectAStep(LastIndexedStp, True, StpColumnCmt)
		Call setstepmsg(POPCMB_CMT, 0, True)
	End Sub
	''' <summary>
	''' The position text is selected on entry so that typing replaces it.
	''' </summary>
	Private Sub TxtPos_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TxtPos.Enter
		Dim Index As Short = TxtPos.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnPos)
		Call UTY_SelectText(TxtPos.Item(Index), True)
		Call setstepmsg(POPCMB_POS, Index, True)

	End Sub

	Private Sub CmbVel_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbVel.Enter
		Dim Index As Short = CmbVel.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnVel)
		Call setstepmsg(POPCMB_VEL, Index, True)

	End Sub

	Private Sub CmbAcc_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbAcc.Enter
		Dim Index As Short = CmbAcc.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnAcc)
		Call setstepmsg(POPCMB_ACC, Index, True)

	End Sub

	Private Sub CmbDec_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbDec.Enter
		Dim Index As Short = CmbDec.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnDec)
		Call setstepmsg(POPCMB_DEC, Index, True)

	End Sub

	Private Sub CmbBlk_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbBlk.Enter
		Dim Index As Short = CmbBlk.GetIndex(eventSender)

		Call SelectAStep(Index, True, StpColumnBlk)
		Call setstepmsg(POPCMB_BLK, Index, True)

	End Sub

	''' <summary>
	''' Returns "" when the combo has no selection (-1). Otherwise it returns the Cmnt text stored
	''' in GLB_PopCmb for that column type and list position.
	''' </summary>
	Private Function GetMsgForCmb(ByRef Cmb As System.Windows.Forms.ComboBox, ByRef Typ As Short) As String
		If Cmb.SelectedIndex = -1 Then
			GetMsgForCmb = ""
		Else
			GetMsgForCmb = GLB_PopCmb(Typ, Cmb.SelectedIndex).Cmnt
		End If

	End Function
	''' <summary>
	''' Fills the four help lines. GLB_LblTxt row 2 holds four texts per column type at Typ*4 to
	''' Typ*4+3; for example, Typ 2 reads entries 8, 9 and 10. Combo columns replace the fourth text
	''' with the comment of the chosen item.
	''' </summary>
	Private Sub setstepmsg(ByRef Typ As Short, ByRef Index As Short, ByRef Show_Renamed As Boolean)
		Me.LblMsgStep(0).Text = GLB_LblTxt(2, Typ * 4 + 0)
		Me.LblMsgStep(1).Text = GLB_LblTxt(2, Typ * 4 + 1)
		Me.LblMsgStep(2).Text = GLB_LblTxt(2, Typ * 4 + 2)
		Select Case Typ
			Case POPCMB_MOD : Me.LblMsgStep(3).Text = GetMsgForCmb(CmbMod.Item(Index), Typ)
			' Position and comment have no list, so their fourth line is the fixed text at
			' Typ*4+3.
			Case POPCMB_POS : Me.LblMsgStep(3).Text = GLB_LblTxt(2, Typ * 4 + 3)
			Case POPCMB_VEL : Me.LblMsgStep(3).Text = GetMsgForCmb(CmbVel.Item(Index), Typ)
			Case POPCMB_ACC : Me.LblMsgStep(3).Text = GetMsgForCmb(CmbAcc.Item(Index), Typ)
			Case POPCMB_DEC : Me.LblMsgStep(3).Text = GetMsgForCmb(CmbDec.Item(Index), Typ)
			Case POPCMB_BLK : Me.LblMsgStep(3).Text = GetMsgForCmb(CmbBlk.Item(Index), Typ)
			Case POPCMB_CMT : Me.LblMsgStep(3).Text = GLB_LblTxt(2, Typ * 4 + 3)
		End Select

	End Sub

	''' <summary>
	''' The help lines follow the selection as it changes, not only on Enter.
	''' </summary>
	Private Sub CmbMod_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbMod.SelectedIndexChanged
		Dim Index As Short = CmbMod.GetIndex(eventSender)
		Call setstepmsg(POPCMB_MOD, Index, True)
	End Sub

	Private Sub CmbVel_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbVel.SelectedIndexChanged
		Dim Index As Short = CmbVel.GetIndex(eventSender)
		Call setstepmsg(POPCMB_VEL, Index, True)
	End Sub

	Private Sub CmbAcc_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbAcc.SelectedIndexChanged
		Dim Index As Short = CmbAcc.GetIndex(eventSender)
		Call setstepmsg(POPCMB_ACC, Index, True)
	End Sub
	Private Sub CmbDec_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbDec.SelectedIndexChanged
		Dim Index As Short = CmbDec.GetIndex(eventSender)
		Call setstepmsg(POPCMB_DEC, Index, True)
	End Sub

	Private Sub Cmbblk_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbBlk.SelectedIndexChanged
		Dim Index As Short = CmbBlk.GetIndex(eventSender)
		Call setstepmsg(POPCMB_BLK, Index, True)
	End Sub

	''' <summary>
	''' Leaving a cell keeps the row current and only repaints the highlight.
	''' </summary>
	Private Sub CmbMod_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbMod.Leave
		Dim Index As Short = CmbMod.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnMod)
	End Sub

	Private Sub TxtPos_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TxtPos.Leave
		Dim Index As Short = TxtPos.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnPos)
	End Sub

	Private Sub CmbVel_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbVel.Leave
		Dim Index As Short = CmbVel.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnVel)
	End Sub

	Private Sub CmbAcc_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbAcc.Leave
		Dim Index As Short = CmbAcc.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnAcc)
	End Sub

	Private Sub CmbDec_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbDec.Leave
		Dim Index As Short = CmbDec.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnDec)
	End Sub

	Private Sub CmbBlk_Leave(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles CmbBlk.Leave
		Dim Index As Short = CmbBlk.GetIndex(eventSender)
		Call SelectAStep(Index, False, StpColumnBlk)
	End Sub
	''' <summary>
	''' Works out which row should get focus after a navigation key and scrolls when the move leaves
	''' the visible eight rows. Setting VScrStep.Value raises ValueChanged, which receives pages and
	''' redraws before the caller moves focus.
	''' </summary>
	Private Function StepNextIndex(ByRef Index As Short, ByRef KeyCode As Short) As Short
		Dim NextIndex As Short
		NextIndex = Index
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Up
				' Up from the first row goes one page back and lands on row 7. If that page would
				' start before Minimum, it wraps to the last page; for example, Value 0 becomes
				' Maximum - LargeChange + 1.
				If Index = 0 Then
					If VScrStep.Value - 8 < VScrStep.Minimum Then
						VScrStep.Value = VScrStep.Maximum - VScrStep.LargeChange + 1
					Else
						VScrStep.Value = VScrStep.Value - 8
					End If
					NextIndex = 7
				Else
					NextIndex = Index - 1
				End If
			Case System.Windows.Forms.Keys.Down
				' Down from the last row goes one page forward and lands on row 0, wrapping to
				' Minimum past the last page.
				If Index = 7 Then
					If VScrStep.Value + 8 > VScrStep.Maximum - VScrStep.LargeChange + 1 Then
						VScrStep.Value = VScrStep.Minimum
					Else
						VScrStep.Value = VScrStep.Value + 8
					End If
					NextIndex = 0
				Else
					NextIndex = Index + 1
				End If
			' PageUp and PageDown scroll through SetStepScr's wrap and clamp rules and select row
			' 0 in the Mod column. The returned index stays the one passed in.
			Case System.Windows.Forms.Keys.PageUp
				Call SetStepScrRel(-8)
				Call SelectAStep(0, True, StpColumnMod)
			Case System.Windows.Forms.Keys.PageDown
				Call SetStepScrRel(8)
				Call SelectAStep(0, True, StpColumnMod)
		End Select
		StepNextIndex = NextIndex
	End Function
	''' <summary>
	''' Handles keys on a Mod combo. Once a key is handled it is suppressed, so arrows move between
	''' cells and do not change the combo selection.
	''' </summary>
	Private Sub CmbMod_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CmbMod.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index, NextIndex As Short
		Dim WorkRet As Boolean
		Index = CmbMod.GetIndex(eventSender)
		' Shift is KeyData shifted down by 16 bits, so bit 0 is the Shift modifier. With Shift
		' held, the handler leaves before suppressing the key, and the combo's own handling
		' applies.
		If (Shift \ 1) And 1 Then Exit Sub
		Select Case KeyCode
			' Left from the first column goes to the shared comment box, closing the column ring.
			Case System.Windows.Forms.Keys.Left
				TxtStpCmt.Focus()
			Case System.Windows.Forms.Keys.Right
				TxtPos.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Enter
				Call SendOneStp(Index)
                'UPGRADE_WARNING: オブジェクト の既定プロパティを 解決しました。 詳細についてはクリックしてください。
            Case System.Windows.Forms.Keys.Escape
				' Escape puts the combo back to the value stored for this absolute step, dropping
				' the unsent choice.
				Call SetCmbAsItmDat(CmbMod.Item(Index), GLB_PopStep(VScrStep.Value + Index).PosMod)
			Case Else
				NextIndex = StepNextIndex(Index, KeyCode)
				WorkRet = CmbMod.Item(NextIndex).Focus()
				' Selects the text of the newly focused combo.
				CmbMod.Item(NextIndex).Select(0, CmbMod.Item(NextIndex).SelectedText.Length)
				CmbMod.Item(NextIndex).Select()
		End Select
		' Set for every key that reaches the Select block, including Enter and Escape.
		eventArgs.SuppressKeyPress = True

	End Sub
	''' <summary>
	''' Same key pattern as the Mod column; Left goes to Pos and Right to Acc.
	''' </summary>
	Private Sub CmbVel_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CmbVel.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short

		Index = CmbVel.GetIndex(eventSender)
		If (Shift \ 1) And 1 Then Exit Sub
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Left
				TxtPos.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Right
				CmbAcc.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Enter
				Call SendOneStp(Index)
            'UPGRADE_WARNING: オブジェクト の既定プロパティを 解決しました。 詳細についてはクリックしてください。
            Case System.Windows.Forms.Keys.Escape
				Call SetCmbAsItmDat(CmbVel.Item(Index), GLB_PopStep(VScrStep.Value + Index).Vel)
			Case Else
				CmbVel.Item(StepNextIndex(Index, KeyCode)).Focus()
		End Select
		eventArgs.SuppressKeyPress = True

	End Sub
	''' <summary>
	''' Same key pattern; Left goes to Vel and Right to Dec.
	''' </summary>
	Private Sub CmbAcc_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CmbAcc.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short

		Index = CmbAcc.GetIndex(eventSender)
		If (Shift \ 1) And 1 Then Exit Sub
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Left
				CmbVel.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Right
				CmbDec.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Enter
				Call SendOneStp(Index)
            'UPGRADE_WARNING: オブジェクト の既定プロパティを 解決しました。 詳細についてはクリックしてください。
            Case System.Windows.Forms.Keys.Escape
				Call SetCmbAsItmDat(CmbAcc.Item(Index), GLB_PopStep(VScrStep.Value + Index).Acc)
			Case Else
				CmbAcc.Item(StepNextIndex(Index, KeyCode)).Focus()
		End Select
		eventArgs.SuppressKeyPress = True

	End Sub
	''' <summary>
	''' Same key pattern; Left goes to Acc and Right to Blk.
	''' </summary>
	Private Sub CmbDec_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CmbDec.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short

		Index = CmbDec.GetIndex(eventSender)
		If (Shift \ 1) And 1 Then Exit Sub
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Left
				CmbAcc.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Right
				CmbBlk.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Enter
				Call SendOneStp(Index)
            'UPGRADE_WARNING: オブジェクト の既定プロパティを 解決しました。 詳細についてはクリックしてください。
            Case System.Windows.Forms.Keys.Escape
				Call SetCmbAsItmDat(CmbDec.Item(Index), GLB_PopStep(VScrStep.Value + Index).Dec)
			Case Else
				CmbDec.Item(StepNextIndex(Index, KeyCode)).Focus()
		End Select
		eventArgs.SuppressKeyPress = True

	End Sub
	''' <summary>
	''' Same key pattern; Right goes to the comment box, closing the column ring.
	''' </summary>
	Private Sub CmbBlk_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CmbBlk.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short

		Index = CmbBlk.GetIndex(eventSender)
		If (Shift \ 1) And 1 Then Exit Sub
		Select Case KeyCode
			Case System.Windows.Forms.Keys.Left
				CmbDec.Item(Index).Focus()
			Case System.Windows.Forms.Keys.Right
				TxtStpCmt.Focus()
			Case System.Windows.Forms.Keys.Enter
				Call SendOneStp(Index)
            'UPGRADE_WARNING: オブジェクト の既定プロパティを 解決しました。 詳細についてはクリックしてください。
            Case System.Windows.Forms.Keys.Escape
				Call SetCmbAsItmDat(CmbBlk.Item(Index), GLB_PopStep(VScrStep.Value + Index).Blk)
			Case Else
				CmbBlk.Item(StepNextIndex(Index, KeyCode)).Focus()
		End Select
		eventArgs.SuppressKeyPress = True

	End Sub
	''' <summary>
	''' True while the comment box is in Insert edit mode; one flag shared by the single comment
	''' box.
	''' </summary>
	Dim ex As Boolean	'Extend

	''' <summary>
	''' Outside edit mode, keys navigate like the other cells and act on LastIndexedStp. In edit
	''' mode, only Escape, Insert and Enter are handled; other keys such as arrows go to the text
	''' box for caret movement.
	''' </summary>
	Private Sub TxtStpCmt_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TxtStpCmt.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim NextIndex As Short
		Dim WorkSelStart As Short
		' Leaving edit mode with Escape or Insert discards the typed text. Leaving with Enter
		' sends the row first.
		If ex Then
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.Insert
					ex = False
					Me.TxtStpCmt.Text = GLB_PopStep(VScrStep.Value + LastIndexedStp).Cmt
					Call UTY_SelectText(TxtStpCmt, True)
				Case System.Windows.Forms.Keys.Enter
					ex = False
					Call SendOneStp(LastIndexedStp)
					Call UTY_SelectText(TxtStpCmt, True)

			End Select
		Else
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Escape
					Me.TxtStpCmt.Text = GLB_PopStep(VScrStep.Value + LastIndexedStp).Cmt
				Case System.Windows.Forms.Keys.Left
					CmbBlk.Item(LastIndexedStp).Focus()
				Case System.Windows.Forms.Keys.Right
					CmbMod.Item(LastIndexedStp).Focus()
				Case System.Windows.Forms.Keys.Insert
					' Insert starts edit mode; UTY_SelectText is called with False here and with
					' True elsewhere.
					ex = True
					Call UTY_SelectText(TxtStpCmt, False)
				Case System.Windows.Forms.Keys.Enter
					Call SendOneStp(LastIndexedStp)
					Call UTY_SelectText(TxtStpCmt, True)
				Case Else
					' When the row changes, focus passes through that row's Mod combo so its Enter
					' handler makes it the current row and loads its comment. Focus then comes
					' back to the comment box.
					NextIndex = StepNextIndex(LastIndexedStp, KeyCode)
					If NextIndex <> LastIndexedStp Then
						CmbMod.Item(NextIndex).Focus()
						TxtStpCmt.Focus()
					End If
			End Select
		End If
	End Sub
	Private Sub TxtStpCmt_TextChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles TxtStpCmt.TextChanged
	End Sub
	''' <summary>
	''' Insert edit-mode flag for the position boxes; one flag is shared by all eight rows.
	''' </summary>
	Private ey As Boolean
	''' <summary>
	''' Same two-mode scheme as the comment box. In edit mode, Up and Down also leave the mode,
	''' discard the edit and move to another row. No key is suppressed here.
	''' </summary>
	Private Sub TxtPos_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles TxtPos.KeyDown
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		Dim Index As Short
		Dim i As Short
		Dim WorkRet As Boolean

		Index = TxtPos.GetIndex(eventSender)
		If ey Then
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.Insert
					ey = False
					Me.TxtPos.Item(Index).Text = GLB_PopStep(VScrStep.Value + Index).Pos
					Call UTY_SelectText(TxtPos.Item(Index), True)
				Case System.Windows.Forms.Keys.Enter
					ey = False
					Call SendOneStp(Index)
					' KeyCode is Enter, which StepNextIndex leaves unchanged, so focus stays on
					' this row's box after sending.
					Call TxtPos.Item(StepNextIndex(Index, KeyCode)).Focus()
					Call UTY_SelectText(TxtPos.Item(Index), True)
				' The unsent text is replaced by the stored value before moving, so the edit is
				' dropped, not carried along.
				Case System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Down
					ey = False
					Me.TxtPos.Item(Index).Text = GLB_PopStep(VScrStep.Value + Index).Pos
					i = StepNextIndex(Index, KeyCode)
					Call TxtPos.Item(i).Focus()
					Call UTY_SelectText(TxtPos.Item(Index), True)
			End Select
		Else
			Select Case KeyCode
				Case System.Windows.Forms.Keys.Escape
					Me.TxtPos.Item(Index).Text = GLB_PopStep(VScrStep.Value + Index).Pos
				Case System.Windows.Forms.Keys.Left
					CmbMod.Item(Index).Focus()
				Case System.Windows.Forms.Keys.Right
					CmbVel.Item(Index).Focus()
				Case System.Windows.Forms.Keys.Insert
					ey = True
					Call UTY_SelectText(TxtPos.Item(Index), False)
				Case System.Windows.Forms.Keys.Enter
					Call SendOneStp(Index)
				Case Else
					' Up, Down, PageUp, PageDown and any other key go through StepNextIndex; keys
					' it does not handle keep focus on this box.
					TxtPos.Item(StepNextIndex(Index, KeyCode)).Focus()
			End Select
		End If
	End Sub

    '-------------------------------------
    '   ポジショニングデータ　水平展開
    '-------------------------------------
    Public Sub MnuPrmHoZon_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmHoZon.Click
        'ポジショニングデータの水平展開
        Dim flname As String
        ' Three range checks run first: step data, 16-bit and 32-bit target positions. Any failure
        ' ends the save before any dialog appears.
        Dim FrmComment As FrmRem
        Dim WorkRet As Short

        'ポジショニングデータが異常

        If Not POP_ChkExtentStep() Then
            Exit Sub
        End If

        '１６ビット目標位置が異常

        If Not POP_ChkExtent16() Then
            Exit Sub
        End If

        '３２ビット目標位置が異常

        If Not POP_ChkExtent32() Then
            Exit Sub
        End If

        ' Steps run in order: comment dialog, file choice, overwrite check, extension check, then
        ' the write; leaving at any step saves nothing.
        Try
            'コメント入力

            FrmComment = New FrmRem

            ' The comment dialog's outcome is read afterwards from GLB_OK, not from the form, so
            ' the form can be disposed right away.
            Call FrmComment.Exec(3, rm.GetString("pop_pop_MnuHenSyuComment_Click_Mess").ToString, rm.GetString("pop_pop_MnuHenSyuComment_Click_Title").ToString)

            FrmComment.Dispose()

            'ＩＮＦＯファイル書き込み

            If Not GLB_OK Then
                Exit Sub 'キャンセルされた
            End If

            'ファイル選択

            flname = Project1.FIL_SelectFile("ncp", "write", F_FILTER_NCP)

            ' An empty name means no file was chosen.
            If flname = "" Then Exit Sub

            ' When FIL_SaveYame returns True, the save stops here.
            If FIL_SaveYame(flname) Then Exit Sub

            If GLB_CheckExtension(flname, "ncp", False) = False Then
                Exit Sub
            End If
            'データ書き込み

            Call working(rm.GetString("pop_pop_MnuPrmHoZon_Click_InWrite").ToString, True)

            ' Unless the resource encoding is UTF-16, the UI culture is en-US during the write and
            ' the third argument is True. The saved culture field is restored right after.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo("en-US", False)
                WorkRet = FIL_SavePopData(flname, "Positioning parameter", True) 'Vb.File.Put
                System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                WorkRet = FIL_SavePopData(flname, "Positioning parameter", False) 'Vb.File.Put
            End If

            Call working(rm.GetString("pop_pop_MnuPrmHoZon_Click_CMPWrite").ToString, False)

        Catch exc As Exception
            ' The culture is restored here as well, so a failed write does not leave the thread in
            ' en-US.
            System.Threading.Thread.CurrentThread.CurrentUICulture = culture
            MsgBox(exc.ToString)
        End Try
    End Sub
''' <summary>
''' Loads step and parameter data from a file picked in the selection dialog, then redraws the
''' 16-bit and 32-bit parameter views and the step page at the current scroll position.
''' </summary>
Public Sub MnuPrmYomiDashi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmYomiDashi.Click
		' ポジショニングデータの読み出し処理

		Dim fln As String
		Dim FrmSel As FrmPrmSel	'パラメータ選択画面
		Dim short_wk As Short

        ' Any error from here on is skipped and the next statement runs, so a failed load still
        ' goes on to redraw.
        On Error Resume Next

		FrmSel = New FrmPrmSel
        ' Returns the chosen file name, or "" when nothing was chosen.
        fln = FrmSel.Exec("ncp", "ncp", rm.GetString("pop_pop_MnuPrmYomiDashi_Click_PosStepData").ToString, PrmSelDefault.MyDocu)

        FrmSel.Dispose()
        If fln = "" Then
            Exit Sub
        End If

        ' The file is loaded for the current GLB_Model before any view is redrawn.
        short_wk = POP_Load(fln, GLB_Model, False)
        Call DispPrmData()
        Call DispPrmData32()
        Call DispStepData(VScrStep.Value)
        Exit Sub
    End Sub

End Class
End Namespace
