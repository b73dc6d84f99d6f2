' Dialog that lets the user pick, for one pin, a signal in each of three grid columns (position,
' speed and torque) plus an A/B contact per column, and writes the choice into the shared
' GLB_PinAssign table. Load builds the grid from GLB_PinDiSelection through GetGridINData, then
' highlights the signs already stored for the pin whose PinNo equals FrmAssign.g_GetNo. Clicks and
' plain cell entries record one row index per column in m_Position, m_Speed and m_Toruku, while
' Tab and Left/Right only restore the recorded highlights. OK requires all three indices and runs
' ErrorCheck against the global exception, inhibition, contact, junction and same-set tables. Only
' then does it update the pin record and pack the three values into one integer.
Namespace Project1
''' <summary>
''' StopFlg and LoadFlg gate the grid, resize, activation and OK handlers, so events raised while
''' Load fills and selects the grid cannot overwrite the recorded choices.
''' </summary>
Public Class FrmAssignIN

    ''' <summary>
    ''' Set True at the very start of Load, before the grid is filled, so handlers must also test
    ''' StopFlg, which stays True until Load ends.
    ''' </summary>
    Private LoadFlg As Boolean = False                              ' False:初期処理完了前　True:初期処理完了後

    ''' <summary>
    ''' True while Load runs; the handlers that test it return without acting until Load sets it
    ''' back to False at the end.
    ''' </summary>
    Private StopFlg As Boolean                                      ' ロック
    ''' <summary>
    ''' Set by KeyDown on Tab; the next CellEnter restores the recorded selection instead of taking
    ''' the entered cell, then clears the flag.
    ''' </summary>
    Private TabFlg As Boolean                                       ' Tabキー押下
    ''' <summary>
    ''' Set by KeyDown on Left or Right and handled like TabFlg by the next CellEnter, so moving
    ''' sideways through the grid never changes a choice.
    ''' </summary>
    Private MoveFlg As Boolean                                      ' カーソル移動

    ''' <summary>
    ''' 0 before the first GetGridINData call and 1 afterwards; once it is 1, GetGridINData gives
    ''' the grid PinCount + 2 data rows instead of PinCount + 1 and one fewer placeholder row.
    ''' </summary>
    Private GridStartFlg As Integer                                 ' Grid初期表示判定
    ''' <summary>
    ''' Row index chosen in the Position column, -1 while nothing is chosen; CmdOk refuses to save
    ''' at -1. m_Speed and m_Toruku hold the same for the other two columns.
    ''' </summary>
    Private m_Position As Integer
    Private m_Speed As Integer
    Private m_Toruku As Integer

    ''' <summary>
    ''' First index is the grid column (0 position, 1 speed, 2 torque) and second the row, matching
    ''' GLB_PinDiSelection(r, c); refilled from it on every GetGridINData(True).
    ''' </summary>
    Private GridDataSet(2, GLB_PinDiSelectionPinCount) As GridParaIN ' Gridデータ予備部(CellCount,RowCount)

    ''' <summary>
    ''' Built once in Load from the small application font and applied as the grid's default cell
    ''' font.
    ''' </summary>
    Private m_ItemFont As Font

    '------------------------------------------------------------
    'Gridデータ定義
    '------------------------------------------------------------
    Private Structure GridParaIN
        Dim CommandNo As Integer            ' 通信No
        Dim CommunicationSign As String     ' 通信記号
    End Structure

    ''' <summary>
    ''' Pixel widths used by GetGridINData: min becomes each column's MinimumWidth, and the other
    ''' members are lower limits for the computed one-third width.
    ''' </summary>
    Private Enum dvgInpData_Min         '入力データグリッド幅(dvgInpData)
        min = 5                             'ミニマム幅
        dvgCIPosition = 120                 '通信記号幅
        dvgCISeed = 120                     '通信名幅
        dvgCIToruku = 120                   '指定方法幅
    End Enum

    Private Sub FrmAssign_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim k As Integer
        Dim Sign01 As String
        Dim Sign02 As String
        Dim Sign03 As String
        Dim r As Integer
        Dim c As Integer

        ' AutoScroll is only switched on here, never off, depending on GLB15.AutoScrolEnable for
        ' this form's name and type.
        If GLB15.AutoScrolEnable(Me.Name, Me.GetType) = True Then
            AutoScroll = True
        End If

        ' The dialog is centred on Welvarex only when that window is not minimized.
        If Panaterm.WindowState <> FormWindowState.Minimized Then
            ' Worked example: a window at Left 100 and 1000 wide with a 400-wide dialog gives Left
            ' = 100 + (1000 - 400) / 2 = 400; Top follows the same rule with heights.
            Left = Panaterm.Left + (Panaterm.Width - Width) / 2
            Top = Panaterm.Top + (Panaterm.Height - Height) / 2
        End If
        Me.Icon = GLB15.rm.GetObject("IcoWELVAREX")

        ' Flags are set before the grid is filled: StopFlg True keeps CellEnter and SizeChanged
        ' from acting while rows are created and selected.
        LoadFlg = True
        StopFlg = True
        TabFlg = False
        MoveFlg = False
        m_ItemFont = New Font(AppFonts.SmallFont(False).Name, AppFonts.SmallFont(False).Size, FontStyle.Regular, GraphicsUnit.Point, CType(128, Byte))
        Me.Font = AppFonts.MiddleFont(False)
        TableLayoutPanel3.Font = AppFonts.MiddleFont(True)
        ' GetGridINData runs with GridStartFlg 0 so the grid gets PinCount + 1 rows; setting 1
        ' afterwards makes later rebuilds from SizeChanged use the after-first-display sizing even
        ' when no data was found.
        GridStartFlg = 0
        Call GetGridINData(True)
        GridStartFlg = 1
        ' Header texts are assigned inside GetGridINData from GLB_PinInfomation, so the labels can
        ' only copy them after that call.
        lblPosition.Text = dvgCIPosition.HeaderText
        lblSpeed.Text = dvgCISpeed.HeaderText
        lblToruku.Text = dvgCIToruku.HeaderText

        ' 割当済みの設定を反映
        k = GLB_PinAssign.Length - 1
        'カレントセルの現在値を行う
        m_Position = -1
        ' -1 means not chosen; each column search below stores only the first row whose text
        ' matches, and with no match the index stays -1.
        m_Speed = -1
        m_Toruku = -1
        For r = 0 To k
            If (GLB_PinAssign(r).PinNo = FrmAssign.g_GetNo) Then
                Sign01 = GLB_PinAssign(r).Position.CommunicationSign
                ' A trailing plus or minus, ASCII or full-width, is dropped before matching, so a
                ' stored sign such as ABC+ is compared with the grid text as ABC.
                Select Case Microsoft.VisualBasic.Right(Sign01, 1)
                    Case "-", "+", "－", "＋"
                        Sign01 = Microsoft.VisualBasic.Left(Sign01, Len(Sign01) - 1)
                End Select

                Sign02 = GLB_PinAssign(r).Speed.CommunicationSign
                Select Case Microsoft.VisualBasic.Right(Sign02, 1)
                    Case "-", "+", "－", "＋"
                        Sign02 = Microsoft.VisualBasic.Left(Sign02, Len(Sign02) - 1)
                End Select

                Sign03 = GLB_PinAssign(r).Toruku.CommunicationSign
                Select Case Microsoft.VisualBasic.Right(Sign03, 1)
                    Case "-", "+", "－", "＋"
                        Sign03 = Microsoft.VisualBasic.Left(Sign03, Len(Sign03) - 1)
                End Select

                ' Point 2 checks contact B; any other stored value, including 0, shows contact A.
                If GLB_PinAssign(r).Position.Point = 2 Then
                    rboConnectionPosB.Checked = True
                Else
                    rboConnectionPosA.Checked = True
                End If
                If GLB_PinAssign(r).Speed.Point = 2 Then
                    rboConnectionSpeB.Checked = True
                Else
                    rboConnectionSpeA.Checked = True
                End If
                If GLB_PinAssign(r).Toruku.Point = 2 Then
                    rboConnectionTorB.Checked = True
                Else
                    rboConnectionTorA.Checked = True
                End If

                ' Each column is scanned over rows 0 to GLB_PinDiSelectionPinCount, clearing every
                ' highlight and highlighting just the first row whose text equals the stripped
                ' sign.
                For c = 0 To GLB_PinDiSelectionPinCount
                    dvgInpData.Rows(c).Cells("dvgCIPosition").Selected = False
                    If dvgInpData.Rows(c).Cells("dvgCIPosition").Value.ToString = Sign01 Then
                        If m_Position < 0 Then
                            dvgInpData.Rows(c).Cells("dvgCIPosition").Selected = True
                            m_Position = c
                        End If
                    End If
                Next

                For c = 0 To GLB_PinDiSelectionPinCount
                    dvgInpData.Rows(c).Cells("dvgCISpeed").Selected = False
                    If dvgInpData.Rows(c).Cells("dvgCISpeed").Value.ToString = Sign02 Then
                        If m_Speed < 0 Then
                            dvgInpData.Rows(c).Cells("dvgCISpeed").Selected = True
                            m_Speed = c
                        End If
                    End If
                Next

                For c = 0 To GLB_PinDiSelectionPinCount
                    dvgInpData.Rows(c).Cells("dvgCIToruku").Selected = False
                    If dvgInpData.Rows(c).Cells("dvgCIToruku").Value.ToString = Sign03 Then
                        If m_Toruku < 0 Then
                            dvgInpData.Rows(c).Cells("dvgCIToruku").Selected = True
                            m_Toruku = c
                        End If
                    End If
                Next

            End If
        Next

        ' StopFlg is released only after focus moves to OK, so the selection and focus events
        ' raised above do nothing; Activate then lets the Activated handler put focus on OK.
        Call CmdOk.Focus()
        StopFlg = False
        Call Activate()
    End Sub

    ''' <summary>
    ''' Shows the dialog modally; nothing is returned, the result is written into GLB_PinAssign by
    ''' CmdOk_Click before the form closes.
    ''' </summary>
    Public Sub Exec(ByRef OwnerForm As Form)
        Call ShowDialog(OwnerForm)
    End Sub

    Private Sub FrmAssignIN_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Each time the form is activated after Load, focus goes back to OK rather than the grid.
        If (StopFlg = False) Then
            If (LoadFlg = True) Then
                Me.CmdOk.Focus()
            End If
        End If
    End Sub

    Private Sub dvgInpData_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles dvgInpData.CellEnter
        If StopFlg = False AndAlso LoadFlg = True Then
            Try
                ' A plain entry records the entered cell as the choice for its column. After Tab
                ' or Left/Right the recorded highlights are put back instead and the flag is
                ' cleared; when both flags are set, MoveFlg is cleared first and TabFlg waits for
                ' the next entry.
                If TabFlg = False And MoveFlg = False Then
                    ' The count check keeps GetGridActivateGet from reading SelectedCells.Item(0)
                    ' when nothing is selected.
                    If dvgInpData.SelectedCells.Count > 0 Then
                        Call GetGridActivateGet()
                    End If
                Else
                    If MoveFlg = False Then
                        Call GetGridRestoration()
                        TabFlg = False
                    Else
                        Call GetGridRestoration()
                        MoveFlg = False
                    End If
                End If
            Catch ex As Exception
                ' Any exception from the selection handling is reported in a message box instead
                ' of escaping the event.
                MsgBox(GLB15.rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub

    Private Sub dvgInpData_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dvgInpData.CellMouseClick
        If StopFlg = False AndAlso LoadFlg = True Then
            Try
                ' Clicks bypass the Tab and arrow flags, so clicking always records the clicked
                ' cell as the column's choice.
                Call GetGridActivateGet()
            Catch ex As Exception
                MsgBox(GLB15.rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub

    Private Sub dvgInpData_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dvgInpData.CellMouseDoubleClick
        If StopFlg = False AndAlso LoadFlg = True Then
            Try
                Call GetGridActivateGet()
            Catch ex As Exception
                MsgBox(GLB15.rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
            End Try
        End If
    End Sub

    Private Sub dvgInpData_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgInpData.KeyDown
        If StopFlg = False AndAlso LoadFlg = True Then
            Dim r As Integer = If(dvgInpData.SelectedCells.Count > 2, dvgInpData.SelectedCells.Item(2).ColumnIndex, -1)
            ' Left and Right only flag the move; the grid changes cell itself and the resulting
            ' CellEnter puts the recorded selection back. Up and Down set no flag, so their
            ' CellEnter goes through GetGridActivateGet and can change the choice.
            Select Case e.KeyCode
                Case Keys.Left
                    MoveFlg = True
                Case Keys.Right
                    MoveFlg = True
                Case Keys.Tab
                    TabFlg = True
                    ' Focus leaves the grid to the next tab-stop control, or the previous one with
                    ' Shift, searching nested controls and wrapping at the ends.
                    If e.Shift = True Then
                        Call SelectNextControl(Me.ActiveControl, False, True, True, True)
                    Else
                        Call SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
            End Select
            StopFlg = False
        End If
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Call Close()
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' Same guards as the grid handlers, so OK pressed while Load is still running does
        ' nothing.
        If StopFlg = True Then Exit Sub
        If LoadFlg = False Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim r As Integer
        Dim I_No As String
        ' Fallback communication name stored when no GLB_PinNameSelection entry carries the
        ' selected sign.
        I_No = GLB15.rm.GetString("FrmMonitor_FrmMonitor_NotDefined").ToString

        Try
            ' Each column must have a chosen row; the message names the missing column by its
            ' header text.
            If m_Position = -1 Then
                MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", dvgCIPosition.HeaderText))
                Exit Sub
            End If
            If m_Speed = -1 Then
                MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", dvgCISpeed.HeaderText))
                Exit Sub
            End If
            If m_Toruku = -1 Then
                MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_NotSelectErr").ToString, "%MODE%", dvgCIToruku.HeaderText))
                Exit Sub
            End If

            ' ErrorCheck shows its own message, so a False result just leaves the dialog open with
            ' nothing written.
            If ErrorCheck() = False Then Exit Sub

            j = GLB_PinNameSelection.Length - 1
            ' Only the first GLB_PinAssign record whose PinNo equals FrmAssign.g_GetNo is updated;
            ' Exit For stops after it, and with no such record the dialog closes with nothing
            ' changed.
            For r = 0 To GLB_PinAssign.Length - 1

                'カレントセルの現在値を行う
                If (GLB_PinAssign(r).PinNo = FrmAssign.g_GetNo) Then
                    GLB_PinAssign(r).Position.CommunicationSign = dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Value.ToString
                    ' No comes from column 0 of the selection table at the chosen row, while the
                    ' sign is read back from the grid cell of that same row.
                    GLB_PinAssign(r).Position.No = GLB_PinDiSelection(0, m_Position).CommandNo
                    ' ValueA 0 stores Point 0 and Value 0 whichever radio is checked; otherwise
                    ' contact A stores Point 1 with ValueA and contact B stores Point 2 with
                    ' ValueB. Load maps Point 2 back to B and every other value to A.
                    If GLB_PinDiSelection(0, m_Position).ValueA = 0 Then
                        GLB_PinAssign(r).Position.Point = 0
                        GLB_PinAssign(r).Position.Value = 0
                    Else
                        If rboConnectionPosA.Checked = True Then
                            GLB_PinAssign(r).Position.Point = 1
                            GLB_PinAssign(r).Position.Value = GLB_PinDiSelection(0, m_Position).ValueA
                        Else
                            GLB_PinAssign(r).Position.Point = 2
                            GLB_PinAssign(r).Position.Value = GLB_PinDiSelection(0, m_Position).ValueB
                        End If
                    End If
                    GLB_PinAssign(r).Position.CommunicationName = I_No
                    ' The loop does not stop at the first hit, so with duplicate signs in
                    ' GLB_PinNameSelection the last matching name is kept.
                    For i = 0 To j
                        If GLB_PinNameSelection(i).CommunicationSign = GLB_PinAssign(r).Position.CommunicationSign Then
                            GLB_PinAssign(r).Position.CommunicationName = GLB_PinNameSelection(i).CommunicationName
                        End If
                    Next

                    ' 全閉も同様の設定を反映している
                    GLB_PinAssign(r).FullColse.CommunicationSign = GLB_PinAssign(r).Position.CommunicationSign
                    GLB_PinAssign(r).FullColse.CommunicationName = GLB_PinAssign(r).Position.CommunicationName
                    GLB_PinAssign(r).FullColse.No = GLB_PinAssign(r).Position.No
                    GLB_PinAssign(r).FullColse.Point = GLB_PinAssign(r).Position.Point
                    GLB_PinAssign(r).FullColse.Value = GLB_PinAssign(r).Position.Value

                    ' Speed uses column 1 of GLB_PinDiSelection with the same Point and Value
                    ' rules as Position.
                    GLB_PinAssign(r).Speed.CommunicationSign = dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Value.ToString
                    GLB_PinAssign(r).Speed.No = GLB_PinDiSelection(1, m_Speed).CommandNo
                    If GLB_PinDiSelection(1, m_Speed).ValueA = 0 Then
                        GLB_PinAssign(r).Speed.Point = 0
                        GLB_PinAssign(r).Speed.Value = 0
                    Else
                        If rboConnectionSpeA.Checked = True Then
                            GLB_PinAssign(r).Speed.Point = 1
                            GLB_PinAssign(r).Speed.Value = GLB_PinDiSelection(1, m_Speed).ValueA
                        Else
                            GLB_PinAssign(r).Speed.Point = 2
                            GLB_PinAssign(r).Speed.Value = GLB_PinDiSelection(1, m_Speed).ValueB
                        End If
                    End If
                    GLB_PinAssign(r).Speed.CommunicationName = I_No
                    For i = 0 To j
                        If GLB_PinNameSelection(i).CommunicationSign = GLB_PinAssign(r).Speed.CommunicationSign Then
                            GLB_PinAssign(r).Speed.CommunicationName = GLB_PinNameSelection(i).CommunicationName
                        End If
                    Next

                    GLB_PinAssign(r).Toruku.CommunicationSign = dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Value.ToString
                    ' The empty name is replaced by I_No below, so Toruku ends with the looked-up
                    ' name or the fallback like the other two columns.
                    GLB_PinAssign(r).Toruku.CommunicationName = ""
                    GLB_PinAssign(r).Toruku.No = GLB_PinDiSelection(2, m_Toruku).CommandNo

                    If GLB_PinDiSelection(2, m_Toruku).ValueA = 0 Then
                        GLB_PinAssign(r).Toruku.Point = 0
                        GLB_PinAssign(r).Toruku.Value = 0
                    Else
                        If rboConnectionTorA.Checked = True Then
                            GLB_PinAssign(r).Toruku.Point = 1
                            GLB_PinAssign(r).Toruku.Value = GLB_PinDiSelection(2, m_Toruku).ValueA
                        Else
                            GLB_PinAssign(r).Toruku.Point = 2
                            GLB_PinAssign(r).Toruku.Value = GLB_PinDiSelection(2, m_Toruku).ValueB
                        End If
                    End If
                    GLB_PinAssign(r).Toruku.CommunicationName = I_No
                    For i = 0 To j
                        If GLB_PinNameSelection(i).CommunicationSign = GLB_PinAssign(r).Toruku.CommunicationSign Then
                            GLB_PinAssign(r).Toruku.CommunicationName = GLB_PinNameSelection(i).CommunicationName
                        End If
                    Next

                    ' Only the low 8 bits of each value are kept: torque goes to bits 16-23, speed
                    ' to 8-15, position to 0-7. Example: 3, 2 and 1 give &H030201 = 197121; a
                    ' value of 300 contributes 44.
                    k = (GLB_PinAssign(r).Toruku.Value And 255) << &H10
                    k = k + ((GLB_PinAssign(r).Speed.Value And 255) << 8)
                    k = k + (GLB_PinAssign(r).Position.Value And 255)
                    GLB_PinAssign(r).Value = k

                    Exit For
                End If
            Next
            ' The form closes only after the record is written; every validation failure exits
            ' earlier and leaves it open.
            Call Close()
        Catch ex As Exception
            MsgBox(GLB15.rm.GetString("FrmAssign_FrmAssign_MouseDoubleClick_Err").ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every rule passes; each failing rule shows one message and exits at
    ''' once with the initial False, so only the first problem is reported.
    ''' </summary>
    Private Function ErrorCheck() As Boolean
        ErrorCheck = False

        Dim i As Integer
        Dim j As Integer
        Dim pp As Integer
        ' One slot per grid column; only indices 0 to 2 are filled, and any fourth column ends the
        ' loop through Case Else.
        Dim Contact(dvgInpData.ColumnCount - 1) As Integer
        Dim Sign(dvgInpData.ColumnCount - 1) As String
        Dim PointNm As String
        For i = 0 To dvgInpData.ColumnCount - 1
            Contact(i) = 0
            Sign(i) = ""
        Next
        For i = 0 To dvgInpData.ColumnCount - 1
            Select Case i
                ' Contact 1 stands for radio A and 2 for B, so Contact is never 0 here, even when
                ' the chosen row's ValueA is 0.
                Case 0
                    pp = m_Position
                    If rboConnectionPosA.Checked = True Then
                        Contact(i) = 1
                    Else
                        Contact(i) = 2
                    End If
                    Sign(i) = dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Value.ToString
                    Dim d1 As String = dvgCIPosition.HeaderText
                Case 1
                    pp = m_Speed
                    If rboConnectionSpeA.Checked = True Then
                        Contact(i) = 1
                    Else
                        Contact(i) = 2
                    End If
                    Sign(i) = dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Value.ToString
                    Dim d2 As String = dvgCISpeed.HeaderText
                Case 2
                    pp = m_Toruku
                    If rboConnectionTorA.Checked = True Then
                        Contact(i) = 1
                    Else
                        Contact(i) = 2
                    End If
                    Sign(i) = dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Value.ToString
                    Dim d3 As String = dvgCIToruku.HeaderText
                Case Else
                    Exit For
            End Select

            '空欄チェック
            If Sign(i) = "-" Then
                ' A chosen cell whose text is exactly a hyphen counts as blank and is refused.
                MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_SelectErr2").ToString, "%SIGN%", "-"))
                Exit Function
            End If

            ' 例外信号
            For j = 0 To (GLB_PinDiExceptionPinCount - 1)
                ' Fails if any exception entry with this sign names a different pin, so an
                ' exception signal may only go to the pin it is listed for.
                If (Sign(i) = GLB_PinDiException(j).CommunicationSign) Then
                    If (FrmAssign.g_GetNo <> GLB_PinDiException(j).PinNo) Then
                        MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_SelectErr1"), "%SIGN%", Sign(i)))
                        Exit Function
                    End If
                End If
            Next

            '禁止
            For j = 0 To (GLB_PinInhibitionCount - 1)
                ' Fails when this sign is listed as inhibited for the current pin; entries for
                ' other pins do not matter.
                If (Sign(i) = GLB_PinInhibition(j).CommunicationSign) Then
                    If (FrmAssign.g_GetNo = GLB_PinInhibition(j).PinNo) Then
                        MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_SelectErr1"), "%SIGN%", Sign(i)))
                        Exit Function
                    End If
                End If
            Next

            '常時接点
            For j = 0 To GLB_PinContactCount - 1
                ' A sign listed in GLB_PinContact must use that entry's Point as its contact; the
                ' message names the required point, or a header text when SetPointName gives an
                ' empty string.
                If Sign(i) = GLB_PinContact(j).CommunicationSign Then
                    If Contact(i) <> GLB_PinContact(j).Point Then
                        PointNm = Project1.FrmAssign.SetPointName(GLB_PinContact(j).Point)
                        If PointNm = "" Then PointNm = GLB15.rm.GetString("FrmAssign_FrmAssign_PointHeader")
                        MsgBox(Replace(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_ContactErr"), "%SIGN%", Sign(i)), "%POINT%", PointNm))
                        Exit Function
                    End If
                End If
            Next

            '片極接点
            If pp <> 0 Then
                ' A column whose chosen row is 0 skips this rule; otherwise each GLB_PinJunction
                ' entry for this pin requires the column's contact to equal its Point.
                For j = 0 To GLB_PinJunctionCount - 1
                    If FrmAssign.g_GetNo = GLB_PinJunction(j).PinNo Then
                        ' Contact is 1 or 2 here, so the non-zero test always passes and only the
                        ' Point comparison decides; the message names the pin header instead of
                        ' the sign.
                        If Contact(i) <> 0 And Contact(i) <> GLB_PinJunction(j).Point Then
                            PointNm = Project1.FrmAssign.SetPointName(GLB_PinJunction(j).Point)
                            If PointNm = "" Then PointNm = GLB15.rm.GetString("FrmAssign_FrmAssign_PointHeader")
                            MsgBox(Replace(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_ContactErr"), "%SIGN%", GLB15.rm.GetString("FrmAssign_FrmAssign_PinNoHeader")), "%POINT%", PointNm))
                            Exit Function
                        End If
                    End If
                Next
            End If

        Next

        '同時設定信号
        For j = 0 To (GLB_PinSameSetCount - 1)
            ' For a same-set entry of this pin, if any column uses its sign then all three must.
            ' Example: signs S, S, T with entry S fails; S, S, S or T, U, V pass.
            If (FrmAssign.g_GetNo = GLB_PinSameSet(j).PinNo) Then
                If (Sign(0) = GLB_PinSameSet(j).CommunicationSign) OrElse _
                   (Sign(1) = GLB_PinSameSet(j).CommunicationSign) OrElse _
                   (Sign(2) = GLB_PinSameSet(j).CommunicationSign) Then
                    If (Sign(0) <> GLB_PinSameSet(j).CommunicationSign) OrElse _
                        (Sign(1) <> GLB_PinSameSet(j).CommunicationSign) OrElse _
                        (Sign(2) <> GLB_PinSameSet(j).CommunicationSign) Then
                        MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_DifferentSetErr"), "%SIGN%", GLB_PinSameSet(j).CommunicationSign))
                        Exit Function
                    End If
                End If
            End If
        Next

        '同一設定信号
        For j = 0 To (GLB_PinSameSignCount - 1)
            ' Same all-or-none rule as above, but GLB_PinSameSign entries apply to every pin.
            If (Sign(0) = GLB_PinSameSign(j)) OrElse _
               (Sign(1) = GLB_PinSameSign(j)) OrElse _
               (Sign(2) = GLB_PinSameSign(j)) Then
                If (Sign(0) <> GLB_PinSameSign(j)) OrElse _
                   (Sign(1) <> GLB_PinSameSign(j)) OrElse _
                   (Sign(2) <> GLB_PinSameSign(j)) Then
                    MsgBox(Replace(GLB15.rm.GetString("FrmAssign_FrmAssign_DifferentSetErr"), "%SIGN%", GLB_PinSameSign(j)))
                    Exit Function
                End If
            End If
        Next

        ' Two columns on the same row index must share a contact unless that row is 0. Example:
        ' position and speed both on row 3 with A and B fails; on row 0 they may differ.
        If m_Position <> 0 Then
            If m_Position = m_Speed Then
                If Contact(0) <> Contact(1) Then
                    MsgBox(GLB15.rm.GetString("FrmAssign_CmdOk_DifferentContactErr1"))
                    Exit Function
                End If
            End If
            If m_Position = m_Toruku Then
                If Contact(0) <> Contact(2) Then
                    MsgBox(GLB15.rm.GetString("FrmAssign_CmdOk_DifferentContactErr1"))
                    Exit Function
                End If
            End If
        End If

        If m_Speed <> 0 Then
            If m_Speed = m_Toruku Then
                If Contact(1) <> Contact(2) Then
                    MsgBox(GLB15.rm.GetString("FrmAssign_CmdOk_DifferentContactErr1"))
                    Exit Function
                End If
            End If
        End If

        ' Reached only when every per-column and cross-column rule has passed.
        ErrorCheck = True

    End Function

    Private Sub FrmPara_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If StopFlg = False AndAlso LoadFlg = True Then
            ' Rebuilding resets RowCount and with it the highlights, so the recorded rows are
            ' highlighted again right after.
            Call GetGridINData(True)
            Call GetGridRestoration()
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '機能：カレントセルの現在値を反転する
    '------------------------------------------------------------------------------------
    Private Sub GetGridRestoration()
        ' Clears the highlight of every row in the three columns, then highlights each recorded
        ' row; a column still at -1 is left with no highlight.
        Dim c As Integer

        'カレントセルの現在値を反転する
        For c = 0 To GLB_PinDiSelectionPinCount
            dvgInpData.Rows(c).Cells("dvgCIPosition").Selected = False
        Next

        For c = 0 To GLB_PinDiSelectionPinCount
            dvgInpData.Rows(c).Cells("dvgCISpeed").Selected = False
        Next

        For c = 0 To GLB_PinDiSelectionPinCount
            dvgInpData.Rows(c).Cells("dvgCIToruku").Selected = False
        Next

        If (m_Position > -1) Then
            dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Selected = True
        End If

        If (m_Speed > -1) Then
            dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Selected = True
        End If

        If (m_Toruku > -1) Then
            dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Selected = True
        End If
    End Sub

    '------------------------------------------------------------------------------------
    '機能：カレントセルの現在値を取得する
    '------------------------------------------------------------------------------------
    Private Sub GetGridActivateGet()

        ' Uses the first entry of SelectedCells; its column picks which index to overwrite (0
        ' position, 1 speed, 2 torque) and any other column changes nothing.
        Dim c As Integer = dvgInpData.SelectedCells.Item(0).ColumnIndex
        Dim r As Integer = dvgInpData.SelectedCells.Item(0).RowIndex

        'カレントセルの現在値を行う
        Select Case c
            Case 0
                m_Position = r
            Case 1
                m_Speed = r
            Case 2
                m_Toruku = r
        End Select

        'カレントセルの現在値を反転する
        If (m_Position > -1) Then
            ' Nothing is deselected here; each recorded cell is highlighted again so the other
            ' columns keep showing their choice.
            dvgInpData.Rows(m_Position).Cells("dvgCIPosition").Selected = True
        End If

        If (m_Speed > -1) Then
            dvgInpData.Rows(m_Speed).Cells("dvgCISpeed").Selected = True
        End If

        If (m_Toruku > -1) Then
            dvgInpData.Rows(m_Toruku).Cells("dvgCIToruku").Selected = True
        End If

    End Sub

    '------------------------------------------------------------------------------------
    '機能：Gridにデータを設定する
    '引数：p_SyoriFlg  = True : GridCtrl初期化 + データセット要求あり
    '                  = False: 表示サイズ変更要求
    '                         :  データセット要求なし
    '------------------------------------------------------------------------------------
    Private Function GetGridINData(ByVal p_SyoriFlg As Boolean) As Boolean

        ' Always returns the default False, which callers ignore. Grid height divided by 20 pixels
        ' gives the placeholder row count, e.g. 205 gives 10; after first display it drops to 9
        ' and RowCount becomes 8.
        Dim r As Integer
        Dim c As Integer
        Dim sizH As Integer

        'Gridの高さ(Rowの数)を求める
        sizH = (dvgInpData.Height \ 20)
        If (GridStartFlg <> 0) Then sizH = (sizH - 1)

        ' The grid is disabled and cut to one blank row first; it is enabled again only when the
        ' selection table holds at least one non-empty sign.
        dvgInpData.Enabled = False
        dvgInpData.RowCount = 1
        r = 0
        dvgInpData.Rows(r).Cells("dvgCIPosition").Value = ""
        dvgInpData.Rows(r).Cells("dvgCISpeed").Value = ""
        dvgInpData.Rows(r).Cells("dvgCIToruku").Value = ""

        If (sizH > 0) Then
            If (GridStartFlg = 0) Then          'Grid初期表示前
                dvgInpData.RowCount = sizH
            Else                                'Grid初期表示後
                dvgInpData.RowCount = (sizH - 1)
            End If
            If (dvgInpData.RowCount > 0) Then
                dvgInpData.Rows(0).Selected = True
            End If
        End If

        If (p_SyoriFlg = True) Then

            '表示データセット予備変数の初期化
            For r = 0 To 2
                ' The buffer is reset to -1 and empty text before copying, over columns 0 to 2 and
                ' rows 0 to GLB_PinDiSelectionPinCount.
                For c = 0 To GLB_PinDiSelectionPinCount
                    GridDataSet(r, c).CommandNo = -1
                    GridDataSet(r, c).CommunicationSign = ""
                Next
            Next

            Dim p_valid As Boolean = False

            For r = 0 To 2
                For c = 0 To GLB_PinDiSelectionPinCount
                    GridDataSet(r, c).CommandNo = GLB_PinDiSelection(r, c).CommandNo
                    GridDataSet(r, c).CommunicationSign = GLB_PinDiSelection(r, c).CommunicationSign
                    ' One non-empty sign anywhere in the three columns is enough to show the data;
                    ' with none, the grid keeps its disabled placeholder rows and headers are not
                    ' set.
                    If (GLB_PinDiSelection(r, c).CommunicationSign <> "") Then
                        p_valid = True
                    End If
                Next
            Next

            'カーソルを初期位置に移動する
            r = 0

            '対象となるデータが、１件以上の場合、ｸﾞﾘｯドのデータを表示する
            If (p_valid = True) Then
                dvgInpData.Enabled = True

                Dim p_w As Integer = 0

                ' First display uses PinCount + 1 rows; later rebuilds use PinCount + 2.
                If (GridStartFlg = 0) Then          'Grid初期表示前
                    dvgInpData.RowCount = GLB_PinDiSelectionPinCount + 1
                Else
                    dvgInpData.RowCount = GLB_PinDiSelectionPinCount + 2
                End If

                GridStartFlg = 1

                'グリッドのデータを設定する
                With dvgInpData

                    '行列のタイトル作成
                    .ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                    ' A copy of the current default style is taken so only alignment and font
                    ' change.
                    .DefaultCellStyle = New DataGridViewCellStyle(.DefaultCellStyle) With {.Alignment = DataGridViewContentAlignment.MiddleLeft, .Font = m_ItemFont}

                    '位置
                    With dvgCIPosition
                        .HeaderText = GLB_PinInfomation.PositionTitle
                        .MinimumWidth = dvgInpData_Min.min
                        ' Each column gets a third of the width minus 24, but no less than 120: a
                        ' 400-wide grid gives 125, a 300-wide grid gives 92, raised to 120.
                        .Width = (dvgInpData.Width - 24) \ 3
                        If (.Width < dvgInpData_Min.dvgCIPosition) Then .Width = dvgInpData_Min.dvgCIPosition
                        If (.Visible = True) Then
                            p_w = p_w + .Width
                        End If
                    End With

                    '速度
                    With dvgCISpeed
                        .HeaderText = GLB_PinInfomation.SpeedTitle
                        .MinimumWidth = dvgInpData_Min.min
                        .Width = (dvgInpData.Width - 24) \ 3
                        If (.Width < dvgInpData_Min.dvgCISeed) Then .Width = dvgInpData_Min.dvgCISeed
                        If (.Visible = True) Then
                            p_w = p_w + .Width
                        End If
                    End With

                    'トルク
                    With dvgCIToruku
                        .HeaderText = GLB_PinInfomation.TorukuTitle
                        .MinimumWidth = dvgInpData_Min.min
                        .Width = (dvgInpData.Width - 24) \ 3
                        If (.Width < dvgInpData_Min.dvgCIToruku) Then .Width = dvgInpData_Min.dvgCIToruku
                        If (.Visible = True) Then
                            p_w = p_w + .Width
                        End If
                    End With

                    'データの設定
                    .RowCount = c
                    ' Rows 0 to GLB_PinDiSelectionPinCount are filled from the buffer, one column
                    ' per first index.
                    For c = 0 To GLB_PinDiSelectionPinCount
                        .Rows(c).Cells("dvgCIPosition").Value = GridDataSet(0, c).CommunicationSign
                        .Rows(c).Cells("dvgCISpeed").Value = GridDataSet(1, c).CommunicationSign
                        .Rows(c).Cells("dvgCIToruku").Value = GridDataSet(2, c).CommunicationSign
                    Next

                End With
            End If
        End If

    End Function


End Class
End Namespace
