' Dialog that lets the user pick, for one output pin, a sign for each of three grid columns
' (dvgCIPosition, dvgCISpeed, dvgCIToruku) from the table Glb0.GLB_PinDoSelection, and writes the
' picks back into GLB_PinAssign. Load builds the grid through GetGridINData, then marks the rows
' that match the pin's current signs. Mouse clicks record the picked row per column in m_Position,
' m_Speed and m_Toruku. Arrow and Tab keys set MoveFlg or TabFlg, so the next CellEnter restores
' the recorded picks instead of taking a new one. StopFlg and LoadFlg keep every handler idle
' until Load finishes. CmdOk requires all three picks and runs ErrorCheck against the global rule
' tables, then updates the pin's entry, packs the three values into one number and copies the
' result to related entries.
Namespace Project1
Partial Public Class FrmAssignOUT
    ''' <summary>
    ''' Starts False, so the Activated, CellEnter, click, key, resize and OK handlers, which all
    ''' test it, do nothing until Load sets it.
    ''' </summary>
    Private LoadFlg As Boolean = False      'TRUE=ﾛｰﾄﾞ完了
    Private StopFlg As Boolean              'TRUE=処理中（画面がロックされ中断部分有り）
    ''' <summary>
    ''' Set by the Tab key in dvgInpData_KeyDown. The next CellEnter sees it, re-marks the recorded
    ''' picks instead of taking a new one, and clears it.
    ''' </summary>
    Private TabFlg As Boolean
    ''' <summary>
    ''' Same role as TabFlg for the Left and Right keys, so moving the current cell with arrows does
    ''' not change any pick.
    ''' </summary>
    Private MoveFlg As Boolean

    ''' <summary>
    ''' 0 only during the first GetGridINData call from Load, and 1 afterwards. The value changes
    ''' the interim row counts that GetGridINData sets before its final count.
    ''' </summary>
    Private GridStartFlg As Integer

    ''' <summary>
    ''' m_Position, m_Speed and m_Toruku hold the picked row in columns 0, 1 and 2, or -1 for no
    ''' pick. Grid row i was filled from GLB_PinDoSelection(column, i), so CmdOk uses the same index
    ''' to read the command number and value.
    ''' </summary>
    Private m_Position As Integer
    Private m_Speed As Integer
    Private m_Toruku As Integer

    ''' <summary>
    ''' Widths used by GetGridINData. min is each column's MinimumWidth. The other three are the
    ''' floor a column is raised to when a third of the grid is narrower.
    ''' </summary>
    Private Enum dvgInpData_Min
        min = 5
        dvgCIPosition = 120
        dvgCISeed = 120
        dvgCIToruku = 120
    End Enum

    ''' <summary>
    ''' One cell of the grid's source data. GridDataSet(c, r) holds column c (0 to 2) and row r,
    ''' copied from Glb0.GLB_PinDoSelection by GetGridINData.
    ''' </summary>
    Private Structure GridParaIN
        Dim CommandNo As Integer
        Dim CommunicationSign As String
    End Structure
    Private GridDataSet(2, Glb0.GLB_PinDoSelectionPinCount) As GridParaIN

    ''' <summary>
    ''' Regular-style copy of the small application font with character set 128, applied to the grid
    ''' cells in GetGridINData. It must be created before GetGridINData runs.
    ''' </summary>
    Private m_ItemFont As Font
    ''' <summary>
    ''' Runs while Exec shows the dialog. Centers the dialog on the main window and builds the grid.
    ''' Then, for the pin number held in FrmAssign.g_GetStrNo, it pre-selects in each column the
    ''' first row whose text equals that entry's current sign, with any trailing sign character
    ''' removed.
    ''' </summary>
    Private Sub FrmAssign_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim IN_Data_NAME As String          '入力データ名（IN1)
        Dim IN_Data_SIGN As String          '入力データ信号（AD2?)
        Dim IN_Data_PIN As Integer          'Pin
        Dim Sabun As String                 '差分用
        Dim WORS As String                  'ワーク


        Dim Data0 As Byte                   'コマンドデータ(Byte)
        Dim Data1 As Byte                   'コマンドデータ(Byte)
        Dim Data2 As Byte                   'コマンドデータ(Byte)

        Dim PositionSign As String          'ポジション制御(COM_DO1-)
        Dim SpeedSign As String             'スピード（COM_DO2-)
        Dim TorukuSign As String            'トルク（COM_DO3-)

        Dim i As Integer                    'ループカウンタ
        Dim i2 As Integer                   'ループカウンタ


        '!!! Don't Modify this Block !!!!!!!!!!!!!
        If AutoScrolEnable(Me.Name, Me.GetType) Then
            Me.AutoScroll = True
        End If

        ' A minimized Welvarex has no useful bounds to center on, so the default position is kept.
        If Panaterm.WindowState = FormWindowState.Minimized Then
        Else
            ' The / gives a Double that is rounded when stored, placing the dialog's center on the
            ' main window's center; e.g. a 1000-wide main window at Left 100 and a 400-wide dialog
            ' give 100 + 300 = 400.
            Me.Left = Panaterm.Left + ((Panaterm.Width - Me.Width) / 2)
            Me.Top = Panaterm.Top + ((Panaterm.Height - Me.Height) / 2)
        End If
        '!!! Don't Modify this Block !!!!!!!!!!!!!


        '画面上に表示されるアイコンを設定
        Me.Icon = CType(rm.GetObject("IcoWELVAREX"), System.Drawing.Icon)

        '初期設定 ============================================
        Me.LoadFlg = True           'ロード完了
        ' Kept True until the end of Load. GetGridINData selects row 0, and the loops below change
        ' cell selection; the grid events this fires must not be taken as user picks.
        Me.StopFlg = True           '中断中であることを示します
        Me.TabFlg = False
        Me.MoveFlg = False

        Me.m_ItemFont = New Font(AppFonts.SmallFont().Name, AppFonts.SmallFont().Size, FontStyle.Regular,
                               GraphicsUnit.Point, CType(128, Byte))
        Me.Font = AppFonts.MiddleFont

        ' With GridStartFlg 0, GetGridINData sizes the empty grid from its height without the
        ' reductions used on later calls. It is set to 1 afterwards even if no data was found, so
        ' resizes use the later-call sizing.
        Me.GridStartFlg = 0
        GetGridINData(True)
        Me.GridStartFlg = 1

        ' No picks until the matching loops below find a row. CmdOk refuses to save while any
        ' column is still -1.
        Me.m_Position = -1
        Me.m_Speed = -1
        Me.m_Toruku = -1

        ' Finds the assignment entry whose PinNo equals the pin number that the calling form holds
        ' in g_GetStrNo.
        For i = 0 To GLB_PinAssign.Length - 1
            If GLB_PinAssign(i).PinNo = CInt(FrmAssign.g_GetStrNo) Then
                PositionSign = GLB_PinAssign(i).Position.CommunicationSign
                ' A stored sign may end in a half- or full-width plus or minus, and the grid text
                ' is compared without it. So one such trailing character is cut first; e.g. 'AB+'
                ' becomes 'AB'.
                Sabun = Microsoft.VisualBasic.Right(PositionSign, 1)
                If Sabun = "-" OrElse Sabun = "+" OrElse Sabun = "－" OrElse Sabun = "＋" Then
                    PositionSign = Microsoft.VisualBasic.Left(PositionSign, Microsoft.VisualBasic.Len(PositionSign) - 1)
                End If
                SpeedSign = GLB_PinAssign(i).Speed.CommunicationSign
                Sabun = Microsoft.VisualBasic.Right(SpeedSign, 1)
                If Sabun = "-" OrElse Sabun = "+" OrElse Sabun = "－" OrElse Sabun = "＋" Then
                    SpeedSign = Microsoft.VisualBasic.Left(SpeedSign, Microsoft.VisualBasic.Len(SpeedSign) - 1)
                End If
                TorukuSign = GLB_PinAssign(i).Toruku.CommunicationSign
                Sabun = Microsoft.VisualBasic.Right(TorukuSign, 1)
                If Sabun = "-" OrElse Sabun = "+" OrElse Sabun = "－" OrElse Sabun = "＋" Then
                    TorukuSign = Microsoft.VisualBasic.Left(TorukuSign, Microsoft.VisualBasic.Len(TorukuSign) - 1)
                End If

                ' Each cell in the column is deselected first, so the column ends with only the
                ' matching row highlighted. When several rows match, the m_Position < 0 test keeps
                ' the first.
                For i2 = 0 To Glb0.GLB_PinDoSelectionPinCount
                    dvgInpData.Rows(i2).Cells("dvgCIPosition").Selected = False
                    If dvgInpData.Rows(i2).Cells("dvgCIPosition").Value.ToString() = PositionSign Then
                        If Me.m_Position < 0 Then
                            dvgInpData.Rows(i2).Cells("dvgCIPosition").Selected = True
                            Me.m_Position = i2
                        End If
                    End If
                Next
                ' Same scan for column dvgCISpeed against SpeedSign, recording m_Speed.
                For i2 = 0 To Glb0.GLB_PinDoSelectionPinCount
                    dvgInpData.Rows(i2).Cells("dvgCISpeed").Selected = False
                    If dvgInpData.Rows(i2).Cells("dvgCISpeed").Value.ToString() = SpeedSign Then
                        If Me.m_Speed < 0 Then
                            dvgInpData.Rows(i2).Cells("dvgCISpeed").Selected = True
                            Me.m_Speed = i2
                        End If
                    End If
                Next
                ' Same scan for column dvgCIToruku against TorukuSign, recording m_Toruku.
                For i2 = 0 To Glb0.GLB_PinDoSelectionPinCount
                    dvgInpData.Rows(i2).Cells("dvgCIToruku").Selected = False
                    If dvgInpData.Rows(i2).Cells("dvgCIToruku").Value.ToString() = TorukuSign Then
                        If Me.m_Toruku < 0 Then
                            dvgInpData.Rows(i2).Cells("dvgCIToruku").Selected = True
                            Me.m_Toruku = i2
                        End If
                    End If
                Next

            End If
        Next
        ' StopFlg is released only now, after all selections are in place, so the handlers start
        ' reacting to the user.
        Me.CmdOk.Focus()
        Me.StopFlg = False
        Me.Activate()

    End Sub
    ''' <summary>
    ''' Shows the dialog modally over OwnerForm, and Load runs during ShowDialog. Returns when the
    ''' form closes: CmdCancel always closes it, and CmdOk closes it after its checks pass.
    ''' </summary>
    Public Sub Exec(ByRef OwnerForm As System.Windows.Forms.Form)
        Me.ShowDialog(OwnerForm)
    End Sub
    ''' <summary>
    ''' Each time the dialog is activated after loading, focus goes back to OK.
    ''' </summary>
    Private Sub FrmAssignOUT_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            Me.CmdOk.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Fires whenever the current cell changes. A move with no key flag takes a new pick. A move
    ''' from Tab or an arrow key (TabFlg or MoveFlg set in KeyDown) re-marks the recorded picks and
    ''' clears the flag, so keyboard navigation never changes a pick.
    ''' </summary>
    Private Sub dvgInpData_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dvgInpData.CellEnter
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            Try
                If Me.TabFlg = False And Me.MoveFlg = False Then
                    If Me.dvgInpData.SelectedCells.Count > 0 Then
                        GetGridActivateGet()
                    End If
                ElseIf Me.MoveFlg = False Then
                    GetGridRestoration()
                    Me.TabFlg = False
                Else
                    GetGridRestoration()
                    Me.MoveFlg = False
                End If
            Catch ex As Exception

                ' Any exception is reported with a message instead of leaving the event handler.
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Click and double-click both record the clicked cell as its column's pick. This matters
    ''' because a click on the cell that is already current raises no CellEnter.
    ''' </summary>
    Private Sub dvgInpData_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgInpData.CellMouseClick
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            Try
                GetGridActivateGet()
            Catch ex As Exception
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Same as a single click; the pick is recorded again.
    ''' </summary>
    Private Sub dvgInpData_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dvgInpData.CellMouseDoubleClick
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            Try
                GetGridActivateGet()
            Catch ex As Exception
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Arrow and Tab keys only set flags here. The CellEnter that follows the move reads them.
    ''' </summary>
    Private Sub dvgInpData_KeyDown(sender As Object, e As KeyEventArgs) Handles dvgInpData.KeyDown
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            ' Reading Item(2) needs at least three selected cells, which is normally one per
            ' column. With fewer cells, -1 is used instead, because this handler has no Try.
            Dim pos = If(Me.dvgInpData.SelectedCells.Count > 2, Me.dvgInpData.SelectedCells.Item(2).ColumnIndex, -1)

            Select Case e.KeyCode
                ' Left and Right move the current cell to another column. MoveFlg makes the
                ' resulting CellEnter restore the picks rather than take the entered cell.
                Case Keys.Left

                    'ｸﾘｯｸを検出
                    Me.MoveFlg = True

                Case Keys.Right

                    'ｸﾘｯｸを検出
                    Me.MoveFlg = True

                ' Tab moves focus to the next control (Shift+Tab to the previous), counting only
                ' tab stops, including nested controls and wrapping around. TabFlg still makes the
                ' next CellEnter restore the picks.
                Case Keys.Tab

                    'ｸﾘｯｸを検出
                    Me.TabFlg = True

                    If e.Shift = True Then
                        Me.SelectNextControl(Me.ActiveControl, False, True, True, True)
                    Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If

            End Select

            StopFlg = False
        End If
    End Sub
    ''' <summary>
    ''' Closes without touching GLB_PinAssign, so picks made in the grid are discarded.
    ''' </summary>
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes the three picks into the GLB_PinAssign entry for pin FrmAssign.g_GetStrNo, copies
    ''' parts of it to related entries, and closes. Nothing is written when a column has no pick or
    ''' ErrorCheck fails; in that case the dialog stays open.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim pi As Integer
        Dim i As Integer

        Dim FFree As String

        Dim Ret As Boolean
        Dim IN_Data_NAME As String          '入力データ名（IN1)
        Dim IN_Data_SIGN As String          '入力データ信号（AD2?)
        Dim IN_Data_PIN As Integer          'Pin
        Dim vi As Integer
        Dim vimax As Integer
        Dim icolse As Integer

        Dim ParamAssortment As Integer      'GLB_PinAssign.ParamAssortment(作業用)
        Dim ParamNo As Integer              'GLB_PinAssign.ParamNo(作業用)
        Dim PinNo As Integer                'GLB_PinAssign.PinNo(作業用)
        Dim SetPinNo As Integer             'GLB_PinAssign.SetPinNo(作業用)

        Dim Work_long As Integer            'Work

        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            ' Name given to a column whose sign has no entry in GLB_PinNameSelection.
            FFree = rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString
            Try

                ' Each check names the missing column by its header text and leaves the dialog
                ' open.
                If Me.m_Position = -1 Then
                    MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", Me.dvgCIPosition.HeaderText))
                    Exit Sub
                End If
                If Me.m_Speed = -1 Then
                    MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", Me.dvgCISpeed.HeaderText))
                    Exit Sub
                End If
                If Me.m_Toruku = -1 Then
                    MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", Me.dvgCIToruku.HeaderText))
                    Exit Sub
                End If

                'Errチェック
                If ErrorCheck() = False Then Exit Sub


                icolse = GLB_PinNameSelection.Length - 1
                vimax = GLB_PinAssign.Length - 1

                ' Only the first entry with the pin number is updated (see Exit For below).
                For vi = 0 To vimax
                    '検索
                    '機能コード、パラメータナンバ、ピン番号、セット機能コード
                    If GLB_PinAssign(vi).PinNo = CInt(FrmAssign.g_GetStrNo) Then
                        GLB_PinAssign(vi).Position.CommunicationSign = dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Value.ToString
                        ' Row m_Position of the grid was filled from GLB_PinDoSelection(0,
                        ' m_Position), so the same index gives the command number and value that
                        ' belong to the chosen sign.
                        GLB_PinAssign(vi).Position.No = Glb0.GLB_PinDoSelection(0, m_Position).CommandNo
                        ' Point acts as a flag. It is 0, with Value 0, when the selection carries
                        ' no value; otherwise it is 1, with the selection's value.
                        If Glb0.GLB_PinDoSelection(0, m_Position).Value = 0 Then
                            GLB_PinAssign(vi).Position.Point = 0
                            GLB_PinAssign(vi).Position.Value = 0
                        Else
                            GLB_PinAssign(vi).Position.Point = 1
                            GLB_PinAssign(vi).Position.Value = Glb0.GLB_PinDoSelection(0, m_Position).Value
                        End If
                        ' This default name is replaced when GLB_PinNameSelection holds the sign.
                        ' The scan does not stop on a match, so the last matching entry wins.
                        GLB_PinAssign(vi).Position.CommunicationName = FFree

                        For pi = 0 To icolse
                            If GLB_PinNameSelection(pi).CommunicationSign = GLB_PinAssign(vi).Position.CommunicationSign Then
                                GLB_PinAssign(vi).Position.CommunicationName = GLB_PinNameSelection(pi).CommunicationName
                            End If
                        Next

                        ' FullColse receives an exact copy of the Position result just built.
                        GLB_PinAssign(vi).FullColse.CommunicationSign = GLB_PinAssign(vi).Position.CommunicationSign
                        GLB_PinAssign(vi).FullColse.CommunicationName = GLB_PinAssign(vi).Position.CommunicationName
                        GLB_PinAssign(vi).FullColse.No = GLB_PinAssign(vi).Position.No
                        GLB_PinAssign(vi).FullColse.Point = GLB_PinAssign(vi).Position.Point
                        GLB_PinAssign(vi).FullColse.Value = GLB_PinAssign(vi).Position.Value

                        ' Speed and Toruku repeat the Position steps, using rows 1 and 2 of
                        ' GLB_PinDoSelection.
                        GLB_PinAssign(vi).Speed.CommunicationSign = dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Value.ToString
                        GLB_PinAssign(vi).Speed.No = Glb0.GLB_PinDoSelection(1, m_Speed).CommandNo
                        If Glb0.GLB_PinDoSelection(1, m_Speed).Value = 0 Then
                            GLB_PinAssign(vi).Speed.Point = 0
                            GLB_PinAssign(vi).Speed.Value = 0
                        Else
                            GLB_PinAssign(vi).Speed.Point = 1
                            GLB_PinAssign(vi).Speed.Value = Glb0.GLB_PinDoSelection(1, m_Speed).Value
                        End If
                        GLB_PinAssign(vi).Speed.CommunicationName = FFree

                        For pi = 0 To icolse
                            If GLB_PinNameSelection(pi).CommunicationSign = GLB_PinAssign(vi).Speed.CommunicationSign Then
                                GLB_PinAssign(vi).Speed.CommunicationName = GLB_PinNameSelection(pi).CommunicationName
                            End If
                        Next

                        GLB_PinAssign(vi).Toruku.CommunicationSign = dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Value.ToString
                        GLB_PinAssign(vi).Toruku.No = Glb0.GLB_PinDoSelection(2, m_Toruku).CommandNo

                        If Glb0.GLB_PinDoSelection(2, m_Toruku).Value = 0 Then
                            GLB_PinAssign(vi).Toruku.Point = 0
                            GLB_PinAssign(vi).Toruku.Value = 0
                        Else
                            GLB_PinAssign(vi).Toruku.Point = 1
                            GLB_PinAssign(vi).Toruku.Value = Glb0.GLB_PinDoSelection(2, m_Toruku).Value
                        End If
                        GLB_PinAssign(vi).Toruku.CommunicationName = FFree

                        For pi = 0 To icolse
                            If GLB_PinNameSelection(pi).CommunicationSign = GLB_PinAssign(vi).Toruku.CommunicationSign Then
                                GLB_PinAssign(vi).Toruku.CommunicationName = GLB_PinNameSelection(pi).CommunicationName
                            End If
                        Next

                        ' Packs the low byte of each value into one number: Toruku in bits 16-23,
                        ' Speed in 8-15, Position in 0-7. E.g. Toruku 3, Speed 2 and Position 1
                        ' give 3*65536 + 2*256 + 1 = 197121 (&H030201). A value of 300 keeps only
                        ' 300 And &HFF = 44.
                        Work_long = (GLB_PinAssign(vi).Toruku.Value And &HFF) << 16
                        Work_long = Work_long + ((GLB_PinAssign(vi).Speed.Value And &HFF) << 8)
                        Work_long = Work_long + (GLB_PinAssign(vi).Position.Value And &HFF)

                        GLB_PinAssign(vi).Value = Work_long

                        ' Keys of the updated entry, read once before the other entries are
                        ' scanned.
                        ParamAssortment = GLB_PinAssign(vi).ParamAssortment
                        ParamNo = GLB_PinAssign(vi).ParamNo
                        PinNo = GLB_PinAssign(vi).PinNo
                        SetPinNo = GLB_PinAssign(vi).SetPinNo

                        '同一機能設定のあるものは反映させる
                        For i = 0 To vimax
                            ' Skips the entry that was just written.
                            If vi <> i Then

                                '同じパラメータ先頭（機能コードの場合）機能の場合
                                If ParamAssortment = GLB_PinAssign(i).ParamAssortment And ParamNo = GLB_PinAssign(i).ParamNo Then

                                    GLB_PinAssign(i).Position.CommunicationSign = GLB_PinAssign(vi).Position.CommunicationSign
                                    GLB_PinAssign(i).Position.CommunicationName = GLB_PinAssign(vi).Position.CommunicationName
                                    GLB_PinAssign(i).Position.No = GLB_PinAssign(vi).Position.No

                                    GLB_PinAssign(i).FullColse.CommunicationSign = GLB_PinAssign(vi).FullColse.CommunicationSign
                                    GLB_PinAssign(i).FullColse.CommunicationName = GLB_PinAssign(vi).FullColse.CommunicationName

                                    GLB_PinAssign(i).Speed.CommunicationSign = GLB_PinAssign(vi).Speed.CommunicationSign
                                    GLB_PinAssign(i).Speed.CommunicationName = GLB_PinAssign(vi).Speed.CommunicationName
                                    GLB_PinAssign(i).Speed.No = GLB_PinAssign(vi).Speed.No

                                    GLB_PinAssign(i).Toruku.CommunicationSign = GLB_PinAssign(vi).Toruku.CommunicationSign
                                    GLB_PinAssign(i).Toruku.CommunicationName = GLB_PinAssign(vi).Toruku.CommunicationName
                                    GLB_PinAssign(i).Toruku.No = GLB_PinAssign(vi).Toruku.No
                                End If


                                'PinNo = SetPinNoの場合
                                If PinNo = GLB_PinAssign(i).SetPinNo And SetPinNo = GLB_PinAssign(i).PinNo Then
                                    GLB_PinAssign(i).Value = GLB_PinAssign(vi).Value
                                End If

                            End If
                        Next
                        ' Stops after the first entry with the pin number, so later entries with
                        ' the same PinNo are left as they were.
                        Exit For
                    End If
                Next

                ' Closes even when no entry had the pin number; in that case nothing was changed.
                Me.Close()
            Catch ex As Exception
                ' An exception partway through leaves the fields already assigned in place and
                ' keeps the dialog open.
                MsgBox(rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Checks the three picked signs against global rule tables and shows a message for the first
    ''' rule broken. Returns True only when every check passes; each Exit Function returns the
    ''' default False. It needs all three m_ indexes to be valid rows, which CmdOk checks before
    ''' calling.
    ''' </summary>
    Private Function ErrorCheck() As Boolean
        Dim Ret As Boolean = False
        Dim IN_Data_NAME As String          '入力データ名（IN1)
        Dim IN_Data_SIGN As String          '入力データ信号（AD2?)
        Dim IN_Data_PIN As Integer          'Pin

        Dim i As Integer
        Dim i2 As Integer
        Dim imax As Integer
        Dim i2max As Integer

        Dim Sign As Boolean

        ' RowsWork gets one slot per grid column, but only slots 0 to 2 are filled; the loop below
        ' stops at any further column.
        imax = Me.dvgInpData.ColumnCount - 1
        ' The output numbers that the calling form holds in g_GetOUTNo decide which pin-dependent
        ' rules below apply.
        i2max = FrmAssign.g_GetOUTNo.Length - 1

        '初期設定 ============================================
        Dim RowsWork(imax) As String

        For i = 0 To imax
            RowsWork(i) = ""
        Next


        For i = 0 To imax
            Select Case i
                Case 0
                    RowsWork(i) = dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Value.ToString
                    IN_Data_NAME = Me.dvgCIPosition.HeaderText
                Case 1
                    RowsWork(i) = dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Value.ToString
                    IN_Data_NAME = Me.dvgCISpeed.HeaderText
                Case 2
                    RowsWork(i) = dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Value.ToString
                    IN_Data_NAME = Me.dvgCIToruku.HeaderText
                Case Else
                    Exit For
            End Select
            ' A pick whose text is '-' is refused outright.
            If RowsWork(i) = "-" Then
                MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_SelectErr2").ToString, "%SIGN%", "-"))
                Exit Function
            End If


            ' Exception table: a listed sign is allowed only when one of g_GetOUTNo equals that
            ' entry's PinNo. Sign starts True and is cleared by such a match. If the sign appears
            ' in several entries, one failing entry is enough to refuse it.
            For i2 = 0 To Glb0.GLB_PinDiExceptionPinCount - 1
                If RowsWork(i) = Glb0.GLB_PinDiException(i2).CommunicationSign Then
                    '禁止を探す
                    Sign = True
                    For ii = 0 To i2max
                        If FrmAssign.g_GetOUTNo(ii) = Glb0.GLB_PinDiException(i2).PinNo Then
                            Sign = False
                            Exit For
                        End If
                    Next
                    If Sign = True Then
                        MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_SelectErr1"), "%SIGN%", RowsWork(i)))
                        Exit Function
                    End If
                End If
            Next

            ' Inhibition table, the reverse rule: a listed sign is refused when any of g_GetOUTNo
            ' equals that entry's PinNo.
            For i2 = 0 To Glb0.GLB_PinInhibitionCount - 1
                If RowsWork(i) = Glb0.GLB_PinInhibition(i2).CommunicationSign Then
                    '禁止を探す
                    Sign = False
                    For ii = 0 To i2max
                        If FrmAssign.g_GetOUTNo(ii) = Glb0.GLB_PinInhibition(i2).PinNo Then
                            Sign = True
                        End If
                    Next

                    If Sign = True Then
                        MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_SelectErr1"), "%SIGN%", RowsWork(i)))
                        Exit Function
                    End If
                End If
            Next
        Next

        'ペア/モードの一方を設定した場合は他方も設定してください。
        For i2 = 0 To Glb0.GLB_PinSameSetCount - 1
            ' Sign ends True only when g_GetOUTNo contains this same-set entry's PinNo. It is
            ' reset on each element, and the scan stops at a match.
            For ii = 0 To i2max
                Sign = False
                If FrmAssign.g_GetOUTNo(ii) = Glb0.GLB_PinSameSet(i2).PinNo Then
                    Sign = True
                    Exit For
                End If
            Next

            ' For such an entry, using its sign in any column requires it in all three; e.g.
            ' picking it for column 0 alone brings up the DifferentSetErr message.
            If Sign = True Then
                If (RowsWork(0) = Glb0.GLB_PinSameSet(i2).CommunicationSign) _
                        OrElse (RowsWork(1) = Glb0.GLB_PinSameSet(i2).CommunicationSign) _
                        OrElse (RowsWork(2) = Glb0.GLB_PinSameSet(i2).CommunicationSign) Then

                    If RowsWork(0) <> Glb0.GLB_PinSameSet(i2).CommunicationSign _
                         OrElse RowsWork(1) <> Glb0.GLB_PinSameSet(i2).CommunicationSign _
                         OrElse RowsWork(2) <> Glb0.GLB_PinSameSet(i2).CommunicationSign Then
                        '異種設定（同じ信号をまたがって設定はNG)
                        MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSet(i2).CommunicationSign))
                        Exit Function
                    End If

                End If
            End If
        Next

        '同一信号
        For i2 = 0 To Glb0.GLB_PinSameSignCount - 1

            ' Same all-or-none rule for GLB_PinSameSign, applied to every listed sign whatever the
            ' pin number.
            If (RowsWork(0) = Glb0.GLB_PinSameSign(i2)) _
                   OrElse (RowsWork(1) = Glb0.GLB_PinSameSign(i2)) _
                    OrElse (RowsWork(2) = Glb0.GLB_PinSameSign(i2)) Then
                If RowsWork(0) <> Glb0.GLB_PinSameSign(i2) _
                    OrElse RowsWork(1) <> Glb0.GLB_PinSameSign(i2) _
                    OrElse RowsWork(2) <> Glb0.GLB_PinSameSign(i2) Then
                    '異種設定（同じ信号をまたがって設定はNG)
                    MsgBox(Replace(rm.GetString("FrmAssign_FrmAssign_DifferentSetErr"), "%SIGN%", Glb0.GLB_PinSameSign(i2)))
                    Exit Function
                End If
            End If
        Next

        ' Reached only when no check failed.
        ErrorCheck = True

    End Function

    ''' <summary>
    ''' Resizing rebuilds the rows and column widths for the new size, which drops the old rows and
    ''' their selection. Then the recorded picks, which still index the same data rows, are marked
    ''' again.
    ''' </summary>
    Private Sub FrmPara_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Me.StopFlg = False AndAlso Me.LoadFlg Then
            GetGridINData(True)
            GetGridRestoration()
        End If
    End Sub

    ''' <summary>
    ''' Clears the selection in rows 0 to GLB_PinDoSelectionPinCount of all three columns, then
    ''' selects each column's recorded row, so the grid shows exactly the current picks.
    ''' </summary>
    Private Sub GetGridRestoration()
        Dim i As Integer
        For i = 0 To Glb0.GLB_PinDoSelectionPinCount
            dvgInpData.Rows(i).Cells("dvgCIPosition").Selected = False
        Next
        For i = 0 To Glb0.GLB_PinDoSelectionPinCount
            dvgInpData.Rows(i).Cells("dvgCISpeed").Selected = False
        Next
        For i = 0 To Glb0.GLB_PinDoSelectionPinCount
            dvgInpData.Rows(i).Cells("dvgCIToruku").Selected = False
        Next


        If Me.m_Position > -1 Then
            dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Selected = True
        End If
        If Me.m_Speed > -1 Then
            dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Selected = True
        End If
        If Me.m_Toruku > -1 Then
            dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Takes the first selected cell as the user's new pick. Its column (0, 1 or 2) decides which
    ''' index gets its row, and other columns change nothing. All recorded picks are then selected
    ''' again so each column keeps a marked cell. Throws when no cell is selected; every caller
    ''' either checks the count first or catches the exception.
    ''' </summary>
    Private Sub GetGridActivateGet()
        Dim pos = Me.dvgInpData.SelectedCells.Item(0).ColumnIndex
        Dim pos2 = Me.dvgInpData.SelectedCells.Item(0).RowIndex

        Select Case pos
            Case 0
                m_Position = pos2
            Case 1
                m_Speed = pos2
            Case 2
                m_Toruku = pos2

        End Select

        If Me.m_Position > -1 Then
            dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Selected = True
        End If
        If Me.m_Speed > -1 Then
            dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Selected = True
        End If
        If Me.m_Toruku > -1 Then
            dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Selected = True
        End If


    End Sub


    ''' <summary>
    ''' Resets dvgInpData and, when p_SyoriFlg is True, refills it from Glb0.GLB_PinDoSelection. The
    ''' grid first shows blank rows sized to its height and is disabled. Only when the table has at
    ''' least one non-empty sign is the grid enabled, styled and given one row per table entry.
    ''' </summary>
    Private Function GetGridINData(ByVal p_SyoriFlg As Boolean) As Boolean
        Dim i As Integer
        Dim i2 As Integer
        Dim nod As New TreeNode

        '行数設定
        Dim RowCount As Integer
        Dim MaxWidth As Integer
        Dim Width As Integer
        ' Interim row count at 20 pixels a row; e.g. a height of 205 gives 10, or 9 once
        ' GridStartFlg is 1. The RowCount assignment below subtracts one more on those later
        ' calls.
        RowCount = Me.dvgInpData.Height \ 20
        If Me.GridStartFlg <> 0 Then
            RowCount = RowCount - 1
        End If

        Me.dvgInpData.Enabled = False
        ' Cutting to one row discards the old rows and their selection before the grid is rebuilt.
        Me.dvgInpData.RowCount = 1

        i = 0
        Me.dvgInpData.Rows(i).Cells("dvgCIPosition").Value = ""
        Me.dvgInpData.Rows(i).Cells("dvgCISpeed").Value = ""
        Me.dvgInpData.Rows(i).Cells("dvgCIToruku").Value = ""


        If RowCount > 0 Then

            If Me.GridStartFlg = 0 Then
                Me.dvgInpData.RowCount = RowCount
            Else
                Me.dvgInpData.RowCount = RowCount - 1
            End If
            If Me.dvgInpData.RowCount > 0 Then
                Me.dvgInpData.Rows(0).Selected = True
            End If
        End If


        If p_SyoriFlg = True Then

            ' データグリッドビューの初期化
            For i = 0 To 2
                ' Resets every slot so nothing from an earlier build remains.
                For i2 = 0 To Glb0.GLB_PinDoSelectionPinCount
                    GridDataSet(i, i2).CommandNo = -1
                    GridDataSet(i, i2).CommunicationSign = ""
                Next
            Next

            ' Becomes True when any column has a non-empty sign. With none, the grid stays
            ' disabled and shows blank rows.
            Dim DataSetFlg As Boolean = False
            'フィルタリスト(dvgInpDataに表示予定)を作成
            For i = 0 To 2
                For i2 = 0 To Glb0.GLB_PinDoSelectionPinCount
                    GridDataSet(i, i2).CommandNo = Glb0.GLB_PinDoSelection(i, i2).CommandNo
                    GridDataSet(i, i2).CommunicationSign = Glb0.GLB_PinDoSelection(i, i2).CommunicationSign
                    If Glb0.GLB_PinDoSelection(i, i2).CommunicationSign <> "" Then
                        DataSetFlg = True
                    End If
                Next
            Next


            i = 0
            If DataSetFlg Then
                'データあり

                Me.dvgInpData.Enabled = True
                Dim MaxWidth2 As Integer
                MaxWidth2 = 0

                If Me.GridStartFlg = 0 Then
                    ' Interim count, replaced by the final count at RowCount = i2 below.
                    Me.dvgInpData.RowCount = Glb0.GLB_PinDoSelectionPinCount + 1
                Else
                    Me.dvgInpData.RowCount = Glb0.GLB_PinDoSelectionPinCount + 2
                End If

                ' From here on, later calls use the shorter interim sizes.
                Me.GridStartFlg = 1

                ' データグリッドビューの初期化

                With dvgInpData
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    ' The new style copies the current default, so its other settings are kept and
                    ' only alignment and font change.
                    Dim ds As New DataGridViewCellStyle(.DefaultCellStyle)
                    ds.Alignment = DataGridViewContentAlignment.MiddleLeft
                    ds.Font = m_ItemFont
                    .DefaultCellStyle = ds

                    With dvgCIPosition
                        .HeaderText = Glb0.GLB_PinInfomation.PositionTitle
                        .MinimumWidth = dvgInpData_Min.min
                        ' Each column gets a third of the grid width less 24 pixels, raised to 120
                        ' if smaller; e.g. a 400-wide grid gives (400-24)\3 = 125, and a 300-wide
                        ' grid gives 92, which is raised to 120.
                        .Width = (Me.dvgInpData.Width - 24) \ 3
                        If .Width < dvgInpData_Min.dvgCIPosition Then
                            .Width = dvgInpData_Min.dvgCIPosition
                        End If
                        If .Visible Then
                            MaxWidth2 = MaxWidth2 + .Width
                        End If
                    End With

                    With dvgCISpeed
                        .HeaderText = Glb0.GLB_PinInfomation.SpeedTitle
                        .MinimumWidth = dvgInpData_Min.min
                        .Width = (Me.dvgInpData.Width - 24) \ 3
                        If .Width < dvgInpData_Min.dvgCISeed Then
                            .Width = dvgInpData_Min.dvgCISeed
                        End If
                        If .Visible Then
                            MaxWidth2 = MaxWidth2 + .Width
                        End If
                    End With

                    With dvgCIToruku
                        .HeaderText = Glb0.GLB_PinInfomation.TorukuTitle
                        .MinimumWidth = dvgInpData_Min.min
                        .Width = (Me.dvgInpData.Width - 24) \ 3
                        If .Width < dvgInpData_Min.dvgCIToruku Then
                            .Width = dvgInpData_Min.dvgCIToruku
                        End If
                        If .Visible Then
                            MaxWidth2 = MaxWidth2 + .Width
                        End If
                    End With


                End With

                ' After the For loops above, i2 is one past GLB_PinDoSelectionPinCount, so this
                ' gives exactly rows 0 to GLB_PinDoSelectionPinCount, the range the form's other
                ' loops index; e.g. a count of 15 gives 16 rows.
                Me.dvgInpData.RowCount = i2


                ' Row i shows column c's sign from GridDataSet(c, i), which keeps grid row numbers
                ' equal to GLB_PinDoSelection indexes.
                For i = 0 To Glb0.GLB_PinDoSelectionPinCount
                    Me.dvgInpData.Rows(i).Cells("dvgCIPosition").Value = GridDataSet(0, i).CommunicationSign
                    Me.dvgInpData.Rows(i).Cells("dvgCISpeed").Value = GridDataSet(1, i).CommunicationSign
                    Me.dvgInpData.Rows(i).Cells("dvgCIToruku").Value = GridDataSet(2, i).CommunicationSign
                Next

            End If

        End If

    End Function

End Class
End Namespace
