' Lets the user move measurement items between a candidate grid and a selected grid, while a
' one-row bar grid shows how many signal bits the selection uses. On load, the Selected flag of
' each visible item in Glb0.GLB_GrpMsrItm is copied into a private Boolean array indexed the same
' way. Each move button edits only that array and then calls DispGrid and DispSingouSize, in that
' order, to rebuild both lists and the bar. CmdOK writes the array back to the global items and
' sets Glb0.GLB_OK to -1. Cancel leaves the global items untouched and GLB_OK at the 0 set on
' load.
Namespace Project1
Friend Class FrmGraphSelect

    Private Const STARTROWINDEX As Integer = 0
    Private Const STARTCOLINDEX As Integer = 1
    ''' <summary>
    ''' Working copy of each item's Selected flag, kept parallel by index to Glb0.GLB_GrpMsrItm.
    ''' DispGrid, GetShingouSizeSum and CmdOk all read it. The global flags change only when OK is
    ''' pressed.
    ''' </summary>
    Private PVT_GrpMsrItm_Selected() As Boolean
    Private oldListRowIndex As Integer = 0
    Private oldListColIndex As Integer = 1
    Private oldSelectRowIndex As Integer = 0
    Private oldSelectColIndex As Integer = 1
    Private notSelectstyle As New DataGridViewCellStyle
    Private normalStyle As New DataGridViewCellStyle

    Private Loading As Boolean = False

    Dim Hyouji As Boolean = False


    Private Sub FrmGraphSelect_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), System.Drawing.Icon)
        Font = AppFonts.MiddleFont(False)

        Loading = True

        Dim i As Short
        Dim dc As New DataGridViewCellStyle()

        dc.BackColor = System.Drawing.SystemColors.Control
        dc.ForeColor = System.Drawing.SystemColors.ControlText
        dc.SelectionBackColor = System.Drawing.SystemColors.Control
        dc.SelectionForeColor = System.Drawing.SystemColors.ControlText

        ' Candidate grid: column 0 holds the short name, column 1 the signal size, and column 2
        ' the signal number, which is hidden.
        With Me.Measuring_List
            .ColumnHeadersDefaultCellStyle = dc
            ''OCX5用
            .ColumnCount = 3
            .RowCount = Glb0.GLB_GrpMsrItmCount
            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            ''OCX5用
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = True

            ''OCX5用
            .Columns.Item(0).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKouho").ToString '測定候補
            .Columns.Item(0).Width = CInt(.Width * 0.55)
            .Columns.Item(1).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_ShingouSize").ToString '信号サイズ
            .Columns.Item(1).Width = CInt(.Width * 0.28)
            .Columns.Item(2).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_ShingouNo").ToString '信号番号
            .Columns.Item(2).Width = CInt(.Width * 0.28)
            ' The hidden signal number is the key that cmdRight_Click and cmdLeft_Click use to
            ' find a row's item in Glb0.GLB_GrpMsrItm, because row positions do not match array
            ' indexes.
            .Columns.Item(2).Visible = False '信号番号
            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            ' Whole-row, multi-row selection lets several items move in one click, since the move
            ' handlers test Rows(i).Selected on every row.
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = True


        End With

        ' Selected grid, set up the same way as the candidate grid so that both can be filled by
        ' the same code in DispGrid.
        With Me.Measuring_Select
            .ColumnHeadersDefaultCellStyle = dc

            ''OCX5用
            .ColumnCount = 3
            .RowCount = Glb0.GLB_GrpMsrItmCount

            .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = "" ''OCX信号設定は"Ch"
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
            .RowHeadersWidth = CInt(.Width * 0.05)
            .RowHeadersVisible = True

            ''OCX5用
            .Columns.Item(0).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_SokuteiKoumoku").ToString '測定項目
            .Columns.Item(0).Width = CInt(.Width * 0.55)
            .Columns.Item(1).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_ShingouSize").ToString '信号サイズ
            .Columns.Item(1).Width = CInt(.Width * 0.28)
            .Columns.Item(2).Name = rm.GetString("FrmGraphSelect_FrmGraphSelect_ShingouNo").ToString '信号番号
            .Columns.Item(2).Width = CInt(.Width * 0.28)
            .Columns.Item(2).Visible = False '信号番号
            .Columns.Item(0).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(1).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns.Item(2).SortMode = DataGridViewColumnSortMode.NotSortable
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = True
        End With

        Me.Label2.Text = "Max:" & Glb0.GLB_SigMaxBit.ToString

        ' Bit bar: one disabled row with one column per available signal bit. It only displays
        ' colours painted by DispSingouSize.
        With Me.Measuring_Size
            .ColumnCount = Glb0.GLB_SigMaxBit
            .RowCount = 1
            .RowHeadersVisible = False
            .ColumnHeadersVisible = False
            .Enabled = False
            .Rows(0).Height = CInt(.Height - 0.6) ''1につぶれる場合あり?
            For col As Integer = 0 To .ColumnCount - 1
                ' Each column gets an equal share of the bar width. For example, a width of 320
                ' with GLB_SigMaxBit = 32 gives columns 10 wide.
                .Columns(col).Width = CInt(.Width / Glb0.GLB_SigMaxBit)
                .Columns(col).Resizable = Windows.Forms.DataGridViewTriState.False
            Next
            .ClearSelection()
        End With

        With Me.notSelectstyle
            .SelectionBackColor = Color.WhiteSmoke
            .SelectionForeColor = Color.Black
            .BackColor = Color.WhiteSmoke
            .ForeColor = Color.Black
        End With

        With Me.normalStyle
            .SelectionBackColor = Color.Empty
            .SelectionForeColor = Color.Empty
            .BackColor = Color.Empty
            .ForeColor = Color.Empty
        End With

        ReDim PVT_GrpMsrItm_Selected(UBound(Glb0.GLB_GrpMsrItm))
        For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            ' Hidden items start unselected, so they never appear in either grid and add nothing
            ' to the size sum. CmdOk also writes False back for them.
            If Glb0.GLB_GrpMsrItm(i).Visible Then ''表示対象のみ
                ''Boolean重複あり
                PVT_GrpMsrItm_Selected(i) = Glb0.GLB_GrpMsrItm(i).Selected
            Else
                PVT_GrpMsrItm_Selected(i) = False
            End If
        Next

        ' DispGrid must run before DispSingouSize is relied on, because both read the array just
        ' filled. The first builds the grids and the second paints the bar from the same
        ' selection.
        DispGrid()
        DispSingouSize()

        ' 0 stays in GLB_OK if the form is closed by Cancel or any other way. Only CmdOk sets -1.
        Glb0.GLB_OK = 0 '未決定
        Loading = False

    End Sub

    ''' <summary>
    ''' Rebuilds both grids from scratch out of the visible items. The first pass counts unselected
    ''' (kouho) and selected (sokutei) items to size the grids. A second, two-round pass then fills
    ''' the candidate grid and the selected grid in array order.
    ''' </summary>
    Private Sub DispGrid()
        Hyouji = True

        oldListRowIndex = 0
        oldListColIndex = 1
        oldSelectRowIndex = 0
        oldSelectColIndex = 1

        Dim i As Integer
        Dim kouho As Integer = 0
        With Me.Measuring_List
            ' Clearing the selection and setting RowCount to 0 first throws away every old row, so
            ' no stale values remain when the new row count is set.
            .ClearSelection()
            .Enabled = False
            .RowCount = 0
        End With
        Dim sokutei As Integer = 0
        With Me.Measuring_Select
            .ClearSelection()
            .Enabled = False
            .RowCount = 0
        End With

        For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            If Glb0.GLB_GrpMsrItm(i).Visible Then ''表示対象のみ
                If PVT_GrpMsrItm_Selected(i) = False Then
                    kouho += 1
                Else
                    sokutei += 1
                End If
            End If
        Next

        Me.Measuring_List.RowCount = kouho
        Me.Measuring_Select.RowCount = sokutei

        Dim sflg As Boolean
        Dim cnt As Integer
        Dim m As Integer
        ' Round 0 uses sflg = False to fill Measuring_List, and round 1 uses sflg = True to fill
        ' Measuring_Select. cnt restarts at 0 so each grid's rows are written from the top.
        For i = 0 To 1
            cnt = 0
            If i = 0 Then
                sflg = False 'For OCX扱い局
                m = kouho
            Else
                sflg = True  'For OCX扱い局
                m = sokutei
            End If
            If m > 0 Then
                For j = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    If Glb0.GLB_GrpMsrItm(j).Visible = True And PVT_GrpMsrItm_Selected(j) = sflg Then
                        If i = 0 Then
                            Me.Measuring_List.Rows(cnt).Cells(0).Value = Glb0.GLB_GrpMsrItm(j).ShortName
                            Me.Measuring_List.Rows(cnt).Cells(1).Value = Glb0.GLB_GrpMsrItm(j).ShingouSize
                            Me.Measuring_List.Rows(cnt).Cells(2).Value = Glb0.GLB_GrpMsrItm(j).ShingouNo
                        Else
                            Me.Measuring_Select.Rows(cnt).Cells(0).Value = Glb0.GLB_GrpMsrItm(j).ShortName
                            Me.Measuring_Select.Rows(cnt).Cells(1).Value = Glb0.GLB_GrpMsrItm(j).ShingouSize
                            Me.Measuring_Select.Rows(cnt).Cells(2).Value = Glb0.GLB_GrpMsrItm(j).ShingouNo
                        End If
                        cnt = cnt + 1
                    End If

                Next
            End If
        Next

        With Me.Measuring_List
            .Enabled = True
        End With
        With Me.Measuring_Select
            .Enabled = True
        End With

        Hyouji = False

    End Sub

    ''' <summary>
    ''' Paints every bar cell yellow (free) or red (used) and shows the used total in lblSize. The
    ''' free cells are taken first from both ends, so the used cells sit in the middle.
    ''' </summary>
    Private Sub DispSingouSize()
        Dim StartIndex As Integer = 0
        Dim LastIndex As Integer = Glb0.GLB_SigMaxBit - 1
        Dim leftsize As Integer = Glb0.GLB_SigMaxBit - GetShingouSizeSum()
        Dim startpoint As Integer
        If leftsize > 0 Then
            For i = 0 To leftsize - 1
                ' Even i counts down from the last cell and odd i counts up from the first. With
                ' GLB_SigMaxBit = 8 and a sum of 3, leftsize is 5, so cells 7, 0, 6, 1 and 5 turn
                ' yellow, and i = 5 to 7 map to cells 2, 4 and 3, which turn red.
                startpoint = CType(IIf(i Mod 2 = 1, StartIndex + (i \ 2), LastIndex - (i \ 2)), Integer)
                Me.Measuring_Size.Rows(0).Cells(startpoint).Style.BackColor = Color.Yellow
            Next
        End If
        ' The same order continues from where the yellow loop stopped, so between the two loops
        ' every cell is repainted on each call. If the sum exceeds the maximum, leftsize is
        ' negative, the start is clamped to 0, and the whole bar turns red.
        For i = CType(IIf(leftsize < 0, 0, leftsize), Integer) To LastIndex
            startpoint = CType(IIf(i Mod 2 = 1, StartIndex + (i \ 2), LastIndex - (i \ 2)), Integer)
            Me.Measuring_Size.Rows(0).Cells(startpoint).Style.BackColor = Color.Red
        Next
        Me.lblSize.Text = CType(GetShingouSizeSum(), String)
    End Sub

    ''' <summary>
    ''' Adds ShingouSize for every index whose working flag is True. It reads the private array, not
    ''' the grids, so it reflects the state before any pending move.
    ''' </summary>
    Private Function GetShingouSizeSum() As Integer
        Dim i As Integer
        Dim sum As Integer = 0

        For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            If Me.PVT_GrpMsrItm_Selected(i) Then
                sum += Glb0.GLB_GrpMsrItm(i).ShingouSize
            End If
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Commits the working flags to the global items, marks the dialog as accepted with GLB_OK =
    ''' -1, then closes.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdOK.Click

        Dim i As Integer

        For i = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
            Glb0.GLB_GrpMsrItm(i).Selected = Me.PVT_GrpMsrItm_Selected(i)
        Next
        Glb0.GLB_OK = -1

        Me.Close()

    End Sub

    ''' <summary>
    ''' Closes without copying flags, so the global selection keeps the values it had when the form
    ''' opened.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Moves the highlighted candidate rows to the selected side, but only if the resulting
    ''' selection passes the bit, small-signal and channel limits. If any limit fails, a message is
    ''' shown and nothing changes.
    ''' </summary>
    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        If Me.Measuring_List.RowCount = 0 Then Exit Sub

        Dim i As Integer
        Dim j As Integer
        Dim sum As Integer

        sum = GetShingouSizeSum()

        Dim AnalogSize As Integer = 0
        Dim DigitalSize As Integer = 0
        Dim ErrimtP As Integer = 0
        Dim ChannelNum As Integer = 0
        ' Sizes below 16 count as small signals, 16 counts as one channel, and 32 counts
        ' separately (ErrimtP). Other sizes add to the bit sum but to no count.
        For i = 0 To Me.Measuring_Select.RowCount - 1
            If Me.Measuring_Select.Rows(i).Cells(1).Value < 16 Then
                AnalogSize += 1
            ElseIf Me.Measuring_Select.Rows(i).Cells(1).Value = 16 Then
                DigitalSize += 1
            ElseIf Me.Measuring_Select.Rows(i).Cells(1).Value = 32 Then
                ErrimtP += 1
            End If
        Next

        For i = 0 To Me.Measuring_List.RowCount - 1
            If Me.Measuring_List.Rows(i).Selected = True Then
                sum += Me.Measuring_List.Rows(i).Cells(1).Value
                If Me.Measuring_List.Rows(i).Cells(1).Value < 16 Then
                    AnalogSize += 1
                ElseIf Me.Measuring_List.Rows(i).Cells(1).Value = 16 Then
                    DigitalSize += 1
                ElseIf Me.Measuring_List.Rows(i).Cells(1).Value = 32 Then
                    ErrimtP += 1
                End If
            End If
        Next

        ' All small signals together take one extra channel. For example, two size-1 items plus
        ' one 16 and one 32 give DigitalSize 2, ErrimtP 1 and ChannelNum 3, with a sum of 50 bits.
        If AnalogSize > 0 Then DigitalSize += 1
        ChannelNum = DigitalSize + ErrimtP

        ' The limits are checked in order: total bits, then more than 16 small signals, then
        ' channels against GLB_SigMaxCh. Only the first failure is reported. In the message,
        ' %SIZE% is replaced by the bit maximum.
        If sum > Glb0.GLB_SigMaxBit Then
            MsgBox(Replace(rm.GetString("FrmGraphSelect_FrmGraphSelect_ShingouSizeOver").ToString, "%SIZE%", CStr(Glb0.GLB_SigMaxBit)), MsgBoxStyle.OkOnly, rm.GetString("FrmGraphSelect_FrmGraphSelect").ToString)
            Exit Sub
        ElseIf AnalogSize > 16 Then
            MsgBox(rm.GetString("FrmGraphSelect_FrmGraphSelect_DegitalShingouOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmGraphSelect_FrmGraphSelect").ToString)
            Exit Sub
        ElseIf ChannelNum > Glb0.GLB_SigMaxCh Then
            ''OCX5用
            MsgBox(rm.GetString("FrmGraphSelect_FrmGraphSelect_ChannelNumOver").ToString, MsgBoxStyle.OkOnly, rm.GetString("FrmGraphSelect_FrmGraphSelect").ToString)
            Exit Sub
        Else
            ''OCX5用
            For i = 0 To Me.Measuring_List.RowCount - 1
                If Me.Measuring_List.Rows(i).Selected = True Then
                    ' The first item whose ShingouNo matches is marked, and the inner loop stops
                    ' there.
                    Dim sns As Short = CShort(Me.Measuring_List.Rows(i).Cells(2).Value)
                    ''OCX5用
                    For j = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                        If Glb0.GLB_GrpMsrItm(j).ShingouNo = sns Then
                            PVT_GrpMsrItm_Selected(j) = True
                            Exit For
                        End If
                    Next
                End If
            Next

            DispGrid()
            DispSingouSize()

        End If
    End Sub
    ''' <summary>
    ''' Moves the highlighted selected rows back to the candidates. No limits are checked, because
    ''' removing items only lowers the totals.
    ''' </summary>
    Private Sub cmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdLeft.Click
        If Me.Measuring_Select.RowCount = 0 Then Exit Sub
        Dim i As Integer
        Dim j As Integer

        For i = 0 To Me.Measuring_Select.RowCount - 1
            If Me.Measuring_Select.Rows(i).Selected = True Then
                Dim sns As Short = CShort(Me.Measuring_Select.Rows(i).Cells(2).Value)
                ''OCX5用
                For j = LBound(Glb0.GLB_GrpMsrItm) To UBound(Glb0.GLB_GrpMsrItm)
                    If Glb0.GLB_GrpMsrItm(j).ShingouNo = sns Then
                        PVT_GrpMsrItm_Selected(j) = False
                        Exit For
                    End If
                Next
            End If
        Next

        DispGrid()
        DispSingouSize()

    End Sub

    ''' <summary>
    ''' A double-click on either grid runs the matching move button handler, so the same limits and
    ''' refresh apply.
    ''' </summary>
    Private Sub Measuring_List_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Measuring_List.DoubleClick
        cmdRight_Click(Me.cmdRight, New System.EventArgs)
    End Sub

    Private Sub Measuring_Select_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Measuring_Select.DoubleClick
        cmdLeft_Click(Me.cmdLeft, New System.EventArgs)
    End Sub

End Class
End Namespace
