' Handles the waveform form's condition presets, saving conditions on close, printing, copying the
' current waveform into a reference slot, tab switching, the two readout cursors and mouse presses
' on the graph. The preset buttons and the default button share one pattern: snapshot the current
' conditions to m_OmakaseTempFile, change the button registrations, then reload the snapshot
' through LoadOmakaseFile and BanNouHanEi and delete it. Long handlers bracket their work with
' fDragAndDropDisabled and working(True, True)/working(False, False). ConditionSaveFunc runs from
' FormClosing and leaves the form hidden with its three bitmaps disposed, so it must be the last
' thing done with the form.
Option Strict Off
Option Explicit On
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form

#Region "Windows フォーム デザイナで生成されたコード "
#End Region



#Region "ユーザーコンディション関係"

    ''' <summary>
    ''' Writes the current wave conditions to FName as a "wgc" save and returns True unless the
    ''' folder cannot be created or Err reports an error afterwards. The time scrollbar position is
    ''' stored first so it goes into the file.
    ''' </summary>
    Private Function SaveOmakaseFile(ByRef FName As String) As Boolean
        'おまかせ条件値をファイルに保存する
        SaveOmakaseFile = True
        Try
            'ディレクトリを作成する
            Dim Dir As String = Path.GetDirectoryName(FName)
            ' A failure to create the folder is caught here only to set the result to False; the
            ' function then returns before anything is written.
            If Not Directory.Exists(Dir) Then
                Try
                    Directory.CreateDirectory(Dir)
                Catch ex As Exception
                    SaveOmakaseFile = False
                End Try
            End If
            If Not SaveOmakaseFile Then Exit Function

            Call SetSaveModeWGD(FName, "wgc")
            WGD.TimeScr_Position = HScr(0).Value
            ' When rm's "EncordName" string is anything other than "UTF-16", the UI culture is
            ' switched to en-US around the save and True is passed, so the file is written with
            ' English text; the culture is restored straight after.
            If rm.GetString("EncordName").ToString <> "UTF-16" Then
                Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                Call FIL_SaveWaveCond(FName, "Wave form graphic", True)
                Threading.Thread.CurrentThread.CurrentUICulture = culture
            Else
                Call FIL_SaveWaveCond(FName, "Wave form graphic", False)
            End If

            If Err.Number <> 0 Then SaveOmakaseFile = False
        Catch ex As Exception
            ' The culture is restored here too, because an exception inside the save would
            ' otherwise leave the thread in en-US.
            Threading.Thread.CurrentThread.CurrentUICulture = culture
            If Err.Number <> 0 Then SaveOmakaseFile = False
        End Try
    End Function

	''' <summary>
	''' Each of the four preset buttons forwards its own index to OmakaseButton_Click.
	''' </summary>
	Private Sub OmakaseButton0_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OmakaseButton0.Click
        Call OmakaseButton_Click(0)
    End Sub
	Private Sub OmakaseButton1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OmakaseButton1.Click
        Call OmakaseButton_Click(1)
    End Sub
	Private Sub OmakaseButton2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OmakaseButton2.Click
        Call OmakaseButton_Click(2)
    End Sub
	Private Sub OmakaseButton3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OmakaseButton3.Click
        Call OmakaseButton_Click(3)
    End Sub

    ''' <summary>
    ''' With ChkRegist unchecked, this loads the file registered for button Index. With it checked,
    ''' the user picks a file and, once confirmed, the button is registered with that file. The
    ''' conditions snapshotted just before registering are then loaded back instead of the picked
    ''' file. If the snapshot could not be written, the picked file itself is loaded. If the user
    ''' declines, nothing is loaded.
    ''' </summary>
    Private Sub OmakaseButton_Click(ByVal Index As Integer)
        fDragAndDropDisabled = True
        Call working(True, True)
        Dim FName As String = GLB_OmakaseBtn(Index) 'ファイル名
        Dim Tag As String = ""                      'コメント

        If ChkRegist.Checked Then '登録
            With New FrmPrmSel
                ' The picker returns an empty string when nothing is chosen; that leaves FName
                ' empty, so the load step below is skipped.
                FName = .Exec("wgd", "wgdwgcwgp", rm.GetString("FrmGraph_FrmGraph_MnuZyouKenYomiDashi_Click_Title").ToString, PrmSelDefault.MyDocu)
                .Dispose()
            End With
            If FName <> "" Then
                If UTY_Sure(rm.GetString("FrmGraph_ChkRegist_Confirm"), "よろしいですか？") Then
                    ' The snapshot is taken before RegistOmakaseButton runs, so the conditions
                    ' shown at this moment can be restored afterwards.
                    Dim bRet As Boolean = SaveOmakaseFile(m_OmakaseTempFile)
                    RegistOmakaseButton(Index, FName, Tag)
                    ChkRegist.Checked = False
                    If bRet Then
                        FName = m_OmakaseTempFile
                    End If
                Else
                    FName = ""
                End If
            End If
        End If

        If FName <> "" Then
            ' Conditions are only applied through BanNouHanEi when LoadOmakaseFile reports
            ' success.
            If LoadOmakaseFile(FName) Then
                Call BanNouHanEi("cond", FName, False)
            End If

            ' Only the temporary snapshot is deleted; a button's registered file is left in place.
            ' Delete errors are ignored so the busy state below is always cleared.
            If FName = m_OmakaseTempFile Then
                Try
                    File.Delete(FName)
                Catch ex As Exception
                End Try
            End If
        End If
        Call working(False, False)
        fDragAndDropDisabled = False
    End Sub

	''' <summary>
	''' Resets every preset button to its default after confirmation and keeps the current
	''' conditions by snapshotting them to the temp file and reloading them afterwards.
	''' </summary>
	Private Sub BtnDefault_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BtnDefault.Click
        fDragAndDropDisabled = True
        Call working(True, True)

        Dim FName As String = m_OmakaseTempFile

		If UTY_Sure(rm.GetString("FrmGraph_BtnDefault_Confirm"), "よろしいですか？") Then
            ' Layout is suspended only inside the confirmed branch, and it is resumed inside the
            ' same branch.
            Me.SuspendLayout()

            Dim bRet As Boolean = SaveOmakaseFile(FName)

            Dim i As Integer
			For i = 0 To OmakaseButton.Length - 1
                ' After a button is reset, an empty Tag means its file is deleted; any error from
                ' the delete is ignored.
                Call DefaultOmakaseButton(0, i)

                If OmakaseButton(i).Tag = "" Then
                    Try
                        File.Delete(GLB_OmakaseBtn(i))
                    Catch ex As Exception
                    End Try
                End If
            Next

            ChkRegist.Checked = False

            ' If the snapshot could not be saved, nothing is reloaded and no temp file is deleted.
            If bRet Then
                If LoadOmakaseFile(FName) Then
                    Call BanNouHanEi("cond", FName, False)
                End If
                Try
                    File.Delete(FName)
                Catch ex As Exception
                End Try
            End If
            Me.ResumeLayout(False)
        End If
        Call working(False, False)
        fDragAndDropDisabled = False
    End Sub

#End Region

    ''' <summary>
    ''' Stops measurement and the timers, writes the user condition file m_UserCondFile, then hides
    ''' the form and disposes its drawing bitmaps. The Static flag keeps its value across calls, so
    ''' a nested call made while a save is in progress returns at once; the flag is cleared at the
    ''' end whether or not the save threw.
    ''' </summary>
    Public Sub ConditionSaveFunc()
        ''保存の時の再入を防ぐ
        Static m_ConditionSave_bol As Boolean = False

        If m_ConditionSave_bol Then Exit Sub
        m_ConditionSave_bol = True
        Try
            ' A running Timer1 is treated as a measurement in progress and cancelled before the
            ' timers are stopped.
            If Timer1.Enabled Then
                Call CmdMesCancel_Click()
            End If
            Timer1.Enabled = False
            TimReSize.Enabled = False
            TimReDraw.Enabled = False
            Timer2.Enabled = False
            TimScrCap.Enabled = False
            ' Trigger and measurement item settings are read into WGD.GLB_WaveMC first so they are
            ' included in the saved file.
            Call get_trg(WGD.GLB_WaveMC)
            Call get_mes_item(WGD.GLB_WaveMC)
            Call SetSaveModeWGD(m_UserCondFile, "wgc")

            'バックグラウンドで呼ばれると複数起動してしまうのでMutex
            Dim mu As New Threading.Mutex(False, Application.ProductName & "USerWGC")
            Dim owned As Boolean = False
            Try
                owned = mu.WaitOne(1000, False)
                If owned Then

                    Dim ii As Short
                    Dim j As Short
                    ' Every reference slot's MesReq entries are cleared before writing, so the
                    ' saved file records no measurement requests for the reference waveforms.
                    For ii = LBound(WGD.GLB_WaveMCRef) To UBound(WGD.GLB_WaveMCRef)
                        For j = LBound(WGD.GLB_WaveMCRef(ii).MesReq) To UBound(WGD.GLB_WaveMCRef(ii).MesReq)
                            WGD.GLB_WaveMCRef(ii).MesReq(j) = 0
                        Next j
                    Next ii
                    WGD.TimeScr_Position = HScr(0).Value
                    'ｼｽﾃﾑｺﾝﾀﾞｸｼｮﾝの場合には，英語で保存
                    If rm.GetString("EncordName").ToString <> "UTF-16" Then
                        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US", False)
                        Call FIL_SaveWaveCondUser(m_UserCondFile, "Wave form graphic", True)
                        Threading.Thread.CurrentThread.CurrentUICulture = culture
                    Else
                        Call FIL_SaveWaveCondUser(m_UserCondFile, "Wave form graphic", False)
                    End If
                End If
            Finally
                ' ReleaseMutex is called only when WaitOne succeeded, because releasing a mutex
                ' that this thread does not own throws; Close runs in either case.
                If owned Then mu.ReleaseMutex()
                mu.Close()
            End Try

            Me.Visible = False
            ' Once these bitmaps are disposed the graph can no longer be drawn, which is why this
            ' runs only on close.
            Picture1Bitmap.Dispose()
            Picture1Bitmap_back.Dispose()
            Picture1Bitmap_boxback.Dispose()
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Catch ex As Exception
            Threading.Thread.CurrentThread.CurrentUICulture = culture
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(ex.ToString)
        End Try
        m_ConditionSave_bol = False
    End Sub

    ' Saved while closing: Mono has already destroyed an MDI child's controls (and emptied its grids) when FormClosed comes.
    Private Sub FrmGraph_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ConditionSaveFunc()
    End Sub

    ''' <summary>
    ''' Prints or previews the graph and/or the parameters, as chosen in FrmPrnItem. Ret is scanned
    ''' for "cancel", "graph" and "param". With On Error Resume Next active, a failing step does not
    ''' stop the following steps; any error is reported once at the end.
    ''' </summary>
    Public Sub g_print_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles g_print.Click
        Dim Ret As String
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim dr As DialogResult

        If PRD_PrinterReady() = False Then
            Exit Sub
        End If

        'FrmPrnItemフォームを呼出し
        With New FrmPrnItem
            Ret = .Exec(rm.GetString("PrintWaveGraphic").ToString)
        End With
        'OKボタンが押された時の処理
        If InStr(Ret, "cancel") <> 0 Then
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        On Error Resume Next

        If (UTY_ResourceIsShortForFileDialog()) Then Return
        CmnDlgColPrint.Document = pdoc
        dr = CmnDlgColPrint.ShowDialog()

        If (dr = DialogResult.Cancel) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            'ﾌﾟﾘﾝﾄ開始

            For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
                For j = LBound(WGD.GLB_WaveMC.MesNo) To UBound(WGD.GLB_WaveMC.MesNo)
                    If (WGD.GLB_WaveMC.MesNo(j) = GLB_GrpMsrItm(i).ShingouNo And WGD.WGDAT(j).DataValid = True) Then
                        WGD.WGDAT(j).HakeiPrint = False
                        If GLB_GrpMsrItmCount <= i Then
                            GLB_GrpMsrItmCount = i + 1
                        End If

                        Exit For
                    End If
                Next j
                For k = 0 To 9
                    For j = LBound(WGD.GLB_WaveMCRef(k).MesNo) To UBound(WGD.GLB_WaveMCRef(k).MesNo)
                        If (WGD.GLB_WaveMCRef(k).MesNo(j) = GLB_GrpMsrItm(i).ShingouNo And WGD.WGDATRef(k, j).DataValid = True) Then
                            WGD.WGDATRef(k, j).HakeiPrint = False
                            If GLB_GrpMsrItmCount <= i Then
                                GLB_GrpMsrItmCount = i + 1
                            End If
                            Exit For
                        End If
                    Next j
                Next k
            Next i

            'ｸﾞﾗﾌ表示帳票非表示
            WGD.TrgPrint = False
            WGD.SubPrint = False
            WGD.CurTimePrint = False
            ' The per-item flag array is resized to the count found above, giving 11 rows by
            ' GLB_GrpMsrItmCount columns; all rows and the header flags are then cleared.
            ReDim WGD.CurSokuteiPrint(10, GLB_GrpMsrItmCount - 1)
            For i = 0 To 10
                WGD.CurHeaderPrint(i) = False
                For k = 0 To GLB_GrpMsrItmCount - 1
                    WGD.CurSokuteiPrint(i, k) = False
                Next k
            Next i
            WGD.CommentPrint = False
            If InStr(Ret, "graph") <> 0 Then
                'ｸﾞﾗﾌ印字
                If GLB_UserLevel = 3 Then
                    fPreviewGraph()
                Else
                    Call fPrintGraph()
                End If
            End If

            If InStr(Ret, "param") <> 0 Then
                'ﾊﾟﾗﾒｰﾀ印字---------------------------------------------
                Call PMT_PrintParam00()
            End If

            'ERROR PROCESSING ================================================================

            If Err.Number <> 0 Then
                Err.Clear()
                MsgBox(rm.GetString("PrintError").ToString, MsgBoxStyle.OKOnly, rm.GetString("PrintWaveGraphic").ToString)
            End If

            'PRINTING PROCESSING END =========================================================

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Copies the current waveform (samples, display settings and ranges) into the first reference
    ''' slot whose SokuteiNum is 0. If every slot is in use, the user may cancel or overwrite the
    ''' last slot. Nothing happens when no measurement points exist or no current waveform has valid
    ''' data.
    ''' </summary>
    Public Sub SanSyouTenSou_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SanSyouTenSou.Click
        Dim isValid As Boolean
        Dim hasValidData As Boolean
        Dim itm As Short
        Dim cnt As Short
        Dim i As Short
        Dim refcnt As Short

        If WGD.GLB_WaveMC.SokuteiNum = 0 Then
            Exit Sub
        End If

        hasValidData = False

        For cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
            If WGD.WGDAT(cnt).DataValid = True Then
                hasValidData = True
                Exit For
            End If
        Next cnt

        If hasValidData = True Then
            Call SaveRange()
            '参照波形への移動
            '参照波形空きを検索
            For refcnt = LBound(WGD.GLB_WaveMCRef) To UBound(WGD.GLB_WaveMCRef)
                If WGD.GLB_WaveMCRef(refcnt).SokuteiNum = 0 Then
                    WGD.GLB_WaveMCRef_LastUseIndex = refcnt
                    Exit For
                End If
            Next
            ' refcnt is past the upper bound only when the search found no free slot; for slots 0
            ' to 9 it is 10, and that value replaces %NUM% in the message.
            If refcnt > UBound(WGD.GLB_WaveMCRef) Then
                If MsgBox(Replace(rm.GetString("FrmGraph_FrmGraph_ToRef_CantSet"), "%NUM%", CInt(refcnt)) _
                , MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then

                    Exit Sub
                End If
                WGD.GLB_WaveMCRef_LastUseIndex = UBound(WGD.GLB_WaveMCRef)
            End If

            'ローカル波形データクリア
            For cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                ' Each entry of the target slot is reinitialised first, so entries that have no
                ' valid current data do not keep values from an earlier copy.
                WGD_Init(WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt))

                If WGD.WGDAT(cnt).DataValid = True Then
                    Call SetRangeRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt, 0)
                End If
            Next cnt
            'ローカル波形計測ポイントメッセージセット
            WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).SokuteiNum = WGD.GLB_WaveMC.SokuteiNum
            For cnt = LBound(WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesReq) To UBound(WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesReq)
                ' Only the first SokuteiNum entries get a request and a MesNo; for each, the
                ' matching graph measurement item is checked through RefDataIsValid, and ChkDsp is
                ' reset to 0.
                If (cnt < WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).SokuteiNum) Then
                    WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesReq(cnt) = True
                    WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesNo(cnt) = WGD.GLB_WaveMC.MesNo(cnt)
                    isValid = True

                    For itm = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                        If (Glb0.GLB_GrpMsrItm(itm).ShingouNo = WGD.GLB_WaveMCRef(WGD.GLB_WaveMCRef_LastUseIndex).MesNo(cnt)) Then
                            Call RefDataIsValid(WGD.GLB_WaveMCRef_LastUseIndex, cnt, itm, isValid)
                            WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).ChkDsp = 0
                            Exit For
                        End If
                    Next itm
                End If
            Next cnt

            'ローカル波形データセット

            For i = 0 To 1024 - 1
                For cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).Graph(i) = WGD.WGDAT(cnt).Graph(i)
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).NamaGraph(i) = WGD.WGDAT(cnt).NamaGraph(i)
                Next cnt
            Next i
            For cnt = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                If WGD.WGDAT(cnt).DataValid = True Then


                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).ColPlot = WGD.WGDAT(cnt).ColPlot
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).MultX = WGD.WGDAT(cnt).MultX
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).OffX = WGD.WGDAT(cnt).OffX
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).OffY = WGD.WGDAT(cnt).OffY
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).ScaleY = WGD.WGDAT(cnt).ScaleY

                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).RangeMax = WGD.WGDAT(cnt).RangeMax
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).RangeMin = WGD.WGDAT(cnt).RangeMin
                    WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, cnt).RangeIdx = WGD.WGDAT(cnt).RangeIdx

                End If
            Next cnt

            ' The graph is redrawn through ResrveDrawGraph so the new reference waveform appears.
            ResrveDrawGraph(False, False)

        End If
    End Sub

    ''' <summary>
    ''' Sets Picture1's tooltip according to the tab (move on the cursor tab, enlarge on any other)
    ''' and shows only the PicPage panel whose number is SelectedIndex + 1; for example, tab index 3
    ''' shows PicPage(4), and that page also refreshes its grid through DispStyleGrid.
    ''' </summary>
    Private Sub TSPage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TSPage.SelectedIndexChanged

        Dim idx3 As Object
        Dim s As String

        If TSPage.SelectedTab Is Nothing Then Exit Sub

        s = TSPage.SelectedTab.Name

        Select Case s
            Case "Cursor_setting"
                ToolTip1.SetToolTip(Me.Picture1, rm.GetString("FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Move").ToString)
            Case Else
                ToolTip1.SetToolTip(Me.Picture1, rm.GetString("FrmGraph_FrmGraph_TSPage_SelectedIndexChanged_Enlarge").ToString)
        End Select

        For idx3 = 1 To 5
            If idx3 = TSPage.SelectedIndex + 1 Then

                PicPage(idx3).BringToFront()
                PicPage(idx3).Visible = True
                'テキスト画面の表示とピークおよび面積表示のため追加
                If idx3 = 4 Then
                    DispStyleGrid()
                End If
            Else
                PicPage(idx3).Visible = False
            End If
        Next
    End Sub

    Private Sub ChkCsr_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkCsr.CheckStateChanged
        Call ResrveDrawGraph(False, False)
    End Sub

    ''' <summary>
    ''' Applies the ChkCsr state everywhere at once: the cursors in WGD, both cursor scrollbars, the
    ''' result grid and the CmdToTrig button.
    ''' </summary>
    Public Sub EnableReadOut()
        Dim fEnable As Boolean = (ChkCsr.CheckState = CheckState.Checked)
        Dim i As Short

        Call WGD.WGD_EnableCursor(fEnable)
        For i = 0 To 1
            HScrCur(i).Enabled = fEnable
        Next
        Call DispResultGrid()
        CmdToTrig.Visible = fEnable
    End Sub

    Private Sub DrawCurValue(ByRef Index As Short)
        If ChkCsr.CheckState = CheckState.Checked Then

            Call DispResultGrid()
        End If
    End Sub

    ''' <summary>
    ''' Cursor Index is drawn at the scrollbar's current value into the graph bitmaps; Picture1 is
    ''' then invalidated so the change appears, and the readout grid is refreshed only when cursors
    ''' are enabled.
    ''' </summary>
    Private Sub HScrCur_Change(ByRef Index As Short, ByVal newScrollValue As Integer)

        Call WGD.WGD_DrawCursor(Picture1Bitmap, Picture1Bitmap_back, Index, HScrCur(Index).Value)
        Picture1.Invalidate()

        Call DrawCurValue(Index)
    End Sub

    Private Sub HScrCur_Scroll_Renamed(ByRef Index As Short, ByVal newScrollValue As Integer)
        HScrCur_Change(Index, newScrollValue)
    End Sub

    ''' <summary>
    ''' Space moves focus to the other cursor scrollbar; the sender's position in HScrCur gives its
    ''' index.
    ''' </summary>
    Private Sub HScrCur_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs)
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Index As Short = System.Array.IndexOf(HScrCur, eventSender)

        If (KeyCode = System.Windows.Forms.Keys.Space) Then
            If (Index = 0) Then
                HScrCur(1).Focus()
            Else
                HScrCur(0).Focus()

            End If
        End If
    End Sub


    Private Sub Picture1_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles Picture1.MouseDown
        ' Dividing MouseButtons by &H100000 gives 1 for Left, 2 for Right and 4 for Middle, which
        ' are the Case values below; ModifierKeys divided by &H10000 gives 1 for Shift, 2 for
        ' Control and 4 for Alt.
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = eventArgs.X
        Dim Y As Single = eventArgs.Y

        Dim x_in As Single
        Dim y_in As Single
        Dim mushi As Integer

        'クリック位置を記録
        CurMouseDownX = X
        CurMouseDownY = Y

        Select Case Button
            ' Left press: with the hand cursor, the click is converted to a sample position and
            ' CurIndex becomes 2; for example, X=300, scale 1.5 and StartLine 50 give x_in 150,
            ' and with OffX 100 and MultX 2 the position is 175. A press over either graph cursor
            ' switches to the arrow and sets CurIndex 3.
            Case 1    'left
                If Picture1.Cursor = Cursors.Hand Then
                    x_in = (X / WGD.WGD_GrpScale_x) - WGD.WGDAT(0).StartLine
                    CurMouseDownPos = WGD.WGDAT(0).OffX + x_in / WGD.WGDAT(0).MultX
                    CurIndex = 2
                ElseIf (Picture1.Cursor = cur_mushi) Or (Picture1.Cursor = cur_cursor) Then
                    Picture1.Cursor = Cursors.Arrow
                    CurIndex = 3
                    '=== 20080929 波形コピー対応 =====
                End If
                ' The current graph image is copied into Picture1Bitmap_boxback at every left
                ' press, whichever branch was taken.
                Dim gra As Graphics = Graphics.FromImage(Picture1Bitmap_boxback)

                gra.DrawImage(Picture1Bitmap, 0, 0, Picture1Bitmap.Width, Picture1Bitmap.Height)
                gra.Dispose()
            Case 2    'right
                ' Right press does nothing at magnification 1. Otherwise it needs a point above
                ' the bottom line and below the top line plus the digital height (or minus 50 when
                ' there are no digital channels), and a sample position within 0 to 1023 to set
                ' CurIndex 10. An out-of-range position restores the tab's default cursor and sets
                ' CurIndex -1.
                If WGD.WGDAT(0).MultX = 1 Then
                    Exit Sub
                Else
                    y_in = (Y / WGD.WGD_GrpScale_y) - WGD.WGDAT(0).BotLine
                    If (y_in > 0 And y_in < WGD.WGDAT(0).TopLine + IIf(GetDigitalNum() > 0, GetDigitalHeight(False), -50)) Then
                        x_in = (X / WGD.WGD_GrpScale_x) - WGD.WGDAT(0).StartLine
                        mushi = WGD.WGDAT(0).OffX + x_in / WGD.WGDAT(0).MultX
                        If mushi >= 0 AndAlso mushi <= 1023 Then
                            CurMouseDownPos = WGD.WGDAT(0).OffX + x_in / WGD.WGDAT(0).MultX
                            CurIndex = 10
                        Else
                            Picture1.Cursor = GetPicture1DefaultCursor()
                            CurMouseDownPos = 0
                            CurIndex = -1
                        End If

                    Else
                        Exit Sub
                    End If
                End If
            ' Middle press resets the X range, then moves HScr(1) to the value for the new MultX,
            ' clamped to the scrollbar's minimum and maximum.
            Case 4    'center
                Dim idx_w As Short
                Dim MultX As Short
                idx_w = 1   'X軸
                SetXRange(idx_w)
                MultX = GetHscr1Value(WGD.WGDAT(0).MultX)
                If MultX > HScr(1).Maximum Then MultX = HScr(1).Maximum
                If MultX < HScr(1).Minimum Then MultX = HScr(1).Minimum
                HScr(1).Value = MultX
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Returns cur_cursor on the "Cursor_setting" tab and cur_mushi on any other tab; the
    ''' Cursors.Default assignment is always overwritten.
    ''' </summary>
    Private Function GetPicture1DefaultCursor() As System.Windows.Forms.Cursor
        Dim ret As System.Windows.Forms.Cursor
        Dim s As String

        ret = Cursors.Default

        s = TSPage.SelectedTab.Name

        Select Case s
            Case "Cursor_setting"
                ret = cur_cursor
            Case Else
                ret = cur_mushi
        End Select

        Return ret
    End Function

End Class
End Namespace
