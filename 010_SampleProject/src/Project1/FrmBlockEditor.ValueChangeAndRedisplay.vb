' Parameter edits from the block editor's grid are applied here, and the editor's grids are
' refreshed. An edit first refreshes the current value, either from the device or from the
' caller's old value. It then checks attribute bits, clamps the new value to the menu's min/max
' and stores it in GLB_user_data. When reading from the device over an open port, the value is
' written, read back and shown. Otherwise the old value is restored and a sync flag is cleared.
' TimReDisp_Tick runs once per enable and redraws either one pending row or the whole edit and
' parameter lists from GetGridData.
Option Explicit On
Namespace Project1
Partial Class FrmBlockEditor
    Inherits System.Windows.Forms.Form

#Region "Constant Definition"

#End Region

#Region "Variable Definition"
    '--- Dim Assignment ---


    '--- Static Assignment ---

#End Region

#Region "Change Controls"
    ''' <summary>
    ''' Applies value V to the entry of GLB_GP_Para at index, with oV as the value to fall back on.
    ''' Nothing is written unless the refreshed current value differs from V, attribute &amp;H80 of
    ''' the parameter is clear and bit &amp;H100 of the grid entry is clear.
    ''' </summary>
    Private Sub CngEditorVal(ByVal index As Integer, ByVal V As Integer, ByVal oV As Integer)

        Dim assortment As Integer = -1
        Dim no As Integer = -1
        Dim msg As String
        Dim bl As Boolean

        ' The entry's assortment and number address both GLB_user_data and GLB_ParaMenu for the
        ' rest of the method.
        assortment = Glb0.GLB_GP_Para(index).Assort
        no = Glb0.GLB_GP_Para(index).No

        '--- Read from RSC ----
        If GLB_Blk_Status.ReadFrom = 0 Then
            '--- Read from Motor(RAM) ---
            If GLB_Port Then
                ' Attribute &H8 picks the system-parameter transfer routines over the
                ' group-parameter ones, here and again when sending below.
                If PMT_ChkAtr(assortment, no, &H8) Then
                    Call MSDA_RecvOneSysPara(assortment, no)
                Else
                    Call MSDA_RecvOneGpPara(assortment, no, True)
                End If
            End If
        Else
            ' With no device to ask, the caller's old value is taken as the current value, so the
            ' comparison below is made against oV.
            GLB_user_data(assortment, no) = oV
        End If

        ' An unchanged value does nothing at all: no write, no message and no sync-flag change.
        If GLB_user_data(assortment, no) <> V Then
            If PMT_ChkAtr(assortment, no, &H80) = False Then
                If Para_ChkAttrib(index, &H100) = False Then

                    ' Out-of-range input is clamped rather than rejected; with min_data 0 and
                    ' max_data 100, V = 150 stores 100 and V = -5 stores 0.
                    If V < GLB_ParaMenu(assortment, no).min_data Then
                        GLB_user_data(assortment, no) = GLB_ParaMenu(assortment, no).min_data
                    ElseIf V > GLB_ParaMenu(assortment, no).max_data Then
                        GLB_user_data(assortment, no) = GLB_ParaMenu(assortment, no).max_data
                    Else
                        GLB_user_data(assortment, no) = V
                    End If

                    ' The grid shows the clamped value before any transfer, so it is visible even
                    ' if writing later fails.
                    GLB_GP_Para(index).Value = CStr(GLB_user_data(assortment, no))
                    If GLB_Blk_Status.ReadFrom = 0 Then
                        If GLB_Port Then
                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting")
                            call working(msg, true)
                            bl = True
                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing")
                            ' MSD_check gets bl = True and the writing message; only a True result
                            ' allows the send.
                            If MSD_check(bl, msg) Then
                                If PMT_ChkAtr(assortment, no, &H8) Then
                                    ' After a successful send the parameter is read back, so the
                                    ' grid shows what the device actually holds, not the value
                                    ' that was sent.
                                    If MSDA_SendOneSysPara(assortment, no) Then
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                        Call working(msg, true)
                                        Call MSDA_RecvOneSysPara(assortment, no)
                                        GLB_GP_Para(index).Value = CStr(GLB_user_data(assortment, no))
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                        Call working(msg, false)
                                    Else
                                        ' A failed send restores oV both in GLB_user_data and in
                                        ' the grid text, so the two stay consistent.
                                        GLB_user_data(assortment, no) = oV
                                        GLB_GP_Para(index).Value = CStr(oV)
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                        Call working(msg, false)
                                    End If
                                Else
                                    If MSDA_SendOneGpPara(assortment, no, True) Then
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                        Call working(msg, true)
                                        Call MSDA_RecvOneGpPara(assortment, no, True)
                                        GLB_GP_Para(index).Value = CStr(GLB_user_data(assortment, no))
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                        Call working(msg, false)
                                    Else
                                        GLB_user_data(assortment, no) = oV
                                        GLB_GP_Para(index).Value = CStr(oV)
                                        msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                        Call working(msg, false)
                                    End If
                                End If
                            Else
                                ' When MSD_check refuses, the same rollback to oV is done as for a
                                ' failed send.
                                GLB_user_data(assortment, no) = oV
                                GLB_GP_Para(index).Value = CStr(oV)
                                msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                                Call working(msg, false)
                            End If

                        Else 'comm error
                            ' With the port closed, the clamped value stays in GLB_user_data and
                            ' is shown but is never sent.
                            GLB_GP_Para(index).Value = CStr(GLB_user_data(assortment, no))
                        End If
                    Else 'Read from RSC
                        ' When reading from RSC, the stored value goes back to oV and the sync
                        ' flag for the assortment range is cleared. Assortments 0 to 15 clear
                        ' GLB_ParaSync, 16 to 76 clear GLB_ParaSyncSys and any other value clears
                        ' both.
                        GLB_user_data(assortment, no) = oV
                        Select Case assortment
                            Case 0 To 15                            ' Param
                                GLB_ParaSync = False
                            Case 16 To 31, 32 To 76                ' ParamSys
                                GLB_ParaSyncSys = False
                            Case Else                               ' E
                                GLB_ParaSync = False
                                GLB_ParaSyncSys = False
                        End Select
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same flow as CngEditorVal, but the parameter is located through GridData(index). Its Index
    ''' field, PmtNo, selects the GLB_GP_Para entry and its attribute bits. An index outside
    ''' GridData returns at once and leaves SendDataOne untouched.
    ''' </summary>
    Private Sub CngPmtVal(ByVal index As Integer, ByVal V As Integer, ByVal oV As Integer, ByVal GridData() As GridPara, ByRef SendDataOne As Integer)

        If index >= 0 AndAlso index < GridData.Length Then
            Dim assortment As Integer = CInt(GridData(index).assortment)
            Dim no As Integer = CInt(GridData(index).no)
            Dim PmtNo As Integer = GridData(index).Index

            '--- Read from RSC ----
            If GLB_Blk_Status.ReadFrom = 0 Then
                '--- Read from Motor(RAM) ---
                If GLB_Port Then
                    If PMT_ChkAtr(assortment, no, &H8) Then
                        Call MSDA_RecvOneSysPara(assortment, no)
                    Else
                        Call MSDA_RecvOneGpPara(assortment, no, True)
                    End If
                End If
            Else
                GLB_user_data(assortment, no) = oV
            End If

            ' SendDataOne receives the row index by reference before the change test, so the
            ' caller is told which row to redisplay even when the value was unchanged or rejected.
            SendDataOne = index

            Dim msg As String
            Dim bl As Boolean

            If GLB_user_data(assortment, no) <> V Then
                If PMT_ChkAtr(assortment, no, &H80) = False Then

                    ' The &H100 check uses PmtNo, the parameter table number, not the grid row
                    ' index.
                    If Para_ChkAttrib(PmtNo, &H100) = False Then

                        If V < GLB_ParaMenu(assortment, no).min_data Then
                            GLB_user_data(assortment, no) = GLB_ParaMenu(assortment, no).min_data
                        ElseIf V > GLB_ParaMenu(assortment, no).max_data Then
                            GLB_user_data(assortment, no) = GLB_ParaMenu(assortment, no).max_data
                        Else
                            GLB_user_data(assortment, no) = V
                        End If

                        GLB_GP_Para(PmtNo).Value = CStr(GLB_user_data(assortment, no))
                        If GLB_Blk_Status.ReadFrom = 0 Then
                            If GLB_Port Then
                                msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InWriting")
                                Call working(msg, True)
                                bl = True
                                msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Writing")
                                If MSD_check(bl, msg) Then
                                    If PMT_ChkAtr(assortment, no, &H8) Then
                                        If MSDA_SendOneSysPara(assortment, no) Then
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                            Call working(msg, True)
                                            Call MSDA_RecvOneSysPara(assortment, no)
                                            ' When bit &H10 of the parameter is set, a successful
                                            ' write and read-back also starts
                                            ' TimShowValidAfterBoot.
                                            If Para_ChkAttrib(PmtNo, &H10) Then '16bit
                                                '<V1.18>Add ------------------------------------------------------------
                                                TimShowValidAfterBoot.Enabled = True
                                            End If
                                            GLB_GP_Para(PmtNo).Value = CStr(GLB_user_data(assortment, no))
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                            Call working(msg, False)
                                        Else
                                            GLB_user_data(assortment, no) = oV
                                            GLB_GP_Para(PmtNo).Value = CStr(oV)
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                            Call working(msg, False)
                                        End If
                                    Else
                                        If MSDA_SendOneGpPara(assortment, no, True) Then
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_InReading")
                                            Call working(msg, True)
                                            Call MSDA_RecvOneGpPara(assortment, no, True)
                                            If Para_ChkAttrib(PmtNo, &H10) Then '16bit
                                                '<V1.18>Add--------------------------------------------------------------
                                                TimShowValidAfterBoot.Enabled = True
                                            End If
                                            GLB_GP_Para(PmtNo).Value = CStr(GLB_user_data(assortment, no))
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Change")
                                            Call working(msg, False)
                                        Else
                                            GLB_user_data(assortment, no) = oV
                                            GLB_GP_Para(PmtNo).Value = CStr(oV)
                                            msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail")
                                            Call working(msg, False)
                                        End If
                                    End If
                                Else
                                    GLB_user_data(assortment, no) = oV
                                    GLB_GP_Para(PmtNo).Value = CStr(oV)
                                    msg = rm.GetString("FrmPara_FrmPara_CngPmtVal_Fail").ToString
                                    Call working(msg, False)
                                End If

                            Else 'comm error
                                GLB_GP_Para(PmtNo).Value = CStr(GLB_user_data(assortment, no))
                            End If
                        Else 'Read from RSC
                            GLB_user_data(assortment, no) = oV
                            ' Assortments 16 to 31 and BIT_MAX to 76 clear GLB_ParaSyncSys; the
                            ' rest follow the same ranges as in CngEditorVal.
                            Select Case assortment
                                Case 0 To 15                            ' Param
                                    GLB_ParaSync = False
                                Case 16 To 31, BIT_MAX To 76                ' ParamSys
                                    GLB_ParaSyncSys = False
                                Case Else                               ' E
                                    GLB_ParaSync = False
                                    GLB_ParaSyncSys = False
                            End Select
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    '**************************************************************************************************
    '   Function name   : Check attributions
    '   Return value    : If attribute is specified, True is returned.
    '   Outline         :
    '   Argument        :   Index : Parameter number of <parameter table>
    '                       bit   : Bit to check if it is up
    '**************************************************************************************************
    Private Function Para_ChkAttrib(ByVal index As Integer, ByVal bit As Short) As Boolean
        ' Bitwise test of the entry's Attrib against the given mask. With Attrib &H110, mask &H100
        ' gives True and mask &H8 gives False. A mask with several bits is True if any of them is
        ' set.
        If (GLB_GP_Para(index).Attrib And bit) = 0 Then
            Return (False)
        Else
            Return (True)
        End If
    End Function

#End Region

#Region "Display Controls"

    Private Sub TimReDisp_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimReDisp.Tick

        ' Turning the timer off first makes each enable produce exactly one redisplay.
        TimReDisp.Enabled = False

        ' A disposed form is skipped so that no controls are touched after closing.
        If Not Me.IsDisposed Then
            ' Pending single-row refreshes are checked in a fixed order: editor row, task row,
            ' custom row, BP data, then GP data. A negative value means nothing is pending, and
            ' only the first non-negative one is redrawn in this tick.
            If SendRowE >= 0 Then
                ' A SelectEditor value other than "Block" or "Programable" redraws nothing.
                Select Case SelectEditor
                    Case "Block"
                        Call DispEditOneBC()
                    Case "Programable"
                        Call DispEditOnePC()
                End Select
            ElseIf SendRowT >= 0 Then
                Call DispTaskOne()
            ElseIf SendRowC >= 0 Then
                Call DispCstmOne()
            ElseIf SendDataOneBP >= 0 Then
                Call DispDataOneBP()
            ElseIf SendDataOneGP >= 0 Then
                Call DispDataOneGP()
            Else
                ' With nothing pending, the grid data is reloaded and both the edit list and the
                ' parameter list are rebuilt in full.
                If GLB_Blk_Status.ReadFrom = 0 Then
                    Call GetGridData()
                    Call DispDgvEditList()
                    Call DispDgvParameterList()
                Else
                    Call GetGridData()
                    Call DispDgvEditList()
                    Call DispDgvParameterList()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills dgvBlockEdit and dgvProgEdit from GridDataBCE and GridDataPCE. Each grid row takes two
    ''' consecutive entries: the first fills cells 2 to 5 and the second fills cells 6 to 9. A count
    ''' of zero leaves that grid unchanged.
    ''' </summary>
    Private Sub DispDgvEditList()

        Dim tmpVal As Integer = 0
        Dim i As Integer
        Dim k As Integer

        If Count_BCE > 0 Then

            P_EditINListBCCount = Count_BCE
            ' ReDim with the count as upper bound gives Count_BCE + 1 elements, indices 0 to
            ' Count_BCE.
            ReDim P_EditINListBC(P_EditINListBCCount)

            With dgvBlockEdit
                .SuspendLayout()
                ' Setting RowCount to zero first discards every existing row, so the grid is
                ' rebuilt at exactly Count_BCE rows.
                .RowCount = 0
                .RowCount = Count_BCE
                For i = 0 To Count_BCE - 1
                    ' Row i reads entries 2i and 2i+1, so GridDataBCE needs at least 2 × Count_BCE
                    ' entries; row 3 uses entries 6 and 7.
                    k = i * 2
                    .Rows(i).Cells(0).Value = i
                    .Rows(i).Cells(2).Value = GridDataBCE(k).assortment '"Cn-01"
                    .Rows(i).Cells(3).Value = GridDataBCE(k).no
                    ' Text that does not parse as an integer is shown as 0 instead of raising an
                    ' error.
                    If Integer.TryParse(GridDataBCE(k).Value, tmpVal) Then
                        .Rows(i).Cells(4).Value = tmpVal
                    Else
                        .Rows(i).Cells(4).Value = 0
                    End If
                    .Rows(i).Cells(5).Value = GridDataBCE(k).Index

                    .Rows(i).Cells(6).Value = GridDataBCE(k + 1).assortment '"Cn-01"
                    .Rows(i).Cells(7).Value = GridDataBCE(k + 1).no
                    If Integer.TryParse(GridDataBCE(k + 1).Value, tmpVal) Then
                        .Rows(i).Cells(8).Value = tmpVal
                    Else
                        .Rows(i).Cells(8).Value = 0
                    End If
                    .Rows(i).Cells(9).Value = GridDataBCE(k + 1).Index

                    ' Cell 1 holds the text that ExchgToBlockSetting builds from the two entry
                    ' values and the row number.
                    .Rows(i).Cells(1).Value = ExchgToBlockSetting(CInt(GridDataBCE(k).Value), CInt(GridDataBCE(k + 1).Value), i)
                Next i
                .ResumeLayout()
            End With

        End If

        If Count_PCE > 0 Then

            P_EditINListPCCount = Count_PCE
            ReDim P_EditINListPC(P_EditINListPCCount)

            With dgvProgEdit
                .SuspendLayout()
                .RowCount = 0
                .RowCount = Count_PCE
                For i = 0 To Count_PCE - 1
                    k = i * 2
                    ' Program rows are numbered after the block rows; with Count_BCE = 4, the
                    ' first program row shows 4.
                    .Rows(i).Cells(0).Value = i + Count_BCE
                    .Rows(i).Cells(2).Value = GridDataPCE(k).assortment '"Cn-01"
                    .Rows(i).Cells(3).Value = GridDataPCE(k).no
                    If Integer.TryParse(GridDataPCE(k).Value, tmpVal) Then
                        .Rows(i).Cells(4).Value = tmpVal
                    Else
                        .Rows(i).Cells(4).Value = 0
                    End If
                    .Rows(i).Cells(5).Value = GridDataPCE(k).Index

                    .Rows(i).Cells(6).Value = GridDataPCE(k + 1).assortment '"Cn-01"
                    .Rows(i).Cells(7).Value = GridDataPCE(k + 1).no
                    If Integer.TryParse(GridDataPCE(k + 1).Value, tmpVal) Then
                        .Rows(i).Cells(8).Value = tmpVal
                    Else
                        .Rows(i).Cells(8).Value = 0
                    End If
                    .Rows(i).Cells(9).Value = GridDataPCE(k + 1).Index

                    ' Cell 1 of a program row is built by ExchgToProgSetting from the pair's
                    ' values, using the grid's own row index i rather than the continued number.
                    .Rows(i).Cells(1).Value = ExchgToProgSetting(CInt(GridDataPCE(k).Value), CInt(GridDataPCE(k + 1).Value), i)
                Next i
                .ResumeLayout()
            End With
        End If

    End Sub

#End Region

End Class
End Namespace
