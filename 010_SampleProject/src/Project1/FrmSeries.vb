' Lets the user choose which series definition folders are in use, using two grids whose rows line
' up: dgvSeries_ES shows the series in use, dgvSeries_NS shows those not in use, and the same row
' index means the same series in both. Moving a row between the grids (by double-click or the
' arrow buttons) only swaps its visibility and sets a pending State. Reference_Click can also
' stage an outside folder as a new row or an overlapping row. CmdApp_Click turns the pending
' states into delete and copy lists and changes the folders under the app-data ini\def\ directory.
' Timer1 then polls until the folder count matches After_DefTypeCnt and rebuilds the grids.
Namespace Project1
Friend Class FrmSeries

    ''' <summary>
    ''' Folder count expected under the app-data ini\def\ directory once an apply finishes;
    ''' CmdApp_Click sets and adjusts it, and Timer1_Tick compares the real count against it.
    ''' </summary>
    Private After_DefTypeCnt As Integer

    ''' <summary>
    ''' Name-cell styles. In the in-use grid, a row whose Name style has the light gray ForeColor
    ''' (m_OutStyle or m_RefOutStyle) is treated as locked, so the colours set in InitCellStyle also
    ''' act as state.
    ''' </summary>
    Private m_DefStyle As DataGridViewCellStyle
    Private m_OutStyle As DataGridViewCellStyle
    Private m_RefStyle As DataGridViewCellStyle
    Private m_RefOutStyle As DataGridViewCellStyle

    ''' <summary>
    ''' Cell indexes used in both grids; this enum order must match the column order of dgvSeries_NS
    ''' and dgvSeries_ES.
    ''' </summary>
    Private Enum Col
        Index
        Name
        State
        Flag
        Path
    End Enum

    ''' <summary>
    ''' Pending change for a row, kept equal in both grids' rows at the same index. Add copies the
    ''' not-in-use grid's Path into place, Del removes the in-use grid's Path, OverLap does both as
    ''' a replacement, and Keep does nothing.
    ''' </summary>
    Private Enum State
        Keep
        Add
        Del
        OverLap
    End Enum

    ''' <summary>
    ''' Filled by ChkMoveSeries; because this is a structure, List.Add stores a copy, so one
    ''' instance can be reused for every row.
    ''' </summary>
    Private Structure MoveList
        Public Series As String
        Public Path As String
        Public Sub Initialize()
            Series = ""
            Path = ""
        End Sub
    End Structure

    ''' <summary>
    ''' The local variable names do not describe where each colour ends up. The default style is
    ''' black on white, out is light gray on white, reference is black on yellow, and reference-out
    ''' is light gray on yellow. Both out styles set the selection colours equal to the normal ones,
    ''' so selecting a locked row shows no highlight.
    ''' </summary>
    Private Sub InitCellStyle()

        Dim bkc_out As Color
        Dim ReadOnlyBackColor As Color
        Dim fc_out As Color
        Dim SelectBackColor As Color
        Dim fc As Color
        Dim SelectForeColor As Color
        Dim RefbkColor As Color
        Dim ReadOnlyRefbkColor As Color

        bkc_out = Color.Black
        ReadOnlyBackColor = Color.White
        fc_out = Color.LightGray
        SelectBackColor = Color.White
        fc = Color.Black
        SelectForeColor = Color.Yellow
        RefbkColor = Color.LightGray
        ReadOnlyRefbkColor = Color.Yellow

        m_DefStyle = New DataGridViewCellStyle
        m_DefStyle.WrapMode = DataGridViewTriState.[True]
        m_DefStyle.BackColor = ReadOnlyBackColor
        m_DefStyle.ForeColor = bkc_out

        m_OutStyle = New DataGridViewCellStyle
        m_OutStyle.WrapMode = DataGridViewTriState.[True]
        m_OutStyle.BackColor = SelectBackColor
        m_OutStyle.ForeColor = fc_out
        m_OutStyle.SelectionBackColor = SelectBackColor
        m_OutStyle.SelectionForeColor = fc_out

        m_RefStyle = New DataGridViewCellStyle
        m_RefStyle.WrapMode = DataGridViewTriState.[True]
        m_RefStyle.BackColor = SelectForeColor
        m_RefStyle.ForeColor = fc

        m_RefOutStyle = New DataGridViewCellStyle
        m_RefOutStyle.WrapMode = DataGridViewTriState.[True]
        m_RefOutStyle.BackColor = ReadOnlyRefbkColor
        m_RefOutStyle.ForeColor = RefbkColor
        m_RefOutStyle.SelectionBackColor = ReadOnlyRefbkColor
        m_RefOutStyle.SelectionForeColor = RefbkColor

    End Sub
    Private Sub FrmSeries_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim helpPath As String

        ' Centres over the other window only when that window is not minimized; the Double result
        ' of / is implicitly rounded to Integer. Example: Left 100, Width 800 and an own Width of
        ' 400 give Left 300.
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            Me.Left = Panaterm.Left + (Panaterm.Width - Me.Width) / 2
            Me.Top = Panaterm.Top + (Panaterm.Height - Me.Height) / 2
        End If

        Me.Icon = CType(GLB15.rm.GetObject("IcoPANATERM"), Icon)
        Me.Font = AppFonts.MiddleFont(False)

        ' The help file name is a language prefix string plus a fixed name under the help folder;
        ' F1 help is turned on only when that file exists.
        helpPath = UTY_AppFullPath("help\" & GLB15.rm.GetString("defFileLanguage") & "SeriesTypeSetting.pdf")

        If System.IO.File.Exists(helpPath) = True Then
            Me.HelpProvider1.HelpNamespace = helpPath
            Me.HelpProvider1.SetShowHelp(Me, True)
        Else
            Me.HelpProvider1.HelpNamespace = ""
            Me.HelpProvider1.SetShowHelp(Me, False)
        End If

        ' The styles must exist before DispSeriesList assigns them to cells.
        InitCellStyle()

        '25-0703 add start
        If GLB_UserLevel = 1 Then
            ' Level-1 users cannot type a reference path; Reference_Click also ignores the box for
            ' them and starts from My Documents.
            tbxRefPath.Visible = False

        End If
        '25-0703 add end

        SKS_SearchStock()

        InitDataGridView()

        DispSeriesList()

        Me.Activate()

    End Sub

    ''' <summary>
    ''' Single full-row selection matters because the cmdTo buttons move only CurrentRow. Header
    ''' styles use control colours for both normal and selected cells, so headers never look
    ''' highlighted.
    ''' </summary>
    Private Sub InitDataGridView()
        Dim dgv_Style As DataGridViewCellStyle

        dgv_Style = New DataGridViewCellStyle
        dgv_Style.BackColor = SystemColors.Control
        dgv_Style.ForeColor = SystemColors.ControlText
        dgv_Style.SelectionBackColor = SystemColors.Control
        dgv_Style.SelectionForeColor = SystemColors.ControlText

        dgvSeries_NS.ColumnHeadersDefaultCellStyle = dgv_Style
        dgvSeries_NS.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvSeries_NS.MultiSelect = False

        dgvSeries_ES.ColumnHeadersDefaultCellStyle = dgv_Style
        dgvSeries_ES.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dgvSeries_ES.MultiSelect = False

    End Sub
    ''' <summary>
    ''' Rebuilds both grids from scratch. Each grid fills the stock rows first and then appends
    ''' extra rows in the same GLB_DefTypeName order, which keeps row indexes aligned between the
    ''' two grids.
    ''' </summary>
    Private Sub DispSeriesList()
        DispNESeries()
        DispESSeries()

    End Sub


    ''' <summary>
    ''' Fills the not-in-use grid; row i of the first GLB_DefStockCnt rows is GLB_DefStock(i). A
    ''' stock row is shown when its SetAble is True, but it is hidden again when a same-named
    ''' GLB_DefTypeName entry has SetAble True.
    ''' </summary>
    Private Sub DispNESeries()

        Dim i_ds As Integer
        Dim i_dt As Integer
        Dim onWindow As Boolean
        Dim newindex As Integer
        Dim DefStockCnt As Integer
        Dim DefTypeCnt As Integer
        Dim dgvRow As DataGridViewRow

        onWindow = False

        ' Setting RowCount to 0 first discards the old rows, so the refill starts from blank cells
        ' and styles.
        dgvSeries_NS.RowCount = 0
        dgvSeries_NS.RowCount = GLB_DefStockCnt

        DefStockCnt = GLB_DefStockCnt - 1
        DefTypeCnt = GLB_DefTypeCnt - 1

        For i_ds = 0 To DefStockCnt

            dgvRow = dgvSeries_NS.Rows(i_ds)

            dgvRow.Cells(Col.Index).Value = i_ds
            dgvRow.Cells(Col.Name).Value = GLB_DefStock(i_ds).Series
            dgvRow.Cells(Col.State).Value = State.Keep
            dgvRow.Cells(Col.Flag).Value = False
            dgvRow.Cells(Col.Path).Value = GLB_DefStock(i_ds).Path

            ' Rows for the fixed literal series name or GLB_SeriesMei get the light gray out
            ' style, which MoveSeriesOnDisp refuses to move out of the in-use grid.
            If GLB_DefStock(i_ds).Series = "MINAS-A5" Or GLB_DefStock(i_ds).Series = GLB_SeriesMei Then
                dgvRow.Cells(Col.Name).Style = m_OutStyle
            Else
                dgvRow.Cells(Col.Name).Style = m_DefStyle
            End If

            If GLB_DefStock(i_ds).SetAble = True Then
                dgvRow.Visible = True

            Else
                dgvRow.Visible = False

            End If

            For i_dt = 0 To DefTypeCnt
                If GLB_DefStock(i_ds).Series = GLB_DefTypeName(i_dt).Series Then

                    If GLB_DefTypeName(i_dt).SetAble = True Then
                        dgvRow.Visible = False
                    End If
                    Exit For
                End If
            Next i_dt

            dgvRow = Nothing
        Next i_ds

        ' The second pass appends a row for each GLB_DefTypeName entry whose Series matches no
        ' stock entry. These rows are always hidden here and use the reference style unless they
        ' are an out series. Example: 5 stock entries and 2 unmatched entries give rows 0 to 6,
        ' and DispESSeries produces the same indexes.
        For i_dt = 0 To DefTypeCnt
            onWindow = False
            For i_ds = 0 To DefStockCnt

                If GLB_DefTypeName(i_dt).Series = GLB_DefStock(i_ds).Series Then

                    onWindow = True
                    Exit For
                End If

            Next i_ds

            If onWindow = False Then
                dgvSeries_NS.RowCount = dgvSeries_NS.RowCount + 1
                newindex = dgvSeries_NS.RowCount - 1
                dgvRow = dgvSeries_NS.Rows(newindex)

                dgvRow.Cells(Col.Index).Value = newindex
                dgvRow.Cells(Col.Name).Value = GLB_DefTypeName(i_dt).Series
                dgvRow.Cells(Col.State).Value = State.Keep
                dgvRow.Cells(Col.Flag).Value = False
                dgvRow.Cells(Col.Path).Value = GLB_DefTypeName(i_dt).Path

                If GLB_DefTypeName(i_dt).Series = "MINAS-A5" Or GLB_DefTypeName(i_dt).Series = GLB_SeriesMei Then
                    dgvRow.Cells(Col.Name).Style = m_OutStyle
                Else
                    dgvRow.Cells(Col.Name).Style = m_RefStyle
                End If

                dgvRow.Visible = False
                dgvRow = Nothing

            End If
        Next i_dt

    End Sub
    ''' <summary>
    ''' Uses the same row layout as DispNESeries but the opposite visibility. A stock row shows only
    ''' when a same-named GLB_DefTypeName entry has SetAble True, and an appended row shows when its
    ''' own SetAble is True.
    ''' </summary>
    Private Sub DispESSeries()

        Dim i_ds As Integer
        Dim i_dt As Integer
        Dim onWindow As Boolean
        Dim newindex As Integer
        Dim DefStockCnt As Integer
        Dim DefTypeCnt As Integer
        Dim dgvRow As DataGridViewRow


        onWindow = False

        dgvSeries_ES.RowCount = 0
        dgvSeries_ES.RowCount = GLB_DefStockCnt

        DefStockCnt = GLB_DefStockCnt - 1
        DefTypeCnt = GLB_DefTypeCnt - 1

        For i_ds = 0 To DefStockCnt

            dgvRow = dgvSeries_ES.Rows(i_ds)

            dgvRow.Cells(Col.Index).Value = i_ds
            dgvRow.Cells(Col.Name).Value = GLB_DefStock(i_ds).Series
            dgvRow.Cells(Col.State).Value = State.Keep
            dgvRow.Cells(Col.Flag).Value = False
            dgvRow.Cells(Col.Path).Value = GLB_DefStock(i_ds).Path

            If GLB_DefStock(i_ds).Series = "MINAS-A5" Or GLB_DefStock(i_ds).Series = GLB_SeriesMei Then
                dgvRow.Cells(Col.Name).Style = m_OutStyle
            Else
                dgvRow.Cells(Col.Name).Style = m_DefStyle
            End If

            ''22-1115 mod start
            dgvRow.Visible = False
            For i_dt = 0 To DefTypeCnt
                If GLB_DefStock(i_ds).Series = GLB_DefTypeName(i_dt).Series Then
                    If GLB_DefTypeName(i_dt).SetAble = True Then
                        dgvRow.Visible = True
                    End If
                    Exit For
                End If
            Next i_dt
            ''22-1115 mod end

            dgvRow = Nothing
        Next i_ds

        For i_dt = 0 To DefTypeCnt
            onWindow = False
            For i_ds = 0 To DefStockCnt
                If GLB_DefTypeName(i_dt).Series = GLB_DefStock(i_ds).Series Then
                    ' For matched stock rows, the Path becomes the GLB_DefTypeName path, which
                    ' ChkMoveSeries later passes to DeleteSeriesDef; the not-in-use grid keeps the
                    ' stock path as the copy source.
                    dgvSeries_ES.Rows(i_ds).Cells(Col.Path).Value = GLB_DefTypeName(i_dt).Path
                    onWindow = True
                    Exit For
                End If

            Next i_ds

            If onWindow = False Then
                dgvSeries_ES.RowCount = dgvSeries_ES.RowCount + 1
                newindex = dgvSeries_ES.RowCount - 1
                dgvRow = dgvSeries_ES.Rows(newindex)

                dgvRow.Cells(Col.Index).Value = newindex
                dgvRow.Cells(Col.Name).Value = GLB_DefTypeName(i_dt).Series
                dgvRow.Cells(Col.State).Value = State.Keep
                dgvRow.Cells(Col.Flag).Value = False
                dgvRow.Cells(Col.Path).Value = GLB_DefTypeName(i_dt).Path

                If GLB_DefTypeName(i_dt).Series = "MINAS-A5" Or GLB_DefTypeName(i_dt).Series = GLB_SeriesMei Then
                    dgvRow.Cells(Col.Name).Style = m_OutStyle
                Else
                    ' Appended rows here use the default style, not the reference style used for
                    ' the same rows in the not-in-use grid.
                    dgvRow.Cells(Col.Name).Style = m_DefStyle
                End If

                If GLB_DefTypeName(i_dt).SetAble = True Then
                    dgvRow.Visible = True
                Else
                    dgvRow.Visible = False
                End If

                dgvRow = Nothing
            End If
        Next i_dt

    End Sub

    ''' <summary>
    ''' Header cells report index -1 and are ignored. The grid's Name is passed as the MoveFrom key,
    ''' so renaming either grid breaks the routing in MoveSeriesOnDisp.
    ''' </summary>
    Private Sub dgvSeries_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles dgvSeries_NS.CellDoubleClick, dgvSeries_ES.CellDoubleClick
        If e.RowIndex <= -1 OrElse e.ColumnIndex <= -1 Then Exit Sub
        MoveSeriesOnDisp(sender.name, e.RowIndex)
    End Sub

    ''' <summary>
    ''' cmdToNS moves the current in-use row out, and cmdToES moves the current not-in-use row in.
    ''' The button's Name is reused as the MoveFrom key, and nothing happens when there is no
    ''' current row.
    ''' </summary>
    Private Sub cmdTo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdToNS.Click, cmdToES.Click

        Dim vrowindex As Integer

        If sender.name = "cmdToNS" Then
            If Me.dgvSeries_ES.CurrentRow Is Nothing Then
                Exit Sub
            Else
                vrowindex = Me.dgvSeries_ES.CurrentRow.Index
            End If
        ElseIf sender.name = "cmdToES" Then
            If Me.dgvSeries_NS.CurrentRow Is Nothing Then
                Exit Sub
            Else

                vrowindex = Me.dgvSeries_NS.CurrentRow.Index
            End If
        End If

        Call MoveSeriesOnDisp(sender.name, vrowindex)

    End Sub


    ''' <summary>
    ''' Swaps visibility of the row at RowIndex, recomputes its State, and copies that State to the
    ''' same index in the other grid so both grids agree. Returns True for the two known key pairs
    ''' (even when a locked row is refused) and False for any other MoveFrom.
    ''' </summary>
    Private Function MoveSeriesOnDisp(ByVal MoveFrom As String, ByVal RowIndex As Integer) As Boolean

        Dim dgvRow As DataGridViewRow
        Dim onWindow As Boolean
        Dim wkState As Object

        onWindow = True

        Select Case MoveFrom

            Case "dgvSeries_ES", "cmdToNS"

                ' Rows drawn with the light gray ForeColor (out or reference-out style) stay in
                ' the in-use grid.
                If dgvSeries_ES.Item(Col.Name, RowIndex).Style.ForeColor = m_OutStyle.ForeColor Then
                    GoTo ExitTrue
                Else

                    dgvSeries_NS.Rows(RowIndex).Visible = True
                    dgvSeries_ES.Rows(RowIndex).Visible = False
                    dgvSeries_NS.CurrentCell = dgvSeries_NS.Rows(RowIndex).Cells(Col.Name)

                    dgvRow = dgvSeries_ES.Rows(RowIndex)

                    wkState = dgvRow.Cells(Col.State).Value

                    ' Leaving the in-use grid: an installed or overlapping row becomes Del, while
                    ' a row that was only pending Add goes back to Keep. wkState is an Object, so
                    ' these comparisons use late binding.
                    If wkState = State.Keep OrElse wkState = State.OverLap Then
                        dgvRow.Cells(Col.State).Value = State.Del
                    ElseIf wkState = State.Add Then
                        dgvRow.Cells(Col.State).Value = State.Keep
                    End If
                    dgvSeries_NS.Rows(RowIndex).Cells(Col.State).Value = dgvRow.Cells(Col.State).Value

                    dgvRow = Nothing

                    GoTo ExitTrue

                End If

            Case "dgvSeries_NS", "cmdToES"

                dgvSeries_NS.Rows(RowIndex).Visible = False
                dgvSeries_ES.Rows(RowIndex).Visible = True
                dgvSeries_ES.CurrentCell = dgvSeries_ES.Rows(RowIndex).Cells(Col.Name)

                dgvRow = dgvSeries_NS.Rows(RowIndex)

                wkState = dgvSeries_NS.Rows(RowIndex).Cells(Col.State).Value

                ' Entering the in-use grid: Keep becomes Add. Undoing a Del restores OverLap when
                ' Flag marks a referenced replacement, otherwise Keep. Example: a referenced
                ' OverLap row moved out becomes Del, and moved back it returns to OverLap.
                If wkState = State.Keep Then
                    dgvRow.Cells(Col.State).Value = State.Add
                ElseIf wkState = State.Del Then
                    If dgvRow.Cells(Col.Flag).Value = True Then
                        dgvRow.Cells(Col.State).Value = State.OverLap
                    Else
                        dgvRow.Cells(Col.State).Value = State.Keep
                    End If
                End If

                dgvSeries_ES.Rows(RowIndex).Cells(Col.State).Value = dgvRow.Cells(Col.State).Value

                dgvRow = Nothing

                GoTo ExitTrue

            Case Else


        End Select

        ' Reached only from Case Else, because the GoTo ExitTrue jumps skip it.
        onWindow = False

ExitTrue:
        MoveSeriesOnDisp = onWindow
    End Function

    Private Sub CmdApp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdApp.Click


        Dim LoopCnt As Integer
        Dim del_List As New List(Of MoveList)
        Dim add_List As New List(Of MoveList)

        Try
            Call ChkMoveSeries(del_List, add_List)

            If del_List.Count = 0 And add_List.Count = 0 Then
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_CmdApp_Series_NotChange"), , GLB15.rm.GetString("FrmSeries_FrmSeries_Series_Set_Title"))
                Exit Sub
            End If

            If UTY_Sure(GLB15.rm.GetString("FrmSeries_FrmSeries_CmdApp_Click_Msg"), "よろしいですか？") = False Then
                Exit Sub
            End If

            ' The expected folder count after the apply must fit in GLB_DefTypeName. Example: 10
            ' current folders, 2 deletions and 3 additions give 11, which is refused if the array
            ' holds 10.
            After_DefTypeCnt = GLB_DefTypeCnt - del_List.Count + add_List.Count
            If After_DefTypeCnt > GLB_DefTypeName.Length Then
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_CmdApp_Click_DefTypeName_Max_Msg"))
                Exit Sub
            End If

            ' The form stays disabled until Timer1_Tick or the Catch re-enables it. Every deletion
            ' runs before any addition, so an OverLap series is removed first and then copied
            ' fresh from its new source.
            Me.Enabled = False
            For LoopCnt = 0 To del_List.Count - 1
                ' A failed delete leaves its folder in place, so the expected count goes up by
                ' one; a failed add lowers it by one in the same way.
                If DeleteSeriesDef(del_List(LoopCnt).Path) = False Then
                    After_DefTypeCnt += 1
                End If
            Next LoopCnt

            For LoopCnt = 0 To add_List.Count - 1
                If AddSeriesDef(add_List(LoopCnt).Series, add_List(LoopCnt).Path) = False Then
                    After_DefTypeCnt -= 1
                End If
            Next LoopCnt
            Timer1.Enabled = True

        Catch ex As Exception
            ' On any exception the form is re-enabled and the timer is not started; the error
            ' itself is not shown.
            Me.Enabled = True
        End Try


    End Sub

    ''' <summary>
    ''' Polls until the number of subfolders under the app-data ini\def\ directory equals
    ''' After_DefTypeCnt, or until the counter reaches 36000 ticks. The timer is stopped at the
    ''' start of each tick, so a tick cannot re-enter while a message box is open.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        ' Static, so it keeps counting across ticks and across applies; it is reset to 0 only when
        ' waiting ends.
        Static i As Integer = 0

        Timer1.Enabled = False
        i = i + 1

        If System.IO.Directory.GetDirectories(UTY_AppDataFullPath("ini\def\")).Length = After_DefTypeCnt OrElse i >= 36000 Then

            i = 0

            ' The grids are rebuilt and the completion message shown only when SKS_Search returns
            ' True; the controls are re-enabled either way.
            If SKS_Search() = True Then
                DispSeriesList()
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_CmdApp_Click_Comp"), , GLB15.rm.GetString("FrmSeries_FrmSeries_Series_Set_Title"))

            End If
            ControlEnabled(True)
            Me.Enabled = True
            Exit Sub

        End If

        ' While waiting, the grids and buttons are disabled but the form itself is enabled again.
        ControlEnabled(False)
        Me.Enabled = True
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' CmdCancel is not in this list, so it stays usable while Timer1 is waiting.
    ''' </summary>
    Private Sub ControlEnabled(ByVal state As Boolean)
        dgvSeries_NS.Enabled = state
        dgvSeries_ES.Enabled = state
        cmdToES.Enabled = state
        cmdToNS.Enabled = state
        Reference.Enabled = state
        CmdApp.Enabled = state

    End Sub
    ''' <summary>
    ''' Walks the in-use grid's rows and reads the same index in the other grid, relying on both
    ''' grids having equal row counts. Del and OverLap rows go to del_List with the in-use grid's
    ''' Path. Add and OverLap rows go to add_List with the other grid's Path, so an OverLap row
    ''' produces both entries. The lists are filled in place.
    ''' </summary>
    Private Function ChkMoveSeries(ByRef del_List As List(Of MoveList), ByRef add_List As List(Of MoveList)) As Boolean

        Dim i_row As Integer

        Dim tmp_del As New MoveList
        Dim tmp_add As New MoveList

        With Me

            For i_row = 0 To dgvSeries_ES.RowCount - 1

                ' Reset for each row so values from a previous row are not carried over.
                tmp_del.Initialize()
                tmp_add.Initialize()

                With dgvSeries_ES.Rows(i_row)
                    Select Case .Cells(Col.State).Value
                        Case State.Del, State.OverLap
                            tmp_del.Series = .Cells(Col.Name).Value
                            tmp_del.Path = .Cells(Col.Path).Value

                            del_List.Add(tmp_del)

                    End Select
                End With

                With dgvSeries_NS.Rows(i_row)
                    Select Case .Cells(Col.State).Value
                        Case State.Add, State.OverLap
                            tmp_add.Series = .Cells(Col.Name).Value
                            tmp_add.Path = .Cells(Col.Path).Value

                            add_List.Add(tmp_add)
                    End Select
                End With
            Next i_row

        End With

    End Function

    ''' <summary>
    ''' Clears read-only flags first so they do not block DeleteDirectory, then deletes the folder
    ''' with all its contents. Any exception, including a missing path, gives False.
    ''' </summary>
    Private Function DeleteSeriesDef(ByVal DeletePath As String) As Boolean

        Dim res As Boolean

        res = False

        Try

            SetNormalAttrib(DeletePath)
            My.Computer.FileSystem.DeleteDirectory(DeletePath, FileIO.DeleteDirectoryOption.DeleteAllContents)

        Catch ex As Exception

            GoTo ExitFalse
        End Try

        res = True
ExitFalse:

        DeleteSeriesDef = res

    End Function

    ''' <summary>
    ''' Recursively sets the attributes of the folder, its files and all its subfolders to Normal
    ''' wherever ReadOnly is set. Assigning Normal also drops any other attribute, such as Hidden,
    ''' on those items. Throws if AttributePath does not exist.
    ''' </summary>
    Public Sub SetNormalAttrib(ByVal AttributePath As String)

        Dim targetDir As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(AttributePath)
        Dim p_Files() As System.IO.FileInfo
        Dim p_File As System.IO.FileInfo
        Dim p_Directories() As String
        Dim p_Directory As String

        p_Directories = System.IO.Directory.GetDirectories(AttributePath)

        If (targetDir.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
            targetDir.Attributes = System.IO.FileAttributes.Normal
        End If

        p_Files = targetDir.GetFiles

        For Each p_File In p_Files

            If (p_File.Attributes And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                p_File.Attributes = System.IO.FileAttributes.Normal
            End If
        Next

        For Each p_Directory In p_Directories
            SetNormalAttrib(p_Directory)
        Next

    End Sub

    ''' <summary>
    ''' Copies a series folder into the app-data ini\def\ folder under AddName; with no FromPath,
    ''' the source is the same-named folder under the application folder. Returns True without
    ''' copying when source and destination are the same path or the source is missing, and False
    ''' only on an exception.
    ''' </summary>
    Public Function AddSeriesDef(ByVal AddName As String, Optional ByVal FromPath As String = "") As Boolean

        Dim res As Boolean
        Dim wFromPath As String
        Dim toPath As String

        res = False

        Try

            If FromPath = "" Then
                wFromPath = UTY_AppFullPath("ini\def\" & AddName)
            Else
                wFromPath = FromPath
            End If

            toPath = UTY_AppDataFullPath("ini\def\" & AddName)

            If wFromPath = toPath Then GoTo ExitTrue


            If My.Computer.FileSystem.DirectoryExists(wFromPath) = True Then
                AddDirectory(wFromPath, toPath)
            End If

        Catch ex As Exception
            GoTo ExitFalse
        End Try

ExitTrue:
        res = True
ExitFalse:

        AddSeriesDef = res

    End Function

    ''' <summary>
    ''' Copies the whole old-data ini\def\ folder into the app-data one without overwriting. With
    ''' overwrite False, an existing file makes CopyDirectory throw, which returns False; a missing
    ''' source returns True.
    ''' </summary>
    Public Function CopyOldSeriesDef() As Boolean
        Dim res As Boolean

        res = False

        Try

            Dim FromPath As String
            Dim ToPath As String


            FromPath = UTY_OldDataFullPath("ini\def\")
            ToPath = UTY_AppDataFullPath("ini\def\")

            If My.Computer.FileSystem.DirectoryExists(FromPath) Then
                My.Computer.FileSystem.CopyDirectory(FromPath, ToPath, False)
            End If

        Catch ex As Exception
            GoTo ExitFalse
        End Try

ExitTrue:
        res = True
ExitFalse:

        CopyOldSeriesDef = res


    End Function
    ''' <summary>
    ''' An existing destination is deleted first so that files absent from the source do not remain.
    ''' DeleteSeriesDef's result is ignored, and overwrite True lets the copy still replace files if
    ''' that delete failed.
    ''' </summary>
    Private Sub AddDirectory(ByVal CopyFrom As String, ByVal CopyTo As String)
        If My.Computer.FileSystem.DirectoryExists(CopyTo) = False Then
            My.Computer.FileSystem.CopyDirectory(CopyFrom, CopyTo, True)
        Else
            DeleteSeriesDef(CopyTo)
            My.Computer.FileSystem.CopyDirectory(CopyFrom, CopyTo, True)
        End If
    End Sub
    ''' <summary>
    ''' Closing goes through FrmSeries_FormClosing, which asks first when changes are pending.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdCancel.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Any pending Add, Del or OverLap row triggers a confirmation, and declining it cancels the
    ''' close. After a completed apply the grids are rebuilt with Keep, so no prompt follows.
    ''' </summary>
    Private Sub FrmSeries_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim del_List As New List(Of MoveList)
        Dim add_List As New List(Of MoveList)

        Call ChkMoveSeries(del_List, add_List)

        If del_List.Count <> 0 Or add_List.Count <> 0 Then

            If UTY_Sure(GLB15.rm.GetString("FrmSeries_FrmSeries_Close_Click_Msg"), "よろしいですか？") = False Then
                e.Cancel = True
                Exit Sub
            End If
        End If

    End Sub
    ''' <summary>
    ''' Suppresses tooltips on disabled controls, such as those turned off while Timer1 waits; a
    ''' window that is not a Control fails the cast, and that exception is ignored.
    ''' </summary>
    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
        Try
            If CType(e.AssociatedWindow, Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Chooses the folder the browse dialog starts from and remembers the last used folder in the
    ''' static SeriesPath across clicks.
    ''' </summary>
    Private Sub Reference_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Reference.Click
        Dim Dir As String
        Static SeriesPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)

        ' A remembered folder that no longer exists falls back to My Documents; otherwise a
        ' trailing backslash is ensured.
        If System.IO.Directory.Exists(SeriesPath) = False Then
            SeriesPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        Else
            If SeriesPath.Substring(SeriesPath.Length - 1) <> "\" Then
                SeriesPath = SeriesPath & "\"
            End If
        End If

        ' Users above level 1 start from the typed path when it resolves to an existing folder. If
        ' GetFullPath throws on empty or invalid text, the code falls back to SeriesPath.
        If GLB_UserLevel > 1 Then
            Try
                Dir = System.IO.Path.GetFullPath(tbxRefPath.Text)

                If System.IO.Directory.Exists(Dir) = False Then
                    Dir = SeriesPath
                Else
                    If Dir.Substring(Dir.Length - 1) <> "\" Then
                        Dir = Dir & "\"
                    End If
                End If
            Catch ex As Exception
                Dir = SeriesPath
            End Try
        Else
            Dir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments)
        End If

        ' Dir is passed ByRef and comes back as the dialog's selected path, which is remembered
        ' only when ReferenceSeriesAdd returns True.
        If ReferenceSeriesAdd(Dir) = True Then
            SeriesPath = Dir
        End If


    End Sub

    ''' <summary>
    ''' Lets the user pick an outside series folder and stages it as an Add or OverLap row in both
    ''' grids. Returns True once a folder was chosen and the checks ran to the end, even when an
    ''' error message was shown. A cancelled dialog, a declined confirmation, ComResume or an
    ''' exception returns False.
    ''' </summary>
    Private Function ReferenceSeriesAdd(ByRef DPath As String) As Boolean

        Dim init_path As String
        Dim retPath As String
        Dim Series As String
        Dim ret As Boolean
        Dim Index As Integer

        Dim r_Style As DataGridViewCellStyle

        Dim FolderBrowser As New System.Windows.Forms.FolderBrowserDialog

        ReferenceSeriesAdd = False

        Try
            retPath = ""
            Series = ""
            ret = False

            init_path = UTY_AppDataFullPath("ini\def\")

            FolderBrowser.Description = GLB15.rm.GetString("FrmSeries_FrmSeries_Reference_Dialog_Msg")

            FolderBrowser.RootFolder = System.Environment.SpecialFolder.Desktop
            FolderBrowser.SelectedPath = DPath
            FolderBrowser.ShowNewFolderButton = False

            If FolderBrowser.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                retPath = FolderBrowser.SelectedPath
            End If

            ' An empty path means the dialog was not confirmed.
            If retPath = "" Then GoTo ExitTrue
            ' While ComResume is True nothing is added; the message shown depends on GLB_CommType.
            If ComResume = True Then
                If GLB_CommType = EnumCommType.usewifi Then
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError_Wifi"))
                Else
                    MsgBox(GLB15.rm.GetString("CommunicationResumeError"))
                End If

                GoTo ExitTrue
            End If

            ' The folder's own name becomes the series name.
            Series = System.IO.Path.GetFileName(retPath)

            If SeriesFolderChk(retPath) = False Then
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_Reference_Error_Folder_Msg"))

            ElseIf retPath = init_path & Series Then
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_Reference_Error_NoSelect_Msg"))

            ElseIf Series = GLB_SeriesMei Then
                MsgBox(GLB15.rm.GetString("FrmSeries_FrmSeries_Reference_Error_Series_Msg"))

            Else
                If UTY_Sure(GLB15.rm.GetString("FrmSeries_FrmSeries_CmdAdd_Check_Msg"), "よろしいですか？") = False Then
                    GoTo ExitTrue
                End If

                r_Style = m_RefStyle

                ' Looks for an in-use row with the same name; if that row is locked (light gray),
                ' the reference-out style keeps it locked. If no row matches, a row is appended to
                ' both grids at the same new index.
                For Index = 0 To dgvSeries_ES.RowCount - 1
                    With dgvSeries_ES.Rows(Index)
                        If .Cells(Col.Name).Value = Series Then
                            ret = True

                            If .Cells(Col.Name).Style.ForeColor = m_OutStyle.ForeColor Then
                                r_Style = m_RefOutStyle
                            End If

                            Exit For

                        End If
                    End With
                Next Index

                If ret = False Then
                    dgvSeries_ES.RowCount = dgvSeries_ES.RowCount + 1
                    dgvSeries_NS.RowCount = dgvSeries_NS.RowCount + 1

                    Index = dgvSeries_ES.RowCount - 1
                End If

                With dgvSeries_ES.Rows(Index)

                    .Cells(Col.Index).Value = Index
                    .Cells(Col.Name).Value = Series

                    ' The row becomes Add when the series is new, not in use and unchanged, or
                    ' already pending Add while shown. Every other case, such as an installed row
                    ' in Keep or a row pending Del, becomes OverLap with Flag True so a later move
                    ' can restore it. Path is left unchanged here, so the old folder is the one
                    ' deleted.
                    If ret = False Or (.Visible = False And .Cells(Col.State).Value = State.Keep) Or (.Visible = True And .Cells(Col.State).Value = State.Add) Then
                        .Cells(Col.State).Value = State.Add
                        .Cells(Col.Flag).Value = False
                    Else
                        .Cells(Col.State).Value = State.OverLap
                        .Cells(Col.Flag).Value = True
                    End If

                    .Cells(Col.Name).Style = r_Style

                    .Visible = True

                End With

                With dgvSeries_NS.Rows(Index)

                    .Cells(Col.Index).Value = Index
                    .Cells(Col.Name).Value = Series

                    ' Same rule with visibility inverted, because this grid shows the opposite
                    ' rows, so both grids end with the same State. The chosen folder becomes this
                    ' row's Path, which is the copy source in add_List.
                    If ret = False Or (.Visible = True And .Cells(Col.State).Value = State.Keep) Or (.Visible = False And .Cells(Col.State).Value = State.Add) Then
                        .Cells(Col.State).Value = State.Add
                        .Cells(Col.Flag).Value = False
                    Else
                        .Cells(Col.State).Value = State.OverLap
                        .Cells(Col.Flag).Value = True
                    End If

                    .Cells(Col.Path).Value = retPath
                    .Cells(Col.Name).Style = r_Style

                    ' Hidden here while shown in the in-use grid, marking a pending addition.
                    .Visible = False

                End With

            End If

            ReferenceSeriesAdd = True
            GoTo ExitTrue

        Catch ex As Exception
            GoTo ExitTrue
        Finally
            ' Runs even on the GoTo exits, so DPath always gets the dialog's last path;
            ' SelectedPath is cleared afterwards.
            DPath = FolderBrowser.SelectedPath
            FolderBrowser.SelectedPath = ""
        End Try

ExitTrue:


    End Function

End Class
End Namespace
