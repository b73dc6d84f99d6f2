' Turns received waveform data into two frequency graphs, GGD above and PGD below, each with an
' optional reference trace, and draws them into the form's off-screen bitmaps. ExecFFT fills each
' graph's XBuf and YBuf from a RcvDat record. Most redraw requests only enable TimRefreshGraph,
' and its tick runs DoRefreshGraph. DoRefreshGraph sets titles and cursor flags, then calls
' DrawGraph, or RefreshGrid when no data is ready. GGD, PGD, Picture1Bitmap, Picture1Bitmap_bak
' and SomeDataIsReady are shared form fields, so DrawGraph must undo every layout offset it
' applies before it returns.
Option Strict Off
Option Explicit On

Namespace Project1
Partial Friend Class FrmFft
    Inherits System.Windows.Forms.Form

#Region "Public Methods"

#Region "DrawGraph"

    ''' <summary>
    ''' Scales both graphs to PicGrp and plots them with their reference traces. A Bitmap target is
    ''' first copied into pic_bak, then cursors and marks are drawn on top, so pic_bak holds the
    ''' plot without those overlays.
    ''' </summary>
    Private Sub DrawGraph(ByRef pic As Object, ByRef pic_bak As Bitmap)

        Dim j As Short, HSi As Integer
        Dim MaxF As Double
        Dim Size As Single

        Dim TITLE_OFS As Integer = 300
        Dim Mode_OFS As Integer = 400

        ' With no main or reference data nothing is scaled or drawn.
        If SomeDataIsReady = False Then Exit Sub

        With PicGrp
            Grp.GRP_Scale(pic, GGD, .Width, .Height)
        End With

        With PicGrp
            Grp.GRP_Scale(pic, PGD, .Width, .Height)
        End With

        'Title Offset
        If TypeName(pic) <> "Bitmap" Then
            ' For any target that is not a Bitmap, GGD moves down 300 and PGD 400 to make room for
            ' the header text. GGD and PGD are shared fields, so the shifts are subtracted again
            ' before the method ends.
            GGD.Top += TITLE_OFS
            GGD.Height += TITLE_OFS

            PGD.Top += Mode_OFS
            PGD.Height += Mode_OFS
            DrawHeaderText(pic, Size)
            DrawTrigFFTText(pic, Size)
            DrawCommentFFT(pic, Size)
        Else
            ' Zeroing the offsets makes the later subtractions do nothing for Bitmap targets.
            TITLE_OFS = 0 : Mode_OFS = 0
        End If

        Grp.GRP_CopyPara(RefGGD, GGD)
        Grp.GRP_CopyPara(RefPGD, PGD)

        GGD.Enabled = True : PGD.Enabled = True
        ' Reference traces are plotted only while the reference menu item is checked, and RefPGD
        ' always follows RefGGD.
        RefGGD.Enabled = (MnuDspRef.Checked = True) : RefPGD.Enabled = RefGGD.Enabled

        Grp.GRP_Plot(pic, GGD, RefGGD)
        Grp.GRP_Plot(pic, PGD, RefPGD)

        ' The snapshot is taken after plotting but before the cursor and mark overlays.
        If TypeName(pic) = "Bitmap" Then
            Dim gx As Graphics
            gx = Graphics.FromImage(pic_bak)
            gx.DrawImage(pic, 0, 0, pic.Width, pic.Height)

            gx.Dispose()
        End If

        Grp.DrawCursor(pic, GGD)
        Grp.DrawCursorValue(pic, GGD)
        Grp.DrawMark(pic, GGD)

        Grp.DrawCursor(pic, PGD)
        Grp.DrawCursorValue(pic, PGD)
        Grp.DrawMark(pic, PGD)

        'Limmit ScrollBars
        MaxF = 10 ^ (GGD.XBuf(CInt(GLB_Points / 2))) - 1
        ' XBuf holds exponents of ten, so MaxF is the frequency at the middle point minus one. For
        ' example, if XBuf(GLB_Points/2) is 3, MaxF is 999, and Owari becomes the first index from
        ' Hajime whose frequency is above 999. If no index qualifies, Owari keeps its old value.
        For j = GGD.Hajime To UBound(GGD.XBuf)
            If MaxF < (10 ^ (GGD.XBuf(j))) Then GGD.Owari = j : Exit For
        Next j
        GGD.Top -= TITLE_OFS
        GGD.Height -= TITLE_OFS

        PGD.Top -= Mode_OFS
        PGD.Height -= Mode_OFS

        ' In WinForms a scrollbar only reaches Maximum - LargeChange + 1, so LargeChange - 1 is
        ' added back. For example, Owari = 512 gives 1000 × log10(512) ≈ 2709 as the highest
        ' reachable cursor value.
        HSi = 1000 * (Math.Log(GGD.Owari) / Math.Log(10)) + HScrCsr.LargeChange - 1
        HScrCsr.Maximum = HSi

    End Sub
#End Region

    ''' <summary>
    ''' Scales both graphs to PicGrp and draws only their grids, with no data.
    ''' </summary>
    Private Sub DrawGrid(ByRef pic As System.Drawing.Image)
        'Draw Grid And Memory
        With PicGrp
            Grp.GRP_Scale(pic, GGD, .Width, .Height)
        End With
        With PicGrp
            Grp.GRP_Scale(pic, PGD, .Width, .Height)
        End With
        Grp.GRP_Grid(pic, GGD)
        Grp.GRP_Grid(pic, PGD)
    End Sub

    ''' <summary>
    ''' Scans GGD.YBuf for the first point below -3 and returns 10 raised to that point's XBuf
    ''' value. i is ByRef, so the caller also receives the index. For example, for YBuf = 0, -1,
    ''' -2.5, -3.2 the result is i = 3. If no point is below -3, the loop leaves i at GLB_Points.
    ''' </summary>
    Private Function GetCovFrq(ByRef i As Short) As Double
        For i = 0 To GLB_Points - 1
            If GGD.YBuf(i) < (-3) Then Exit For
        Next i
        GetCovFrq = 10 ^ GGD.XBuf(i)
    End Function


    ''' <summary>
    ''' Used when there is no data: it sets the same labels and titles as DoRefreshGraph but draws
    ''' only the grids.
    ''' </summary>
    Private Sub RefreshGrid()

        'Erase Picture1Bitmap
        Dim gx As Graphics
        gx = Graphics.FromImage(Picture1Bitmap)
        gx.Clear(Color.White)
        gx.Dispose()

        LblSmp.Visible = ConditionIsReady
        LblAmp.Visible = ConditionIsReady
        LblOff.Visible = ConditionIsReady
        _Lbl1_0.Visible = RD.FceEnabled

        If LblAmp.Visible = True Then
            LblFce.Visible = RD.FceEnabled
        Else
            LblFce.Visible = False
        End If

        ' Both tops subtract the vertical scroll value, so scrolling moves the two graphs together
        ' with PGD 2600 units below GGD.
        GGD.Top = 500 - VScrool.Value
        PGD.Top = 3100 - VScrool.Value
        VScrUpd()
        HScrUpd()

        GGD.CurOn = ChkCsr.CheckState
        PGD.CurOn = ChkCsr.CheckState
        GGD.MarkOn = ChkCov.CheckState
        ' Only GGD shows the mark, although PGD still receives MarkPos.
        PGD.MarkOn = False

        ' Mode 0 puts Amp in the title, and every other mode puts Trq there.
        If RD.Mode = 0 Then
            'Ch1

            GGD.Title = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Amplitude").ToString & CStr(RD.Amp) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset").ToString & CStr(RD.Off) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate").ToString & CStr(RD.Smp)
        Else
            'Ch3,4,5,6,7,8,9,10
            GGD.Title = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Amplitude").ToString & CStr(RD.Trq) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset_1").ToString & CStr(RD.Off) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate_1").ToString & CStr(RD.Smp)
        End If
        ' The full-close suffix is added only when FceEnabled is set: Fce = 1 means ON and any
        ' other value means OFF.
        If RD.FceEnabled = True Then
            If RD.Fce = 1 Then
                GGD.Title = GGD.Title & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseON").ToString
            Else
                GGD.Title = GGD.Title & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseOFF").ToString
            End If
        End If

        PGD.Title = ""

        Dim i As Short
        If ChkCov.CheckState <> 0 Then
            'Search Nearest Coverage
            Dim Covfrq As Double

            Covfrq = GetCovFrq(i)

            ' The unit text becomes part of the custom numeric format after the "0" placeholder,
            ' so the frequency is rounded to a whole number and followed by the unit.
            LblCovFrq.Text = Covfrq.ToString("0" + rm.GetString("FrmFFT_FrmFFT_LblCovFrq_Unit").ToString)

            GGD.XTitle = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Frequency").ToString
            GGD.MarkPos = i
            PGD.MarkPos = i
        Else
            GGD.XTitle = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Frequency").ToString
        End If

        DrawGrid(Picture1Bitmap)

        PicGrp.Invalidate()

    End Sub

    ''' <summary>
    ''' Runs the full redraw. Picture1Bitmap is cleared first so no earlier plot remains under the
    ''' new one.
    ''' </summary>
    Private Sub DoRefreshGraph()

        'Erase Picture1Bitmap
        Dim gx As Graphics
        gx = Graphics.FromImage(Picture1Bitmap)
        gx.Clear(Color.White)
        gx.Dispose()

        LblSmp.Visible = ConditionIsReady
        LblAmp.Visible = ConditionIsReady
        LblOff.Visible = ConditionIsReady
        _Lbl1_0.Visible = RD.FceEnabled

        If LblAmp.Visible = True Then
            LblFce.Visible = RD.FceEnabled
        Else
            LblFce.Visible = False
        End If

        ' RefreshGrid repeats the clearing and label updates, then draws only the grids.
        If SomeDataIsReady = False Then RefreshGrid() : Exit Sub

        GGD.Top = 500 - VScrool.Value
        PGD.Top = 3100 - VScrool.Value
        VScrUpd()
        HScrUpd()

        GGD.CurOn = ChkCsr.CheckState
        PGD.CurOn = ChkCsr.CheckState
        GGD.MarkOn = ChkCov.CheckState
        PGD.MarkOn = False

        If RD.Mode = 0 Then
            'Ch1
            GGD.Title = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Amplitude").ToString & CStr(RD.Amp) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset").ToString & CStr(RD.Off) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate").ToString & CStr(RD.Smp)
            ' strMode takes the text of the radio button for the current mode, and any mode above
            ' 2 maps to RadioMode3.
            strMode = RadioMode0.Text
        Else
            'Ch3,4,5,6,7,8,9,10
            GGD.Title = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Amplitude").ToString & CStr(RD.Trq) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Offset_1").ToString & CStr(RD.Off) & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_SampleRate_1").ToString & CStr(RD.Smp)
            If RD.Mode = 1 Then
                strMode = RadioMode1.Text
            ElseIf RD.Mode = 2 Then
                strMode = RadioMode2.Text
            Else
                strMode = RadioMode3.Text
            End If
        End If

        If RD.FceEnabled = True Then
            If RD.Fce = 1 Then
                GGD.Title = GGD.Title & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseON").ToString
            Else
                GGD.Title = GGD.Title & rm.GetString("FrmFFT_FrmFFT_RefreshGrid_FullCloseOFF").ToString
            End If
        End If

        PGD.Title = ""

        Dim i As Short
        If ChkCov.CheckState <> 0 Then
            'Search Nearest Coverage
            Dim Covfrq As Double

            Covfrq = GetCovFrq(i)

            LblCovFrq.Text = Covfrq.ToString("0" + rm.GetString("FrmFFT_FrmFFT_LblCovFrq_Unit").ToString)

            GGD.XTitle = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Frequency").ToString
            GGD.MarkPos = i
            PGD.MarkPos = i
        Else
            GGD.XTitle = rm.GetString("FrmFFT_FrmFFT_RefreshGrid_Frequency").ToString
            ' Unlike RefreshGrid, this path clears the frequency label when the mark is off.
            LblCovFrq.Text = ""
        End If

        DrawGraph(Picture1Bitmap, Picture1Bitmap_bak)

        ' The bitmap is only drawn here, and Invalidate makes PicGrp repaint it.
        PicGrp.Invalidate()

    End Sub

    ''' <summary>
    ''' Disabling the timer first makes it one-shot, so several RefreshGraph calls within one
    ''' interval produce a single redraw.
    ''' </summary>
    Private Sub TimRefreshGraph_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimRefreshGraph.Tick
        TimRefreshGraph.Enabled = False
        DoRefreshGraph()
    End Sub

    Private Sub TimGain_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimGain.Tick
        ' The flag is cleared before redrawing, so each auto-gain request is redrawn once.
        If GLB_FftDrawReq_ForAutoGain = True Then
            GLB_FftDrawReq_ForAutoGain = False ' 次回以降のタイマーによる処理を抑止
            DoRefreshGraph()
        End If
    End Sub

    ''' <summary>
    ''' Only arms the timer, so the redraw happens on a later tick and not during this call.
    ''' </summary>
    Private Sub RefreshGraph()
        TimRefreshGraph.Enabled = True
    End Sub

    Private Sub DspCov()
        RefreshGraph()
    End Sub

    Private Sub FrmFft_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        ' Layout runs only while FrmFftActive is set.
        If FrmFftActive = True Then FrmFft_ResizeSub()
    End Sub

    ''' <summary>
    ''' Lays out controls against the client area, using at least 400 × 266. It then replaces all
    ''' three bitmaps at PicGrp's new size and queues a redraw into them.
    ''' </summary>
    Private Sub FrmFft_ResizeSub()
        Dim WiLim As Double, HiLim As Double

        HiLim = ClientRectangle.Height
        WiLim = ClientRectangle.Width

        'Limmit Window Size
        If 400 > WiLim Then
            WiLim = 400
        End If
        If 266 > HiLim Then
            HiLim = 266
        End If

        'On Control Resize
        'Right Side
        FramGrpOpt.Left = CInt(WiLim - FramGrpOpt.Width - 3)
        ' For example, a 1000-wide client and a 200-wide FramGrpOpt put all four right-side frames
        ' at Left 797.
        FramCsr.Left = FramGrpOpt.Left
        FramCut.Left = FramGrpOpt.Left
        FramMode.Left = FramGrpOpt.Left
        'Bottom
        HScr(0).Top = CInt(HiLim - HScr(0).Height - 3)
        HScr(1).Top = CInt(HiLim - HScr(0).Height - 3)
        LblIChi.Top = HScr(0).Top + 7
        LblBaiRitu.Top = HScr(0).Top + 7
        VScr(0).Left = 0
        VScr(1).Left = VScr(0).Width
        VScr(2).Left = 0
        VScr(3).Left = VScr(2).Width

        'Graph
        PicGrp.Width = CInt(WiLim - PicGrp.Left - FramGrpOpt.Width - 7)
        PicGrp.Height = HScr(0).Top - PicGrp.Top
        VScrool.Left = CInt(PicGrp.ClientRectangle.Width - VScrool.Width)
        VScrool.Height = CInt(PicGrp.ClientRectangle.Height)

        ' Each horizontal scrollbar takes half the graph width minus its label width and 7.
        HScr(0).Width = CInt(PicGrp.Width / 2 - LblIChi.Width - 7)
        HScr(1).Width = CInt(PicGrp.Width / 2 - LblBaiRitu.Width - 7)
        LblBaiRitu.Left = CInt(PicGrp.Left + PicGrp.Width / 2)
        HScr(1).Left = LblBaiRitu.Left + LblBaiRitu.Width

        VScr(0).Top = PicGrp.Top
        VScr(1).Top = PicGrp.Top
        VScr(0).Height = CInt(PicGrp.Height / 2)
        VScr(1).Height = CInt(PicGrp.Height / 2)
        ' VScr(2) and VScr(3) cover the lower half of the graph, and VScr(0) and VScr(1) cover the
        ' upper half.
        VScr(2).Top = PicGrp.Top + PicGrp.Height / 2
        VScr(3).Top = PicGrp.Top + PicGrp.Height / 2
        VScr(2).Height = CInt(PicGrp.Height / 2)
        VScr(3).Height = CInt(PicGrp.Height / 2)

        ' Each old bitmap is disposed before it is replaced, because the refs are overwritten.
        Picture1Bitmap.Dispose()
        Picture1Bitmap = New System.Drawing.Bitmap(PicGrp.Width, PicGrp.Height)

        Picture1Bitmap_bak.Dispose()
        Picture1Bitmap_bak = New System.Drawing.Bitmap(PicGrp.Width, PicGrp.Height)

        Picture1Bitmap_boxback.Dispose()
        Picture1Bitmap_boxback = New System.Drawing.Bitmap(PicGrp.Width, PicGrp.Height)

        ' The drawing scale follows the new graph size relative to BASESCALE_X and BASESCALE_Y.
        Grp.GrpScale_x = PicGrp.Width / BASESCALE_X
        Grp.GrpScale_y = PicGrp.Height / BASESCALE_Y

        RefreshGraph()

    End Sub

    Private Sub ChkCov_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkCov.CheckStateChanged
        ' CBool makes both Checked and Indeterminate count as on.
        MnuCov.Checked = CBool(ChkCov.CheckState)

        LblCovFrq.Enabled = CBool(ChkCov.CheckState)

        DspCov()
    End Sub

    ''' <summary>
    ''' Ready may be a CheckState or a Boolean. CBool maps Unchecked or False to disabled, and any
    ''' nonzero state to enabled.
    ''' </summary>
    Private Sub CursorReady(ByRef Ready As Object)
        HScrCsr.Enabled = CBool(Ready)
        LblGin.Enabled = CBool(Ready)
        LblPas.Enabled = CBool(Ready)
        LblFrq.Enabled = CBool(Ready)
        LblLblGin.Enabled = CBool(Ready)
        LblLblPas.Enabled = CBool(Ready)
        LblLblFrq.Enabled = CBool(Ready)
        LblLblCurPos.Enabled = CBool(Ready)
        FrmSearch.Enabled = CBool(Ready)
        ChkPeak.Enabled = CBool(Ready)
        OptAll.Enabled = CBool(Ready)
        OptLoc.Enabled = CBool(Ready)
        CmdPeak.Enabled = CBool(Ready)
    End Sub

    Private Sub ChkCsr_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ChkCsr.CheckStateChanged
        CursorReady(ChkCsr.CheckState)
        If ChkCsr.CheckState = System.Windows.Forms.CheckState.Checked Then
            ' Running the scroll handler with the current value fills the cursor readout labels
            ' again.
            HScrCsr_Scroll_Renamed(HScrCsr.Value)
        Else
            LblGin.Text = ""
            LblPas.Text = "" : LblFrq.Text = ""
        End If
        RefreshGraph()

    End Sub

    ''' <summary>
    ''' Copies the data-ready state of the main and reference records into the graphs and enables or
    ''' disables the controls that depend on it.
    ''' </summary>
    Public Sub ReflectDataReady()
        GGD.DataReady = RD.DataReady
        PGD.DataReady = RD.DataReady

        'Control Activity
        FramCsr.Enabled = RD.DataReady
        ChkCsr.Enabled = RD.DataReady
        If RD.DataReady = True Then
            CursorReady(ChkCsr.CheckState)
        Else
            CursorReady(False)
        End If
        ChkCov.Enabled = RD.DataReady
        FramCut.Enabled = RD.DataReady
        MnuCov.Enabled = RD.DataReady
        Save.Enabled = RD.DataReady
        MnuHoZon.Enabled = RD.DataReady
        Print.Enabled = RD.DataReady
        MnuInSatu.Enabled = RD.DataReady
        ' The count test comes first with AndAlso, so index 6 of GLB_FftTuningInformation is read
        ' only when at least seven entries exist.
        If RD.Mode = 0 OrElse GLB_Port = 0 OrElse (7 <= GLB_FftTuningInformationCount AndAlso GLB_FftTuningInformation(6).Value = "0") Then
            Kaiseki.Enabled = False
            MnuKaiseki.Enabled = False
        Else
            Kaiseki.Enabled = RD.DataReady And GainFlg
            MnuKaiseki.Enabled = RD.DataReady And GainFlg
        End If

        ' Ref Plot
        RefGGD.DataReady = RefRD.DataReady
        RefPGD.DataReady = RefRD.DataReady

        ' Either main or reference data is enough to draw.
        SomeDataIsReady = (RD.DataReady Or RefRD.DataReady)

        ' This method only ever sets ConditionIsReady to True and never clears it.
        If SomeDataIsReady = True Then ConditionIsReady = SomeDataIsReady

        HScr(0).Enabled = SomeDataIsReady
        HScr(1).Enabled = SomeDataIsReady
        VScr(0).Enabled = SomeDataIsReady
        VScr(1).Enabled = SomeDataIsReady
        VScr(2).Enabled = SomeDataIsReady
        VScr(3).Enabled = SomeDataIsReady

    End Sub


    Private Sub LogData()

        Dim i As Short
        FrmLog.log(rm.GetString("FrmFFT_FrmFFT_LogData_WaveData").ToString(), 1)
        ' Writes 1025 entries (0 to 1024) of each buffer whatever GLB_Points is.
        For i = 0 To 1024
            FrmLog.log("IN:" & CStr(RD.IBuf(i)) & "  " & "OUT:" & CStr(RD.OBuf(i)), 1)
        Next i

        FrmLog.log(rm.GetString("FrmFFT_FrmFFT_LogData_InputFFT").ToString(), 1)

        For i = 0 To 1024
            FrmLog.log("R:" & CStr(fd_IN.IXBuf(i)) & "  " & "I:" & CStr(fd_IN.IYBuf(i)), 1)
        Next i

        FrmLog.log(rm.GetString("FrmFFT_FrmFFT_LogData_OutputFFT").ToString(), 1)
        For i = 0 To 1024
            FrmLog.log("R:" & CStr(fd_OUT.OXBuf(i)) & "  " & "I:" & CStr(fd_OUT.OYBuf(i)), 1)
        Next i

    End Sub

    Private Sub ExecFFT(ByRef RD As RcvDat, ByRef fd_IN As FFTInDat, ByRef fd_OUT As FFTOutDat, ByRef GGD As Grp.GrpDat, ByRef PGD As Grp.GrpDat, ByRef GetParaFlg As Boolean)

        Dim Winmode As Short

        If RD.Mode = 0 Then
            Void = FFT_BunRi(RD.IBuf, RD.OBuf, RD.RBuf, RD.Amp, RD.Off, GLB_Points)
        Else
            Dim pa(1) As Para
            ' RD.TrqがINRは２倍で取得されているのでここで実トルク[％]に変換する
            If GLB_Port <> 0 And GetParaFlg Then
                ' Amp = INR/2 * 2 [A] * 0.657972836 * Kt * Vdc
                ' RD.Trq = Torque[%]
                ' RD.Trq = 10000000 * Amp /( 0.657973626 * Kt * Vdc )
                pa(0).assortment = 0
                pa(0).no = 4
                pa(1).assortment = 1
                pa(1).no = 1

                ' With a port open and GetParaFlg set, user parameters (0,4) and (1,1) are read
                ' from the device first, so GLB_user_data is current before the values below are
                ' read.
                MSDA_RecvUserPara(pa, True) '12 モータ電流値[A]

                PMT_SetUserUse(pa, True)

            End If
            ' INR and Vdc are clamped to the min and max of their parameter menu entries.
            Dim INR As Double = GLB_user_data(1, 1)
            'Range Check
            If GLB_ParaMenu(1, 1).min_data > INR Then INR = GLB_ParaMenu(1, 1).min_data
            If GLB_ParaMenu(1, 1).max_data < INR Then INR = GLB_ParaMenu(1, 1).max_data

            Dim Vdc As Double = GLB_user_data(0, 4)
            If GLB_ParaMenu(0, 4).min_data > Vdc Then Vdc = GLB_ParaMenu(0, 4).min_data
            If GLB_ParaMenu(0, 4).max_data < Vdc Then Vdc = GLB_ParaMenu(0, 4).max_data

            Dim Kt As Double = GLB_user_data(16, 12)

            ' A non-positive Kt falls back to 20, which keeps the division below from using zero
            ' or a negative Kt.
            If Kt <= 0 Then Kt = 20

            Dim real_amp As Double
            ' For example, INR = 100, Vdc = 200 and Kt = 20 give 10000000 / (0.657973626 × 100 ×
            ' 300 × 20) ≈ 25.33.
            real_amp = 10000000 / (0.657973626 * INR * (100 + Vdc) * Kt) ' ['] = [0.1%] / [%]

            ' In torque modes both Trq and Off are scaled by real_amp, while mode 0 passes Amp and
            ' Off unscaled.
            Void = FFT_BunRi(RD.IBuf, RD.OBuf, RD.RBuf, RD.Trq * real_amp, RD.Off * real_amp, GLB_Points)

        End If

        Void = FFT_EnZan(fd_IN.IXBuf, fd_IN.IYBuf, RD.IBuf, GLB_Points)
        Void = FFT_EnZan(fd_OUT.OXBuf, fd_OUT.OYBuf, RD.OBuf, GLB_Points)

        AdjWindow()
        Winmode = CShort(CmbWindow.Value)

        Void = FFT_ShinPuku(GGD.YBuf, fd_IN.IXBuf, fd_IN.IYBuf, fd_OUT.OXBuf, fd_OUT.OYBuf, Winmode, GLB_Points)
        Void = FFT_ISou(PGD.YBuf, fd_IN.IXBuf, fd_IN.IYBuf, fd_OUT.OXBuf, fd_OUT.OYBuf, Winmode, GLB_Points)
        ' Smp acts as a count of skipped servo periods. For example, TSrv = 0.0001 and Smp = 1
        ' give TSmp = 0.0002, and with 1024 points the frequency step is 1/0.2048 ≈ 4.88.
        RD.TSmp = RD.TSrv * (RD.Smp + 1)
        Void = FFT_SyuHaSu(GGD.XBuf, 1 / (RD.TSmp * GLB_Points), 1, GLB_Points)
        Void = FFT_SyuHaSu(PGD.XBuf, 1 / (RD.TSmp * GLB_Points), 1, GLB_Points)
    End Sub

    ''' <summary>
    ''' Clears the main FFT buffers before ExecFFT and does nothing until RD has data.
    ''' </summary>
    Private Sub DoFFT(ByVal GetParaFlg As Boolean)

        If RD.DataReady = False Then Exit Sub
        fd_IN.Initialize()
        fd_OUT.Initialize()

        ExecFFT(RD, fd_IN, fd_OUT, GGD, PGD, GetParaFlg)

    End Sub

    ''' <summary>
    ''' The reference counterpart of DoFFT, writing into RefGGD and RefPGD.
    ''' </summary>
    Private Sub DoRefFFT(ByVal GetParaFlg As Boolean)

        If RefRD.DataReady = False Then Exit Sub
        Reffd_IN.Initialize()
        Reffd_OUT.Initialize()

        ExecFFT(RefRD, Reffd_IN, Reffd_OUT, RefGGD, RefPGD, GetParaFlg)
    End Sub

#End Region

End Class
End Namespace
