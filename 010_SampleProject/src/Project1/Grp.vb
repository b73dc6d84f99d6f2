Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Namespace Project1
'---------------------------------------------------------------------------------------
'   周波数特性グラフ（ゲイン GGD / 位相 PGD）の描画
'   座標は 6800 x 5600 の論理単位で持ち、grpX / grpY で画面・用紙の座標に直す。
'   X は周波数の log10（XBuf）で、XMag 単位/デケード、XOff だけ左へずらす。
'   Y は YBuf（dB または deg）で、Top + YOff が 0、YMag 単位/1、目盛は MeMori 毎。
'---------------------------------------------------------------------------------------
Module Grp

    ''' <summary>
    ''' Logical-to-pixel factors shared by every graph in the module. GRP_Scale sets them for an
    ''' image, so scaling one graph changes the scale for each later draw. Printing keeps whatever
    ''' value is already here, and the default 1 draws logical units as pixels.
    ''' </summary>
    Public GrpScale_x As Single = 1
    Public GrpScale_y As Single = 1

    ''' <summary>
    ''' Holds one graph's layout in 6800 x 5600 logical units, its colours (OLE values), cursor and
    ''' mark state, and its data. Points are used from index 1, between Hajime and Owari.
    ''' </summary>
    Structure GrpDat
        Dim XBuf() As Double            '周波数 log10(Hz)
        Dim YBuf() As Double            'ゲイン(dB) / 位相(deg)
        Dim comment() As String
        Dim dim_fpfz As Integer         'FFTゲイン調整のポール/ゼロ点の数
        Dim fp_num() As Integer
        Dim fz_num() As Integer
        Dim Title As String
        Dim XTitle As String
        Dim Ytitle1 As String
        Dim Ytitle2 As String
        Dim FontName As String
        Dim LEFT_Renamed As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
        Dim XOff As Single
        Dim XMag As Single
        Dim YOff As Single
        Dim YMag As Single
        Dim MeMori As Single
        Dim XLimH As Double
        Dim Col As Integer
        Dim MeMoriCol As Integer
        Dim Cur_Col As Integer
        Dim MarkCol As Integer
        Dim PlotCol As Integer
        Dim CurPos As Short
        Dim MarkPos As Short
        Dim Hajime As Short
        Dim Owari As Short
        Dim CurOn As Boolean
        Dim MarkOn As Boolean
        Dim DataReady As Boolean
        Dim Enabled As Boolean
        Dim ShowComment As Boolean

        ''' <summary>
        ''' Upper bound MAX_FFT_POINTS gives MAX_FFT_POINTS + 1 slots for each point array, and
        ''' comment gets 20. PlotLine skips a graph whose XBuf was never sized.
        ''' </summary>
        Public Sub Initialize()
            ReDim XBuf(MAX_FFT_POINTS)
            ReDim YBuf(MAX_FFT_POINTS)
            ReDim comment(19)
            ReDim fp_num(MAX_FFT_POINTS)
            ReDim fz_num(MAX_FFT_POINTS)
        End Sub
    End Structure

    ''' <summary>
    ''' With a 680-pixel-wide image the factor is 0.1, so logical 3400 becomes pixel 340.
    ''' </summary>
    Public Function grpX(ByVal x As Single) As Single
        Return x * GrpScale_x
    End Function

    Public Function grpY(ByVal y As Single) As Single
        Return y * GrpScale_y
    End Function

    ''' <summary>
    ''' With LEFT 500, XMag 1000 and XOff 1000, xv = 2 (100 Hz) lands at 500 + 2000 - 1000 = 1500.
    ''' </summary>
    Private Function PosX(ByRef GD As GrpDat, ByVal xv As Double) As Single
        Return CSng(GD.LEFT_Renamed + xv * GD.XMag - GD.XOff)
    End Function

    ''' <summary>
    ''' Larger values sit higher on screen. With Top 400, YOff 2000 and YMag 20, value 0 is at 2400
    ''' and 20 is at 2000.
    ''' </summary>
    Private Function PosY(ByRef GD As GrpDat, ByVal yv As Double) As Single
        Return CSng(GD.Top + GD.YOff - yv * GD.YMag)
    End Function

    '描画先（Bitmap または 印刷ページ）の Graphics
    Private Function GetGraphics(ByRef pic As Object) As Graphics
        ' A print page's Graphics belongs to the printing system and a passed Graphics belongs to
        ' the caller. Any other object is cast to Image, which throws for other types.
        If TypeOf pic Is PrintPageEventArgs Then Return CType(pic, PrintPageEventArgs).Graphics
        If TypeOf pic Is Graphics Then Return CType(pic, Graphics)
        Return Graphics.FromImage(CType(pic, Image))
    End Function

    Private Sub ReleaseGraphics(ByRef pic As Object, ByVal g As Graphics)
        ' Only the Graphics made from an Image is disposed, so each GetGraphics must be paired
        ' with this call.
        If TypeOf pic Is Image Then g.Dispose()
    End Sub

    Private Function AreaRect(ByRef GD As GrpDat) As RectangleF
        ' Plot-area frame in pixels, used for grid extent, clipping and visibility tests.
        Return RectangleF.FromLTRB(grpX(GD.LEFT_Renamed), grpY(GD.Top), grpX(GD.LEFT_Renamed + GD.Width), grpY(GD.Top + GD.Height))
    End Function

    Private Function GrpFont(ByRef GD As GrpDat) As Font
        ' Text is 100 logical units high and at least 1 pixel. A scale of 0.1 gives a 10-pixel
        ' font.
        Dim size As Single = Math.Max(1.0F, 100 * GrpScale_y)
        Return New Font(If(GD.FontName = "", SystemFonts.DefaultFont.Name, GD.FontName), size, FontStyle.Regular, GraphicsUnit.Pixel)
    End Function

    '画面の論理スケールを画像の大きさに合わせる（印刷時は呼出し側が設定したスケールのまま）
    Public Sub GRP_Scale(ByRef pic As Object, ByRef GD As GrpDat, ByVal W As Single, ByVal H As Single)
        ' A 680 x 560 image gives 0.1 on both axes. Other targets leave the scale unchanged.
        If TypeOf pic Is Image Then
            GrpScale_x = W / 6800.0F
            GrpScale_y = H / 5600.0F
        End If
    End Sub

    '表示位置・倍率・色などの条件をコピー（データは除く）
    Public Sub GRP_CopyPara(ByRef Dst As GrpDat, ByRef Src As GrpDat)
        ' Copies layout, colours, cursor, mark and titles. Point data, comments, PlotCol and the
        ' Enabled, DataReady and ShowComment flags keep Dst's own values.
        Dst.LEFT_Renamed = Src.LEFT_Renamed : Dst.Top = Src.Top : Dst.Width = Src.Width : Dst.Height = Src.Height
        Dst.XOff = Src.XOff : Dst.XMag = Src.XMag : Dst.YOff = Src.YOff : Dst.YMag = Src.YMag
        Dst.MeMori = Src.MeMori : Dst.XLimH = Src.XLimH : Dst.Hajime = Src.Hajime : Dst.Owari = Src.Owari
        Dst.Col = Src.Col : Dst.MeMoriCol = Src.MeMoriCol : Dst.Cur_Col = Src.Cur_Col : Dst.MarkCol = Src.MarkCol
        Dst.CurPos = Src.CurPos : Dst.CurOn = Src.CurOn : Dst.MarkPos = Src.MarkPos : Dst.MarkOn = Src.MarkOn
        Dst.Title = Src.Title : Dst.XTitle = Src.XTitle : Dst.Ytitle1 = Src.Ytitle1 : Dst.Ytitle2 = Src.Ytitle2
        Dst.FontName = Src.FontName
    End Sub

    '枠・目盛・タイトル
    Public Sub GRP_Grid(ByRef pic As Object, ByRef GD As GrpDat)
        Dim g As Graphics = GetGraphics(pic)
        Dim area As RectangleF = AreaRect(GD)
        Dim pen As New Pen(ColorTranslator.FromOle(GD.MeMoriCol))
        pen.DashStyle = Drawing2D.DashStyle.Dot
        Dim brush As New SolidBrush(ColorTranslator.FromOle(GD.Col))
        Dim fnt As Font = GrpFont(GD)

        '周波数目盛（デケード毎に 1～9）
        For dec As Integer = 0 To CInt(Math.Ceiling(GD.XLimH))
            For k As Integer = 1 To 9
                Dim xv As Double = dec + Math.Log10(k)
                If xv > GD.XLimH Then Exit For
                Dim px As Single = grpX(PosX(GD, xv))
                ' Continue rather than Exit, because XOff can push low lines left of the frame
                ' while later ones still fall inside it.
                If px < area.Left OrElse px > area.Right Then Continue For
                g.DrawLine(pen, px, area.Top, px, area.Bottom)
                If k = 1 Then g.DrawString(CStr(10 ^ dec), fnt, brush, px, area.Bottom)
            Next
        Next
        'Y 目盛
        If GD.MeMori > 0 AndAlso GD.YMag > 0 Then
            ' The values at the frame bottom and top come from inverting PosY. With YOff 2000,
            ' Height 4000 and YMag 20 the range is -100 to 100, and MeMori 20 ticks from -100.
            Dim ymin As Double = (GD.YOff - GD.Height) / GD.YMag
            Dim ymax As Double = GD.YOff / GD.YMag
            For yv As Double = Math.Ceiling(ymin / GD.MeMori) * GD.MeMori To ymax Step GD.MeMori
                Dim py As Single = grpY(PosY(GD, yv))
                g.DrawLine(pen, area.Left, py, area.Right, py)
                Dim s As SizeF = g.MeasureString(CStr(yv), fnt)
                ' The tick label is right-aligned just left of the frame and centred on its line.
                g.DrawString(CStr(yv), fnt, brush, area.Left - s.Width, py - s.Height / 2)
            Next
        End If
        g.DrawRectangle(New Pen(ColorTranslator.FromOle(GD.Col)), area.X, area.Y, area.Width, area.Height)
        ' The title sits two font lines above the frame, the Y titles at logical x 100 one line
        ' above, and the X title right-aligned one line below the tick labels.
        g.DrawString(GD.Title, fnt, brush, area.Left, area.Top - fnt.Height * 2)
        g.DrawString(GD.Ytitle1 & " " & GD.Ytitle2, fnt, brush, grpX(100), area.Top - fnt.Height)
        g.DrawString(GD.XTitle, fnt, brush, area.Right - g.MeasureString(GD.XTitle, fnt).Width, area.Bottom + fnt.Height)
        ReleaseGraphics(pic, g)
    End Sub

    Private Sub PlotLine(ByVal g As Graphics, ByRef GD As GrpDat)
        If Not (GD.Enabled AndAlso GD.DataReady) OrElse GD.XBuf Is Nothing Then Exit Sub
        Dim pen As New Pen(ColorTranslator.FromOle(GD.PlotCol))
        ' Draws the segments between consecutive points, from index max(1, Hajime) to min(Owari,
        ' array end). Drawing stops once the next point passes XLimH. With Hajime 0 and Owari 5 it
        ' draws 1-2 through 4-5.
        Dim last As Integer = Math.Min(CInt(GD.Owari), UBound(GD.XBuf))
        For i As Integer = Math.Max(1, CInt(GD.Hajime)) To last - 1
            If GD.XBuf(i + 1) > GD.XLimH Then Exit For
            g.DrawLine(pen, grpX(PosX(GD, GD.XBuf(i))), grpY(PosY(GD, GD.YBuf(i))), grpX(PosX(GD, GD.XBuf(i + 1))), grpY(PosY(GD, GD.YBuf(i + 1))))
        Next
    End Sub

    '枠・目盛と波形（参照波形を先に描く）
    Public Sub GRP_Plot(ByRef pic As Object, ByRef GD As GrpDat, ByRef RefGD As GrpDat)
        ' The grid goes first, then the reference curve, so the current curve is drawn on top.
        ' Clipping cuts off segments outside the frame, and restoring the clip keeps it from
        ' limiting later drawing on a shared Graphics.
        GRP_Grid(pic, GD)
        Dim g As Graphics = GetGraphics(pic)
        Dim clip As Region = g.Clip
        g.SetClip(AreaRect(GD))
        PlotLine(g, RefGD)
        PlotLine(g, GD)
        g.Clip = clip
        ReleaseGraphics(pic, g)
    End Sub

    Public Sub GRP_Cursor(ByRef pic As Object, ByRef GD As GrpDat, ByVal Pos As Short)
        ' Only stores the position; DrawCursor and DrawCursorValue draw from it later.
        GD.CurPos = Pos
    End Sub

    Public Sub DrawCursor(ByRef pic As Object, ByRef GD As GrpDat)
        If Not (GD.CurOn AndAlso GD.DataReady) Then Exit Sub
        Dim g As Graphics = GetGraphics(pic)
        Dim area As RectangleF = AreaRect(GD)
        ' The vertical line is drawn only when the point's x falls within the frame.
        Dim px As Single = grpX(PosX(GD, GD.XBuf(GD.CurPos)))
        If px >= area.Left AndAlso px <= area.Right Then
            g.DrawLine(New Pen(ColorTranslator.FromOle(GD.Cur_Col)), px, area.Top, px, area.Bottom)
        End If
        ReleaseGraphics(pic, g)
    End Sub

    Public Sub DrawCursorValue(ByRef pic As Object, ByRef GD As GrpDat)
        If Not (GD.CurOn AndAlso GD.DataReady) Then Exit Sub
        Dim g As Graphics = GetGraphics(pic)
        Dim area As RectangleF = AreaRect(GD)
        Dim fnt As Font = GrpFont(GD)
        ' XBuf 3 and YBuf -3.01 give "1000 Hz  -3.0", right-aligned at the frame's top edge.
        Dim s As String = (10 ^ GD.XBuf(GD.CurPos)).ToString("0") & " Hz  " & GD.YBuf(GD.CurPos).ToString("0.0")
        g.DrawString(s, fnt, New SolidBrush(ColorTranslator.FromOle(GD.Cur_Col)), area.Right - g.MeasureString(s, fnt).Width, area.Top)
        ReleaseGraphics(pic, g)
    End Sub

    Public Sub DrawMark(ByRef pic As Object, ByRef GD As GrpDat)
        ' A MarkPos of 0 or less means no mark is set.
        If Not (GD.MarkOn AndAlso GD.DataReady) OrElse GD.MarkPos <= 0 Then Exit Sub
        Dim g As Graphics = GetGraphics(pic)
        Dim px As Single = grpX(PosX(GD, GD.XBuf(GD.MarkPos)))
        Dim py As Single = grpY(PosY(GD, GD.YBuf(GD.MarkPos)))
        ' The radius is 40 logical X units, at least 3 pixels, and the circle is drawn only when
        ' its centre lies inside the frame.
        Dim r As Single = Math.Max(3.0F, grpX(40))
        If AreaRect(GD).Contains(px, py) Then
            g.DrawEllipse(New Pen(ColorTranslator.FromOle(GD.MarkCol)), px - r, py - r, 2 * r, 2 * r)
        End If
        ReleaseGraphics(pic, g)
    End Sub

    '範囲指定の枠（画素座標）
    Public Sub GRP_Box(ByRef pic As Object, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single)
        Dim g As Graphics = GetGraphics(pic)
        Dim pen As New Pen(Color.Gray)
        pen.DashStyle = Drawing2D.DashStyle.Dash
        ' Takes pixel corners in any order, normalised so width and height are never negative.
        g.DrawRectangle(pen, Math.Min(x1, x2), Math.Min(y1, y2), Math.Abs(x2 - x1), Math.Abs(y2 - y1))
        ReleaseGraphics(pic, g)
    End Sub

    '論理 X 座標に最も近いデータ点の番号（1 以上）
    Public Function GRP_XPos(ByRef GD As GrpDat, ByVal x As Single) As Double
        ' Inverse of PosX. With LEFT 500, XMag 1000 and XOff 1000, x = 1500 gives xv = 2.
        Dim xv As Double = (x - GD.LEFT_Renamed + GD.XOff) / GD.XMag
        Dim best As Integer = Math.Max(1, CInt(GD.Hajime))
        For i As Integer = best To Math.Min(CInt(GD.Owari), UBound(GD.XBuf))
            ' A strict comparison keeps the lower index on ties. The index comes back as a Double.
            If Math.Abs(GD.XBuf(i) - xv) < Math.Abs(GD.XBuf(best) - xv) Then best = i
        Next
        Return best
    End Function

End Module
End Namespace
