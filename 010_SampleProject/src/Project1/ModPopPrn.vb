' Prints the step table and the 16- and 32-bit parameter lists through the shared print document
' pdoc, as one print job. POP_PrintParam reads which sections were requested, picks the first one
' and starts printing. pdoc_PrintPage then runs once per page: it sets up the layout, draws the
' page for the current section, and uses the module-level page and count fields to continue that
' section or move on to the next. The section order is always step, then pop16, then pop32.
' pdoc_QueryPageSettings switches pages between landscape and portrait as the section changes.
Imports System.Drawing.Printing
Namespace Project1
Module ModPopPrn
    ''' <summary>
    ''' Table layout for the main grid; every page routine reads its columns and row settings from
    ''' here.
    ''' </summary>
    Dim PT As PrtTbl.TypePrtTbl
    ''' <summary>
    ''' Table layout for the single-column title row drawn near the top of each page.
    ''' </summary>
    Dim TT As PrtTbl.TypePrtTbl
    ''' <summary>
    ''' Table layout for the six text lines (model name and five comments) placed at Top 1070, low
    ''' on the page.
    ''' </summary>
    Dim CT As PrtTbl.TypePrtTbl

    ''' <summary>
    ''' Step range requested by the caller; the step pages count rows from prinStepFrom.
    ''' </summary>
    Dim prinStepFrom As Short
    Dim prinStepto As Short

    ''' <summary>
    ''' Zero-based page number within the current section; reset to 0 whenever a new section begins.
    ''' </summary>
    Dim prinPage As Short = 0
    ''' <summary>
    ''' Rows or entries already printed in the current section: 32 per step page, 64 per parameter
    ''' page.
    ''' </summary>
    Dim prinCount As Short = 0

    ''' <summary>
    ''' Section now being printed: "step", "pop16" or "pop32"; an empty value makes pdoc_PrintPage
    ''' draw nothing.
    ''' </summary>
    Dim prinMode As String = ""
    ''' <summary>
    ''' Which sections were requested, set from the PrintItems text; pdoc_PrintPage checks them to
    ''' chain one section to the next.
    ''' </summary>
    Dim print_step As Boolean = False
    Dim print_pop16 As Boolean = False
    Dim print_pop32 As Boolean = False

    ''' <summary>
    ''' Sets up the layout for an eight-column step page. pdoc_PrintPage passes the module-level PT,
    ''' TT and CT ByRef, so these settings are written to the shared fields that the page routines
    ''' read. It also calls Initialize on each table, which POP_InitPrint does not do.
    ''' </summary>
    Private Sub POP_InitStep(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef PT As PrtTbl.TypePrtTbl, ByRef TT As PrtTbl.TypePrtTbl, ByRef CT As PrtTbl.TypePrtTbl)

        'List面 (Gosub WakuLine)
        PT.Initialize()
        PT.WakuCol = 0
        PT.Top = 200
        PT.LEFT_Renamed = 5
        PT.LineHeight = 25
        PT.ColumCount = 8
        PT.GapWidth = 4
        ' Nine positions mark the edges of eight columns; for example, the comment column runs
        ' from 470 to 800.
        PT.ColumPosition(0) = 0
        PT.ColumPosition(1) = 50
        PT.ColumPosition(2) = 110
        PT.ColumPosition(3) = 230
        PT.ColumPosition(4) = 290
        PT.ColumPosition(5) = 350
        PT.ColumPosition(6) = 410
        PT.ColumPosition(7) = 470
        PT.ColumPosition(8) = 800

        'Column Header
        PT.ColumHeader(0) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Number").ToString
        PT.ColumHeader(1) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Mode").ToString
        PT.ColumHeader(2) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_PosTime").ToString
        PT.ColumHeader(3) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Speed").ToString
        PT.ColumHeader(4) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Acc").ToString
        PT.ColumHeader(5) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Dec").ToString
        PT.ColumHeader(6) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Block").ToString
        PT.ColumHeader(7) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Comment").ToString

        'ヘッダ及びボディ水平位置
        PT.ColumAlign(0) = 1
        ' Alignment codes for columns 0 to 7; only the position column uses 2 and only the comment
        ' column uses 3.
        PT.ColumAlign(1) = 1
        PT.ColumAlign(2) = 2
        PT.ColumAlign(3) = 1
        PT.ColumAlign(4) = 1
        PT.ColumAlign(5) = 1
        PT.ColumAlign(6) = 1
        PT.ColumAlign(7) = 3
        PT.FontName = AppFonts.MiddleFont(False).Name


        'タイトル
        TT.Initialize()
        ' ColumCount is 1, so only the span from 100 to 900 is used for the title text.
        TT.WakuCol = 0
        TT.Top = 50
        TT.LEFT_Renamed = 0
        TT.LineHeight = 100
        TT.ColumCount = 1
        TT.GapWidth = 4
        TT.ColumPosition(0) = 100
        TT.ColumPosition(1) = 900
        TT.ColumPosition(2) = 1000
        TT.FontName = AppFonts.MiddleFont(False).Name

        CT.Initialize()
        CT.WakuCol = 0
        CT.Top = 1070
        CT.LEFT_Renamed = 0
        CT.LineHeight = 30
        CT.ColumCount = 1
        CT.GapWidth = 4
        CT.ColumPosition(0) = 100
        CT.ColumPosition(1) = 900
        CT.ColumPosition(2) = 1000
        CT.FontName = AppFonts.MiddleFont(False).Name

        ' Each table goes through PRTTBL_Init with the page event before its font sizes are
        ' assigned below.
        PRTTBL_Init(ev, CT)
        PRTTBL_Init(ev, TT)
        PRTTBL_Init(ev, PT)

        ' Font sizes are set after PRTTBL_Init, so these are the values in place when the page is
        ' drawn.
        TT.FontSize = 255
        PT.FontSize = 81
        CT.FontSize = 85
    End Sub

    ''' <summary>
    ''' Draws one step page: the six CT lines, the title, then 32 grid rows starting at step Page*32
    ''' + StepFrom.
    ''' </summary>
    Private Sub POP_PrintPageStp(ByRef g As System.Drawing.Graphics, ByRef Page As Short, ByRef StepFrom As Short, ByRef StepTo As Short)
        Dim i As Short
        Dim j As Short
        Dim s As String

        ' The model name and the five GLB_Comment(3, n) texts go into CT rows 0 to 5, one row at a
        ' time, reusing ColumContent(0).
        CT.ColumContent(0) = rm.GetString("ModelNameColon").ToString & UTY_AstToNul(GLB_KiSyuMei)
        PT_SymbolC(g, CT, 0, 0)
        CT.ColumContent(0) = GLB_Comment(3, 0)
        PT_SymbolC(g, CT, 0, 1)
        CT.ColumContent(0) = GLB_Comment(3, 1)
        PT_SymbolC(g, CT, 0, 2)
        CT.ColumContent(0) = GLB_Comment(3, 2)
        PT_SymbolC(g, CT, 0, 3)
        CT.ColumContent(0) = GLB_Comment(3, 3)
        PT_SymbolC(g, CT, 0, 4)
        CT.ColumContent(0) = GLB_Comment(3, 4)
        PT_SymbolC(g, CT, 0, 5)

        'Titleの設定
        s = rm.GetString("ModPopPrn_ModPopPrn_POP_PrintPageStp_ListStep").ToString
        TT.LEFT_Renamed = 0
        TT.ColumContent(0) = s
        PT_SymbolC(g, TT, 0, 0)

        ' Moves the grid right to 80; POP_InitStep set it to 5.
        PT.LEFT_Renamed = 80
        PRTTBL_Header(g, PT, 0)

        For i = 0 To 31
            ' The step index this row shows. For example, StepFrom=5 and Page=1 give j=37 for the
            ' first row (i=0).
            j = Page * 32 + StepFrom + i

            ' Rows past the last step or past StepTo stay in the grid as blank lines, so every
            ' page keeps 32 rows.
            If j >= GLB_PopStepCount Or j > StepTo Then
                PT.ColumContent(0) = ""
                PT.ColumContent(1) = ""
                PT.ColumContent(2) = ""
                PT.ColumContent(3) = ""
                PT.ColumContent(4) = ""
                PT.ColumContent(5) = ""
                PT.ColumContent(6) = ""
                PT.ColumContent(7) = ""
            Else
                PT.ColumContent(0) = UTY_Hex2(j)
                ' Each cell except position and comment is the Name of the GLB_PopCmb entry
                ' indexed by that step's field.
                PT.ColumContent(1) = GLB_PopCmb(POPCMB_MOD, GLB_PopStep(j).PosMod).Name
                PT.ColumContent(2) = Str(GLB_PopStep(j).Pos)
                PT.ColumContent(3) = GLB_PopCmb(POPCMB_VEL, GLB_PopStep(j).Vel).Name
                PT.ColumContent(4) = GLB_PopCmb(POPCMB_ACC, GLB_PopStep(j).Acc).Name
                PT.ColumContent(5) = GLB_PopCmb(POPCMB_DEC, GLB_PopStep(j).Dec).Name
                PT.ColumContent(6) = GLB_PopCmb(POPCMB_BLK, GLB_PopStep(j).Blk).Name
                PT.ColumContent(7) = GLB_PopStep(j).Cmt
            End If
            PRTTBL_line(g, PT, i + 1)
        Next  'コラム分ループ

        ' After the loop i is 32, so the closing call gets 33: the line just below the last row
        ' (rows 1 to 32).
        PRTTBL_Futa(g, PT, i + 1)

    End Sub

    ''' <summary>
    ''' Draws one page of the 16-bit parameter list as two side-by-side blocks of 32 entries, 64 per
    ''' page.
    ''' </summary>
    Private Sub POP_PrintPagePrm16(ByRef g As System.Drawing.Graphics, ByRef Page As Short)
        Dim i As Short
        Dim s As String

        CT.ColumContent(0) = rm.GetString("ModelNameColon").ToString & UTY_AstToNul(GLB_KiSyuMei)
        PT_SymbolC(g, CT, 0, 0)
        CT.ColumContent(0) = GLB_Comment(3, 0)
        PT_SymbolC(g, CT, 0, 1)
        CT.ColumContent(0) = GLB_Comment(3, 1)
        PT_SymbolC(g, CT, 0, 2)
        CT.ColumContent(0) = GLB_Comment(3, 2)
        PT_SymbolC(g, CT, 0, 3)
        CT.ColumContent(0) = GLB_Comment(3, 3)
        PT_SymbolC(g, CT, 0, 4)
        CT.ColumContent(0) = GLB_Comment(3, 4)
        PT_SymbolC(g, CT, 0, 5)

        'Titleの設定
        s = rm.GetString("ModPopPrn_ModPopPrn_POP_PrintPagePrm16_16List").ToString
        TT.LEFT_Renamed = 0
        TT.ColumContent(0) = s
        PT_SymbolC(g, TT, 0, 0)

        PT.LEFT_Renamed = 80
        PRTTBL_Header(g, PT, 0)

        For i = 0 To 31
            ' Left block holds entries Page*64 to Page*64+31. For example, page 1 covers entries
            ' 64 to 95, and entries at or beyond GLB_PopParam16Count print blank.
            If i + Page * 64 >= GLB_PopParam16Count Then
                PT.ColumContent(0) = ""
                PT.ColumContent(1) = ""
                PT.ColumContent(2) = ""
            Else
                PT.ColumContent(0) = UTY_Hex2(i + Page * 64)
                PT.ColumContent(1) = GLB_PopParam16(i + Page * 64).Name
                PT.ColumContent(2) = Str(GLB_PopParam16(i + Page * 64).Value)
            End If
            PRTTBL_line(g, PT, i + 1)
        Next  'コラム分ループ

        PRTTBL_Futa(g, PT, i + 1)


        ' Right block starts at 530 and holds entries Page*64+32 to Page*64+63, such as 96 to 127
        ' on page 1.
        PT.LEFT_Renamed = 490 + 40
        PRTTBL_Header(g, PT, 0)

        For i = 0 To 31
            If 32 + i + Page * 64 >= GLB_PopParam16Count Then
                PT.ColumContent(0) = ""
                PT.ColumContent(1) = ""
                PT.ColumContent(2) = ""
            Else
                PT.ColumContent(0) = UTY_Hex2(i + 32 + Page * 64)
                PT.ColumContent(1) = GLB_PopParam16(i + 32 + Page * 64).Name
                PT.ColumContent(2) = Str(GLB_PopParam16(i + 32 + Page * 64).Value)
            End If
            PRTTBL_line(g, PT, i + 1)
        Next  'コラム分ループ

        PRTTBL_Futa(g, PT, i + 1)

    End Sub

    ''' <summary>
    ''' Same two-block layout as POP_PrintPagePrm16, but reads GLB_PopParam32 and
    ''' GLB_PopParam32Count.
    ''' </summary>
    Private Sub POP_PrintPagePrm32(ByRef g As System.Drawing.Graphics, ByRef Page As Short)
        Dim i As Short
        Dim s As String

        CT.ColumContent(0) = rm.GetString("ModelNameColon").ToString & UTY_AstToNul(GLB_KiSyuMei)
        PT_SymbolC(g, CT, 0, 0)
        CT.ColumContent(0) = GLB_Comment(3, 0)
        PT_SymbolC(g, CT, 0, 1)
        CT.ColumContent(0) = GLB_Comment(3, 1)
        PT_SymbolC(g, CT, 0, 2)
        CT.ColumContent(0) = GLB_Comment(3, 2)
        PT_SymbolC(g, CT, 0, 3)
        CT.ColumContent(0) = GLB_Comment(3, 3)
        PT_SymbolC(g, CT, 0, 4)
        CT.ColumContent(0) = GLB_Comment(3, 4)
        PT_SymbolC(g, CT, 0, 5)

        'Titleの設定
        s = rm.GetString("ModPopPrn_ModPopPrn_POP_PrintPagePrm32_32List").ToString
        TT.LEFT_Renamed = 0
        TT.ColumContent(0) = s
        PT_SymbolC(g, TT, 0, 0)

        PT.LEFT_Renamed = 80
        PRTTBL_Header(g, PT, 0)

        For i = 0 To 31
            If i + Page * 64 >= GLB_PopParam32Count Then
                PT.ColumContent(0) = ""
                PT.ColumContent(1) = ""
                PT.ColumContent(2) = ""
            Else
                PT.ColumContent(0) = UTY_Hex2(i + Page * 64)
                PT.ColumContent(1) = GLB_PopParam32(i + Page * 64).Name
                PT.ColumContent(2) = Str(GLB_PopParam32(i + Page * 64).Value)
            End If
            PRTTBL_line(g, PT, i + 1)
        Next  'コラム分ループ

        PRTTBL_Futa(g, PT, i + 1)


        PT.LEFT_Renamed = 490 + 40
        PRTTBL_Header(g, PT, 0)

        For i = 0 To 31
            ' The right block's blank-row test adds the 32-entry offset, matching the index used
            ' below.
            If 32 + i + Page * 64 >= GLB_PopParam32Count Then
                PT.ColumContent(0) = ""
                PT.ColumContent(1) = ""
                PT.ColumContent(2) = ""
            Else
                PT.ColumContent(0) = UTY_Hex2(i + 32 + Page * 64)
                PT.ColumContent(1) = GLB_PopParam32(i + 32 + Page * 64).Name
                PT.ColumContent(2) = Str(GLB_PopParam32(i + 32 + Page * 64).Value)
            End If
            PRTTBL_line(g, PT, i + 1)
        Next  'コラム分ループ

        PRTTBL_Futa(g, PT, i + 1)

    End Sub

    ''' <summary>
    ''' Changes the layout to three columns for the parameter pages. It does not call Initialize, so
    ''' any PT, TT or CT fields it does not set keep the values from POP_InitStep, which
    ''' pdoc_PrintPage always calls first.
    ''' </summary>
    Private Sub POP_InitPrint(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef PT As PrtTbl.TypePrtTbl, ByRef TT As PrtTbl.TypePrtTbl, ByRef CT As PrtTbl.TypePrtTbl)

        'List面 (Gosub WakuLine)

        PT.WakuCol = 0
        PT.Top = 200
        PT.LEFT_Renamed = 5
        PT.LineHeight = 25
        PT.ColumCount = 3
        PT.GapWidth = 4
        PT.ColumPosition(0) = 0

        ' Four positions mark the edges of three columns: number 0 to 60, name 60 to 350, value
        ' 350 to 430.
        PT.ColumPosition(1) = 60
        PT.ColumPosition(2) = 350
        PT.ColumPosition(3) = 430


        'Column Header
        PT.ColumHeader(0) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitStep_Number").ToString
        PT.ColumHeader(1) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Param").ToString
        PT.ColumHeader(2) = rm.GetString("ModPopPrn_ModPopPrn_POP_InitPrint_Setting").ToString

        PT.ColumAlign(0) = 1
        PT.ColumAlign(1) = 3
        PT.ColumAlign(2) = 2
        PT.FontName = AppFonts.MiddleFont(False).Name

        'タイトル
        TT.WakuCol = 0
        TT.Top = 50
        TT.LEFT_Renamed = 0
        TT.LineHeight = 100
        TT.ColumCount = 1
        TT.GapWidth = 4
        TT.ColumPosition(0) = 100
        TT.ColumPosition(1) = 900
        TT.ColumPosition(2) = 1000
        TT.FontName = AppFonts.MiddleFont(False).Name

        CT.WakuCol = 0
        CT.Top = 1070
        CT.LEFT_Renamed = 0
        CT.LineHeight = 30
        CT.ColumCount = 1
        CT.GapWidth = 4
        CT.ColumPosition(0) = 100
        CT.ColumPosition(1) = 900
        CT.ColumPosition(2) = 1000
        CT.FontName = AppFonts.MiddleFont(False).Name
        PRTTBL_Init(ev, CT)
        PRTTBL_Init(ev, TT)
        PRTTBL_Init(ev, PT)

        ' These sizes are larger than the step-page sizes, as with the sizes in POP_InitStep.
        TT.FontSize = 340
        PT.FontSize = 102
        CT.FontSize = 122

    End Sub

    ''' <summary>
    ''' PrintItems is matched by substring, so a value such as "step,pop32" selects two sections.
    ''' Only one Print call is made; later sections are reached through HasMorePages in
    ''' pdoc_PrintPage. If no keyword matches, nothing is printed.
    ''' </summary>
    Public Sub POP_PrintParam(ByRef PrintItems As String, ByRef StepFrom As Short, ByRef StepTo As Short)
        Try
            ' The handlers are attached for this call only and removed in Finally, so repeated
            ' calls do not stack duplicate handlers.
            AddHandler pdoc.PrintPage, AddressOf pdoc_PrintPage
            AddHandler pdoc.QueryPageSettings, AddressOf pdoc_QueryPageSettings

            prinStepFrom = StepFrom
            prinStepto = StepTo

            ' Resets all paging state, since the pop32 branch ends without clearing prinPage or
            ' prinCount.
            prinPage = 0
            prinMode = ""
            print_step = False
            print_pop16 = False
            print_pop32 = False
            prinCount = 0

            If InStr(PrintItems, "step") <> 0 Then print_step = True

            If InStr(PrintItems, "pop16") <> 0 Then print_pop16 = True
            If InStr(PrintItems, "pop32") <> 0 Then print_pop32 = True

            ' Only the first requested section is chosen here; the others follow in the fixed
            ' order step, pop16, pop32.
            If print_step = True Then
                prinMode = "step"
                pdoc.Print()
            ElseIf print_pop16 = True Then
                prinMode = "pop16"
                pdoc.Print()
            ElseIf print_pop32 = True Then
                prinMode = "pop32"
                pdoc.Print()
            End If
        Catch ex As Exception
            ' Any failure while setting up or printing is shown as the full exception text rather
            ' than raised to the caller.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, rm.GetString("ModPopPrn_ModPopPrn_POP_PrintParam_PrintFail").ToString)
        Finally
            RemoveHandler pdoc.PrintPage, AddressOf pdoc_PrintPage
            RemoveHandler pdoc.QueryPageSettings, AddressOf pdoc_QueryPageSettings
        End Try
    End Sub

    ''' <summary>
    ''' Raised before each page, so pages turn landscape for the wide step table and return to
    ''' portrait once prinMode moves on.
    ''' </summary>
    Private Sub pdoc_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs)
        If prinMode = "step" Then
            e.PageSettings.Landscape = True
        Else
            e.PageSettings.Landscape = False
        End If
    End Sub

    Private Sub pdoc_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        ' Runs on every page, so its Initialize calls reset the tables before the parameter
        ' branches change them with POP_InitPrint.
        POP_InitStep(ev, PT, TT, CT)

        Select Case prinMode
            Case "step"
                POP_PrintPageStp(ev.Graphics, prinPage, prinStepFrom, prinStepto)
                ' Counts rows printed in this section; the counts for Page*32 indexing in
                ' POP_PrintPageStp follow from this.
                prinCount += 32
                ' The step section ends when 32 rows per page have covered the requested range or
                ' reached the end of the step table. For example, StepFrom=0 and StepTo=40 give a range of 41,
                ' so page 0 (count 32) continues and page 1 (count 64) ends.
                If prinCount >= prinStepto - prinStepFrom + 1 Or prinStepFrom + prinCount >= GLB_PopStepCount Then
                    prinCount = 0
                    prinPage = 0
                    If print_pop16 Then
                        prinMode = "pop16"
                        ev.HasMorePages = True
                    ElseIf print_pop32 Then
                        prinMode = "pop32"
                        ev.HasMorePages = True
                    Else
                        ev.HasMorePages = False
                    End If
                Else
                    prinPage += 1
                    ev.HasMorePages = True
                End If
            Case "pop16"
                POP_InitPrint(ev, PT, TT, CT)

                POP_PrintPagePrm16(ev.Graphics, prinPage)

                prinCount += 64
                ' For example, with 70 entries, page 0 brings the count to 64 and the section
                ' continues; page 1 brings it to 128 and the section ends.
                If prinCount >= GLB_PopParam16Count Then
                    prinCount = 0
                    prinPage = 0
                    ' Switching prinMode with HasMorePages True makes the next page start the
                    ' pop32 section within the same print job.
                    If print_pop32 Then
                        prinMode = "pop32"
                        ev.HasMorePages = True
                    Else
                        ev.HasMorePages = False
                    End If
                Else
                    prinPage += 1
                    ev.HasMorePages = True
                End If
            Case "pop32"
                POP_InitPrint(ev, PT, TT, CT)
                POP_PrintPagePrm32(ev.Graphics, prinPage)
                prinCount += 64
                ' Last section in the chain, so the job ends here without clearing prinPage or
                ' prinCount; POP_PrintParam clears them on the next call.
                If prinCount >= GLB_PopParam32Count Then
                    ev.HasMorePages = False
                Else
                    prinPage += 1
                    ev.HasMorePages = True
                End If

            ' An unknown mode draws nothing and leaves HasMorePages at its default of False, which
            ' ends the job.
            Case Else
                Exit Sub
        End Select

    End Sub

End Module
End Namespace
