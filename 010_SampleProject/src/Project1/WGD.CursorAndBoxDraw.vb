Option Strict Off
Option Explicit On

Namespace Project1
Partial Module WGD

    '---------------------------------------------------------------------------
    '   カーソル線（SW=False：背景 Dev_back から消す、True：描く）
    '   位置は XPosition（サンプル番号）を StartLine + (XPosition - OffX) * MultX に置く
    '---------------------------------------------------------------------------
    Private Sub DrawCursor(ByRef PRD As PRDev, ByRef WGD As WavGrpDat, ByRef Csr() As WavGrpCur, ByVal SW As Boolean)
        ' Drawing needs a Bitmap behind PRD.Dev, so any other device type returns with nothing
        ' drawn.
        If TypeName(PRD.Dev) <> "Bitmap" Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(CType(PRD.Dev, Image))
        ' Min and Max keep the line running top to bottom, whichever of TopLine and BotLine is
        ' larger.
        Dim yTop As Single = grpY(Math.Min(WGD.TopLine, WGD.BotLine))
        Dim yBot As Single = grpY(Math.Max(WGD.TopLine, WGD.BotLine))
        For i As Integer = 0 To UBound(Csr)
            If Not Csr(i).Enabled Then Continue For
            ' Example: StartLine 50, OffX 100, MultX 0.5 and XPosition 300 give x = 50 + 200 * 0.5
            ' = 150.
            Dim x As Single = WGD.StartLine + (Csr(i).XPosition - WGD.OffX) * WGD.MultX
            ' Cursors outside StartLine..EndLine are skipped for both drawing and erasing.
            If x < WGD.StartLine OrElse x > WGD.EndLine Then Continue For
            Dim px As Single = grpX(x)
            If SW Then
                Dim pen As New Pen(ColorTranslator.FromOle(Csr(i).color))
                ' Any non-zero LineStyle gives a dashed line, and 0 gives a solid one.
                If Csr(i).LineStyle <> 0 Then pen.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawLine(pen, px, yTop, px, yBot)
            ElseIf TypeOf PRD.DevCursorBefore Is Image Then
                ' Erasing copies a 5-pixel strip, px - 2 to px + 2, back from DevCursorBefore,
                ' with the same rectangle as source and target.
                Dim r As New RectangleF(px - 2, yTop, 5, yBot - yTop + 1)
                g.DrawImage(CType(PRD.DevCursorBefore, Image), r, r, GraphicsUnit.Pixel)
            End If
        Next
        g.Dispose()
    End Sub

    '---------------------------------------------------------------------------
    '   範囲指定の枠（画素座標。SW=False：枠を描く前の絵に戻す、True：描く）
    '---------------------------------------------------------------------------
    Private Sub DrawBox(ByRef PRD As PRDev, ByRef WGD As WavGrpDat, ByVal XPosFrom As Short, ByVal YPosFrom As Short,
                        ByVal XPosTo As Short, ByVal YPosTo As Short, ByVal SW As Boolean)
        If TypeName(PRD.Dev) <> "Bitmap" Then Exit Sub
        Dim g As Graphics = Graphics.FromImage(CType(PRD.Dev, Image))
        If SW Then
            ' A box whose two corners are the same point is not drawn.
            If XPosFrom <> XPosTo OrElse YPosFrom <> YPosTo Then
                Dim pen As New Pen(Color.Gray)
                pen.DashStyle = Drawing2D.DashStyle.Dash
                ' Min and Abs let the drag go in any direction and still give a non-negative width
                ' and height.
                g.DrawRectangle(pen, Math.Min(XPosFrom, XPosTo), Math.Min(YPosFrom, YPosTo), Math.Abs(XPosTo - XPosFrom), Math.Abs(YPosTo - YPosFrom))
            End If
        ElseIf TypeOf PRD.DevBoxBefore Is Image Then
            ' The whole saved image is repainted, so every box drawn since it was saved
            ' disappears.
            g.DrawImage(CType(PRD.DevBoxBefore, Image), 0, 0)
        End If
        g.Dispose()
    End Sub

End Module
End Namespace
