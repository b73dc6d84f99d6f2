Option Strict Off
Option Explicit On
Namespace Project1
Module PRD

    Structure PRDev
        Dim Dev As Object ''印刷ビットマップ

        Dim DevCursorBefore As Object '保存前のキャーソル アイコン

        Dim CurrentX As Single
        Dim CurrentY As Single
        Dim WBPoint As Single  ''ポイント単位の印刷領域幅
        Dim WBPixel As Single  ''ピクセル単位の印刷領域幅
        Dim PrintOption As String ' 印刷オプション ("/PVIEW","/PRINTIMAGE")
        Dim PrevOrien As Short ''印刷方向 0:縦　-1：横
        Dim Fontname As String ''フォントロゴ
        Dim Fontoffset As Integer ''フォントオフセット
        Dim Fontsize As Single ''フォントサイズ(ポイント単位)
        Dim FontsizeH As Short '' ヘッダーサイズ
        Dim DevBoxBefore As Object '作画するPictureBoxの元の絵
    End Structure

    Public Const DEF_ENCORDTYPE As String = "UTF-16"

    Public pdoc As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Checks printer availability by setting Landscape on the shared pdoc to False, then True,
    ''' then back to its first value under On Error Resume Next; any error from these setters shows
    ''' the message and returns False.
    ''' </summary>
    Public Function PRD_PrinterReady() As Boolean ''プリンタ設定がされているか確認し、OK then True
        PRD_PrinterReady = False

        Err.Clear()

        On Error Resume Next
        Dim iwOrien As Short

        iwOrien = pdoc.DefaultPageSettings.Landscape
        pdoc.DefaultPageSettings.Landscape = False
        pdoc.DefaultPageSettings.Landscape = True
        pdoc.DefaultPageSettings.Landscape = iwOrien


        If Err.Number <> 0 Then

            MsgBox(rm.GetString("PRD_PRD_PRD_PrinterReady_UsePrinter").ToString, , rm.GetString("PRD_PRD_PRD_PrinterReady_Print").ToString)
            Err.Clear()

        Else
            PRD_PrinterReady = True

        End If

    End Function

    Private Sub PrnObjReset()
    End Sub

    ''' <summary>
    ''' Prepares PRD for drawing on Dev, either a Bitmap or an object exposing Graphics, and records
    ''' PrintOption, whose substrings steer each branch.
    ''' </summary>
    Public Sub PRD_Open(ByRef PRD As PRDev, ByRef Dev As Object, ByRef Dev_back As Object, ByRef W As Single, ByRef H As Single, ByRef PrintOption As String)
        Dim g As System.Drawing.Graphics

        If TypeName(Dev) = "Bitmap" Then
            g = System.Drawing.Graphics.FromImage(Dev)
        Else
            ' Dev is late-bound here, so any object with a Graphics property is accepted.
            g = Dev.Graphics
        End If

        PRD.PrintOption = PrintOption

        PRD.Dev = Dev
        PRD.DevCursorBefore = Dev_back

        '印刷情報設定　start
        If InStr(PRD.PrintOption, "/EDIT") = 0 Then

            If InStr(PRD.PrintOption, "/PRINTER") <> 0 Then  '既存の設定を読みこんでルックアップ

                PrnObjReset()

                ' The orientation saved here is what PRD_Close puts back, so a /PRINTER caller
                ' should pair this call with PRD_Close.
                PRD.PrevOrien = pdoc.DefaultPageSettings.Landscape
                pdoc.DefaultPageSettings.Landscape = True
            Else

                g.Clear(Color.White)

            End If
        End If

        PRD.WBPoint = g.VisibleClipBounds.Width

        PRD.Fontname = AppFonts.MiddleFont(False).Name
        PRD.Fontoffset = Math.Round(AppFonts.OffSet(JPNCulture), 0, MidpointRounding.AwayFromZero)

        If InStr(PRD.PrintOption, "/PRINTER") <> 0 Then
            ' Font size follows the visible width; for example, a width of 800 gives 10 with
            ' /PRINTER (800/80) and FontsizeH 16 (800/50), or 11 otherwise (800/70 = 11.43,
            ' rounded).
            PRD.Fontsize = Math.Round(PRD.WBPoint / 80, 0, MidpointRounding.AwayFromZero)

            PRD.FontsizeH = Math.Round(PRD.WBPoint / 50, 0, MidpointRounding.AwayFromZero)
        Else
            PRD.Fontsize = Math.Round(PRD.WBPoint / 70, 0, MidpointRounding.AwayFromZero)
        End If

        '印刷情報設定　end

        PRD.WBPixel = g.VisibleClipBounds.Width
        ' Only the Graphics made here from a Bitmap is disposed; the one taken from Dev.Graphics
        ' stays with Dev.
        If TypeName(Dev) = "Bitmap" Then g.Dispose()

        PRD.CurrentX = 1
        PRD.CurrentY = 1

    End Sub
    Public Sub PRD_SetDevBoxBefore(ByRef PRD As PRDev, ByRef Dev As Object)
        PRD.DevBoxBefore = Dev
    End Sub

    Public Sub PRD_Close(ByRef PRD As PRDev)
        If InStr(PRD.PrintOption, "/PRINTER") <> 0 Then
            pdoc.DefaultPageSettings.Landscape = PRD.PrevOrien
        End If
    End Sub

    Public Sub PRD_LineWidth(ByRef PRD As PRDev, ByVal W As Single)
        Dim W1 As Single

        W1 = PRD.WBPixel * W / 10000
    End Sub

    ''' <summary>
    ''' S is in ten-thousandths of WBPoint; for example, WBPoint 800 and S 125 give 10, and any
    ''' result below 1 becomes 1.
    ''' </summary>
    Public Sub PRD_FontSize(ByRef PRD As PRDev, ByVal S As Single)
        Dim S1 As Single

        S1 = PRD.WBPoint * S / 10000
        If S1 < 1 Then S1 = 1
        PRD.Fontsize = S1
    End Sub

    ''' <summary>
    ''' R scales a base size with no rounding; for example, WBPoint 800 and R 1.5 give 12 with
    ''' /PRINTER, and 800/70*1.5 = 17.14 otherwise.
    ''' </summary>
    Public Sub PRD_FontSize2(ByRef PRD As PRDev, ByVal R As Single)
        Dim S1 As Single

        'デバイスがプリンタの時だけ、フォントの縮小を行う
        If InStr(PRD.PrintOption, "/PRINTER") <> 0 Then
            S1 = PRD.WBPoint / 100 * R
        Else
            S1 = PRD.WBPoint / 70 * R
        End If

        If S1 < 1 Then S1 = 1
        PRD.Fontsize = S1
    End Sub

End Module
End Namespace
