' Handles keyboard and column-resize events for the form's ten data grids and reads setting files.
' The grid handlers do nothing while StopFlg is set or LoadFlg is not. On the DO output grid they
' save and restore the check boxes of connector 5 rows through the m_Set array. On Tab they select
' a cell and move focus to the next or previous control. The CSV functions build a path under the
' application's ini folder and read its header line and group sections, passing each data line to
' GetData2.
Namespace Project1
Partial Friend Class FrmMonitor
    Inherits System.Windows.Forms.Form

	'起動フラグ

    Private Sub dvgData_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles _
    dvgInpDataDI.ColumnWidthChanged, _
    dvgInpDataAI.ColumnWidthChanged, _
    dvgVoltageDO.ColumnWidthChanged, _
    dvgVoltagePI.ColumnWidthChanged, _
    dvgVoltageEtc.ColumnWidthChanged, _
    dvgExpDataDO.ColumnWidthChanged, _
    dvgMotor.ColumnWidthChanged, _
    dvgPinData.ColumnWidthChanged, _
    dvgInpDataLI.ColumnWidthChanged, _
    dvgExpDataLO.ColumnWidthChanged

        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        Dim dvg As DataGridView = Nothing

        ' The sending grid is matched by its Name property, read late-bound; every handled control
        ' has a case, so dvg is set for each event.
        Select Case sender.name
            Case "dvgInpDataDI"
                dvg = dvgInpDataDI

            Case "dvgInpDataAI"
                dvg = dvgInpDataAI

            Case "dvgVoltageDO"
                dvg = dvgVoltageDO

            Case "dvgVoltagePI"
                dvg = dvgVoltagePI

            Case "dvgVoltageEtc"
                dvg = dvgVoltageEtc

            Case "dvgExpDataDO"
                dvg = dvgExpDataDO

            Case "dvgMotor"
                dvg = dvgMotor

            Case "dvgPinData"
                dvg = dvgPinData

            Case "dvgInpDataLI"
                dvg = dvgInpDataLI

            Case "dvgExpDataLO"
                dvg = dvgExpDataLO
        End Select

        Dim i As Integer
        Dim j As Integer
        Dim wWidth As Integer

        i = 0

        wWidth = 0
        ' Only row 0 is read, so the grid needs at least one row here; 22 pixels are then added
        ' for the scroll bar before the grid is redrawn.
        For j = dvg.ColumnCount - 1 To 0 Step -1

            ' 列のサイズを合計します。
            wWidth += dvg.Rows(i).Cells(j).Size.Width
        Next

        '22はスクロールバー用の幅
        wWidth += 22

        dvg.Refresh()
    End Sub

    Private Sub dvgGridData_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dvgInpDataDI.KeyDown, dvgInpDataAI.KeyDown, dvgVoltageDO.KeyDown, dvgVoltagePI.KeyDown, dvgVoltageEtc.KeyDown, dvgExpDataDO.KeyDown, dvgMotor.KeyDown, dvgPinData.KeyDown, dvgInpDataLI.KeyDown, dvgExpDataLO.KeyDown
        If StopFlg Then Exit Sub
        If LoadFlg = False Then Exit Sub

        Dim dvg As DataGridView = Nothing
        Dim i As Integer

        ' Same lookup as the resize handler; later steps use dvg and the sender name side by side.
        Select Case sender.name
            Case "dvgInpDataDI"
                dvg = dvgInpDataDI

            Case "dvgInpDataAI"
                dvg = dvgInpDataAI

            Case "dvgVoltageDO"
                dvg = dvgVoltageDO

            Case "dvgVoltagePI"
                dvg = dvgVoltagePI

            Case "dvgVoltageEtc"
                dvg = dvgVoltageEtc

            Case "dvgExpDataDO"
                dvg = dvgExpDataDO

            Case "dvgMotor"
                dvg = dvgMotor

            Case "dvgPinData"
                dvg = dvgPinData

            Case "dvgInpDataLI"
                dvg = dvgInpDataLI

            Case "dvgExpDataLO"
                dvg = dvgExpDataLO
        End Select


        Select Case sender.name
            Case "dvgExpDataDO"
                Select Case e.KeyCode
                    Case Windows.Forms.Keys.Tab
                        ' Scans upward for the last selected row; when none is selected the loop
                        ' ends with i = -1, so i is reset to row 0 for the Tab step further down.
                        For i = dvg.RowCount - 1 To 0 Step -1
                            If dvg.Rows(i).Selected = True Then
                                Exit For
                            End If
                        Next

                        If i = -1 Then i = 0
                    Case Windows.Forms.Keys.Space
                        'SPACEキーが押された時の処理

                        '選択されているのが最終行か
                        For i = dvg.RowCount - 1 To 0 Step -1
                            If dvg.Rows(i).Selected Then
                                Exit For
                            End If
                        Next

                        'CheckBoxにタグを
                        If i <> -1 Then

                            ' The check cell's value is used as a Boolean, so an empty cell counts
                            ' as False and becomes True.
                            If dvg.Rows(i).Cells("dvgCOChkDO").Value Then
                                dvg.Rows(i).Cells("dvgCOChkDO").Value = False
                            Else
                                dvg.Rows(i).Cells("dvgCOChkDO").Value = True
                            End If

                            ' The new check state is saved to m_Set right away; Exit Sub then
                            ' skips the deselect, restore and focus steps below.
                            GetGridActivateGet()
                        End If

                        Exit Sub
                End Select

                ' Every key other than Space saves the connector 5 check boxes here, just before
                ' the restore step further down.
                GetGridActivateGet()

            Case "dvgPinData"
                Select Case e.KeyCode
                    Case Windows.Forms.Keys.Tab
                        For i = dvg.RowCount - 1 To 0 Step -1
                            ' A row counts as selected on the pin grid when its first or second
                            ' cell is selected.
                            If dvg.Rows(i).Cells(0).Selected = True OrElse dvg.Rows(i).Cells(1).Selected = True Then
                                Exit For
                            End If
                        Next

                        If i = -1 Then i = 0
                End Select
        End Select

        Select Case sender.name
            ' These two grids keep their selection, and skipping the loop also keeps the row index
            ' i found above for the Tab step.
            Case "dvgExpDataDO", "dvgPinData"
            Case Else
                For i = dvg.RowCount - 1 To 0 Step -1
                    dvg.Rows(i).Selected = False
                Next

                dvg.Refresh()
        End Select

        Select Case sender.name
            Case "dvgExpDataDO"
                GetGridRestoration()

            Case "dvgPinData"

        End Select

        ' Left and Right only raise MoveFlg here; other keys leave the flags as they are.
        Select Case e.KeyCode

            Case Windows.Forms.Keys.Left
                MoveFlg = True

            Case Windows.Forms.Keys.Right
                MoveFlg = True

            Case Windows.Forms.Keys.Tab
                TabFlg = True

                ' Before focus leaves, a cell in row i is selected: the pin number cell on the DO
                ' grid; on the pin grid, the count cell with Shift and the pin cell without it.
                Select Case sender.name
                    Case "dvgExpDataDO"
                        dvg.Rows(i).Cells("dvgCOPinNoDO").Selected = True

                    Case "dvgPinData"
                        If e.Shift = True Then
                            dvg.Rows(i).Cells("dvgCCount").Selected = True
                        Else
                            dvg.Rows(i).Cells("dvgCPin").Selected = True
                        End If
                End Select

                ' SelectNextControl goes backward with Shift and forward without it, stops only at
                ' tab stops, includes nested controls and wraps around.
                If e.Shift = True Then
                    SelectNextControl(ActiveControl, False, True, True, True)
                Else
                    SelectNextControl(ActiveControl, True, True, True, True)
                End If

            Case Else

        End Select

        StopFlg = False
l999:
        Exit Sub

    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    ''' <summary>
    ''' Writes the saved m_Set values back into the check cells of rows whose connector value
    ''' compares equal to 5; if nothing has been saved, a snapshot is taken first. m_Set is indexed
    ''' by row, so the grid must not have gained rows since the snapshot.
    ''' </summary>
    Private Sub GetGridRestoration()
        If IsNothing(m_Set) Then
            GetGridActivateGet()
        End If
        ' 有効/無効
        Dim i As Integer
        For i = 0 To dvgExpDataDO.RowCount - 1
            If dvgExpDataDO.Rows(i).Cells("dvgCOConnectorDO").Value.ToString = 5 Then
                dvgExpDataDO.Rows(i).Cells("dvgCOChkDO").Value = m_Set(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' ReDim replaces m_Set with one entry per DO grid row. Only rows whose connector value
    ''' compares equal to 5 get their check value copied; the others keep the new array's default.
    ''' </summary>
    Private Sub GetGridActivateGet()
        Dim i As Integer

        ReDim m_Set(dvgExpDataDO.RowCount - 1)

        ' 有効/無効
        For i = 0 To dvgExpDataDO.RowCount - 1
            If dvgExpDataDO.Rows(i).Cells("dvgCOConnectorDO").Value.ToString = 5 Then
                m_Set(i) = dvgExpDataDO.Rows(i).Cells("dvgCOChkDO").Value
            End If
        Next

    End Sub

    '****************************************************************************************************

    '       機能：CSVファイルよりモニタデータの設定データを読み込む

    '       返り：True=正常,False=異常

    '       機能：
    '       備考：

    '****************************************************************************************************
    Private Function CSV_GetMonData(ByRef FName As String) As Boolean

        CSV_GetMonData = False
        Dim filepath As String
        ' For example, FName "abc" becomes "ini\abc.moc5" under the application data path. The
        ' result is True only when the assignment reader succeeds.
        filepath = UTY_AppDataFullPath("ini\" + FName + ".moc5").ToString

        If CSV_GetMonAssignData(filepath, False) = True Then
            CSV_GetMonData = True
        End If

l999:
        Exit Function

    End Function

    Private Function CSV_GetPacData(ByRef FName As String) As Boolean

        CSV_GetPacData = False
        Dim filepath As String
        ' Same as the monitor reader but with the ".pac5" extension, for example "ini\abc.pac5".
        filepath = UTY_AppDataFullPath("ini\" + FName + ".pac5").ToString

        If CSV_GetPacAssignData(filepath, False) = True Then
            CSV_GetPacData = True
        End If

l999:
        Exit Function

    End Function

    '****************************************************************************************************

    '       機能：CSVファイルよりZPIOの設定データを読み込む

    '       返り：True=正常,False=異常,True＝正常,False=異常

    '       機能：
    '       備考：

    '****************************************************************************************************
    Private Function CSV_GetPacAssignData(ByRef FName As String, Optional ByRef EncordChange As Boolean = False) As Boolean

        ' "CSV END" ends the whole file and "END" ends one group; both are compared with the first
        ' comma-separated field.
        Dim Setch As String = "CSV END"
        Dim Setch2 As String = "END"

        Dim stReader As StreamReaderEx = Nothing

        Dim Strval() As String
        Dim ret As String
        Dim WkGrp As String

        Dim wChk As Integer
        CSV_GetPacAssignData = False

        Try
            Err.Clear()
            ' ストリームの作成     ------------------------------------------------------------------
            If My.Computer.FileSystem.FileExists(FName) = False Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                GoTo l999
            End If

            ' Without EncordChange the file is read as UTF-16; with it, the encoding name comes
            ' from the resource string EncordName.
            If EncordChange Then
                stReader = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
            Else
                stReader = New StreamReaderEx(FName, System.Text.Encoding.GetEncoding("UTF-16"))
                'メンテナンス時に覚書なし書き込みを行ってしまったため、
                'ここを一時的にUTF-16で読み込みを行うように変更する
            End If

            If Err.Number <> 0 Then
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_NG").ToString & FName, 4)
                GoTo l999
            End If
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_LoadName_OK").ToString & FName, 4)
            Cursor.Current = Cursors.WaitCursor

            ret = GetDiscernment(stReader)    'データ種別読込
            If Err.Number <> 0 Then
                GoTo l999
            End If

            ' The first line must equal m_PinFileIndex, or nothing is read and the result stays
            ' False.
            If ret <> m_PinFileIndex Then
                GoTo l999
            End If

            WkGrp = ""
            ' Each pass reads a group header, unless the last group ended on the m_Assign marker
            ' ("F"), which then serves as the header. It stops on "CSV END", either as a header or
            ' inside a group ("CE"). For the lines index, GRP1, "a,b", END, CSV END: "a,b" goes to
            ' GetData2 under GRP1, then the loop ends.
            Do While True
                If WkGrp <> "F" Then
                    If WkGrp = "CE" Then Exit Do
                    ret = GetDiscernment(stReader)    'データ種別読込
                    If (Err.Number <> 0) OrElse (ret = Setch) Then Exit Do

                End If
                FrmLog.log(rm.GetString("CSVFIL_CSVFIL_GetDataDiscernment_Groupe").ToString & ret, 1)
                WkGrp = ""
                ' Reads data lines until a marker line ends the group; the loop also stops once
                ' Err records an error.
                Do
                    '情報を格納
                    Strval = Split(GetDiscernment(stReader), ",")
                    If Strval(0) = Setch2 Then WkGrp = "E"
                    If Strval(0) = Setch Then WkGrp = "CE"
                    ' An m_Assign line starts a new group without a separate header line; the
                    ' marker itself becomes the group name in ret.
                    If Strval(0) = m_Assign Then WkGrp = "F"

                    If WkGrp = "F" Then
                        ret = Strval(0)
                        Exit Do
                    ElseIf WkGrp = "E" Then
                        Exit Do
                    ElseIf WkGrp = "CE" Then
                        Exit Do
                    End If

                    ' Each plain data line is passed with the current group name in ret; wChk is
                    ' passed by reference on every call.
                    Call GetData2(Strval, wChk, ret, True)
                Loop While Err.Number = 0
            Loop
            ' True is set only when the group loop exits without an exception; a thrown exception
            ' leaves the result False.
            CSV_GetPacAssignData = True

        Catch ex As Exception
            CSV_GetPacAssignData = False

        Finally
            ' The reader is closed and disposed on every path once it has been created, including
            ' the jumps to l999.
            If Not IsNothing(stReader) Then
                stReader.Close()
                stReader.Dispose()
            End If
        End Try

l999:
        ' The wait cursor set after opening the file is reset here on every path.
        Cursor.Current = Cursors.Default
    End Function

End Class
End Namespace
