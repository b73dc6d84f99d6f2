' Shows error messages in a one-column grid and puts the mouse pointer back when the form closes.
' DspErr is the entry point. It saves the current pointer in PVT_PrevPointer and sets up the grid.
' It then fills the grid with either a title or, through SetErrList, the messages whose bits match
' the error value. CmdExit_Click and ConnectError both restore the saved pointer and close the
' form.
Option Strict Off
Option Explicit On

Namespace Project1
Friend Class FrmSelretiaErr
	Inherits System.Windows.Forms.Form
	Private PVT_PrevPointer As Object
	
	''' <summary>
	''' Clears the grid, then tests each Glb0.GLB_SelretiaErrBit entry against er with a bitwise
	''' And. For example, er 5 adds the messages of entries with ErrBit 1 or 4, but not 2.
	''' </summary>
	Private Sub SetErrList(ByRef er As Short)
		Dim fx As Short
		
		' アラームの表示を行う
        dgvErrorMessage.RowCount = 0
		For fx = LBound(Glb0.GLB_SelretiaErrBit) To UBound(Glb0.GLB_SelretiaErrBit)
			If (Glb0.GLB_SelretiaErrBit(fx).ErrBit And er) Then
                Me.dgvErrorMessage.RowCount += 1
                dgvErrorMessage.Rows(dgvErrorMessage.RowCount - 1).Cells(0).Value = Glb0.GLB_SelretiaErrBit(fx).ErrBitMessage
			End If
		Next fx
	End Sub

    Public Sub DspErr(ByVal Title As String, ByVal ErrByt As Short)
        ' Because dm is Static, it keeps its value between calls. A repeat call with the same
        ' ErrByt skips the rebuild and only brings the form to the front. Since dm starts at 0, a
        ' first call with ErrByt 0 does nothing more than that.
        Static dm As Short = 0

        If dm <> ErrByt Then

            dm = ErrByt
            ' The saved pointer is what both close paths restore.
            PVT_PrevPointer = System.Windows.Forms.Cursor.Current

            ' --- カレントポインタの通常マーク設定 ---
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' 登録罫線
            With Me.dgvErrorMessage
                .ColumnCount = 1

                .RowCount = 0

                .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.TopRight
                ' The row header is hidden, and the one column takes 95% of the grid width, so a
                ' grid 400 wide gives a column 380 wide.
                .RowHeadersWidth = Me.dgvErrorMessage.Width * 0.05
                .RowHeadersVisible = False
                .ColumnHeadersVisible = False

                .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                .Columns(0).Name = rm.GetString("frmSelretia_FrmSelretia_ItemName").ToString '"アイテム"
                .Columns(0).Width = .Width * 0.95
                .Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(0).Resizable = DataGridViewTriState.False
                .Columns(0).CellTemplate.Style.WrapMode = DataGridViewTriState.True
                .Columns(0).AutoSizeMode = DataGridViewAutoSizeColumnMode.None

                .SelectionMode = DataGridViewSelectionMode.CellSelect
                .MultiSelect = False

                .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
            End With

            ' A non-empty Title replaces the bit list with one row. An empty Title with ErrByt 0
            ' leaves the grid empty and returns before BringToFront.
            If Title = "" Then
                If ErrByt <> 0 Then
                    SetErrList(ErrByt)
                Else
                    Exit Sub
                End If
            Else
                Me.dgvErrorMessage.RowCount = 1
                Me.dgvErrorMessage.Rows(0).Cells(0).Value = Title
            End If
        End If
        Me.BringToFront()
    End Sub

    Private Sub CmdExit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdExit.Click
        '' --- カレントポインタの通常マーク設定 ---
        System.Windows.Forms.Cursor.Current = PVT_PrevPointer
        Me.Close()
    End Sub

    Public Sub ConnectError()
        '' --- カレントポインタの通常マーク設定 ---
        System.Windows.Forms.Cursor.Current = PVT_PrevPointer
        Me.Close()
    End Sub

    Private Sub FrmSelretiaErr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim X As Integer
        Dim Y As Integer

        ' A minimised Panaterm is skipped, so the form keeps its designer position.
        If Panaterm.WindowState <> System.Windows.Forms.FormWindowState.Minimized Then
            ' This centres the form over Welvarex; for example, Left 100, Width 800 and a form
            ' width of 300 give X 350.
            X = CInt(Panaterm.Left + (Panaterm.Width - Me.Width) / 2)
            Y = CInt(Panaterm.Top + (Panaterm.Height - Me.Height) / 2)
            Me.Left = X
            Me.Top = Y
        End If
        Me.Icon = rm.GetObject("IcoWELVAREX")
        Me.Font = AppFonts.MiddleFont(False)

        Me.Activate()
    End Sub

    Private Sub ToolTip1_Popup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PopupEventArgs) Handles ToolTip1.Popup
        Try
            ' Hides tooltips for disabled controls. The empty Catch ignores failures, such as an
            ' AssociatedWindow that is not a Control.
            If CType(e.AssociatedWindow, System.Windows.Forms.Control).Enabled = False Then
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim str, ctlStr As String
        str = rm.GetString("FrmAlm_FrmAlm_CmdAlmClr_Click_Clear").ToString '"クリア"
        ctlStr = "よろしいですか？"
        ' MSDA_AlmClr is called with 0 only after the user confirms.
        If UTY_Sure(str, ctlStr) = False Then Exit Sub

        Dim arg As Short
        arg = 0
        Void = MSDA_AlmClr(arg)

    End Sub
End Class
End Namespace
