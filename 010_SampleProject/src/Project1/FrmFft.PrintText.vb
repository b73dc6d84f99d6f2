Option Strict Off
Option Explicit On

Imports System.Drawing.Printing

Namespace Project1
Partial Friend Class FrmFft

    '測定モード（RadioMode の表示文字）
    Private strMode As String = ""

    '印刷ヘッダ：表題と機種／測定日時
    Private Sub DrawHeaderText(ByRef pic As Object, ByRef Size As Single)
        ' The cast means these routines can only be called from a print-page handler, because any
        ' other object for pic fails the cast.
        Dim g As Graphics = CType(pic, PrintPageEventArgs).Graphics
        ' Font size follows the vertical print scale but never drops below 1 pixel. For example, a
        ' scale of 0.5 gives 70 pixels for the title.
        Dim fnt As New Font(GGD.FontName, Math.Max(1.0F, 140 * Grp.GrpScale_y), FontStyle.Underline, GraphicsUnit.Pixel)
        Dim fnt2 As New Font(GGD.FontName, Math.Max(1.0F, 100 * Grp.GrpScale_y), FontStyle.Regular, GraphicsUnit.Pixel)
        g.DrawString(rm.GetString("FrequencyCharacteristics"), fnt, Brushes.Black, Grp.grpX(GGD.LEFT_Renamed), Grp.grpY(100))
        g.DrawString(uty.UTY_AstToNul(GLB_KiSyuMei) & "  /  " & GLB_GraphMesureDate.ToString("G"), fnt2, Brushes.Black, Grp.grpX(GGD.LEFT_Renamed), Grp.grpY(300))
        ' Size hands the detail font's height back to the caller.
        Size = fnt2.Height
    End Sub

    '印刷：測定条件
    Private Sub DrawTrigFFTText(ByRef pic As Object, ByRef Size As Single)
        Dim g As Graphics = CType(pic, PrintPageEventArgs).Graphics
        Dim fnt As New Font(GGD.FontName, Math.Max(1.0F, 100 * Grp.GrpScale_y), FontStyle.Regular, GraphicsUnit.Pixel)
        ' strMode starts empty, so this line prints nothing until the mode text has been set.
        g.DrawString(strMode, fnt, Brushes.Black, Grp.grpX(GGD.LEFT_Renamed), Grp.grpY(450))
    End Sub

    '印刷：コメント（位相グラフの下）
    Private Sub DrawCommentFFT(ByRef pic As Object, ByRef Size As Single)
        Dim g As Graphics = CType(pic, PrintPageEventArgs).Graphics
        Dim fnt As New Font(GGD.FontName, Math.Max(1.0F, 100 * Grp.GrpScale_y), FontStyle.Regular, GraphicsUnit.Pixel)
        ' Comment lines start 400 graph units below the bottom edge of the phase graph.
        Dim y As Single = Grp.grpY(PGD.Top + PGD.Height + 400)
        If Not PGD.ShowComment OrElse PGD.comment Is Nothing Then Exit Sub
        For Each c As String In PGD.comment
            ' Blank entries are skipped without moving y down, so they leave no gap.
            If c <> "" Then
                g.DrawString(c, fnt, Brushes.Black, Grp.grpX(GGD.LEFT_Renamed), y)
                y += fnt.Height
            End If
        Next
    End Sub

End Class
End Namespace
