' Shows an MDI child form that polls the device for general-purpose memory values and lists them
' in a grid. On load it collects the GLB_GP_Para entries whose kind is "GM" or "PM" into
' GridDataPM and caps the row count to that number. It then builds one grid row per monitored
' slot, each with a spinner choosing which entry that row watches. A timer re-reads the spinners
' on each tick, asks msd_cmd.MSD_Get_GPMemoryData for the values, and rewrites the text in the
' Bin, Dec or Hex form chosen in the combo box. StopFlg keeps a tick from overlapping a refresh
' already in progress.
Option Strict Off
Option Explicit On 
Imports DataGridViewNumericUpDownElements
Imports System.IO
Namespace Project1
Partial Friend Class FrmProgMonitor
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Column positions in dgvProgData. RowNo holds the editable selection, Settings the formatted
	''' text, and Value and Index are hidden copies of the raw value and the GLB_GP_Para index.
	''' </summary>
	Private Enum ColItem
		RowNo = 0
		Value = 1
		Settings = 2
		Index = 3
	End Enum

    Private m_EditingControl As DataGridViewTextBoxEditingControl
    Dim fOnline As Boolean
    Dim LoadFlg As Boolean
    ''' <summary>
    ''' True during loading, a timer refresh or a display-mode switch; a timer tick that finds it
    ''' set does nothing.
    ''' </summary>
    Dim StopFlg As Boolean
    '2009/07/01
    Dim GPMemIndex() As Integer
    ''' <summary>
    ''' GPMemIndex and GPMemData are parallel arrays of length P_MoniCount. GPMemIndex(i) is the
    ''' GridDataPM position selected in row i, and GPMemData(i) is the value received for it.
    ''' </summary>
    Dim GPMemData() As Integer

    ''' <summary>
    ''' GLB_GP_Para indices of "GM"/"PM" entries in ascending order; stays Nothing when there are
    ''' none.
    ''' </summary>
    Private GridDataPM() As Integer
    ''' <summary>
    ''' Combo box index: 0 Bin, 1 Dec, 2 Hex; DNtoHN uses it to pick the formatter.
    ''' </summary>
    Private P_disp_sel As Integer
    ''' <summary>
    ''' Starts from GLB_ProgMoniCount and is lowered to GridDataPM.Length, so rows never outnumber
    ''' the monitorable entries.
    ''' </summary>
    Private P_MoniCount As Integer

    Sub InitControl()
        'color set
        Dim fg_color As Color
        Dim bg_color As Color
        fg_color = Color.Black
        bg_color = Color.White
    End Sub

    ''' <summary>
    ''' Attaches the form to Panaterm as its MDI parent and shows the parent.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.MdiParent = Panaterm
            Panaterm.Show()
    End Sub

    ''' <summary>
    ''' The parent's menu, toolbar and the timer stay disabled until setup ends, so nothing touches
    ''' the half-built grid. The order matters: SetTSCmbBox sets P_disp_sel before cells are
    ''' formatted, and InitProgMoniData sizes the arrays that InitDataGridView reads.
    ''' </summary>
    Private Sub FrmProgMonitor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadFlg = True
        StopFlg = True
        Panaterm.MainMenu1.Enabled = False
        Panaterm.ToolStrip1.Enabled = False
        TimGetDate.Enabled = False

        'Screen position
        StartPosition = FormStartPosition.Manual
        Location = New Point(0, 0)

        'Display icon on window
        Me.Icon = rm.GetObject("IcoWELVAREX")

        'Set language
        Dim abspath As String
        ' The help file name gets a localized prefix; if the file is missing, F1 help is turned
        ' off for the form.
        Dim relpath As String = "help\" + rm.GetString("defFileLanguage") + "Programmable.pdf"
        abspath = UTY_AppFullPath(relpath)

        'Set help file
        If System.IO.File.Exists(abspath) Then
            HelpProvider1.HelpNamespace = abspath
            HelpProvider1.SetShowHelp(Me, True)
        Else
            HelpProvider1.HelpNamespace = ""
            HelpProvider1.SetShowHelp(Me, False)
        End If

        P_MoniCount = GLB_ProgMoniCount 'プログラム機能のモニタ数設定(Blockeditor.basに定義)
        InitControl()
        If PTM Then
            fOnline = True
        Else
            fOnline = False
        End If
        '進度＆制御モード表示設定


        Call SetTSCmbBox()
        Call InitProgMoniData()
        Call InitDataGridView()


        ' Runs after the grid is built because it reads the row selections back from the RowNo
        ' cells; the received values appear in the grid at the next timer refresh.
        Call GPMemoryRecve()

        LoadFlg = False
        TimGetDate.Enabled = True
        StopFlg = False
        Panaterm.MainMenu1.Enabled = True
        Panaterm.ToolStrip1.Enabled = True

        '初期フォーカス設定：2010/4/22
        Me.dgvProgData.Select()

    End Sub

    Private Sub SetTSCmbBox()
        '進度＆制御モード切替コンボボックス設定
        TSCmbExchg.Items.Add("Bin")
        TSCmbExchg.Items.Add("Dec")
        TSCmbExchg.Items.Add("Hex")
        ' Hex is the default display.
        TSCmbExchg.SelectedIndex = 2
        P_disp_sel = TSCmbExchg.SelectedIndex

    End Sub


    ''' <summary>
    ''' Example: kinds "PM","X","GM" give GridDataPM = {0,2}; with GLB_ProgMoniCount 8, P_MoniCount
    ''' drops to 2, and rows 0 and 1 start out selecting positions 0 and 1. With no matches,
    ''' P_MoniCount is 0 and ReDim(-1) leaves both arrays empty.
    ''' </summary>
    Private Sub InitProgMoniData()
        Dim i As Integer
        Dim code As String
        Dim pCount As Integer

        pCount = 0
        For i = 0 To GLB_GP_Para.Length - 1
            code = GLB_GP_Para(i).kind
            If code = "GM" OrElse code = "PM" Then
                ' Grows the array by one slot for each match, keeping earlier entries.
                ReDim Preserve GridDataPM(pCount)
                GridDataPM(pCount) = i
                pCount += 1
            End If
        Next

        If GridDataPM Is Nothing Then
            P_MoniCount = 0
        ElseIf P_MoniCount > GridDataPM.Length Then
            P_MoniCount = GridDataPM.Length
        End If

        ReDim GPMemIndex(P_MoniCount - 1)
        ReDim GPMemData(P_MoniCount - 1)
        For i = 0 To P_MoniCount - 1
            GPMemIndex(i) = i
            GPMemData(i) = 0
        Next
    End Sub

    Private Sub InitDataGridView()
        Dim i As Integer
        Dim stlye_fm As String
        Dim cel As DataGridViewNumericUpDownElements.DataGridViewNumericUpDownCell

        ' "#0" padded to three characters becomes "#00", so the row spinner shows at least two
        ' digits, e.g. 5 as "05".
        stlye_fm = "#0"
        stlye_fm = stlye_fm.PadRight(3, "0")

        With dgvProgData

            .DefaultCellStyle.WrapMode = DataGridViewTriState.[False]
            .ColumnCount = 4
            .RowCount = P_MoniCount

            .TopLeftHeaderCell.Style.Alignment = DataGridViewContentAlignment.TopLeft
            .TopLeftHeaderCell.Value = ""
            .RowHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .RowHeadersWidth = (.Width * 5) \ 100
            .RowHeadersVisible = False '行番号を非表示 2008/12/10
            .Columns(ColItem.RowNo).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.RowNo).Name = rm.GetString("FrmGadj_dvgParam_1_No")   'No.
            .Columns(ColItem.RowNo).FillWeight = 10
            .Columns(ColItem.RowNo).ReadOnly = False
            .Columns(ColItem.Value).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Value).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns(ColItem.Value).FillWeight = 10
            .Columns(ColItem.Value).Visible = False
            .Columns(ColItem.Settings).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Settings).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns(ColItem.Settings).FillWeight = 94
            .Columns(ColItem.Settings).ReadOnly = True
            .Columns(ColItem.Index).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            .Columns(ColItem.Index).Name = rm.GetString("FrmGadj_dvgParam_1_Setbtn")
            .Columns(ColItem.Index).FillWeight = 10
            .Columns(ColItem.Index).Visible = False
            'Sort
            .Columns(ColItem.RowNo).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Value).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Settings).SortMode = DataGridViewColumnSortMode.NotSortable
            .Columns(ColItem.Index).SortMode = DataGridViewColumnSortMode.NotSortable
            '行見出し幅固定
            .RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            '列幅変更無効
            .Columns(ColItem.RowNo).Resizable = DataGridViewTriState.[False]
            .Columns(ColItem.Value).Resizable = DataGridViewTriState.[False]
            .Columns(ColItem.Settings).Resizable = DataGridViewTriState.[False]
            .Columns(ColItem.Index).Resizable = DataGridViewTriState.[False]

            '行選択 単数選択
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .MultiSelect = False
            '直接編集
            .EditMode = DataGridViewEditMode.EditOnEnter

        End With

        'Rows
        With dgvProgData
            .SuspendLayout()
            For i = 0 To P_MoniCount - 1
                cel = New DataGridViewNumericUpDownCell
                cel.DecimalPlaces = 0
                cel.Style.Format = stlye_fm
                cel.Increment = 1
                cel.Minimum = 0
                ' The spinner ranges over positions in GridDataPM, so a row can select only a
                ' monitorable entry.
                cel.Maximum = GridDataPM.Length - 1
                ' Maps the row's selected position to its GLB_GP_Para index; the index is stored
                ' in the hidden Index column and passed to DNtoHN.
                Dim index As Integer = GridDataPM(GPMemIndex(i))
                'アライメント設定
                .Rows(i).Cells(ColItem.RowNo) = cel
                .Rows(i).Cells(ColItem.RowNo).Value = GPMemIndex(i) 'index
                .Rows(i).Cells(ColItem.Value).Value = GPMemData(i)
                .Rows(i).Cells(ColItem.Index).Value = index
                .Rows(i).Cells(ColItem.Settings).Value = DNtoHN(GPMemData(i).ToString, index, True)
            Next i
            .ResumeLayout()
        End With
    End Sub

    Private Sub working(ByRef msg As String, ByRef SW As Boolean)

        If msg <> "" Then
            Panaterm.UpdStat(msg)
        End If

        If SW = True Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Rewrites the hidden value, hidden index and formatted text of each row from the arrays. It
    ''' leaves RowNo alone so the user's current selection is kept. It does nothing when there are
    ''' no GP entries.
    ''' </summary>
    Private Sub RefreshDgvProgData()
        Dim i As Integer
        Dim index As Integer

        If GridDataPM Is Nothing Then Return
        If GridDataPM.Length <= 0 Then Return

        With dgvProgData
            .SuspendLayout()
            For i = 0 To P_MoniCount - 1
                index = GridDataPM(GPMemIndex(i))
                .Rows(i).Cells(ColItem.Value).Value = GPMemData(i)
                .Rows(i).Cells(ColItem.Index).Value = index
                .Rows(i).Cells(ColItem.Settings).Value = DNtoHN(GPMemData(i).ToString, index, True) '2009/02/12
            Next i
            .ResumeLayout()
        End With
    End Sub

    ''' <summary>
    ''' Reformats the stored GPMemData in the new mode without a new device read. StopFlg makes any
    ''' tick that fires meanwhile skip its work.
    ''' </summary>
    Private Sub TSCmbExchg_DropDownClosed(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles TSCmbExchg.DropDownClosed
        '2009/02/12
        '進度＆制御モード切替コンボボックスが閉じられた時の処理

        StopFlg = True  '2009/02/12

        P_disp_sel = TSCmbExchg.SelectedIndex

        Call RefreshDgvProgData()
        '初期フォーカス設定：2010/4/22
        Me.dgvProgData.Select()
        Me.Focus()
        StopFlg = False '2009/02/12

    End Sub

    ''' <summary>
    ''' The static flag is set on the first closing event and never cleared, so any later closing
    ''' request on this form is cancelled.
    ''' </summary>
    Private Sub FrmBlockEditor_FormClosing(sender As Object, _
                          e As FormClosingEventArgs) Handles Me.FormClosing
        Static inRecursion As Boolean = False

        '再帰呼び出しかどうか調べる
        If Not inRecursion Then
            'Form1.Closeが呼ばれた
            inRecursion = True
        Else
            '再帰呼び出しの場合
            'すでに実行中なので、
            '再帰呼び出しの場合は何もしない
            e.Cancel = True
        End If
    End Sub

    Private Sub set_end_Click()
        Me.Close()
    End Sub

    Private Sub FrmBlockEditor_FormClosed(sender As Object, _
        e As FormClosedEventArgs) Handles Me.FormClosed
        ' Stops polling once the form is gone.
        TimGetDate.Enabled = False
    End Sub

    ''' <summary>
    ''' Called from outside to clear the online flag and close the form.
    ''' </summary>
    Public Sub ConnectError()
        fOnline = False 'Online status reset 
        Me.Close()
    End Sub

    ''' <summary>
    ''' A hidden form turns the timer off for good. DoEvents lets pending UI events run first; if
    ''' one of them has set StopFlg, this tick is skipped.
    ''' </summary>
    Private Sub TimGetData_Tick(sender As Object, e As EventArgs) Handles TimGetDate.Tick
        If Not Me.Visible Then
            TimGetDate.Enabled = False
            Exit Sub
        End If

        System.Windows.Forms.Application.DoEvents()
        If StopFlg = True Then Exit Sub
        StopFlg = True

        ' A failed read closes the monitor instead of refreshing it.
        If Not GPMemoryRecve() Then
            Me.Close()
        Else
            Call RefreshDgvProgData()
        End If

        If (Panaterm.IsCloseGoing(TimGetDate)) Or (ErrorClose = True) Then
            StopFlg = False
            Exit Sub
        End If

        StopFlg = False
    End Sub


    ''' <summary>
    ''' Commits any pending spinner edit so the value typed in is the one read. It then copies each
    ''' RowNo value into GPMemIndex, relying on Option Strict Off to convert it, and has the device
    ''' fill GPMemData. A false result or any exception shows the communication error and returns
    ''' False.
    ''' </summary>
    Private Function GPMemoryRecve() As Boolean
        GPMemoryRecve = False

        Dim i As Integer

        Try

            With dgvProgData
                For i = 0 To P_MoniCount - 1
                    If .Rows(i).Cells(ColItem.RowNo).IsInEditMode Then
                        .CommitEdit(DataGridViewDataErrorContexts.Commit)
                    End If
                    GPMemIndex(i) = .Rows(i).Cells(ColItem.RowNo).Value 'index
                Next i
            End With

            If Not msd_cmd.MSD_Get_GPMemoryData(GPMemIndex, GPMemData) Then
                MsgBox(rm.GetString("FrmProgMonitor_FrmProgMonitor_ReceveGPMemoryErr"), _
                    MsgBoxStyle.OkOnly, rm.GetString("CommunicationError"))
                Exit Function
            End If

        Catch ex As Exception
            MsgBox(rm.GetString("FrmProgMonitor_FrmProgMonitor_ReceveGPMemoryErr"), _
                   MsgBoxStyle.OkOnly, rm.GetString("CommunicationError"))
            Exit Function
        End Try
        GPMemoryRecve = True
    End Function


    ''' <summary>
    ''' Any P_disp_sel outside 0 to 2 yields an empty string.
    ''' </summary>
    Private Function DNtoHN(ByRef Text As String, ByVal i As Integer, ByVal suffix As Boolean) As String
        '表示方法選択に応じて、数値の文字列表現を返す（１０進、２進、１６進）

        If P_disp_sel = 1 Then
            DNtoHN = UTY_ExchgDec(Text, i)
        ElseIf P_disp_sel = 2 Then
            DNtoHN = UTY_ExchgHex(Text, i, suffix)
        ElseIf P_disp_sel = 0 Then
            DNtoHN = UTY_ExchgBit(Text, i, suffix)
        Else
            DNtoHN = ""
        End If
    End Function

    ''' <summary>
    ''' Updates the parent's File menu items for this form each time that menu opens.
    ''' </summary>
    Private Sub MnuFil_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuFil.DropDownOpening
        'File項目がアクティブの時にAll CloseおよびAll saveの設定
        Panaterm.MnuFilEnable(Me)
    End Sub

    Private Sub MnuInSatu_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MnuInSatu.Click
    End Sub

    Private Sub MenuScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuScreen.Click
		' Passes the form's size, position and window state to GetScreen.
		Call GetScreen(Size, Location.Y, Location.X, Me.WindowState)
	End Sub
End Class
End Namespace
