' Handles several parts of the graph form: rescaling the vertical scroll bars when a measurement
' item is chosen, computing statistics over the 1024-point graph buffers, toggling the page
' button, fixing a grid cell's selection colours, and loading waveform files dropped onto the
' form. A drop is checked in FrmGraph_DragDrop, which looks at the extension, compares sampling
' conditions with the current data and asks FrmWavLod which items to read. It then stores the path
' and items in pFileName and pLoadItem and enables Timer2. Timer2_Tick does the actual load, first
' taking snapshots of the global wave state so it can put them back when DiffReadSmpl reports a
' sampling difference. fDragAndDropDisabled and working() are cleared in the DragDrop Finally
' block only if Timer2 was not enabled; otherwise they are cleared at the end of Timer2_Tick.
Imports System.Xml.XPath
Imports System.Threading


Namespace Project1
Partial Friend Class FrmGraph
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds the vertical scroll ranges for the chosen measurement item. The Y range starts from
    ''' the first valid live buffer with that measurement number and is widened by matching
    ''' reference buffers.
    ''' </summary>
    Private Sub SelectObject_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectObject.SelectedIndexChanged
        Dim MesNo As Short
        Dim MaxYY As Short
        Dim MinYY As Short
        Dim RangeFlag As Boolean
        Dim iRingBuf As Short

        ' A negative MesNo leaves the scroll bars untouched (see the MesNo >= 0 test below), but
        ' the range scans still run.
        MesNo = GetCmbGrpMsrItmValue2No(SelectObject.Text)

        RangeFlag = False
        ' ChangeYRange is called before RangeMax and RangeMin are read, so they hold the range
        ' just worked out for that slot. Only the first matching valid slot is used.
        For iRingBuf = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
            If GLB_WaveMC.MesNo(iRingBuf) = MesNo And WGDAT(iRingBuf).DataValid Then
                ChangeYRange(WGDAT(iRingBuf), GLB_WaveMC.MesNo(iRingBuf), WGDAT(iRingBuf).RangeIdx, False, False)
                RangeFlag = True
                MaxYY = WGDAT(iRingBuf).RangeMax
                MinYY = WGDAT(iRingBuf).RangeMin
                Exit For
            End If
        Next

        ' Each of the ten reference sets (0 to 9) adds at most one slot: on both branches the
        ' inner loop ends after the first matching valid slot of that set.
        For RefIdx As Short = 0 To 9
            For iRingBuf = LBound(GLB_WaveMCRef(RefIdx).MesNo) To UBound(GLB_WaveMCRef(RefIdx).MesNo)
                If GLB_WaveMCRef(RefIdx).MesNo(iRingBuf) = MesNo And WGDATRef(RefIdx, iRingBuf).DataValid Then
                    ChangeYRange(WGDATRef(RefIdx, iRingBuf), GLB_WaveMCRef(RefIdx).MesNo(iRingBuf), WGDATRef(RefIdx, iRingBuf).RangeIdx, False, False)

                    RangeFlag = True
                    If MinYY > WGDATRef(RefIdx, iRingBuf).RangeMin Then
                        MinYY = WGDATRef(RefIdx, iRingBuf).RangeMin
                    End If
                    If MaxYY < WGDATRef(RefIdx, iRingBuf).RangeMax Then
                        MaxYY = WGDATRef(RefIdx, iRingBuf).RangeMax
                    Else
                        Exit For
                    End If

                    Exit For
                End If
            Next
        Next

        If MesNo >= 0 Then

            ' If the stored offset Value0 lies outside VScr(0)'s current range, the range is first
            ' reloaded from the negated SldYOff limits for this item.
            If VScr(0).Maximum < VScrValue(MesNo).Value0 Or VScr(0).Minimum > VScrValue(MesNo).Value0 Then
                VScr(0).Maximum = -SldYOff(MesNo).Maximum
                VScr(0).Minimum = -SldYOff(MesNo).Minimum
            End If

            ' If Value0 is still out of range, the range becomes symmetric around zero with
            ' Value0's magnitude. For example, Value0 = -40 gives Maximum 40 and Minimum -40.
            If VScr(0).Maximum < VScrValue(MesNo).Value0 Or VScr(0).Minimum > VScrValue(MesNo).Value0 Then
                If VScrValue(MesNo).Value0 > 0 Then
                    VScr(0).Maximum = VScrValue(MesNo).Value0
                    VScr(0).Minimum = -VScrValue(MesNo).Value0
                Else
                    VScr(0).Maximum = -VScrValue(MesNo).Value0
                    VScr(0).Minimum = VScrValue(MesNo).Value0
                End If
            End If

            ' The bounds are negated and swapped, so larger Y values map to smaller scroll values.
            ' For example, a Y range of -100 to 250 gives Minimum -250 and Maximum 100.
            VScr(1).Maximum = CShort(-MinYY)
            VScr(1).Minimum = CShort(-MaxYY)

            ' SetVScrValue is called only when at least one live or reference buffer matched.
            If RangeFlag Then
                SetVScrValue(VScrValue(MesNo).Value0, VScrValue(MesNo).Value1, True)
            End If
        End If
    End Sub

    '----------------------------------------------------
    '           最大最小計算
    '----------------------------------------------------
    Public Sub Scan(ByRef WGD As WavGrpDat, ByRef MinYY As Double, ByRef MaxYY As Double, ByRef Hensa As Double, ByRef Jikkou As Double)
        ' Scan computes min, max, the square root of the mean squared deviation (Hensa) and the
        ' root mean square (Jikkou) over WGD.YData. Outputs are written only when WGD.DataValid;
        ' otherwise the caller's values stay as they were.
        Dim i As Short
        Dim w As Integer
        Dim yAve As Double
        Dim count As Integer
        Dim y As Double
        Dim Max As Double
        Dim Min As Double
        Dim jik As Double
        Dim ix As Double
        Dim iy As Double
        Dim wx As Double
        Dim s_HR As Double

        '======================================================
        '   初期化
        '======================================================
        count = 0
        yAve = 0.0
        jik = 0.0
        ix = 0
        iy = 0
        wx = 0
        s_HR = 0
        ' With cursors off, the window is the whole buffer, indices 0 to 1023 inclusive.
        Dim minIdx As Short = 0
        Dim maxIdx As Short = 1023

        '======================================================
        '   座標計算
        '======================================================
        If WGD.DataValid Then
            ' With cursors on, the two cursor X positions bound the window and are ordered so
            ' minIdx <= maxIdx. For example, cursors at 700 and 200 scan 200..700, which is 501
            ' points.
            If ChkCsr.CheckState = CheckState.Checked Then
                If WGCS(0).XPosition <= WGCS(1).XPosition Then
                    minIdx = WGCS(0).XPosition
                    maxIdx = WGCS(1).XPosition
                Else
                    minIdx = WGCS(1).XPosition
                    maxIdx = WGCS(0).XPosition
                End If
            End If

            ' First pass: Max and Min are seeded from the first sample, and ix sums the values for
            ' the mean. The Exit For at maxIdx ends the loop where the For bound would.
            For i = minIdx To maxIdx
                w = i
                y = WGD.YData(w)
                If i = minIdx Then
                    Max = y
                    Min = y
                Else
                    If y > Max Then
                        Max = y
                    End If
                    If y < Min Then
                        Min = y
                    End If
                End If
                count += 1
                ix += y
                If w >= maxIdx Then Exit For
            Next

            ' The count guard keeps yAve at 0 instead of dividing by zero.
            If count > 0 Then
                yAve = CDbl(ix / count)
            End If

            ' Second pass needs yAve from the first. iy sums squared deviations and wx sums
            ' squares. For samples 1 and 3: mean 2, iy 2, wx 10, so Hensa = sqrt(1) = 1 and Jikkou
            ' = sqrt(5) ≈ 2.236.
            For i = minIdx To maxIdx
                w = i
                y = WGD.YData(w)
                iy += (y - yAve) ^ 2
                wx += y ^ 2
                If w >= maxIdx Then Exit For
            Next

            If count > 0 Then
                jik = CDbl(iy / count)
                s_HR = CDbl(wx / count)
            End If

            MaxYY = Max
            MinYY = Min

            Hensa = Math.Sqrt(jik)
            Jikkou = Math.Sqrt(s_HR)


            ' With a single sample, Jikkou becomes the sample value itself (keeping its sign,
            ' unlike sqrt(y^2)) and Hensa becomes 0.
            If count > 1 Then
                Jikkou = Math.Sqrt(s_HR)
                Hensa = Math.Sqrt(jik)
            Else
                Jikkou = MaxYY
                Hensa = 0
            End If
        End If
    End Sub

    '----------------------------------------------------
    '           上のScan(byRef WGD As WavGrpDat ..)との違い
    'WGDはraphを作るためのデータ。関数中計算やリストマーク無し。
    'WGD_GraphをScanすれば計算もリストマーク処理なし。Graphを作るだけ。
    '
    '----------------------------------------------------
    Public Sub AllScan(ByRef WGD As WavGrpDat, ByRef MinYY As Double, ByRef MaxYY As Double)
        ' AllScan finds only the min and max, over WGD.Graph. It always covers all 1024 points
        ' regardless of the cursors and computes no mean or deviation. Outputs are left as they
        ' were when DataValid is false.
        Dim i As Short
        Dim y As Double
        Dim Max As Double
        Dim Min As Double
        Dim minIdx As Short = 0
        Dim maxIdx As Short = 1023


        If WGD.DataValid Then
            'グラフデータ全体(320点通信の場合1024点)を計算
            For i = minIdx To maxIdx
                ' Graph is indexed 0 to 1023 directly, so it must hold at least 1024 entries.
                y = WGD.Graph(i)
                If i = minIdx Then
                    Max = y
                    Min = y
                Else
                    If y > Max Then
                        Max = y
                    End If
                    If y < Min Then
                        Min = y
                    End If
                End If
            Next

            MaxYY = Max
            MinYY = Min
        End If
    End Sub


    ''' <summary>
    ''' Flips between image indexes 24 and 23, sets the matching tooltip text and TsPageDisp. The
    ''' layout change is deferred to TimReSize's tick rather than done here.
    ''' </summary>
    Private Sub TSPageUpDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSPageUpDown.Click

        If (TSPageUpDown.ImageIndex = 24) Then
            TSPageUpDown.ImageIndex = 23
            ToolTip1.SetToolTip(sender, rm.GetString("FrmGraph_FrmGraph__TsPageUp").ToString)
            TsPageDisp = False
        Else
            TSPageUpDown.ImageIndex = 24
            ToolTip1.SetToolTip(sender, rm.GetString("FrmGraph_FrmGraph__TsPageDown").ToString)
            TsPageDisp = True
        End If

        TimReSize.Enabled = True

    End Sub

    ''' <summary>
    ''' Finds the lowest selected cell in column 2 and copies its normal colours into its selection
    ''' colours, so that cell shows no highlight when selected.
    ''' </summary>
    Private Sub dvgData_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Style_Setting.SelectionChanged
        Dim i As Integer
        Dim cIx As Integer
        Dim dv As DataGridView

        cIx = 2
        dv = Nothing

        If sender.name = "Style_Setting" Then
            dv = Style_Setting
        End If

        ' The search runs from the bottom row up. When no cell is selected, the For loop leaves i
        ' at -1, which the next line catches.
        For i = dv.RowCount - 1 To 0 Step -1
            If dv.Rows(i).Cells(cIx).Selected Then Exit For
        Next
        If i = -1 Then Exit Sub
        dv.Rows(i).Cells(cIx).Style.SelectionBackColor = dv.Rows(i).Cells(cIx).Style.BackColor
        dv.Rows(i).Cells(cIx).Style.SelectionForeColor = dv.Rows(i).Cells(cIx).Style.ForeColor
        dv.Refresh()
    End Sub

    ''' <summary>
    ''' Validates a dropped file and decides which parts to load. The load itself is handed to
    ''' Timer2_Tick.
    ''' </summary>
    Private Sub FrmGraph_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        Me.Activate()

        ' Further drops are blocked and the busy state is set before any work. The Finally block
        ' undoes both unless Timer2 has been enabled.
        fDragAndDropDisabled = True
        Dim WorkingFlagF As Boolean = True
        Dim WorkingFlagT As Boolean = True
        working(WorkingFlagT, WorkingFlagF)

        Dim filePath As String
        Dim ReadWav As String
        Dim fSamplingCheck As Boolean
        Dim i As Short

        ' Only the first path is used; FrmGraph_DragEnter accepts a drop only when it holds
        ' exactly one file.
        Dim files() As String = CType(e.Data.GetData(DataFormats.FileDrop, False), String())
        ReadWav = ""

        'Dragされたファイル名
        pFileName = ""
        pLoadItem = ""
        filePath = files(0)

        fSamplingCheck = True

        Try
            ' The case is chosen by the last five characters of the path. Any other extension
            ' shows a read error and ends the drop.
            Select Case Microsoft.VisualBasic.Right(filePath, 5)
                Case ".wgd5", ".wgp5"
                    ' GLB_DEFFIL_WavDatCheckReference is set before FIL_LoadWaveData so the file's
                    ' conditions fill GLB_WaveMC_ForCheckReference. Each slot's MesNo and MesReq,
                    ' then sample_unit and sample_time, are compared with the live GLB_WaveMC. Any
                    ' difference clears fSamplingCheck. The flag is cleared again on both the
                    ' success and the failure path.
                    If Not DefFil.Fil_SerieseCheck(filePath) Then Exit Sub
                    WGD.GLB_WaveMC_ForCheckReference.Initialize()
                    DefFil.GLB_DEFFIL_WavDatCheckReference = True
                    If DefFil.FIL_LoadWaveData(filePath) Then
                        For i = LBound(WGD.GLB_WaveMC_ForCheckReference.MesNo) To UBound(WGD.GLB_WaveMC_ForCheckReference.MesNo)
                            If Not (WGD.GLB_WaveMC_ForCheckReference.MesNo(i) = WGD.GLB_WaveMC.MesNo(i) And WGD.GLB_WaveMC_ForCheckReference.MesReq(i) = WGD.GLB_WaveMC.MesReq(i)) Then
                                fSamplingCheck = False
                                Exit For
                            End If
                        Next
                        If fSamplingCheck Then
                            If Not (WGD.GLB_WaveMC_ForCheckReference.sample_unit = WGD.GLB_WaveMC.sample_unit And
                                    WGD.GLB_WaveMC_ForCheckReference.sample_time = WGD.GLB_WaveMC.sample_time) Then
                                fSamplingCheck = False
                            End If
                        End If
                    Else
                        DefFil.GLB_DEFFIL_WavDatCheckReference = False
                        Exit Sub
                    End If
                    DefFil.GLB_DEFFIL_WavDatCheckReference = False
                    DefFil.GLB_DEFFIL_WavRefLoading = False
                Case ".wgd6", ".wgp6"
                    ' Version 6 files are refused unless GLB_TrigAverageDisp is set or
                    ' GLB_SampleLimit is above 255.
                    If Not GLB_TrigAverageDisp And GLB_SampleLimit <= 255 Then
                        Panaterm.UpdStat("")
                        MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError").ToString)
                        Exit Sub
                    End If
                    If Not DefFil.Fil_SerieseCheck(filePath) Then Exit Sub
                    WGD.GLB_WaveMC_ForCheckReference.Initialize()
                    DefFil.GLB_DEFFIL_WavDatCheckReference = True
                    If DefFil.FIL_LoadWaveData(filePath) Then
                        For i = LBound(WGD.GLB_WaveMC_ForCheckReference.MesNo) To UBound(WGD.GLB_WaveMC_ForCheckReference.MesNo)
                            If Not (WGD.GLB_WaveMC_ForCheckReference.MesNo(i) = WGD.GLB_WaveMC.MesNo(i) And WGD.GLB_WaveMC_ForCheckReference.MesReq(i) = WGD.GLB_WaveMC.MesReq(i)) Then
                                fSamplingCheck = False
                                Exit For
                            End If
                        Next
                        If fSamplingCheck Then
                            If Not (WGD.GLB_WaveMC_ForCheckReference.sample_unit = WGD.GLB_WaveMC.sample_unit And
                                    WGD.GLB_WaveMC_ForCheckReference.sample_time = WGD.GLB_WaveMC.sample_time) Then
                                fSamplingCheck = False
                            End If
                        End If
                    Else
                        DefFil.GLB_DEFFIL_WavDatCheckReference = False
                        Exit Sub
                    End If
                    DefFil.GLB_DEFFIL_WavDatCheckReference = False
                    DefFil.GLB_DEFFIL_WavRefLoading = False
                Case ".wgc5"
                    ' Condition-only files skip the sampling comparison, so fSamplingCheck is
                    ' passed as False.
                    If Not DefFil.Fil_SerieseCheck(filePath) Then Exit Sub
                    fSamplingCheck = False
                Case ".wgc6"
                    If Not GLB_TrigAverageDisp And GLB_SampleLimit <= 255 Then
                        Panaterm.UpdStat("")
                        MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError").ToString)
                        Exit Sub
                    End If
                    If Not DefFil.Fil_SerieseCheck(filePath) Then Exit Sub
                    fSamplingCheck = False
                Case Else
                    Panaterm.UpdStat("")
                    MsgBox(rm.GetString("DEFFIL_DEFFIL_FIL_LoadWaveCond_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadError").ToString)
                    Exit Sub
            End Select

            Dim frm As New FrmWavLod()
            ' Exec returns the item string later parsed by Timer2_Tick. A result containing
            ' "cancel", or an empty one, ends the drop. Exit Sub inside Try still runs the Finally
            ' block.
            ReadWav = frm.Exec(filePath, rm.GetString("ReadWaveGraphicData").ToString, fSamplingCheck)
            frm.Dispose()

            If InStr(ReadWav, "cancel") Or ReadWav = "" Then Exit Sub

            ' These fields are how the path and item string reach Timer2_Tick.
            pFileName = filePath
            pLoadItem = ReadWav
            Timer2.Enabled = True
        Finally
            ' A still-enabled Timer2 means Timer2_Tick now owns releasing the busy and
            ' drop-disabled state.
            If Not (Timer2.Enabled) Then
                WorkingFlagT = False
                WorkingFlagF = False
                working(WorkingFlagT, WorkingFlagF)
                fDragAndDropDisabled = False
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Refuses drops while a load is in progress or while FileLoad is disabled. Accepts only a
    ''' single file.
    ''' </summary>
    Private Sub FrmGraph_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If fDragAndDropDisabled Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If


        If Not FileLoad.Enabled Then
            e.Effect = DragDropEffects.None
            Exit Sub
        End If

        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso e.Data.GetData(DataFormats.FileDrop).Length = 1 Then
            e.Effect = DragDropEffects.All
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Dim ret As Boolean
        ' The timer is disabled first so each drop is handled by exactly one tick.
        Timer2.Enabled = False

        Dim filePath As String = pFileName
        Dim Item As String = pLoadItem
        Dim bSktch As Boolean = False

        Dim WGC_Msr As WGD.MesCond
        Dim wGLB_WaveMCRef() As WGD.MesCond

        Dim mGLB_GrpMsrItm() As Glb0.TypeGrpMsrItm
        Dim wWGDAT() As WavGrpDat
        Dim wWGDATRef(,) As WavGrpDat

        Dim m_qData_zoom_ary(0 To 76, 0 To 256) As Double
        Dim GLB_user_use(0 To 76, 0 To 256) As Boolean
        Dim index As Integer
        Dim index2 As Integer

        Dim FileExt As String
        Dim Sample_jogai As Boolean
        Dim wGLB_MatchFrameType As Boolean

        ' Snapshots of the live, reference and measurement-item state, restored if DiffReadSmpl
        ' reports a difference after loading.
        WGC_Msr = WGD.GLB_WaveMC
        wGLB_WaveMCRef = WGD.GLB_WaveMCRef.Clone
        mGLB_GrpMsrItm = GLB_GrpMsrItm.Clone
        wWGDAT = WGD.WGDAT.Clone
        wWGDATRef = WGD.WGDATRef.Clone

        '配列のコピー
        For index = 0 To 76
            ' Copies both 77 by 257 user arrays for the same possible restore.
            For index2 = 0 To 256
                m_qData_zoom_ary(index, index2) = GLB_user_data(index, index2)
                GLB_user_use(index, index2) = Glb0.GLB_user_use(index, index2)
            Next
        Next


        ' Each of the words "cond", "result", "param" and "reference" missing from Item sets the
        ' matching skip flag for the loader. For example, an Item containing only "cond" and
        ' "result" skips parameters and reference data.
        If InStr(Item, "cond") = 0 Then
            DefFil.GLB_DEFFIL_SkipWavCnd = True
        End If

        If InStr(Item, "result") = 0 Then
            DefFil.GLB_DEFFIL_SkipWavDat = True
        End If

        If InStr(Item, "param") = 0 Then
            DefFil.GLB_DEFFIL_SkipPrm = True
        End If

        If InStr(Item, "reference") = 0 Then
            DefFil.GLB_DEFFIL_SkipWavRefDat = True
        End If

        ' bSktch is set only when both conditions and results are loaded; it later triggers
        ' reapplying the horizontal zoom and position.
        If Not DefFil.GLB_DEFFIL_SkipWavCnd And Not DefFil.GLB_DEFFIL_SkipWavDat Then
            bSktch = True
        End If

        ' The current match-frame state is kept so it can be restored if the load fails or is
        ' cancelled.
        wGLB_MatchFrameType = GLB_MatchFrameType.WFG
        ChkMatchFrameType(Glb0.GLB_KiSyuMei2, Glb0.MatchFrameCtrl.WaveFormGraphics)

        DiffReadSmpl.Initialize()

        Sample_jogai = False

        ' "toref" loads the file into the first reference set whose SokuteiNum is 0. If none is
        ' empty, GLB_WaveMCRef_LastUseIndex keeps its previous value. Afterwards, each valid live
        ' slot's RangeIdx is copied to the same slot of that reference set.
        If InStr(Item, "toref") Then
            FileExt = Microsoft.VisualBasic.Right(filePath, 5)
            If FileExt = ".wgc5" OrElse FileExt = ".wgd5" OrElse FileExt = ".wgp5" OrElse
               FileExt = ".wgc6" OrElse FileExt = ".wgd6" OrElse FileExt = ".wgp6" Then
                For wghIdx As Short = LBound(WGD.GLB_WaveMCRef) To UBound(WGD.GLB_WaveMCRef)
                    If WGD.GLB_WaveMCRef(wghIdx).SokuteiNum = 0 Then
                        WGD.GLB_WaveMCRef_LastUseIndex = wghIdx
                        Exit For
                    End If
                Next


                DefFil.GLB_DEFFIL_WavRefLoading = True
                ret = DefFil.FIL_LoadWaveData(filePath)
                For selIdx As Short = LBound(WGD.WGDAT) To UBound(WGD.WGDAT)
                    If WGD.WGDAT(selIdx).DataValid Then
                        WGD.WGDATRef(WGD.GLB_WaveMCRef_LastUseIndex, selIdx).RangeIdx = WGD.WGDAT(selIdx).RangeIdx
                    End If
                Next
            Else
                MsgBox(rm.GetString("FrmFFT_FrmFFT_ReadData_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadWaveGraphicFile").ToString)
            End If
        Else
            '--------------------------------------------
            '   データクリア: 旧変換DLLによるへたりを修正
            '--------------------------------------------
            FileExt = Microsoft.VisualBasic.Right(filePath, 5)
            ' Before a normal load, the live data and all ten reference sets (19 slots each) are
            ' cleared and marked invalid.
            If FileExt = ".wgc5" Or FileExt = ".wgd5" Or FileExt = ".wgp5" Or
                                   FileExt = ".wgc6" Or FileExt = ".wgd6" Or FileExt = ".wgp6" Then

                GLB_WaveMC.Initialize()
                For i As Short = 0 To 18
                    WGDAT(i).Initialize()
                    WGDAT(i).DataValid = False
                Next

                For j As Short = 0 To 9
                    GLB_WaveMCRef(j).Initialize()
                    For i As Short = 0 To 18
                        WGDATRef(j, i).Initialize()
                        WGDATRef(j, i).DataValid = False
                    Next
                Next
            End If

            '*****************************************************************
            '■"FIL_LoadWaveData"にてWGDAT（ヘッダ・データ部）更新読込み
            '   （FIL_LoadWaveCond:ヘッダ部のみRead）
            '*****************************************************************
            Select Case Microsoft.VisualBasic.Right(filePath, 5)
                ' The loader is chosen by extension: FIL_LoadWaveCond reads conditions only,
                ' FIL_LoadWaveData reads data, and FIL_LoadWaveDataPara reads data with parameters
                ' and may set Sample_jogai.
                Case ".wgc5", ".wgc6"
                    ret = DefFil.FIL_LoadWaveCond(filePath)
                Case ".wgd5", ".wgd6"
                    ret = DefFil.FIL_LoadWaveData(filePath)
                Case ".wgp5", ".wgp6"
                    ret = DefFil.FIL_LoadWaveDataPara(filePath, Sample_jogai)
                Case Else
                    MsgBox(rm.GetString("FrmFFT_FrmFFT_ReadData_different").ToString, MsgBoxStyle.OkOnly, rm.GetString("ReadWaveGraphicFile").ToString)
            End Select
        End If

        ' Skip and reference-loading flags are reset on every path so the next load starts clean.
        DefFil.GLB_DEFFIL_SkipWavCnd = False
        DefFil.GLB_DEFFIL_SkipWavDat = False
        DefFil.GLB_DEFFIL_SkipWavRefDat = False
        DefFil.GLB_DEFFIL_SkipPrm = False
        DefFil.GLB_DEFFIL_WavRefLoading = False

        If ret Then
            ' On a sampling difference, every snapshot is written back, the error is shown, and
            ' ret is forced to False so the result is not applied.
            If DiffReadSmpl.CheckDiff Then
                DiffReadSmpl.Initialize()

                WGD.GLB_WaveMC = WGC_Msr
                WGD.GLB_WaveMCRef = wGLB_WaveMCRef
                GLB_GrpMsrItm = mGLB_GrpMsrItm
                WGD.WGDAT = wWGDAT
                WGD.WGDATRef = wWGDATRef

                For index = 0 To 76
                    For index2 = 0 To 256
                        Glb0.GLB_user_use(index, index2) = GLB_user_use(index, index2)
                        GLB_user_data(index, index2) = m_qData_zoom_ary(index, index2)
                    Next
                Next
                MsgBox(rm.GetString("FrmFFT_FrmFFT_ReadData_FailRead") + ControlChars.NewLine + rm.GetString("FrmFFT_FrmFFT_ReadData_FailSampling"), MsgBoxStyle.OkOnly, rm.GetString("ReadWaveGraphicFile"))

                ret = False
            End If
        End If

        ' On success, BanNouHanEi applies the loaded items; otherwise the saved match-frame state
        ' is restored.
        If ret AndAlso InStr(Item, "cancel") = 0 Then
            BanNouHanEi(Item, filePath, Sample_jogai)

            If bSktch Then
                For hsIdx As Short = 0 To 1
                    ' The handlers are detached while the two HScr values are set, so HScr_Change
                    ' runs only once, by the explicit call, and is then reattached.
                    RemoveHandler HScr(hsIdx).Scroll, AddressOf HScr_Scroll
                    RemoveHandler HScr(hsIdx).ValueChanged, AddressOf HScr_Change
                Next
                HScr(1).Value = GetHscr1Value(GLB_GraphMagnificationX)
                HScr(0).Value = GLB_GraphPositionX
                HScr_Change(HScr(1), Nothing)
                For hsIdx As Short = 0 To 1
                    AddHandler HScr(hsIdx).Scroll, AddressOf HScr_Scroll
                    AddHandler HScr(hsIdx).ValueChanged, AddressOf HScr_Change
                Next
            End If
        Else
            SetMatchFrameType(Glb0.MatchFrameCtrl.WaveFormGraphics, wGLB_MatchFrameType)
        End If

        ' Releases the busy state and re-enables drag and drop taken in FrmGraph_DragDrop.
        Dim WorkingFlagF As Boolean = False
        Dim WorkingFlagT As Boolean = False
        working(WorkingFlagT, WorkingFlagF)
        fDragAndDropDisabled = False

    End Sub

    Private Function ChkInvCngVerFlg() As Boolean
        ' Returns True only when PTM is nonzero and GLB_CngVerFlg differs from
        ' PVT_CngVerType.Convertf.
        If PTM <> 0 AndAlso PVT_CngVerType.Convertf <> GLB_CngVerFlg Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function GetMsrItm(ByVal i As Integer, ByRef k As Integer) As TypeDefMsrItm

        ' Walks GLB_CngMsrItm with cursor k alongside item i. When the ShingouNo values match and
        ' k < GLB_CngMsrItmCount, the result is GLB_CngMsrItm(k), or GLB_DefMsrItm(i) if
        ' GLB_CngVerFlg is set, and k advances by one. Otherwise the result is GLB_DefMsrItm(i)
        ' and k is unchanged.
        If GLB_CngMsrItmCount > k AndAlso GLB_GrpMsrItm(i).ShingouNo = GLB_CngMsrItm(k).ShingouNo Then
            If GLB_CngVerFlg Then
                GetMsrItm = GLB_DefMsrItm(i)
            Else
                GetMsrItm = GLB_CngMsrItm(k)
            End If
            k += 1
        Else
            GetMsrItm = GLB_DefMsrItm(i)
        End If


    End Function

End Class
End Namespace
