' Displays and edits positioning parameters (step data, 16-bit and 32-bit tables) in windows of
' eight rows, moving values between the shared buffers GLB_PopStep, GLB_PopParam16 and
' GLB_PopParam32 and the connected driver. A row's buffer entry is the scroll bar value plus the
' row index carried in each text box's Tag. A single-row edit goes through SendOnePrm16 or
' SendOnePrm32 into CngPmtVal or CngPmtVal32, which store the value and, when the source is the
' driver, write it and read it back, rolling back on failure. Menu handlers send or receive whole
' tables page by page, and scrolling can fetch only the pages in view. GLB_PopSync records whether
' the buffers match the driver, and the EEPROM write refuses to run while it is False.
Option Strict Off
Option Explicit On
Imports FFTTuning.frmGraphIpFft
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace Project1
Partial Friend Class FrmPop
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------
    '   機能       : ﾎﾟｼﾞｼｮﾆﾝｸﾞﾊﾟﾗﾒｰﾀ画面   読込ボタン押下処理
    '   返り       :
    '   備考       :
    '------------------------------------------------------------------------------------
    Public Sub MnuPrmKiTeiChi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmKiTeiChi.Click
        ' Asks for confirmation first; a negative answer leaves the buffers and display untouched.
        Dim MsgStr As String = rm.GetString("pop_pop_MnuPrmKiTeiChi_Click_Read").ToString

        If UTY_Sure(MsgStr, "よろしいですか？") = False Then Exit Sub

        ' Loads the default table for model GLB_KiSyuMei into the buffers, then redraws the step,
        ' 16-bit and 32-bit views so they show the new values.
        Void = POP_LoadDefaultPara(GLB_KiSyuMei, True)
        DispStepData(CShort(VScrStep.Value))
        DispPrmData()
        DispPrmData32()

        ' Marking the source as default means later single-row edits are not written to the
        ' driver; CngPmtVal clears GLB_PopSync instead.
        POP_SetStat(EnumParaSource.PSdefault, "")
    End Sub

    'ポジショニングパラメータ更新処理
    Private Sub CngPmtVal(ByRef idx As Object, ByRef V As Object)
        Dim Ret As Short
        Dim AxisA As Integer
        Dim OldV As Integer

        ' Buffer index is the top row shown plus the row, e.g. scroll value 16 and row 3 give
        ' entry 19.
        AxisA = VScrPrm.Value + idx
        ' An unchanged value returns before any write; the caller SendOnePrm16 still refreshes the
        ' box afterwards.
        If GLB_PopParam16(AxisA).Value = V Then Exit Sub
        '16ビットでも、オーバーフローするならエラー
        If V > 2147483647 Then V = 2147483647
        If V < -2147483648 Then V = -2147483648
        OldV = GLB_PopParam16(AxisA).Value

        ' Only entries with neither attribute bit 128 nor bit 256 set are changed; for the others
        ' only the box is reset to the buffer value below.
        If POP_ChkAtr(AxisA, 128) = False And POP_ChkAtr(AxisA, 256) = False Then
            Ret = POP_SetValue(AxisA, V)
            'EEPROMに書込み

            Select Case True
                ' Select Case True takes the first true case: with the driver as source the value
                ' is written at once, any other source only marks the buffers as out of sync.
                Case GLB_PopSource = EnumParaSource.psdriver
                    ' With the driver as source but no open port, the buffer keeps the new value
                    ' and GLB_PopSync is left as it was.
                    If com.GLB_Port Then
                        'ドライバ依存
                        'MSD通信PCと電源をチェック

                        If MSD_check(True, rm.GetString("pop_pop_CngPmtVal_Write").ToString) Then
                            Panaterm.UpdStat(rm.GetString("pop_pop_CngPmtVal_InWrite").ToString)

                            ' After a successful single write the same entry is read back, so the
                            ' buffer holds what the driver actually stored.
                            If MSDA_SendOnePop16(AxisA, GLB_PopParam16(AxisA).Value) = True Then
                                'ポジショニングパラメータ１６ビット書込

                                Void = MSDA_RecvOnePop16(GLB_PopParam16(AxisA).Value, AxisA)

                                ' Entries with attribute bit 16 start TimShowValidAfterBoot after
                                ' being written.
                                If POP_ChkAtr(AxisA, 16) = True Then TimShowValidAfterBoot.Enabled = True

                            Else '      If 通信可否判定 → No
                                ' A failed send restores the value saved before POP_SetValue,
                                ' keeping buffer and driver equal.
                                GLB_PopParam16(AxisA).Value = OldV
                            End If

                        Else
                            'abort
                            GLB_PopParam16(AxisA).Value = OldV
                        End If

                    End If
                Case Else
                    GLB_PopSync = False
            End Select
        End If
        ' Redisplays from the buffer, limited by fRound to the box's range, so a rejected or
        ' clamped entry shows the stored value.
        TxtPVal(idx).Value = fRound(GLB_PopParam16(VScrPrm.Value + idx).Value, TxtPVal(idx).Minimum, TxtPVal(idx).Maximum)
        TxtPVal(idx).Refresh()
    End Sub

    Private Sub SendOnePrm16(ByRef idx As Short)

        ' Ignores a box whose value does not read as a number.
        If IsNumeric(Str(TxtPVal(idx).Value)) Then
            CngPmtVal(idx, TxtPVal(idx).Value)
        End If
        ' Always redisplays the buffer value, even when CngPmtVal exited early because nothing
        ' changed.
        TxtPVal(idx).Value = fRound(GLB_PopParam16(VScrPrm.Value + idx).Value, TxtPVal(idx).Minimum, TxtPVal(idx).Maximum)
        TxtPVal(idx).Refresh()
    End Sub

    Public Sub MnuEepromKakiKomi_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuEepromKakiKomi.Click
        Dim WK As FrmPopEEP

        ' The EEPROM write is refused unless the last full send succeeded, since only then are the
        ' buffers known to match the driver.
        If Not GLB_PopSync = True Then

            MsgBox(rm.GetString("pop_pop_MnuEepromKakiKomi_Click_Mess").ToString, , rm.GetString("pop_pop_MnuEepromKakiKomi_Click_Title").ToString)
            Exit Sub
        End If

        If MSD_check(True, rm.GetString("pop_pop_MnuEepromKakiKomi_Click_Title").ToString) = False Then Exit Sub

        ' The dialog is created for this one run, executed with a command string, and disposed at
        ' once.
        WK = New FrmPopEEP

        WK.Exec("/USER/明示的に書込")
        WK.Dispose()
    End Sub
    '------------------------------------------------------------------------------------
    '   機能       : ﾎﾟｼﾞｼｮﾆﾝｸﾞﾊﾟﾗﾒｰﾀ画面   送信ボタン押下処理
    '   返り       :
    '   備考       : 
    '------------------------------------------------------------------------------------
    Public Sub MnuPrmSouShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmSouShin.Click

        ' All three range checks run before anything is sent, so a bad value in any table stops
        ' the whole transfer. The calls below count pages of eight entries, the last being (count
        ' - 1) \ 8, e.g. 64 entries give pages 0 to 7.
        If Not POP_ChkExtentStep() Then
            Exit Sub
        End If

        If Not POP_ChkExtent16() Then
            Exit Sub
        End If

        If Not POP_ChkExtent32() Then
            Exit Sub
        End If

        '---------------
        If Not MSDA_SendPopStep(0, CShort((GLB_PopStepCount - 1) \ 8), GLB_PopStep) Then
            ' Each failed table stops the sequence, so later tables are not sent and GLB_PopSync
            ' stays as it was.
            MsgBox(rm.GetString("pop_pop_MnuPrmSouShin_Click_SendFail").ToString, , rm.GetString("pop_pop_MnuPrmSouShin_Click_Step").ToString)
            Exit Sub
        End If
        '---------------
        If Not MSDA_SendPopParam16Ext(GLB_PopParam16CountTop, CShort(GLB_PopParam16Count - 1), GLB_PopParam16) Then
            ' Unlike the step and 32-bit sends, the 16-bit send passes GLB_PopParam16CountTop and
            ' GLB_PopParam16Count - 1 without dividing by eight.
            MsgBox(rm.GetString("pop_pop_MnuPrmSouShin_Click_SendFail").ToString, , rm.GetString("pop_pop_MnuPrmSouShin_Click_16Pos").ToString)

            Exit Sub
        End If

        '---------------
        If Not MSDA_SendPop32(0, CShort((GLB_PopParam32Count - 1) \ 8), GLB_PopParam32) Then
            MsgBox(rm.GetString("pop_pop_MnuPrmSouShin_Click_SendFail").ToString, , rm.GetString("pop_pop_MnuPrmSouShin_Click_32Pos").ToString)

            Exit Sub
        End If

        ' GLB_PopSync is set only when all three sends returned True and no communication error
        ' was flagged.
        If ComError = False Then GLB_PopSync = True

    End Sub

    Public Sub MnuPrmZyuShin_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuPrmZyuShin.Click

        ' Receives the step, 16-bit and 32-bit tables in nested order, so a failure in one skips
        ' every later table.
        If MSD_check(True, rm.GetString("pop_pop_MnuEepromKakiKomi_Click_Title").ToString) = False Then Exit Sub

        '---------------
        If Not MSDA_RecvPopStep(0, (GLB_PopStepCount - 1) \ 8, GLB_PopStep, "ステップパラメータ受信中ページ：") Then
            MsgBox(rm.GetString("pop_pop_MnuPrmZyuShin_Click_TransFail").ToString, , rm.GetString("pop_pop_MnuPrmZyuShin_Click_RCVStep").ToString)
        Else
            '---------------
            If Not MSDA_RecvPop16(0, CShort((GLB_PopParam16Count - 1) \ 8), GLB_PopParam16, "１６ビットポジショニングパラメータ受信中ページ：") Then
                MsgBox(rm.GetString("pop_pop_MnuPrmZyuShin_Click_TransFail").ToString, , rm.GetString("pop_pop_MnuPrmZyuShin_Click_RCV16Pos").ToString)
            Else
                '---------------
                If Not MSDA_RecvPop32(0, CShort((GLB_PopParam32Count - 1) \ 8), GLB_PopParam32, "３２ビットポジショニングパラメータ受信中 ページ：") Then
                    MsgBox(rm.GetString("pop_pop_MnuPrmZyuShin_Click_TransFail").ToString, , rm.GetString("pop_pop_MnuPrmZyuShin_Click_RCV32Pos").ToString)
                End If
            End If
        End If

        'ステップパラメータ表示
        DispStepData(CShort(VScrStep.Value))
        'ポジショニングパラメータ表示
        DispPrmData()
        ' Redraws after any outcome, so partly received data is shown too.
        DispPrmData32()

        ' A communication error marks the source as file, so later edits only clear GLB_PopSync
        ' instead of writing to the driver.
        If ComError Then
            POP_SetStat(EnumParaSource.PSfile, "")
        Else
            POP_SetStat(EnumParaSource.psdriver, "")
        End If

    End Sub

    '------------------------------------------------------
    'Panaterm.frm中での読込処理を追加するための処理
    '------------------------------------------------------
    Public Sub UpdAxis()
        ' Lets other forms start the full receive, with the same confirmation and status handling
        ' as the menu item.
        MnuPrmZyuShin_Click(MnuPrmZyuShin, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' Called before each 16-bit redraw when GLB_PopRecvByPage is on, so only the pages in view are
    ''' fetched.
    ''' </summary>
    Private Sub RecvPagePmt(ByRef PagTop As Short, ByRef ForceRead As Boolean)
        '    VsrStepの操作に一致してパラメータも読み込む
        If GLB_PopRecvByPage = False Then Exit Sub
        If MSD_check(True, rm.GetString("pop_pop_MnuPrmZyuShin_Click_RCV16Pos").ToString) = False Then Exit Sub

        Dim PagEnd As Short

        ' The view shows eight rows from PagTop, which may straddle two pages, e.g. PagTop 12
        ' gives rows 12 to 19, pages 1 and 2.
        PagEnd = (PagTop + &H7S)

        ' Page numbers are formatted with a leading space and three digits, e.g. " 001", so they
        ' can be found in PVT_PrevPages as substrings.
        Dim PagStart As String = VB6.Format(PagTop \ 8, " 000")
        Dim PagEndStr As String = VB6.Format(PagEnd \ 8, " 000")

        ' A page fetched for the previous view is not read again.
        If InStr(PVT_PrevPages, PagStart) = 0 Then
            Void = MSDA_RecvPop16(CShort(Val(PagStart)), CShort(Val(PagStart)), GLB_PopParam16, _
                                  "１６ビットポジショニングパラメータ受信中ページ：")
            PVT_PrevPages &= PagStart
        End If

        If InStr(PVT_PrevPages, PagEndStr) = 0 Then
            Void = MSDA_RecvPop16(CShort(Val(PagEndStr)), CShort(Val(PagEndStr)), GLB_PopParam16, _
                                  "１６ビットポジショニングパラメータ受信中ページ：")
        End If

        ' Keeps only the pages of this view, so scrolling back further than one step reads the
        ' pages again.
        PVT_PrevPages = PagStart & PagEndStr
    End Sub

    ''' <summary>
    ''' Discards an unsent edit by redisplaying the buffer value for the row.
    ''' </summary>
    Private Sub RestorePara(ByRef idx As Object)
        Dim AxisA As Short
        '現在選択中の軸アドレスを得る
        AxisA = VScrPrm.Value + idx
        'ローカルバッファをもとに表示
        TxtPVal(idx).Value = fRound(GLB_PopParam16(AxisA).Value, TxtPVal(idx).Minimum, TxtPVal(idx).Maximum)
    End Sub

    ''' <summary>
    ''' Steps the box by D within the entry's Lower and Upper limits, e.g. value 100 with Upper 100
    ''' stays 100 on +1. Only the box changes; Enter or CmdUpdVal must send it.
    ''' </summary>
    Private Sub UpDnPara(ByRef idx As Short, ByRef D As Short)
        Dim Max As Integer
        Max = TxtPVal(idx).Value + D
        If Max > GLB_PopParam16(VScrPrm.Value + idx).Upper Then Max = GLB_PopParam16(VScrPrm.Value + idx).Upper
        If Max < GLB_PopParam16(VScrPrm.Value + idx).Lower Then Max = GLB_PopParam16(VScrPrm.Value + idx).Lower
        TxtPVal(idx).Value = Max
        PrmFocus(idx)
    End Sub

    '------------------------------------------------------------------------------------
    '   機能       : ポジショニングパラメータ   値テキスト   キーダウン時処理
    '   返り       :
    '   備考       :
    '------------------------------------------------------------------------------------
    Private Sub TxtPVal_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles _TxtPVal_0.KeyDown, _TxtPVal_3.KeyDown, _TxtPVal_2.KeyDown, _TxtPVal_1.KeyDown, _TxtPVal_4.KeyDown, _TxtPVal_7.KeyDown, _TxtPVal_6.KeyDown, _TxtPVal_5.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Dividing KeyData by &H10000 leaves the modifier bits, where bit 1 is Shift.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' The row index 0 to 7 is stored in each text box's Tag.
        Dim Index As Short = eventSender.Tag

        Select Case KeyCode

            Case System.Windows.Forms.Keys.Escape 'Esc
                RestorePara(Index)
            Case System.Windows.Forms.Keys.Return 'Enterｷｰ
                SendOnePrm16(CShort(Index))
            Case System.Windows.Forms.Keys.Up 'カーソル上
                ' Shift+Up changes the value; plain Up moves focus, and from row 0 it scrolls back
                ' eight rows and lands on row 7.
                If (Shift And 1) Then
                    UpDnPara(Index, 1) : KeyCode = 0
                Else
                    If Index = 0 Then
                        SetPrmScrRel(-8)
                        PrmFocus(7)
                    Else
                        PrmFocus(CShort(Index - 1))
                    End If
                End If
            Case System.Windows.Forms.Keys.Down 'カーソル下
                If (Shift And 1) Then
                    UpDnPara(Index, -1) : KeyCode = 0
                Else
                    If Index = 7 Then
                        SetPrmScrRel(8)
                        PrmFocus(0)
                    Else
                        PrmFocus(CShort(Index + 1))
                    End If
                End If

            ' PageUp and PageDown scroll a full window and put focus on row 0.
            Case System.Windows.Forms.Keys.PageUp 'PageUp
                SetPrmScrRel(-8)
                PrmFocus(0)

            Case System.Windows.Forms.Keys.PageDown 'PageDown
                SetPrmScrRel(8)
                PrmFocus(0)
        End Select
    End Sub

    Private Sub SeceltPText(ByRef Index As Object)
        UTY_SelectText(TxtPVal(Index), True)
    End Sub

    Private Sub PrmFocus(ByRef idx As Short)

        ' Clamps to the eight visible rows before indexing the control arrays.
        If idx > 7 Then idx = 7
        If idx < 0 Then idx = 0
        ' Focus is set only while the 16-bit parameter frame is visible.
        If FraPage.Item(1).Visible Then
            TxtPVal(idx).Focus()
            SeceltPText((idx))
        End If
    End Sub

    Private Sub TxtPVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TxtPVal_0.Enter, _TxtPVal_3.Enter, _TxtPVal_2.Enter, _TxtPVal_1.Enter, _TxtPVal_4.Enter, _TxtPVal_7.Enter, _TxtPVal_6.Enter, _TxtPVal_5.Enter
        Dim Idx As Short

        Idx = eventSender.Tag
        ' The update button acts on the row entered last, so it is enabled once any row has had
        ' focus.
        CmdUpdVal.Enabled = True                            ' ADD 2001.10.30
        '文字の色を反転してみる

        LblPNo(Idx).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPName(Idx).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPMin(Idx).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPKara(Idx).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)
        LblPMax(Idx).BackColor = System.Drawing.ColorTranslator.FromOle(&H8000000F)

        SeceltPText(Idx)
        ' CmdUpdVal_MouseDown sends this row, so it must be recorded on every Enter.
        LastIndexedPrm = Idx

        '画面の下をアレする

        msg16(0).Text = GLB_PopParam16(VScrPrm.Value + Idx).Cmt(0)
        msg16(1).Text = GLB_PopParam16(VScrPrm.Value + Idx).Cmt(1)
        msg16(2).Text = GLB_PopParam16(VScrPrm.Value + Idx).Cmt(2)
        msg16(3).Text = GLB_PopParam16(VScrPrm.Value + Idx).Cmt(3)
    End Sub

    Private Sub TxtPVal_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles _TxtPVal_0.Leave, _TxtPVal_3.Leave, _TxtPVal_2.Leave, _TxtPVal_1.Leave, _TxtPVal_4.Leave, _TxtPVal_7.Leave, _TxtPVal_6.Leave, _TxtPVal_5.Leave
        Dim Index As Short = eventSender.Tag

        LblPNo(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPName(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPMin(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPKara(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPMax(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        LblPNo(Index).BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
        msg16(0).Text = ""
        msg16(1).Text = ""
        msg16(2).Text = ""
        msg16(3).Text = ""

        ' Restoring the row is deferred to a timer tick, so code running before the tick, such as
        ' the update button's handler, still reads the typed value.
        TimTxtPValLeave.Tag = eventSender.Tag
        TimTxtPValLeave.Enabled = True

    End Sub

    Private Sub TimTxtPValLeave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimTxtPValLeave.Tick

        Dim Index As Short = TimTxtPValLeave.Tag
        ' The timer is one-shot: it turns itself off before restoring the row named in its Tag.
        TimTxtPValLeave.Enabled = False
        RestorePara(Index)
    End Sub

    Private Sub CmdUpdVal_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles CmdUpdVal.MouseDown

        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

        ' Sends the row that had focus last, then puts focus back on it.
        SendOnePrm16(LastIndexedPrm)
        PrmFocus(LastIndexedPrm)

    End Sub

    '------------------------------------------------------------------------------------
    '   機能       : 画面内容の更新（パラメータデータの表示）
    '   返り       :
    '   備考       : 
    '------------------------------------------------------------------------------------
    Private Sub DispPrmData()
        Dim Idx As Short, PrmStart As Short

        '　表示処理
        PrmStart = VScrPrm.Value             '表示スタートIndexのセット

        ' Fills all eight rows from the scroll position; the number column is the buffer index in
        ' hex.
        Idx = 0 : Do
            LblPNo.Item(Idx).Text = UTY_Hex2(Idx + PrmStart)                        ' Ｅ／Ｅnｏ
            LblPName.Item(Idx).Text = GLB_PopParam16(Idx + PrmStart).Name                  ' バラメータ名
            LblPMin.Item(Idx).Text = GLB_PopParam16(Idx + PrmStart).Lower                   ' 下限
            LblPMax.Item(Idx).Text = GLB_PopParam16(Idx + PrmStart).Upper                   ' 上限

            ' The box range is set to the full Integer range so fRound does not narrow values that
            ' fit the buffer.
            TxtPVal(Idx).Minimum = -2147483647                                  ' ADD 2002.06.17
            TxtPVal(Idx).Maximum = 2147483647                                   ' ADD 2002.06.17
            TxtPVal(Idx).Value = fRound(GLB_PopParam16(Idx + PrmStart).Value, TxtPVal(Idx).Minimum, TxtPVal(Idx).Maximum) ' 値／パラメータ値
            Idx = Idx + 1 : Loop Until Idx > 7

    End Sub

    Private Sub VScrPrm_Change(ByVal newScrollValue As Integer)

        ' Pages must be fetched before DispPrmData, which reads the buffer.
        RecvPagePmt(CShort(newScrollValue), False)

        DispPrmData()

        ' Turning the timer off and on restarts its interval, so it ticks only after scrolling
        ' pauses.
        TimSldRefresh.Enabled = False
        TimSldRefresh.Enabled = True

        PrmFocus(0)
    End Sub

    Private Sub VScrPrm_Scroll_Renamed(ByVal newScrollValue As Integer)
        VScrPrm_Change(newScrollValue)
    End Sub

    Private Sub SetPrmScr(ByRef V As Short)

        '境界条件
        If V = VScrPrm.Maximum - VScrPrm.LargeChange + 1 + 8 Then
            V = VScrPrm.Minimum
        End If

        If V = VScrPrm.Minimum - 8 Then
            V = VScrPrm.Maximum - VScrPrm.LargeChange + 1
        End If

        If V > VScrPrm.Maximum - VScrPrm.LargeChange + 1 Then
            V = VScrPrm.Maximum - VScrPrm.LargeChange + 1
        End If

        If V < VScrPrm.Minimum Then
            V = VScrPrm.Minimum
        End If

        VScrPrm.Value = V
    End Sub

    Private Sub SetPrmScrRel(ByRef VRel As Short)
        SetPrmScr(VScrPrm.Value + VRel)
    End Sub

    '=========================================================================
    '  機能  :  32 bit ポジショニングパラメータ更新処理
    '  備考  :
    '=========================================================================
    Private Sub CngPmtVal32(ByRef idx As Object, ByRef V As Object)

        Dim Ret As Integer
        Dim AxisA As Short
        Dim OldV As Integer

        AxisA = VScrPrm32.Value + idx

        ' Compares as Decimal so values outside the Integer range are seen as a change before
        ' being clamped.
        If GLB_PopParam32(AxisA).Value = CDec(V) Then Exit Sub

        '32ビットを越えたら強制的に限界値をセット
        If V > CDec("2147483647") Then V = CDec("2147483647")
        If V < CDec("-2147483648") Then V = CDec(-2147483648)
        OldV = GLB_PopParam32(AxisA).Value

        ' Same attribute rule as the 16-bit path: entries with bit 128 or bit 256 set are only
        ' redisplayed.
        If POP_ChkAtr32(AxisA, 128) = False And POP_ChkAtr32(AxisA, 256) = False Then
            'if this param in not RAM param
            Ret = POP_SetValue32(AxisA, V)

            Select Case True
                Case GLB_PopSource = EnumParaSource.psdriver
                    If com.GLB_Port Then
                        'ドライバ依存
                        'MSD通信PCと電源をチェック

                        If MSD_check(True, rm.GetString("pop_pop_CngPmtVal32_Write").ToString) = True Then

                            Panaterm.UpdStat(rm.GetString("pop_pop_CngPmtVal32_InWrite").ToString)

                            ' Writes the single entry and reads it back, restoring OldV if the
                            ' write fails or the connection check is declined.
                            If MSDA_SendOnePop32(AxisA, GLB_PopParam32(AxisA).Value) = True Then
                                'ポジショニングパラメータ３２ビット書込
                                'If 通信可否判定 → Yes
                                Void = MSDA_RecvOnePop32(GLB_PopParam32(AxisA).Value, AxisA)

                                If POP_ChkAtr32(AxisA, 16) = True Then TimShowValidAfterBoot.Enabled = True

                            Else
                                'If 通信可否判定 → No
                                GLB_PopParam32(AxisA).Value = OldV
                            End If
                        Else
                            GLB_PopParam32(AxisA).Value = OldV
                        End If
                    End If
                Case Else
                    ' Any non-driver source only marks the buffers as out of sync with the driver.
                    GLB_PopSync = False
            End Select
        End If

        ' Redisplays the stored value, limited by fRound to the box's range.
        TxtPVal32(idx).Value = fRound(GLB_PopParam32(VScrPrm32.Value + idx).Value, TxtPVal32(idx).Minimum, TxtPVal32(idx).Maximum)
        TxtPVal32(idx).Refresh()

    End Sub

    Private Sub SendOnePrm32(ByRef idx As Short)

        ' Same flow as SendOnePrm16, but on the 32-bit table and its own scroll bar VScrPrm32.
        If IsNumeric(Str(TxtPVal32(idx).Value)) Then
            CngPmtVal32(idx, TxtPVal32(idx).Value)
        End If
        ' The box always ends up showing the buffer value, whether or not CngPmtVal32 changed it.
        TxtPVal32(idx).Value = fRound(GLB_PopParam32(VScrPrm32.Value + idx).Value, TxtPVal32(idx).Minimum, TxtPVal32(idx).Maximum)
        TxtPVal32(idx).Refresh()

    End Sub

End Class
End Namespace
