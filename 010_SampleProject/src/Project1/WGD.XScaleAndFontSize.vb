' Draws the time-axis labels and grid lines and the Y-axis unit and tick labels of a waveform
' graph onto either a Bitmap or a device object that exposes Graphics. It also picks a font size
' at which the widest Y tick label fits beside the plot. GetFontSize gets a sample string of zeros
' from GetMemoriAnalogString, which asks GetScaleMaxLength how long the labels of each valid
' analog group would be; DrawYScale formats its labels with the same decimal rule. For a Bitmap,
' each routine creates its own Graphics and disposes it; a device's Graphics is used but left
' open.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace Project1
Partial Module WGD

    Private Sub scale_drawX(ByRef PRD As PRDev, ByRef MC As MesCond, ByRef WGD As WavGrpDat)
        Dim i As Double
        Dim sx0, x0 As Double
        Dim s As String
        Dim sy As Double
        Dim sx As Double
        Dim x1 As Double
        Dim g As Graphics
        Dim pen1 As New Pen(Color.Black)
        Dim font1 As Font
        Dim sf As Drawing.SizeF
        Dim br As New SolidBrush(Color.Black)
        'X座標軸描画
        font1 = New Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        ' A Bitmap needs a Graphics created here, which is disposed at the end; any other device
        ' supplies its own Graphics, which is not disposed.
        If TypeName(PRD.Dev) = "Bitmap" Then
            g = Graphics.FromImage(CType(PRD.Dev, Image))
        Else
            g = PRD.Dev.Graphics
        End If
        ' Int(0 / MultX) is always 0, so sx0 is the time at the left edge and sy the time at 1024
        ' plot units. For example, OffX=100, MultX=2, sample_time=1, sample_unit=0.001 gives
        ' sx0=100 and sy=(512+100)*1=612.
        sx0 = (VB.Int(0 / WGD.MultX) + VB.Int(WGD.OffX)) * MC.sample_time * MC.sample_unit * 1000
        sy = (VB.Int(1024 / WGD.MultX) + VB.Int(WGD.OffX)) * MC.sample_time * MC.sample_unit * 1000
        sx = sy - sx0
        ' The tick step comes from the visible span, so the loop starts at 0 and labels only the
        ' ticks past the left edge.
        i = GetMeMori(sx)
        For x1 = 0 To sy Step i
            If x1 > sx0 Then
                ' The label shows x1 / 1000, so with the example above x1=200 prints "0.2".
                s = Trim(x1 / 1000)
                ' This inverts the mapping used for sx0 and sy: x1=200 gives 200*2 - 100*2 = 200
                ' plot units from StartLine.
                x0 = (x1 / MC.sample_time / (MC.sample_unit * 1000) * WGD.MultX) - (WGD.OffX * WGD.MultX)
                sf = g.MeasureString(s.ToString, font1)
                ' A label is dropped once its centred left edge reaches 962 units past StartLine,
                ' which keeps it clear of the "[s]" unit drawn at 1002. The grid line below is
                ' still drawn.
                If WGD.StartLine + x0 - sf.Width / 2 < WGD.StartLine + 962 Then
                    g.DrawString(s.ToString, font1, br, grpX(WGD.StartLine + CInt(x0)) - sf.Width / 2, grpY(WGD.TopLine + 5))
                End If
                'グリットを描きます
                If TypeName(PRD.Dev) = "Bitmap" Then
                    pen1.Color = UTY_IntToColor(&H808080)
                    pen1.DashStyle = Drawing2D.DashStyle.Solid
                    g.DrawLine(pen1, grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine), grpX(WGD.StartLine + CInt(x0)), grpY(WGD.BotLine))
                Else
                    pen1.Color = Color.Black
                    pen1.DashStyle = Drawing2D.DashStyle.Dash
                    g.DrawLine(pen1, grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine), grpX(WGD.StartLine + CInt(x0)), grpY(WGD.BotLine))
                End If

                'デジタルが存在したら目盛りを長取っておく 2014.05.26 ライン１行追加 1８４０
                'VerDataの時はディジタルでも波形があるか
                If GetDigitalNum() > 0 Then
                    g.DrawLine(pen1, grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine), grpX(WGD.StartLine + CInt(x0)), grpY(WGD.BotLine))

                End If

                Dim DiNo As Short = GetDigitalNum()
                Dim half As Short = 2
                ' When digital channels exist, a dashed tick runs through the digital area from
                ' Analog2DigitalHeight downward. Its length is DigitalLastHeight plus one
                ' DigitalOneHeight per channel, and in the non-Bitmap branch the per-channel part
                ' is halved.
                If DiNo > 0 Then
                    If TypeName(PRD.Dev) = "Bitmap" Then
                        pen1.Color = UTY_IntToColor(&H808080)
                        pen1.DashStyle = Drawing2D.DashStyle.Dash
                        g.DrawLine(pen1, grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DiNo)))
                    Else

                        pen1.Color = Color.Black
                        pen1.DashStyle = Drawing2D.DashStyle.Dash
                        g.DrawLine(pen1, grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine + WGD.Analog2DigitalHeight), grpX(WGD.StartLine + CInt(x0)), grpY(WGD.TopLine + WGD.Analog2DigitalHeight + WGD.DigitalLastHeight + (WGD.DigitalOneHeight * DiNo) / half))
                    End If
                End If

            End If
        Next
        sf = g.MeasureString("[", font1)
        g.DrawString("[s]", font1, br, grpX(WGD.StartLine + 1002), grpY(WGD.TopLine + 5))
        font1.Dispose()
        br.Dispose()
        pen1.Dispose()
        ' The Graphics is disposed only when it was created from the Bitmap above.
        If TypeName(PRD.Dev) = "Bitmap" Then g.Dispose()
    End Sub
    ' Y方向目盛り表示
    ''' <summary>
    '''  Y方向目盛り表示
    ''' </summary>
    ''' <param name="PRD"></param>
    ''' <param name="WGD"> 波形グループ情報</param>
    ''' <remarks></remarks>
    Private Sub DrawYScale(ByRef PRD As PRDev, ByRef WGD As WavGrpDat)
        Dim i As Short
        Dim s As String
        Dim Font1 As New Font(PRD.Fontname, PRD.Fontsize, FontStyle.Regular)
        Dim g As Graphics
        If TypeName(PRD.Dev) = "Bitmap" Then
            g = Graphics.FromImage(CType(PRD.Dev, Image))
        Else
            g = PRD.Dev.Graphics()
        End If
        ' ユニット表示
        Dim sf As SizeF = g.MeasureString(WGD.YUnit, Font1)
        ' The unit text and the tick labels use the plot colour of the group.
        Using brUnit As New SolidBrush(UTY_IntToColor(WGD.ColPlot))
            g.DrawString(WGD.YUnit, Font1, brUnit, grpX(WGD.YUnitPosX), grpY(WGD.YUnitPosY))
        End Using
        ' Y スケール表示
        If WGD.ScaleDispSw <> 0 Then
            sf = g.MeasureString("0", Font1)
            ' Eleven labels are drawn, 50 units apart, centred on CentLine, each valued (i - OffY)
            ' * ScaleY. For example, OffY=1 and ScaleY=0.25 give 1.00 at the top (i=5).
            For i = -5 To 5
                Dim strFormat As String = "#0"
                ' The number of decimals follows ScaleY: with a "." separator, "0.25" has length 4
                ' and the separator at position 2, so "#0." is padded to length 5, giving "#0.00".
                If InStr(CStr(WGD.ScaleY), DecimalSeparator) > 0 Then
                    strFormat &= "."
                    strFormat = strFormat.PadRight(CStr(WGD.ScaleY).Length - InStr(CStr(WGD.ScaleY), DecimalSeparator) + 3, "0"c)
                End If
                Using brScale As New SolidBrush(UTY_IntToColor(WGD.ColPlot))
                    g.DrawString(Format((i - WGD.OffY) * WGD.ScaleY, strFormat), Font1, brScale, grpX(WGD.ScalePosX), grpY(WGD.CentLine - 50 * i) - sf.Height / 3)
                End Using
            Next
        End If
        Font1.Dispose()
        If TypeName(PRD.Dev) = "Bitmap" Then g.Dispose()
    End Sub
    ''' <summary>
    ''' データのフォントサイズを算出します
    ''' </summary>
    ''' <param name="WGD_WORK">波形グループ情報</param>
    ''' <param name="Dev">描画先</param>
    ''' <param name="DigitalNum">ディジタル数</param>
    ''' <returns>フォントサイズ</returns>
    ''' <remarks></remarks>
    Private Function GetFontSize(ByVal WGD_WORK() As WavGrpDat, ByVal Dev As Object, ByVal DigitalNum As Int16) As Single
        Dim g As Graphics
        Dim req_size, maxW, maxH As Single
        GetFontSize = 0
        req_size = 0.8
        Dim Font1 As Font = AppFonts.SelectFont(req_size, False)

        If TypeName(Dev) = "Bitmap" Then
            g = Graphics.FromImage(CType(Dev, Image))
            ' Width and height are scaled as shares of 14000 and 10000 units of the target. The
            ' width limit is the margin left of StartLine less 2 units; the height limit is half
            ' the analog-to-digital gap when digital channels exist, otherwise a tenth of the plot
            ' height.
            maxW = (WGD_WORK(0).StartLine - 2) * Dev.Width / 14000
            If DigitalNum > 0 Then
                maxH = (WGD_WORK(0).Analog2DigitalHeight / 2) * Dev.Height / 10000
            Else
                maxH = ((WGD_WORK(0).TopLine - WGD_WORK(0).BotLine) / 10) * Dev.Height / 10000
            End If
        Else
            g = Dev.Graphics
            maxW = (WGD_WORK(0).StartLine - GraphOffX - 2) * Dev.Graphics.VisibleClipBounds.Width / 14000
            If DigitalNum > 0 Then
                maxH = (WGD_WORK(0).Analog2DigitalHeight / 2) * Dev.Graphics.VisibleClipBounds.Height / 10000
            Else
                maxH = (((WGD_WORK(0).TopLine - WGD_WORK(0).BotLine) - GraphOffset) / 10) * Dev.Graphics.VisibleClipBounds.Height / 10000
            End If
        End If
        ' The sample string holds as many zeros as the widest expected Y label, so it measures the
        ' worst case.
        Dim s As String = GetMemoriAnalogString()

        ' Sizes are tried from largest to smallest (req_size/100 from 2.00 down to 0.01), and the
        ' first one whose measured string fits both limits ends the search.
        For req_size = 200 To 1 Step -1
            Font1 = AppFonts.SelectFont(req_size / 100, False)
            Dim sf As Drawing.SizeF = g.MeasureString(s, Font1)
            If maxH >= sf.Height AndAlso maxW >= sf.Width Then
                GetFontSize = req_size / 10
                Exit For
            End If
        Next
        If TypeName(Dev) = "Bitmap" Then g.Dispose()
        ' Mono's MeasureString reports at least 2 px of height even for the smallest sizes, so a
        ' small graph may find no fit: the smallest size tried is used then.
        If GetFontSize = 0 Then GetFontSize = 0.1
    End Function
    ''' <summary>
    ''' アナログのメモリの最長値を文字列で返す
    ''' </summary>
    ''' <returns></returns>
    Private Function GetMemoriAnalogString() As String
        Dim i, Mem As Integer
        Dim maxi As Short = -1
        Dim aryptr(6) As Short
        ' Only selected, visible analog items are measured; each one's result is stored in the
        ' aryptr slot returned by GetPlace for its signal number.
        For i = LBound(GLB_GrpMsrItm) To UBound(GLB_GrpMsrItm)
            If GLB_GrpMsrItm(i).Selected = True And GLB_GrpMsrItm(i).Visible = True And GLB_GrpMsrItm(i).Syurui = GrpMsrItmSyurui.AnalogSignal Then
                maxi = FrmGraph.GetPlace(GLB_GrpMsrItm(i).ShingouNo)
                For Mem = LBound(GLB_WaveMC.MesNo) To UBound(GLB_WaveMC.MesNo)
                    If GLB_GrpMsrItm(i).ShingouNo = GLB_WaveMC.MesNo(Mem) Then
                        If WGDAT(Mem).DataValid Then
                            aryptr(maxi) = GetScaleMaxLength(WGDAT(Mem))
                        End If
                        ' The search stops at the first matching MesNo even when its data is not
                        ' valid, which leaves that slot at 0.
                        Exit For
                    End If
                Next
            End If
        Next
        ' Slots 0 to 3 are compared, and the longest length is doubled. The string never drops
        ' below 12 zeros: a length of 5 gives 10 and stays at 12, while 7 gives 14 zeros.
        Dim MaxLen As Integer = Math.Max(Math.Max(aryptr(0), aryptr(3)), Math.Max(aryptr(1), aryptr(2))) * 2
        Dim strMemori As String = "000000000000"
        If MaxLen > 0 Then
            strMemori = strMemori.PadRight(MaxLen, "0"c)
        End If
        Return strMemori
    End Function
    ''' <summary>
    ''' Yスケールの最大長さを求めます
    ''' </summary>
    ''' <param name="WGD">波形グループデータ</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetScaleMaxLength(WGD As WavGrpDat) As Integer
        Dim i As Integer
        Dim sY As String = ""
        Dim maxL As Integer = 0
        Dim strFormat As String = "#0"
        If InStr(CStr(WGD.ScaleY), DecimalSeparator) > 0 Then
            strFormat &= "."
            strFormat = strFormat.PadRight(CStr(WGD.ScaleY).Length - InStr(CStr(WGD.ScaleY), DecimalSeparator) + 3, "0"c)
        End If
        ' Every label DrawYScale would print is formatted here with the same format string, so the
        ' returned length matches the longest drawn text, including any minus sign.
        For i = -5 To 5
            sY = Format((i - WGD.OffY) * WGD.ScaleY, strFormat)
            If sY.Length > maxL Then
                maxL = sY.Length
            End If
        Next
        Return maxL
    End Function
End Module
End Namespace
