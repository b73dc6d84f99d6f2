' Closes the fit-gain form and writes its results to CSV. On close, the FormClosing handler asks
' EndCheck_FitGain whether to go ahead, which may save and prompt the user.
' FitGainParameter_Update then writes the selected or original parameter values back through
' CngPmtVal, optionally pushes notch-derived values with SendUpdatePara, and re-reads everything
' with RecvParameter. FormClosed stops the timers, optionally writes EEPROM and logs start and
' end. The CSV save opens a file with a header block from FIL_OpenCsv, emits sections framed by
' FIL_HeaderCsv, FIL_PutCsv and FIL_CloseCsv, and ends with the shared end section; flags such as
' Step4EndFlg and GLB_FG_StepCondition choose the branches.
Option Strict Off
Option Explicit On

Imports DataGridViewNumericUpDownElements

Namespace Project1
Partial Friend Class FrmFitGain2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Gathers six parameter identifiers, all in assortment 34, and only when online receives them
    ''' as system parameters and marks them with PMT_SetUserUse. Reusing one p works because Para is
    ''' a structure: Dim p As Para = Nothing gives a zeroed value whose fields can be set, and each
    ''' Add stores a copy.
    ''' </summary>
    Private Sub InitGPParameter()
        Dim al As New List(Of Para)
        Dim p As Para = Nothing

        p.assortment = 34
        p.no = 55
        al.Add(p)
        p.assortment = 34
        p.no = 56
        al.Add(p)

        p.assortment = 34
        p.no = 61
        al.Add(p)

        p.assortment = 34
        p.no = 62
        al.Add(p)

        p.assortment = 34
        p.no = 64
        al.Add(p)
        p.assortment = 34
        p.no = 65
        al.Add(p)

        ' The same list is turned into an array twice, so both calls get the same six entries in
        ' the same order.
        If (fOnline) Then
            MSDA_RecvSystemPara(al.ToArray(), True)
            PMT_SetUserUse(al.ToArray(), True)
        End If

    End Sub

    ''' <summary>
    ''' Builds a receive list from every GLB_GainTuningParameter entry plus only those
    ''' GLB_FitGain2Parameter entries whose recv flag is True, then reads them and marks them as in
    ''' use. FitGainParameter_Update calls it last so the values written there are read back;
    ''' offline it does nothing.
    ''' </summary>
    Private Sub RecvParameter()

        If (fOnline) Then

            Dim al As New List(Of Para)
            Dim p As Para = Nothing


            For idx As Integer = 0 To GLB_GainTuningParameter.Length - 1
                p.assortment = GLB_GainTuningParameter(idx).Assortment
                p.no = GLB_GainTuningParameter(idx).No
                al.Add(p)
            Next

            For idx As Integer = 0 To GLB_FitGain2Parameter.Length - 1
                If (GLB_FitGain2Parameter(idx).recv = True) Then
                    p.assortment = GLB_FitGain2Parameter(idx).assortment
                    p.no = GLB_FitGain2Parameter(idx).no
                    al.Add(p)
                End If
            Next

            MSDA_RecvUserPara(al.ToArray(), True)
            PMT_SetUserUse(al.ToArray(), True)
        End If
    End Sub

    ''' <summary>
    ''' Shows msg in the main status area and switches to the wait cursor when SW is True, otherwise
    ''' back to the default cursor.
    ''' </summary>
    Private Sub working(ByRef msg As String, ByRef SW As Boolean)
        Panaterm.UpdStat(msg)

        If (SW = True) Then
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        Else
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' m_Disp_MsgBox is True only while EndCheck_FitGain runs and is reset on every way out. A
    ''' False answer cancels the close, and a hidden form skips the parameter write-back. Otherwise
    ''' the reserve-servo-off step runs from Step3 on, realtime reception stops, parameters are
    ''' written back and trd_EndReq is set last.
    ''' </summary>
    Private Sub FrmFitGain_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        m_Disp_MsgBox = True
        Dim is_sure As Boolean = EndCheck_FitGain()
        If (is_sure = False) Then
            e.Cancel = True
            m_Disp_MsgBox = False
            Return
        End If

        If (Me.Visible = False) Then
            m_Disp_MsgBox = False
            Return
        End If
        m_Disp_MsgBox = False

        ' Relies on StatusStep values being ordered, so Step3 and every later step take this path.
        If (m_StatusStepPnl >= StatusStep.Step3) Then
            SetReserveSrvOffBeforeTrdEnd()
        End If

        ' Cleared before FitGainParameter_Update, which saves and restores this flag, so it stays
        ' False after the form closes.
        RealtimeRecvFlg = False
        FitGainParameter_Update()
        trd_EndReq = True
    End Sub

    ''' <summary>
    ''' Runs after a confirmed close. It clears GLB_FitGain2Call, stops the three timers, optionally
    ''' writes EEPROM, detaches the File menu handler, hides the form and returns to the wizard view
    ''' when GLB_FromWizardFlg is set, logging start and end with level 1.
    ''' </summary>
    Private Sub FrmFitGain_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Dim nm As String
        Dim kb As Short

        GLB_FitGain2Call = False

        nm = "FrmFitGainUnload-S"
        kb = 1
        UTY_Log(nm, kb)

        ' InvokeRequired being False means this thread owns FrmSelretiaErr, so Invoke runs
        ' ConnectError synchronously here.
        If (FrmSelretiaErr.InvokeRequired = False) Then
            If (FrmSelretiaErr.Visible = True) Then
                FrmSelretiaErr.Invoke(New CommErrorDelegate(AddressOf FrmSelretiaErr.ConnectError))
            End If
        End If

        If (SelretiaTimer1.Enabled = True) Then
            SelretiaTimer1.Enabled = False
        End If

        If (SelretiaTimer2.Enabled = True) Then
            SelretiaTimer2.Enabled = False
        End If
        If (TimReDisp.Enabled = True) Then
            TimReDisp.Enabled = False
        End If

        ' FrmEEP is created and disposed on every close, but Exec runs only when GLB_ParaSync is
        ' True.
        Dim eeprom As New FrmEEP
        If (GLB_ParaSync = True) Then
            eeprom.Exec("/USER/暗黙的に書込", False)
        End If
        eeprom.Dispose()

        RemoveHandler Panaterm.MnuFil.DropDownOpening, AddressOf MnuFil_Click

        Me.Visible = False

        If GLB_FromWizardFlg = True Then
            Panaterm.MnuHyouji_Click(Panaterm.ToolStripButton5, Nothing)
        End If

        nm = "FrmFitGainUnload-E"
        kb = 1
        UTY_Log(nm, kb)
    End Sub
    ''' <summary>
    ''' Returns True when the close may go ahead. Unsaved Step5 data is saved first, building the
    ''' extraction data when Step4 has ended. Steps 1 to 4 then ask for confirmation, while Step5
    ''' first sends via Step5_Send_Click_Sub and then asks. Any other condition, including None,
    ''' closes without a prompt, and any exception returns False, which cancels the close.
    ''' </summary>
    Private Function EndCheck_FitGain() As Boolean
        Dim ret_bool As Boolean = True

        Try
            Select Case Step5Saved
                Case True
                Case Else
                    If Step4EndFlg = True Then
                        Make_All_ExtData()
                    End If
                    Save_Click_Sub()

            End Select

            Select Case GLB_FG_StepCondition
                Case FG_StepCondition.Step1, FG_StepCondition.Step2, FG_StepCondition.Step3, FG_StepCondition.Step4
                    ' Or does not short-circuit, so UTY_Sure runs every time, and the None test
                    ' only matters if the condition becomes None while the prompt is open.
                    If UTY_Sure(rm.GetString("FrmFitGain_Close_Kakunin"), "よろしいですか？") = False Or GLB_FG_StepCondition = FG_StepCondition.None Then
                        ret_bool = False
                        Exit Select
                    End If
                Case FG_StepCondition.Step5
                    ' A condition of None after the send cancels the close without a prompt.
                    Step5_Send_Click_Sub(False)
                    If GLB_FG_StepCondition = FG_StepCondition.None Then
                        ret_bool = False
                        Exit Select
                    End If

                    If UTY_Sure(rm.GetString("FrmFitGain_Close_Kakunin"), "よろしいですか？") = False Or GLB_FG_StepCondition = FG_StepCondition.None Then
                        ret_bool = False
                        Exit Select
                    End If
            End Select
        Catch ex As Exception
            ret_bool = False
        End Try

        Return ret_bool
    End Function

    ''' <summary>
    ''' Writes the final parameter set back to the device and does nothing when the condition is
    ''' None. It keeps RealtimeRecvFlg in srv and restores it at the end. After Step4, and only when
    ''' OptionData is disabled, it applies the selected Step5 row. Before Step4 it restores the
    ''' rigidity and the old values of the ED parameters. Suppression and forced-change values are
    ''' handled last, then everything is read back.
    ''' </summary>
    Private Sub FitGainParameter_Update()

        If (GLB_FG_StepCondition = FG_StepCondition.None) Then Return

        Dim idx As Integer = -1
        Dim GenerateRigidity As Integer = -1
        Dim Md As Integer = -1
        Dim Rp As Integer = -1

        Dim cnt As Integer = 0
        Dim GousaiRigidityScale As Double = GetScale(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no)

        Dim srv As Boolean = RealtimeRecvFlg

        ' In Step5 realtime reception stops before fg_result_md.Holding receives the
        ' GetATCustom(False) result.
        If (GLB_FG_StepCondition = FG_StepCondition.Step5) Then
            RealtimeRecvFlg = False
            fg_result_md.Holding(GetATCustom(False))
        End If

        If (Step4EndFlg = True) Then
            If (OptionData.Enabled = False) Then
                With Me.dgvStep5
                    ' Only the first checked row is used. With no checked row, Md and Rp stay -1
                    ' and txtGousei_Value keeps its previous value.
                    For ip As Integer = 0 To .RowCount - 1
                        If (CBool(.Rows(ip).Cells("dgvCSelect").Value)) Then
                            txtGousei_Value = CInt(CInt(.Rows(ip).Cells("dgvCRigidity").Value))
                            Md = CInt(.Rows(ip).Cells("dgvCMode").Value)
                            ' The pattern cell is divided by the scale of parameter
                            ' GLB_FitGain2Step1(8) and truncated; for example a cell of 7.5 with a
                            ' scale of 0.5 gives Truncate(15.0) = 15.
                            Rp = CInt(Math.Truncate(.Rows(ip).Cells("dgvCPattern").Value / GousaiRigidityScale))
                            Exit For
                        End If
                    Next
                End With

                CngPmtVal(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no, Md, GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no))

                GenerateRigidity = CInt(GLB_user_data(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no))
                ' Notch data goes out before the rigidity write when rigidity rises or stays
                ' equal, and after it when rigidity falls, so Send_NotchData runs exactly once
                ' either way.
                If (txtGousei_Value >= GenerateRigidity) Then Send_NotchData(txtGousei_Value)
                CngPmtVal(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no, txtGousei_Value, GenerateRigidity)

                If (txtGousei_Value < GenerateRigidity) Then Send_NotchData(txtGousei_Value)

                ' cnt advances only on ED entries, so m_InitParaValue must hold one entry per ED
                ' parameter, in the same order as GLB_FitGain2Parameter.
                For i As Integer = 0 To GLB_FitGain2ParameterCount - 1
                    With GLB_FitGain2Parameter(i)
                        If (.Kind = "ED") Then
                            idx = m_InitParaValue(cnt).init
                            CngPmtVal(.assortment, .no, idx, GLB_user_data(.assortment, .no))
                            cnt = cnt + 1
                        End If
                    End With
                Next

                CngPmtVal(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no, Rp, GLB_user_data(GLB_FitGain2Step1(8).assortment, GLB_FitGain2Step1(8).no))

                ' The chosen rigidity, mode and pattern are kept in d_rg, d_md and d_rp before
                ' SendUpdatePara is called.
                d_rg = txtGousei_Value
                d_md = Md
                d_rp = Rp

                SendUpdatePara()
            End If
        Else
            GenerateRigidity = CInt(GLB_user_data(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no))
            CngPmtVal(GLB_FitGain2Step1(3).assortment, GLB_FitGain2Step1(3).no, txtGousei_Value, GenerateRigidity)

            For i As Integer = 0 To GLB_FitGain2ParameterCount - 1
                With GLB_FitGain2Parameter(i)
                    If (.Kind = "ED") Then
                        idx = m_InitParaValue(cnt).old
                        CngPmtVal(.assortment, .no, idx, GLB_user_data(.assortment, .no))
                        cnt = cnt + 1
                    End If
                End With
            Next
        End If
        ' Parameter (6, 10) is written from Step1_Opt_Suppresion(False) only while its combo box
        ' is enabled.
        If (cbxStep1_Suppresion.Enabled = True) Then
            CngPmtVal(6, 10, Step1_Opt_Suppresion(False), GLB_user_data(6, 10))
        End If

        '強制パラサイズ取得

        Dim fc_cnt As Integer = GLB_FitGain2ForcedChangeCount
        ' Restores each forced-change parameter from m_InitFocedChange by index, stopping early
        ' when fewer values were saved than GLB_FitGain2ForcedChangeCount.
        If fc_cnt > 0 Then
            For i As Integer = 0 To fc_cnt - 1
                With GLB_FitGain2ForcedChange(i)
                    If (m_InitFocedChange.Count - 1 < i) Then Exit For
                    idx = m_InitFocedChange(i)
                    CngPmtVal(.assortment, .no, idx, GLB_user_data(.assortment, .no))
                End With
            Next
        End If

        RecvParameter()

        RealtimeRecvFlg = srv
    End Sub

    ''' <summary>
    ''' Finds the fg_result_md.at_list entry that matches eql_rigidity_and_mode_and_response and
    ''' copies column i of its last notch row into GLB_user_data for each GLB_FG_UpdatePara entry.
    ''' It then sends and reads these parameters in batches. Nothing happens when fg_result_md is
    ''' Nothing or no entry matches.
    ''' </summary>
    Private Sub SendUpdatePara()
        If (fg_result_md Is Nothing = False) Then
            Dim idx As Integer = fg_result_md.at_list.FindIndex(AddressOf eql_rigidity_and_mode_and_response)

            If (idx >= 0) Then
                Dim fgc_data As FitGainChk2 = fg_result_md.at_list(idx)
                Dim al As New List(Of Para)
                Dim p As Para = Nothing
                Dim lastIdx As Integer = fgc_data.dataNotch.para.Count - 1
                Dim cnt As Integer
                Dim MaxDataCount As Integer

                MaxDataCount = GLB_FG_UpdateParaCount - 1

                For i As Integer = 0 To MaxDataCount
                    p.assortment = GLB_FG_UpdatePara(i).Assortment
                    p.no = GLB_FG_UpdatePara(i).No
                    al.Add(p)

                    GLB_user_data(p.assortment, p.no) = fgc_data.dataNotch.para(lastIdx)(i)
                Next

                'ラグの情報はシーケンスで利用するため無効にしておく
                GLB_user_data(GLB_FitGain2Step1(4).assortment, GLB_FitGain2Step1(4).no) = 0

                Dim al_ As New List(Of Para)
                cnt = al.Count - 1

                For i As Integer = 0 To cnt
                    al_.Add(al(i))

                    ' Flushes every 8 entries and again at the last index, so 19 entries go out as
                    ' 8, 8 and 3. With GLB_FG_UpdateParaCount of 0 nothing is sent.
                    If al_.Count = 8 OrElse i = MaxDataCount Then
                        MSDA_SendUserPara(al_.ToArray)
                        MSDA_RecvUserPara(al_.ToArray, True)
                        al_.Clear()
                    End If
                Next ' 自動設定項目に対する値を設定する。
            End If
        End If

    End Sub

    ''' <summary>
    ''' Writes EEPROM only when MSD_check, given the EEPROM-writing message, returns True.
    ''' </summary>
    Private Sub EEP_Write()
        If (msd_cmd.MSD_check(True, rm.GetString("WritingEEPROM").ToString)) Then
            Dim eeprom As New FrmEEP
            eeprom.Exec("/USER/暗黙的に書込", False)
            eeprom.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Both timers stop before Close, so FormClosing and FormClosed run with them already off.
    ''' </summary>
    Private Sub bye()
        SelretiaTimer1.Enabled = False
        SelretiaTimer2.Enabled = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates or overwrites p_FName using the encoding named by the EncordName resource and writes
    ''' the common header block. On Error Resume Next stays active for the whole function. A failed
    ''' open is logged and the writer is returned as it stands. "".PadRight(n, ",") yields n commas,
    ''' so a title plus p_ItemCount - 1 commas spans p_ItemCount fields; with 13 that is 12 commas.
    ''' </summary>
    Private Function FIL_OpenCsv(ByRef p_FName As String, ByRef p_DispName As String, p_ItemCount As Integer) As StreamWriterEx
        Dim i As Integer
        Dim sb As System.Text.StringBuilder

        Err.Clear()
        On Error Resume Next

        Dim sw As StreamWriterEx = New StreamWriterEx(p_FName, False, System.Text.Encoding.GetEncoding(rm.GetString("EncordName").ToString))
        If (Err.Number) Then
            FrmLog.log(rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_CantWrite").ToString & p_FName & ".", 1)
            FIL_OpenCsv = sw
            Exit Function
        End If
        sw.PrintLine(p_DispName & "".PadRight(p_ItemCount - 1, ","))

        'モデル情報
        i = 0

        ' i is 0 here, so the model row gets no padding beyond its four fields.
        sw.PrintLine("MODEL," & GLB_SeriesMei & "," & GLB_KiSyuMei & "," & GLB_SerialNo & "".PadRight(i, ","))

        'GPコメント
        sb = New System.Text.StringBuilder
        sb.Append("FITG COMMENT")
        ' Writes the 20 comment fields from GLB_Comment(5, i) and pads with p_ItemCount - 21
        ' commas, clamped at 0; with 13 items nothing is added and the row has 21 fields.
        For i = 0 To 19
            sb.Append(",")
            sb.Append(GLB_Comment(5, i))
        Next
        i = p_ItemCount - 21
        If (i <= 0) Then i = 0
        sb.Append("".PadRight(i, ","))
        sw.PrintLine(sb.ToString)

        'CPU VER
        sb = New System.Text.StringBuilder
        sb.Append("CPU VER")
        For i = 0 To 2
            ' Each of the three CPU versions fills two fields, left blank when it is inactive or
            ' both parts are 0.
            If (GLB_CpuVer(i).Active) And Not (GLB_CpuVer(i).major = 0 And GLB_CpuVer(i).minor = 0) Then
                sb.Append(",")
                sb.Append(UTY_0xHex2(GLB_CpuVer(i).major))
                sb.Append(",")
                sb.Append(UTY_0xHex2(GLB_CpuVer(i).minor))
            Else
                sb.Append(",,")
            End If
        Next
        sb.Append(",")
        sw.PrintLine(sb.ToString)

        If (GLB_Model = 26) Then
            ' Runs from 0 through GLB_CpuVerExtCount inclusive, one row per index. Active rows
            ' hold index, version and revision, and other rows are blank, both five fields wide.
            For i = 0 To GLB_CpuVerExtCount
                If (GLB_CpuVerExt(i).Active) And Not (GLB_CpuVerExt(i).Version = "" And GLB_CpuVerExt(i).Revision = "") Then
                    sb.Length = 0
                    sb.Append("CPU VER EXT")
                    sb.Append(",")
                    sb.Append(i)
                    sb.Append(",")
                    sb.Append(GLB_CpuVerExt(i).Version)
                    sb.Append(",")
                    sb.Append(GLB_CpuVerExt(i).Revision)
                    sb.Append(",")

                    sw.PrintLine(sb.ToString)
                Else
                    sb.Length = 0
                    sb.Append("CPU VER EXT")
                    sb.Append(",,,,")

                    sw.PrintLine(sb.ToString)
                End If
            Next
        End If

        'MOTOR MODEL
        If (GLB_MotModel.Active) Then
            i = 1

            ' Active motor rows carry model, serial and one trailing comma, and the inactive row
            ' is "MOTOR MODEL,,,", so both are four fields. The encoder note row uses three commas
            ' as well.
            sw.PrintLine("MOTOR MODEL," & GLB_MotModel.Model & "," & GLB_MotSerialNo & "".PadRight(i, ","))
            If GLB_DefEncName <> "" Then
                sw.PrintLine("#" & GLB_DefEncName & "(" & GLB_DefEncPpr & ")" & "".PadRight(3, ","))
            End If
        Else
            i = 3
            sw.PrintLine("MOTOR MODEL" & "".PadRight(i, ","))
        End If

        If (GLB_DefScaleEnabled AndAlso GLB_DefScaleName <> "") Then
            sw.PrintLine("#" & GLB_DefScaleName & "(" & GLB_DefScaleID & ")" & "".PadRight(3, ","))
        End If

        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","))
        ' en-US and ja-JP write the file-name resource followed by p_FName; every other culture
        ' writes p_DispName instead.
        If (System.Globalization.CultureInfo.CurrentCulture.Name = "en-US") Then
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","))
        ElseIf (System.Globalization.CultureInfo.CurrentCulture.Name = "ja-JP") Then
            sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_File").ToString & p_FName & ")" & "".PadRight(p_ItemCount - 1, ","))
        Else
            sw.PrintLine("#" & p_DispName & "".PadRight(p_ItemCount - 1, ","))
        End If

        ' The timestamp uses a fixed pattern with JPNCulture, so its form does not depend on the
        ' current culture.
        sw.PrintLine("#" & rm.GetString("CSVFIL_CSVFIL_FIL_OpenCsv_Date").ToString & Now.ToString("yyyy/MM/dd HH:mm:ss", JPNCulture) & "".PadRight(p_ItemCount - 1, ","))
        sw.PrintLine("#" & "".PadRight(p_ItemCount - 1, ","))

        FIL_OpenCsv = sw
    End Function

    ''' <summary>
    ''' Mode 0 writes "END" padded to p_ItemCount fields, with the padding clamped at 0; p_ItemCount
    ''' 2 gives "END,". Mode 1 hands off to CsvFil.FIL_CloseCsv, and other modes write nothing.
    ''' </summary>
    Private Sub FIL_CloseCsv(ByRef sw As StreamWriterEx, p_Kubun As Integer, p_ItemCount As Integer)
        Select Case p_Kubun
            Case 0
                'ENDセクション
                On Error Resume Next
                Dim its As Integer = p_ItemCount - 1
                If (its < 0) Then its = 0

                sw.PrintLine("END" & "".PadRight(its, ","))

            Case 1
                'ヘッダー＋エンドセクション

                Call CsvFil.FIL_CloseCsv(sw, p_ItemCount)
        End Select

    End Sub
    ''' <summary>
    ''' Returns True only when both UTY_ErrBox checks return 0 and no exception is raised. Sections
    ''' are written in a fixed order, each as header, body and END row. Column counts are 13, 2, 3
    ''' or 6, MesResultAccNo - 1 for the result sections, or the extraction-data count.
    ''' </summary>
    Private Function FIL_FGDataSaveFunction(ByRef p_FName As String, ByRef p_DispName As String, ByRef p_EncordChange As Boolean) As Boolean
        Dim sw As StreamWriterEx = Nothing
        Dim RstCnt As Integer
        Dim err_msg As String
        Dim ret_bool As Boolean = False

        Try
            sw = FIL_OpenCsv(p_FName, p_DispName, 13)

            err_msg = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Open").ToString
            If UTY_ErrBox(err_msg) <> 0 Then
                '※注意　忘れないように。ここで抜けないとエラーになる。
                Exit Try
            End If

            Cursor.Current = Cursors.WaitCursor

            err_msg = "FITGAIN COND"
            FIL_HeaderCsv(sw, err_msg, 13)
            err_msg = "FITGAIN COND"
            FIL_PutCsv(sw, err_msg, 13)
            ' Every section is followed by a two-field END row, whatever the section's own width.
            FIL_CloseCsv(sw, 0, 2)

            err_msg = "FITGAIN SAVE PARAMETER"
            FIL_HeaderCsv(sw, err_msg, 2)
            err_msg = "FITGAIN SAVE PARAMETER"
            FIL_PutCsv(sw, err_msg, 2)
            FIL_CloseCsv(sw, 0, 2)

            ' MesResultAccNo of 10 gives 9 columns for each result section.
            RstCnt = MesResultAccNo - 1

            If (MesInertiaResult.Count > 0) Then
                err_msg = "FITGAIN DATA"
                FIL_HeaderCsv(sw, err_msg, RstCnt)
                err_msg = "FITGAIN DATA"
                FIL_PutCsv(sw, err_msg, RstCnt)
                FIL_CloseCsv(sw, 0, 2)
            End If

            ' When the second measurement was selected, fg_result_2nd is written as RIGIDITY and
            ' fg_result_1st as RIGIDITY SUB; otherwise the roles are swapped.
            If (Step3SelectResult = Step3Measure.Second) Then
                If (fg_result_2nd Is Nothing = False) Then
                    err_msg = "FITGAIN DATA RIGIDITY"
                    FIL_HeaderCsv(sw, err_msg, RstCnt)
                    err_msg = "FITGAIN DATA RIGIDITY"
                    FIL_PutCsv(sw, err_msg, RstCnt)
                    FIL_CloseCsv(sw, 0, 2)
                End If
                If (fg_result_1st Is Nothing = False) Then
                    err_msg = "FITGAIN DATA RIGIDITY SUB"
                    FIL_HeaderCsv(sw, err_msg, RstCnt)
                    err_msg = "FITGAIN DATA RIGIDITY SUB"
                    FIL_PutCsv(sw, err_msg, RstCnt)
                    FIL_CloseCsv(sw, 0, 2)
                End If
            Else
                If (fg_result_1st Is Nothing = False) Then
                    err_msg = "FITGAIN DATA RIGIDITY"
                    FIL_HeaderCsv(sw, err_msg, RstCnt)
                    err_msg = "FITGAIN DATA RIGIDITY"
                    FIL_PutCsv(sw, err_msg, RstCnt)
                    FIL_CloseCsv(sw, 0, 2)
                End If

                If (fg_result_2nd Is Nothing = False) Then
                    err_msg = "FITGAIN DATA RIGIDITY SUB"
                    FIL_HeaderCsv(sw, err_msg, RstCnt)
                    err_msg = "FITGAIN DATA RIGIDITY SUB"
                    FIL_PutCsv(sw, err_msg, RstCnt)
                    FIL_CloseCsv(sw, 0, 2)
                End If
            End If

            If (fg_result_fric Is Nothing = False) Then
                err_msg = "FITGAIN DATA FRICTION"
                FIL_HeaderCsv(sw, err_msg, RstCnt)
                err_msg = "FITGAIN DATA FRICTION"
                FIL_PutCsv(sw, err_msg, RstCnt)
                FIL_CloseCsv(sw, 0, 2)
            End If

            If (fricChoice Is Nothing = False) Then
                err_msg = "FITGAIN EST FRIC"
                FIL_HeaderCsv(sw, err_msg, 3)
                err_msg = "FITGAIN EST FRIC"
                FIL_PutCsv(sw, err_msg, 3)
                FIL_CloseCsv(sw, 0, 2)
            End If

            If (fg_result_md Is Nothing = False) Then
                err_msg = "FITGAIN DATA RESPONSE"
                FIL_HeaderCsv(sw, err_msg, RstCnt)
                err_msg = "FITGAIN DATA RESPONSE"
                FIL_PutCsv(sw, err_msg, RstCnt)
                FIL_CloseCsv(sw, 0, 2)
            End If

            If (fg_result_chk Is Nothing = False) Then
                err_msg = "FITGAIN DATA CHECK"
                FIL_HeaderCsv(sw, err_msg, RstCnt)
                err_msg = "FITGAIN DATA CHECK"
                FIL_PutCsv(sw, err_msg, RstCnt)
                FIL_CloseCsv(sw, 0, 2)
            End If

            ' Extraction conditions and data exist only after Step4, so both sections are skipped
            ' before then.
            If (Step4EndFlg = True) Then

                '抽出条件の出力
                err_msg = "FITGAIN EXTCOND"
                FIL_HeaderCsv(sw, err_msg, 6)
                err_msg = "FITGAIN EXTCOND"
                FIL_PutCsv(sw, err_msg, 6)
                FIL_CloseCsv(sw, 0, 2)

                '抽出データのダンプ
                err_msg = "FITGAIN EXTDATA"
                FIL_HeaderCsv(sw, err_msg, m_FitGainExtractionDataDateCount)
                err_msg = "FITGAIN EXTDATA"
                FIL_PutCsv(sw, err_msg, m_FitGainExtractionDataDateCount)
                FIL_CloseCsv(sw, 0, 2)
            End If

            err_msg = "PARA DATA"
            FIL_HeaderCsv(sw, err_msg, m_FitGainExtractionDataDateCount)
            err_msg = "PARA DATA"
            FIL_PutCsv(sw, err_msg, m_FitGainExtractionDataDateCount)
            FIL_CloseCsv(sw, 0, 2)


            '最後にENDセクション

            FIL_CloseCsv(sw, 1, m_FitGainExtractionDataDateCount + 2)

            ' Runs after the final end section, which is handed to CsvFil with
            ' m_FitGainExtractionDataDateCount + 2 columns.
            err_msg = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
            If UTY_ErrBox(err_msg) <> 0 Then
                Exit Try
            End If

            ret_bool = True
        Catch ex As Exception
            ret_bool = False
            If sw IsNot Nothing Then
                sw.Close()
            End If
        Finally
            ' Restores the cursor and calls UTY_ErrBox with the write message on every path,
            ' including both early exits and the exception path.
            Cursor.Current = Cursors.Default

            err_msg = rm.GetString("CSVFIL_CSVFIL_Auto_SaveData_Write").ToString
            Void = UTY_ErrBox(err_msg)

        End Try
        Return ret_bool
    End Function


End Class
End Namespace
