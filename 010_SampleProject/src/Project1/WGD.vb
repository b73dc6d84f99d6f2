' Holds the shared state and drawing routines for waveform graphs: channel and menu index
' constants, global arrays of measured and reference waveform descriptors, print flags, and
' private routines that draw a frame, a grid, an analog trace and digital traces. Each drawing
' routine gets its Graphics the same way. A Bitmap gets a new Graphics from FromImage, which the
' routine disposes; any other device lends its Graphics property, which is left open. Every
' coordinate passes through grpX and grpY, so the module-wide WGD_GrpScale_x and WGD_GrpScale_y
' stretch everything drawn. WGD_Init must fill a WavGrpDat before the plot routines use it,
' because they rely on its layout values.
Imports System.Drawing.Drawing2D

Namespace Project1
Partial Module WGD

    Private Const WGD_HEIGHT As Short = 615
    Private Const WGD_WIDTH As Short = 1144
    Private Const WGD_MAX_Y As Short = 1150

    ''' <summary>
    ''' Menu indices 0 to 6; the two channel groups below reuse the first four values, so a channel
    ''' from either file format lands on the same index as its menu entry.
    ''' </summary>
    Public Const MnuIdxSpd As Short = 0
    Public Const MnuIdxTrq As Short = 1
    Public Const MnuIdxErr As Short = 2
    Public Const MnuIdxCmd As Short = 3
    Public Const MnuIdxFce As Short = 4
    Public Const MnuIdxPoc As Short = 5
    Public Const MnuIdxRsv As Short = 6
    '旧形式グラフファイル(gh_open)のチャンネル
    Public Const TAUTUNE As Short = MnuIdxSpd
    Public Const CURRENT As Short = MnuIdxTrq
    Public Const D_ERROR As Short = MnuIdxErr
    Public Const SPEED As Short = MnuIdxCmd
    '計測条件ファイル(DefFil)のチャンネル
    Public Const WVMESACT As Short = MnuIdxSpd
    Public Const WVMESTOR As Short = MnuIdxTrq
    Public Const WVMESPUL As Short = MnuIdxErr
    Public Const WVMESINS As Short = MnuIdxCmd
    'ChkDsp の表示状態
    Public Enum DispStat
        Invalid_All = 0
        Valid_All = -1
    End Enum

    ''' <summary>
    ''' VB array declarations take an upper bound, so arrays sized with this value, such as WGDAT,
    ''' hold 19 entries, indices 0 to 18.
    ''' </summary>
    Public Const MesCond_Cnt As Short = 18

    ''' <summary>
    ''' Upper bound 10 gives indices 0 to 10; CurSokuteiPrint's first dimension uses the same bound,
    ''' pairing each item's header flag with its per-measurement flags.
    ''' </summary>
    Public CurHeaderPrint(10) As Boolean ' 項目ごとヘッダー印刷の有無（最大１０項目までなし）
    Public CurSokuteiPrint(10, Glb0.GLB_GrpMsrItmCount - 1) As Boolean ' 項目ごとの測定有無（測定なしはプリントしない）
    Public TrgPrint As Boolean = False
    Public SubPrint As Boolean = False
    Public CurTimePrint As Boolean = False
    Public CommentPrint As Boolean = False
    Public TimeScr_Position As Integer = 0

    ''' <summary>
    ''' With the defaults a y of 300 is drawn at 750 while x is unchanged.
    ''' </summary>
    Public WGD_GrpScale_y As Double = 2.5   ' 付属プリント時のグラフスケール
    Public WGD_GrpScale_x As Double = 1.0   ' 付属プリント時のグラフスケール

    ' グラフの拡大率を計算する used in from WGD
    Public Function grpX(ByVal x As Single) As Single
        ' Scales a horizontal coordinate; StartLine 130 stays 130 at the default scale of 1.0.
        grpX = x * WGD_GrpScale_x
    End Function

    Public Function grpY(ByVal y As Single) As Single
        grpY = y * WGD_GrpScale_y
    End Function
    ''' <summary>
    ''' Arguments built with the / operator, such as the halved digital lane heights in
    ''' DrawDigitalWaku, are Double and resolve to this overload; the result is narrowed to Single
    ''' for drawing.
    ''' </summary>
    Public Function grpY(ByVal y As Double) As Single
        grpY = y * WGD_GrpScale_y
    End Function

    ''' <summary>
    ''' Measured data is indexed by item alone, while reference data takes a reference number 0 to 9
    ''' first; WGD_SetDataValid picks between the two arrays.
    ''' </summary>
    Public WGDAT(MesCond_Cnt) As WavGrpDat    '測定及び計算波形データ
    Public WGDATRef(9, MesCond_Cnt) As WavGrpDat ' リファレンス波形データ
    Private MinYY, MaxYY, Hensa, Jikkou As Double
    Private Page_Cnt As Integer

    '拡大波形データ
    Public WGD_MultX(6) As WavMultXDat

    Public GLB_WaveMC As MesCond    '原点・波形位置指定
    Public GLB_WaveMCRef_LastUseIndex As Short
    ''' <summary>
    ''' Ten entries, 0 to 9, the same range as the first index of WGDATRef.
    ''' </summary>
    Public GLB_WaveMCRef(9) As MesCond  '原点・波形位置指定 用 リファレンス専用

    Public GLB_WaveMC_ForCheckReference As MesCond  ' Referenceの比較用

    Public GLB_WfgCanSelect3By5 As Object  ' SelectTableが出たときにＯＫが押されたオブジェクト。5ch選択OK時にnot nothing

    Private GraphOffset, GraphOffX As Integer
    Public GLB_TrqDev As Short

    ''' <summary>
    ''' Values for the IsRef argument of WGD_SetDataValid; any value other than WGD_REF selects the
    ''' measured array.
    ''' </summary>
    Public Const WGD_OBS As Short = 0
    Public Const WGD_REF As Short = 1
    ''' <summary>
    ''' Half-width of Plot's moving average: 2 averages up to five samples, J-2 through J+2.
    ''' </summary>
    Public GLB_SmoothingCount As Short
    Public time_range As Short
    ' True=下へ伸ばす、false=上へ伸ばす
    Dim TopWright As Integer

    Public PV_PrintCursor As PrintCursor

    'WGD処理
    Sub WGD_SetDataValid(ByRef IsRef As Short, ByRef Item As Short, ByRef Valid As Boolean, Optional ByVal RefNo As Short = -1)
        If IsRef = WGD_REF Then
            WGDATRef(RefNo, Item).DataValid = Valid
        Else
            WGDAT(Item).DataValid = Valid
        End If
    End Sub

    ''' <summary>
    ''' Resets a descriptor to the default layout: the data area spans x 130 to 1154, 1024 units
    ''' with one per sample at MultX 1, and y runs from BotLine 50 to TopLine 550 around CentLine
    ''' 300.
    ''' </summary>
    Sub WGD_Init(ByRef WGD As WavGrpDat)
        WGD.Initialize()

        WGD.StartLine = 130
        WGD.EndLine = WGD.StartLine + 1024

        WGD.TopLine = 550
        WGD.BotLine = 50
        WGD.CentLine = 300

        WGD.ColScale = RGB(100, 100, 100)
        WGD.ColFlame = RGB(0, 0, 0)

        WGD.LineWidth = 15
        WGD.LineStyle = 0

        WGD.Active = 1

        WGD.DataValid = False

        WGD.MultX = 1
        ' Plot and PlotDigital start at sample OffX, so a value of 1 makes YData(1) the first
        ' point drawn.
        WGD.OffX = 1
        WGD.ScaleY = 1
        WGD.OffY = 0

        WGD.DispDev = 1.0

        WGD.Analog2DigitalHeight = 70

        WGD.DigitalOneHeight = 30
        WGD.DigitalOnHeight = 15
        WGD.DigitalLastHeight = 15

        WGD.DataValid = False

        WGD.YUnit = GLB15.rm.GetString("WGD_WGD_WGD_Init_AXISTitle").ToString
        ' The unit label sits 25 left of StartLine and 45 below BotLine, at x 105 and y 5; the
        ' scale text shares that x.
        WGD.YUnitPosX = WGD.StartLine - 25
        WGD.YUnitPosY = WGD.BotLine - 45
        WGD.ScalePosX = WGD.YUnitPosX

        WGD.ScaleDispSw = 1
    End Sub

    ''' <summary>
    ''' Plot and PlotDigital call this after sizing their own Pen from LineWidth / 12, so it sets
    ''' the device width separately from the Pen they draw with.
    ''' </summary>
    Private Sub DataLineStyle(ByRef PRD As PRDev, ByRef WGD As WavGrpDat)
        If WGD.LineStyle = 0 Then
            PRD_LineWidth(PRD, WGD.LineWidth)
        Else
            PRD.Dev.DrawWidth = 1
        End If
    End Sub

    ''' <summary>
    ''' Draws an analog trace as a polyline of up to 1023 segments from sample OffX onwards; each
    ''' sample is mapped by cal_point and clamped to within 250 units of CentLine. PrintOption is
    ''' not read.
    ''' </summary>
    Private Sub Plot(ByRef PRD As PRDev, ByRef WGD As WavGrpDat, ByRef PrintOption As String, ByRef Smoothing As Boolean)
        ' 前の点と後の点の平均化(iのとき[(i-1)+i+(i+1)]/3)する点数
        Dim smoothstep As Short = IIf(Smoothing, GLB_SmoothingCount, 0)

        Dim smoothcounter As Short = 0
        Dim y1, y2 As Single
        Dim i As Short
        Dim J As Short
        Dim X, Y, X0, Y0 As Single
        Dim MyPen As New Pen(uty.UTY_IntToColor(WGD.ColPlot))
        If Not WGD.Active Then Exit Sub

        Dim tempWidth As Single = MyPen.Width

        Dim PRDObj As Graphics
        ' A Bitmap gets its own Graphics, disposed at the end; other devices lend theirs and it is
        ' left open.
        If TypeName(PRD.Dev) = "Bitmap" Then
            PRDObj = System.Drawing.Graphics.FromImage(PRD.Dev)
        Else
            PRDObj = PRD.Dev.Graphics
        End If

        ' ペン幅を指定
        MyPen.Width = WGD.LineWidth / 12.0#

        DataLineStyle(PRD, WGD)

        ' VB names ignore case, so j here is the same variable as J in the loop; this first point
        ' seeds y1 for the first segment.
        j = 0.0 + WGD.OffX
        y1 = cal_point(WGD.YData(j), WGD)
        ' With CentLine 300, a mapped y of -20 becomes 50 and 600 becomes 550, the BotLine and
        ' TopLine set by WGD_Init.
        If (WGD.CentLine - y1) > 250 Then y1 = WGD.CentLine - 250
        If (WGD.CentLine - y1) < -250 Then y1 = WGD.CentLine + 250
        For i = 1 To 1023
            J = i + WGD.OffX
            ' Stops when the x offset passes the 1024-unit width or the sample index passes 1023:
            ' MultX 2 draws i up to 512, and OffX 100 stops after i 923.
            If i * WGD.MultX > 1024 Then Exit For
            If (J > 1023) Then Exit For

            'アベレージング処理
            If smoothstep <> 0 Then
                y2 = 0
                smoothcounter = 0
                For minusPoint As Short = -smoothstep To smoothstep
                    If (J + minusPoint >= 1 And J + minusPoint <= 1023) Then
                        y2 += cal_point(WGD.YData(J + minusPoint), WGD)
                        smoothcounter += 1
                    End If
                Next
                y2 = y2 / smoothcounter
            Else
                y2 = cal_point(WGD.YData(J), WGD)
            End If

            If (WGD.CentLine - y2) > 250 Then y2 = WGD.CentLine - 250
            If (WGD.CentLine - y2) < -250 Then y2 = WGD.CentLine + 250

            ' The first segment begins at StartLine itself; every end point lies at StartLine + i
            ' * MultX + 1, e.g. 132 for i 1 at MultX 1.
            If i = 1 Then
                PRDObj.DrawLine(MyPen, grpX(WGD.StartLine + (i - 1) * WGD.MultX), grpY(y1), grpX(WGD.StartLine + i * WGD.MultX + 1), grpY(y2))
            Else
                PRDObj.DrawLine(MyPen, x0, y0, grpX(WGD.StartLine + i * WGD.MultX + 1), grpY(y2))
            End If
            ' The end point is stored already scaled, so the next DrawLine uses it without grpX or
            ' grpY.
            x0 = grpX(WGD.StartLine + i * WGD.MultX + 1)
            y0 = grpY(y2)
            y1 = y2
        Next i

        MyPen.Width = tempWidth

        ' Only for bitmaps: a black rectangle starts at BotLine and spans StartLine-10 to
        ' EndLine+5 (1039 units with WGD_Init values), then the plot area outline is drawn with
        ' the restored pen width in the trace colour.
        If TypeName(PRD.Dev) = "Bitmap" Then
            'y軸の現在値の上を黒塗り
            PRDObj.FillRectangle(Brushes.Black, grpX(WGD.StartLine - 10), grpY(WGD.BotLine),
                                   grpX(WGD.EndLine + 5 - (WGD.StartLine - 10)), grpY(WGD.BotLine - 20 - WGD.BotLine))

            PRDObj.DrawRectangle(MyPen, grpX(WGD.StartLine), grpY(WGD.TopLine), grpX(WGD.EndLine - WGD.StartLine), grpY(WGD.BotLine - WGD.TopLine))
        End If
        MyPen.Dispose()
        If TypeName(PRD.Dev) = "Bitmap" Then PRDObj.Dispose()

    End Sub

    ''' <summary>
    ''' Draws a 0/1 signal as square steps in lane Place: each sample draws a horizontal segment at
    ''' the previous level, then a vertical one to the new level. A sample equal to 1 lifts the
    ''' trace DigitalOnHeight above the lane baseline.
    ''' </summary>
    Private Sub PlotDigital(ByRef PRD As PRDev, ByRef WGD As WavGrpDat, ByRef PrintOption As String, ByRef Place As Short)
        ''PrintOption is Now Not Use'
        Dim y1, y2 As Object
        Dim i As Short
        Dim j As Short
        Dim x, y, x0, y0 As Single
        Dim mypen As New Pen(uty.UTY_IntToColor(WGD.ColPlot))
        Dim duty_rate As Short
        If Not WGD.Active Then Exit Sub

        Dim tempWidth As Single = mypen.Width

        Dim PRDObj As Graphics
        If TypeName(PRD.Dev) = "Bitmap" Then
            PRDObj = System.Drawing.Graphics.FromImage(PRD.Dev)
        Else
            PRDObj = PRD.Dev.Graphics
        End If

        ' Non-Bitmap devices divide lane and on heights by 2, the same halving DrawDigitalWaku and
        ' DrawDigitalYScale apply. With defaults and Place 1, a bitmap lane sits at 650 and rises
        ' to 635 when on; other devices give 635 and 627.5.
        duty_rate = 2
        ' ペン幅を指定
        mypen.Width = WGD.LineWidth / 12.0#

        DataLineStyle(PRD, WGD)
        j = 0.0 + WGD.OffX

        If TypeName(PRD.Dev) = "Bitmap" Then
            y1 = (WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalOneHeight * Place) - (IIf((WGD.Graph(j) = 1), WGD.DigitalOnHeight, 0))
        Else
            y1 = (WGD.TopLine + WGD.Analog2DigitalHeight + (WGD.DigitalOneHeight * Place) / duty_rate) - (IIf((WGD.Graph(j) = 1), WGD.DigitalOnHeight / duty_rate, 0))
        End If
        For i = 1 To 1023
            j = i + WGD.OffX
            If i * WGD.MultX > 1024 Then Exit For
            If (j > 1023) Then Exit For

            If TypeName(PRD.Dev) = "Bitmap" Then
                y2 = (WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalOneHeight * Place) - (IIf((WGD.Graph(j) = 1), WGD.DigitalOnHeight, 0))
            Else
                y2 = (WGD.TopLine + WGD.Analog2DigitalHeight + (WGD.DigitalOneHeight * Place) / duty_rate) - (IIf((WGD.Graph(j) = 1), WGD.DigitalOnHeight / duty_rate, 0))
            End If
            If i = 1 Then
                ' y1 and y2 are Object, so they are multiplied by WGD_GrpScale_y directly, the
                ' same scaling grpY applies.
                PRDObj.DrawLine(mypen, grpX(WGD.StartLine + (i - 1) * WGD.MultX), CSng(y1 * WGD_GrpScale_y), grpX(WGD.StartLine + i * WGD.MultX + 1), CSng(y1 * WGD_GrpScale_y))
                PRDObj.DrawLine(mypen, grpX(WGD.StartLine + i * WGD.MultX + 1), CSng(y1 * WGD_GrpScale_y), grpX(WGD.StartLine + i * WGD.MultX + 1), CSng(y2 * WGD_GrpScale_y))
            Else
                PRDObj.DrawLine(mypen, x0, y0, grpX(WGD.StartLine + i * WGD.MultX + 1), y0)
                PRDObj.DrawLine(mypen, grpX(WGD.StartLine + i * WGD.MultX + 1), y0, grpX(WGD.StartLine + i * WGD.MultX + 1), CSng(y2 * WGD_GrpScale_y))
            End If
            x0 = grpX(WGD.StartLine + i * WGD.MultX + 1)
            y0 = CSng(y2 * WGD_GrpScale_y)
            y1 = y2
        Next i

        mypen.Width = tempWidth

        If TypeName(PRD.Dev) = "Bitmap" Then
            PRDObj.FillRectangle(Brushes.Black, grpX(WGD.StartLine - 10), grpY(WGD.BotLine),
                                   grpX(WGD.EndLine + 5 - (WGD.StartLine - 10)), grpY(WGD.BotLine - 20 - WGD.BotLine))
            PRDObj.DrawRectangle(mypen, grpX(WGD.StartLine), grpY(WGD.TopLine), grpX(WGD.EndLine - WGD.StartLine), grpY(WGD.BotLine - WGD.TopLine))
        End If
        mypen.Dispose()
        If TypeName(PRD.Dev) = "Bitmap" Then PRDObj.Dispose()

    End Sub

    ''' <summary>
    ''' Maps a sample to a y position, 50 units per ScaleY step, matching the 50-unit grid in
    ''' DrawWaku. Larger values give smaller y: CentLine 300, ScaleY 1, OffY 0 and Y 2 give 200.
    ''' </summary>
    Private Function cal_point(ByVal Y As Double, ByRef WGD As WavGrpDat) As Double
        Dim jikkouPos As Double
        Dim hensaPos As Double

        jikkouPos = (Y / WGD.ScaleY * 50.0#) + (WGD.OffY * 50)
        hensaPos = WGD.CentLine - jikkouPos
        cal_point = hensaPos
    End Function

    ''' <summary>
    ''' Draws the analog frame, a solid zero line at CentLine in the scale colour, and dashed lines
    ''' every 50 units above BotLine and above CentLine. With WGD_Init values these fall at 100 to
    ''' 250 and 350 to 500, so together with the zero line the area is ruled every 50 units.
    ''' </summary>
    Private Sub DrawWaku(ByRef Dev As Object, ByRef WGD As WavGrpDat)
        Dim i As Short
        Dim Mypen As New Pen(Color.Black)
        Dim PrDevObj As Graphics

        If TypeName(Dev) = "Bitmap" Then
            PrDevObj = System.Drawing.Graphics.FromImage(Dev)
        Else
            PrDevObj = Dev.Graphics
        End If

        '枠の印字
        Mypen.Width = 1
        PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.TopLine), grpX(WGD.EndLine), grpY(WGD.TopLine))
        PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.TopLine), grpX(WGD.EndLine), grpY(WGD.BotLine))
        PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.BotLine), grpX(WGD.StartLine), grpY(WGD.BotLine))
        PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.BotLine), grpX(WGD.StartLine), grpY(WGD.TopLine))

        '０の線の印字
        Mypen.Color = uty.UTY_IntToColor(WGD.ColScale)
        PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.CentLine), grpX(WGD.EndLine), grpY(WGD.CentLine))
        ' Only the grid lines after this point are dashed; the zero line above stays solid.
        Mypen.DashStyle = Drawing2D.DashStyle.Dash

        For i = 1 To 4
            If TypeName(Dev) = "Bitmap" Then
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.BotLine + 50 * i), grpX(WGD.EndLine), grpY(WGD.BotLine + 50 * i))
            Else
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.BotLine + 50 * i), grpX(WGD.EndLine), grpY(WGD.BotLine + 50 * i))
            End If
        Next
        For i = 1 To 4
            If TypeName(Dev) = "Bitmap" Then
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.CentLine + 50 * i), grpX(WGD.EndLine), grpY(WGD.CentLine + 50 * i))
            Else
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.CentLine + 50 * i), grpX(WGD.EndLine), grpY(WGD.CentLine + 50 * i))
            End If
        Next
        Mypen.Dispose()
        If TypeName(Dev) = "Bitmap" Then PrDevObj.Dispose()

    End Sub

    ''' <summary>
    ''' Nothing is drawn for zero or negative lanes. The box starts at TopLine +
    ''' Analog2DigitalHeight and is DigitalLastHeight plus one lane per signal tall: three bitmap
    ''' lanes with defaults run from 620 to 725, while other devices halve the lanes and end at 680.
    ''' </summary>
    Private Sub DrawDigitalWaku(ByRef Dev As Object, ByRef WGD As WavGrpDat, ByRef DigitalNum As Short)
        If DigitalNum <= 0 Then Exit Sub

        Dim i As Short
        Dim Mypen As New Pen(Color.Black)
        Dim PrDevObj As Graphics
        Dim dudy_rate As Short = 2

        If TypeName(Dev) = "Bitmap" Then
            PrDevObj = System.Drawing.Graphics.FromImage(Dev)
        Else
            PrDevObj = Dev.Graphics
        End If

        '枠の印字
        Mypen.Width = 1
        If TypeName(Dev) = "Bitmap" Then
            PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight))
            PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + WGD.DigitalOneHeight * DigitalNum))
            PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + WGD.DigitalOneHeight * DigitalNum), grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + WGD.DigitalOneHeight * DigitalNum))
            PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), _
                    grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.StartLine), _
                    grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + WGD.DigitalOneHeight * DigitalNum))
        Else
            PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight))
            PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DigitalNum) / dudy_rate))

            PrDevObj.DrawLine(Mypen, grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DigitalNum) / dudy_rate), grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DigitalNum) / dudy_rate))

            PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), _
                    grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.StartLine), _
                    grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DigitalNum) / dudy_rate))
        End If

        '０の線の印字
        Mypen.Color = uty.UTY_IntToColor(WGD.ColScale)
        PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.CentLine), grpX(WGD.EndLine), grpY(WGD.CentLine))
        Mypen.DashStyle = Drawing2D.DashStyle.Dash

        ' Dashed lane lines, at 650, 680 and 710 for three bitmap lanes with default heights.
        For i = 1 To DigitalNum
            If TypeName(Dev) = "Bitmap" Then
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalOneHeight * i), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalOneHeight * i))
            Else
                PrDevObj.DrawLine(Mypen, grpX(WGD.StartLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + (WGD.DigitalOneHeight * i) / dudy_rate), grpX(WGD.EndLine), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + (WGD.DigitalOneHeight * i) / dudy_rate))
            End If
        Next
        Mypen.Dispose()
        If TypeName(Dev) = "Bitmap" Then PrDevObj.Dispose()
    End Sub

    ''' <summary>
    ''' Writes each digital title at YUnitPosX in that signal's plot colour, centred vertically on
    ''' its lane line by subtracting half the measured text height. Non-Bitmap lanes are halved as
    ''' in DrawDigitalWaku.
    ''' </summary>
    Private Sub DrawDigitalYScale(ByRef PRD As PRDev, ByRef WGD As WavGrpDat, ByRef DigitalNum As Short)
        Dim i As Short
        Dim PrDevObj As Graphics
        Dim Myfont As New Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        Dim TextSize As SizeF
        Dim dudy_rate As Short = 2

        If TypeName(PRD.Dev) = "Bitmap" Then
            PrDevObj = System.Drawing.Graphics.FromImage(PRD.Dev)
        Else
            PrDevObj = PRD.Dev.Graphics
        End If

        For i = 1 To DigitalNum
            TextSize = PrDevObj.MeasureString(WGD.DigitalTitle(i - 1), Myfont)
            Dim brTitle As New SolidBrush(uty.UTY_IntToColor(WGD.DigitalColPlot(i - 1)))
            If TypeName(PRD.Dev) = "Bitmap" Then
                PrDevObj.DrawString(WGD.DigitalTitle(i - 1), Myfont, brTitle,
                                    grpX(WGD.YUnitPosX), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalOneHeight * i) - TextSize.Height / 2)
            Else
                PrDevObj.DrawString(WGD.DigitalTitle(i - 1), Myfont, brTitle,
                                    grpX(WGD.YUnitPosX), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + (WGD.DigitalOneHeight * i) / dudy_rate) - TextSize.Height / 2)
            End If
            brTitle.Dispose()
        Next
        Myfont.Dispose()
        If TypeName(PRD.Dev) = "Bitmap" Then PrDevObj.Dispose()

    End Sub

    ''' <summary>
    ''' Picks a scale step from the 1-2-5 sequence: one tenth of the smallest bound from 0.1, 0.2,
    ''' 0.5, 1, 2, 5 and so on that exceeds TMax. TMax 3 gives 0.5 and TMax 0.05 gives 0.01; values
    ''' of 5e7 or more end the loop at 5e6.
    ''' </summary>
    Private Function GetMeMori(ByRef TMax As Double) As Double
        Dim p As Short
        For p = 0 To 8
            GetMeMori = 1 / 100 * 10 ^ p
            If (TMax < 1 / 10 * 10 ^ p) Then Exit For
            GetMeMori = 2 / 100 * 10 ^ p
            If (TMax < 2 / 10 * 10 ^ p) Then Exit For
            GetMeMori = 5 / 100 * 10 ^ p
            If (TMax < 5 / 10 * 10 ^ p) Then Exit For
        Next
    End Function

    ''' <summary>
    ''' WGCS has three entries, 0 to 2; each trigger and sample-rate array has seven, 0 to 6, the
    ''' same bound as WGD_MultX.
    ''' </summary>
    Public WGCS(2) As WavGrpCur
    Public trg_mode_item(6), trg_pos_item(6), trg_slope_item(6), sample_rate_item(6) As String

End Module
End Namespace
