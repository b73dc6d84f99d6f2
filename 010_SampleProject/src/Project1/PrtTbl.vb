Option Strict Off
Option Explicit On
Namespace Project1
Module PrtTbl

    ''' <summary>
    ''' Alignment codes stored in ColumAlign; PRTTBL_line draws centred, right-aligned or
    ''' left-aligned text for 1, 2 and 3, and for any other value draws only the cell borders.
    ''' </summary>
    Public Const PT_CENTER As Short = 1
    Public Const PT_RIGHT As Short = 2
    Public Const PT_LEFT As Short = 3


    ''' <summary>
    ''' Holds one table's layout in unscaled units that prtGrpX and prtGrpY convert when drawing.
    ''' Call Initialize first, because VBFixedArray does not allocate the arrays in a Structure;
    ''' ReDim (10) gives indices 0 to 10, and ColumPosition holds column boundaries, so column i
    ''' spans ColumPosition(i) to ColumPosition(i + 1).
    ''' </summary>
    Structure TypePrtTbl
        ''Type:型　宣言
        ''ここには、型が宣言されている

        Dim WidthByPoints As Single
        Dim LEFT_Renamed As Short      'ページの左端と印刷開始位置との距離		
        Dim Top As Short      ' "="上端　"		
        Dim LineHeight As Short		 ' 行ののポイント数		
        Dim ColumCount As Short       ' 行数		
        <VBFixedArray(10)> Dim ColumPosition() As Short    ' 行ごとのX軸の開始開始(ポイント単位)
        <VBFixedArray(10)> Dim ColumHeader() As String      '	行ごとのヘッダー		
        <VBFixedArray(10)> Dim ColumFormat() As String      '	行ごとの内容ナラシ込み書式		
        <VBFixedArray(10)> Dim ColumContent() As String    '	行ごとの内容		
        <VBFixedArray(10)> Dim ColumAlign() As Short      '	行ごとの整列		
        Dim GapWidth As Short			  '	印刷開始位置と文字列と対の距離(p)		
        Dim WakuCol As Short      'p　罫線の色		
        ''' <summary>
        ''' Relative size: Get_FontSize scales it by WidthByPoints / 10000 before use.
        ''' </summary>
        Dim FontSize As Short
        Dim FontName As String

        Dim FontStyle As System.Drawing.FontStyle
        Public Sub Initialize()
            ReDim ColumPosition(10)
            ReDim ColumHeader(10)
            ReDim ColumFormat(10)
            ReDim ColumContent(10)
            ReDim ColumAlign(10)
            FontStyle = Drawing.FontStyle.Regular
        End Sub
    End Structure

    ''' <summary>
    ''' Shared by every drawing routine and replaced on each text draw, so the last caller's font
    ''' wins.
    ''' </summary>
    Private printFont As System.Drawing.Font
    Private printPen As New System.Drawing.Pen(System.Drawing.Color.Black)

    ''' <summary>
    ''' Stay at 1 until PRTTBL_Init sets them from the page's printable area.
    ''' </summary>
    Private prt_GrpScale_x As Single = 1
    Private prt_GrpScale_y As Single = 1
    ''
    Public Sub PT_SymbolC(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef xx As Short, ByRef yy As Short)
        Dim x As Single, y As Single
        Dim size As System.Drawing.SizeF

        ' VB treats a Nothing string as equal to "", so empty cells are skipped as well as unset
        ' ones.
        If PT.ColumContent(xx) <> Nothing Then

            printFont = New System.Drawing.Font(PT.FontName, Get_FontSize(PT), PT.FontStyle)

            size = g.MeasureString(PT.ColumContent(xx), printFont)

            ' Column midpoint, then half the measured width. Example: LEFT 10, boundaries 50 and
            ' 150 give 10 + 50 + 50 = 110 before scaling.
            x = prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(xx) + (PT.ColumPosition(xx + 1) - PT.ColumPosition(xx)) / 2) - size.Width / 2
            ' Row centre: Top 20, LineHeight 30, yy 2 gives 20 + 60 + 15 = 95, then half the text
            ' height is subtracted.
            y = prtGrpY(PT.Top + yy * PT.LineHeight + PT.LineHeight / 2) - size.Height / 2

            g.DrawString(PT.ColumContent(xx), printFont, printPen.Brush, x, y)
        End If
    End Sub

    Private Sub SymbolR(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef xx As Short, ByRef yy As Short)
        Dim x As Single, y As Single
        Dim size As System.Drawing.SizeF

        If PT.ColumContent(xx) <> Nothing Then
            printFont = New System.Drawing.Font(PT.FontName, Get_FontSize(PT), PT.FontStyle)

            size = g.MeasureString(PT.ColumContent(xx), printFont)

            ' Right boundary minus GapWidth, then the full text width, so the text ends GapWidth
            ' before the border.
            x = prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(xx + 1) - PT.GapWidth) - size.Width
            y = prtGrpY(PT.Top + yy * PT.LineHeight + PT.LineHeight / 2) - size.Height / 2

            g.DrawString(PT.ColumContent(xx), printFont, printPen.Brush, x, y)
        End If
    End Sub

    Public Sub PT_SymbolL(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef xx As Short, ByRef yy As Short)
        Dim x As Single, y As Single
        Dim size As System.Drawing.SizeF

        If PT.ColumContent(xx) <> Nothing Then

            printFont = New System.Drawing.Font(PT.FontName, Get_FontSize(PT), PT.FontStyle)
            x = prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(xx) + PT.GapWidth)
            size = g.MeasureString(PT.ColumContent(xx), printFont)
            y = prtGrpY(PT.Top + yy * PT.LineHeight + PT.LineHeight / 2) - size.Height / 2

            g.DrawString(PT.ColumContent(xx), printFont, printPen.Brush, x, y)
        End If
    End Sub
    ''' <summary>
    ''' Draws only the top and left edges of cell (Clm, Lin); right and bottom edges come from
    ''' neighbouring cells, the post-loop call in PRTTBL_line and PRTTBL_Header, and PRTTBL_Futa.
    ''' </summary>
    Private Sub Waku(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef Clm As Short, ByRef Lin As Short)
        ' QBColor accepts only 0 to 15, so WakuCol must stay in that range.
        printPen.Color = uty.UTY_IntToColor(QBColor(PT.WakuCol))
        g.DrawLine(printPen, prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(Clm)), prtGrpY(PT.Top + Lin * PT.LineHeight), prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(Clm + 1)), prtGrpY(PT.Top + Lin * PT.LineHeight))
        g.DrawLine(printPen, prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(Clm)), prtGrpY(PT.Top + Lin * PT.LineHeight), prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(Clm)), prtGrpY(PT.Top + (Lin + 1) * PT.LineHeight))
    End Sub

    Public Sub PRTTBL_FontSize(ByRef PT As TypePrtTbl, ByRef size As Short)
        printFont = New System.Drawing.Font(PT.FontName, Get_FontSize(PT), PT.FontStyle)
    End Sub

    Private Function Get_FontSize(ByRef PT As TypePrtTbl) As Single


        Dim size As Single

        ' Example: WidthByPoints 600 and FontSize 150 give 9; the culture offset is subtracted,
        ' and 8.5 would round to 9.
        Dim fS As Single = PT.WidthByPoints * PT.FontSize / 10000
        Dim offset As Single = AppFonts.OffSet(JPNCulture)
        size = fS - offset

        Get_FontSize = Math.Round(size, 0, MidpointRounding.AwayFromZero)

    End Function
    ''' <summary>
    ''' Must run before any drawing on a page, because every coordinate and Get_FontSize depend on
    ''' the scales and WidthByPoints set here.
    ''' </summary>
    Public Sub PRTTBL_Init(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef PT As TypePrtTbl)


        ' The page is modelled as 960 by 685 units in landscape and 685 by 960 in portrait, so
        ' each scale maps one unit to printable-area units.
        If ev.PageSettings.Landscape Then
            'give value with landscape assumption
            prt_GrpScale_x = ev.PageSettings.PrintableArea.Width / 960
            prt_GrpScale_y = ev.PageSettings.PrintableArea.Height / 685
        Else
            prt_GrpScale_x = ev.PageSettings.PrintableArea.Width / 685
            prt_GrpScale_y = ev.PageSettings.PrintableArea.Height / 960
        End If

        ' Written back through ByRef, so the caller's PT carries the scaled width into later font
        ' sizing.
        PT.WidthByPoints = prtGrpX(ev.PageSettings.PrintableArea.Width)

        printPen.Width = 1
        printPen.DashStyle = Drawing2D.DashStyle.Solid

        printFont = New System.Drawing.Font(PT.FontName, PT.WidthByPoints * 150 / 10000)
    End Sub

    ''' <summary>
    ''' Draws a horizontal rule along the top of row Lin across all columns; calling it with the row
    ''' after the last closes the table's bottom.
    ''' </summary>
    Public Sub PRTTBL_Futa(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef Lin As Short)
        Dim i As Short

        For i = 0 To PT.ColumCount - 1
            printPen.Color = uty.UTY_IntToColor(QBColor(PT.WakuCol))
            g.DrawLine(printPen, prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(i)), prtGrpY(PT.Top + Lin * PT.LineHeight), prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(i + 1)), prtGrpY(PT.Top + Lin * PT.LineHeight))
        Next i
    End Sub


    Public Sub PRTTBL_line(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef Lin As Short)
        Dim i As Short
        For i = 0 To PT.ColumCount - 1
            Select Case PT.ColumAlign(i)
                Case 1
                    PT_SymbolC(g, PT, i, Lin)
                Case 2
                    SymbolR(g, PT, i, Lin)
                Case 3
                    PT_SymbolL(g, PT, i, Lin)
            End Select
            Waku(g, PT, i, Lin)

        Next i
        ' After the loop i equals ColumCount, so this call's vertical line is the table's right
        ' border; it also reads ColumPosition(ColumCount + 1), which needs ColumCount of 9 or
        ' less.
        Waku(g, PT, i, Lin)
    End Sub

    Public Sub PRTTBL_Header(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef Lin As Short)
        Dim i As Short
        For i = 0 To PT.ColumCount - 1
            ' Overwrites the caller's ColumContent, so row content must be set again after drawing
            ' a header.
            PT.ColumContent(i) = PT.ColumHeader(i)
            PT_SymbolC(g, PT, i, Lin)
            Waku(g, PT, i, Lin)
        Next i
        Waku(g, PT, i, Lin)
    End Sub

    ''' <summary>
    ''' Draws only the outer left and right borders of row Lin, with no text or inner lines.
    ''' </summary>
    Public Sub PRTTBL_Vert(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByRef Lin As Short)
        printPen.Color = uty.UTY_IntToColor(QBColor(PT.WakuCol))
        g.DrawLine(printPen, prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(0)), prtGrpY(PT.Top + Lin * PT.LineHeight), prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(0)), prtGrpY(PT.Top + (Lin + 1) * PT.LineHeight))

        g.DrawLine(printPen, prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(PT.ColumCount)), prtGrpY(PT.Top + Lin * PT.LineHeight), prtGrpX(PT.LEFT_Renamed + PT.ColumPosition(PT.ColumCount)), prtGrpY(PT.Top + (Lin + 1) * PT.LineHeight))
    End Sub

    Public Function PRTTBL_OmitText(ByRef g As Graphics, ByRef PT As TypePrtTbl, ByVal Clm As Short, ByVal pMsgText As String) As String
        Dim TmpMsgText As String

        Dim MsgSize As Double 'ピクセル
        Dim rest As Integer

        TmpMsgText = pMsgText
        Dim msgFont As New System.Drawing.Font(PT.FontName, Get_FontSize(PT), PT.FontStyle)

        ' Measured text width plus the scaled left margin and gap, compared below against the
        ' column's right boundary.
        MsgSize = g.MeasureString(pMsgText, msgFont).Width + prtGrpX(PT.LEFT_Renamed + PT.GapWidth)

        If MsgSize > PT.ColumPosition(Clm + 1) Then
            '近似計算
            rest = Math.Ceiling((MsgSize - PT.ColumPosition(Clm + 1)) / msgFont.Size) + PT.GapWidth + 3
            If rest > pMsgText.Length Then rest = pMsgText.Length
            TmpMsgText = pMsgText.Substring(0, pMsgText.Length - rest) & "..."
        End If

        PRTTBL_OmitText = TmpMsgText
    End Function

    ''' <summary>
    ''' Example: x 100 with scale 1.2 gives 100 × 1.2 / 1.5 = 80; the Y axis divides by 1.3 instead.
    ''' </summary>
    Private Function prtGrpX(ByVal x As Single) As Single
        prtGrpX = CSng(x * prt_GrpScale_x / 1.5)
    End Function

    Private Function prtGrpY(ByVal y As Single) As Single
        prtGrpY = CSng(y * prt_GrpScale_y / 1.3)
    End Function

End Module
End Namespace
